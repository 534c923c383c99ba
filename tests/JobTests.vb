Imports System.Net
Imports Newtonsoft.Json.Linq

''' <summary>
''' One test a job of shared/JOBS.md, through the running program and the stand-ins.
''' </summary>
Public Class JobTests
    ''' <summary>
    ''' xUnit builds a new JobTests for each Fact, so TheApp.Start is called before every test.
    ''' Several tests put changed settings back at their end or in Finally, because later tests read
    ''' the same Main form and files.
    ''' </summary>
    Public Sub New()
        TheApp.Start()
    End Sub

    ''' <summary>
    ''' Builds the ADIF contact that SendUdp delivers, using time as both time_on and time_off; the
    ''' record id the program makes from it is checked in the JTDX test as the source name plus
    ''' qso_date and time_on.
    ''' </summary>
    Private Function Contact(call_sign As String, time As String) As String
        Return Adif("call " & call_sign, "gridsquare PM95", "mode FT8", "rst_sent -10", "rst_rcvd -12", "qso_date 20261216",
                    "time_on " & time, "qso_date_off 20261216", "time_off " & time, "band 20m", "freq 14.075123", "station_callsign YB0ACT")
    End Function

    ''' <summary>
    ''' Waits for the ACT26 record whose call field matches. StubServer stores each /logs/add query
    ''' as it came, so the field names are the ones the program sent. Lambdas given to WaitFor
    ''' return Nothing while their condition is unmet, throughout this class.
    ''' </summary>
    Private Function Logged(call_sign As String) As JToken
        Return WaitFor(Function() LogServer("ACT26").FirstOrDefault(Function(r) r.Value(Of String)("call") = call_sign))
    End Function

    <Fact>
    Public Sub StartAsksForTheEventAndGetsReady()
        Assert.Equal("YB0ACT", Ui(Function() Main.TxtMyCall.Text))
        Assert.Equal({"YB0ACT", "YB1ACT", "YB2ACT"}, station_callsign)
        Assert.Equal("tok-act26", data_token)
        Assert.Equal("api.dxlog.example:3000", server_name)
        ' StubServer's connect host answers with the caller's address, and every listener is bound
        ' to loopback, so the shown PC address is 127.0.0.1.
        Assert.Equal("127.0.0.1", Ui(Function() Main.LblPCIP.Text))
        Assert.True(Ui(Function() Main.BtnStop.Enabled AndAlso Not Main.BtnStart.Enabled))
        ' The local log keeps one table per station callsign, named CALL_ plus the call; the later
        ' Rows queries on CALL_YB0ACT rely on this.
        Assert.Contains("CALL_YB0ACT", Rows("SELECT name FROM sqlite_master WHERE type = 'table'"))
        Assert.True(Ui(Function() Application.OpenForms.OfType(Of FormLogo).Any(Function(f) f.Visible)))

        ' With the server not active the window closes, and nothing of Load runs after that.
        Dialogs.Clear()
        ' Dialogs was cleared just above, so only a message raised by this second form can match
        ' the check below.
        Dim off = SecondForm(Sub(f) f.server_off = True)
        Assert.Contains(Dialogs, Function(d) d.Contains("Server not active"))
        Assert.False(Ui(Function() off.TimerRunning.Enabled OrElse off.TimerInternet.Enabled))
    End Sub

    <Fact>
    Public Sub N1mmContactIsAddedReplacedAndDeleted()
        ' N1MM sends frequencies in tens of hertz, so rxfreq 1420000 is 14.200 MHz: it is stored
        ' as 14.200 and filed under 20M. The mode USB is stored and spotted as SSB, as the checks
        ' below expect.
        Dim fields = {"timestamp 2026-12-16 03:30:00", "mycall YB0ACT", "rxfreq 1420000", "txfreq 1420000", "operator X", "mode USB",
                      "call JA2NM", "snt 59", "sntnr 1", "rcv 59", "rcvnr 7", "gridsquare "}
        ' The id n1mm-1 becomes the log record id. StubServer keys records by event code and id,
        ' so the later replace overwrites this record and the later delete removes it.
        SendUdp(N1mm("contactinfo", "n1mm-1", fields))
        Assert.Equal("59", Logged("JA2NM").Value(Of String)("snt"))
        Assert.Contains(Spots("ACT26"), Function(s) s.Value(Of String)("station_callsign") = "YB0ACT" AndAlso s.Value(Of String)("mode") = "SSB")
        Assert.Equal({"20261216033000|JA2NM|YB0ACT|20M|14.200|SSB|59|YB0ACT|59|YB0ACT|1|7|1797391800"},
                     Rows("SELECT * FROM CALL_YB0ACT WHERE callsign = 'JA2NM'"))

        ' Only snt changes, from 59 to 55, so the replace must update both the server record and
        ' the local rst column.
        SendUdp(N1mm("contactreplace", "n1mm-1", fields.Select(Function(f) If(f = "snt 59", "snt 55", f)).ToArray))
        Assert.NotNull(WaitFor(Function() LogServer("ACT26").FirstOrDefault(Function(r) r.Value(Of String)("snt") = "55")))
        Assert.Equal({"55"}, Rows("SELECT rst FROM CALL_YB0ACT WHERE callsign = 'JA2NM'"))

        SendUdp(N1mm("contactdelete", "n1mm-1", fields))
        ' The lambda returns Nothing while a record with id n1mm-1 is still listed, so the wait
        ' ends once the delete has reached the server.
        Assert.NotNull(WaitFor(Function() If(LogServer("ACT26").Any(Function(r) r.Value(Of String)("id") = "n1mm-1"), Nothing, "gone")))
        Assert.Empty(Rows("SELECT * FROM CALL_YB0ACT WHERE callsign = 'JA2NM'"))
    End Sub

    <Fact>
    Public Sub JtdxRecordGoesToLogServerSpotServerAndLocalLog()
        ' Controls are touched on the UI thread only, as .NET checks under a debugger.
        Control.CheckForIllegalCrossThreadCalls = True
        Try
            SendUdp(Contact("JA1JT", "021500"))
        Finally
            ' The flag is shared by the whole process, so it is turned off again even if sending
            ' fails, and the other tests run as before.
            Control.CheckForIllegalCrossThreadCalls = False
        End Try
        Dim record = Logged("JA1JT")
        Assert.NotNull(record)
        Assert.Equal("tok-act26", record.Value(Of String)("token"))
        ' The id is the source name followed by qso_date and time_on from Contact, which are
        ' 20261216 and 021500.
        Assert.Equal("JTDX-WSJTX-MSHV 20261216021500", record.Value(Of String)("id"))
        Assert.Contains(Spots("ACT26"), Function(s) s.Value(Of String)("station_callsign") = "YB0ACT" AndAlso s.Value(Of String)("band") = "20M")
        ' The frequency 14.075123 is kept to three decimals as 14.075. The two columns that held 1
        ' and 7 for the N1MM contact are empty here.
        Assert.Equal({"20261216021500|JA1JT|YB0ACT|20M|14.075|FT8|-10|YB0ACT|-12|YB0ACT|||1797387300"},
                     Rows("SELECT * FROM CALL_YB0ACT WHERE callsign = 'JA1JT'"))
    End Sub

    <Fact>
    Public Sub UnsentContactIsQueuedMailedResentAndCleared()
        ' This upload string carries the ACT26 code and its token, so the log server accepts it
        ' once it is resent.
        Dim kirim = "call=JA4UN&event_code=ACT26&token=tok-act26&id=un-1"
        Ui(Sub()
               Main.TxtCallSign.Text = "YB0ACT"
               Main.TxtEmail.Text = "yb0act@example.org"
               Main.BtnSaveKey.PerformClick()
               Main.load_key()
               Main.LblBand.Text = "20M"
               ' No StubServer port is 3001, so the upload sent while this port is saved fails and
               ' the contact is queued; the same call then saves port 3000 back.
               Main.TxtPort.Text = "3001"
               Main.BtnSaveServer.PerformClick()
               Main.status_data = 0
               Main.Upload_Server_melmefen(kirim)
               Main.TxtPort.Text = "3000"
               Main.BtnSaveServer.PerformClick()
           End Sub)
        ' The queued row is the upload string followed by " <contactinfo>", and Error_msg keeps
        ' the failure as the same string followed by " ERR:".
        Assert.Contains(kirim & " <contactinfo>", Rows("SELECT * FROM UnsentQSO"))
        Assert.Contains(Rows("SELECT * FROM Error_msg"), Function(r) r.StartsWith(kirim & " ERR:"))
        ' The alert mail is found by its To line, which holds the address saved with BtnSaveKey
        ' above.
        Assert.NotNull(WaitFor(Function() If(File.ReadAllText(StubFile("smtp.log")).Contains("To: yb0act@example.org"), "mailed", Nothing)))

        Ui(Sub()
               Main.check_internet()
               Main.check_UnsentQSO()
           End Sub)
        ' With port 3000 restored, check_UnsentQSO resends the queued contact: JA4UN reaches the
        ' log server and its row leaves UnsentQSO.
        Assert.NotNull(Logged("JA4UN"))
        Assert.DoesNotContain(kirim & " <contactinfo>", Rows("SELECT * FROM UnsentQSO"))

        ' A computer name beyond ASCII takes more bytes than characters.
        Ui(Sub() Main.Upload_Server_melmefen("call=JA4NA&event_code=ACT26&token=tok-act26&id=na-1&netbiosname=PC-MÜLLER"))
        Assert.NotNull(Logged("JA4NA"))
        ' Ü takes two bytes in UTF-8, so the body is one byte longer than its character count.
        ' ServeHttp reads exactly Content-Length bytes, so a length counted in characters would
        ' cut the last byte and the log would end in PC-MÜLLE instead.
        Assert.Contains(File.ReadAllLines(StubFile("server.log")), Function(l) l.Contains("body=[call=JA4NA&") AndAlso l.Contains("netbiosname=PC-MÜLLER]"))

        ' A row is queued directly so that BtnClearUnsent has something to remove.
        Main.fill_UnsentQSO_log("call=JA4CL", 0)
        Ui(Sub() Main.BtnClearUnsent.PerformClick())
        Assert.Empty(Rows("SELECT * FROM UnsentQSO"))
    End Sub

    <Fact>
    Public Sub AutoUploadSendsTheContactToEveryOnlineLog()
        ' StubServer refuses an upload that lacks its credential. HRDLog needs the code, Club Log
        ' the email and the password, and QRZ the key. eQSL needs the user and password in the
        ' ADIF header. Every key is filled here before auto upload is turned on.
        Ui(Sub()
               Main.TxtCallSign.Text = "YB0ACT"
               Main.TxtHRDLogKey.Text = "hrd-code"
               Main.TxtClubLogKey.Text = "club-pass"
               Main.TxtEmail.Text = "yb0act@example.org"
               Main.TxteQSLKey.Text = "eqsl-pass"
               Main.TxtLoTWKey.Text = "lotw-pass"
               Main.TxtLoTWLoc.Text = "Home"
               Main.TxtQrzAPI.Text = "qrz-key"
               Main.BtnSaveKey.PerformClick()
               Main.ChkAutoUpload.Checked = True
           End Sub)
        Try
            File.Delete("LoTW_result.txt")
            ' Changing -10 to +05 shows whether the plus sign survives. StubServer reads form
            ' bodies with "+" as a space, so a plus that is not encoded would arrive as
            ' <RST_SENT:3> 05.
            SendUdp(Contact("JA5UP", "051500").Replace("-10", "+05"))
            For Each host In {"robot.hrdlog.net", "clublog.org", "www.eqsl.cc", "logbook.qrz.com"}
                ' <CALL:5> is the ADIF length prefix, five characters for JA5UP. Each host's
                ' /uploads path lists the records it accepted, one per line.
                Assert.NotNull(WaitFor(Function() If(GetText("http://" & host & "/uploads").Contains("<CALL:5>JA5UP "), host, Nothing)))
                Assert.Contains("<RST_SENT:3>+05 ", GetText("http://" & host & "/uploads"))
            Next
            ' The LoTW result file was deleted before sending, so the TQSL text found in it comes
            ' from this upload.
            Assert.Contains("TQSL", WaitFor(Function() If(File.Exists("LoTW_result.txt"), File.ReadAllText("LoTW_result.txt"), Nothing)))
        Finally
            Ui(Sub() Main.ChkAutoUpload.Checked = False)
        End Try
    End Sub

    <Fact>
    Public Sub KeysAreSavedPerCallsignReadBackAndShown()
        Ui(Sub()
               Main.TxtCallSign.Text = "YB6KEY"
               Main.TxtHRDLogKey.Text = "h6"
               Main.TxtLoTWKey.Text = "l6"
               Main.TxtLoTWLoc.Text = "Loc 6"
               Main.TxtQrzAPI.Text = "q6"
               Main.BtnSaveKey.PerformClick()
               ' The HRDLog and QRZ boxes are blanked after saving, so the values checked below
               ' can only come back through load_key reading what was saved for YB6KEY.
               Main.TxtHRDLogKey.Text = ""
               Main.TxtQrzAPI.Text = ""
               Main.load_key()
           End Sub)
        Assert.Equal({"h6", "l6", "Loc 6", "q6"}, {Main.key_hrdlog, Main.key_lotw, Main.lotw_loc, Main.qrz_api})
        Assert.Equal("q6", Ui(Function() Main.TxtQrzAPI.Text))
        Ui(Sub() Main.ChkPassword.Checked = True)
        Assert.Equal(ControlChars.NullChar, Ui(Function() Main.TxtQrzAPI.PasswordChar))
        Ui(Sub() Main.ChkPassword.Checked = False)
        Assert.Equal("*"c, Ui(Function() Main.TxtQrzAPI.PasswordChar))
        Ui(Sub() Main.TxtCallSign.Text = "YB0ACT")
    End Sub

    <Fact>
    Public Sub SavedLogServerAddressIsReadAtTheNextStart()
        Ui(Sub()
               Main.TxtServer.Text = "logs.example"
               Main.TxtPort.Text = "3100"
               Main.BtnSaveServer.PerformClick()
           End Sub)
        Assert.Equal("logs.example:3100", server_name)
        ' The second form's boxes must show the server and port saved above, not the ones it
        ' started with.
        Dim second = SecondForm()
        Assert.Equal({"logs.example", "3100"}, Ui(Function() {second.TxtServer.Text, second.TxtPort.Text}))
        Ui(Sub()
               second.Close()
               Main.TxtServer.Text = "api.dxlog.example"
               Main.TxtPort.Text = "3000"
               Main.BtnSaveServer.PerformClick()
           End Sub)
        ' Server.txt holds a single line after saving again, so each save replaces the address
        ' rather than adding to it.
        Assert.Equal({"api.dxlog.example:3000"}, File.ReadAllLines("Server.txt"))
    End Sub

    <Fact>
    Public Sub OnAirLogsIntoTheClusterNode()
        Ui(Sub()
               Main.TxtDX.Text = "YB0ACT"
               Main.TxtFreq.Text = "14.200"
               Main.CboMode.Text = "SSB"
               ' Login connects to the cluster node, which StubServer serves on ports 7300, 7373
               ' and 8000; the check below expects 7373.
               Main.BtnLogin.PerformClick()
           End Sub)
        Assert.True(Main.IsConnected)
        Assert.EndsWith(":7373", Main.ConnectedTo)
        Assert.NotNull(WaitFor(Function() Main.GetPipeHandle))
        ' The wait starts first, and a line is sent 200 ms later. The node answers every line,
        ' even an unknown command such as help, with a fresh prompt containing de STANDIN.
        Dim prompt = Task.Run(Function() Main.WaitFor("de STANDIN", 5000))
        Thread.Sleep(200)
        Main.WriteSpot("help" & vbCrLf)
        Assert.True(prompt.Result)
        Assert.NotNull(WaitFor(Function() If(Ui(Function() Main.RtbMessage.Text).Contains("STANDIN"), "shown", Nothing)))
        Assert.True(Ui(Function() Main.BtnDXCluster.Enabled))
        Main.Disconnect()
        Assert.False(Main.IsConnected)
        ' After Disconnect, ConnectedTo holds the text Nothing rather than an address.
        Assert.Equal("Nothing", Main.ConnectedTo)
    End Sub

    <Fact>
    Public Sub SpotDxPutsTheStationOnAirUnlessAnotherOperatorHasIt()
        Ui(Sub()
               Main.TxtDX.Text = "YB1ACT"
               ' The frequency 7074 is in kHz, so the spot goes under 40M, the band where the
               ' check below finds it.
               Main.TxtFreq.Text = "7074"
               Main.CboMode.Text = "FT8"
               Main.BtnLogin.PerformClick()
               Main.BtnDXCluster.PerformClick()
               Main.search_spot_id()
           End Sub)
        Assert.StartsWith("DX 7074 YB1ACT Activator Event 2026-FT8", Ui(Function() Main.RtbMySpot.Text))
        Dim mine = Spots("ACT26").FirstOrDefault(Function(s) s.Value(Of String)("station_callsign") = "YB1ACT" AndAlso s.Value(Of String)("band") = "40M")
        ' The spot carries the logged-in call YB0ACT as operator, and spot_id_active holds the
        ' spot_id that StubServer gave it.
        Assert.Equal({"YB0ACT", "FT8", mine.Value(Of String)("spot_id")}, {mine.Value(Of String)("operator"), mine.Value(Of String)("mode"), spot_id_active})

        ' YB9OTH puts YB2ACT on air on the same band and mode, so switching to YB2ACT must be
        ' refused. StubServer matches spots on station, operator, band and mode, so a YB0ACT spot
        ' would be a separate record; the last check rules that out.
        Post("http://api.spotserver.example:3000/spot/add?event_code=ACT26&station_callsign=YB2ACT&operator=YB9OTH&band=40M&mode=FT8&freq=7074")
        Dialogs.Clear()
        Ui(Sub()
               Main.TxtDX.Text = "YB2ACT"
               Main.BtnDXCluster.PerformClick()
           End Sub)
        Assert.Contains(Dialogs, Function(d) d.Contains("YB2ACT FT8 40M is already on air, [op :  YB9OTH]"))
        Assert.Equal("YB1ACT", Ui(Function() Main.TxtDX.Text))
        Assert.DoesNotContain(Spots("ACT26"), Function(s) s.Value(Of String)("station_callsign") = "YB2ACT" AndAlso s.Value(Of String)("operator") = "YB0ACT")
        Main.Disconnect()
    End Sub

    <Fact>
    Public Sub ChangingTheEventTakesStationsOffAirAndReloadsActivators()
        ' A YB2ACT 15M CW spot by YB0ACT is set up so that the event change has a station to take
        ' off air.
        Post("http://api.spotserver.example:3000/spot/add?event_code=ACT26&station_callsign=YB2ACT&operator=YB0ACT&band=15M&mode=CW&freq=21010")
        Ui(Sub()
               Main.TxtDX.Text = "YB2ACT"
               Main.TxtFreq.Text = "21010"
               Main.CboMode.Text = "CW"
               Main.LblBand.Text = "15M"
           End Sub)
        Try
            ' Event index 2 is a contest whose only station is YB9CON. Index 0 is picked again in
            ' Finally, so later tests see ACT26.
            EventIndex = 2
            Raise(Main.PictEvent, "OnClick", EventArgs.Empty)
            Assert.True(iscontest)
            Assert.Equal({"YB9CON"}, station_callsign)
            ' StubServer lists only active spots and never deletes one, so a missing YB2ACT 15M
            ' spot means the program sent an update with active=0.
            Assert.DoesNotContain(Spots("ACT26"), Function(s) s.Value(Of String)("station_callsign") = "YB2ACT" AndAlso s.Value(Of String)("band") = "15M")
        Finally
            EventIndex = 0
            Raise(Main.PictEvent, "OnClick", EventArgs.Empty)
        End Try
        Assert.Equal({"ACT26", "tok-act26"}, {login_code(selected_combo), data_token})
        Assert.False(iscontest)
    End Sub

    <Fact>
    Public Sub LogoClicksAndKeysSizeTheWindow()
        Raise(Main.PictureBox1, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0))
        Assert.Equal(New Size(473, 600), Ui(Function() Main.Size))
        Raise(Main.PictureBox1, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
        Assert.Equal(New Size(290, 265), Ui(Function() Main.Size))
        Assert.True(PressKeys(Keys.Control Or Keys.F5))
        Assert.Equal(New Size(893, 788), Ui(Function() Main.Size))
        Assert.True(PressKeys(Keys.Escape))
        Assert.Equal(New Size(290, 265), Ui(Function() Main.Size))
    End Sub

    <Fact>
    Public Sub StatusShowsTheCountdownEventAndInternet()
        Assert.NotNull(WaitFor(Function() If(Ui(Function() Main.LblEnd.Text).Contains(" Days to end"), "counting", Nothing)))
        Assert.Equal("Activator Event 2026", Ui(Function() Main.Text))
        Assert.True(Ui(Function() Main.check_internet()))
        Assert.NotNull(Ui(Function() Main.PctInternet.Image))

        Dim eventStop = Ui(Function() Global.SelnoRio.My.MyProject.Forms.FormEvent.DTP_Stop)
        Dim eventEnd = Ui(Function() eventStop.Value)
        ' With the end five hours ahead, a little under five hours remain when the label next
        ' updates. The label then reads 04: followed by minutes and has no Days part.
        Ui(Sub() eventStop.Value = Date.UtcNow.AddHours(5))
        Try
            Assert.NotNull(WaitFor(Function() If(Ui(Function() Main.LblEnd.Text).StartsWith("04:"), "hours", Nothing)))
            Assert.DoesNotContain("Days", Ui(Function() Main.LblEnd.Text))
        Finally
            Ui(Sub() eventStop.Value = eventEnd)
        End Try

        ' The internet check's host goes away (its name points where nothing listens), and back.
        ServicePointManager.DnsRefreshTimeout = 0 ' names are looked up afresh
        ' The internet check's host is moved by rewriting the hosts file kept under STUB_WORK.
        Dim hosts = Path.Combine(Environment.GetEnvironmentVariable("STUB_WORK"), "hosts")
        Dim known = File.ReadAllText(hosts)
        ' The internet picture counts as red when the pixel at (5, 5) has a red channel above 128.
        Dim red = Function() If(Ui(Function() CType(Main.PctInternet.Image, Bitmap).GetPixel(5, 5).R > 128), "red", Nothing)
        File.WriteAllText(hosts, known.Replace(" www.google.com", "") & "127.0.0.2 www.google.com" & vbLf)
        Try
            Assert.NotNull(WaitFor(red))
        Finally
            File.WriteAllText(hosts, known)
        End Try
        ' Once the hosts file is restored, the picture must turn back from red.
        Assert.NotNull(WaitFor(Function() If(red() Is Nothing, "green", Nothing)))
    End Sub

    <Fact>
    Public Sub StopAndStartTheUdpListener()
        ' The Stop button is kept hidden in the window; its click is raised as a user's would be.
        Raise(Main.BtnStop, "OnClick", EventArgs.Empty)
        Assert.True(Ui(Function() Main.BtnStart.Enabled AndAlso Not Main.txtSocket.ReadOnly))
        ' The stopped listener starts no new threads.
        Dim stopped = Main.ThreadReceive
        Thread.Sleep(1000)
        Assert.Same(stopped, Main.ThreadReceive)
        SendUdp(Contact("JA7ST", "071500"), handled:=False)
        ' Three seconds later JA7ST must still be missing, which shows that a stopped listener
        ' drops what arrives.
        Thread.Sleep(3000)
        Assert.DoesNotContain(LogServer("ACT26"), Function(r) r.Value(Of String)("call") = "JA7ST")
        Ui(Sub() Main.BtnStart.PerformClick())
        Assert.True(Ui(Function() Main.BtnStop.Enabled))
        SendUdp(Contact("JA7GO", "071600"))
        Assert.NotNull(Logged("JA7GO"))
    End Sub

    <Fact>
    Public Sub ClosingTakesTheStationOffAir()
        ' YB3CLS is put on air first, and the second form is filled with that same station, so
        ' closing it has a spot to take off.
        Post("http://api.spotserver.example:3000/spot/add?event_code=ACT26&station_callsign=YB3CLS&operator=YB0ACT&band=40M&mode=CW&freq=7010")
        Dim second = SecondForm()
        Ui(Sub()
               second.TxtDX.Text = "YB3CLS"
               second.TxtMyCall.Text = "YB0ACT"
               second.LblBand.Text = "40M"
               second.TxtFreq.Text = "7010"
               second.CboMode.Text = "CW"
               second.Close()
           End Sub)
        Assert.True(second.IsDisposed)
        ' The spot is no longer listed, so closing sent it inactive.
        Assert.DoesNotContain(Spots("ACT26"), Function(s) s.Value(Of String)("station_callsign") = "YB3CLS")
    End Sub

    <Fact>
    Public Sub NewerVersionIsDownloadedAndUnpacked()
        ' The version stamp in the www folder is raised for the second form's start-up check. The
        ' old stamp is put back in Finally.
        Dim stamp = StubFile("www/files/SelnoRio.txt")
        Dim old = File.ReadAllText(stamp)
        File.WriteAllText(stamp, "209912312359")
        Dialogs.Clear()
        ' Answer is the reply the tests give to the program's dialogs: Yes accepts the download
        ' here, and OK is restored afterwards.
        Answer = "Yes"
        Try
            Dim second = SecondForm()
            Ui(Sub() second.Dispose())
        Finally
            Answer = "OK"
            File.WriteAllText(stamp, old)
        End Try
        Assert.Contains(Dialogs, Function(d) d.Contains("New version of SelnoRio is available"))
        Assert.True(File.Exists(Path.Combine(Main.directory, "New", "README.txt")))

        ' New and the zip are deleted, so the FTP download below must create README.txt again by
        ' itself.
        Directory.Delete(Path.Combine(Main.directory, "New"), True)
        File.Delete(Path.Combine(Main.directory, "SelnoRioSetup.zip"))
        Ui(Sub() Main.DownloadFtpDirectory("ftp://127.0.0.1/", New NetworkCredential("anonymous", "selnorio@example.org"), Main.directory))
        Assert.True(File.Exists(Path.Combine(Main.directory, "New", "README.txt")))
    End Sub

    <Fact>
    Public Sub CtrlF2OpensRigSettingsAndSaveWritesMyRig()
        File.Delete("my_rig.txt")
        Dialogs.Clear()
        ' Save is the reply given to the RIG Settings dialog that Ctrl+F2 opens.
        Answer = "Save"
        Try
            PressKeys(Keys.Control Or Keys.F2)
        Finally
            Answer = "OK"
        End Try
        Assert.Contains(Dialogs, Function(d) d.Contains("RIG Settings"))
        ' The first line of my_rig.txt is skipped; the next two must be 1 and the Hamlib Dummy
        ' entry.
        Assert.Equal({"1", "Hamlib Dummy   [1]"}, File.ReadAllLines("my_rig.txt").Skip(1).Take(2))
    End Sub

    <Fact>
    Public Sub ChkLogKeepsContactsAndSpotsInTextFiles()
        ' Both files are deleted first, so the lines found afterwards come from this contact.
        File.Delete("new_Data_JTDX.txt")
        File.Delete("new_spot.txt")
        Ui(Sub() Main.ChkLogTXT.Checked = True)
        Try
            SendUdp(Contact("JA8TX", "081500"))
            Assert.NotNull(Logged("JA8TX"))
        Finally
            Ui(Sub() Main.ChkLogTXT.Checked = False)
        End Try
        Assert.Contains(File.ReadAllLines("new_Data_JTDX.txt"), Function(l) l.Contains("&call=JA8TX&"))
        ' Spot lines start with station_callsign and carry no token.
        Assert.Contains(File.ReadAllLines("new_spot.txt"), Function(l) l.StartsWith("station_callsign=YB0ACT&") AndAlso Not l.Contains("token"))
    End Sub
End Class
