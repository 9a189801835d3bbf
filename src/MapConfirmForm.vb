''' <summary>
''' Map confirm: the header texts Form1.MapConfirmToolStripMenuItem_Click read from every stored
''' bank, one row per data type and slot. Index 0 holds the accel pump pair.
''' </summary>
Public Class MapConfirmForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents MapGridView As New DataGridView
    Friend WithEvents OK_Button As New Button

    Public Sub New()
        Text = "Map confirm"
        StartPosition = FormStartPosition.CenterParent
        MinimizeBox = False
        ClientSize = New Size(900, 420)
        MapGridView.SetBounds(10, 10, 880, 360)
        MapGridView.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        MapGridView.ReadOnly = True
        MapGridView.AllowUserToAddRows = False
        MapGridView.AllowUserToDeleteRows = False
        MapGridView.RowHeadersVisible = False
        For Each title As String In {"Data", "Map", "Version", "Model", "Write Date", "Data type", "File Name", "Comment"}
            MapGridView.Columns.Add(title.Replace(" ", ""), title)
        Next
        For i As Integer = 0 To MAP_BANK.Count - 1
            ' Slot 1 exists where the type has a second bank, and always for the pump pair.
            Dim times As Integer = If(MAP_BANK_1(i) = 0 And i <> 0, 0, 1)
            For k As Integer = 0 To times
                MapGridView.Rows.Add(If(i = 0, PUMP_NAME, MAP_NAME(i)).Trim(), k, Form1.confirm_version(i, k), Form1.confirm_model(i, k), Form1.confirm_writedate(i, k), Form1.confirm_datatypestr(i, k), Form1.confirm_filename(i, k), Form1.confirm_comment(i, k))
            Next
        Next
        MapGridView.AutoResizeColumns()
        OK_Button.Text = "OK"
        OK_Button.DialogResult = DialogResult.OK
        OK_Button.SetBounds(815, 382, 75, 26)
        OK_Button.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        AcceptButton = OK_Button
        CancelButton = OK_Button
        Controls.AddRange(New Control() {MapGridView, OK_Button})
    End Sub
End Class
