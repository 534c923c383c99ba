' Declares the state behind a connection form: a UDP receiver and its thread, a TCP client, stream
' and reader thread with a wait event, a SQLite connection, an HTTP client, service keys and
' several controls. The constructor only builds the designer controls, so every field below holds
' its initial value until other code sets it.
Imports System.IO
Imports System.IO.Pipes
Imports System.IO.Compression
Imports System.Threading
Imports System.Net
Imports System.Net.Sockets
Imports System.Data.SQLite

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class FormConnect
    Inherits System.Windows.Forms.Form

    Private real_data As String

    Private dialog_instalasi As String
    ''' <summary>
    ''' The pattern gives 14 digits from year to second in local time, with HH on a 24-hour clock.
    ''' </summary>
    Private curr_session As String = Format(Date.Now, "yyyyMMddHHmmss")
    Public server_off As Boolean = False
    Private Spot_on As Boolean = False
    Private lines_member As String()
    Private lines_activator As String()

    Public receivingUdpClient As UdpClient
    ''' <summary>
    ''' Any address with port 0 works as a wildcard endpoint, the usual value passed by reference to
    ''' a UdpClient receive call.
    ''' </summary>
    Public RemoteIpEndPoint As New System.Net.IPEndPoint(Net.IPAddress.Any, 0)
    Public ThreadReceive As System.Threading.Thread
    Public SocketNO As Integer
    Public status_data As Integer

    Public UnsentQSO_record As Integer
    Public sent_record As Integer
    ''' <summary>
    ''' This is built with the same pattern as curr_session but evaluated separately, so the two can
    ''' differ by a second.
    ''' </summary>
    Private _start As String = Format(Now, "yyyyMMddHHmmss")
    Private data_in As Boolean = False

    Public directory As String = My.Application.Info.DirectoryPath

    Private internet As Boolean = False

    Private member_melmefen As Boolean = False
    Private activator_melmefen As Boolean = False

    ''' <summary>
    ''' This start time is in UTC, unlike the two local-time stamps above.
    ''' </summary>
    Dim start_date As DateTime = DateTime.Now.ToUniversalTime
    Public key_hrdlog As String
    Public key_clublog As String
    Public key_eqsl As String
    Public key_lotw As String
    Public lotw_loc As String
    Public key_qrz As String
    Public qrz_api As String
    Public a_email As String
    Dim dateNtime As String
    Dim home_call As String
    Dim tgl_awal As String
    Dim tgl_akhir As String
    Private cancel_convert As Boolean = False
    Private konek_internet As Boolean
    Dim n_record As Integer
    Dim curr_version As String

    Dim app_version As String
    Private SAVE_PATH As String = Application.StartupPath
    Private sourceFolder As String
    Dim sourceFile As String
    ''' <summary>
    ''' The host name is looked up once, when the form is constructed.
    ''' </summary>
    Private pcname_ As String = System.Net.Dns.GetHostName()
    Private pcip_ As String
    Private server_key_ As String
    Dim sSQL As String
    ''' <summary>
    ''' The command and adapter are created without a connection, so one must be assigned before
    ''' they run.
    ''' </summary>
    Dim cmd As New SQLiteCommand
    Dim da As New SQLiteDataAdapter
    Private SqliteCon As SQLiteConnection

    'DXClusterNode
    Private SPOTServerName As String
    Private DefaultServer As String
    Private SPOTPortNumber As Integer
    Private NetWorkProtocolClient As TcpClient
    Private ServerStream As NetworkStream
    Private DoReader As Boolean
    Private ReaderThread As Thread
    Private OutputPipe As AnonymousPipeServerStream
    Private WaitForString As String
    ''' <summary>
    ''' The event starts unsignaled, so a first wait blocks until Set is called, and it resets
    ''' itself after releasing one waiter.
    ''' </summary>
    Private WaitForStringEvent As New AutoResetEvent(False)
    Private ReadString As String

    Dim old_string As String = ""
    Dim band As String
    Dim send_spot As String
    Dim send_online As String
    Dim Spot_status_data As Integer
    Dim _de As String
    Dim _dx As String
    Dim _freq As String
    Dim _band As String
    Dim _msg As String
    Dim _mode As String
    Dim adif_line As String
    Dim l_freq As String

    Public client As New System.Net.Http.HttpClient

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents TxtInput As TextBox
    Friend WithEvents txtSocket As TextBox
    Friend WithEvents txtIP As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents BtnStart As Button
    Friend WithEvents BtnStop As Button
    Friend WithEvents LblLotw As Label
    Friend WithEvents ChkAutoUpload As CheckBox
    Friend WithEvents LblAppVersion As Label
    Friend WithEvents BtnClearUnsent As Button

    ''' <summary>
    ''' Field initializers run before this body, so they are ready when the designer controls are
    ''' built.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
