' Writes a logged contact as an ADIF record and sends it to several logging services. upload_5logs
' builds the record from the form's current QSO fields when no line is given, saves it to a
' temporary .adi file, hands the file path to the LoTW upload and the record text to the other
' four uploads, then deletes the file. Dispose frees the form's components.
Imports System.IO
Imports System.Net.Sockets
Imports System.Threading
Imports System.Diagnostics
Imports System.Runtime.InteropServices
Imports System.Data.SQLite
Imports System.ComponentModel
Imports System.Net.NetworkInformation


Imports System.Security.Permissions

Partial Public Class FormConnect
    Private Sub upload_5logs(adif_line As String)
        ' Nothing is written or sent when isForbidden is set or when internet is false.
        If isForbidden Then Exit Sub
        If internet Then
            ' The callsign with "/" changed to "_" appears twice, joined by "-", before the
            ' timestamp.
            Dim filepath As String = TxtCallSign.Text.Replace("/", "_") + "-" + TxtCallSign.Text.Replace("/", "_") + "-" + Format(Now, "yyyyMMdd_HHmmss") + ".adi"
            Dim sw As StreamWriter
            If adif_line = "" Then
                ' The first 8 characters of dateNtime give the date and the last 6 give the time.
                Dim my_date As String = Microsoft.VisualBasic.Left(dateNtime, 8)
                Dim my_time As String = Microsoft.VisualBasic.Right(dateNtime, 6)
                ' Each tag carries its value's length, so mode_ "FT8" becomes "<MODE:3>FT8 ".
                adif_line = "<CALL:" & call_.Length & ">" & call_ & " "
                adif_line += "<QSO_DATE:8>" & my_date & " "
                adif_line += "<TIME_ON:6>" & my_time & " "
                adif_line += "<BAND:" & band_.Length & ">" & band_ & " "
                adif_line += "<FREQ:" & txfreq_.Length & ">" & txfreq_ & " "
                adif_line += "<MODE:" & mode_.Length & ">" & mode_ & " "
                adif_line += "<RST_SENT:" & snt_.Length & ">" & snt_ & " "
                adif_line += "<RST_RCVD:" & rcv_.Length & ">" & rcv_ & " "
                ' Sent and received serial numbers are added only for N1MM contacts.
                If is_n1mm Then
                    adif_line += $"<STX:{sntnr_.Length}>{sntnr_} "
                    adif_line += $"<SRX:{rcvnr_.Length}>{rcvnr_} "
                End If
                adif_line += $"<STATION_CALLSIGN:{mycall_.Length}>{mycall_} "
                adif_line += $"<OPERATOR:{operator_.Length}>{operator_} "
                ' The length 10 matches the ten characters of "QSOConnect".
                adif_line += "<COMMENT:10>QSOConnect"
                adif_line += "<EOR>"
            End If

            ' The file is opened for appending and closed before Upload_lotw reads it by path.
            sw = New StreamWriter(filepath, True)
            sw.Write(adif_line)
            sw.WriteLine()
            sw.Close()
            Upload_lotw(filepath)
            Upload_hrdlog(adif_line)
            Upload_clublog(adif_line)
            Upload_eQSL(adif_line)
            Upload_QRZ(adif_line)
            ' The pause comes before the delete, and a failed delete is ignored.
            Thread.Sleep(500)
            Try
                My.Computer.FileSystem.DeleteFile(filepath)
            Catch ex As Exception

            End Try
        End If
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block runs the base Dispose even if disposing the components throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
