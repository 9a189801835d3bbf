Partial Public Class TableForm
    Inherits System.Windows.Forms.Form

    Public Property typestring As String
        Get
            Return _typestring
        End Get
        Set(ByVal value As String)
            _typestring = value
        End Set
    End Property

    Public Property writedate As String
        Get
            Return _writedate
        End Get
        Set(ByVal value As String)
            _writedate = value
        End Set
    End Property

    Public Property savedate As String
        Get
            Return _savedate
        End Get
        Set(ByVal value As String)
            _savedate = value
        End Set
    End Property

    Public Property version As String
        Get
            Return _version
        End Get
        Set(ByVal value As String)
            _version = value
        End Set
    End Property

    Public Property model As String
        Get
            Return _model
        End Get
        Set(ByVal value As String)
            _model = value
        End Set
    End Property

    Public Property comment As String
        Get
            Return _comment
        End Get
        Set(ByVal value As String)
            _comment = value
        End Set
    End Property

    Public Property subdata As System.Array
        Get
            Return _subdata
        End Get
        Set(ByVal value As System.Array)
            _subdata = value
        End Set
    End Property

    Public Property subdata2 As System.Array
        Get
            Return _subdata2
        End Get
        Set(ByVal value As System.Array)
            _subdata2 = value
        End Set
    End Property

    Public Property subdata3 As System.Array
        Get
            Return _subdata3
        End Get
        Set(ByVal value As System.Array)
            _subdata3 = value
        End Set
    End Property

    ''' <summary>
    ''' The colour of a grid cell: the idle colour where idleArea says the cell holds no value,
    ''' otherwise the colour of the cell's value from Appsetting.igtocolor.
    ''' </summary>
    Public Function igtocolorWithArea(ByVal col As Integer, ByVal row As Integer, ByVal saturation As Integer, ByVal dtype As Integer) As Color
        If idleArea(col, row, dtype) Then
            Return Color.Gainsboro
        End If
        Return Appsetting.igtocolor(CDec(DataGridViewUserControl1.Item(col, row).Value), saturation, dtype)
    End Function

    ''' <summary>
    ''' True for a cell that holds no value for the map type (Load puts 0 there and the edit
    ''' commands skip it). Form1 reads, writes and verifies every cell of the map types 0, 1, 2,
    ''' 3 and 6 alike, so none of their cells is idle.
    ''' </summary>
    Public Function idleArea(ByVal col As Integer, ByVal row As Integer, ByVal dtype As Integer) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' The monitor colour of a cell from its number of samples: white with none, then along the
    ''' same blue-to-red scale as the values, from 1 sample (blue) to 100 or more (red).
    ''' </summary>
    Public Function counttocolor(ByVal count As ULong, ByVal saturation As Integer) As Color
        If count = 0 Then
            Return Color.White
        End If
        Dim rate As Decimal = CDec(Math.Min(1.0, Math.Log10(count) / 2))
        Return Appsetting.igtocolor(VALUE_MIN(dataType) + (VALUE_MAX(dataType) - VALUE_MIN(dataType)) * rate, saturation, dataType)
    End Function

    ''' <summary>
    ''' Window title: map type, file name and " *" while unsaved; the form's status labels show
    ''' the file name, the save and write dates and the comment.
    ''' </summary>
    Public Sub formTitleSet()
        Dim name As String = filename
        If name = "" Then
            name = MAP_NAME(dataType) & My.Resources.newmapname
        End If
        Me.Text = MAP_NAME(dataType).Trim() & " - " & name & If(saveFlag, "", " *")
        ' Mono's MDI frame repaints its caption for a new Text only when sent WM_NCPAINT (&H85).
        If IsHandleCreated Then WndProc(Message.Create(Handle, &H85, New IntPtr(1), IntPtr.Zero))
        MapnameToolStripStatusLabel.Text = name
        SaveDateToolStripStatusLabel.Text = savedate
        WriteDateToolStripStatusLabel.Text = writedate
        CommentToolStripStatusLabel.Text = comment
        childToolStripStatuslabel.Text = name
    End Sub

    ' A click on this window's label in Form1's status bar brings the window forward.
    Private Sub childToolStripStatuslabel_Click(ByVal sender As Object, ByVal e As EventArgs)
        If Me.WindowState = FormWindowState.Minimized Then
            Me.WindowState = FormWindowState.Normal
        End If
        Me.Activate()
    End Sub

    ' The label Load put into Form1's status bar leaves with this window.
    Private Sub TableForm_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        Timer1.Enabled = False
        Form1.StatusStrip1.Items.Remove(childToolStripStatuslabel)
    End Sub

    Private Sub CloseCToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CloseCToolStripMenuItem.Click
        Me.Close()
    End Sub

    ' New is Form1's command: its menu item runs the type and name dialogs.
    Private Sub NewNToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles NewNToolStripMenuItem.Click, NewToolStripButton.Click
        Form1.NewNToolStripMenuItem.PerformClick()
    End Sub

    ''' <summary>
    ''' Copies the selected cells as tab-separated lines, the form PasteV reads: the rectangle
    ''' around the selection, one line per row, with an empty field for each cell of the
    ''' rectangle that is not selected (PasteV leaves those cells as they are).
    ''' </summary>
    Private Sub CopyToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CopyCToolStripMenuItem.Click, CopyToolStripMenuItem.Click, CopyToolStripMenuItem2.Click, CopyToolStripMenuItem3.Click, CopyToolStripButton.Click
        Dim grid As DataGridView = DataGridViewUserControl1
        Dim i, j As Integer
        Dim x1 As Integer = SPDCOLUM(dataType)
        Dim x2 As Integer = -1
        Dim y1 As Integer = 21
        Dim y2 As Integer = -1

        If grid.SelectedCells.Count = 0 Then Exit Sub
        For Each cell As DataGridViewCell In grid.SelectedCells
            x1 = Math.Min(x1, cell.ColumnIndex)
            x2 = Math.Max(x2, cell.ColumnIndex)
            y1 = Math.Min(y1, cell.RowIndex)
            y2 = Math.Max(y2, cell.RowIndex)
        Next

        Dim copyText As New System.Text.StringBuilder
        For j = y1 To y2
            For i = x1 To x2
                If i > x1 Then copyText.Append(vbTab)
                If grid.Item(i, j).Selected Then copyText.Append(CStr(grid.Item(i, j).Value))
            Next
            copyText.Append(vbCrLf)
        Next
        Clipboard.SetText(copyText.ToString())
    End Sub

    ''' <summary>
    ''' Twin of DeleteLineToolStripMenuItem_Click for columns: each column flagged in Select_Col
    ''' is removed, the columns to its right move one to the left and the last column becomes 0.
    ''' </summary>
    Private Sub DeleteColumnToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles DeleteColumnToolStripMenuItem.Click
        Dim i, j, c
        With DataGridViewUserControl1
            saveFlag = False
            saveUndoBuffer()
            refreshDisable = True

            For j = 0 To SPDCOLUM(dataType) - 1
' As in Delete line, the column moved into j brings its flag along, so j is checked again.
ReLoop:
                If (Select_Col(j) = True) Then
                    For i = j To SPDCOLUM(dataType) - 2
                        For c = 0 To 20
                            .Item(i, c).value = .Item(i + 1, c).value
                            .Item(i, c).Style.BackColor = igtocolorWithArea(i, c, tableColor_saturation, dataType)
                        Next
                        Select_Col(i) = Select_Col(i + 1)
                    Next

                    ' The For loop leaves i at the last column, so that column is the one zeroed.
                    For c = 0 To 20
                        .Item(i, c).value = 0
                        .Item(i, c).Style.BackColor = igtocolorWithArea(i, c, tableColor_saturation, dataType)
                    Next
                    Select_Col(i) = False
                    GoTo ReLoop
                End If
            Next
            refreshDisable = False
            cell_color_flag = True
            .CurrentCell = Nothing
            .ClearSelection()
            For j = 0 To 20
                Select_Row(j) = False
            Next
            For i = 0 To SPDCOLUM(dataType) - 1
                Select_Col(i) = False
            Next
            chartForm_PictureBox5_Refresh()
        End With
    End Sub

    ' Draws a line along each edge between a cell with a value and an idle cell.
    Private Sub DataGridViewUserControl1_CellPainting(ByVal sender As Object, ByVal e As DataGridViewCellPaintingEventArgs)
        If e.RowIndex < 0 Or e.ColumnIndex < 0 Then Exit Sub
        If idleArea(e.ColumnIndex, e.RowIndex, dataType) Then Exit Sub
        Dim left As Boolean = e.ColumnIndex > 0 AndAlso idleArea(e.ColumnIndex - 1, e.RowIndex, dataType)
        Dim right As Boolean = e.ColumnIndex < SPDCOLUM(dataType) - 1 AndAlso idleArea(e.ColumnIndex + 1, e.RowIndex, dataType)
        Dim top As Boolean = e.RowIndex > 0 AndAlso idleArea(e.ColumnIndex, e.RowIndex - 1, dataType)
        Dim bottom As Boolean = e.RowIndex < 20 AndAlso idleArea(e.ColumnIndex, e.RowIndex + 1, dataType)
        If Not (left Or right Or top Or bottom) Then Exit Sub

        e.Paint(e.CellBounds, DataGridViewPaintParts.All)
        Dim r As Rectangle = e.CellBounds
        Using linePen As New Pen(Color.Black, 2)
            If left Then e.Graphics.DrawLine(linePen, r.Left, r.Top, r.Left, r.Bottom)
            If right Then e.Graphics.DrawLine(linePen, r.Right - 1, r.Top, r.Right - 1, r.Bottom)
            If top Then e.Graphics.DrawLine(linePen, r.Left, r.Top, r.Right, r.Top)
            If bottom Then e.Graphics.DrawLine(linePen, r.Left, r.Bottom - 1, r.Right, r.Bottom - 1)
        End Using
        e.Handled = True
    End Sub

    ''' <summary>
    ''' A click on a column header flags that column in Select_Col and selects its cells, a click
    ''' on a row header does the same with Select_Row; Ctrl adds to the flagged lines. With the
    ''' right button a header shows its menu (ContextMenuStrip2 for columns, 3 for rows) and a
    ''' cell shows ContextMenuStrip1.
    ''' </summary>
    Private Sub DataGridViewUserControl1_CellMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs)
        Dim grid As DataGridView = DataGridViewUserControl1
        Dim i As Integer
        Dim addTo As Boolean = (Control.ModifierKeys And Keys.Control) = Keys.Control

        If e.RowIndex < 0 And e.ColumnIndex >= 0 Then
            If Not addTo And Not (e.Button = MouseButtons.Right AndAlso Select_Col(e.ColumnIndex)) Then lineSelectClear()
            Select_Col(e.ColumnIndex) = True
            For i = 0 To 20
                grid.Item(e.ColumnIndex, i).Selected = True
            Next
            If e.Button = MouseButtons.Right Then ContextMenuStrip2.Show(Cursor.Position)
        ElseIf e.ColumnIndex < 0 And e.RowIndex >= 0 Then
            If Not addTo And Not (e.Button = MouseButtons.Right AndAlso Select_Row(e.RowIndex)) Then lineSelectClear()
            Select_Row(e.RowIndex) = True
            For i = 0 To SPDCOLUM(dataType) - 1
                grid.Item(i, e.RowIndex).Selected = True
            Next
            If e.Button = MouseButtons.Right Then ContextMenuStrip3.Show(Cursor.Position)
        ElseIf e.ColumnIndex >= 0 And e.RowIndex >= 0 Then
            If e.Button = MouseButtons.Right Then
                If Not grid.Item(e.ColumnIndex, e.RowIndex).Selected Then grid.CurrentCell = grid.Item(e.ColumnIndex, e.RowIndex)
                ContextMenuStrip1.Show(Cursor.Position)
            ElseIf Not addTo Then
                ' A plain click selects cells again, so no whole line stays flagged.
                For i = 0 To 20
                    Select_Row(i) = False
                Next
                For i = 0 To SPDCOLUM(dataType) - 1
                    Select_Col(i) = False
                Next
            End If
        End If
    End Sub

    Private Sub lineSelectClear()
        Dim i As Integer
        DataGridViewUserControl1.ClearSelection()
        For i = 0 To 20
            Select_Row(i) = False
        Next
        For i = 0 To SPDCOLUM(dataType) - 1
            Select_Col(i) = False
        Next
    End Sub

    ''' <summary>
    ''' Any change of a map cell marks the map unsaved and recolours the cell; the chart is
    ''' redrawn unless a command that changes many cells has set refreshDisable (it redraws once
    ''' at its end). Header texts and the monitor's readings are not map changes.
    ''' </summary>
    Private Sub DataGridViewUserControl1_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        If e.RowIndex < 0 Or e.ColumnIndex < 0 Then Exit Sub
        If monitor_flag Then Exit Sub
        If saveFlag Then
            saveFlag = False
            formTitleSet()
        End If
        DataGridViewUserControl1.Item(e.ColumnIndex, e.RowIndex).Style.BackColor = igtocolorWithArea(e.ColumnIndex, e.RowIndex, tableColor_saturation, dataType)
        cell_color_flag = True
        If refreshDisable = False Then
            chartForm_PictureBox5_Refresh()
        End If
    End Sub

    ' CellValidating has already refused the value; the grid's own error box is not shown.
    Private Sub DataGridViewUserControl1_DataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs)
        e.ThrowException = False
    End Sub

    ''' <summary>
    ''' A typed value must be a number within VALUE_MIN..VALUE_MAX of the map type; otherwise the
    ''' cell keeps its editor (and its old value) until the user corrects or cancels the edit.
    ''' </summary>
    Private Sub DataGridViewUserControl1_CellValidating(ByVal sender As Object, ByVal e As DataGridViewCellValidatingEventArgs)
        Dim num As Decimal
        If e.RowIndex < 0 Or e.ColumnIndex < 0 Then Exit Sub
        If Not DataGridViewUserControl1.IsCurrentCellInEditMode Then Exit Sub

        If Not Decimal.TryParse(CStr(e.FormattedValue), num) Then
            e.Cancel = True
        ElseIf num > VALUE_MAX(dataType) Then
            DataGridViewUserControl1.Rows(e.RowIndex).ErrorText = My.Resources.setting_value_over
            MessageBox.Show(My.Resources.setting_value_over, My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
            e.Cancel = True
        ElseIf num < VALUE_MIN(dataType) Then
            DataGridViewUserControl1.Rows(e.RowIndex).ErrorText = My.Resources.setting_value_under
            MessageBox.Show(My.Resources.setting_value_under, My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
            e.Cancel = True
        End If
    End Sub

    ' The typed text is stored as a Decimal, the type every command computes with.
    Private Sub DataGridViewUserControl1_CellParsing(ByVal sender As Object, ByVal e As DataGridViewCellParsingEventArgs)
        Dim num As Decimal
        If e.Value IsNot Nothing AndAlso Decimal.TryParse(e.Value.ToString(), num) Then
            e.Value = num
            e.ParsingApplied = True
        End If
    End Sub

    ' Once a value has passed validation the row's error mark goes.
    Private Sub DataGridViewUserControl1_CellValidated(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        If e.RowIndex < 0 Then Exit Sub
        DataGridViewUserControl1.Rows(e.RowIndex).ErrorText = ""
    End Sub

    ' A number held as text is shown in the type's format like the Decimal values.
    Private Sub DataGridViewUserControl1_CellFormatting(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs)
        Dim num As Decimal
        If e.RowIndex < 0 Or e.ColumnIndex < 0 Then Exit Sub
        If TypeOf e.Value Is String AndAlso Decimal.TryParse(CStr(e.Value), num) Then
            e.Value = num.ToString(cellFormat(dataType))
            e.FormattingApplied = True
        End If
    End Sub

    ' The cell's edit box gets the same key filter as the grid.
    Private Sub DataGridViewUserControl1_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs)
        Dim tb As TextBox = TryCast(e.Control, TextBox)
        If tb Is Nothing Then Exit Sub
        RemoveHandler tb.KeyPress, AddressOf dataGridViewTextBox_KeyPress
        AddHandler tb.KeyPress, AddressOf dataGridViewTextBox_KeyPress
    End Sub

    ' The monitor's readings are not edited; any other edit can be undone as one step.
    Private Sub DataGridViewUserControl1_CellBeginEdit(ByVal sender As Object, ByVal e As DataGridViewCellCancelEventArgs)
        If monitor_flag Then
            e.Cancel = True
            Exit Sub
        End If
        saveUndoBuffer()
    End Sub

    ' Only what a number needs is typed: digits, the decimal separator, a minus sign and control keys.
    Private Sub dataGridViewTextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        If Char.IsDigit(e.KeyChar) Or Char.IsControl(e.KeyChar) Or e.KeyChar = "-"c Then Exit Sub
        If CStr(e.KeyChar) = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator Then Exit Sub
        e.Handled = True
    End Sub
End Class
