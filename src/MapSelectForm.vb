''' <summary>
''' The map slot chooser shown when the controller keeps two slots of a map (bit 0 of the setting
''' word): mapname is shown, check is the slot preselected, result is the slot chosen (0 or 1).
''' OK returns DialogResult.OK; Cancel aborts the caller's read, write or verify.
''' </summary>
Public Class MapSelectForm
    Inherits System.Windows.Forms.Form
    Public mapname As String
    Public check As Integer
    Public result As Integer

    Friend WithEvents MapLabel As New Label
    Friend WithEvents Slot0RadioButton As New RadioButton
    Friend WithEvents Slot1RadioButton As New RadioButton
    Friend WithEvents OK_Button As New Button
    Friend WithEvents Cancel_Button As New Button

    Public Sub New()
        Text = "Map select"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(260, 120)
        MapLabel.SetBounds(10, 10, 240, 20)
        Slot0RadioButton.Text = "Map 0"
        Slot0RadioButton.SetBounds(20, 38, 100, 24)
        Slot1RadioButton.Text = "Map 1"
        Slot1RadioButton.SetBounds(130, 38, 100, 24)
        OK_Button.Text = "OK"
        OK_Button.DialogResult = DialogResult.OK
        OK_Button.SetBounds(90, 85, 75, 26)
        Cancel_Button.Text = "Cancel"
        Cancel_Button.DialogResult = DialogResult.Cancel
        Cancel_Button.SetBounds(175, 85, 75, 26)
        AcceptButton = OK_Button
        CancelButton = Cancel_Button
        Controls.AddRange(New Control() {MapLabel, Slot0RadioButton, Slot1RadioButton, OK_Button, Cancel_Button})
    End Sub

    ' The callers set mapname and check after New, so they are shown when the dialog loads.
    Private Sub MapSelectForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MapLabel.Text = mapname
        result = If(check = 1, 1, 0)
        Slot0RadioButton.Checked = (result = 0)
        Slot1RadioButton.Checked = (result = 1)
    End Sub

    Private Sub SlotRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Slot0RadioButton.CheckedChanged, Slot1RadioButton.CheckedChanged
        result = If(Slot1RadioButton.Checked, 1, 0)
    End Sub
End Class
