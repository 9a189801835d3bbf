''' <summary>
''' A sub table window of a map window: one row of values over x = XMIN + i * RESOLUTION. It
''' edits the map window's array in place (so save, write and verify see the edit), keeps each
''' value within Y_MIN to Y_MAX in steps of 1 / complement, marks the map unsaved and closes with
''' the map window. dwellForm, SubTable2Form and SubTable3Form give it their own table.
''' </summary>
Public Class SubTableForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents DataGridView1 As New DataGridView
    Private table As TableForm
    ''' <summary>
    ''' The map window's array, indexed 0 to colum - 1 by column; the constructor reads one item per
    ''' column, so it must hold at least colum items.
    ''' </summary>
    Private data As Array
    ''' <summary>
    ''' y_min and y_max bound what CellValidating accepts; complement is the number of steps per
    ''' unit, so stored values are multiples of 1 / complement.
    ''' </summary>
    Private y_min, y_max, complement As Decimal
    ''' <summary>
    ''' True while the code itself writes cells, so CellValueChanged skips those writes instead of
    ''' storing them again or recursing.
    ''' </summary>
    Private loading As Boolean

    Public Sub New(ByVal table As TableForm, ByVal data As Array, ByVal title As String, ByVal colum As Integer, ByVal resolution As Integer, ByVal xmin As Integer, ByVal y_min As Decimal, ByVal y_max As Decimal, ByVal complement As Decimal)
        Me.table = table
        Me.data = data
        Me.y_min = y_min
        Me.y_max = y_max
        Me.complement = complement
        Text = title
        loading = True
        With DataGridView1
            .Dock = DockStyle.Fill
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToResizeRows = False
            .EnableHeadersVisualStyles = False
            .ColumnHeadersDefaultCellStyle.BackColor = Appsetting.HeaderColor(table.dataType)
            .RowHeadersDefaultCellStyle.BackColor = Appsetting.HeaderColor(table.dataType)
            .BackgroundColor = Appsetting.ToolStrpColor(table.dataType)
            .DefaultCellStyle.Font = New Font("Calibri", 10.0!)
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' Decimal places follow complement: 100 gives Log10 = 2 and the format "0.00"; 1 or
            ' less gives "0"; 20 gives CInt(1.301) = 1 and "0.0".
            .DefaultCellStyle.Format = If(complement > 1, "0." & New String("0"c, CInt(Math.Log10(complement))), "0")
            .RowHeadersWidth = 30
            .ColumnCount = colum
            .RowCount = 1
            For i As Integer = 0 To colum - 1
                ' Headers are the x values, for example xmin 500 and resolution 250 give 500, 750,
                ' 1000 and so on.
                .Columns(i).HeaderText = CStr(xmin + i * resolution)
                .Columns(i).SortMode = DataGridViewColumnSortMode.NotSortable
                .Columns(i).ValueType = GetType(Decimal)
                .Columns(i).Width = 45
                .Item(i, 0).Value = CDec(data(i))
            Next
        End With
        Controls.Add(DataGridView1)
        loading = False
        ' The lambda stays attached to the map window, so closing it closes this sub table too.
        AddHandler table.FormClosed, Sub() Me.Close()
    End Sub

    Private Sub DataGridView1_CellValidating(ByVal sender As Object, ByVal e As DataGridViewCellValidatingEventArgs) Handles DataGridView1.CellValidating
        ' Only text typed in the editor is checked; leaving a cell that was not edited passes.
        If DataGridView1.IsCurrentCellInEditMode = False Then Exit Sub
        Dim val As Decimal
        ' Text that does not parse is refused without a message and keeps the cell in edit mode;
        ' an out-of-range number shows a message first.
        If Decimal.TryParse(CStr(e.FormattedValue), val) = False Then
            e.Cancel = True
        ElseIf val > y_max Then
            MessageBox.Show(My.Resources.setting_value_over, My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
            e.Cancel = True
        ElseIf val < y_min Then
            MessageBox.Show(My.Resources.setting_value_under, My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
            e.Cancel = True
        End If
    End Sub

    Private Sub DataGridView1_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles DataGridView1.CellValueChanged
        If loading = True OrElse e.RowIndex < 0 Then Exit Sub
        ' Rounds to the nearest 1 / complement with Convert.ToInt32, which rounds halves to even:
        ' with complement 10, 12.34 gives 123 and 12.3, and 12.25 gives 122.5, then 122 and 12.2.
        Dim val As Decimal = Convert.ToInt32(CDec(DataGridView1.Item(e.ColumnIndex, 0).Value) * complement) / complement
        data(e.ColumnIndex) = val
        ' The rounded value is written back with loading set, so this handler does not run again
        ' for its own write.
        loading = True
        DataGridView1.Item(e.ColumnIndex, 0).Value = val
        loading = False
        ' Marks the map window unsaved and refreshes its title so the edit shows as pending.
        table.saveFlag = False
        table.formTitleSet()
    End Sub
End Class

''' <summary>Sub table 1 (subdata, SUBFORM_*), for example the dwell over rpm.</summary>
Public Class dwellForm
    Inherits SubTableForm

    Public Sub New(ByVal table As TableForm)
        ' Each size and scale comes from the map window's dataType: the y limits from
        ' ModelSetting, and the rest from Appsetting.
        MyBase.New(table, table.subdata, Appsetting.SUBFORM_TITLE(table.dataType), Appsetting.SUBFORM_COLUM(table.dataType), Appsetting.SUBFORM_RESOLUTION(table.dataType), Appsetting.SUBFORM_XMIN(table.dataType),
                   ModelSetting.SUBFORM_Y_MIN(table.dataType), ModelSetting.SUBFORM_Y_MAX(table.dataType), Appsetting.SUBFORM_POINTADJUST_COMPLEMENT(table.dataType))
    End Sub
End Class
