<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Rig_Config
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GrpRIG = New System.Windows.Forms.GroupBox()
        Me.CboBaudRate = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.BtnRigSave = New System.Windows.Forms.Button()
        Me.CboPort = New System.Windows.Forms.ComboBox()
        Me.CboRIG = New System.Windows.Forms.ComboBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.GrpRIG.SuspendLayout()
        Me.SuspendLayout()
        '
        'GrpRIG
        '
        Me.GrpRIG.Controls.Add(Me.CboBaudRate)
        Me.GrpRIG.Controls.Add(Me.Label1)
        Me.GrpRIG.Controls.Add(Me.BtnRigSave)
        Me.GrpRIG.Controls.Add(Me.CboPort)
        Me.GrpRIG.Controls.Add(Me.CboRIG)
        Me.GrpRIG.Controls.Add(Me.Label15)
        Me.GrpRIG.Controls.Add(Me.Label14)
        Me.GrpRIG.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GrpRIG.Location = New System.Drawing.Point(12, 12)
        Me.GrpRIG.Name = "GrpRIG"
        Me.GrpRIG.Size = New System.Drawing.Size(220, 242)
        Me.GrpRIG.TabIndex = 43
        Me.GrpRIG.TabStop = False
        Me.GrpRIG.Text = "RIG Settings"
        '
        'CboBaudRate
        '
        Me.CboBaudRate.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CboBaudRate.FormattingEnabled = True
        Me.CboBaudRate.Items.AddRange(New Object() {"600", "1200", "2400", "4800", "9600", "14400", "19200", "38400"})
        Me.CboBaudRate.Location = New System.Drawing.Point(9, 154)
        Me.CboBaudRate.Name = "CboBaudRate"
        Me.CboBaudRate.Size = New System.Drawing.Size(101, 24)
        Me.CboBaudRate.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(6, 135)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(81, 16)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Baud Rate"
        '
        'BtnRigSave
        '
        Me.BtnRigSave.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnRigSave.Location = New System.Drawing.Point(9, 199)
        Me.BtnRigSave.Name = "BtnRigSave"
        Me.BtnRigSave.Size = New System.Drawing.Size(75, 23)
        Me.BtnRigSave.TabIndex = 7
        Me.BtnRigSave.Text = "Save"
        Me.BtnRigSave.UseVisualStyleBackColor = True
        '
        'CboPort
        '
        Me.CboPort.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CboPort.FormattingEnabled = True
        Me.CboPort.Location = New System.Drawing.Point(9, 97)
        Me.CboPort.Name = "CboPort"
        Me.CboPort.Size = New System.Drawing.Size(101, 24)
        Me.CboPort.TabIndex = 3
        '
        'CboRIG
        '
        Me.CboRIG.DropDownHeight = 150
        Me.CboRIG.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CboRIG.FormattingEnabled = True
        Me.CboRIG.IntegralHeight = False
        Me.CboRIG.Location = New System.Drawing.Point(9, 42)
        Me.CboRIG.MaxDropDownItems = 20
        Me.CboRIG.Name = "CboRIG"
        Me.CboRIG.Size = New System.Drawing.Size(196, 24)
        Me.CboRIG.TabIndex = 2
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(6, 78)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(73, 16)
        Me.Label15.TabIndex = 1
        Me.Label15.Text = "COM Port"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(6, 23)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(55, 16)
        Me.Label14.TabIndex = 0
        Me.Label14.Text = "RADIO"
        '
        'Rig_Config
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(244, 262)
        Me.Controls.Add(Me.GrpRIG)
        Me.Name = "Rig_Config"
        Me.Text = "Rig_Config"
        Me.GrpRIG.ResumeLayout(False)
        Me.GrpRIG.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GrpRIG As GroupBox
    Friend WithEvents CboBaudRate As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents BtnRigSave As Button
    Friend WithEvents CboPort As ComboBox
    Friend WithEvents CboRIG As ComboBox
    Friend WithEvents Label15 As Label
    Friend WithEvents Label14 As Label
End Class
