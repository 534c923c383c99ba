' Turns one received logger message held in real_data into three things: a query string for the
' server, a local log entry and an ADIF record. It also refreshes the on-air spot for the station.
' pilih_data works out the message kind, then reads either N1MM XML tags or ADIF fields into
' shared fields such as call_, band_, mode_ and txfreq_, adding each one to the ampersand-joined
' string kirim as it goes. Only when the closing marker is present (<ID> for N1MM, <EOR> for ADIF)
' does it fill the form controls, call chg_spot_online and search_spot_id, append the session
' values, upload, and write the local log. chg_spot_online posts an inactive spot for the
' previously remembered station and an active spot for the current controls, stores the current
' values for its next call, then checks the station against the station_callsign list.
Imports System.Data.SQLite
Imports System.Media
Imports System.Runtime.InteropServices
Imports System.Math
Imports Newtonsoft.Json

Partial Public Class FormConnect
    Sub pilih_data()
        Dim start_ As Integer
        Dim finish_ As Integer
        Dim length_ As Integer
        Dim kirim As String
        kirim = ""
        ' is_n1mm is reset on every call, so it reflects only the message now being parsed.
        is_n1mm = False
        ' Replace is tested before delete. status_data becomes 1 for Change, 2 for Delete and 0
        ' for Add. A message starting with <contactinfo> at position 0 leaves status_data and the
        ' label as the previous message set them, and any other text, ADIF included, counts as an
        ' Add.
        If real_data.IndexOf("<contactreplace>") > -1 Then
            status_data = 1
            LblTrxType.Text = "Change"
        ElseIf real_data.IndexOf(("<contactdelete>")) > -1 Then
            status_data = 2
            LblTrxType.Text = "Delete"
        ElseIf real_data.IndexOf(("<contactinfo>")) = 0 Then
            'Do nothing'
        Else
            status_data = 0
            LblTrxType.Text = "Add"
        End If
        ' Each N1MM tag below is read the same way: find the opening tag, skip the tag's own
        ' length, and take the text up to the closing tag. A tag missing from this message leaves
        ' its shared field holding whatever an earlier message put there.
        If real_data.IndexOf("<app>N1MM</app>") > -1 Then
            is_n1mm = True
            If real_data.IndexOf("<timestamp>") > -1 Then
                ' The 19 characters after "<timestamp>" (11 characters) are expected in yyyy-MM-dd
                ' HH:mm:ss form. Removing dashes and colons gives yyyyMMdd HHmmss, so characters
                ' 0-7 are the date and 9-14 the time, while dateNtime also drops the space to give
                ' yyyyMMddHHmmss.
                start_ = real_data.IndexOf("<timestamp>") + 11
                length_ = 19
                datetime_ = real_data.Substring(start_, length_)
                datetime_ = datetime_.Replace("-", "")
                datetime_ = datetime_.Replace(":", "")
                dateNtime = datetime_.Replace(" ", "")
                datetime_ = "date=" + datetime_.Substring(0, 8) + "&time=" + datetime_.Substring(9, 6)
                kirim = kirim + datetime_
            End If
            If real_data.IndexOf("<mycall>") > -1 Then
                start_ = real_data.IndexOf("<mycall>")
                finish_ = real_data.IndexOf("</mycall>")
                start_ = start_ + 8
                length_ = finish_ - start_
                mycall_ = real_data.Substring(start_, length_)
                kirim = kirim & "&mycall=" & mycall_
            End If
            If real_data.IndexOf("<rxfreq>") > -1 Then
                start_ = real_data.IndexOf("<rxfreq>")
                finish_ = real_data.IndexOf("</rxfreq>")
                start_ = start_ + 8
                length_ = finish_ - start_
                ' The last two characters are dropped and a dot goes three places from the end.
                ' For example, "1420000" becomes "14200" and then "14.200". The value needs at
                ' least five characters, otherwise the insert position is negative.
                rxfreq_ = real_data.Substring(start_, length_ - 2)
                Dim n = rxfreq_.Length
                rxfreq_ = rxfreq_.Insert(n - 3, ".")
                kirim = kirim & "&rxfreq=" & rxfreq_
            End If
            If real_data.IndexOf("<txfreq>") > -1 Then
                start_ = real_data.IndexOf("<txfreq>")
                finish_ = real_data.IndexOf("</txfreq>")
                start_ = start_ + 8
                length_ = finish_ - start_
                txfreq_ = real_data.Substring(start_, length_ - 2)
                Dim n = txfreq_.Length
                txfreq_ = txfreq_.Insert(n - 3, ".")
                kirim = kirim & "&txfreq=" & txfreq_.ToUpper
                ' The band comes from check_band given the dotted frequency. It is shown on
                ' LblBand and sent as band.
                band_ = check_band(txfreq_)
                LblBand.Text = band_
                kirim = kirim & "&band=" & band_
            End If
            If real_data.IndexOf("<operator>") > -1 Then
                start_ = real_data.IndexOf("<operator>")
                finish_ = real_data.IndexOf("</operator>")
                start_ = start_ + 10
                length_ = finish_ - start_
                ' The operator sent is the station's own call from TxtMyCall with carriage returns
                ' removed, not the text inside the operator tag.
                operator_ = TxtMyCall.Text.Replace(vbCr, "")
                kirim = kirim & "&operator=" & operator_
            End If
            If real_data.IndexOf("<mode>") > -1 Then
                start_ = real_data.IndexOf("<mode>")
                finish_ = real_data.IndexOf("</mode>")
                start_ = start_ + 6
                length_ = finish_ - start_
                mode_ = real_data.Substring(start_, length_)
                ' "USB" and "LSB", like any other piece of the text "USB/LSB", are reported as
                ' SSB. Every other mode passes through unchanged.
                mode_ = IIf("USB/LSB".IndexOf(mode_) > -1, "SSB", mode_)
                CboMode.Text = mode_
                kirim = kirim & "&mode=" & mode_
            End If
            If real_data.IndexOf("<call>") > -1 Then
                start_ = real_data.IndexOf("<call>")
                finish_ = real_data.IndexOf("</call>")
                start_ = start_ + 6
                length_ = finish_ - start_
                call_ = real_data.Substring(start_, length_)
                kirim = kirim & "&call=" & call_
            End If
            If real_data.IndexOf("<stationprefix>") > -1 Then
                start_ = real_data.IndexOf("<stationprefix>")
                finish_ = real_data.IndexOf("</stationprefix>")
                start_ = start_ + 15
                length_ = finish_ - start_
                ' The stationprefix value is what goes out as station_callsign, separately from
                ' mycall.
                station_callsign_ = real_data.Substring(start_, length_)
                kirim = kirim & "&station_callsign=" & station_callsign_
            End If
            If real_data.IndexOf("<snt>") > -1 Then
                start_ = real_data.IndexOf("<snt>")
                finish_ = real_data.IndexOf("</snt>")
                start_ = start_ + 5
                length_ = finish_ - start_
                snt_ = real_data.Substring(start_, length_)
                kirim = kirim & "&snt=" & snt_
            End If
            If real_data.IndexOf("<sntnr>") > -1 Then
                start_ = real_data.IndexOf("<sntnr>")
                finish_ = real_data.IndexOf("</sntnr>")
                start_ = start_ + 7
                length_ = finish_ - start_
                sntnr_ = real_data.Substring(start_, length_)
                kirim = kirim & "&sntnr=" & sntnr_
            End If
            If real_data.IndexOf("<rcv>") > -1 Then
                start_ = real_data.IndexOf("<rcv>")
                finish_ = real_data.IndexOf("</rcv>")
                start_ = start_ + 5
                length_ = finish_ - start_
                rcv_ = real_data.Substring(start_, length_)
                kirim = kirim & "&rcv=" & rcv_
            End If
            If real_data.IndexOf("<rcvnr>") > -1 Then
                start_ = real_data.IndexOf("<rcvnr>")
                finish_ = real_data.IndexOf("</rcvnr>")
                start_ = start_ + 7
                length_ = finish_ - start_
                rcvnr_ = real_data.Substring(start_, length_)
                kirim = kirim & "&rcvnr=" & rcvnr_
            End If
            If real_data.IndexOf("<gridsquare>") > -1 Then
                start_ = real_data.IndexOf("<gridsquare>")
                finish_ = real_data.IndexOf("</gridsquare>")
                start_ = start_ + 12
                length_ = finish_ - start_
                ' An empty gridsquare tag (length 0) still sends the parameter, with a single
                ' space as its value, and keeps the previous gridsquare_.
                If length_ > 0 Then
                    gridsquare_ = real_data.Substring(start_, length_)
                    kirim = kirim & "&gridsquare=" & gridsquare_
                Else
                    kirim = kirim & "&gridsquare= "
                End If

            End If
            ' The <ID> tag triggers the whole upload, so every tag tested above must already have
            ' been parsed by this point.
            If real_data.IndexOf("<ID>") > -1 Then
                start_ = real_data.IndexOf("<ID>")
                finish_ = real_data.IndexOf("</ID>")
                start_ = start_ + 4
                length_ = finish_ - start_
                id_ = real_data.Substring(start_, length_)
                ' TxtDX receives the logged own call mycall_, not the worked call, so
                ' chg_spot_online spots and validates that station.
                TxtDX.Text = mycall_
                TxtCallSign.Text = TxtDX.Text
                load_key()
                LblBand.Text = band_
                CboMode.Text = mode_
                ' TxtFreq holds the frequency without its dot, for example 14.200 becomes 14200.
                TxtFreq.Text = txfreq_.Replace(".", "")
                chg_spot_online()
                ' spot_id_active is appended only after search_spot_id has run, so this call has
                ' to stay before the spot_id line.
                search_spot_id()
                kirim = kirim & "&event_code=" & login_code(selected_combo)
                kirim = kirim & "&token=" & data_token
                kirim = kirim & "&spot_id=" & spot_id_active
                kirim = kirim & "&id=" & id_
                kirim = kirim & "&netbiosname=" & pcname_.Trim.ToUpper
                kirim = kirim & "&pcip=" & pcip_.Trim
                kirim = kirim & "&server_key=" & server_key_
                ' client_time is the current UTC time as yyyyMMddHHmmss.
                kirim = kirim & "&client_time=" & Format(Date.UtcNow, "yyyyMMddHHmmss")
                ' In this branch real_data keeps the raw XML with the query string appended,
                ' whereas the ADIF branch clears real_data once it is done.
                real_data = real_data + kirim
                ' status_data is an Integer, so the label shows 0, 1 or 2 here instead of the
                ' words set earlier.
                LblTrxType.Text = status_data

                Dim qso_date, qso_time As String
                qso_date = Strings.Left(dateNtime, 8)
                qso_time = Strings.Right(dateNtime, 6)
                ' Each ADIF field is written as <NAME:length>value. A 5-character call gives
                ' "<CALL:5>" followed by the call and a space. Every field used must be
                ' non-Nothing for .Length to work.
                adif_line = "<CALL:" & call_.Length & ">" & call_ & " "
                adif_line += "<QSO_DATE:8>" + qso_date + " "
                adif_line += "<TIME_ON:6>" + qso_time + " "
                adif_line += "<BAND:" & band_.Length & ">" & band_ & " "
                adif_line += "<FREQ:" & txfreq_.Length & ">" & txfreq_ & " "
                adif_line += "<MODE:" & mode_.Length & ">" & mode_ & " "
                adif_line += "<RST_SENT:" & snt_.Length & ">" & snt_ & " "
                adif_line += "<RST_RCVD:" & rcv_.Length & ">" & rcv_ & " "
                adif_line += "<STX:" & sntnr_.Length & ">" & sntnr_ & " "
                adif_line += "<SRX:" & rcvnr_.Length & ">" & rcvnr_ & " "
                adif_line += "<STATION_CALLSIGN:" & mycall_.Length & ">" & mycall_ & " "
                adif_line += "<OPERATOR:" & operator_.Length & ">" & operator_ & " "
                ' The declared length 8 matches the number of characters in the fixed comment
                ' text.
                adif_line += "<COMMENT:8>SelnoRio"
                adif_line += "<EOR>"

                ' The query string goes to the server first, then the local log is written.
                Upload_Server_melmefen(kirim)
                Write_LocalDB_log()
                adif_line = ""
                If ChkAutoUpload.Checked = True Then
                    upload_5logs(adif_line)
                End If
            End If

        Else
            ' Anything not tagged as N1MM is treated as an ADIF record, which TxtUnsentQSO reports
            ' as JTDX once a QSO_DATE field is found.
            TxtInput.Text = real_data
            TxtUnsentQSO.Text = "Not N1MM"
            ' Upper-casing makes the tag searches case-insensitive, but it also upper-cases every
            ' value taken from the record.
            real_data = real_data.ToUpper
            Dim text_id As String
            ' The date is the 8 characters after "<QSO_DATE:8>" (12 characters), and the time is
            ' the 6 after "<TIME_ON:6>" (11 characters). text_id and dateNtime both end up as date
            ' followed by time, 14 characters.
            If real_data.IndexOf("<QSO_DATE:8>") > -1 Then
                TxtUnsentQSO.Text = "JTDX"
                start_ = real_data.IndexOf("<QSO_DATE:8>")
                finish_ = real_data.IndexOf("<TIME_ON:6>")
                start_ = start_ + 12
                length_ = 8
                datetime_ = real_data.Substring(start_, length_)
                dateNtime = real_data.Substring(start_, length_)
                kirim = "date=" + datetime_
                text_id = datetime_
                'time_on 
                start_ = real_data.IndexOf("<TIME_ON:6>")
                finish_ = real_data.IndexOf("<QSO_DATE_OFF:8>")
                start_ = start_ + 11
                length_ = 6
                datetime_ = real_data.Substring(start_, length_)
                kirim = kirim + "&time=" + datetime_
                text_id = text_id + datetime_
                dateNtime = dateNtime + real_data.Substring(start_, length_)
            End If

            ' The two characters after the colon are read with Val, which stops at the first
            ' non-digit. With "5>" the length is 5 and the value starts 2 characters on. With "12"
            ' it is 12 and the value starts 3 on, past both digits and ">". Only one- or two-digit
            ' lengths fit this scheme, and every ADIF field below repeats it.
            If real_data.IndexOf("<CALL:") > -1 Then
                start_ = real_data.IndexOf("<CALL:")
                start_ = start_ + 6
                length_ = CInt(Val(real_data.Substring(start_, 2)))
                If length_ < 10 Then
                    call_ = real_data.Substring(start_ + 2, length_)
                Else
                    call_ = real_data.Substring(start_ + 3, length_)
                End If

                kirim = kirim & "&call=" & call_
            End If
            ' "<STATION_CALLSIGN:" is 18 characters. Its value is sent as both mycall and
            ' station_callsign, and the operator again comes from TxtMyCall.
            If real_data.IndexOf("<STATION_CALLSIGN:") > -1 Then
                start_ = real_data.IndexOf("<STATION_CALLSIGN:")
                start_ = start_ + 18
                length_ = CInt(Val(real_data.Substring(start_, 2)))
                If length_ < 10 Then
                    mycall_ = real_data.Substring(start_ + 2, length_)
                Else
                    mycall_ = real_data.Substring(start_ + 3, length_)
                End If
                kirim = kirim & "&mycall=" & mycall_
                kirim = kirim & "&station_callsign=" & mycall_
                operator_ = TxtMyCall.Text.Replace(vbCr, "")
                kirim = kirim & "&operator=" & operator_
            End If

            If real_data.IndexOf("<BAND:") > -1 Then
                start_ = real_data.IndexOf("<BAND:")
                start_ = start_ + 6
                length_ = CInt(Val(real_data.Substring(start_, 2)))
                If length_ < 10 Then
                    band_ = real_data.Substring(start_ + 2, length_)
                Else
                    band_ = real_data.Substring(start_ + 3, length_)
                End If
                band_ = band_.ToUpper
                LblBand.Text = band_
                kirim = kirim & "&band=" & band_
            End If
            If real_data.IndexOf("<MODE:") > -1 Then
                start_ = real_data.IndexOf("<MODE:")
                start_ = start_ + 6
                length_ = CInt(Val(real_data.Substring(start_, 2)))
                If length_ < 10 Then
                    mode_ = real_data.Substring(start_ + 2, length_)
                Else
                    mode_ = real_data.Substring(start_ + 3, length_)
                End If
                ' submode_ is cleared first so a record without SUBMODE does not reuse a value
                ' from an earlier record.
                submode_ = ""
                If real_data.IndexOf("<SUBMODE:") > -1 Then
                    start_ = real_data.IndexOf("<SUBMODE:")
                    start_ = start_ + 9
                    length_ = CInt(Val(real_data.Substring(start_, 2)))
                    ' SUBMODE always skips 2 characters, so it assumes a one-digit length.
                    submode_ = real_data.Substring(start_ + 2, length_)
                End If
                CboMode.Text = mode_
                kirim = kirim & "&mode=" & mode_ & "&submode=" & submode_
            End If

            ' "<FREQ_RX:" and "<FREQ:" never match each other because the colon follows FREQ
            ' directly. Commas become dots and the last three characters are cut, for example
            ' "14.074000" becomes "14.074".
            If real_data.IndexOf("<FREQ_RX:") > -1 Then
                start_ = real_data.IndexOf("<FREQ_RX:")
                start_ = start_ + 9
                length_ = CInt(Val(real_data.Substring(start_, 2)))
                If length_ < 10 Then
                    rxfreq_ = real_data.Substring(start_ + 2, length_)
                Else
                    rxfreq_ = real_data.Substring(start_ + 3, length_)
                End If
                rxfreq_ = rxfreq_.Replace(",", ".")
                rxfreq_ = Microsoft.VisualBasic.Left(rxfreq_, Len(rxfreq_) - 3)
                kirim = kirim & "&rxfreq=" + rxfreq_
            End If

            If real_data.IndexOf("<FREQ:") > -1 Then
                start_ = real_data.IndexOf("<FREQ:")
                start_ = start_ + 6
                length_ = CInt(Val(real_data.Substring(start_, 2)))
                If length_ < 10 Then
                    txfreq_ = real_data.Substring(start_ + 2, length_)
                Else
                    txfreq_ = real_data.Substring(start_ + 3, length_)
                End If
                txfreq_ = txfreq_.Replace(",", ".")
                txfreq_ = Microsoft.VisualBasic.Left(txfreq_, Len(txfreq_) - 3)
                ' The same dotted value without its dot fills TxtFreq, for example "14.074"
                ' becomes "14074".
                TxtFreq.Text = txfreq_.Replace(".", "")
                kirim = kirim & "&txfreq=" & txfreq_
            End If
            If real_data.IndexOf("<RST_SENT:") > -1 Then
                start_ = real_data.IndexOf("<RST_SENT:")
                start_ = start_ + 10
                length_ = CInt(Val(real_data.Substring(start_, 2)))
                If length_ < 10 Then
                    snt_ = real_data.Substring(start_ + 2, length_)
                Else
                    snt_ = real_data.Substring(start_ + 3, length_)
                End If
                kirim = kirim & "&snt=" & snt_
            End If
            If real_data.IndexOf("<RST_RCVD:") > -1 Then
                start_ = real_data.IndexOf("<RST_RCVD:")
                start_ = start_ + 10
                length_ = CInt(Val(real_data.Substring(start_, 2)))
                If length_ < 10 Then
                    rcv_ = real_data.Substring(start_ + 2, length_)
                Else
                    rcv_ = real_data.Substring(start_ + 3, length_)
                End If
                kirim = kirim & "&rcv=" & rcv_
            End If

            ' "<MY_GRIDSQUARE:" is 15 characters. Its text does not contain "<GRIDSQUARE:" because
            ' an underscore, not "<", precedes GRIDSQUARE, so the two fields are found separately.
            If real_data.IndexOf("<MY_GRIDSQUARE:") > -1 Then
                start_ = real_data.IndexOf("<MY_GRIDSQUARE:")
                start_ = start_ + 15
                length_ = CInt(Val(real_data.Substring(start_, 2)))
                If length_ < 10 Then
                    mygrid_ = real_data.Substring(start_ + 2, length_)
                Else
                    mygrid_ = real_data.Substring(start_ + 3, length_)
                End If
                kirim = kirim & "&my_gridsquare=" & mygrid_
            End If

            If real_data.IndexOf("<GRIDSQUARE:") > -1 Then
                start_ = real_data.IndexOf("<GRIDSQUARE:")
                start_ = start_ + 12
                length_ = CInt(Val(real_data.Substring(start_, 2)))
                If length_ < 10 Then
                    gridsquare_ = real_data.Substring(start_ + 2, length_)
                Else
                    gridsquare_ = real_data.Substring(start_ + 3, length_)
                End If
                kirim = kirim & "&gridsquare=" & gridsquare_
            Else
                ' When the record has no GRIDSQUARE, the parameter is still sent with a single
                ' space.
                kirim = kirim & "&gridsquare= "
            End If

            ' Without <EOR> the fields are parsed into the shared fields and controls, but nothing
            ' is uploaded or logged and real_data is kept.
            If real_data.IndexOf("<EOR>") > -1 Then
                TxtDX.Text = mycall_
                TxtCallSign.Text = TxtDX.Text
                load_key()
                CboMode.Text = mode_
                TxtFreq.Text = txfreq_.Replace(".", "")
                chg_spot_online()
                search_spot_id()
                kirim = kirim & "&event_code=" & login_code(selected_combo)
                kirim = kirim & "&token=" & data_token
                kirim = kirim & "&spot_id=" & spot_id_active
                kirim = kirim & "&netbiosname=" & pcname_.Trim.ToUpper
                kirim = kirim & "&pcip=" & pcip_.Trim.ToUpper
                ' The id is a fixed label followed by the 14-character date and time built from
                ' QSO_DATE and TIME_ON.
                kirim = kirim & "&id=JTDX-WSJTX-MSHV " & text_id
                kirim = kirim & "&server_key=" & server_key_
                kirim = kirim & "&client_time=" & Format(Date.UtcNow, "yyyyMMddHHmmss")
                LblTrxType.Text = status_data

                Dim qso_date, qso_time As String
                qso_date = Strings.Left(dateNtime, 8)
                qso_time = Strings.Right(dateNtime, 6)
                adif_line = "<CALL:" & call_.Length & ">" & call_ & " "
                adif_line += "<QSO_DATE:8>" + qso_date + " "
                adif_line += "<TIME_ON:6>" + qso_time + " "
                adif_line += "<BAND:" & band_.Length & ">" & band_ & " "
                adif_line += "<FREQ:" & txfreq_.Length & ">" & txfreq_ & " "
                adif_line += "<MODE:" & mode_.Length & ">" & mode_ & " "
                adif_line += "<RST_SENT:" & snt_.Length & ">" & snt_ & " "
                adif_line += "<RST_RCVD:" & rcv_.Length & ">" & rcv_ & " "
                ' ADIF records carry no serial numbers here, so STX and SRX are cleared and
                ' written as zero-length fields such as "<STX:0> ".
                sntnr_ = ""
                rcvnr_ = ""
                adif_line += "<STX:" & sntnr_.Length & ">" & sntnr_ & " "
                adif_line += "<SRX:" & rcvnr_.Length & ">" & rcvnr_ & " "
                adif_line += "<STATION_CALLSIGN:" & mycall_.Length & ">" & mycall_ & " "
                adif_line += "<OPERATOR:" & operator_.Length & ">" & operator_ & " "
                ' The declared length 10 matches the number of characters in the fixed comment
                ' text.
                adif_line += "<COMMENT:10>QSOConnect"
                adif_line += "<EOR>"

                Upload_Server_melmefen(kirim)
                Write_LocalDB_log()
                adif_line = ""
                If ChkAutoUpload.Checked = True Then
                    upload_5logs(adif_line)
                End If

                ' Clearing real_data means the same record is not processed twice.
                real_data = ""
            End If
        End If
        ' This runs on every path, so the label always ends up showing the numeric status_data.
        LblTrxType.Text = status_data
    End Sub
    ''' <summary>
    ''' Moves the on-air spot from the previously remembered station to the one in the form
    ''' controls, then checks whether that station may be logged. The outcome is recorded in
    ''' isForbidden, and create_dataQSO runs only on allowed paths.
    ''' </summary>
    Private Sub chg_spot_online()
        ' _de stays empty until the first call stores TxtMyCall. From then on, the old station,
        ' band, frequency and mode are first posted with active=0 to take the previous spot down.
        If _de <> "" Then
            Spot_status_data = 0
            send_online = "station_callsign=" & _dx & "&operator=" & _de & "&band=" & _band.ToUpper _
               & "&freq=" & _freq.Replace(".", "") & "&mode=" & _mode & "&event_code=" & login_code(selected_combo) _
               & "&active=" & Spot_status_data & "&netbiosname=" & pcname_.Trim.ToUpper & "&pcip=" & pcip_.Trim _
               & "&note=Test" & "&token=" & data_token & "&server_key=" & server_key_

            ' Every space is stripped from the whole query, values included, for example in band,
            ' mode or the calls.
            send_online = send_online.Replace(" ", "")
            Upload_OnAir(send_online)
        End If
        ' The new spot is built from the current control values with active=1. It is posted before
        ' the station is validated, so an invalid station has already been spotted when the
        ' message appears.
        Spot_status_data = 1
        send_online = "station_callsign=" & TxtDX.Text & "&operator=" & TxtMyCall.Text & "&band=" & LblBand.Text.ToUpper _
               & "&freq=" & TxtFreq.Text.Replace(".", "") & "&mode=" & CboMode.Text & "&event_code=" & login_code(selected_combo) _
               & "&active=" & Spot_status_data & "&netbiosname=" & pcname_.Trim.ToUpper & "&pcip=" & pcip_.Trim _
               & "&note=Test" & "&token=" & data_token & "&server_key=" & server_key_

        send_online = send_online.Replace(" ", "")

        Upload_OnAir(send_online)
        My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Exclamation)
        If Spot_on = True Then
            write_spot_dx(TxtFreq.Text, TxtDX.Text)
        End If
        ' These remembered values are what the next call deactivates. They are stored even if
        ' validation below rejects the station.
        _de = TxtMyCall.Text
        _dx = TxtDX.Text
        _band = LblBand.Text
        _mode = CboMode.Text
        _freq = TxtFreq.Text

        ' The station must equal an entry of station_callsign exactly after trimming. A listed
        ' station gets a black call and has its key and QSO data prepared.
        index_callsign = Array.IndexOf(station_callsign, TxtDX.Text.Trim)
        isForbidden = False
        If index_callsign > -1 Then
            TxtDX.ForeColor = Color.Black
            TxtCallSign.Text = TxtDX.Text
            load_key()
            create_dataQSO()

        Else
            ' For an unlisted station outside personal and contest modes, the call turns red, a
            ' bilingual message is shown, isForbidden is set, and the method returns before
            ' create_dataQSO.
            If (ispersonal = False) Then
                If (iscontest = False) Then
                    TxtDX.ForeColor = Color.Red
                    FormMessage.LblMessage.Text = TxtDX.Text & " bukan Activator valid" + vbCrLf + TxtDX.Text & " is not valid Activator"
                    FormMessage.ShowDialog()
                    isForbidden = True
                    TxtDX.Focus()
                    Exit Sub
                ElseIf iscontest = True Then
                    ' In contest mode any unlisted station is accepted, but create_dataQSO is not
                    ' called.
                    isForbidden = False
                    TxtDX.ForeColor = Color.Black
                End If
            ElseIf ispersonal = True Then
                ' In personal mode an unlisted station is accepted only when it equals the
                ' operator's own call. In that case create_dataQSO runs before load_key, the
                ' reverse of the order used for listed stations.
                If TxtDX.Text <> TxtMyCall.Text Then
                    TxtDX.ForeColor = Color.Red
                    FormMessage.LblMessage.Text = TxtDX.Text & " bukan Activator valid" + vbCrLf + TxtDX.Text & " is not valid Activator"
                    FormMessage.ShowDialog()
                    isForbidden = True
                    TxtDX.Focus()
                    Exit Sub
                Else
                    create_dataQSO()
                    TxtDX.ForeColor = Color.Black
                    TxtDX.Text = TxtMyCall.Text
                    load_key()
                End If
            End If
        End If
    End Sub

End Class
