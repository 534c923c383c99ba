Imports System.IO
Public Class Rig_Config
    Private COMPorts As Array
    Private Sub Rig_Config_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Get the PORTS
        CboPort.Items.Clear()
        COMPorts = Ports.SerialPort.GetPortNames()
        For C As Integer = 0 To UBound(COMPorts)
            CboPort.Items.Add(COMPorts(C))
        Next C
        If CboPort.Items.Count > 0 Then
            CboPort.Text = CboPort.Items(0)
        End If

        CboPort.DropDownStyle = ComboBoxStyle.DropDownList
        ' Ports are listed first because fill_rig either writes the selected port into my_rig.txt
        ' or overwrites CboPort.Text with the saved port.
        Call fill_rig()
    End Sub

    Private Sub fill_rig()
        Dim readr As String()
        Dim Rig_List As String() = System.IO.File.ReadAllLines("Rig_List.txt")
        CboRIG.Items.Clear()
        Dim Rig_number As String
        Dim Rig_name As String
        Dim tab_pos As Integer
        Dim set_len As Integer
        For r = 0 To Rig_List.Length - 1
            ' Val takes the leading number of the line, so "5" followed by a tab and "My Rig"
            ' gives Rig_number "5".
            Rig_number = Val(Rig_List(r)).ToString
            tab_pos = Rig_List(r).IndexOf(vbTab)
            set_len = Rig_List(r).Length - tab_pos
            ' The name is everything after the first tab, and each entry is shown as "My Rig
            ' [5]" so the ID can be recovered later from the brackets.
            Rig_name = Rig_List(r).Substring(tab_pos + 1, set_len - 1)
            CboRIG.Items.Add(Rig_name + "   [" + Rig_number + "]")
        Next
        ' On the first run, the first rig and the current port and baud rate are stored as
        ' defaults.
        If (File.Exists("my_rig.txt") = False) Then
            CboRIG.Text = CboRIG.Items(0)

            Dim writer As New StreamWriter("my_rig.txt")
            Dim set_id As Integer
            set_id = CboRIG.Text.IndexOf("[")
            Dim set_rig As String

            ' Everything from "[" to the end is taken and the brackets are stripped, so "My Rig
            ' [5]" gives Rig_ID "5".
            set_rig = CboRIG.Text.Substring(set_id, CboRIG.Text.Length - set_id)
            ModuleConnect.Rig_ID = set_rig.Replace("[", "")
            ModuleConnect.Rig_ID = ModuleConnect.Rig_ID.Replace("]", "")
            writer.WriteLine(CboPort.Text)
            writer.WriteLine(ModuleConnect.Rig_ID)
            writer.WriteLine(CboRIG.Text)
            writer.WriteLine(CboBaudRate.Text)
            writer.Close()
            CboRIG.Text = CboRIG.Items(0)
        Else
            ' my_rig.txt holds four lines: port, rig ID, the rig's display text and the baud rate,
            ' and these are read back by index.
            readr = System.IO.File.ReadAllLines("my_rig.txt")
            CboRIG.Text = readr(2)
            CboPort.Text = readr(0)
            CboBaudRate.Text = readr(3)
        End If
        CboRIG.DropDownStyle = ComboBoxStyle.DropDownList
        CboBaudRate.DropDownStyle = ComboBoxStyle.DropDownList
    End Sub
    Private Sub BtnRigSave_Click(sender As Object, e As EventArgs) Handles BtnRigSave.Click

        ModuleConnect.Rig_Com = CboPort.Text
        Dim set_id As Integer
        Dim set_rig As String

        ' The ID is recovered with the same bracket parsing used in fill_rig.
        set_id = CboRIG.Text.IndexOf("[")
        set_rig = CboRIG.Text.Substring(set_id, CboRIG.Text.Length - set_id)
        ModuleConnect.Rig_ID = set_rig.Replace("[", "")
        ModuleConnect.Rig_ID = ModuleConnect.Rig_ID.Replace("]", "")
        ' The file is rewritten in the same four-line order that fill_rig reads back.
        Dim writer As New StreamWriter("my_rig.txt")
        writer.WriteLine(ModuleConnect.Rig_Com)
        writer.WriteLine(ModuleConnect.Rig_ID)
        writer.WriteLine(CboRIG.Text)
        writer.WriteLine(CboBaudRate.Text)
        writer.Close()
    End Sub

End Class
