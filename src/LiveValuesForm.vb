''' <summary>
''' A dialog of live values that Form1's Timer1 decodes: one label a line, refreshed every
''' 200 ms while the window is open, and a Close button.
''' </summary>
Public MustInherit Class LiveValuesForm
    Inherits System.Windows.Forms.Form

    Friend ReadOnly ValueLabels() As Label
    Friend WithEvents OK_Button As New Button
    Friend WithEvents Timer1 As New Timer With {.Interval = 200}

    Protected Sub New(ByVal title As String, ByVal lineCount As Integer)
        Text = title
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(260, 58 + lineCount * 26)
        ReDim ValueLabels(lineCount - 1)
        For i As Integer = 0 To lineCount - 1
            ValueLabels(i) = New Label
            ValueLabels(i).SetBounds(10, 14 + i * 26, 240, 20)
            Controls.Add(ValueLabels(i))
        Next
        OK_Button.Text = "Close"
        OK_Button.DialogResult = DialogResult.OK
        OK_Button.SetBounds(175, 23 + lineCount * 26, 75, 26)
        AcceptButton = OK_Button
        CancelButton = OK_Button
        Controls.Add(OK_Button)
        ShowValues()
        Timer1.Start()
    End Sub

    ''' <summary>The lines to show, one for each label.</summary>
    Protected MustOverride Function Values() As String()

    Private Sub ShowValues() Handles Timer1.Tick
        Dim lines() As String = Values()
        For i As Integer = 0 To ValueLabels.Length - 1
            ValueLabels(i).Text = lines(i)
        Next
    End Sub

    Private Sub LiveValuesForm_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        Timer1.Stop()
    End Sub
End Class
