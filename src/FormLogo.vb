''' <summary>
''' Declares an empty form class that has no code of its own.
''' </summary>
Public Class FormLogo
End Class
