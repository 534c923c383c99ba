Imports System.IO
Imports System.IO.File
Imports System.Threading
Imports System.Environment
Imports System.Net
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Media
Imports System.Web
Imports System.Net.Mail
Imports System.Net.Http
Imports System.Net.Http.Headers
Partial Public Class FormConnect
    ''' <summary>
    ''' Posts one ADIF record to Club Log's realtime upload when online and a password is saved. A
    ''' failed stage just ends the call, which then returns Nothing, the same as on success; the
    ''' reply is read and dropped.
    ''' </summary>
    Public Function Upload_clublog(QSOAdif As String)

        If internet Then
            load_key()
            If key_clublog = "" Then Exit Function
            Dim clublog_api = "YOUR_CLUBLOG_API_KEY"
            ' The fields are joined as typed, and only the ADIF is URL-encoded. The email comes
            ' from load_key, and key_clublog is sent as the password.
            Dim post_data As String = "callsign=" & TxtCallSign.Text & "&email=" & a_email & "&api=" & clublog_api & "&password=" & key_clublog & "&adif=" & HttpUtility.UrlEncode(QSOAdif)
            Dim Request As WebRequest
            Try
                Request = Net.WebRequest.Create("https://clublog.org/realtime.php")
                Request.Timeout = 10000
                Request.Method = "POST"
                Request.ContentType = "application/x-www-form-urlencoded"
                Request.ContentLength = post_data.Length
            Catch exc As Exception
                Exit Function
            End Try
            Dim oWriter As StreamWriter
            Try
                oWriter = New StreamWriter(Request.GetRequestStream)
                oWriter.Write(post_data)
                oWriter.Close()
            Catch exc As Exception
                Exit Function
            End Try
            Dim Response As Net.HttpWebResponse
            Try
                Response = Request.GetResponse
            Catch exc As Exception
                Exit Function
            End Try
            Dim dataStream As Stream = Response.GetResponseStream()
            Dim ReadStream As New StreamReader(dataStream)
            Dim sResult As String = ReadStream.ReadToEnd
            Response.Close()
        End If
    End Function
    ''' <summary>
    ''' Uploads one record to eQSL by wrapping it in an ADIF header that carries the account name
    ''' and password.
    ''' </summary>
    Public Function Upload_eQSL(QSOAdif As String)

        If internet Then
            load_key()
            If key_eqsl = "" Then Exit Function
            Dim data As String = "ADIFData=MyLogApps <ADIF_VER:5>3.1.3 <PROGRAMID:9>MyLogApps "
            ' ADIF fields carry their value's length in characters, so a 5-character callsign
            ' gives <EQSL_USER:5> followed by the callsign. The header is sent unencoded; only the
            ' record after <EOH> is URL-encoded.
            data &= "<EQSL_USER:" & TxtCallSign.Text.Length & ">" & TxtCallSign.Text & "<EQSL_PSWD:" & key_eqsl.Length & ">" & key_eqsl & "<EOH> "
            data &= HttpUtility.UrlEncode(QSOAdif)
            Dim req As WebRequest
            Try
                req = Net.WebRequest.Create("https://www.eQSL.cc/qslcard/importADIF.cfm?")
                req.Timeout = 5000
                req.Method = "POST"
                req.ContentType = "application/x-www-form-urlencoded"
                req.ContentLength = data.Length
            Catch exc As Exception

                Exit Function
            End Try
            Dim writer As StreamWriter
            Try
                writer = New StreamWriter(req.GetRequestStream)
                writer.Write(data)
                writer.Close()
            Catch exc As Exception
                Exit Function
            End Try
            Dim resp As Net.HttpWebResponse
            Try
                resp = req.GetResponse
            Catch exc As Exception
                Exit Function
            End Try
            Dim stream As Stream = resp.GetResponseStream()
            Dim reader As New StreamReader(stream)
            Dim result As String = reader.ReadToEnd
            resp.Close()
        End If
    End Function

    ''' <summary>
    ''' Hands the record to the tqsl command-line program for LoTW signing and upload, and saves
    ''' what it writes to standard error in LoTW_result.txt.
    ''' </summary>
    Public Function Upload_lotw(QSOAdif As String)
        If internet Then
            load_key()
            If key_lotw = "" Then Exit Function
            Dim objProc As System.Diagnostics.Process = New System.Diagnostics.Process

            objProc.StartInfo.FileName = "tqsl"
            ' Each value goes through QuoteArg, so paths or passwords containing spaces or quotes
            ' reach tqsl as single arguments.
            objProc.StartInfo.Arguments = "-p " & QuoteArg(key_lotw) & " -d -u -a compliant -x -l " & QuoteArg(lotw_loc) & " " & QuoteArg(QSOAdif)
            ' UseShellExecute must be False to redirect a stream. tqsl must then be found on the
            ' PATH or in the working folder.
            objProc.StartInfo.UseShellExecute = False
            objProc.StartInfo.RedirectStandardError = True
            ' The label shows a shell-style rendering of the command, not the argument string that
            ' is actually run.
            LblLotw.Text = "tqsl -p " & key_lotw & " -d -u -a compliant -x -l " & Chr(34) & lotw_loc & Chr(34) & " " & Chr(34) & QSOAdif & Chr(34) & " 2>LoTW_result.txt"
            Try
                objProc.Start()
            Catch exc As Exception
                ' If tqsl can't start, the error message takes the place of its output in the
                ' result file.
                File.WriteAllText("LoTW_result.txt", exc.Message & vbNewLine)
                Exit Function
            End Try
            ' Standard error is read to the end before WaitForExit, so a full pipe can't leave the
            ' process waiting on the reader.
            Dim errText As String = objProc.StandardError.ReadToEnd()
            objProc.WaitForExit()
            objProc.Close()
            File.WriteAllText("LoTW_result.txt", errText)
        End If

    End Function

    ''' <summary>
    ''' Quotes one argument for Windows command-line parsing. Backslashes are literal except before
    ''' a quote, where each must be doubled and the quote itself escaped. For example, a\"b becomes
    ''' "a\\\"b": one pending backslash gives 1*2+1 = 3, then the quote. C:\dir\ becomes "C:\dir\\",
    ''' so the closing quote is not escaped. Nothing gives "".
    ''' </summary>
    Private Shared Function QuoteArg(value As String) As String
        Dim sb As New System.Text.StringBuilder("""")
        Dim backslashes As Integer = 0
        For Each c As Char In If(value, "")
            ' Backslashes are counted, not written, until the next character shows whether they
            ' need doubling.
            If c = "\"c Then
                backslashes += 1
            ElseIf c = """"c Then
                sb.Append("\"c, backslashes * 2 + 1)
                backslashes = 0
                sb.Append(c)
            Else
                sb.Append("\"c, backslashes)
                backslashes = 0
                sb.Append(c)
            End If
        Next
        sb.Append("\"c, backslashes * 2)
        sb.Append(""""c)
        Return sb.ToString()
    End Function
    ''' <summary>
    ''' Inserts one record into the QRZ logbook when online and an API key is saved; the reply is
    ''' read and dropped.
    ''' </summary>
    Public Function Upload_QRZ(QSOAdif As String)
        If internet Then
            load_key()
            If qrz_api = "" Then Exit Function
            ' The body ends with CR LF, which ContentLength counts because it uses the full string
            ' length.
            Dim post_data As String = "KEY=" & qrz_api & "&ACTION=INSERT&ADIF=" & HttpUtility.UrlEncode(QSOAdif) & vbCrLf
            Dim request As WebRequest = Net.WebRequest.Create("https://logbook.qrz.com/api")
            request.Timeout = 5000
            request.Method = "POST"
            request.ContentType = "application/x-www-form-urlencoded"
            request.ContentLength = post_data.Length
            Dim writer As New StreamWriter(request.GetRequestStream)
            writer.Write(post_data)
            writer.Close()

            Dim resp As Net.HttpWebResponse
            Try
                resp = request.GetResponse
            Catch exc As Exception
                Exit Function
            End Try
            Dim stream As Stream = resp.GetResponseStream()
            Dim reader As New StreamReader(stream)
            Dim result As String = reader.ReadToEnd
            resp.Close()
        End If

    End Function
    ''' <summary>
    ''' Saves the current callsign and its seven settings, each to its own file named after
    ''' TxtCallSign, in the layout load_key reads back.
    ''' </summary>
    Private Sub BtnSaveKey_Click(sender As Object, e As EventArgs) Handles BtnSaveKey.Click
        ' CallSign.txt keeps the callsign itself, and the other files are keyed by it, so a
        ' changed callsign starts a fresh set of files.
        Dim fs As New StreamWriter("CallSign.txt")
        fs.WriteLine(TxtCallSign.Text)
        fs.Close()
        fs = New StreamWriter(TxtCallSign.Text & "_HRDLOG_key.txt")
        fs.WriteLine(TxtHRDLogKey.Text)
        fs.Close()
        fs = New StreamWriter(TxtCallSign.Text & "_CLUBLOG_key.txt")
        fs.WriteLine(TxtClubLogKey.Text)
        fs.Close()
        fs = New StreamWriter(TxtCallSign.Text & "_email.txt")
        fs.WriteLine(TxtEmail.Text)
        fs.Close()
        fs = New StreamWriter(TxtCallSign.Text & "_eQSL_key.txt")
        fs.WriteLine(TxteQSLKey.Text)
        fs.Close()
        fs = New StreamWriter(TxtCallSign.Text & "_lotw_key.txt")
        fs.WriteLine(TxtLoTWKey.Text)
        fs.Close()
        fs = New StreamWriter(TxtCallSign.Text & "_lotw_loc.txt")
        fs.WriteLine(TxtLoTWLoc.Text)
        fs.Close()
        fs = New StreamWriter(TxtCallSign.Text & "_qrz_API.txt")
        fs.WriteLine(TxtQrzAPI.Text)
        fs.Close()


    End Sub

    Private Sub BtnSaveServer_Click(sender As Object, e As EventArgs) Handles BtnSaveServer.Click
        Dim fs As New StreamWriter("Server.txt")
        fs.WriteLine(TxtServer.Text & ":" & TxtPort.Text)
        fs.Close()
        server_name = TxtServer.Text & ":" & TxtPort.Text
    End Sub

    ''' <summary>
    ''' Checked shows the settings in plain text; unchecked masks each one with *.
    ''' </summary>
    Private Sub ChkPassword_CheckedChanged(sender As Object, e As EventArgs) Handles ChkPassword.CheckedChanged
        If ChkPassword.Checked Then
            TxtHRDLogKey.PasswordChar = ""
            TxtClubLogKey.PasswordChar = ""
            TxtEmail.PasswordChar = ""
            TxteQSLKey.PasswordChar = ""
            TxtLoTWKey.PasswordChar = ""
            TxtLoTWLoc.PasswordChar = ""
            TxtQrzAPI.PasswordChar = ""
        Else
            TxtHRDLogKey.PasswordChar = "*"
            TxtClubLogKey.PasswordChar = "*"
            TxtEmail.PasswordChar = "*"
            TxteQSLKey.PasswordChar = "*"
            TxtLoTWKey.PasswordChar = "*"
            TxtLoTWLoc.PasswordChar = "*"
            TxtQrzAPI.PasswordChar = "*"
        End If

    End Sub
    ''' <summary>
    ''' Returns the public address as reported by the spot server, or the first local address when
    ''' the server can't be reached.
    ''' </summary>
    Public Function GetExternalIP()

        Dim url As String = "https://connect.spotserver.example/check_ip.php"
        Dim request As WebRequest = Net.WebRequest.Create(url)

        Dim Response As Net.HttpWebResponse
        Try
            Response = request.GetResponse
        Catch exc As Exception
            ' server_off marks the spot server as unreachable. The fallback is the first entry of
            ' the host's own address list.
            server_off = True
            Dim strHostName = Dns.GetHostName()
            Dim ipAddress As String = System.Net.Dns.GetHostEntry(strHostName).AddressList(0).ToString()
            GetExternalIP = ipAddress
            Exit Function
        End Try

        Dim dataStream As Stream = Response.GetResponseStream()
        Dim reader As New StreamReader(dataStream)
        Dim responseFromServer As String = reader.ReadToEnd()
        Response.Close()
        ' Everything after the first 18 characters of the reply is taken as the address, so the
        ' reply must be at least 18 characters long.
        pcip_ = responseFromServer.Substring(18, responseFromServer.Length - 18)
        Dim strHostName_ = System.Net.Dns.GetHostName()
        LblLocalIP.Text = Dns.GetHostEntry(strHostName_).AddressList(0).ToString()
        GetExternalIP = pcip_

    End Function

    ''' <summary>
    ''' Handles three keys before the focused control sees them: Ctrl+F5 shows the full form,
    ''' Ctrl+F2 opens the rig dialog, and Escape returns to the compact size. Returning True marks
    ''' these as handled; all other keys go to the base class.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        Select Case keyData
            Case Keys.Control Or Keys.F5
                Me.Width = 893
                Me.Height = 788
            Case Keys.Control Or Keys.F2
                Rig_Config.ShowDialog()
            Case Keys.Escape
                Me.Width = 290
                Me.Height = 265
                Exit Select
            Case Else
                Return MyBase.ProcessCmdKey(msg, keyData)
        End Select
        Return True
    End Function
    Private Sub chk_key()
        ' server_key_ is appended to every on-air request and spot string built in this class.
        server_key_ = "YOUR_SERVER_KEY"
    End Sub
    ''' <summary>
    ''' Checks the activator callsign, derives the band from the frequency, and logs in to the DX
    ''' cluster node with the operator's own call.
    ''' </summary>
    Private Sub BtnLogin_Click(sender As Object, e As EventArgs) Handles BtnLogin.Click
        'login to server
        index_callsign = Array.IndexOf(station_callsign, TxtDX.Text.Trim())
        ' An activator found in station_callsign is accepted outright. Otherwise a contest event
        ' accepts any callsign, a personal event only the operator's own, and any other event
        ' rejects it. A rejection sets isForbidden, which makes Upload_Server_melmefen keep
        ' records local.
        isForbidden = False
        If index_callsign > -1 Then
            TxtDX.ForeColor = Color.Black
            TxtCallSign.Text = TxtDX.Text
            create_dataQSO()
            load_key()
        Else
            My.Computer.Audio.PlaySystemSound(SystemSounds.Beep)
            If Not ispersonal Then
                If Not iscontest Then
                    TxtDX.ForeColor = Color.Red
                    FormMessage.LblMessage.Text = TxtDX.Text & " bukan Activator valid" & vbNewLine & TxtDX.Text & " is not valid Activator"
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
                    FormMessage.LblMessage.Text = TxtDX.Text & " bukan Activator valid" & vbNewLine & TxtDX.Text & " is not valid Activator"
                    FormMessage.ShowDialog()
                    isForbidden = True
                    TxtDX.Focus()
                    Exit Sub
                Else
                    TxtDX.ForeColor = Color.Black
                    TxtDX.Text = TxtMyCall.Text
                    load_key()
                End If
            End If

        End If

        ' Removing both separators turns the entry into a kHz count, e.g. "14.074" becomes 14074,
        ' and dividing by 1000 gives 14.074 MHz for check_band.
        TxtFreq.Text = TxtFreq.Text.Replace(",", "")
        TxtFreq.Text = TxtFreq.Text.Replace(".", "")
        band = check_band(Val(TxtFreq.Text) / 1000)
        LblBand.Text = band.ToUpper
        If band = "" Then
            MsgBox("Kesalahan mengisi Frekuensi")
            TxtFreq.Focus()
            Exit Sub
        End If
        If CboMode.Text = "" Then
            MsgBox("Mode harus diisi")
            CboMode.Focus()
            Exit Sub
        End If

        ' Connect_to_node reports its own socket errors. The first write after it is what detects
        ' a node that didn't connect.
        Connect_to_node()
        Try
            ' The node receives the callsign as the first line, then set/name.
            WriteSpotLine(TxtMyCall.Text)
        Catch ex As Exception
            MsgBox("Error Login, no internet")
            Exit Sub
        End Try

        Try
            WriteSpotLine("set/name " & TxtMyCall.Text)
            ' A red button signals a logged-in session and enables the spot button.
            BtnLogin.BackColor = Color.Red
            BtnDXCluster.Enabled = True
        Catch ex As Exception
            MsgBox("Error Login, no internet")
            BtnLogin.BackColor = Color.White
            BtnDXCluster.Enabled = False
            Exit Sub
        End Try

    End Sub
    ''' <summary>
    ''' Validates the activator and entry fields as the login button does and sends a DX spot while
    ''' the cluster link is up. It registers the station as on air with the spot server when call,
    ''' activator, frequency or mode differ from the last registration.
    ''' </summary>
    Private Sub BtnDXCluster_Click(sender As Object, e As EventArgs) Handles BtnDXCluster.Click
        status_onair = False
        TxtMessage.Text = login_nama(selected_combo)
        If TxtMyCall.Text = "" Then
            MsgBox("Your Call harus diisi")
            TxtMyCall.Focus()
            Exit Sub
        End If


        If TxtDX.Text = "" Then
            MsgBox("Activator harus diisi")
            TxtDX.Focus()
            Exit Sub
        End If
        index_callsign = Array.IndexOf(station_callsign, TxtDX.Text.Trim())
        isForbidden = False
        If index_callsign > -1 Then
            TxtDX.ForeColor = Color.Black
            TxtCallSign.Text = TxtDX.Text
            create_dataQSO()
            load_key()
        Else
            If Not ispersonal Then
                If Not iscontest Then
                    TxtDX.ForeColor = Color.Red
                    FormMessage.LblMessage.Text = TxtDX.Text & " bukan Activator valid" & vbNewLine & TxtDX.Text & " is not valid Activator"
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
                    FormMessage.LblMessage.Text = TxtDX.Text & " bukan Activator valid" & vbNewLine & TxtDX.Text & " is not valid Activator"
                    FormMessage.ShowDialog()
                    isForbidden = True
                    TxtDX.Focus()
                    Exit Sub
                Else
                    TxtDX.ForeColor = Color.Black
                    TxtDX.Text = TxtMyCall.Text
                    load_key()
                End If
            End If
        End If

        If TxtFreq.Text = "" Then
            MsgBox("Frekuensi harus diisi")
            TxtFreq.Focus()
            Exit Sub
        End If
        ' Uses the same normalisation as at login, so TxtFreq holds the kHz digits used in both
        ' the spot and the on-air record.
        TxtFreq.Text = TxtFreq.Text.Replace(".", "")
        TxtFreq.Text = TxtFreq.Text.Replace(",", "")
        band = check_band(Val(TxtFreq.Text) / 1000)
        LblBand.Text = band.ToUpper
        If band = "" Then
            MsgBox("Kesalahan mengisi Frekuensi")
            TxtFreq.Focus()
            Exit Sub
        End If
        If CboMode.Text = "" Then
            MsgBox("Mode harus dipilih")
            CboMode.Focus()
            Exit Sub
        End If

        If band = "" Then
            MsgBox("Periksa Frekuensi")
            Exit Sub
        End If

        ' Spot_on is set by a successful node connection or spot write.
        If Spot_on Then write_spot_dx(TxtFreq.Text, TxtDX.Text)

        ' The band is derived from the frequency, so a band change shows up as a frequency change.
        ' _de, _dx, _band, _mode and _freq hold the last registered station.
        If TxtMyCall.Text <> _de Or TxtDX.Text <> _dx Or TxtFreq.Text <> _freq Or CboMode.Text <> _mode Then
            chk_OnAir_json()

            ' The key format matches chk_OnAir_json: "CALL MODE BAND" in upper case, e.g. "CALL
            ' FT8 20M". Only other operators' stations are listed, so re-registering one's own
            ' station is not blocked.
            Dim _station_callsign As String = TxtDX.Text.Trim() & " " & CboMode.Text & " " & LblBand.Text
            _station_callsign = _station_callsign.ToUpper
            Dim index_callsign = Array.IndexOf(onair_callsign, _station_callsign)
            If index_callsign > -1 Then

                TxtDX.ForeColor = Color.Red
                MsgBox(_station_callsign & " is already on air, [op :  " & onair_operator(index_callsign) & "]")

                ' On a clash, the previous registration's values are put back, and the operator
                ' call is reset from the event form.
                TxtMyCall.Text = FormEvent.TxtMyCall.Text
                TxtDX.Text = _dx
                load_key()
                LblBand.Text = _band
                CboMode.Text = _mode
                TxtFreq.Text = _freq
                TxtMyCall.Focus()
                Exit Sub
            End If
            status_onair = True

            status_data = 0
            ' When there is an earlier registration, it is first sent with active=0;
            ' Spot_status_data 0 also makes Upload_OnAir use the update endpoint.
            If _de <> "" Then
                Spot_status_data = 0
                send_online = "station_callsign=" & _dx & "&operator=" & _de & "&band=" & _band.ToUpper & "&freq=" & _freq & "&mode=" & _mode & "&event_code=" & login_code(selected_combo) & "&active=" & Spot_status_data & "&netbiosname=" & pcname_.Trim.ToUpper & "&pcip=" & pcip_.Trim & "&note=Test&token=" & data_token & "&server_key=" & server_key_
                ' All spaces are removed, including the one in "&operator =" of the next string,
                ' which becomes "&operator=".
                send_online = send_online.Replace(" ", "")
                Upload_OnAir(send_online)
            End If
            ' The new station then goes to the add endpoint with active=1.
            Spot_status_data = 1
            send_online = "station_callsign=" & TxtDX.Text & "&operator =" & TxtMyCall.Text & "&band=" & LblBand.Text.ToUpper & "&freq=" & TxtFreq.Text & "&mode=" & CboMode.Text & "&event_code=" & login_code(selected_combo) & "&active=" & Spot_status_data & "&netbiosname=" & pcname_.Trim.ToUpper & "&pcip=" & pcip_.Trim & "&note=Test&token=" & data_token & "&server_key=" & server_key_
            send_online = send_online.Replace(" ", "")
            Upload_OnAir(send_online)
            ' These values become the comparison baseline for the next click.
            _de = TxtMyCall.Text
            _dx = TxtDX.Text
            _band = LblBand.Text
            _mode = CboMode.Text
            _freq = TxtFreq.Text
            Spot_on = True
            LblSpot.Text = Spot_on
            My.Computer.Audio.PlaySystemSound(SystemSounds.Asterisk)
            ' Refreshes spot_list after the change.
            chk_spot_id_json()
            send_spot = "de_callsign =" & TxtMyCall.Text.Replace(" ", "") & "&dx_callsign=" & TxtDX.Text & "&frequency=" & TxtFreq.Text & "&msg_spot=" & TxtMessage.Text & "&server_key=" & server_key_

        End If

    End Sub
    ''' <summary>
    ''' Opens a fresh TCP session to the node chosen in CboServerSPOT, closing any open one first,
    ''' and starts the background reader.
    ''' </summary>
    Private Sub Connect_to_node()
        Try

            If Not IsNothing(NetWorkProtocolClient) Then
                If NetWorkProtocolClient.Connected Then
                    Disconnect()
                End If
            End If
            If Not IsNothing(SPOTServerName) Then
                NetWorkProtocolClient = New Net.Sockets.TcpClient(SPOTServerName, SPOTPortNumber)
                If NetWorkProtocolClient.Connected Then
                    ' The wait state is cleared before the reader thread starts, so the reader
                    ' can't act on a string left from an earlier session.
                    WaitForString = Nothing
                    WaitForStringEvent.Reset()
                    NetWorkProtocolClient.NoDelay = True
                    ServerStream = NetWorkProtocolClient.GetStream
                    ' Blocking reads return after at most one second, so the reader thread is
                    ' never stuck on a silent connection.
                    ServerStream.ReadTimeout = 1000
                    DoReader = True
                    ReaderThread = New Thread(AddressOf ReaderTask)
                    ' A background thread does not keep the process alive when the form closes.
                    ReaderThread.IsBackground = True
                    ReaderThread.Priority = ThreadPriority.AboveNormal
                    ReaderThread.Start()
                    Spot_on = True
                End If
            End If

        Catch ex As Net.Sockets.SocketException
            ' Only socket errors are caught here. Spot_on False keeps BtnDXCluster_Click from
            ' calling write_spot_dx.
            MsgBox("Error connecting to DX Cluster")
            Spot_on = False
        End Try

    End Sub
    ''' <summary>
    ''' Sends the spot line "DX &lt;freq&gt; &lt;activator&gt; &lt;message&gt;-&lt;mode&gt;" built
    ''' from the form fields. It then prepends the line, stamped with UTC time, to the own-spot list
    ''' so the newest is first.
    ''' </summary>
    Private Sub write_spot_dx(_freq_ As String, _dx_ As String)
        Dim Spot_string_dx = "DX " & TxtFreq.Text & " " & TxtDX.Text & " " & TxtMessage.Text & "-" & CboMode.Text
        Try
            WriteSpotLine(Spot_string_dx)
            RtbMySpot.Text = Spot_string_dx & " " & Now.ToUniversalTime.ToString("dd--MM-yyyy HH:mm") & "-" & vbNewLine & RtbMySpot.Text
            Spot_on = True
        Catch ex As Exception
            Spot_on = False
        End Try
        ' Spot_on records whether the last write worked.
        LblSpot.Text = Spot_on
    End Sub

    ''' <summary>
    ''' Posts an on-air record to the spot server, using the update endpoint when Spot_status_data
    ''' is 0 and the add endpoint otherwise. Returns False when a request stage fails, and Nothing
    ''' otherwise.
    ''' </summary>
    Public Function Upload_OnAir(Send_string As String)

        If ChkLogTXT.Checked Then
            Dim log_line As String = Send_string
            ' The log line is cut before &token=, dropping the token and the server key that
            ' follow it in the strings BtnDXCluster_Click builds.
            Dim token_pos As Integer = InStr(log_line, "&token=")
            If token_pos > 0 Then log_line = Strings.Left(log_line, token_pos - 1)
            Using sw As StreamWriter = New StreamWriter("new_spot.txt", True)
                sw.WriteLine(log_line)
            End Using
        End If
        Dim request As WebRequest
        Try
            If Spot_status_data = 0 Then
                request = Net.WebRequest.Create("http://api.spotserver.example:3000/spot/update?" & Send_string)
            Else
                request = Net.WebRequest.Create("http://api.spotserver.example:3000/spot/add?" & Send_string)
            End If
            request.Timeout = 5000
            request.Method = "POST"
            request.ContentType = "application/x-www-form-urlencoded"
            request.ContentLength = System.Text.Encoding.UTF8.GetByteCount(Send_string)
        Catch exc As Exception
            Upload_OnAir = False
            Exit Function
        End Try

        Dim writer As StreamWriter
        Try
            writer = New StreamWriter(request.GetRequestStream)
            writer.Write(Send_string)
            writer.Close()
        Catch exc As Exception
            Upload_OnAir = False
            Exit Function
        End Try

        Dim resp As Net.HttpWebResponse
        Try
            resp = request.GetResponse
        Catch exc As Exception
            Upload_OnAir = False
            Exit Function
        End Try

        Dim stream As Stream
        Try
            stream = resp.GetResponseStream()
        Catch exc As Exception
            Upload_OnAir = False
            Exit Function
        End Try

        ' Reading the reply only completes the exchange; errors here don't change the result.
        Try
            Dim reader As New StreamReader(stream)
            Dim result As String = reader.ReadToEnd
            resp.Close()
        Catch exc As Exception
        End Try

    End Function


    ''' <summary>
    ''' Splits "host:port" at the first colon. For example, "host:7300" gives pos 4, Left of 4 =
    ''' "host", and Right of 9 - 4 - 1 = 4 characters = "7300".
    ''' </summary>
    Private Sub set_server()
        Dim pos As Integer = CboServerSPOT.Text.IndexOf(":")
        SPOTServerName = Strings.Left(CboServerSPOT.Text, pos)
        SPOTPortNumber = Strings.Right(CboServerSPOT.Text, CboServerSPOT.Text.Length - pos - 1)

    End Sub

    ''' <summary>
    ''' Uses the same split as set_server, so picking an entry redirects the next Connect_to_node.
    ''' </summary>
    Private Sub CboServerSPOT_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CboServerSPOT.SelectedIndexChanged
        Dim pos As Integer = CboServerSPOT.Text.IndexOf(":")
        SPOTServerName = Strings.Left(CboServerSPOT.Text, pos)
        SPOTPortNumber = Strings.Right(CboServerSPOT.Text, CboServerSPOT.Text.Length - pos - 1)

    End Sub

    ' The spot server's active spots of the event, as chk_spot_id_json last read them.
    Private spot_list As New JArray

    ''' <summary>
    ''' Replaces station_callsign with the event's activator list from the spot server, and keeps
    ''' the old list on any error. .Result blocks the calling thread until the reply arrives.
    ''' </summary>
    Public Sub chk_activator_json()
        Try
            Dim activators As JArray = JArray.Parse(client.GetStringAsync("http://api.spotserver.example:3000/event/activators?event_code=" & HttpUtility.UrlEncode(login_code(selected_combo))).Result)
            station_callsign = activators.Select(Function(a) a.ToString).ToArray
        Catch ex As Exception
        End Try
    End Sub

    Public Sub chk_spot_id_json()
        Try
            ' On any error the list becomes empty, so callers see no active spots rather than
            ' stale ones.
            spot_list = JArray.Parse(client.GetStringAsync("http://api.spotserver.example:3000/spot/list?event_code=" & HttpUtility.UrlEncode(login_code(selected_combo))).Result)
        Catch ex As Exception
            spot_list = New JArray
        End Try
    End Sub

    ''' <summary>
    ''' Lists the stations that other operators have on air, as "CALL MODE BAND".
    ''' </summary>
    Public Sub chk_OnAir_json()
        ' Both arrays come from the same filtered sequence, so onair_operator(i) is the operator
        ' of onair_callsign(i).
        chk_spot_id_json()
        Dim others = spot_list.Where(Function(s) s.Value(Of String)("operator") <> TxtMyCall.Text).ToArray
        onair_callsign = others.Select(Function(s) (s.Value(Of String)("station_callsign") & " " & s.Value(Of String)("mode") & " " & s.Value(Of String)("band")).ToUpper).ToArray
        onair_operator = others.Select(Function(s) s.Value(Of String)("operator")).ToArray
    End Sub

    ''' <summary>
    ''' Finds the first active spot matching the current activator, band and mode, ignoring case,
    ''' and stores its spot_id, or "" when none matches.
    ''' </summary>
    Public Sub search_spot_id()
        chk_spot_id_json()
        Dim spot = spot_list.FirstOrDefault(Function(s) String.Equals(s.Value(Of String)("station_callsign"), TxtDX.Text, StringComparison.OrdinalIgnoreCase) _
            AndAlso String.Equals(s.Value(Of String)("band"), LblBand.Text, StringComparison.OrdinalIgnoreCase) _
            AndAlso String.Equals(s.Value(Of String)("mode"), CboMode.Text, StringComparison.OrdinalIgnoreCase))
        spot_id_active = If(spot Is Nothing, "", spot("spot_id").ToString)
    End Sub

    ''' <summary>
    ''' Mails the text to the address saved for the callsign, through the SMTP server of App.config.
    ''' </summary>
    Public Sub SendEmail(body As String, subject As String)
        ' No saved address means no mail. Send errors are swallowed so the logging callers carry
        ' on.
        If a_email = "" Then Exit Sub
        Try
            Using smtp As New SmtpClient, mail As New MailMessage
                mail.To.Add(a_email)
                mail.Subject = subject
                mail.Body = body
                smtp.Send(mail)
            End Using
        Catch ex As Exception
        End Try
    End Sub

End Class
