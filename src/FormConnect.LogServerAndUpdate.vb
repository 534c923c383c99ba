Imports System.IO
Imports System.Net
Imports Microsoft.VisualBasic.FileIO
Imports System.IO.Compression

Partial Public Class FormConnect
    ''' <summary>
    ''' Sends one QSO record to the log server in server_name, choosing add, update or delete by
    ''' status_data, and files the record in local logs when anything fails. The record travels
    ''' twice, as the query string and as the POST body. Each stage (create, write body, get
    ''' response, open response stream) has its own catch. Every catch marks internet False and ends
    ''' the call, so a failure never reaches the sent counter.
    ''' </summary>
    Public Function Upload_Server_melmefen(Send_string As String)
        Dim request As WebRequest
        If ChkLogTXT.Checked = True Then
            ' Appends to the text file in the working directory, one record per line; True opens
            ' it in append mode so earlier records stay.
            Using sw As New StreamWriter("new_Data_JTDX.txt", True)
                sw.WriteLine(Send_string)
            End Using
        End If
        ' A rejected activator (isForbidden, set by the login and cluster buttons) or a frequency
        ' check_band could not place keeps the record off the network. It is counted and written
        ' to the forbidden log, which also mails it.
        If isForbidden = True Or LblBand.Text = "" Then
            UnsentQSO_record += 1
            LblUnsentQSO.Text = UnsentQSO_record.ToString + " QSO Unsent"
            fill_forbidden_log(Send_string, status_data)
        Else
            Try
                ' Only statuses 0, 1 and 2 choose an endpoint: add, update and delete. The same
                ' status also picks the tag that the fill_ log methods add to the record.
                If status_data = 0 Then
                    request = WebRequest.Create("http://" + server_name + "/logs/add?" + Send_string)
                ElseIf status_data = 1 Then
                    request = WebRequest.Create("http://" + server_name + "/logs/update?" + Send_string)
                ElseIf status_data = 2 Then
                    request = WebRequest.Create("http://" + server_name + "/logs/del?" + Send_string)
                End If
                TxtUnsentQSO.Text = status_data
                request.Timeout = 5000
                request.Method = "POST"
                request.ContentType = "application/x-www-form-urlencoded"
                ' The length is the UTF-8 byte count, which matches what the StreamWriter below
                ' writes, since its default encoding is UTF-8 without a byte-order mark.
                request.ContentLength = System.Text.Encoding.UTF8.GetByteCount(Send_string)
                ' The green icon marks that a request object was built; any later catch turns it
                ' red.
                PctInternet.Image = Image.FromFile("hijau_.jpg")
                TxtUnsentQSO.Text = "Level0 Request"
            Catch ex As Exception
                ' Failures whose text mentions Forbidden go to the forbidden log. All others are
                ' queued as unsent, and the ADIF line held in adif_line goes to the unsent log.
                ' Every failure also goes to the error log, which mails it.
                If ex.ToString.IndexOf("Forbidden") > -1 Then
                    fill_forbidden_log(Send_string, status_data)
                Else
                    fill_UnsentQSO_log(Send_string, status_data)
                    write_UnsentLogs_log(adif_line)
                End If
                fill_error_log(Send_string + " ERR:" + ex.ToString, status_data)
                TxtUnsentQSO.Text += vbCrLf + Send_string
                PctInternet.Image = Image.FromFile("merah_.jpg")
                ' Restores the window so the red icon and the stage text are seen even when the
                ' form was minimised.
                Me.WindowState = FormWindowState.Normal
                internet = False
                Exit Function
            End Try
            Dim requestWriter As StreamWriter
            Try
                requestWriter = New StreamWriter(request.GetRequestStream)
                requestWriter.Write(Send_string)
                requestWriter.Close()
            Catch ex As Exception
                If ex.ToString.IndexOf("Forbidden") > -1 Then
                    fill_forbidden_log(Send_string, status_data)
                Else
                    fill_UnsentQSO_log(Send_string, status_data)
                    write_UnsentLogs_log(adif_line)
                End If
                fill_error_log(Send_string + " ERR:" + ex.ToString, status_data)
                ' The L0, L1 and L2 prefixes in the status box tell which stage failed: writing
                ' the body, getting the response, or opening its stream.
                TxtUnsentQSO.Text += "L0" + vbCrLf + Send_string
                PctInternet.Image = Image.FromFile("merah_.jpg")
                Me.WindowState = FormWindowState.Normal
                internet = False
                Exit Function
            End Try

            Dim response As HttpWebResponse, responseStream As Stream
            TxtUnsentQSO.Text = "Level1 Connect"

            Try
                ' GetResponse throws for error HTTP statuses as well as for network faults, which
                ' is how a refused request reaches the Forbidden branch.
                response = request.GetResponse
                ' Only a confirmed response moves the counter. Add raises it, delete lowers it and
                ' update leaves it, so with 10 sent a delete shows "9 QSO Sent".
                If status_data = 0 Then
                    sent_record += 1
                ElseIf status_data = 2 Then
                    sent_record -= 1
                End If
                LblQSOSent.Text = sent_record.ToString + " QSO Sent"
            Catch ex As Exception
                If ex.ToString.IndexOf("Forbidden") > -1 Then
                    fill_forbidden_log(Send_string, status_data)
                Else
                    fill_UnsentQSO_log(Send_string, status_data)
                    write_UnsentLogs_log(adif_line)
                End If
                fill_error_log(Send_string + " ERR:" + ex.ToString, status_data)
                TxtUnsentQSO.Text += "L1" + vbCrLf + Send_string
                PctInternet.Image = Image.FromFile("merah_.jpg")
                Me.WindowState = FormWindowState.Normal
                internet = False
                Exit Function
            End Try

            TxtUnsentQSO.Text = "Level2 Response"

            Try
                responseStream = response.GetResponseStream
            Catch ex As Exception
                If ex.ToString.IndexOf("Forbidden") > -1 Then
                    fill_forbidden_log(Send_string, status_data)
                Else
                    fill_UnsentQSO_log(Send_string, status_data)
                    write_UnsentLogs_log(adif_line)
                End If
                fill_error_log(Send_string + " ERR:" + ex.ToString, status_data)
                TxtUnsentQSO.Text += "L2" + vbCrLf + Send_string
                PctInternet.Image = Image.FromFile("merah_.jpg")
                Me.WindowState = FormWindowState.Normal
                internet = False
                Exit Function
            End Try
            TxtUnsentQSO.Text = Send_string

            Dim reader As New StreamReader(responseStream)
            ' The reply is read only to complete the exchange; its text is not used.
            Dim responseFromServer As String = reader.ReadToEnd
            response.Close()
        End If
    End Function

    ''' <summary>
    ''' Checks whether the service is active and whether a newer build exists, and can close the
    ''' form in either case.
    ''' </summary>
    Private Sub chk_version()
        Dim portalURL = "https://status.example"

        Dim request As WebRequest = WebRequest.Create(portalURL + "/SelnoRioActive.txt")
        Dim response As HttpWebResponse
        Try
            ' If the status file can't be fetched, the event is marked off and the message is
            ' shown. The form stays open and the version check is skipped.
            response = request.GetResponse
        Catch
            event_on = False
            FormMessage.LblMessage.Text = "Sistem sedang tidak diaktifkan" + vbCrLf + "Out of service"
            FormMessage.ShowDialog()
            Exit Sub
        End Try

        Dim responseStream As Stream = response.GetResponseStream
        Dim reader As New StreamReader(responseStream)
        Dim ReadString As String = reader.ReadToEnd
        response.Close()
        ' Only the first character counts. "0" closes the form; any other value, even an empty
        ' body, lets the check continue.
        Dim aktif_string As String = Strings.Left(ReadString, 1)

        If aktif_string = "0" Then
            FormMessage.LblMessage.Text = "Sistem sedang tidak diaktifkan" + vbCrLf + "Out of service"
            FormMessage.ShowDialog()
            Me.Close()
            Exit Sub
        End If

        Dim basePortalURL = "https://connect.example/files"
        Dim request_version As WebRequest = WebRequest.Create(basePortalURL + "/SelnoRio.txt")
        Dim response_version As HttpWebResponse
        Try
            response_version = request_version.GetResponse
        Catch
            event_on = False
            Me.Text = "No Event"
            Exit Sub
        End Try
        Dim responseStream_version As Stream = response_version.GetResponseStream
        Dim reader_version As New StreamReader(responseStream_version)
        Dim ReadString_version As String = reader_version.ReadToEnd
        response_version.Close()
        ' The first 12 characters are compared with the build label as strings, so both must share
        ' one fixed-width format for string order to follow version order.
        Dim version_string As String = Strings.Left(ReadString_version, 12)
        If version_string > LblBuild.Text Then
            dialog_instalasi = MessageBox.Show("Tersedia aplikasi SelnoRio versi terbaru." + vbCrLf + "New version of SelnoRio is available" + "." + "Download dari https://connect-dl.example/files/SelnoRioSetup.zip", "PERHATIAN !!!", MessageBoxButtons.YesNo)
            If dialog_instalasi = vbYes Then
                Dim file_executable As String = "https://connect-dl.example/files/SelnoRioSetup.zip"
                Dim file_local As String = "SelnoRioSetup.zip"
                Dim Password As String = ""
                Dim UserName As String = ""
                Using client As New WebClient
                    client.Credentials = New NetworkCredential(UserName, Password)
                    ' The zip is saved under the working directory, while unzip_Files reads it
                    ' from directory, so the two must be the same folder for the new files to be
                    ' extracted.
                    client.DownloadFile(file_executable, file_local)
                End Using
                unzip_Files()
                MsgBox("Proses Download selesai. Install aplikasi terbaru dari sub folder " + directory + "\New" + vbCrLf + "Downloading completed, install newest application from sub folder " + directory + "\New")
                Me.Close()
            Else
                ' Declining leaves the form open and paints the build label red.
                LblBuild.ForeColor = Color.Red
            End If
        End If
        ' Runs on every check that gets this far, so the label gains the fetched text each time
        ' the method is called.
        LblNew.Text += version_string
    End Sub

    ''' <summary>
    ''' Walks an FTP folder listing and acts only on entries named SelnoRioSetup.zip. It recurses
    ''' when such an entry is a directory, downloads it otherwise, then extracts the setup package.
    ''' </summary>
    Public Sub DownloadFtpDirectory(url As String, credentials As NetworkCredential, localPath As String)
        Dim listRequest As FtpWebRequest = WebRequest.Create(url)
        listRequest.UsePassive = True
        listRequest.Method = WebRequestMethods.Ftp.ListDirectoryDetails
        listRequest.Credentials = credentials

        Dim lines As New List(Of String)

        ' The whole listing is read before any download, so the list connection is closed before
        ' the next FTP request starts.
        Using listResponse As FtpWebResponse = listRequest.GetResponse,
                    listStream As Stream = listResponse.GetResponseStream,
                    listReader As New StreamReader(listStream)
            While Not listReader.EndOfStream
                lines.Add(listReader.ReadLine)
            End While
        End Using

        For Each line As String In lines
            ' Expects the Unix long listing format. Splitting into at most nine fields keeps a
            ' name with spaces whole in the ninth, and the first field is the permission string,
            ' whose first character is d for a directory.
            Dim tokens As String() = line.Split(New Char() {" "c}, 9, StringSplitOptions.RemoveEmptyEntries)
            Dim entryName As String = tokens(8)
            Dim permissions As String = tokens(0)

            Dim localFilePath As String = IO.Path.Combine(localPath, entryName)
            ' url must end with a slash, since the entry name is appended directly; the recursive
            ' call adds one for subfolders.
            Dim fileUrl As String = url + entryName

            If entryName = "SelnoRioSetup.zip" Then
                If permissions(0) = "d"c Then
                    If Not IO.Directory.Exists(localFilePath) Then
                        IO.Directory.CreateDirectory(localFilePath)
                    End If
                    DownloadFtpDirectory(fileUrl + "/", credentials, localFilePath)

                Else
                    Dim downloadRequest As FtpWebRequest = WebRequest.Create(fileUrl)
                    downloadRequest.Method = WebRequestMethods.Ftp.DownloadFile
                    downloadRequest.Credentials = credentials

                    Using downloadResponse As FtpWebResponse = downloadRequest.GetResponse(),
                                sourceStream As Stream = downloadResponse.GetResponseStream(),
                                targetStream As Stream = File.Create(localFilePath)
                        ' Upper bound 10239 gives a 10240-byte buffer. The loop copies until Read
                        ' returns 0, writing only the bytes actually read.
                        Dim buffer As Byte() = New Byte(10239) {}
                        Dim bytesRead As Integer

                        Do
                            bytesRead = sourceStream.Read(buffer, 0, buffer.Length)

                            If bytesRead > 0 Then
                                targetStream.Write(buffer, 0, bytesRead)
                            End If
                        Loop Until bytesRead = 0
                    End Using
                End If

                ' Extraction and the message follow each matching entry, directory or file.
                unzip_Files()
                MsgBox("Proses Download selesai" + vbCrLf + "Downloading completed")
            End If
        Next
    End Sub

    ''' <summary>
    ''' Refreshes the member files in directory from the zip there.
    ''' </summary>
    Private Sub unzip_member()
        Dim zipPath As String = directory + "\MELMEFENMember.zip"
        Dim extractPath As String = directory + "\"

        Try
            ' The two text files are deleted first because ExtractToDirectory throws when a file
            ' it would write already exists.
            If File.Exists(directory + "\MELMEFENMember.txt") Then
                File.Delete(directory + "\MELMEFENMember.txt")
            End If
            If File.Exists(directory + "\MELMEFENActivator.txt") Then
                File.Delete(directory + "\MELMEFENActivator.txt")
            End If
            ZipFile.ExtractToDirectory(zipPath, extractPath)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the New subfolder of directory with the contents of the downloaded setup zip.
    ''' </summary>
    Private Sub unzip_Files()
        Dim zipPath As String = directory + "\SelnoRioSetup.zip"
        Dim extractPath As String = directory + "\New"

        ' A missing New folder makes GetFiles throw; the outer catch ignores that, so extraction
        ' still runs below.
        Try
            ' Files are deleted by their path relative to directory, which resolves against the
            ' working directory. Failures are ignored, and the folder removal that follows takes
            ' what is left.
            For Each filePath As String In My.Computer.FileSystem.GetFiles(extractPath, FileIO.SearchOption.SearchAllSubDirectories, "*.*")
                Dim relative_path = filePath.Replace(directory + "\", "")
                Try
                    My.Computer.FileSystem.DeleteFile(relative_path)
                Catch ex As Exception
                End Try
            Next
            Try
                My.Computer.FileSystem.DeleteDirectory(extractPath, DeleteDirectoryOption.DeleteAllContents)
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try

        Try
            ' Extraction errors, such as a missing zip, are shown in a message box rather than
            ' thrown.
            ZipFile.ExtractToDirectory(zipPath, extractPath)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Records a QSO that could not be sent, tagged with its action: 1 adds &lt;contactreplace&gt;,
    ''' 2 adds &lt;contactdelete&gt;, and anything else adds &lt;contactinfo&gt;. For example, "a=1"
    ''' with status 2 is stored as "a=1 &lt;contactdelete&gt;". The caller's string is unchanged
    ''' because it is passed by value, and the return value is always an empty string.
    ''' </summary>
    Public Function fill_UnsentQSO_log(UnsentQSO_data As String, status_UnsentQSO As Integer)
        TxtUnsentQSO.Text = UnsentQSO_data
        If status_UnsentQSO = 1 Then
            UnsentQSO_data += " <contactreplace>"
        ElseIf status_UnsentQSO = 2 Then
            UnsentQSO_data += " <contactdelete>"
        Else
            UnsentQSO_data += " <contactinfo>"
        End If
        write_UnsentQSO(UnsentQSO_data, status_UnsentQSO)

        Return ""
    End Function

    ''' <summary>
    ''' Uses the same tagging as fill_UnsentQSO_log, but writes to the forbidden log and mails the
    ''' tagged text with the subject "Error " plus the status, e.g. "Error 1".
    ''' </summary>
    Public Function fill_forbidden_log(UnsentQSO_data As String, status_UnsentQSO As Integer)
        TxtUnsentQSO.Text = UnsentQSO_data
        If status_UnsentQSO = 1 Then
            UnsentQSO_data += " <contactreplace>"
        ElseIf status_UnsentQSO = 2 Then
            UnsentQSO_data += " <contactdelete>"
        Else
            UnsentQSO_data += " <contactinfo>"
        End If
        write_forbidden(UnsentQSO_data, status_UnsentQSO)
        SendEmail(UnsentQSO_data, "Error " + status_UnsentQSO.ToString)
        Return ""
    End Function

    ''' <summary>
    ''' Uses the same tagging again for the error log, which is also mailed, so a Forbidden failure
    ''' produces two mails, one from each log.
    ''' </summary>
    Public Function fill_error_log(UnsentQSO_data As String, status_UnsentQSO As Integer)
        TxtUnsentQSO.Text = UnsentQSO_data
        If status_UnsentQSO = 1 Then
            UnsentQSO_data += " <contactreplace>"
        ElseIf status_UnsentQSO = 2 Then
            UnsentQSO_data += " <contactdelete>"
        Else
            UnsentQSO_data += " <contactinfo>"
        End If
        write_error(UnsentQSO_data, status_UnsentQSO)
        SendEmail(UnsentQSO_data, "Error " + status_UnsentQSO.ToString)
        Return ""
    End Function

    ''' <summary>
    ''' Online means a read stream to a public website could be opened; nothing is read from it. The
    ''' result is kept in internet, which the upload methods check before sending.
    ''' </summary>
    Public Function check_internet() As Boolean
        Try
            Using client = New WebClient()
                Using webStream = client.OpenRead("http://www.google.com")
                    internet = True
                    PctInternet.Image = Image.FromFile("hijau_.jpg")
                    Return True
                End Using
            End Using
        Catch
            PctInternet.Image = Image.FromFile("merah_.jpg")
            Me.WindowState = FormWindowState.Normal
            internet = False
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Maps a frequency in MHz to an amateur band name, or to "" when it lies in no range.
    ''' </summary>
    Public Function check_band(_data As String)
        Dim freq As Double
        ' Val reads only a period as the decimal separator and stops at the first character it
        ' can't read, so commas become periods. Text with no leading number gives 0, which matches
        ' no band.
        _data = _data.Replace(",", ".")
        freq = Val(_data)
        ' Bounds are inclusive. BtnLogin turns the entry "14.074" into "14074" and passes 14074 /
        ' 1000 = 14.074, which falls between 14 and 14.35 and gives "20M".
        If freq >= 0.136 And freq <= 0.137 Then
            Return "2190M"
        ElseIf freq >= 0.501 And freq <= 0.504 Then
            Return "560M"
        ElseIf freq >= 1.8 And freq <= 2 Then
            Return "160M"
        ElseIf freq >= 3.5 And freq <= 4 Then
            Return "80M"
        ElseIf freq >= 5.102 And freq <= 5.404 Then
            Return "60M"
        ElseIf freq >= 7 And freq <= 7.3 Then
            Return "40M"
        ElseIf freq >= 10 And freq <= 10.15 Then
            Return "30M"
        ElseIf freq >= 14 And freq <= 14.35 Then
            Return "20M"
        ElseIf freq >= 18.068 And freq <= 18.168 Then
            Return "17M"
        ElseIf freq >= 21 And freq <= 21.45 Then
            Return "15M"
        ElseIf freq >= 24.89 And freq <= 24.99 Then
            Return "12M"
        ElseIf freq >= 28 And freq <= 29.7 Then
            Return "10M"
        ElseIf freq >= 50 And freq <= 54 Then '6 M
            Return "6M"
        ElseIf freq >= 70 And freq <= 71 Then
            Return "4M"
        ElseIf freq >= 144 And freq <= 148 Then '2 M
            Return "2M"
        ElseIf freq >= 222 And freq <= 225 Then '1.25 M
            Return "1.25M"
        ElseIf freq >= 420 And freq <= 450 Then '70 cm
            Return "70CM"
        ElseIf freq >= 902 And freq <= 928 Then '33 cm
            Return "33CM"
        ElseIf freq >= 1240 And freq <= 1300 Then '23 cm
            Return "23CM"
        ElseIf freq >= 2300 And freq <= 2450 Then '13 cm
            Return "13CM"
        ElseIf freq >= 3300 And freq <= 3500 Then '9 cm
            Return "9CM"
        ElseIf freq >= 5650 And freq <= 5925 Then '6 cm
            Return "6CM"
        ElseIf freq >= 10000 And freq <= 10500 Then '3 cm
            Return "3CM"
        ElseIf freq >= 24000 And freq <= 24250 Then '1.25 cm
            Return "1.25CM"
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' A left click shrinks the form to its compact size; a right click opens the larger view.
    ''' </summary>
    Private Sub Logo_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseDown
        If (e.Button = MouseButtons.Left) Then
            Me.Width = 290
            Me.Height = 265
        ElseIf e.Button = MouseButtons.Right Then
            Me.Width = 473
            Me.Height = 600
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the message box, the title and a countdown to the event's stop time.
    ''' </summary>
    Private Sub TimerRunning_Tick(sender As Object, e As EventArgs) Handles TimerRunning.Tick
        RtbMessage.Text = ReadString
        Me.Text = login_nama(selected_combo)

        Dim end_date As Date
        end_date = FormEvent.DTP_Stop.Value
        ' Days is the whole-day part, truncated, of the span to UTC now. For example, 2 days 3
        ' hours left gives "2 Days to end" and "03:00:00", since hh shows only the hours within a
        ' day.
        Dim dateDifference As Integer = end_date.Subtract(Now.ToUniversalTime).Days
        If dateDifference > 0 Then
            LblEnd.Text = dateDifference.ToString + " Days to end" + vbCrLf + end_date.Subtract(Now.ToUniversalTime).ToString("hh\:mm\:ss")
        Else
            ' With under a day left, only hours, minutes and seconds are shown.
            LblEnd.Text = end_date.Subtract(Now.ToUniversalTime).ToString("hh\:mm\:ss") + " to end"
        End If
    End Sub

    ''' <summary>
    ''' Runs the same probe as check_internet on the timer, keeping the icon and the flag current.
    ''' </summary>
    Private Sub TimerInternet_Tick(sender As Object, e As EventArgs) Handles TimerInternet.Tick
        Try
            Using client = New WebClient()
                Try
                    Using webStream = client.OpenRead("http://www.google.com")
                        internet = True
                        PctInternet.Image = Image.FromFile("hijau_.jpg")
                        Exit Sub
                    End Using
                Catch ex As Exception
                    ' Rethrows so the outer catch does the offline marking in one place.
                    Throw
                End Try
            End Using
        Catch
            PctInternet.Image = Image.FromFile("merah_.jpg")
            Me.WindowState = FormWindowState.Normal
            internet = False
        End Try
    End Sub

    Private Sub TimerUpload_Tick(sender As Object, e As EventArgs) Handles TimerUpload.Tick

    End Sub

    ''' <summary>
    ''' Loads seven per-callsign settings from files named after TxtCallSign, creating any missing
    ''' file empty so reading never fails on absence. Newlines are stripped because BtnSaveKey_Click
    ''' writes each value with WriteLine. The values fill both the shared fields and the text boxes.
    ''' </summary>
    Public Sub load_key()
        If File.Exists(TxtCallSign.Text + "_HRDLOG_key.txt") = False Then
            Dim sw As New StreamWriter(TxtCallSign.Text + "_HRDLOG_key.txt")
            sw.Close()
        End If
        key_hrdlog = File.ReadAllText(TxtCallSign.Text + "_HRDLOG_key.txt")
        key_hrdlog = key_hrdlog.Replace(Environment.NewLine, "")

        If File.Exists(TxtCallSign.Text + "_CLUBLOG_key.txt") = False Then
            Dim sw As New StreamWriter(TxtCallSign.Text + "_CLUBLOG_key.txt")
            sw.Close()
        End If
        key_clublog = File.ReadAllText(TxtCallSign.Text + "_CLUBLOG_key.txt")
        key_clublog = key_clublog.Replace(Environment.NewLine, "")

        If File.Exists(TxtCallSign.Text + "_email.txt") = False Then
            Dim sw As New StreamWriter(TxtCallSign.Text + "_email.txt")
            sw.Close()
        End If
        a_email = File.ReadAllText(TxtCallSign.Text + "_email.txt")
        a_email = a_email.Replace(Environment.NewLine, "")

        If File.Exists(TxtCallSign.Text + "_eQSL_key.txt") = False Then
            Dim sw As New StreamWriter(TxtCallSign.Text + "_eQSL_key.txt")
            sw.Close()
        End If
        key_eqsl = File.ReadAllText(TxtCallSign.Text + "_eQSL_key.txt")
        key_eqsl = key_eqsl.Replace(Environment.NewLine, "")

        If File.Exists(TxtCallSign.Text + "_lotw_key.txt") = False Then
            Dim sw As New StreamWriter(TxtCallSign.Text + "_lotw_key.txt")
            sw.Close()
        End If
        key_lotw = File.ReadAllText(TxtCallSign.Text + "_lotw_key.txt")
        key_lotw = key_lotw.Replace(Environment.NewLine, "")

        If File.Exists(TxtCallSign.Text + "_lotw_loc.txt") = False Then
            Dim sw As New StreamWriter(TxtCallSign.Text + "_lotw_loc.txt")
            sw.Close()
        End If
        lotw_loc = File.ReadAllText(TxtCallSign.Text + "_lotw_loc.txt")
        lotw_loc = lotw_loc.Replace(Environment.NewLine, "")

        If File.Exists(TxtCallSign.Text + "_qrz_API.txt") = False Then
            Dim sw As New StreamWriter(TxtCallSign.Text + "_qrz_API.txt")
            sw.Close()
        End If
        qrz_api = File.ReadAllText(TxtCallSign.Text + "_qrz_API.txt")
        qrz_api = qrz_api.Replace(Environment.NewLine, "")

        TxtHRDLogKey.Text = key_hrdlog
        TxtClubLogKey.Text = key_clublog
        TxtEmail.Text = a_email
        TxteQSLKey.Text = key_eqsl
        TxtLoTWKey.Text = key_lotw
        TxtLoTWLoc.Text = lotw_loc
        TxtQrzAPI.Text = qrz_api
    End Sub

    ''' <summary>
    ''' Posts one ADIF record to HRDLog. Returns True when there is nothing to do (offline or no
    ''' key) or when the response arrives, and False when any request stage throws.
    ''' </summary>
    Public Function Upload_hrdlog(QSOAdif As String)
        If internet = False Then
            Return True
        End If
        ' Keys are reloaded on every call, so a changed callsign or key takes effect on the next
        ' upload.
        load_key()
        If key_hrdlog = "" Then
            Return True
        End If
        ' Only the ADIF is URL-encoded; callsign, key and version are sent as they are.
        Dim BuildStr As String = "Callsign=" + TxtCallSign.Text + "&Code=" + key_hrdlog + "&App=" + app_version + "&ADIFData=" + Web.HttpUtility.UrlEncode(QSOAdif)

        Dim request As WebRequest
        Try
            request = WebRequest.Create("http://robot.hrdlog.net/newentry.aspx")
            request.Timeout = 5000
            request.Method = "POST"
            request.ContentType = "application/x-www-form-urlencoded"
            request.ContentLength = BuildStr.Length
        Catch ex As Exception
            Return False
        End Try
        Dim requestWriter As StreamWriter
        Try
            requestWriter = New StreamWriter(request.GetRequestStream)
            requestWriter.Write(BuildStr)
            requestWriter.Close()
        Catch ex As Exception
            Return False
        End Try
        Dim response As HttpWebResponse, responseStream As Stream
        Try
            response = request.GetResponse
        Catch ex As Exception
            Return False
        End Try

        responseStream = response.GetResponseStream
        Dim reader As New StreamReader(responseStream)
        Dim responseFromServer As String = reader.ReadToEnd
        response.Close()
        Return True
    End Function

End Class
