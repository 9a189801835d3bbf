''' <summary>
''' Asks for the file name of a new map. extension (set before showing) is added to the name
''' typed unless it already ends with it; filename is "" when cancelled or left empty.
''' </summary>
Public Class NewFileNameForm
    Inherits System.Windows.Forms.Form
    Public extension As String
    ''' <summary>
    ''' FormClosing sets this again on every close, so callers should read it only after ShowDialog
    ''' returns.
    ''' </summary>
    Public filename As String = ""

    Friend WithEvents NameTextBox As New TextBox
    Friend WithEvents ExtensionLabel As New Label
    Friend WithEvents OK_Button As New Button
    Friend WithEvents Cancel_Button As New Button

    Public Sub New()
        Text = "New map file name"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(300, 85)
        Dim nameLabel As New Label With {.Text = "File name", .Location = New Point(10, 14), .AutoSize = True}
        NameTextBox.SetBounds(80, 10, 160, 24)
        ExtensionLabel.SetBounds(245, 14, 50, 20)
        OK_Button.Text = "OK"
        OK_Button.DialogResult = DialogResult.OK
        OK_Button.SetBounds(130, 50, 75, 26)
        Cancel_Button.Text = "Cancel"
        Cancel_Button.DialogResult = DialogResult.Cancel
        Cancel_Button.SetBounds(215, 50, 75, 26)
        AcceptButton = OK_Button
        CancelButton = Cancel_Button
        Controls.AddRange(New Control() {nameLabel, NameTextBox, ExtensionLabel, OK_Button, Cancel_Button})
    End Sub

    ''' <summary>
    ''' The extension is shown on Load rather than in New because callers assign it after
    ''' construction.
    ''' </summary>
    Private Sub NewFileNameForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ExtensionLabel.Text = extension
    End Sub

    ''' <summary>
    ''' Runs however the dialog closes (OK, Cancel, Esc or the title bar), after a button has
    ''' already set DialogResult, so filename always matches this close.
    ''' </summary>
    Private Sub NewFileNameForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' Trimming first means a name of only spaces counts as empty.
        Dim name As String = NameTextBox.Text.Trim()
        If DialogResult <> DialogResult.OK OrElse name = "" Then
            filename = ""
        ElseIf name.EndsWith(extension, StringComparison.OrdinalIgnoreCase) Then
            filename = name
        Else
            filename = name & extension
        End If
    End Sub
End Class
