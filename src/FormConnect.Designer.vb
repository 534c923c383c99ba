Partial Class FormConnect
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormConnect))
        Me.TxtInput = New System.Windows.Forms.TextBox()
        Me.txtSocket = New System.Windows.Forms.TextBox()
        Me.txtIP = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.BtnStart = New System.Windows.Forms.Button()
        Me.BtnStop = New System.Windows.Forms.Button()
        Me.LblBuild = New System.Windows.Forms.Label()
        Me.TxtQrzAPI = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.TxtLoTWLoc = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.TxtLoTWKey = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.TxtCallSign = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ChkPassword = New System.Windows.Forms.CheckBox()
        Me.TxteQSLKey = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TxtEmail = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TxtClubLogKey = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.BtnSaveKey = New System.Windows.Forms.Button()
        Me.TxtHRDLogKey = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.LblNew = New System.Windows.Forms.Label()
        Me.OFD = New System.Windows.Forms.OpenFileDialog()
        Me.TimerUpload = New System.Windows.Forms.Timer(Me.components)
        Me.TxtUnsentQSO = New System.Windows.Forms.TextBox()
        Me.LblTrxType = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ChkAutoUpload = New System.Windows.Forms.CheckBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.LblPCNAME = New System.Windows.Forms.Label()
        Me.LblPCIP = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TimerRunning = New System.Windows.Forms.Timer(Me.components)
        Me.Label4 = New System.Windows.Forms.Label()
        Me.CboMode = New System.Windows.Forms.ComboBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.TxtMyCall = New System.Windows.Forms.TextBox()
        Me.TxtFreq = New System.Windows.Forms.TextBox()
        Me.BtnDXCluster = New System.Windows.Forms.Button()
        Me.TxtDX = New System.Windows.Forms.TextBox()
        Me.BtnLogin = New System.Windows.Forms.Button()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.CboServerSPOT = New System.Windows.Forms.ComboBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.RtbMySpot = New System.Windows.Forms.RichTextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.TxtMessage = New System.Windows.Forms.TextBox()
        Me.LblTime = New System.Windows.Forms.Label()
        Me.RtbMessage = New System.Windows.Forms.RichTextBox()
        Me.PctInternet = New System.Windows.Forms.PictureBox()
        Me.LblReceive = New System.Windows.Forms.Label()
        Me.LblUnsentQSO = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.LblElapse = New System.Windows.Forms.Label()
        Me.LblQSOSent = New System.Windows.Forms.Label()
        Me.LblSpot = New System.Windows.Forms.Label()
        Me.LblCustomFormat = New System.Windows.Forms.Label()
        Me.LblBand = New System.Windows.Forms.Label()
        Me.TimerInternet = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.LblAppVersion = New System.Windows.Forms.Label()
        Me.LblEnd = New System.Windows.Forms.Label()
        Me.PictEvent = New System.Windows.Forms.PictureBox()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.LblLocalIP = New System.Windows.Forms.Label()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.TxtPort = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.TxtServer = New System.Windows.Forms.TextBox()
        Me.BtnSaveServer = New System.Windows.Forms.Button()
        Me.ChkLogTXT = New System.Windows.Forms.CheckBox()
        Me.LblLotw = New System.Windows.Forms.Label()
        Me.BtnClearUnsent = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PctInternet, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.PictEvent, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TxtInput
        '
        Me.TxtInput.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtInput.Location = New System.Drawing.Point(492, 228)
        Me.TxtInput.Multiline = True
        Me.TxtInput.Name = "TxtInput"
        Me.TxtInput.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TxtInput.Size = New System.Drawing.Size(349, 107)
        Me.TxtInput.TabIndex = 400
        '
        'txtSocket
        '
        Me.txtSocket.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSocket.Location = New System.Drawing.Point(492, 109)
        Me.txtSocket.Name = "txtSocket"
        Me.txtSocket.Size = New System.Drawing.Size(80, 22)
        Me.txtSocket.TabIndex = 27
        Me.txtSocket.Text = "12060"
        '
        'txtIP
        '
        Me.txtIP.Location = New System.Drawing.Point(492, 137)
        Me.txtIP.Name = "txtIP"
        Me.txtIP.ReadOnly = True
        Me.txtIP.Size = New System.Drawing.Size(96, 20)
        Me.txtIP.TabIndex = 29
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(489, 198)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(102, 16)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Receiving IP"
        Me.Label2.Visible = False
        '
        'BtnStart
        '
        Me.BtnStart.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnStart.Location = New System.Drawing.Point(578, 108)
        Me.BtnStart.Name = "BtnStart"
        Me.BtnStart.Size = New System.Drawing.Size(48, 24)
        Me.BtnStart.TabIndex = 7
        Me.BtnStart.Text = "Start"
        '
        'BtnStop
        '
        Me.BtnStop.Enabled = False
        Me.BtnStop.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnStop.Location = New System.Drawing.Point(632, 109)
        Me.BtnStop.Name = "BtnStop"
        Me.BtnStop.Size = New System.Drawing.Size(48, 24)
        Me.BtnStop.TabIndex = 10
        Me.BtnStop.Text = "Stop"
        Me.BtnStop.Visible = False
        '
        'LblBuild
        '
        Me.LblBuild.AutoSize = True
        Me.LblBuild.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblBuild.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LblBuild.Location = New System.Drawing.Point(160, 207)
        Me.LblBuild.Name = "LblBuild"
        Me.LblBuild.Size = New System.Drawing.Size(64, 13)
        Me.LblBuild.TabIndex = 20
        Me.LblBuild.Text = "App Version"
        '
        'TxtQrzAPI
        '
        Me.TxtQrzAPI.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtQrzAPI.Location = New System.Drawing.Point(151, 226)
        Me.TxtQrzAPI.Name = "TxtQrzAPI"
        Me.TxtQrzAPI.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TxtQrzAPI.Size = New System.Drawing.Size(123, 21)
        Me.TxtQrzAPI.TabIndex = 446
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.BackColor = System.Drawing.Color.Silver
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(14, 226)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(93, 16)
        Me.Label12.TabIndex = 447
        Me.Label12.Text = "* QRZ API Key"
        '
        'TxtLoTWLoc
        '
        Me.TxtLoTWLoc.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtLoTWLoc.Location = New System.Drawing.Point(151, 198)
        Me.TxtLoTWLoc.Name = "TxtLoTWLoc"
        Me.TxtLoTWLoc.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TxtLoTWLoc.Size = New System.Drawing.Size(123, 21)
        Me.TxtLoTWLoc.TabIndex = 435
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.BackColor = System.Drawing.Color.Silver
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(27, 200)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(106, 16)
        Me.Label11.TabIndex = 445
        Me.Label11.Text = "* LoTW Location"
        '
        'TxtLoTWKey
        '
        Me.TxtLoTWKey.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtLoTWKey.Location = New System.Drawing.Point(151, 170)
        Me.TxtLoTWKey.Name = "TxtLoTWKey"
        Me.TxtLoTWKey.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TxtLoTWKey.Size = New System.Drawing.Size(123, 21)
        Me.TxtLoTWKey.TabIndex = 434
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.BackColor = System.Drawing.Color.Silver
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(14, 173)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(107, 16)
        Me.Label10.TabIndex = 444
        Me.Label10.Text = "LoTW Password"
        '
        'TxtCallSign
        '
        Me.TxtCallSign.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.TxtCallSign.Enabled = False
        Me.TxtCallSign.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtCallSign.Location = New System.Drawing.Point(157, 250)
        Me.TxtCallSign.Name = "TxtCallSign"
        Me.TxtCallSign.Size = New System.Drawing.Size(123, 22)
        Me.TxtCallSign.TabIndex = 412
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.Silver
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Blue
        Me.Label5.Location = New System.Drawing.Point(14, 25)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(69, 16)
        Me.Label5.TabIndex = 438
        Me.Label5.Text = "Call Sign"
        '
        'ChkPassword
        '
        Me.ChkPassword.AutoSize = True
        Me.ChkPassword.BackColor = System.Drawing.Color.Silver
        Me.ChkPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkPassword.ForeColor = System.Drawing.Color.Red
        Me.ChkPassword.Location = New System.Drawing.Point(143, 263)
        Me.ChkPassword.Name = "ChkPassword"
        Me.ChkPassword.Size = New System.Drawing.Size(122, 20)
        Me.ChkPassword.TabIndex = 437
        Me.ChkPassword.Text = "Show Password"
        Me.ChkPassword.UseVisualStyleBackColor = False
        '
        'TxteQSLKey
        '
        Me.TxteQSLKey.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxteQSLKey.Location = New System.Drawing.Point(151, 142)
        Me.TxteQSLKey.Name = "TxteQSLKey"
        Me.TxteQSLKey.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TxteQSLKey.Size = New System.Drawing.Size(123, 21)
        Me.TxteQSLKey.TabIndex = 432
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.Color.Silver
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(14, 145)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(121, 16)
        Me.Label9.TabIndex = 436
        Me.Label9.Text = "eQSL.cc Password"
        '
        'TxtEmail
        '
        Me.TxtEmail.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtEmail.Location = New System.Drawing.Point(151, 114)
        Me.TxtEmail.Name = "TxtEmail"
        Me.TxtEmail.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TxtEmail.Size = New System.Drawing.Size(123, 21)
        Me.TxtEmail.TabIndex = 431
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.Color.Silver
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(32, 117)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(102, 16)
        Me.Label8.TabIndex = 433
        Me.Label8.Text = "* ClubLog Email"
        '
        'TxtClubLogKey
        '
        Me.TxtClubLogKey.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtClubLogKey.Location = New System.Drawing.Point(151, 86)
        Me.TxtClubLogKey.Name = "TxtClubLogKey"
        Me.TxtClubLogKey.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TxtClubLogKey.Size = New System.Drawing.Size(123, 21)
        Me.TxtClubLogKey.TabIndex = 429
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.Color.Silver
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(14, 89)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(120, 16)
        Me.Label7.TabIndex = 430
        Me.Label7.Text = "ClubLog Password"
        '
        'BtnSaveKey
        '
        Me.BtnSaveKey.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnSaveKey.Location = New System.Drawing.Point(340, 134)
        Me.BtnSaveKey.Name = "BtnSaveKey"
        Me.BtnSaveKey.Size = New System.Drawing.Size(75, 41)
        Me.BtnSaveKey.TabIndex = 442
        Me.BtnSaveKey.Text = "Save Password"
        Me.BtnSaveKey.UseVisualStyleBackColor = True
        '
        'TxtHRDLogKey
        '
        Me.TxtHRDLogKey.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtHRDLogKey.Location = New System.Drawing.Point(151, 58)
        Me.TxtHRDLogKey.Name = "TxtHRDLogKey"
        Me.TxtHRDLogKey.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TxtHRDLogKey.Size = New System.Drawing.Size(123, 21)
        Me.TxtHRDLogKey.TabIndex = 428
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.Color.Silver
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(14, 61)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(90, 16)
        Me.Label6.TabIndex = 427
        Me.Label6.Text = "HRDLOG Key"
        '
        'LblNew
        '
        Me.LblNew.AutoSize = True
        Me.LblNew.Location = New System.Drawing.Point(619, 356)
        Me.LblNew.Name = "LblNew"
        Me.LblNew.Size = New System.Drawing.Size(83, 13)
        Me.LblNew.TabIndex = 426
        Me.LblNew.Text = "Latest Version : "
        '
        'OFD
        '
        Me.OFD.FileName = "OpenFileDialog1"
        '
        'TimerUpload
        '
        '
        'TxtUnsentQSO
        '
        Me.TxtUnsentQSO.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtUnsentQSO.Location = New System.Drawing.Point(492, 443)
        Me.TxtUnsentQSO.Multiline = True
        Me.TxtUnsentQSO.Name = "TxtUnsentQSO"
        Me.TxtUnsentQSO.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TxtUnsentQSO.Size = New System.Drawing.Size(349, 157)
        Me.TxtUnsentQSO.TabIndex = 451
        '
        'LblTrxType
        '
        Me.LblTrxType.AutoSize = True
        Me.LblTrxType.Location = New System.Drawing.Point(492, 338)
        Me.LblTrxType.Name = "LblTrxType"
        Me.LblTrxType.Size = New System.Drawing.Size(41, 13)
        Me.LblTrxType.TabIndex = 452
        Me.LblTrxType.Text = "trx type"
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Silver
        Me.GroupBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.GroupBox1.Controls.Add(Me.ChkAutoUpload)
        Me.GroupBox1.Controls.Add(Me.PictureBox2)
        Me.GroupBox1.Controls.Add(Me.ListBox1)
        Me.GroupBox1.Controls.Add(Me.BtnSaveKey)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.TxtHRDLogKey)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.TxtClubLogKey)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.TxtEmail)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.TxteQSLKey)
        Me.GroupBox1.Controls.Add(Me.ChkPassword)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.TxtLoTWKey)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.TxtLoTWLoc)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.TxtQrzAPI)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.Blue
        Me.GroupBox1.Location = New System.Drawing.Point(6, 228)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(440, 297)
        Me.GroupBox1.TabIndex = 455
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Upload ke Online Log"
        '
        'ChkAutoUpload
        '
        Me.ChkAutoUpload.AutoSize = True
        Me.ChkAutoUpload.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkAutoUpload.Location = New System.Drawing.Point(315, 61)
        Me.ChkAutoUpload.Name = "ChkAutoUpload"
        Me.ChkAutoUpload.Size = New System.Drawing.Size(112, 20)
        Me.ChkAutoUpload.TabIndex = 497
        Me.ChkAutoUpload.Text = "Auto Upload"
        Me.ChkAutoUpload.UseVisualStyleBackColor = True
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(400, 10)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(34, 34)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox2.TabIndex = 496
        Me.PictureBox2.TabStop = False
        '
        'ListBox1
        '
        Me.ListBox1.BackColor = System.Drawing.Color.Silver
        Me.ListBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ListBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListBox1.ForeColor = System.Drawing.Color.Blue
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.Items.AddRange(New Object() {"Hanya untuk ", "Member QRZ berbayar"})
        Me.ListBox1.Location = New System.Drawing.Point(292, 226)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(123, 26)
        Me.ListBox1.TabIndex = 445
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.Silver
        Me.Button1.Enabled = False
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.ForeColor = System.Drawing.Color.Silver
        Me.Button1.Location = New System.Drawing.Point(424, 362)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(22, 23)
        Me.Button1.TabIndex = 444
        Me.Button1.UseVisualStyleBackColor = False
        '
        'LblPCNAME
        '
        Me.LblPCNAME.AutoSize = True
        Me.LblPCNAME.Location = New System.Drawing.Point(594, 139)
        Me.LblPCNAME.Name = "LblPCNAME"
        Me.LblPCNAME.Size = New System.Drawing.Size(83, 13)
        Me.LblPCNAME.TabIndex = 457
        Me.LblPCNAME.Text = "Computer Name"
        '
        'LblPCIP
        '
        Me.LblPCIP.AutoSize = True
        Me.LblPCIP.Location = New System.Drawing.Point(594, 155)
        Me.LblPCIP.Name = "LblPCIP"
        Me.LblPCIP.Size = New System.Drawing.Size(58, 13)
        Me.LblPCIP.TabIndex = 458
        Me.LblPCIP.Text = "IP Address"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(492, 406)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(39, 13)
        Me.Label3.TabIndex = 461
        Me.Label3.Text = "Label3"
        '
        'TimerRunning
        '
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(8, 89)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(34, 13)
        Me.Label4.TabIndex = 474
        Me.Label4.Text = "Mode"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CboMode
        '
        Me.CboMode.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CboMode.FormattingEnabled = True
        Me.CboMode.Items.AddRange(New Object() {"SSB", "USB", "LSB", "CW", "RTTY", "FT8", "FT4", "FT2", "DIGITALVOICE", "FM", "APRS", "PKT", "MFSK"})
        Me.CboMode.Location = New System.Drawing.Point(91, 84)
        Me.CboMode.Name = "CboMode"
        Me.CboMode.Size = New System.Drawing.Size(61, 23)
        Me.CboMode.TabIndex = 8
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(8, 65)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(80, 13)
        Me.Label13.TabIndex = 471
        Me.Label13.Text = "Frequency KHz"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(8, 41)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(49, 13)
        Me.Label16.TabIndex = 470
        Me.Label16.Text = "Activator"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(8, 15)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(49, 13)
        Me.Label17.TabIndex = 467
        Me.Label17.Text = "Your Call"
        '
        'TxtMyCall
        '
        Me.TxtMyCall.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.TxtMyCall.Enabled = False
        Me.TxtMyCall.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtMyCall.Location = New System.Drawing.Point(91, 12)
        Me.TxtMyCall.Name = "TxtMyCall"
        Me.TxtMyCall.Size = New System.Drawing.Size(100, 21)
        Me.TxtMyCall.TabIndex = 2
        '
        'TxtFreq
        '
        Me.TxtFreq.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtFreq.Location = New System.Drawing.Point(91, 60)
        Me.TxtFreq.Name = "TxtFreq"
        Me.TxtFreq.Size = New System.Drawing.Size(100, 21)
        Me.TxtFreq.TabIndex = 6
        '
        'BtnDXCluster
        '
        Me.BtnDXCluster.Enabled = False
        Me.BtnDXCluster.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnDXCluster.Location = New System.Drawing.Point(180, 84)
        Me.BtnDXCluster.Name = "BtnDXCluster"
        Me.BtnDXCluster.Size = New System.Drawing.Size(75, 23)
        Me.BtnDXCluster.TabIndex = 12
        Me.BtnDXCluster.Text = "SPOT DX"
        Me.BtnDXCluster.UseVisualStyleBackColor = True
        '
        'TxtDX
        '
        Me.TxtDX.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.TxtDX.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtDX.Location = New System.Drawing.Point(91, 36)
        Me.TxtDX.Name = "TxtDX"
        Me.TxtDX.Size = New System.Drawing.Size(114, 21)
        Me.TxtDX.TabIndex = 4
        '
        'BtnLogin
        '
        Me.BtnLogin.Enabled = False
        Me.BtnLogin.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnLogin.Location = New System.Drawing.Point(197, 12)
        Me.BtnLogin.Name = "BtnLogin"
        Me.BtnLogin.Size = New System.Drawing.Size(59, 23)
        Me.BtnLogin.TabIndex = 10
        Me.BtnLogin.Text = "ON AIR"
        Me.BtnLogin.UseVisualStyleBackColor = True
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(483, 17)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(70, 16)
        Me.Label18.TabIndex = 484
        Me.Label18.Text = "Connect to"
        '
        'CboServerSPOT
        '
        Me.CboServerSPOT.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CboServerSPOT.FormattingEnabled = True
        Me.CboServerSPOT.Items.AddRange(New Object() {"cluster-one.example:7300", "cluster-two.example:7373", "cluster-three.example:7300", "cluster-four.example:7300", "cluster-five.example:7373", "cluster-six.example:8000"})
        Me.CboServerSPOT.Location = New System.Drawing.Point(566, 12)
        Me.CboServerSPOT.Name = "CboServerSPOT"
        Me.CboServerSPOT.Size = New System.Drawing.Size(136, 24)
        Me.CboServerSPOT.TabIndex = 480
        Me.CboServerSPOT.Text = "cluster-two.example:7373"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.Location = New System.Drawing.Point(12, 624)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(65, 16)
        Me.Label21.TabIndex = 487
        Me.Label21.Text = "My SPOT"
        '
        'RtbMySpot
        '
        Me.RtbMySpot.ForeColor = System.Drawing.Color.Crimson
        Me.RtbMySpot.Location = New System.Drawing.Point(97, 601)
        Me.RtbMySpot.Name = "RtbMySpot"
        Me.RtbMySpot.Size = New System.Drawing.Size(349, 69)
        Me.RtbMySpot.TabIndex = 490
        Me.RtbMySpot.Text = ""
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.Location = New System.Drawing.Point(486, 39)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(64, 16)
        Me.Label22.TabIndex = 486
        Me.Label22.Text = "Message"
        '
        'TxtMessage
        '
        Me.TxtMessage.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtMessage.Location = New System.Drawing.Point(566, 39)
        Me.TxtMessage.MaxLength = 20
        Me.TxtMessage.Name = "TxtMessage"
        Me.TxtMessage.Size = New System.Drawing.Size(185, 22)
        Me.TxtMessage.TabIndex = 488
        '
        'LblTime
        '
        Me.LblTime.AutoSize = True
        Me.LblTime.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblTime.Location = New System.Drawing.Point(486, 74)
        Me.LblTime.Name = "LblTime"
        Me.LblTime.Size = New System.Drawing.Size(38, 16)
        Me.LblTime.TabIndex = 485
        Me.LblTime.Text = "Time"
        '
        'RtbMessage
        '
        Me.RtbMessage.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RtbMessage.Location = New System.Drawing.Point(97, 558)
        Me.RtbMessage.Name = "RtbMessage"
        Me.RtbMessage.Size = New System.Drawing.Size(349, 37)
        Me.RtbMessage.TabIndex = 489
        Me.RtbMessage.Text = ""
        '
        'PctInternet
        '
        Me.PctInternet.Image = CType(resources.GetObject("PctInternet.Image"), System.Drawing.Image)
        Me.PctInternet.Location = New System.Drawing.Point(10, 114)
        Me.PctInternet.Name = "PctInternet"
        Me.PctInternet.Size = New System.Drawing.Size(36, 36)
        Me.PctInternet.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PctInternet.TabIndex = 456
        Me.PctInternet.TabStop = False
        '
        'LblReceive
        '
        Me.LblReceive.AutoSize = True
        Me.LblReceive.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblReceive.Location = New System.Drawing.Point(7, 157)
        Me.LblReceive.Name = "LblReceive"
        Me.LblReceive.Size = New System.Drawing.Size(67, 13)
        Me.LblReceive.TabIndex = 453
        Me.LblReceive.Text = "Receiving ..."
        '
        'LblUnsentQSO
        '
        Me.LblUnsentQSO.AutoSize = True
        Me.LblUnsentQSO.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblUnsentQSO.Location = New System.Drawing.Point(70, 132)
        Me.LblUnsentQSO.Name = "LblUnsentQSO"
        Me.LblUnsentQSO.Size = New System.Drawing.Size(91, 16)
        Me.LblUnsentQSO.TabIndex = 18
        Me.LblUnsentQSO.Text = "0 QSO Unsent"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(168, 114)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(42, 33)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 17
        Me.PictureBox1.TabStop = False
        '
        'LblElapse
        '
        Me.LblElapse.AutoSize = True
        Me.LblElapse.Location = New System.Drawing.Point(219, 157)
        Me.LblElapse.Name = "LblElapse"
        Me.LblElapse.Size = New System.Drawing.Size(31, 13)
        Me.LblElapse.TabIndex = 463
        Me.LblElapse.Text = "X/10"
        Me.LblElapse.Visible = False
        '
        'LblQSOSent
        '
        Me.LblQSOSent.AutoSize = True
        Me.LblQSOSent.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblQSOSent.Location = New System.Drawing.Point(70, 116)
        Me.LblQSOSent.Name = "LblQSOSent"
        Me.LblQSOSent.Size = New System.Drawing.Size(76, 16)
        Me.LblQSOSent.TabIndex = 454
        Me.LblQSOSent.Text = "0 QSO Sent"
        '
        'LblSpot
        '
        Me.LblSpot.AutoSize = True
        Me.LblSpot.Location = New System.Drawing.Point(757, 41)
        Me.LblSpot.Name = "LblSpot"
        Me.LblSpot.Size = New System.Drawing.Size(29, 13)
        Me.LblSpot.TabIndex = 493
        Me.LblSpot.Text = "Spot"
        '
        'LblCustomFormat
        '
        Me.LblCustomFormat.AutoSize = True
        Me.LblCustomFormat.Location = New System.Drawing.Point(486, 61)
        Me.LblCustomFormat.Name = "LblCustomFormat"
        Me.LblCustomFormat.Size = New System.Drawing.Size(45, 13)
        Me.LblCustomFormat.TabIndex = 494
        Me.LblCustomFormat.Text = "Label23"
        '
        'LblBand
        '
        Me.LblBand.AutoSize = True
        Me.LblBand.Location = New System.Drawing.Point(197, 65)
        Me.LblBand.Name = "LblBand"
        Me.LblBand.Size = New System.Drawing.Size(32, 13)
        Me.LblBand.TabIndex = 495
        Me.LblBand.Text = "Band"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.LblAppVersion)
        Me.GroupBox2.Controls.Add(Me.LblEnd)
        Me.GroupBox2.Controls.Add(Me.PictEvent)
        Me.GroupBox2.Controls.Add(Me.PictureBox4)
        Me.GroupBox2.Controls.Add(Me.BtnLogin)
        Me.GroupBox2.Controls.Add(Me.LblBand)
        Me.GroupBox2.Controls.Add(Me.LblBuild)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.CboMode)
        Me.GroupBox2.Controls.Add(Me.LblQSOSent)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.Label17)
        Me.GroupBox2.Controls.Add(Me.Label16)
        Me.GroupBox2.Controls.Add(Me.LblElapse)
        Me.GroupBox2.Controls.Add(Me.TxtMyCall)
        Me.GroupBox2.Controls.Add(Me.TxtFreq)
        Me.GroupBox2.Controls.Add(Me.TxtDX)
        Me.GroupBox2.Controls.Add(Me.PictureBox1)
        Me.GroupBox2.Controls.Add(Me.PctInternet)
        Me.GroupBox2.Controls.Add(Me.LblUnsentQSO)
        Me.GroupBox2.Controls.Add(Me.BtnDXCluster)
        Me.GroupBox2.Controls.Add(Me.LblReceive)
        Me.GroupBox2.Location = New System.Drawing.Point(5, -4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(262, 224)
        Me.GroupBox2.TabIndex = 490
        Me.GroupBox2.TabStop = False
        '
        'LblAppVersion
        '
        Me.LblAppVersion.AutoSize = True
        Me.LblAppVersion.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LblAppVersion.Location = New System.Drawing.Point(160, 193)
        Me.LblAppVersion.Name = "LblAppVersion"
        Me.LblAppVersion.Size = New System.Drawing.Size(68, 13)
        Me.LblAppVersion.TabIndex = 516
        Me.LblAppVersion.Text = "Build Version"
        '
        'LblEnd
        '
        Me.LblEnd.AutoSize = True
        Me.LblEnd.Location = New System.Drawing.Point(52, 181)
        Me.LblEnd.Name = "LblEnd"
        Me.LblEnd.Size = New System.Drawing.Size(10, 13)
        Me.LblEnd.TabIndex = 505
        Me.LblEnd.Text = "."
        '
        'PictEvent
        '
        Me.PictEvent.Image = CType(resources.GetObject("PictEvent.Image"), System.Drawing.Image)
        Me.PictEvent.Location = New System.Drawing.Point(5, 181)
        Me.PictEvent.Name = "PictEvent"
        Me.PictEvent.Size = New System.Drawing.Size(41, 37)
        Me.PictEvent.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictEvent.TabIndex = 504
        Me.PictEvent.TabStop = False
        '
        'PictureBox4
        '
        Me.PictureBox4.Image = CType(resources.GetObject("PictureBox4.Image"), System.Drawing.Image)
        Me.PictureBox4.Location = New System.Drawing.Point(163, 153)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(92, 39)
        Me.PictureBox4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox4.TabIndex = 503
        Me.PictureBox4.TabStop = False
        '
        'LblLocalIP
        '
        Me.LblLocalIP.AutoSize = True
        Me.LblLocalIP.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblLocalIP.Location = New System.Drawing.Point(594, 177)
        Me.LblLocalIP.Name = "LblLocalIP"
        Me.LblLocalIP.Size = New System.Drawing.Size(54, 13)
        Me.LblLocalIP.TabIndex = 514
        Me.LblLocalIP.Text = "Local IP"
        '
        'PictureBox3
        '
        Me.PictureBox3.Image = CType(resources.GetObject("PictureBox3.Image"), System.Drawing.Image)
        Me.PictureBox3.Location = New System.Drawing.Point(273, 152)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(173, 57)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox3.TabIndex = 495
        Me.PictureBox3.TabStop = False
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Enabled = False
        Me.Label23.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.Location = New System.Drawing.Point(270, 57)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(31, 16)
        Me.Label23.TabIndex = 499
        Me.Label23.Text = "Port"
        '
        'TxtPort
        '
        Me.TxtPort.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtPort.Location = New System.Drawing.Point(273, 76)
        Me.TxtPort.Name = "TxtPort"
        Me.TxtPort.Size = New System.Drawing.Size(82, 22)
        Me.TxtPort.TabIndex = 498
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Enabled = False
        Me.Label24.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.Location = New System.Drawing.Point(270, 9)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(47, 16)
        Me.Label24.TabIndex = 497
        Me.Label24.Text = "Server"
        '
        'TxtServer
        '
        Me.TxtServer.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtServer.Location = New System.Drawing.Point(273, 28)
        Me.TxtServer.Name = "TxtServer"
        Me.TxtServer.Size = New System.Drawing.Size(173, 22)
        Me.TxtServer.TabIndex = 496
        '
        'BtnSaveServer
        '
        Me.BtnSaveServer.Location = New System.Drawing.Point(371, 75)
        Me.BtnSaveServer.Name = "BtnSaveServer"
        Me.BtnSaveServer.Size = New System.Drawing.Size(75, 23)
        Me.BtnSaveServer.TabIndex = 500
        Me.BtnSaveServer.Text = "Save"
        Me.BtnSaveServer.UseVisualStyleBackColor = True
        '
        'ChkLogTXT
        '
        Me.ChkLogTXT.AutoSize = True
        Me.ChkLogTXT.Location = New System.Drawing.Point(492, 173)
        Me.ChkLogTXT.Name = "ChkLogTXT"
        Me.ChkLogTXT.Size = New System.Drawing.Size(63, 17)
        Me.ChkLogTXT.TabIndex = 513
        Me.ChkLogTXT.Text = "ChkLog"
        Me.ChkLogTXT.UseVisualStyleBackColor = True
        '
        'LblLotw
        '
        Me.LblLotw.AutoSize = True
        Me.LblLotw.Location = New System.Drawing.Point(492, 390)
        Me.LblLotw.Name = "LblLotw"
        Me.LblLotw.Size = New System.Drawing.Size(44, 13)
        Me.LblLotw.TabIndex = 515
        Me.LblLotw.Text = "LblLotw"
        '
        'BtnClearUnsent
        '
        Me.BtnClearUnsent.Location = New System.Drawing.Point(273, 112)
        Me.BtnClearUnsent.Name = "BtnClearUnsent"
        Me.BtnClearUnsent.Size = New System.Drawing.Size(96, 23)
        Me.BtnClearUnsent.TabIndex = 517
        Me.BtnClearUnsent.Text = "Clear Unsent"
        Me.BtnClearUnsent.UseVisualStyleBackColor = True
        '
        'FormConnect
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.White
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.ClientSize = New System.Drawing.Size(1360, 745)
        Me.Controls.Add(Me.BtnClearUnsent)
        Me.Controls.Add(Me.LblLotw)
        Me.Controls.Add(Me.LblLocalIP)
        Me.Controls.Add(Me.ChkLogTXT)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.BtnSaveServer)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.TxtPort)
        Me.Controls.Add(Me.RtbMessage)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.RtbMySpot)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.TxtServer)
        Me.Controls.Add(Me.PictureBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.LblCustomFormat)
        Me.Controls.Add(Me.LblSpot)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.TxtMessage)
        Me.Controls.Add(Me.LblTime)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.CboServerSPOT)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.LblPCIP)
        Me.Controls.Add(Me.LblPCNAME)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.txtIP)
        Me.Controls.Add(Me.LblTrxType)
        Me.Controls.Add(Me.TxtUnsentQSO)
        Me.Controls.Add(Me.TxtCallSign)
        Me.Controls.Add(Me.LblNew)
        Me.Controls.Add(Me.BtnStop)
        Me.Controls.Add(Me.BtnStart)
        Me.Controls.Add(Me.txtSocket)
        Me.Controls.Add(Me.TxtInput)
        Me.Controls.Add(Me.GroupBox1)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "FormConnect"
        Me.Text = "SelnoRio"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PctInternet, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.PictEvent, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
