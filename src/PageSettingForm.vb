''' <summary>
''' Print page setting: margins in hundredths of an inch and the orientation.
''' </summary>
Public Class PageSettingForm
    Inherits System.Windows.Forms.Form

    ' Left, right, top, bottom.
    Friend MarginUpDown() As NumericUpDown = {New NumericUpDown, New NumericUpDown, New NumericUpDown, New NumericUpDown}
    Friend WithEvents LandscapeCheckBox As New CheckBox With {.Text = "Landscape", .AutoSize = True}
    Friend WithEvents OK_Button As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
    Friend WithEvents Cancel_Button As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}

    Public ReadOnly Property margins As System.Drawing.Printing.Margins
        Get
            Return New System.Drawing.Printing.Margins(CInt(MarginUpDown(0).Value), CInt(MarginUpDown(1).Value), CInt(MarginUpDown(2).Value), CInt(MarginUpDown(3).Value))
        End Get
    End Property
    Public ReadOnly Property landscape As Boolean
        Get
            Return LandscapeCheckBox.Checked
        End Get
    End Property

    Public Sub New(ByVal margins As System.Drawing.Printing.Margins, ByVal landscape As Boolean)
        Text = "Page setting"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(260, 200)
        Dim captions() As String = {"Left (1/100 in)", "Right (1/100 in)", "Top (1/100 in)", "Bottom (1/100 in)"}
        Dim values() As Integer = {margins.Left, margins.Right, margins.Top, margins.Bottom}
        For i As Integer = 0 To 3
            Controls.Add(New Label With {.Text = captions(i), .Location = New Point(10, 14 + i * 30), .AutoSize = True})
            MarginUpDown(i).SetBounds(150, 10 + i * 30, 90, 24)
            MarginUpDown(i).Maximum = 500
            MarginUpDown(i).Value = Math.Max(0, Math.Min(500, values(i)))
            Controls.Add(MarginUpDown(i))
        Next
        LandscapeCheckBox.Location = New Point(10, 130)
        LandscapeCheckBox.Checked = landscape
        OK_Button.SetBounds(90, 164, 75, 26)
        Cancel_Button.SetBounds(175, 164, 75, 26)
        AcceptButton = OK_Button
        CancelButton = Cancel_Button
        Controls.AddRange(New Control() {LandscapeCheckBox, OK_Button, Cancel_Button})
    End Sub
End Class
