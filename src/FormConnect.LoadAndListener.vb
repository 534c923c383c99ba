' Loads the connection form: it sets the date format from the culture, looks up the external IP,
' writes a build stamp, reads the server address from Server.txt, starts the timers and then
' clicks Start in code to open a UDP listener. Each datagram is decoded as ASCII into TxtInput and
' handed to pilih_data on the UI thread. After that, queued rows in the UnsentQSO and UnsentLogs
' SQLite tables are re-sent and deleted. ReceiveMessages, NewInitialize, Start, Stop and Closing
' share ThreadReceive and receivingUdpClient, and Stop or Closing end the chain of receive threads
' by aborting the thread and closing the socket.
Imports System.IO
Imports System.Data.SQLite
Imports System.Net.Sockets
Imports System.Text

Partial Public Class FormConnect
#Region "loading program"
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' SqliteCon and cnString name the same file by a relative path, so the working directory
        ' decides which QSO_Error_log.sqlite is opened.
        SqliteCon = New SQLiteConnection("Data Source=QSO_Error_log.sqlite ;Version=3;")
        cnString = "Data Source=QSO_Error_log.sqlite ;Version=3;"
        LblAppVersion.Text = "App.Ver: " & My.Application.Info.Version.ToString
        ' chk_culture reads culture, so culture must already be set when Load runs.
        chk_culture()

        Me.Location = New Point(0, 0)

        pcip_ = GetExternalIP().ToString()

        ' Closing is requested from inside Load, and the rest of Load is skipped.
        If server_off = True Then
            MsgBox("server tidak aktif" & vbCrLf & "Server not active")
            Me.Close()
            Exit Sub
        End If

        LblPCIP.Text = pcip_
        LblPCNAME.Text = pcname_
        ' The build stamp is the exe's last write time as a 12-digit yyyyMMddHHmm string, and it
        ' is also written to SelnoRio.txt.
        LblBuild.Text = File.GetLastWriteTime("SelnoRio.exe").ToString("yyyyMMddHHmm")
        Dim build_writer As StreamWriter
        build_writer = New StreamWriter("SelnoRio.txt")
        build_writer.WriteLine(LblBuild.Text)
        build_writer.Close()

        chk_version()

        ' When event_on is False, a modal FormEvent runs first, and its callsign is copied into
        ' both text boxes only after that dialog closes.
        If event_on = False Then
            FormEvent.ShowDialog()
            TxtMyCall.Text = FormEvent.TxtMyCall.Text
            TxtCallSign.Text = TxtMyCall.Text
        End If
        CreateSqlite()
        chk_activator_json()

        set_server()
        Me.Width = 290
        Me.Height = 265

        ' Only makes sure the file exists; an existing CallSign.txt keeps its contents.
        If Not File.Exists("CallSign.txt") Then
            Dim sw As StreamWriter
            sw = New StreamWriter("CallSign.txt")
            sw.Close()
        End If

        If Not File.Exists("Server.txt") Then
            Dim sw As StreamWriter
            sw = New StreamWriter("Server.txt")
            sw.WriteLine("api.dxlog.example:3000")
            sw.Close()
            TxtServer.Text = "api.dxlog.example"
            TxtPort.Text = "3000"
        Else
            Dim sr As StreamReader
            sr = File.OpenText("Server.txt")
            Dim server, port As String
            Dim pos, i As Integer
            server = ""
            pos = 0
            server = sr.ReadLine
            i = Len(server)
            ' The first line is split at its first colon: for "api.dxlog.example:3000" the length
            ' is 22 and pos is 17, so Left gives "api.dxlog.example" and Substring(18, 22-17-1 =
            ' 4) gives "3000".
            pos = server.IndexOf(":")
            TxtServer.Text = Microsoft.VisualBasic.Left(server, pos)
            TxtPort.Text = server.Substring(pos + 1, i - pos - 1)
            sr.Close()
        End If
        ' server_name is rebuilt from the text boxes, so both the new-file branch and the read
        ' branch give the same host:port form.
        server_name = TxtServer.Text & ":" & TxtPort.Text
        CboMode.DropDownStyle = ComboBoxStyle.DropDownList

        chk_key()
        LblSpot.Text = Spot_on
        ' All three timers tick once a second, but only TimerRunning and TimerInternet are started
        ' here.
        TimerUpload.Interval = 1000
        TimerRunning.Interval = 1000
        TimerRunning.Start()
        TimerInternet.Interval = 1000
        TimerInternet.Start()
        ' PerformClick runs BtnStart_Click, which flushes both queues and opens the UDP port given
        ' in txtSocket.
        BtnStart.PerformClick()
        app_version = "SelnoRio"

        FormLogo.Show()

        LblBuild.Text = File.GetLastWriteTime("SelnoRio.exe").ToString("yyyyMMddHHmm")
    End Sub
#End Region

    Public Sub chk_culture()
        ' A NativeName containing "Indonesia" selects day-first dates; every other culture gets
        ' month-first.
        If culture.NativeName.IndexOf("Indonesia") > -1 Then
            CustomFormat = "dd/MM/yyyy HH:mm:ss"
        Else
            CustomFormat = "MM/dd/yyyy HH:mm:ss"
        End If
        LblCustomFormat.Text = CustomFormat
    End Sub
    ''' <summary>
    ''' Runs only while internet is True. It selects the rows whose text contains
    ''' login_code(selected_combo), then re-uploads and emails each one. After all uploads, a second
    ''' loop deletes each row by exact text with quotes doubled, so a single DELETE removes all
    ''' identical duplicates, and the later DELETEs for those duplicates affect no rows.
    ''' </summary>
    Public Function check_UnsentQSO()
        If internet = True Then
            Dim isiQSO As String
            isiQSO = "SELECT * FROM UnsentQSO WHERE data_UnsentQSO LIKE @code"
            Dim SqliteDataAdapter As New SQLiteDataAdapter
            Dim connection As New SQLiteConnection("Data Source=QSO_Error_log.sqlite ;Version=3;")
            Dim DataSet As New DataSet()
            SqliteDataAdapter.SelectCommand = New SQLiteCommand(isiQSO, connection)
            SqliteDataAdapter.SelectCommand.Parameters.AddWithValue("@code", "%" & login_code(selected_combo) & "%")
            Dim sqlitebuilder As SQLiteCommandBuilder = New SQLiteCommandBuilder(SqliteDataAdapter)
            SqliteDataAdapter.Fill(DataSet, "UnsentQSO")
            Dim DataTable As DataTable = DataSet.Tables("UnsentQSO")
            Dim Strisi_UnsentQSO = ""
            If DataTable.Rows.Count > 0 Then
                For i = 0 To DataTable.Rows.Count - 1
                    Strisi_UnsentQSO = DataTable.Rows(i)("data_UnsentQSO")
                    re_upload_UnsentQSO(Strisi_UnsentQSO)
                    SendEmail(Strisi_UnsentQSO, "ReSend QSO")
                Next

                For i = 0 To DataTable.Rows.Count - 1
                    Strisi_UnsentQSO = DataTable.Rows(i)("data_UnsentQSO")
                    isiQSO = "DELETE FROM UnsentQSO WHERE data_UnsentQSO = '" & Strisi_UnsentQSO.Replace("'", "''") & "'"
                    ExecNonQuery(isiQSO)
                Next
            End If
        End If
    End Function

    ''' <summary>
    ''' Reads every queued log. Upload happens only when ChkAutoUpload is checked, but the delete
    ''' loop runs either way, so the queue is emptied even when auto upload is off.
    ''' </summary>
    Public Function check_UnsentLogs()
        If internet = True Then
            Dim isiLogs As String
            isiLogs = "SELECT * FROM  UnsentLogs"
            Dim SqliteDataAdapter As New SQLiteDataAdapter
            Dim connection As New SQLiteConnection("Data Source=QSO_Error_log.sqlite ;Version=3;")
            Dim DataSet As New DataSet()
            SqliteDataAdapter.SelectCommand = New SQLiteCommand(isiLogs, connection)
            Dim sqlitebuilder As SQLiteCommandBuilder = New SQLiteCommandBuilder(SqliteDataAdapter)
            SqliteDataAdapter.Fill(DataSet, "UnsentLogs")
            Dim DataTable As DataTable = DataSet.Tables("UnsentLogs")
            Dim Strisi_UnsentLogs = ""
            If DataTable.Rows.Count > 0 Then
                For i = 0 To DataTable.Rows.Count - 1
                    Strisi_UnsentLogs = DataTable.Rows(i)("data_UnsentLogs")
                    If ChkAutoUpload.Checked = True Then
                        upload_5logs(Strisi_UnsentLogs)
                    End If
                Next

                For i = 0 To DataTable.Rows.Count - 1
                    Strisi_UnsentLogs = DataTable.Rows(i)("data_UnsentLogs")
                    isiLogs = "DELETE FROM UnsentLogs WHERE data_UnsentLogs = '" & Strisi_UnsentLogs.Replace("'", "''") & "'"
                    ExecNonQuery(isiLogs)
                Next
            End If
        End If
    End Function

    ''' <summary>
    ''' An empty string does nothing. Otherwise the marker tag sets status_data (1 for replace, 2
    ''' for delete, 0 for info), the tag is removed together with its leading space, and the text is
    ''' passed to Upload_Server_melmefen. The unsent counter is reset to 0 after each call.
    ''' </summary>
    Private Sub re_upload_UnsentQSO(isi_UnsentQSO As String)
        If Not isi_UnsentQSO = "" Then
            If isi_UnsentQSO.IndexOf("<contactreplace>") > -1 Then
                isi_UnsentQSO = isi_UnsentQSO.Replace(" <contactreplace>", "")
                status_data = 1
            ElseIf isi_UnsentQSO.IndexOf("<contactdelete>") > -1 Then
                isi_UnsentQSO = isi_UnsentQSO.Replace(" <contactdelete>", "")
                status_data = 2
            Else
                isi_UnsentQSO = isi_UnsentQSO.Replace(" <contactinfo>", "")
                status_data = 0
            End If

            Upload_Server_melmefen(isi_UnsentQSO)

            UnsentQSO_record = 0
            LblUnsentQSO.Text = UnsentQSO_record.ToString & " QSO Unsent"
        End If
    End Sub

    ''' <summary>
    ''' Each call waits for one datagram and then starts a fresh thread for the next, so there is
    ''' one thread per datagram. The datagram is handled on the UI thread. An exception also
    ''' restarts listening, unless Stop or closing aborted the thread or closed the socket.
    ''' </summary>
    Public Sub ReceiveMessages()

        Try
            ' Receive blocks until a datagram arrives and fills RemoteIpEndPoint with the sender's
            ' address.
            Dim receiveBytes As Byte() = receivingUdpClient.Receive(RemoteIpEndPoint)
            Invoke(Sub()
                txtIP.Text = RemoteIpEndPoint.Address.ToString
                Dim bdata As BitArray = New BitArray(receiveBytes)
                ' BitArray does not override ToString, so this label shows the type name, not the
                ' bits.
                LblReceive.Text = bdata.ToString

                real_data = ""

                ' A double quote and then CRLF are appended to the decoded text, so real_data is
                ' never empty and data_in is always set True here.
                real_data &= New String(Encoding.ASCII.GetChars(receiveBytes)) & Chr(34)
                real_data &= vbCrLf
                TxtInput.Text = real_data
                data_in = real_data <> ""

                ' The image is reloaded from the working directory on every datagram.
                PctInternet.Image = Image.FromFile("hijau_.jpg")

                check_internet()

                ' The new data is handled first, then the queues are flushed, and only then does
                ' NewInitialize start the next listener. All of this runs inside Invoke, so the
                ' next receive waits until this handling is finished.
                pilih_data()
                check_UnsentQSO()
                check_UnsentLogs()

                NewInitialize()
            End Sub)

        Catch ex As Threading.ThreadAbortException
        Catch ex As ObjectDisposedException
        Catch ex As Exception
            ' Any other error restarts listening through the UI thread, the same way a handled
            ' datagram does.
            Invoke(New Action(AddressOf NewInitialize))
        End Try

    End Sub

    ''' <summary>
    ''' ThreadReceive is overwritten with the new thread, so Stop and Closing abort only the most
    ''' recent receive thread.
    ''' </summary>
    Public Sub NewInitialize()
        data_in = False
        Try
            LblReceive.Text = "Thread reinitialized"
            ThreadReceive = New Threading.Thread(AddressOf ReceiveMessages)
            ThreadReceive.Start()
        Catch ex As Exception
        End Try
    End Sub

#Region "Service Enable Datagram"
    Private Sub BtnStart_Click(sender As Object, e As EventArgs) Handles BtnStart.Click
        check_UnsentQSO()
        check_UnsentLogs()
        Try
            ' The text is converted to a port number implicitly. A non-numeric entry or a port
            ' already in use throws, the message is appended to real_data, and the buttons stay as
            ' they were.
            SocketNO = txtSocket.Text
            receivingUdpClient = New UdpClient(SocketNO)
            ThreadReceive = New Threading.Thread(AddressOf ReceiveMessages)
            ThreadReceive.Start()
            TxtInput.Enabled = True
            BtnStop.Enabled = True
            BtnStart.Enabled = False
            txtSocket.ReadOnly = True
        Catch ex As Exception
            real_data &= vbCrLf & ex.Message
        End Try
    End Sub

#End Region

#Region "Service Disable Datagram"
    Private Sub Form1_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            ' Closing the socket also ends a blocked Receive with ObjectDisposedException, which
            ' ReceiveMessages ignores. Errors are swallowed, for example when Start never ran and
            ' ThreadReceive is Nothing.
            ThreadReceive.Abort()
            receivingUdpClient.Close()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Resets the controls so that Start can reopen the listener, possibly on a different port.
    ''' </summary>
    Private Sub BtnStop_Click(sender As Object, e As EventArgs) Handles BtnStop.Click
        Try
            ThreadReceive.Abort()
            receivingUdpClient.Close()
            real_data = ""
            TxtInput.Enabled = False
            BtnStop.Enabled = False
            BtnStart.Enabled = True
            txtIP.Text = ""
            txtSocket.ReadOnly = False
        Catch ex As Exception
        End Try
    End Sub

#End Region

End Class
