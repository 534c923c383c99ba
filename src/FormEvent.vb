Imports System.Net
Imports Newtonsoft.Json.Linq

''' <summary>
''' Loads a list of events from a web service as a JSON array, splits it into parallel arrays and
''' lets the user pick one. The load fills the shared login_code and login_nama arrays plus the
''' three private ones, all with the same indexing, and fills the combo box with the names. Picking
''' an entry stores its index in the shared selected_combo and sets the stop picker to that event's
''' end. OK copies the chosen event's token and type into shared flags, sets event_on and closes the
''' form.
''' </summary>
Public Class FormEvent
    ' Per event, in the order of login_code and login_nama: "activator", "personal" or "contest",
    ' the end as "yyyy-MM-dd HH:mm:ss" UTC, and the event's token.
    Private event_type As String() = {}
    Private event_end As String() = {}
    Private event_token As String() = {}

    Private Sub FormEvent_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        DTP_Stop.CustomFormat = CustomFormat
        Dim events As JArray
        Try
            Using client As New WebClient
                events = JArray.Parse(client.DownloadString("http://api.spotserver.example:3000/event/list"))
            End Using
        Catch ex As Exception
            MsgBox("Daftar event tidak tersedia" & vbCrLf & "Event list not available")
            Exit Sub
        End Try
        login_code = events.Select(Function(ev) ev.Value(Of String)("event_code")).ToArray
        login_nama = events.Select(Function(ev) ev.Value(Of String)("event_name")).ToArray
        event_type = events.Select(Function(ev) ev.Value(Of String)("event_type")).ToArray
        event_end = events.Select(Function(ev) ev.Value(Of String)("end")).ToArray
        event_token = events.Select(Function(ev) ev.Value(Of String)("token")).ToArray
        CboEvent.Items.Clear()
        CboEvent.Items.AddRange(login_nama)
        ' Keeps the earlier choice when it is still in range, otherwise picks the first event;
        ' setting SelectedIndex runs the change handler.
        If login_nama.Length > 0 Then CboEvent.SelectedIndex = If(selected_combo < login_nama.Length, selected_combo, 0)
    End Sub

    Private Sub CboEvent_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CboEvent.SelectedIndexChanged
        If CboEvent.SelectedIndex < 0 Then Exit Sub
        selected_combo = CboEvent.SelectedIndex
        DTP_Stop.Value = Date.ParseExact(event_end(selected_combo), "yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
    End Sub

    Private Sub BtnOK_Click(sender As Object, e As EventArgs) Handles BtnOK.Click
        If TxtMyCall.Text = "" Then
            MsgBox("Your Call harus diisi")
            TxtMyCall.Focus()
            Exit Sub
        End If
        If CboEvent.SelectedIndex < 0 Then
            MsgBox("Event harus dipilih")
            CboEvent.Focus()
            Exit Sub
        End If
        ' A selected index of zero or more means the change handler has already stored it in
        ' selected_combo.
        data_token = event_token(selected_combo)
        ispersonal = (event_type(selected_combo) = "personal")
        iscontest = (event_type(selected_combo) = "contest")
        event_on = True
        Me.Close()
    End Sub
End Class
