' Stand-in for the outside servers SelnoRio talks to, for runs and tests on one machine (see
' README.md). One process: plain HTTP on ports 80 and 3000, HTTPS on 443, DX cluster telnet on
' 7300, 7373 and 8000. Hosts are told apart by the Host header; all state is kept in memory, and
' each request served is logged to standard output.
'   StubServer <events.json> <www folder> <server.pfx>
Imports System.IO
Imports System.Net
Imports System.Net.Security
Imports System.Net.Sockets
Imports System.Security.Cryptography.X509Certificates
Imports System.Text
Imports System.Text.Json.Nodes
Imports System.Text.RegularExpressions
Imports System.Threading

''' <summary>
''' Plays the outside servers on loopback: Main loads the events, the www folder and the
''' certificate, and Listen gives each port a thread that hands every connection to its own
''' background worker. ServeHttp reads one request, and Route answers it by Host header under gate
''' from the in-memory logs, spots and uploads. ServeCluster runs the telnet ports and shares
''' clusterUsers under that list's own lock.
''' </summary>
Module StubServer
    Private events As JsonArray
    Private wwwRoot As String
    Private certificate As X509Certificate2
    Private ReadOnly gate As New Object
    ' Log server records, keyed by event_code and id
    Private ReadOnly logs As New Dictionary(Of String, Dictionary(Of String, String))
    ' Spot server spots, each with spot_id, event_code, station_callsign, operator, band, mode,
    ' freq and active
    Private ReadOnly spots As New List(Of Dictionary(Of String, String))
    ' ADIF records taken by each online log service, by host
    Private ReadOnly uploads As New Dictionary(Of String, List(Of String))
    Private ReadOnly clusterUsers As New List(Of StreamWriter)

    Sub Main(args As String())
        events = JsonNode.Parse(File.ReadAllText(args(0))).AsArray
        wwwRoot = args(1)
        certificate = X509CertificateLoader.LoadPkcs12FromFile(args(2), "")
        For Each port In {80, 3000}
            Listen(port, Sub(c) ServeHttp(c.GetStream, c))
        Next
        Listen(443, Sub(c)
                        Dim ssl As New SslStream(c.GetStream)
                        ssl.AuthenticateAsServer(certificate)
                        ServeHttp(ssl, c)
                    End Sub)
        For Each port In {7300, 7373, 8000}
            Listen(port, AddressOf ServeCluster)
        Next
        Console.WriteLine("stand-ins ready")
        Thread.Sleep(Timeout.Infinite)
    End Sub

    Private Sub Listen(port As Integer, serve As Action(Of TcpClient))
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Dim t As New Thread(Sub()
                                Do
                                    Dim c = listener.AcceptTcpClient()
                                    Dim worker As New Thread(Sub()
                                                                 Try
                                                                     Using c
                                                                         serve(c)
                                                                     End Using
                                                                 Catch ex As Exception
                                                                     Console.WriteLine("port " & port & ": " & ex.Message)
                                                                 End Try
                                                             End Sub)
                                    worker.IsBackground = True
                                    worker.Start()
                                Loop
                            End Sub)
        t.IsBackground = True
        t.Start()
    End Sub

    Private Function ReadLine(s As Stream) As String
        Dim bytes As New List(Of Byte)
        Do
            Dim b = s.ReadByte()
            If b < 0 Then Return If(bytes.Count = 0, Nothing, Encoding.ASCII.GetString(bytes.ToArray))
            If b = 10 Then Exit Do
            If b <> 13 Then bytes.Add(CByte(b))
        Loop
        Return Encoding.ASCII.GetString(bytes.ToArray)
    End Function

    ''' <summary>
    ''' Each connection carries one request and is closed after the answer, and a body is read only
    ''' by Content-Length, whereas HTTP/1.1 servers keep connections open and accept chunked request
    ''' bodies.
    ''' </summary>
    Private Sub ServeHttp(s As Stream, c As TcpClient)
        Dim requestLine = ReadLine(s)
        If String.IsNullOrEmpty(requestLine) Then Exit Sub
        Dim parts = requestLine.Split(" "c)
        Dim headers As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Do
            Dim line = ReadLine(s)
            If String.IsNullOrEmpty(line) Then Exit Do
            Dim colon = line.IndexOf(":"c)
            If colon > 0 Then headers(line.Substring(0, colon).Trim) = line.Substring(colon + 1).Trim
        Loop
        If headers.ContainsKey("Expect") Then
            Dim go = Encoding.ASCII.GetBytes("HTTP/1.1 100 Continue" & vbCrLf & vbCrLf)
            s.Write(go, 0, go.Length)
        End If
        Dim body = ""
        If headers.ContainsKey("Content-Length") Then
            Dim buffer(CInt(headers("Content-Length")) - 1) As Byte
            Dim got = 0
            While got < buffer.Length
                Dim n = s.Read(buffer, got, buffer.Length - got)
                If n = 0 Then Exit While
                got += n
            End While
            body = Encoding.UTF8.GetString(buffer, 0, got)
        End If
        Dim host = If(headers.ContainsKey("Host"), headers("Host").Split(":"c)(0).ToLowerInvariant, "")
        Dim target = parts(1)
        Dim path = target.Split("?"c)(0)
        Dim query = Fields(If(target.Contains("?"), target.Substring(target.IndexOf("?"c) + 1), ""))
        Dim status = "200 OK", type = "text/plain", content As Byte()
        Dim text As String = Nothing
        Try
            ' A form body is read as the services read it: "+" stands for a space.
            text = Route(host, path, query, Fields(body.Replace("+"c, " "c)), body, CType(c.Client.RemoteEndPoint, IPEndPoint).Address.ToString, status, type)
            content = If(text Is Nothing, ReadFile(path, status), Encoding.UTF8.GetBytes(text))
        Catch ex As Exception
            status = "500 Internal Server Error"
            content = Encoding.UTF8.GetBytes(ex.Message)
        End Try
        Console.WriteLine($"{host} {parts(0)} {target} body=[{body}] -> {status}")
        Dim head = Encoding.ASCII.GetBytes($"HTTP/1.1 {status}{vbCrLf}Content-Type: {type}{vbCrLf}Content-Length: {content.Length}{vbCrLf}Connection: close{vbCrLf}{vbCrLf}")
        s.Write(head, 0, head.Length)
        s.Write(content, 0, content.Length)
        s.Flush()
    End Sub

    ''' <summary>
    ''' Splits "a=1&amp;b=2" into fields. Values are unescaped from %XX only, so a "+" in a query
    ''' string stays a "+".
    ''' </summary>
    Private Function Fields(text As String) As Dictionary(Of String, String)
        Dim result As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each pair In text.Split("&"c)
            Dim eq = pair.IndexOf("="c)
            If eq > 0 Then result(Unescape(pair.Substring(0, eq)).Trim) = Unescape(pair.Substring(eq + 1))
        Next
        Return result
    End Function

    Private Function Unescape(text As String) As String
        Try
            Return Uri.UnescapeDataString(text)
        Catch ex As Exception
            Return text
        End Try
    End Function

    Private Function Field(f As Dictionary(Of String, String), name As String) As String
        Return If(f.ContainsKey(name), f(name), "")
    End Function

    Private Function FindEvent(code As String) As JsonNode
        Return events.FirstOrDefault(Function(ev) CStr(ev("event_code")) = code)
    End Function

    Private Function ToJson(rows As IEnumerable(Of Dictionary(Of String, String))) As String
        Dim list As New JsonArray
        For Each row In rows
            Dim o As New JsonObject
            For Each kv In row
                o(kv.Key) = kv.Value
            Next
            list.Add(o)
        Next
        Return list.ToJsonString
    End Function

    ''' <summary>
    ''' Answers one request; Nothing means a file from the www folder.
    ''' </summary>
    Private Function Route(host As String, path As String, query As Dictionary(Of String, String), form As Dictionary(Of String, String),
                           body As String, caller As String, ByRef status As String, ByRef type As String) As String
        SyncLock gate
            Select Case host
                Case "api.dxlog.example"
                    Dim code = Field(query, "event_code")
                    Dim ev = FindEvent(code)
                    If path = "/logs/list" Then
                        type = "application/json"
                        Return ToJson(logs.Where(Function(kv) kv.Key.StartsWith(code & "|")).Select(Function(kv) kv.Value))
                    End If
                    If ev Is Nothing OrElse CStr(ev("token")) <> Field(query, "token") Then
                        status = "403 Forbidden"
                        Return "Forbidden"
                    End If
                    Dim key = code & "|" & Field(query, "id")
                    Select Case path
                        Case "/logs/add", "/logs/update"
                            logs(key) = query
                            Return "{""status"":""ok""}"
                        Case "/logs/del"
                            logs.Remove(key)
                            Return "{""status"":""deleted""}"
                    End Select
                Case "api.spotserver.example"
                    type = "application/json"
                    Select Case path
                        Case "/event/list"
                            Return New JsonArray(events.Select(Function(ev) CType(New JsonObject From {
                                {"event_code", CStr(ev("event_code"))}, {"event_name", CStr(ev("event_name"))},
                                {"event_type", CStr(ev("event_type"))}, {"end", CStr(ev("end"))}, {"token", CStr(ev("token"))}}, JsonNode)).ToArray).ToJsonString
                        Case "/event/activators"
                            Dim ev = FindEvent(Field(query, "event_code"))
                            Return If(ev Is Nothing, "[]", ev("activators").ToJsonString)
                        Case "/spot/list"
                            Return ToJson(spots.Where(Function(sp) sp("event_code") = Field(query, "event_code") AndAlso sp("active") = "1"))
                        Case "/spot/add", "/spot/update"
                            Dim same = spots.FirstOrDefault(Function(sp) sp("event_code") = Field(query, "event_code") _
                                AndAlso sp("station_callsign") = Field(query, "station_callsign") AndAlso sp("operator") = Field(query, "operator") _
                                AndAlso sp("band") = Field(query, "band") AndAlso sp("mode") = Field(query, "mode"))
                            If path = "/spot/update" Then
                                If same IsNot Nothing AndAlso Field(query, "active") = "0" Then same("active") = "0"
                                Return "{""status"":""" & If(same Is Nothing, "not found", "updated") & """}"
                            End If
                            If same Is Nothing Then
                                same = New Dictionary(Of String, String) From {{"spot_id", (spots.Count + 1).ToString}}
                                For Each name In {"event_code", "station_callsign", "operator", "band", "mode"}
                                    same(name) = Field(query, name)
                                Next
                                spots.Add(same)
                            End If
                            same("freq") = Field(query, "freq")
                            same("active") = "1"
                            Return "{""spot_id"":" & same("spot_id") & "}"
                    End Select
                Case "connect.spotserver.example"
                    Return "Your IP Address : " & caller
                Case "www.google.com"
                    type = "text/html"
                    Return "<html><body>stand-in page</body></html>"
                Case "robot.hrdlog.net", "clublog.org", "www.eqsl.cc", "logbook.qrz.com"
                    If path = "/uploads" Then
                        Return String.Join(vbLf, If(uploads.ContainsKey(host), uploads(host), New List(Of String)))
                    End If
                    Return Upload(host, form, body, status)
                Case "status.example", "connect.example", "connect-dl.example"
                    Return Nothing
            End Select
            status = "404 Not Found"
            Return "Not Found"
        End SyncLock
    End Function

    ''' <summary>
    ''' Takes an ADIF record as each online log service does, and answers in its plain text way.
    ''' </summary>
    Private Function Upload(host As String, form As Dictionary(Of String, String), body As String, ByRef status As String) As String
        ' Any non-empty code, password, email or key is accepted, and eQSL's user and password are
        ' only checked for presence; the real services check them against the account.
        Dim record As String, refused As String = Nothing
        Select Case host
            Case "robot.hrdlog.net"
                record = Field(form, "ADIFData")
                If Field(form, "Code") = "" Then refused = "Error: upload code missing"
            Case "clublog.org"
                record = Field(form, "adif")
                If Field(form, "password") = "" OrElse Field(form, "email") = "" Then refused = "Login rejected: email or password missing"
            Case "www.eqsl.cc"
                ' The header ends at <EOH>; user and password are ADIF fields of it.
                Dim adif = Field(form, "ADIFData")
                Dim eoh = adif.IndexOf("<EOH>", StringComparison.OrdinalIgnoreCase)
                record = If(eoh < 0, "", adif.Substring(eoh + 5).Trim)
                If AdifField(adif, "EQSL_USER") = "" OrElse AdifField(adif, "EQSL_PSWD") = "" Then refused = "Error: No match on eQSL_User/eQSL_Pswd"
            Case Else
                record = Field(form, "ADIF").Trim
                If Field(form, "KEY") = "" Then refused = "RESULT=AUTH&REASON=invalid api key"
        End Select
        If refused Is Nothing AndAlso AdifField(record, "CALL") = "" Then refused = "Error: no QSO record"
        If refused IsNot Nothing Then
            status = "403 Forbidden"
            Return refused
        End If
        If Not uploads.ContainsKey(host) Then uploads(host) = New List(Of String)
        uploads(host).Add(record)
        Select Case host
            Case "robot.hrdlog.net" : Return "OK: QSO inserted"
            Case "clublog.org" : Return "OK"
            Case "www.eqsl.cc" : Return "Result: 1 out of 1 records added"
            Case Else : Return "RESULT=OK&LOGID=" & uploads(host).Count & "&COUNT=1"
        End Select
    End Function

    Private Function AdifField(adif As String, name As String) As String
        Dim m = Regex.Match(adif, "<" & name & ":\s*(\d+)(:\w)?>", RegexOptions.IgnoreCase)
        If Not m.Success Then Return ""
        Dim start = m.Index + m.Length
        Return adif.Substring(start, Math.Min(CInt(m.Groups(1).Value), adif.Length - start))
    End Function

    Private Function ReadFile(path As String, ByRef status As String) As Byte()
        Dim file = IO.Path.Combine(wwwRoot, path.TrimStart("/"c))
        If IO.File.Exists(file) AndAlso Not path.Contains("..") Then Return IO.File.ReadAllBytes(file)
        status = "404 Not Found"
        Return Encoding.ASCII.GetBytes("Not Found")
    End Function

    ''' <summary>
    ''' A small DX cluster node: login, set/name, DX spots passed to every user, bye.
    ''' </summary>
    Private Sub ServeCluster(c As TcpClient)
        Dim s = c.GetStream
        Dim writer As New StreamWriter(s, Encoding.ASCII) With {.AutoFlush = True, .NewLine = vbCrLf}
        ' Asks the client to suppress go-ahead, as many nodes do at connect.
        s.Write(New Byte() {255, 251, 3}, 0, 3)
        writer.Write("login: ")
        Dim callsign = ReadTelnetLine(s)
        If callsign Is Nothing Then Exit Sub
        callsign = callsign.Trim.ToUpperInvariant
        Console.WriteLine($"cluster {CType(c.Client.LocalEndPoint, IPEndPoint).Port}: login {callsign}")
        writer.WriteLine($"Hello {callsign}, this is a stand-in DX cluster node")
        SyncLock clusterUsers
            clusterUsers.Add(writer)
        End SyncLock
        Try
            ' Commands other than bye, set/name and DX get only the next prompt, while real
            ' cluster nodes answer commands such as help and show/dx.
            Do
                writer.Write($"{callsign} de STANDIN {Date.UtcNow:dd-MMM-yyyy HHmm}Z >{vbCrLf}")
                Dim line = ReadTelnetLine(s)
                If line Is Nothing Then Exit Do
                line = line.Trim
                Console.WriteLine($"cluster: {callsign} [{line}]")
                If line.Equals("bye", StringComparison.OrdinalIgnoreCase) Then
                    writer.WriteLine($"73 {callsign}")
                    Exit Do
                ElseIf line.StartsWith("set/name ", StringComparison.OrdinalIgnoreCase) Then
                    writer.WriteLine($"Hello {line.Substring(9).Trim}, your name is set")
                ElseIf line.StartsWith("DX ", StringComparison.OrdinalIgnoreCase) Then
                    Dim words = line.Split(New Char() {" "c}, 4, StringSplitOptions.RemoveEmptyEntries)
                    If words.Length < 3 Then
                        writer.WriteLine("Usage: DX <freq> <call> <comment>")
                        Continue Do
                    End If
                    Dim spot = $"DX de {callsign}: {words(1)} {words(2)} {If(words.Length > 3, words(3), "")} {Date.UtcNow:HHmm}Z"
                    SyncLock clusterUsers
                        For Each user In clusterUsers
                            Try
                                user.WriteLine(spot)
                            Catch ex As Exception
                            End Try
                        Next
                    End SyncLock
                End If
            Loop
        Finally
            SyncLock clusterUsers
                clusterUsers.Remove(writer)
            End SyncLock
        End Try
    End Sub

    ''' <summary>
    ''' Reads one line, leaving out the client's telnet option replies (IAC verb option).
    ''' </summary>
    Private Function ReadTelnetLine(s As Stream) As String
        Dim bytes As New List(Of Byte)
        Do
            Dim b = s.ReadByte()
            If b < 0 Then Return If(bytes.Count = 0, Nothing, Encoding.ASCII.GetString(bytes.ToArray))
            ' Every 255 is taken as the start of a three-byte command, so telnet subnegotiation
            ' (IAC SB ... IAC SE) and a doubled 255 standing for one data byte are not read the
            ' way the telnet standard defines them.
            If b = 255 Then
                s.ReadByte()
                s.ReadByte()
            ElseIf b = 10 Then
                Return Encoding.ASCII.GetString(bytes.ToArray)
            ElseIf b <> 13 AndAlso b <> 0 Then
                bytes.Add(CByte(b))
            End If
        Loop
    End Function
End Module
