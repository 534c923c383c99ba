Imports Newtonsoft.Json.Linq

''' <summary>
''' One test a job of shared/JOBS.md, through the running program.
''' </summary>
Public Class JobTests
    Public Sub New()
        TheApp.Start()
    End Sub

    <Fact>
    Public Sub JtdxRecordGoesToLogServerSpotServerAndLocalLog()
        SendUdp(Adif("call JA1JT", "gridsquare PM95", "mode FT8", "rst_sent -10", "rst_rcvd -12", "qso_date 20261216",
                     "time_on 021500", "qso_date_off 20261216", "time_off 021600", "band 20m", "freq 14.075123", "station_callsign YB0ACT"))
        Dim record = WaitFor(Function() LogServer("ACT26").FirstOrDefault(Function(r) r.Value(Of String)("call") = "JA1JT"))
        Assert.NotNull(record)
        Assert.Equal("tok-act26", record.Value(Of String)("token"))
        Assert.Equal("JTDX-WSJTX-MSHV 20261216021500", record.Value(Of String)("id"))
        Assert.Contains(JArray.Parse(GetText("http://api.spotserver.example:3000/spot/list?event_code=ACT26")),
                        Function(s) s.Value(Of String)("station_callsign") = "YB0ACT" AndAlso s.Value(Of String)("band") = "20M")
        Assert.Equal({"20261216021500|JA1JT|YB0ACT|20M|14.075|FT8|-10|YB0ACT|-12|YB0ACT|||1797387300"},
                     Rows("SELECT * FROM CALL_YB0ACT WHERE callsign = 'JA1JT'"))
    End Sub
End Class
