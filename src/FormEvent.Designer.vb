<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormEvent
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TxtMyCall = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CboEvent = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.DTP_Stop = New System.Windows.Forms.DateTimePicker()
        Me.BtnOK = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(90, 20)
        Me.Label1.Text = "Your Call"
        '
        'TxtMyCall
        '
        Me.TxtMyCall.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.TxtMyCall.Location = New System.Drawing.Point(108, 12)
        Me.TxtMyCall.Name = "TxtMyCall"
        Me.TxtMyCall.Size = New System.Drawing.Size(200, 20)
        Me.TxtMyCall.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 45)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(90, 20)
        Me.Label2.Text = "Event"
        '
        'CboEvent
        '
        Me.CboEvent.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboEvent.Location = New System.Drawing.Point(108, 42)
        Me.CboEvent.Name = "CboEvent"
        Me.CboEvent.Size = New System.Drawing.Size(200, 21)
        Me.CboEvent.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(12, 75)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(90, 20)
        Me.Label3.Text = "End (UTC)"
        '
        'DTP_Stop
        '
        Me.DTP_Stop.Enabled = False
        Me.DTP_Stop.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DTP_Stop.Location = New System.Drawing.Point(108, 72)
        Me.DTP_Stop.Name = "DTP_Stop"
        Me.DTP_Stop.Size = New System.Drawing.Size(200, 20)
        Me.DTP_Stop.TabIndex = 2
        '
        'BtnOK
        '
        Me.BtnOK.Location = New System.Drawing.Point(233, 105)
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.Size = New System.Drawing.Size(75, 25)
        Me.BtnOK.TabIndex = 3
        Me.BtnOK.Text = "OK"
        '
        'FormEvent
        '
        Me.AcceptButton = Me.BtnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(322, 142)
        Me.Controls.Add(Me.BtnOK)
        Me.Controls.Add(Me.DTP_Stop)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.CboEvent)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TxtMyCall)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "FormEvent"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Event"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents TxtMyCall As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents CboEvent As ComboBox
    Friend WithEvents Label3 As Label
    Friend WithEvents DTP_Stop As DateTimePicker
    Friend WithEvents BtnOK As Button
End Class
