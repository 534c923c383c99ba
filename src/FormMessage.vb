''' <summary>
''' Shows a form that closes itself when its OK button is clicked.
''' </summary>
Public Class FormMessage
    Private Sub BtnOK_Click(sender As Object, e As EventArgs) Handles BtnOK.Click
        Me.Close()
    End Sub
End Class
