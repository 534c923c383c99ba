' Checks the connection form's inputs, runs a telnet-style cluster link and keeps a local SQLite
' store of contacts and unsent data. Leaving the DX or frequency box checks it against the
' activator list or the band table, and an accepted activator callsign gets its CALL_ table before
' keys load. The network side shares NetWorkProtocolClient and ServerStream: ReaderTask loops
' while DoReader is set, passes each read through Negotiate to strip and answer telnet commands,
' forwards the rest to an anonymous pipe and wakes WaitFor when the awaited text arrives.
' Disconnect clears DoReader and joins the thread before closing the stream. Writes lock
' ServerStream so Negotiate's replies and user writes never interleave. The table creators reuse
' SqliteCon and cmd, while the other database helpers open their own connections from cnString.
Imports System.Data.SQLite
Imports System.Net.Sockets
Imports System.IO.Pipes
Imports System.Text
Imports System.IO
Imports Newtonsoft.Json.Linq
Partial Public Class FormConnect
    Private Sub TxtDX_Leave(sender As Object, e As EventArgs) Handles TxtDX.Leave
        ' Array.IndexOf looks for an exact match of the trimmed text in station_callsign and gives
        ' -1 when it is not listed; TxtCallSign below receives the untrimmed text.
        index_callsign = Array.IndexOf(station_callsign, TxtDX.Text.Trim)
        ' Cleared on every check so an earlier rejection does not stick; only the two rejection
        ' paths below set it again.
        isForbidden = False
        If index_callsign > -1 Then
            TxtDX.ForeColor = Color.Black
            TxtCallSign.Text = TxtDX.Text
            ' The CALL_ table named after the DX box is created before load_key runs; if the table
            ' already exists, the create fails and create_dataQSO ignores the error.
            create_dataQSO()
            load_key()
        Else
            ' A callsign that is not listed is judged by mode: a normal session rejects it,
            ' contest mode accepts any callsign, and personal mode accepts only the operator's own
            ' callsign.
            If ispersonal = False Then
                If iscontest = False Then
                    TxtDX.ForeColor = Color.Red
                    FormMessage.LblMessage.Text = TxtDX.Text & " bukan Activator valid" & vbCrLf & TxtDX.Text & " is not valid Activator"
                    ' ShowDialog blocks until the message is closed, and focus then goes back to
                    ' the DX box so the operator can correct the value.
                    FormMessage.ShowDialog()
                    isForbidden = True
                    TxtDX.Focus()
                    Exit Sub
                ElseIf iscontest Then
                    isForbidden = False
                    TxtDX.ForeColor = Color.Black
                End If
            ElseIf ispersonal Then
                If TxtDX.Text <> TxtMyCall.Text Then
                    TxtDX.ForeColor = Color.Red
                    FormMessage.LblMessage.Text = TxtDX.Text & " bukan Activator valid" & vbCrLf & TxtDX.Text & " is not valid Activator"
                    FormMessage.ShowDialog()
                    isForbidden = True
                    TxtDX.Focus()
                    Exit Sub
                End If
                TxtDX.ForeColor = Color.Black
                TxtDX.Text = TxtMyCall.Text
                ' Personal mode loads the keys without creating a CALL_ table.
                load_key()
            End If
        End If
    End Sub
    Private Sub TxtFreq_Leave(sender As Object, e As EventArgs) Handles TxtFreq.Leave
        If TxtFreq.Text = "" Then
            MsgBox("Frekuensi harus diisi")
            TxtFreq.Focus()
        Else
            ' Dots and commas are stripped before the number is read, so "14.074.000" becomes
            ' "14074000" and Val(...)/1000 gives 14074 for check_band. Val stops at the first
            ' non-numeric character, so text such as "abc" gives 0.
            TxtFreq.Text = TxtFreq.Text.Replace(".", "")
            TxtFreq.Text = TxtFreq.Text.Replace(",", "")
            band = check_band(Val(TxtFreq.Text) / 1000)
            LblBand.Text = band.ToUpper
            ' An empty result means check_band found no matching band; the label goes blank, and
            ' the box keeps the value for the operator to fix.
            If band = "" Then
                MsgBox("Kesalahan mengisi Frekuensi")
            Else
            End If
        End If
    End Sub

    Private Sub CboMode_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CboMode.SelectedIndexChanged
        ' Plain And evaluates all four tests. Login is enabled only when every box is non-empty,
        ' and only this event re-checks, so editing the other boxes later does not change the
        ' button here.
        If TxtMyCall.Text <> "" And TxtDX.Text <> "" And TxtFreq.Text <> "" And CboMode.Text <> "" Then
            BtnLogin.Enabled = True
        Else
            BtnLogin.Enabled = False
        End If
    End Sub
    Public ReadOnly Property IsConnected() As Boolean
        Get
            ' AndAlso skips the Connected test when no client has been created.
            Return (Not (IsNothing(NetWorkProtocolClient)) AndAlso
              NetWorkProtocolClient.Connected)
        End Get
    End Property
    Private Sub PictEvent_Click(sender As Object, e As EventArgs) Handles PictEvent.Click
        ' Any failure while building or sending the two notices ends the block, and the error is
        ' ignored so the event dialog still opens.
        Try
            Spot_status_data = 0
            ' Two offline notices with active=0 are sent: one from the current boxes and one from
            ' the stored _dx/_de/_band/_freq/_mode values. Removing spaces afterwards also turns
            ' "&operator =" into "&operator=" and deletes spaces inside values. Values are not
            ' URL-encoded.
            send_online = "station_callsign=" + TxtDX.Text + "&operator =" + TxtMyCall.Text + "&band=" + LblBand.Text.ToUpper + "&freq=" + TxtFreq.Text + "&mode=" + CboMode.Text + "&event_code=" + login_code(selected_combo) + "&active=" + CStr(Spot_status_data) + "&netbiosname=" + pcname_.Trim.ToUpper + "&pcip=" + pcip_ + "&note=Test" + "&token=" + data_token + "&server_key=" + server_key_
            send_online = send_online.Replace(" ", "")
            Upload_OnAir(send_online)
            send_online = "station_callsign=" + _dx + "&operator=" + _de + "&band=" + _band.ToUpper + "&freq=" + _freq + "&mode=" + _mode + "&event_code=" + login_code(selected_combo) + "&active=" + CStr(Spot_status_data) + "&netbiosname=" + pcname_.Trim.ToUpper + "&pcip=" + pcip_.Trim + "&note=Test" + "&token=" + data_token + "&server_key=" + server_key_
            send_online = send_online.Replace(" ", "")
            Upload_OnAir(send_online)
        Catch ex As Exception

        End Try
        ' Clearing these stored spot values means a later offline notice built from them sends
        ' empty fields. _de and _band keep their values.
        _dx = ""
        _freq = ""
        _mode = ""
        ' The dialog is modal; after it closes, the operator's callsign is copied back and
        ' chk_activator_json reloads the activator list for the new event.
        FormEvent.ShowDialog()
        TxtMyCall.Text = FormEvent.TxtMyCall.Text
        TxtCallSign.Text = TxtMyCall.Text
        chk_activator_json()
        TxtDX.Focus()
    End Sub

    Private Sub BtnClearUnsent_Click(sender As Object, e As EventArgs) Handles BtnClearUnsent.Click
        ' The whole table is read only to count its rows, so an empty table issues no DELETE. Fill
        ' opens and closes cnn by itself.
        Dim strSql As String = "SELECT * FROM UnsentQSO"
        Dim adapter As New SQLiteDataAdapter
        Dim cnString As String = "Data Source=QSO_Error_log.sqlite ;Version=3;"
        Dim cnn As New SQLiteConnection(cnString)
        Dim data_set As New DataSet
        adapter.SelectCommand = New SQLite.SQLiteCommand(strSql, cnn)
        Dim sqlBuild As New SQLite.SQLiteCommandBuilder(adapter)
        adapter.Fill(data_set, "UnsentQSO")
        Dim data_table As DataTable
        data_table = data_set.Tables("UnsentQSO")
        If data_table.Rows.Count > 0 Then
            ' The DELETE goes through ExecNonQuery, which connects with cnString instead of the
            ' literal above, and its result text is ignored.
            ExecNonQuery("DELETE FROM UnsentQSO")
        End If
    End Sub
    Public ReadOnly Property ConnectedTo() As String
        Get
            If Not (IsNothing(NetWorkProtocolClient)) AndAlso NetWorkProtocolClient.Connected Then
                ' Returns the endpoint in address:port form.
                Return NetWorkProtocolClient.Client.RemoteEndPoint.ToString()
            Else
                ' Returns the literal text "Nothing", not a null reference, so callers can display
                ' it directly.
                Return "Nothing"
            End If
        End Get
    End Property
    Public Sub Disconnect()
        Try
            ' ReaderThread must already exist, because only SocketException is caught here.
            If ReaderThread.IsAlive Then
                ' The reader checks DoReader once per pass and sleeps 1000 ms when idle, so the
                ' Join below can time out, and the stream is then closed while the reader is still
                ' running.
                DoReader = False
                '/* wait a while for the thread to die */
                ReaderThread.Join(1000)
            End If

            If Not (IsNothing(NetWorkProtocolClient)) Then
                ' The stream is closed before the client that owns it.
                ServerStream.Close()
                NetWorkProtocolClient.Close()
            End If
        Catch e As SocketException
            Console.WriteLine("SocketException Disconnect: {0}", e)
        End Try
    End Sub
    Public Function WaitFor(command As String, timeout As Integer) As Boolean
        ' The reader thread compares incoming text with WaitForString. Setting it and resetting
        ' the event arms the wait, and data read after this point can signal it.
        WaitForString = command
        WaitForStringEvent.Reset()
        Dim Success As Boolean = False

        ' WaitOne blocks for up to timeout milliseconds and returns True only if the reader saw
        ' the text. Clearing WaitForString afterwards stops the reader from carrying text over.
        Success = WaitForStringEvent.WaitOne(timeout)
        WaitForString = Nothing
        Return Success
    End Function
    Public Sub WriteSpot(command As String)
        Try
            If Not (IsNothing(NetWorkProtocolClient)) Then
                If NetWorkProtocolClient.Connected Then
                    ' Encoding.ASCII turns each non-ASCII character into '?'.
                    Dim outbytes As Byte() = System.Text.Encoding.ASCII.GetBytes(command)

                    ' The lock is shared with Negotiate's telnet replies, so the two writers never
                    ' mix bytes on the socket.
                    SyncLock ServerStream
                        ServerStream.Write(outbytes, 0, outbytes.Length)
                    End SyncLock
                Else
                    ' A client that exists but is disconnected gets a message; when no client
                    ' exists, the call does nothing.
                    MsgBox("Not Connected")
                End If
            End If
        Catch e As SocketException
            MsgBox("SocketException Write: " & e.ToString())
        Catch e As IOException
            MsgBox("IO Error Write: " & e.ToString())
        End Try
    End Sub
    ''' <summary>
    ''' Same as WriteSpot but appends CR LF, stays silent when not connected, and catches only
    ''' SocketException.
    ''' </summary>
    Public Sub WriteSpotLine(command As String)
        Try
            If Not (IsNothing(NetWorkProtocolClient)) Then
                If NetWorkProtocolClient.Connected Then
                    Dim outbytes As Byte() = System.Text.Encoding.ASCII.GetBytes(command & vbCrLf)

                    SyncLock ServerStream
                        ServerStream.Write(outbytes, 0, outbytes.Length)
                    End SyncLock
                End If
            End If
        Catch e As SocketException
            MsgBox("SocketException Write: " & e.ToString())
        End Try
    End Sub

    Public Function GetPipeHandle() As String

        ' A handle is returned only while the reader runs and has created the pipe; otherwise the
        ' result is Nothing.
        If Not (IsNothing(ReaderThread)) AndAlso
          ReaderThread.IsAlive AndAlso
          Not (IsNothing(OutputPipe)) Then

            ' The string identifies the pipe's read end for another process, which can open it
            ' with an AnonymousPipeClientStream.
            Return OutputPipe.GetClientHandleAsString()
        End If

        Return Nothing

    End Function
    Private Sub ReaderTask()
        Dim ReadStart As String

        '/* create an anonymous pipe to deliver input */
        Try
            ' Out direction: this process writes the cleaned cluster text, and the pipe client
            ' reads it.
            OutputPipe = New AnonymousPipeServerStream(PipeDirection.Out)
            ReadStart = ""
            ' The loop ends when Disconnect clears DoReader; the pipe is closed on that normal
            ' exit and after a read error too.
            While DoReader
                If Not (IsNothing(NetWorkProtocolClient)) Then
                    ' DataAvailable polling keeps Read from blocking, so the loop can notice
                    ' DoReader going False. An idle pass sleeps one second, so new data may wait
                    ' up to that long.
                    If ServerStream.DataAvailable Then
                        ' A VB array size gives the upper bound, so a ReceiveBufferSize of 8192
                        ' yields 8193 bytes.
                        Dim data As Byte() = New Byte(NetWorkProtocolClient.ReceiveBufferSize) {}
                        Dim length As Integer = ServerStream.Read(data, 0, data.Length)
                        '/* length will be zero on a disconnect, but that will be detected by
                        '/* ServerStream.DataAvailable().  we'll check for the socket closing at that point.
                        length = Negotiate(data, length)
                        ' Negotiate compacts the buffer in place and returns the count of data
                        ' bytes left, so a chunk made only of telnet commands gives 0 and is
                        ' skipped.
                        If (length > 0) Then

                            ' The unmatched text from earlier reads is prepended so an awaited
                            ' string split across reads still matches: waiting for "login:", reads
                            ' "log" then "in:" give "login:" on the second pass.
                            Dim AppendTo As String = ReadStart + Encoding.ASCII.GetString(data, 0, length)

                            ' Bytes are forwarded only when a pipe client is connected; otherwise
                            ' they are dropped, not buffered.
                            If OutputPipe.IsConnected Then
                                OutputPipe.Write(data, 0, length)
                            End If

                            If Not (IsNothing(WaitForString)) Then
                                If (AppendTo.Contains(WaitForString)) Then
                                    WaitForStringEvent.Set()
                                    ReadStart = ""
                                Else
                                    ' The carried text keeps growing with each chunk until a match
                                    ' or until the wait ends.
                                    ReadStart = AppendTo
                                End If
                            Else
                                ReadStart = ""
                            End If
                            ' ReadString holds only the latest chunk and is overwritten on every
                            ' read.
                            ReadString = Encoding.ASCII.GetString(data, 0, length)
                        End If
                    Else
                        Threading.Thread.Sleep(1000)
                    End If
                End If
            End While
            ' This is the normal exit after Disconnect.
            OutputPipe.Close()
            OutputPipe.Dispose()
        Catch e As IOException
            ' The message box is shown from the reader thread, not from the UI thread.
            MsgBox("IO Error: " & e.ToString())
        Catch e As SocketException
            MsgBox("SocketException Reader: " & e.ToString())
        Finally
            ' On the normal path this disposes the pipe a second time, which is harmless; after an
            ' exception it is the only release.
            If OutputPipe IsNot Nothing Then OutputPipe.Dispose()
        End Try
    End Sub
    '/* Negotiate

    Private Function Negotiate(data As Byte(), length As Integer) As Integer
        ' ip reads and op writes the same buffer. op never passes ip, so compacting in place never
        ' overwrites unread bytes.
        Dim ip As Integer = 0
        Dim op As Integer = 0

        While (ip < length)
            If (data(ip) = 255) Then        '/* command escape */
                Try
                    Select Case (data(ip + 1))

                        ' An escaped 255 becomes one data byte: 255 255 65 leaves 255 65 and op =
                        ' 2.
                        Case 255    '/* literal 255 */
                            data(op) = data(ip)
                            op += 1
                            ip += 2
                            Exit Select

                        Case 249    '/* GO AHEAD (end of record) */
                            ip += 2
                            Exit Select

                        Case 253    '/* telnet DO command */
                            ' The reply reuses the three received bytes with the command byte
                            ' overwritten, so DO x is answered with WON'T x. op does not advance,
                            ' so none of these bytes reach the output.
                            data(ip + 1) = 252 '/* refuse to do *any* options */
                            SyncLock ServerStream
                                ServerStream.Write(data, ip, 3)
                            End SyncLock
                            ip += 3
                            Exit Select

                        Case 254    '/* telnet DON'T option */
                            ' DON'T x is answered with WON'T x.
                            data(ip + 1) = 252 '/* refuse to do *any* option that isn't already */
                            SyncLock ServerStream
                                ServerStream.Write(data, ip, 3)
                            End SyncLock
                            '/* in effect */
                            ip += 3
                            Exit Select

                        Case 252    '/* telnet WON'T option */
                            ' WON'T x is answered with DON'T x.
                            data(ip + 1) = 254 '/* tell him not to */
                            SyncLock ServerStream
                                ServerStream.Write(data, ip, 3)
                            End SyncLock
                            ip += 3
                            Exit Select

                        Case 251    '/* telnet WILL option */
                            ' WILL is answered with DO only for option 1 or 3 and with DON'T
                            ' otherwise: 255 251 1 sends 255 253 1, and 255 251 24 sends 255 254
                            ' 24.
                            Dim code As Byte = 254 '/* DONT default response */

                            Select Case (data(ip + 2))

                                Case 1   '/* Echo */
                                    code = 253
                                    Exit Select

                                Case 3   '/* Suppress GoAhead */
                                    code = 253
                                    Exit Select
                            End Select

                            data(ip + 1) = code
                            SyncLock ServerStream
                                ServerStream.Write(data, ip, 3)
                            End SyncLock
                            ip += 3
                            Exit Select

                        Case Else          '/* any other command, such as NOP, is dropped */
                            ' Any other command byte, 250 included, skips exactly two bytes.
                            ip += 2
                            Exit Select

                    End Select
                Catch e As IndexOutOfRangeException
                    '/* hit the end of the buffer looking for a command */
                    ip = length
                End Try
            Else

                ' NUL bytes are removed from the data.
                If (data(ip) <> 0) Then
                    data(op) = data(ip)
                    op += 1
                End If
                ip += 1
            End If
        End While
        ' op is the number of cleaned bytes now at the start of data.
        Return op
    End Function
    Private Sub Form_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            Spot_status_data = 0
            ' The same two offline notices as in PictEvent_Click go out before exit, and errors
            ' are ignored so closing continues.
            send_online = "station_callsign=" + TxtDX.Text + "&operator =" + TxtMyCall.Text + "&band=" + LblBand.Text.ToUpper + "&freq=" + TxtFreq.Text + "&mode=" + CboMode.Text + "&event_code=" + login_code(selected_combo) + "&active=" + CStr(Spot_status_data) + "&netbiosname=" + pcname_.Trim.ToUpper + "&pcip=" + pcip_ + "&note=Test" + "&token=" + data_token + "&server_key=" + server_key_
            send_online = send_online.Replace(" ", "")
            Upload_OnAir(send_online)
            send_online = "station_callsign=" + _dx + "&operator=" + _de + "&band=" + _band.ToUpper + "&freq=" + _freq + "&mode=" + _mode + "&event_code=" + login_code(selected_combo) + "&active=" + CStr(Spot_status_data) + "&netbiosname=" + pcname_.Trim.ToUpper + "&pcip=" + pcip_.Trim + "&note=Test" + "&token=" + data_token + "&server_key=" + server_key_
            send_online = send_online.Replace(" ", "")
            Upload_OnAir(send_online)
        Catch ex As Exception

        End Try

        ' Kills every process named SelnoRio, including this one, so nothing after this runs and
        ' any other open copy also ends.
        Dim processes() As System.Diagnostics.Process
        processes = System.Diagnostics.Process.GetProcessesByName("SelnoRio")
        Array.ForEach(processes, Sub(p As System.Diagnostics.Process) p.Kill())


    End Sub
    ''' <summary>
    ''' Each statement runs in its own Try with errors ignored, so a table that already exists is
    ''' left as it is and the remaining creates still run.
    ''' </summary>
    Private Sub CreateSqlite()
        Dim myUpdate As String
        Dim result As Integer
        myUpdate = "CREATE DATABASE `QSO_Error_log.sqlite`;"
        Try
            SqliteCon.Open()
            With cmd
                .Connection = SqliteCon
                .CommandText = myUpdate
                result = cmd.ExecuteNonQuery()
            End With
        Catch ex As Exception

        End Try
        SqliteCon.Close()
        ' A new connection goes to the relative file name, which resolves against the working
        ' directory; opening a missing SQLite file creates it.
        SqliteCon = New SQLiteConnection("Data Source=QSO_Error_log.sqlite ;Version=3;")
        myUpdate = "CREATE TABLE `UnsentQSO` "
        myUpdate = myUpdate + "(`data_UnsentQSO`       TEXT, "
        ' Because the single text column is the whole key, each stored value is unique, and
        ' write_UnsentQSO and write_text_row rely on the failing insert to drop duplicates.
        myUpdate = myUpdate + " PRIMARY KEY(data_UnsentQSO));"
        Try
            SqliteCon.Open()
            With cmd
                .Connection = SqliteCon
                .CommandText = myUpdate
                result = cmd.ExecuteNonQuery()
            End With
        Catch ex As Exception

        End Try

        SqliteCon.Close()
        SqliteCon = New SQLiteConnection("Data Source=QSO_Error_log.sqlite ;Version=3;")
        myUpdate = "CREATE TABLE `UnsentLogs` "
        myUpdate = myUpdate + "(`data_UnsentLogs`       TEXT, "
        myUpdate = myUpdate + " PRIMARY KEY(data_UnsentLogs));"
        Try
            SqliteCon.Open()
            With cmd
                .Connection = SqliteCon
                .CommandText = myUpdate
                result = cmd.ExecuteNonQuery()
            End With
        Catch ex As Exception

        End Try
        SqliteCon.Close()
        SqliteCon = New SQLiteConnection("Data Source=QSO_Error_log.sqlite ;Version=3;")
        myUpdate = "CREATE TABLE `Forbidden` "
        myUpdate = myUpdate + "(`data_forbidden`       TEXT, "
        myUpdate = myUpdate + " PRIMARY KEY(data_forbidden));"
        Try
            SqliteCon.Open()
            With cmd
                .Connection = SqliteCon
                .CommandText = myUpdate
                result = cmd.ExecuteNonQuery()
            End With
        Catch ex As Exception

        End Try
        SqliteCon.Close()
        SqliteCon = New SQLiteConnection("Data Source=QSO_Error_log.sqlite ;Version=3;")
        myUpdate = "CREATE TABLE `Error_msg` "
        myUpdate = myUpdate + "(`data_error`       TEXT, "
        myUpdate = myUpdate + " PRIMARY KEY(data_error));"
        Try
            SqliteCon.Open()
            With cmd
                .Connection = SqliteCon
                .CommandText = myUpdate
                result = cmd.ExecuteNonQuery()
            End With
        Catch ex As Exception

        End Try
        SqliteCon.Close()
        SqliteCon = New SQLiteConnection("Data Source=QSO_Error_log.sqlite ;Version=3;")
        ' Backticks are doubled so the callsign stays inside the quoted identifier: a`b gives
        ' table CALL_a``b.
        myUpdate = "CREATE TABLE `CALL_" + TxtMyCall.Text.Replace("`", "``") + "` "
        myUpdate = myUpdate + "(`date_qso`          TEXT, "
        myUpdate = myUpdate + " `callsign`          TEXT, "
        myUpdate = myUpdate + " `operator`          TEXT, "
        myUpdate = myUpdate + " `band`              TEXT, "
        myUpdate = myUpdate + " `frequency`         TEXT, "
        myUpdate = myUpdate + " `mode`              TEXT, "
        myUpdate = myUpdate + " `rst`               TEXT, "
        myUpdate = myUpdate + " `my_callsign`       TEXT, "
        myUpdate = myUpdate + " `my_rst`            TEXT, "
        myUpdate = myUpdate + " `home_call`         TEXT, "
        myUpdate = myUpdate + " `stx`               TEXT, "
        myUpdate = myUpdate + " `srx`               TEXT, "
        myUpdate = myUpdate + " `unixdate`          TEXT, "
        ' The key date_qso, callsign, band makes the same station at the same second on another
        ' band a separate row.
        myUpdate = myUpdate + " PRIMARY KEY(date_qso, callsign, band));"


        Try
            SqliteCon.Open()
            With cmd
                .Connection = SqliteCon
                .CommandText = myUpdate
                result = cmd.ExecuteNonQuery()
                ' Success is judged by a zero count. The message names TxtCallSign, while the
                ' table is named from TxtMyCall.
                If result = 0 Then

                Else
                    MsgBox("Database " + TxtCallSign.Text.ToUpper + " failed to created !!")
                End If
            End With
        Catch ex As Exception

        End Try
        SqliteCon.Close()
    End Sub
    Private Sub create_dataQSO()
        Dim result As Integer

        ' The folder is made here, but the database file is opened by relative name, not inside
        ' it.
        Dim mylogpath = "C:\MyLogApps"
        If (System.IO.Directory.Exists(mylogpath)) = False Then
            System.IO.Directory.CreateDirectory(mylogpath)
        End If
        Dim myUpdate = "CREATE DATABASE `QSO_Error_log.sqlite`;"
        Try
            SqliteCon.Open()
            With cmd
                .Connection = SqliteCon
                .CommandText = myUpdate
                result = cmd.ExecuteNonQuery()
            End With
        Catch ex As Exception

        End Try
        SqliteCon.Close()
        SqliteCon = New SQLiteConnection("Data Source=QSO_Error_log.sqlite ;Version=3;")
        ' Write_LocalDB_log builds the table name from the DX box the same way, so both must see
        ' the same text.
        myUpdate = "CREATE TABLE `CALL_" + TxtDX.Text.Replace("`", "``") + "` "
        myUpdate = myUpdate + "(`date_qso`          TEXT, "
        myUpdate = myUpdate + " `callsign`          TEXT, "
        myUpdate = myUpdate + " `operator`          TEXT, "
        myUpdate = myUpdate + " `band`              TEXT, "
        myUpdate = myUpdate + " `frequency`         TEXT, "
        myUpdate = myUpdate + " `mode`              TEXT, "
        myUpdate = myUpdate + " `rst`               TEXT, "
        myUpdate = myUpdate + " `my_callsign`       TEXT, "
        myUpdate = myUpdate + " `my_rst`            TEXT, "
        myUpdate = myUpdate + " `home_call`         TEXT, "
        myUpdate = myUpdate + " `stx`               TEXT, "
        myUpdate = myUpdate + " `srx`               TEXT, "
        myUpdate = myUpdate + " `unixdate`          TEXT, "
        myUpdate = myUpdate + " PRIMARY KEY(date_qso, callsign, band));"
        Try
            SqliteCon.Open()
            With cmd
                .Connection = SqliteCon
                .CommandText = myUpdate
                result = cmd.ExecuteNonQuery()
                If result = 0 Then

                Else
                    MsgBox("Database " + TxtCallSign.Text.ToUpper + " failed to created !!")
                End If
            End With
        Catch ex As Exception

        End Try
        SqliteCon.Close()
    End Sub
    ''' <summary>
    ''' Adds a row by loading the whole table into a DataSet and letting the adapter insert the new
    ''' row.
    ''' </summary>
    Private Sub write_UnsentQSO(UnsentQSO_data As String, status_UnsentQSO As Integer)
        Dim adapter As New SQLiteDataAdapter
        Dim data_set As New DataSet
        Dim cnn As New SQLiteConnection
        Try
            With cnn
                ' A new connection is never open, so this check never closes anything.
                If .State = ConnectionState.Open Then .Close()
                .ConnectionString = cnString
                .Open()
            End With
        Catch ex As SQLite.SQLiteException
            MsgBox(ex.ToString)
        End Try
        Try
            Dim strSql As String = "SELECT *  FROM  UnsentQSO"
            adapter.SelectCommand = New SQLiteCommand(strSql, cnn)
            ' The builder attaches to the adapter and supplies the INSERT that Update uses, so it
            ' must exist before Update even though the variable is never read.
            Dim sqlBuild As New SQLiteCommandBuilder(adapter)
            adapter.Fill(data_set, "QSO")
        Catch ex As SQLiteException
            MsgBox(ex.ToString)
        Finally
            ' Closing here does no harm, because Update opens the connection again when it writes.
            cnn.Close()
        End Try
        Dim data_table As DataTable
        data_table = data_set.Tables("QSO")
        Dim baris As DataRow
        baris = data_table.NewRow
        baris("data_UnsentQSO") = UnsentQSO_data
        Try
            data_table.Rows.Add(baris)
            adapter.Update(data_set, "QSO")
        Catch ex As SQLiteException
            ' A duplicate key raises SQLiteException; clearing the rows discards the failed row,
            ' so the duplicate is dropped silently.
            data_table.Rows.Clear()
            Exit Try
        Finally
        End Try

    End Sub
    ''' <summary>
    ''' Returns Nothing when ChkAutoUpload is off and an empty string otherwise.
    ''' </summary>
    Public Function write_UnsentLogs_log(UnsentLogs_data As String)
        If Not ChkAutoUpload.Checked Then
            Exit Function
        End If

        Dim adapter As New SQLiteDataAdapter
        Dim data_set As New DataSet
        Dim cnn As New SQLiteConnection
        Try
            With cnn
                If .State = ConnectionState.Open Then .Close()
                .ConnectionString = cnString
                .Open()
            End With
        Catch ex As SQLite.SQLiteException
            MsgBox(ex.ToString)
        End Try
        Try
            Dim strSql As String = "SELECT *  FROM  UnsentLogs"
            adapter.SelectCommand = New SQLiteCommand(strSql, cnn)
            Dim sqlBuild As New SQLiteCommandBuilder(adapter)
            adapter.Fill(data_set, "QSO")
            ' The counter and label rise on every call that gets this far, whether or not the
            ' insert below is kept.
            UnsentQSO_record += 1
            LblUnsentQSO.Text = UnsentQSO_record.ToString & " QSO Unsent"
        Catch ex As SQLite.SQLiteException
            MsgBox(ex.ToString)
        Finally
            cnn.Close()
        End Try
        Dim data_table As DataTable
        data_table = data_set.Tables("QSO")
        Dim baris As DataRow
        baris = data_table.NewRow
        baris("data_UnsentLogs") = UnsentLogs_data
        Try
            data_table.Rows.Add(baris)
            adapter.Update(data_set, "QSO")
        Catch ex As SQLiteException
            data_table.Rows.Clear()
            Exit Try
        Finally
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Keeps the current contact in the activator's CALL_ table: status_data 0 adds it, 1 replaces
    ''' it and 2 deletes it.
    ''' </summary>
    Private Sub Write_LocalDB_log()
        Dim table As String = "`CALL_" + TxtDX.Text.Replace("`", "``") + "`"
        Dim sql As String
        If status_data = 2 Then
            sql = "DELETE FROM " + table + " WHERE date_qso = @date_qso AND callsign = @callsign AND band = @band"
        Else
            ' VALUES is positional, so the parameter order must match the column order in the
            ' CALL_ table. Status 1 uses INSERT OR REPLACE to overwrite the row with the same key,
            ' and plain INSERT fails on an existing key.
            sql = If(status_data = 1, "INSERT OR REPLACE", "INSERT") + " INTO " + table + " VALUES (@date_qso, @callsign, @operator, @band, @frequency, @mode, @rst, @my_callsign, @my_rst, @home_call, @stx, @srx, @unixdate)"
        End If
        Try
            Using cnn As New SQLiteConnection(cnString), command As New SQLiteCommand(sql, cnn)
                ' dateNtime must be exactly 14 digits in yyyyMMddHHmmss form, or the parse throws,
                ' the error is ignored and nothing is written, even for a delete. AssumeUniversal
                ' reads the digits as UTC, and DateTimeOffset keeps that instant, so unixdate
                ' counts seconds from the UTC reading.
                Dim qso_time As Date = Date.ParseExact(dateNtime, "yyyyMMddHHmmss", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.AssumeUniversal)
                command.Parameters.AddWithValue("@date_qso", dateNtime)
                command.Parameters.AddWithValue("@callsign", call_)
                command.Parameters.AddWithValue("@band", band_)
                ' A delete binds only the three key parameters that its WHERE clause uses.
                If status_data <> 2 Then
                    command.Parameters.AddWithValue("@operator", operator_)
                    command.Parameters.AddWithValue("@frequency", txfreq_)
                    command.Parameters.AddWithValue("@mode", mode_)
                    command.Parameters.AddWithValue("@rst", snt_)
                    command.Parameters.AddWithValue("@my_callsign", mycall_)
                    command.Parameters.AddWithValue("@my_rst", rcv_)
                    command.Parameters.AddWithValue("@home_call", TxtMyCall.Text)
                    command.Parameters.AddWithValue("@stx", sntnr_)
                    command.Parameters.AddWithValue("@srx", rcvnr_)
                    command.Parameters.AddWithValue("@unixdate", New DateTimeOffset(qso_time).ToUnixTimeSeconds.ToString)
                End If
                ' Using closes the command and connection even when the statement fails.
                cnn.Open()
                command.ExecuteNonQuery()
            End Using
        Catch ex As Exception
        End Try
    End Sub

    Private Sub write_forbidden(forbidden_data As String, status_forbidden As Integer)
        ' The whole text is the key, so write_text_row drops an existing value.
        write_text_row("INSERT INTO Forbidden (data_forbidden) VALUES (@data)", forbidden_data)
    End Sub

    Private Sub write_error(error_data As String, status_error As Integer)
        write_text_row("INSERT INTO Error_msg (data_error) VALUES (@data)", error_data)
    End Sub

    ''' <summary>
    ''' Inserts one text value; a duplicate of the key is dropped, as in write_UnsentQSO.
    ''' </summary>
    Private Sub write_text_row(sql As String, data As String)
        ' Only SQLiteException is ignored; other errors reach the caller.
        Try
            Using cnn As New SQLiteConnection(cnString), command As New SQLiteCommand(sql, cnn)
                ' Binding the text as a parameter means quotes inside it need no escaping.
                command.Parameters.AddWithValue("@data", data)
                cnn.Open()
                command.ExecuteNonQuery()
            End Using
        Catch ex As SQLiteException
        End Try
    End Sub

    ''' <summary>
    ''' Runs the statement and returns the affected row count, or the error text.
    ''' </summary>
    Public Function ExecNonQuery(sql As String) As String
        Try
            ' The SQL runs exactly as given, so the caller builds it. Deleting 3 rows returns "3",
            ' and an error returns its message, so a caller tells them apart by testing whether
            ' the result parses as a number.
            Using cnn As New SQLiteConnection(cnString), command As New SQLiteCommand(sql, cnn)
                cnn.Open()
                Return command.ExecuteNonQuery().ToString
            End Using
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function
End Class
