''' <summary>
''' The type chooser of New: one line per map type, labelled with its MAP_NAME / PUMP_NAME.
''' OK sets result to the type code Form1's New handler selects on; Cancel leaves it Nothing.
''' </summary>
Public Class NewMapTypeForm
    Inherits System.Windows.Forms.Form
    Public result As String

    ' In the order of Form1's New handler; ACCELPUMP is the pump, the others index MAP_NAME.
    Private ReadOnly codes() As String = {"INJECTIONADJ", "INJECTION", "IGNITION", "IGNITIONADJ", "ACCELPUMP", "INJECTIONRATE", "INJECTIONTIMING", "IGNITIONLIMIT", "DEADTIME", "INTAKEAIR"}

    Friend WithEvents TypeListBox As New ListBox
    Friend WithEvents OK_Button As New Button
    Friend WithEvents Cancel_Button As New Button

    Public Sub New()
        Text = "New map"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(260, 220)
        TypeListBox.SetBounds(10, 10, 240, 165)
        For Each code As String In codes
            If code = "ACCELPUMP" Then
                TypeListBox.Items.Add(Appsetting.PUMP_NAME.Trim())
            Else
                TypeListBox.Items.Add(Appsetting.MAP_NAME(Array.IndexOf(Appsetting.DATATYPE_CONST, code)).Trim())
            End If
        Next
        TypeListBox.SelectedIndex = 0
        OK_Button.Text = "OK"
        OK_Button.DialogResult = DialogResult.OK
        OK_Button.SetBounds(90, 185, 75, 26)
        Cancel_Button.Text = "Cancel"
        Cancel_Button.DialogResult = DialogResult.Cancel
        Cancel_Button.SetBounds(175, 185, 75, 26)
        AcceptButton = OK_Button
        CancelButton = Cancel_Button
        Controls.AddRange(New Control() {TypeListBox, OK_Button, Cancel_Button})
    End Sub

    Private Sub TypeListBox_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles TypeListBox.DoubleClick
        DialogResult = DialogResult.OK
    End Sub

    Private Sub NewMapTypeForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If DialogResult = DialogResult.OK AndAlso TypeListBox.SelectedIndex >= 0 Then
            result = codes(TypeListBox.SelectedIndex)
        Else
            result = Nothing
        End If
    End Sub
End Class
