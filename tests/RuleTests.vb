Imports System.Net.Sockets
Imports Newtonsoft.Json.Linq

''' <summary>
''' The rules and error paths that the jobs rest on.
''' </summary>
Public Class RuleTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, but Start returns at once after its first run.
    ''' Every test therefore shares one running form, one SQLite file and one UDP listener, and each
    ''' test must restore any global it changes.
    ''' </summary>
    Public Sub New()
        TheApp.Start()
    End Sub

    ''' <summary>
    ''' Polls the log server's list for the event until a record appears whose field equals the
    ''' value. It gives Nothing once WaitFor runs out, so callers either assert NotNull or fail on
    ''' their first member access.
    ''' </summary>
    Private Function Logged(eventCode As String, field As String, value As String) As JToken
        Return WaitFor(Function() LogServer(eventCode).FirstOrDefault(Function(r) r.Value(Of String)(field) = value))
    End Function

    <Fact>
    Public Sub FieldRulesCheckActivatorFrequencyAndMode()
        ' Types the value on the UI thread, then calls the protected OnLeave through reflection,
        ' so the form's leave handler runs as if focus had moved away.
        Dim leave = Sub(box As TextBox, text As String)
                        Ui(Sub() box.Text = text)
                        Raise(box, "OnLeave", EventArgs.Empty)
                    End Sub
        ' Cleared so the dialog checks below see only dialogs opened by this test.
        Dialogs.Clear()
        ' A listed activator leaves isForbidden false, is copied into TxtCallSign and gets its own
        ' CALL_ table in the SQLite file.
        leave(Main.TxtDX, "YB1ACT")
        Assert.False(isForbidden)
        Assert.Equal("YB1ACT", Ui(Function() Main.TxtCallSign.Text))
        Assert.Contains("CALL_YB1ACT", Rows("SELECT name FROM sqlite_master WHERE type = 'table'"))
        ' An unknown call sets isForbidden, turns the field red and opens a dialog naming the
        ' call.
        leave(Main.TxtDX, "YB9BAD")
        Assert.True(isForbidden)
        Assert.Equal(Color.Red, Ui(Function() Main.TxtDX.ForeColor))
        Assert.Contains(Dialogs, Function(d) d.Contains("YB9BAD bukan Activator valid"))
        ' ispersonal and iscontest are shared globals. The Finally resets them and both call
        ' fields even when an assert fails, so later tests still log as YB0ACT.
        Try
            ' In personal mode an unknown call stays forbidden, while a call equal to the one in
            ' TxtMyCall passes.
            ispersonal = True
            leave(Main.TxtDX, "YB9BAD")
            Assert.True(isForbidden)
            Ui(Sub() Main.TxtMyCall.Text = "YB5PER")
            leave(Main.TxtDX, "YB5PER")
            Assert.False(isForbidden)
            ispersonal = False
            ' In contest mode any call passes and the colour goes back to black.
            iscontest = True
            leave(Main.TxtDX, "YB9ANY")
            Assert.False(isForbidden)
            Assert.Equal(Color.Black, Ui(Function() Main.TxtDX.ForeColor))
        Finally
            ispersonal = False
            iscontest = False
            Ui(Sub()
                   Main.TxtMyCall.Text = "YB0ACT"
                   Main.TxtCallSign.Text = "YB0ACT"
               End Sub)
        End Try

        ' A frequency typed in MHz is rewritten in kHz, so 7.074 becomes 7074 and the band label
        ' reads 40M.
        leave(Main.TxtFreq, "7.074")
        Assert.Equal({"7074", "40M"}, Ui(Function() {Main.TxtFreq.Text, Main.LblBand.Text}))
        ' 12345 kHz lies in no band, so the label is emptied and an error dialog names the
        ' frequency field.
        leave(Main.TxtFreq, "12345")
        Assert.Equal("", Ui(Function() Main.LblBand.Text))
        Assert.Contains(Dialogs, Function(d) d.Contains("Kesalahan mengisi Frekuensi"))

        ' Both the DX call and the mode change between the two steps, so the test does not tell
        ' which of them turns the login button off.
        Ui(Sub()
               Main.TxtDX.Text = "YB1ACT"
               Main.CboMode.SelectedIndex = 3
           End Sub)
        Assert.True(Ui(Function() Main.BtnLogin.Enabled))
        Ui(Sub()
               Main.TxtDX.Text = ""
               Main.CboMode.SelectedIndex = 4
           End Sub)
        Assert.False(Ui(Function() Main.BtnLogin.Enabled))
    End Sub

    <Fact>
    Public Sub CheckBandKnowsTheBandEdges()
        ' check_band takes MHz text and returns a band label or an empty string. Both ends of a
        ' range count as inside: 1.8 and 2 give 160M, while 2.001 gives nothing. A comma is read
        ' as a decimal point, so 14,35 gives 20M.
        Assert.Equal("160M", Main.check_band("1.8"))
        Assert.Equal("160M", Main.check_band("2"))
        Assert.Equal("", Main.check_band("2.001"))
        Assert.Equal("20M", Main.check_band("14,35"))
        Assert.Equal("2190M", Main.check_band("0.136"))
        Assert.Equal("1.25CM", Main.check_band("24250"))
        Assert.Equal("", Main.check_band(""))
    End Sub

    <Fact>
    Public Sub AdifReaderTakesTwoDigitLengthsSubmodeAndDecimalComma()
        ' Each field becomes a tag with its value length, and the record ends with the eor tag.
        ' The call is ten characters long, so its length has two digits, and both frequencies use
        ' a decimal comma.
        SendUdp(Adif("call JA1ABC/QRP", "mode MFSK", "submode FT4", "rst_sent -05", "rst_rcvd +02", "qso_date 20261216", "time_on 091500",
                     "qso_date_off 20261216", "band 20m", "freq 14,080000", "freq_rx 14,081500", "station_callsign YB0ACT"))
        Dim record = Logged("ACT26", "call", "JA1ABC/QRP")
        Assert.NotNull(record)
        ' The expected values show the frequencies cut to three decimals (14,080000 becomes 14.080
        ' and 14,081500 becomes 14.081). The submode is kept apart from the mode, and rcv is taken
        ' from rst_rcvd.
        Assert.Equal({"MFSK", "FT4", "14.080", "14.081", "+02"},
                     {"mode", "submode", "txfreq", "rxfreq", "rcv"}.Select(Function(f) record.Value(Of String)(f)))
    End Sub

    <Fact>
    Public Sub N1mmFrequencyAndSidebandRules()
        ' The contact frequencies are in tens of hertz, so 705000 gives 7.050 MHz and band 40M.
        ' LSB is stored as SSB, and the timestamp is split into a date and a six-digit time with
        ' no separators.
        SendUdp(N1mm("contactinfo", "n1mm-lsb", "timestamp 2026-12-16 10:00:00", "mycall YB0ACT", "rxfreq 705000", "txfreq 705000",
                     "operator X", "mode LSB", "call JA3LS", "snt 59", "rcv 57"))
        Dim lsb = Logged("ACT26", "id", "n1mm-lsb")
        Assert.Equal({"7.050", "7.050", "40M", "SSB", "date=20261216&time=100000"},
                     {lsb.Value(Of String)("rxfreq"), lsb.Value(Of String)("txfreq"), lsb.Value(Of String)("band"), lsb.Value(Of String)("mode"),
                      "date=" & lsb.Value(Of String)("date") & "&time=" & lsb.Value(Of String)("time")})
        ' A packet carrying only txfreq still logs, and it keeps CW as its mode.
        SendUdp(N1mm("contactinfo", "n1mm-cw", "timestamp 2026-12-16 10:05:00", "mycall YB0ACT", "txfreq 1402500", "mode CW", "call JA3CW"))
        Assert.Equal("CW", Logged("ACT26", "id", "n1mm-cw").Value(Of String)("mode"))
    End Sub

    <Fact>
    Public Sub UnsentMarkersPickTheResendAndOnlyTheCurrentEventIsResent()
        ' mk-2 is put on the server first so that the queued delete for it has a record to remove.
        Post("http://api.dxlog.example:3000/logs/add?event_code=ACT26&token=tok-act26&id=mk-2&call=JA6DL")
        Dim q = Function(call_sign As String, id As String, extra As String) "call=" & call_sign & extra & "&event_code=ACT26&token=tok-act26&id=" & id
        ' The second argument picks the marker appended to the queued row: 0 gives contactinfo, 1
        ' gives contactreplace and 2 gives contactdelete, as the three Contains checks show.
        Main.fill_UnsentQSO_log(q("JA6MK", "mk-1", "&snt=55"), 0)
        Main.fill_UnsentQSO_log(q("JA6MK", "mk-1", "&snt=57"), 1)
        Main.fill_UnsentQSO_log(q("JA6DL", "mk-2", ""), 2)
        ' A row for another event is queued to show that the resend skips it.
        Main.fill_UnsentQSO_log("call=JA6PE&event_code=PER26&token=tok-per26&id=mk-3", 0)
        Dim queued = Rows("SELECT * FROM UnsentQSO")
        Assert.Contains(q("JA6MK", "mk-1", "&snt=55") & " <contactinfo>", queued)
        Assert.Contains(q("JA6MK", "mk-1", "&snt=57") & " <contactreplace>", queued)
        Assert.Contains(q("JA6DL", "mk-2", "") & " <contactdelete>", queued)

        Ui(Sub()
               Main.LblBand.Text = "20M"
               Main.check_UnsentQSO()
           End Sub)
        ' Of the two mk-1 rows the replace wins, and the server keeps exactly one mk-1 record,
        ' with snt 57.
        Assert.Equal("57", LogServer("ACT26").Single(Function(r) r.Value(Of String)("id") = "mk-1").Value(Of String)("snt"))
        ' The delete removed mk-2, and PER26 received nothing. Afterwards only the PER26 row stays
        ' in the queue.
        Assert.DoesNotContain(LogServer("ACT26"), Function(r) r.Value(Of String)("id") = "mk-2")
        Assert.Empty(LogServer("PER26"))
        Assert.Equal({"call=JA6PE&event_code=PER26&token=tok-per26&id=mk-3 <contactinfo>"}, Rows("SELECT * FROM UnsentQSO"))
        Ui(Sub() Main.BtnClearUnsent.PerformClick())
    End Sub

    <Fact>
    Public Sub RefusedTokenAndForbiddenActivatorEndInTheForbiddenTable()
        ' data_token is a shared global. With a wrong token the QSO ends in Forbidden and not in
        ' UnsentQSO, and the Finally restores the token even if the wait fails.
        data_token = "tok-wrong"
        Try
            SendUdp(Adif("call JA9FB", "mode FT8", "qso_date 20261216", "time_on 111500", "band 20m", "freq 14.075000", "station_callsign YB0ACT"))
            Assert.NotNull(WaitFor(Function() Rows("SELECT * FROM Forbidden").FirstOrDefault(Function(r) r.Contains("call=JA9FB"))))
        Finally
            data_token = "tok-act26"
        End Try
        Assert.DoesNotContain(Rows("SELECT * FROM UnsentQSO"), Function(r) r.Contains("call=JA9FB"))

        ' With isForbidden set, the upload stores the query with a contactinfo marker in Forbidden
        ' and sends nothing to the server.
        isForbidden = True
        Ui(Sub() Main.LblBand.Text = "20M")
        Try
            Ui(Sub() Main.Upload_Server_melmefen("call=JA9IF&event_code=ACT26&token=tok-act26&id=if-1"))
        Finally
            isForbidden = False
        End Try
        Assert.Contains("call=JA9IF&event_code=ACT26&token=tok-act26&id=if-1 <contactinfo>", Rows("SELECT * FROM Forbidden"))
        Assert.DoesNotContain(LogServer("ACT26"), Function(r) r.Value(Of String)("id") = "if-1")
    End Sub

    <Fact>
    Public Sub TelnetNegotiationRefusesDoAndDontAcceptsEchoAndCleansText()
        ' A loopback listener on 7399 plays the cluster node, and the form reaches it through the
        ' combo item added below.
        Dim node As New TcpListener(Net.IPAddress.Loopback, 7399)
        node.Start()
        Dim received As New List(Of Byte)
        Dim seen As New ManualResetEvent(False)
        Dim server = Task.Run(Sub()
                                  Using c = node.AcceptTcpClient(), s = c.GetStream()
                                      ' IAC NOP is a command without an option.
                                      Dim options As Byte() = {255, 253, 24, 255, 254, 31, 255, 251, 1, 255, 251, 5, 255, 241, 65, 255, 255, 0, 66, 13, 10}
                                      ' All negotiation and text bytes leave in one write, so the
                                      ' client must separate them within a single read.
                                      s.Write(options, 0, options.Length)
                                      s.ReadTimeout = 5000
                                      Dim buffer(255) As Byte
                                      ' Reads until four bytes of 255 have arrived, one for each
                                      ' reply expected. A zero-length read means the client has
                                      ' closed, and ReadTimeout ends a stalled wait.
                                      While received.Where(Function(b) b = 255).Count < 4
                                          Dim n = s.Read(buffer, 0, buffer.Length)
                                          If n = 0 Then Exit While
                                          received.AddRange(buffer.Take(n))
                                      End While
                                      ' The prompt comes in two reads.
                                      seen.WaitOne(10000)
                                      ' The two halves of the prompt come 1.5 s apart, so the
                                      ' form's WaitFor must join text across reads. The last sleep
                                      ' keeps the socket open while the client reads.
                                      s.Write(Text.Encoding.ASCII.GetBytes("de STAN"), 0, 7)
                                      Thread.Sleep(1500)
                                      s.Write(Text.Encoding.ASCII.GetBytes("DIN >"), 0, 5)
                                      Thread.Sleep(1500)
                                  End Using
                              End Sub)
        Try
            Ui(Sub()
                   Main.CboServerSPOT.Items.Add("localhost:7399")
                   Main.CboServerSPOT.SelectedIndex = Main.CboServerSPOT.Items.Count - 1
                   Main.TxtDX.Text = "YB0ACT"
                   Main.TxtFreq.Text = "14200"
                   Main.CboMode.Text = "SSB"
                   Main.BtnLogin.PerformClick()
               End Sub)
            ' This is the form's own WaitFor, not TheApp's. It runs on a task so the test can
            ' release the node while it waits.
            Dim prompt = Task.Run(Function() Main.WaitFor("de STANDIN", 10000))
            ' The message text must begin with A?B and a line break, which shows the negotiation
            ' bytes were taken out of the displayed text.
            Assert.NotNull(WaitFor(Function() If(Ui(Function() Main.RtbMessage.Text).StartsWith("A?B" & vbCrLf), "shown", Nothing)))
            ' The node sends the prompt only after the cleaned text is shown, which keeps the two
            ' reads in order.
            seen.Set()
            Assert.True(prompt.Result)
            Assert.True(server.Wait(10000))
            ' Each 255 the client sent starts a three-byte reply, and the four replies are
            ' compared in order, one for each request.
            Dim replies = Enumerable.Range(0, received.Count).Where(Function(i) received(i) = 255).
                Select(Function(i) String.Join(",", received.Skip(i).Take(3))).ToArray
            Assert.Equal({"255,252,24", "255,252,31", "255,253,1", "255,254,5"}, replies)

            ' The node has hung up: writing tells so instead of failing the caller.
            Dialogs.Clear()
            ' Two writes half a second apart: the first may still be taken by the socket buffer,
            ' so the failure may only surface on the second.
            Ui(Sub() Main.WriteSpot("bye" & vbCrLf))
            Thread.Sleep(500)
            Ui(Sub() Main.WriteSpot("bye" & vbCrLf))
            Assert.Contains(Dialogs, Function(d) d.Contains("Write"))
        Finally
            ' Disconnect, stopping the listener and resetting the combo run even on failure. Index
            ' 1 is selected before the added item is removed.
            Main.Disconnect()
            node.Stop()
            Ui(Sub()
                   Main.CboServerSPOT.SelectedIndex = 1
                   Main.CboServerSPOT.Items.Remove("localhost:7399")
               End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub TqslArgumentsArriveAsTyped()
        ' A shell script with the upload tool's name goes into a unique temp folder placed first
        ' on PATH. It prints each argument it receives in brackets on stderr, one per line.
        Dim bin = Path.Combine(Path.GetTempPath, "fake-tqsl-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(bin)
        File.WriteAllText(Path.Combine(bin, "tqsl"), "#!/bin/sh" & vbLf & "for a in ""$@""; do printf '[%s]\n' ""$a"" >&2; done" & vbLf)
        ' chmod makes the script executable, so this test needs a Unix-like system.
        Process.Start("chmod", "+x " & Path.Combine(bin, "tqsl")).WaitForExit()
        Dim oldPath = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", bin & ":" & oldPath)
        Try
            Ui(Sub()
                   Main.TxtCallSign.Text = "YB0ACT"
                   ' The key, the location and the file name hold quotes, backslashes and a space,
                   ' so any change made by quoting would show inside the brackets.
                   Main.TxtLoTWKey.Text = "pa""ss\"
                   Main.TxtLoTWLoc.Text = "C:\Logs\ ""Home"""
                   Main.BtnSaveKey.PerformClick()
                   Main.Upload_lotw("my logs/a\\""b.adi")
               End Sub)
        Finally
            ' PATH is restored and the folder removed even if the upload throws.
            Environment.SetEnvironmentVariable("PATH", oldPath)
            Directory.Delete(bin, True)
        End Try
        ' The result file holds the script's stderr, and each argument must come back exactly as
        ' typed and in this order.
        Assert.Equal({"[-p]", "[pa""ss\]", "[-d]", "[-u]", "[-a]", "[compliant]", "[-x]", "[-l]", "[C:\Logs\ ""Home""]", "[my logs/a\\""b.adi]"},
                     File.ReadAllLines("LoTW_result.txt"))
    End Sub

    <Fact>
    Public Sub RigListIsParsedAndMyRigKeepsTheChoice()
        ' Deleting my_rig.txt makes the first Rig_Config open with no saved choice.
        File.Delete("my_rig.txt")
        Dim rig = Ui(Function()
                         Dim r As New Rig_Config
                         r.Show()
                         Return r
                     End Function)
        ' Each list entry is the model name, three spaces and its id in brackets.
        Assert.Equal("Hamlib Dummy   [1]", Ui(Function() rig.CboRIG.Items(0).ToString))
        Ui(Sub()
               rig.CboRIG.SelectedIndex = 2
               rig.CboBaudRate.SelectedIndex = 4
               rig.BtnRigSave.PerformClick()
               rig.Close()
           End Sub)
        ' Saving writes four lines: Rig_Com, the id 3073 taken from the brackets, the full entry
        ' and the baud rate. Rig_ID takes the same id.
        Assert.Equal({Rig_Com, "3073", "Icom IC-7300   [3073]", "9600"}, File.ReadAllLines("my_rig.txt"))
        Assert.Equal("3073", Rig_ID)
        ' A new Rig_Config reads my_rig.txt back and preselects the saved entry and baud rate.
        Dim again = Ui(Function()
                           Dim r As New Rig_Config
                           r.Show()
                           Return r
                       End Function)
        Assert.Equal({"Icom IC-7300   [3073]", "9600"}, Ui(Function() {again.CboRIG.Text, again.CboBaudRate.Text}))
        Ui(Sub() again.Close())
    End Sub
End Class
