Module ModuleConnect
    'Rig settings (Rig_Config)
    Public Rig_ID As String = ""
    Public Rig_Com As String = ""

    'Local database and date format
    Public cnString As String = ""
    Public culture As Globalization.CultureInfo = Globalization.CultureInfo.CurrentCulture
    Public CustomFormat As String = ""

    'Event chosen in FormEvent; login_code and login_nama are indexed by selected_combo
    Public login_code() As String = {""}
    Public login_nama() As String = {""}
    Public selected_combo As Integer = 0
    Public data_token As String = ""
    Public event_on As Boolean = False
    Public ispersonal As Boolean = False
    Public iscontest As Boolean = False
    Public server_name As String = ""

    'Activators and stations on air
    Public isForbidden As Boolean = False
    Public is_n1mm As Boolean = False
    Public status_onair As Boolean = False
    Public station_callsign() As String = {}
    Public index_callsign As Integer = -1
    Public onair_callsign() As String = {}
    Public onair_operator() As String = {}
    Public spot_id_active As String = ""

    'Fields of the current contact
    Public call_ As String = "", band_ As String = "", txfreq_ As String = "", rxfreq_ As String = ""
    Public mode_ As String = "", submode_ As String = "", snt_ As String = "", rcv_ As String = ""
    Public sntnr_ As String = "", rcvnr_ As String = "", mycall_ As String = "", operator_ As String = ""
    Public datetime_ As String = "", station_callsign_ As String = "", gridsquare_ As String = ""
    Public mygrid_ As String = "", id_ As String = ""
End Module
