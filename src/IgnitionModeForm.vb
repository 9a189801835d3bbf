''' <summary>
''' Ignition mode setting: the controller's mode and EEPROM mode (readmode), and a choice of
''' ignition map written with writeMode. Bit 0 of the mode selects the ignition map (set) or the
''' ignition adjust map (clear); Form1.appMode follows it as Connect sets it.
''' </summary>
Public Class IgnitionModeForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents ModeLabel As New Label
    Friend WithEvents EEPROMModeLabel As New Label
    Friend WithEvents ModeComboBox As New ComboBox
    Friend WithEvents Write_Button As New Button
    Friend WithEvents OK_Button As New Button

    Public Sub New()
        Text = "Ignition mode setting"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(260, 140)
        ModeLabel.SetBounds(10, 14, 240, 20)
        EEPROMModeLabel.SetBounds(10, 40, 240, 20)
        ModeComboBox.SetBounds(10, 68, 240, 24)
        ModeComboBox.DropDownStyle = ComboBoxStyle.DropDownList
        ModeComboBox.Items.AddRange(New Object() {MAP_NAME(3).Trim(), MAP_NAME(2).Trim()})
        Write_Button.Text = "Write"
        Write_Button.SetBounds(90, 105, 75, 26)
        Write_Button.Enabled = False
        OK_Button.Text = "Close"
        OK_Button.DialogResult = DialogResult.OK
        OK_Button.SetBounds(175, 105, 75, 26)
        CancelButton = OK_Button
        Controls.AddRange(New Control() {ModeLabel, EEPROMModeLabel, ModeComboBox, Write_Button, OK_Button})
    End Sub

    Private Sub IgnitionModeForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        If Form1.readmode() Then ShowMode()
    End Sub

    Private Sub Write_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Write_Button.Click
        ' Only bit 0 is chosen here; the other bits of the mode are sent back as read.
        If Form1.writeMode((Form1.nowMode And Not 1) Or ModeComboBox.SelectedIndex) Then ShowMode()
    End Sub

    Private Sub ShowMode()
        Form1.appMode = (Form1.nowMode And 1) <> 0
        ModeLabel.Text = "Mode: " & Form1.nowMode.ToString("X4") & " (" & ModeComboBox.Items(Form1.nowMode And 1) & ")"
        EEPROMModeLabel.Text = "EEPROM mode: " & Form1.EEPROMMode.ToString("X4") & " (" & ModeComboBox.Items(Form1.EEPROMMode And 1) & ")"
        ModeComboBox.SelectedIndex = Form1.nowMode And 1
        Write_Button.Enabled = True
    End Sub
End Class
