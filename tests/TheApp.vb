Imports System.Net
Imports System.Net.Sockets
Imports System.Data.SQLite
Imports Newtonsoft.Json.Linq

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts SelnoRio once, as the program does (FormConnect on its own UI thread, the event dialog
''' answered), and answers every modal dialog that a test opens.
''' </summary>
Public Module TheApp
    Public Main As FormConnect
    Public MyCall As String = "YB0ACT"
    Public EventIndex As Integer = 0
    ' Texts of the dialogs the closer answered, and the button it presses when one has it
    Public Dialogs As New List(Of String)
    Public Answer As String = "OK"
    Private ready As New ManualResetEvent(False)

    Public Sub Start()
        If Main IsNot Nothing Then Exit Sub
        For Each old In Directory.GetFiles(".", "*.txt").Where(Function(f) Not f.EndsWith("Rig_List.txt")).
            Concat({"QSO_Error_log.sqlite", "SelnoRioSetup.zip"})
            File.Delete(old)
        Next
        If Directory.Exists("New") Then Directory.Delete("New", True)
        Dim ui As New Thread(Sub()
                                 Dim closer As New Windows.Forms.Timer With {.Interval = 100}
                                 AddHandler closer.Tick, AddressOf AnswerDialogs
                                 closer.Start()
                                 Application.SetUnhandledExceptionMode(UnhandledExceptionMode.CatchException)
                                 AddHandler Application.ThreadException, Sub(s, e) Console.Error.WriteLine("UI thread: " & e.Exception.ToString)
                                 Main = New FormConnect
                                 ' The program runs from its own folder, as the README starts it.
                                 Main.directory = Environment.CurrentDirectory
                                 AddHandler Main.Shown, Sub() ready.Set()
                                 Application.Run(Main)
                             End Sub)
        ui.SetApartmentState(ApartmentState.STA)
        ui.IsBackground = True
        ui.Start()
        Assert.True(ready.WaitOne(120000), "FormConnect did not start")
    End Sub

    Private Sub AnswerDialogs(sender As Object, e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray
            If Not f.Visible OrElse TypeOf f Is FormConnect OrElse TypeOf f Is FormLogo Then Continue For
            Dim ev = TryCast(f, FormEvent)
            If ev IsNot Nothing Then
                ev.TxtMyCall.Text = MyCall
                If ev.CboEvent.Items.Count > EventIndex Then ev.CboEvent.SelectedIndex = EventIndex
                ev.BtnOK.PerformClick()
                Continue For
            End If
            If Not f.Modal Then Continue For
            ' A message box draws its text itself; the field holding it is read for the record.
            Dim boxText = f.GetType.GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            Dim texts = AllControls(f).Select(Function(c) c.Text).Concat({If(boxText?.GetValue(f), "")}).Where(Function(t) t <> "")
            SyncLock Dialogs
                Dialogs.Add(String.Join(" ", texts))
            End SyncLock
            Dim button = AllControls(f).OfType(Of Button).FirstOrDefault(Function(b) b.Text.Replace("&", "") = Answer)
            If button IsNot Nothing Then button.PerformClick()
            If f.DialogResult = DialogResult.None Then f.Close()
        Next
    End Sub

    Private Function AllControls(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function

    ''' <summary>
    ''' Runs the action on the program's UI thread.
    ''' </summary>
    Public Sub Ui(action As Action)
        Main.Invoke(action)
    End Sub

    Public Function Ui(Of T)(f As Func(Of T)) As T
        Return CType(Main.Invoke(f), T)
    End Function

    ''' <summary>
    ''' Calls a protected member of a control (a mouse or key event, as the user raises it).
    ''' </summary>
    Public Function Raise(target As Object, name As String, ParamArray args As Object()) As Object
        Dim method = target.GetType.GetMethods(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public).
            First(Function(m) m.Name = name AndAlso m.GetParameters.Length = args.Length)
        Return Ui(Function() method.Invoke(target, args))
    End Function

    Public Function PressKeys(keys As Keys) As Object
        Return Raise(Main, "ProcessCmdKey", New Message, keys)
    End Function

    ''' <summary>
    ''' A second FormConnect, started as the program starts one (Load runs in Show).
    ''' </summary>
    Public Function SecondForm(Optional prepare As Action(Of FormConnect) = Nothing) As FormConnect
        Return Ui(Function()
                      Dim f As New FormConnect
                      ' No second listener: a port that is not a number leaves BtnStart's listener unstarted.
                      f.txtSocket.Text = "none"
                      f.directory = Environment.CurrentDirectory
                      If prepare IsNot Nothing Then prepare(f)
                      f.Show()
                      Return f
                  End Function)
    End Function

    ''' <summary>
    ''' A file of the stand-ins' run folder (stubs/run), such as smtp.log or www/files/SelnoRio.txt.
    ''' </summary>
    Public Function StubFile(name As String) As String
        Dim folder = If(Environment.GetEnvironmentVariable("STUB_LOGS"), "")
        If name.StartsWith("www") OrElse folder = "" Then folder = Environment.GetEnvironmentVariable("STUB_WORK")
        Return Path.Combine(folder, name)
    End Function

    Public Function Post(url As String) As String
        Using client As New WebClient
            Return client.UploadString(url, "")
        End Using
    End Function

    Public Function Spots(eventCode As String) As JArray
        Return JArray.Parse(GetText("http://api.spotserver.example:3000/spot/list?event_code=" & eventCode))
    End Function

    ''' <summary>
    ''' Sends a datagram to the program's listener and, unless told not to, waits until the
    ''' listener has handled it and listens again.
    ''' </summary>
    Public Sub SendUdp(packet As String, Optional handled As Boolean = True)
        Ui(Sub() Main.LblReceive.Text = "")
        Using udp As New UdpClient
            Dim bytes = Text.Encoding.ASCII.GetBytes(packet)
            udp.Send(bytes, bytes.Length, "127.0.0.1", 12060)
        End Using
        If handled Then Assert.True(WaitFor(Function() If(Ui(Function() Main.LblReceive.Text) = "Thread reinitialized", "done", Nothing)) IsNot Nothing,
                                    "not handled; dialogs: " & String.Join(" | ", Dialogs) & "; open: " & String.Join(", ", Application.OpenForms.Cast(Of Form).Select(Function(f) f.Name & "/" & f.Visible)))
    End Sub

    ''' <summary>
    ''' Waits up to 20 s for the function to give something other than Nothing.
    ''' </summary>
    Public Function WaitFor(Of T As Class)(f As Func(Of T)) As T
        For i = 1 To 200
            Dim value = f()
            If value IsNot Nothing Then Return value
            Thread.Sleep(100)
        Next
        Return Nothing
    End Function

    Public Function GetText(url As String) As String
        Using client As New WebClient
            Return client.DownloadString(url)
        End Using
    End Function

    Public Function LogServer(eventCode As String) As JArray
        Return JArray.Parse(GetText("http://api.dxlog.example:3000/logs/list?event_code=" & eventCode))
    End Function

    Public Function Rows(sql As String) As List(Of String)
        Dim result As New List(Of String)
        Using cnn As New SQLiteConnection("Data Source=QSO_Error_log.sqlite ;Version=3;"), command As New SQLiteCommand(sql, cnn)
            cnn.Open()
            Using reader = command.ExecuteReader
                While reader.Read
                    result.Add(String.Join("|", Enumerable.Range(0, reader.FieldCount).Select(Function(i) reader(i).ToString)))
                End While
            End Using
        End Using
        Return result
    End Function

    ''' <summary>
    ''' An ADIF record as JTDX sends it; each field is "name value".
    ''' </summary>
    Public Function Adif(ParamArray fields As String()) As String
        Return String.Join(" ", fields.Select(Function(f)
                                                  Dim v = f.Substring(f.IndexOf(" "c) + 1)
                                                  Return "<" & f.Substring(0, f.IndexOf(" "c)) & ":" & v.Length & ">" & v
                                              End Function)) & " <eor>"
    End Function

    ''' <summary>
    ''' An N1MM contact packet; fields are "tag value" and go between the app tag and the ID.
    ''' </summary>
    Public Function N1mm(kind As String, id As String, ParamArray fields As String()) As String
        Return "<?xml version=""1.0"" encoding=""utf-8""?>" & vbLf & "<" & kind & ">" & vbLf & "<app>N1MM</app>" & vbLf &
            String.Join(vbLf, fields.Select(Function(f) "<" & f.Substring(0, f.IndexOf(" "c)) & ">" & f.Substring(f.IndexOf(" "c) + 1) & "</" & f.Substring(0, f.IndexOf(" "c)) & ">")) &
            vbLf & "<ID>" & id & "</ID>" & vbLf & "</" & kind & ">"
    End Function
End Module
