' Implements the editing commands of the timing grid: clipboard paste, multiply, add, subtract,
' set-to-value and interpolation between corner cells, plus undo and redo. Each edit reads its
' limits from ModelSetting.VALUE_MIN and VALUE_MAX for the current dataType and calls
' saveUndoBuffer before its first write. It holds refreshDisable True while it writes cells, then
' calls calcAngleTime and sets cell_color_flag. Undo and redo restore only row 0 across
' Appsetting.SPDCOLUM(dataType) columns, using the slots in tableUndo. The set-value toolbar also
' keeps a history of the last eight values, mirrored in a combo box and two menus.
Imports System.Windows.Forms.DataGridViewCell

Partial Public Class TimingForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Snapshots of row 0 for undo and redo. The first index is the history slot, used here from 0
    ''' to 9; the second is the column. Slot tableUndoHistory is the one the next save or undo
    ''' overwrites with the grid's current values.
    ''' </summary>
    Private tableUndo()() As Decimal

#Region "固有処理"

    '-----------------------------------------------------------------------------------
    '　機能：【データ貼り付け】 データーグリッドビューにデータコピーしたデータを貼り付け
    '　引数：None
    '　戻値：None
    '-----------------------------------------------------------------------------------
    Private Sub PasteVToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PasteToolStripMenuItem.Click, PasteToolStripMenuItem2.Click, PasteToolStripMenuItem3.Click, PastePToolStripMenuItem.Click, PasteToolStripButton.Click
        Dim cellvalue As Decimal
        Dim Table As DataGridView
        Dim rows() As String
        Dim cbstring() As String
        Dim column() As Boolean
        Dim lineCount As Integer
        Dim startcolum As Integer
        Dim col As Object = Nothing
        Dim fieldCount As Integer
        Dim colIndex As Integer
        Dim selectedcolum As Integer

        Dim columnCount As Integer = 0
        ReDim column(Appsetting.SPDCOLUM(dataType))
        Dim pasteAll As Integer = 0

        'クリップボードのデータを取得
        Dim cbstr As String = Clipboard.GetText

        ' An empty clipboard returns before any check, message or undo snapshot.
        If String.IsNullOrEmpty(cbstr) Then
            Exit Sub
        End If
        '\r\n を \n に置換する
        cbstr = cbstr.Replace(vbCrLf, vbLf)
        '\r を \n に置換する
        cbstr = cbstr.Replace(vbCr, vbLf)
        '行の区切り文字は "\n"
        cbstr = cbstr.TrimEnd(CType(vbLf, Char()))
        ' After normalising, "1\t2\r\n3\r\n" becomes "1\t2\n3" and splits into two lines. Trimming
        ' first keeps trailing line breaks from producing empty lines.
        rows = cbstr.Split(CType(vbLf, Char()))

        Table = DataGridViewUserControl1
        '選択されているセルがある時
        If Table.SelectedCells.Count >= 1 Or Table.CurrentCell Is Nothing Then
            ' With no current cell and nothing selected, the test above passes only through the
            ' Nothing case, so this reports that nothing is selected.
            If Table.SelectedCells.Count = 0 Then
                MessageBox.Show(My.Resources.paste_notselect, My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            ' The paste begins at the leftmost selected column of row 0; with no cell of row 0
            ' selected there is nowhere to paste.
            startcolum = -1
            For col = 0 To Appsetting.SPDCOLUM(dataType) - 1
                If Table.Item(col, 0).selected Then
                    startcolum = CInt(col)
                    Exit For
                End If
            Next
            If startcolum = -1 Then
                MessageBox.Show(My.Resources.paste_notselect, My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            lineCount = 0
            fieldCount = 0
            ' First pass only checks that every non-empty field in every line parses. An invalid
            ' field stops the paste before any cell is written or the undo snapshot is taken.
            For Each row In rows
                cbstring = row.Split(CType(vbTab, Char()))
                For Each colums In cbstring
                    fieldCount += 1
                    If colums <> "" Then
                        ' Parsing allows a sign, a decimal point, an exponent and group separators
                        ' in the current culture. Empty fields are skipped, so "1\t\t3" passes
                        ' with three fields counted.
                        If Decimal.TryParse(colums, Globalization.NumberStyles.Float Or Globalization.NumberStyles.AllowThousands, Nothing, cellvalue) = False Then
                            MessageBox.Show(String.Concat(My.Resources.paste_invaliddata, "(" & colums & ")"), My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Sub
                        End If
                    End If
                Next
                lineCount += 1
            Next

            ' fieldCount totals fields over all lines, so only a single line can meet this. A
            ' full-width line is treated as a whole-row paste and is accepted only when every
            ' column of row 0 is selected. For example, eight fields with eight data columns but
            ' only columns 2 to 5 selected is rejected. Shorter lines skip this check.
            If fieldCount = Appsetting.SPDCOLUM(dataType) And lineCount = 1 Then
                selectedcolum = 0
                For col = 0 To Appsetting.SPDCOLUM(dataType) - 1
                    If Table.Item(col, 0).selected Then
                        selectedcolum += 1
                    End If
                Next
                If selectedcolum = Appsetting.SPDCOLUM(dataType) Then
                    columnCount += 1
                End If
                If columnCount = 0 Then
                    MessageBox.Show(My.Resources.paste_notline, My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
            End If
            'データ変更前の値を保持しておく
            Call saveUndoBuffer()
            ' The validation above runs before saveUndoBuffer, so a rejected paste leaves the
            ' history unchanged. refreshDisable stays True across the writes and calcAngleTime,
            ' the same pairing every edit here uses.
            refreshDisable = True
            ' Only the first line is written, because of the Exit For at the end of the loop body.
            ' Later lines were validated and then dropped. Field k goes to column startcolum + k,
            ' and an empty field leaves its cell alone but still advances the column. With start
            ' 2, "5\t\t7" sets column 2 to 5 and column 4 to 7.
            For Each row In rows
                cbstring = row.Split(CType(vbTab, Char()))
                colIndex = 0
                For Each colums In cbstring
                    If colums <> "" Then
                        If Decimal.TryParse(colums, Globalization.NumberStyles.Float Or Globalization.NumberStyles.AllowThousands, Nothing, cellvalue) Then
                            ' Out-of-range values are clamped to the model limits, not rejected.
                            If cellvalue < ModelSetting.VALUE_MIN(dataType) Then
                                cellvalue = ModelSetting.VALUE_MIN(dataType)
                            End If
                            If cellvalue > ModelSetting.VALUE_MAX(dataType) Then
                                cellvalue = ModelSetting.VALUE_MAX(dataType)
                            End If
                            If pasteAll > 0 Then
                                For col = 0 To Appsetting.SPDCOLUM(dataType) - 1
                                    If column(CInt(col)) Then
                                        Table.Item(col, 0).value = cellvalue
                                    End If
                                Next
                            Else
                                ' Fields past the last data column are dropped without a message.
                                If startcolum + colIndex <= Appsetting.SPDCOLUM(dataType) - 1 Then
                                    Table(startcolum + colIndex, 0).Value = cellvalue
                                End If
                            End If
                        End If
                    End If
                    colIndex += 1
                Next
                Exit For
            Next

            Call calcAngleTime()
            refreshDisable = False
        Else
            ' start_r only picks the row whose cell count bounds the write loop below.
            Dim start_r As Integer = Table.CurrentCell.RowIndex
            Dim start_c As Integer
            For Each row In rows
                cbstring = row.Split(CType(vbTab, Char()))
                ' With nothing selected but a current cell set, each pasted line must have exactly
                ' one field per grid column, and its first field must parse. The line goes into
                ' row 0, whichever row is current, since the ms row follows from it.
                If cbstring.Length <> Table.ColumnCount Then
                    MessageBox.Show(My.Resources.paste_notcolum, My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
                Dim dgvRow As DataGridViewRow = Table.Rows(start_r)
                ' Only the first field must parse before the snapshot is taken; later fields that
                ' fail are handled per cell below.
                If Decimal.TryParse(cbstring(0), Globalization.NumberStyles.Float Or Globalization.NumberStyles.AllowThousands, Nothing, cellvalue) = False Then
                    MessageBox.Show(My.Resources.paste_invaliddata, My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If

                Call saveUndoBuffer()
                refreshDisable = True
                For start_c = 0 To dgvRow.Cells.Count - 1
                    If Decimal.TryParse(cbstring(start_c), Globalization.NumberStyles.Float Or Globalization.NumberStyles.AllowThousands, Nothing, cellvalue) Then
                        If cellvalue < ModelSetting.VALUE_MIN(dataType) Then
                            cellvalue = ModelSetting.VALUE_MIN(dataType)
                        End If
                        If cellvalue > ModelSetting.VALUE_MAX(dataType) Then
                            cellvalue = ModelSetting.VALUE_MAX(dataType)
                        End If
                    Else
                        ' A field that does not parse, including an empty one, is written as 0
                        ' without the min/max clamp. For example, "5\tabc\t7" gives 5, 0, 7.
                        cellvalue = 0
                    End If
                    Table.Item(start_c, 0).Value = cellvalue
                Next

                refreshDisable = False
                Exit For
            Next
            '周期の表示更新
            Call calcAngleTime()

        End If
    End Sub

    '-----------------------------------------------------------------------------------
    '　機能：【倍率】 値を倍にする
    '　引数：None
    '　戻値：None
    '-----------------------------------------------------------------------------------
    Private Sub sub倍率変更_Click(sender As Object, e As EventArgs)
        ' CType throws InvalidCastException if the sender is not a ToolStripMenuItem.
        Dim menu As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        magnifications(menu)
    End Sub
    ''' <summary>
    ''' Multiplies every selected cell by the number in the menu caption after its first character,
    ''' then clamps the result to the model range. Cells in any column are changed here, unlike
    ''' increase, decrease and ValueSet. The caption text must convert with Convert.ToDecimal in the
    ''' current culture.
    ''' </summary>
    Public Sub magnifications(menu As ToolStripMenuItem)
        Dim i As Object
        Dim min As Decimal
        Dim max As Decimal
        Dim GridView As DataGridView

        min = ModelSetting.VALUE_MIN(dataType)
        max = ModelSetting.VALUE_MAX(dataType)

        GridView = DataGridViewUserControl1
        saveFlag = False

        '編集前のデータを保存
        Call saveUndoBuffer()

        refreshDisable = True
        For i = 0 To GridView.SelectedCells.Count - 1
            ' Value is an Object, so the multiply is late-bound. With a factor of 1.5, a cell
            ' holding 40 becomes 60, and then becomes max if 60 exceeds it.
            GridView.SelectedCells(i).Value *= Convert.ToDecimal(menu.Text.Remove(0, 1))
            If GridView.SelectedCells(i).Value > max Then
                GridView.SelectedCells(i).Value = max
            End If
            If GridView.SelectedCells(i).Value < min Then
                GridView.SelectedCells(i).Value = min
            End If
        Next
        Call calcAngleTime()
        refreshDisable = False
        ' cell_color_flag is set after the grid changes, as in every edit here.
        cell_color_flag = True
    End Sub

    '-----------------------------------------------------------------------------------
    '　機能：【拡張】 値を増やす
    '　引数：None
    '　戻値：None
    '-----------------------------------------------------------------------------------
    Private Sub sub増_Click(sender As Object, e As EventArgs)
        Dim menu As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        increase(menu)
    End Sub
    ''' <summary>
    ''' Adds the caption's number, after its first character, to selected cells, then clamps each to
    ''' the model range.
    ''' </summary>
    Public Sub increase(menu As ToolStripMenuItem)
        '編集前のデータを保存
        saveFlag = False
        Call saveUndoBuffer()
        Dim i As Object
        Dim GridView As DataGridView
        Dim min As Decimal
        Dim max As Decimal

        min = ModelSetting.VALUE_MIN(dataType)
        max = ModelSetting.VALUE_MAX(dataType)

        GridView = DataGridViewUserControl1
        refreshDisable = True
        For i = 0 To GridView.SelectedCells.Count - 1
            ' Only columns at index 4 and above are changed; a selection that also covers columns
            ' 0 to 3 leaves those cells as they were.
            If GridView.SelectedCells(i).ColumnIndex >= 4 Then
                GridView.SelectedCells(i).Value += Convert.ToDecimal(menu.Text.Remove(0, 1))
                If GridView.SelectedCells(i).Value > max Then
                    GridView.SelectedCells(i).Value = max
                End If
                If GridView.SelectedCells(i).Value < min Then
                    GridView.SelectedCells(i).Value = min
                End If
            End If
        Next
        Call calcAngleTime()
        refreshDisable = False
        cell_color_flag = True
    End Sub

    '-----------------------------------------------------------------------------------
    '　機能：【減】　値を減らす
    '　引数：None
    '　戻値：None
    '-----------------------------------------------------------------------------------
    Private Sub sub減_Click(sender As Object, e As EventArgs)
        Dim menu As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        decrease(menu)
    End Sub
    ''' <summary>
    ''' Subtracts the caption's number, after its first character, from selected cells in columns 4
    ''' and up, then clamps each to the model range.
    ''' </summary>
    Public Sub decrease(menu As ToolStripMenuItem)
        Dim i As Object
        Dim GridView As DataGridView
        Dim min As Decimal
        Dim max As Decimal

        min = ModelSetting.VALUE_MIN(dataType)
        max = ModelSetting.VALUE_MAX(dataType)

        GridView = DataGridViewUserControl1
        saveFlag = False

        '編集前のデータを保存
        Call saveUndoBuffer()

        refreshDisable = True
        For i = 0 To GridView.SelectedCells.Count - 1
            If GridView.SelectedCells(i).ColumnIndex >= 4 Then
                GridView.SelectedCells(i).Value -= Convert.ToDecimal(menu.Text.Remove(0, 1))
                ' calcAngleTime runs once per changed cell, before that cell is clamped, and again
                ' after the loop.
                Call calcAngleTime()
                If GridView.SelectedCells(i).Value > max Then
                    GridView.SelectedCells(i).Value = max
                End If
                If GridView.SelectedCells(i).Value < min Then
                    GridView.SelectedCells(i).Value = min
                End If
            End If
        Next
        Call calcAngleTime()
        refreshDisable = False
        cell_color_flag = True
    End Sub

    '-----------------------------------------------------------------------------------
    '　機能：【一括設定】　データーグリッドビューの値を一括で変更する
    '　引数：None
    '　戻値：None
    '-----------------------------------------------------------------------------------
    Public Function ValueSet(valtext As String) As Boolean
        ' Sets every selected cell in columns 4 and up to one value. An out-of-range value is
        ' rejected, not clamped: it shows a message and returns False before any snapshot is
        ' taken.
        Dim valnum As Decimal
        Dim min As Decimal
        Dim max As Decimal
        Dim i As Object
        Dim GridView As DataGridView
        min = ModelSetting.VALUE_MIN(dataType)
        max = ModelSetting.VALUE_MAX(dataType)

        ' Decimal.TryParse uses the default number style and the current culture. Text that fails
        ' to parse writes nothing but still reaches calcAngleTime and returns True.
        If Decimal.TryParse(valtext, valnum) Then
            GridView = DataGridViewUserControl1
            If valnum > max Then
                MessageBox.Show(My.Resources.setting_value_over, My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If
            If valnum < min Then
                MessageBox.Show(My.Resources.setting_value_under, My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If

            saveFlag = False
            '編集前のデータを保存
            Call saveUndoBuffer()

            refreshDisable = True
            For i = 0 To GridView.SelectedCells.Count - 1
                If GridView.SelectedCells(i).ColumnIndex >= 4 Then
                    GridView.SelectedCells(i).Value = valnum
                End If
            Next
            refreshDisable = False
            cell_color_flag = True
        End If
        '周期の表示更新
        Call calcAngleTime()
        Return True
    End Function
    ''' <summary>
    ''' Applies the typed value, then records it as a new history entry if the combo box does not
    ''' already list that exact text. A value such as "1.0" is stored apart from "1".
    ''' </summary>
    Private Sub ValuesetToolStripButton_Click(sender As Object, e As EventArgs) Handles ValuesetToolStripButton.Click
        Dim number As Decimal

        If ValueSetToolStripComboBox.Text <> "" And Decimal.TryParse(ValueSetToolStripComboBox.Text, number) Then
            If ValueSet(ValueSetToolStripComboBox.Text) = True Then
                Dim Index As Integer = -1
                Index = ValueSetToolStripComboBox.FindStringExact(ValueSetToolStripComboBox.Text, Index)
                If Index = -1 Then
                    ' The combo box and the two menus always insert at index 0 and trim at index 8
                    ' together, so their entries stay at matching positions.
                    ValueSetToolStripComboBox.Items.Insert(0, ValueSetToolStripComboBox.Text)
                    Dim valueMenu As New ToolStripMenuItem
                    'コンボボックスの文字列をメニュー連結文字列設定
                    valueMenu.Text = ValueSetToolStripComboBox.Text
                    SetValueToolStripMenuItem.DropDownItems.Insert(0, valueMenu)
                    'クリックイベントにイベントを設定
                    AddHandler valueMenu.Click, AddressOf ValuSetToolStripMenuItem_Click
                    Dim ChangeValueMenu As New ToolStripMenuItem
                    'コンボボックスの文字列をメニュー連結文字列設定
                    ChangeValueMenu.Text = ValueSetToolStripComboBox.Text
                    ChangeValueToolStripMenuItem.DropDownItems.Insert(0, ChangeValueMenu)
                    'クリックイベントにイベントを設定
                    AddHandler ChangeValueMenu.Click, AddressOf ValuSetToolStripMenuItem_Click
                    '選択数が８個なら末尾を削除
                    If ValueSetToolStripComboBox.Items.Count = 9 Then
                        ValueSetToolStripComboBox.Items.RemoveAt(8)
                        SetValueToolStripMenuItem.DropDownItems.RemoveAt(8)
                        ChangeValueToolStripMenuItem.DropDownItems.RemoveAt(8)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shared by the combo box selection and the dynamic history menu entries.
    ''' </summary>
    Private Sub ValuSetToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ValueSetToolStripComboBox.SelectedIndexChanged
        Dim number As Decimal
        ' A history entry applies its own caption; the combo box applies the value picked in it.
        Dim valtext As String = If(TypeOf sender Is ToolStripMenuItem, CType(sender, ToolStripMenuItem).Text, ValueSetToolStripComboBox.Text)
        If valtext <> "" And Decimal.TryParse(valtext, number) Then
            ValueSet(valtext)
        End If
    End Sub

    '-----------------------------------------------------------------------------------
    '　機能：【補完】 4点を指定してその間の値を自動入力
    '　引数：None
    '　戻値：None
    '-----------------------------------------------------------------------------------
    Private Sub ComplementToolStripButton_Click(sender As Object, e As EventArgs)
        ' Fills the selected cells by bilinear interpolation between the four corners of the
        ' selection's bounding rectangle. The corner cells keep their values.
        Dim GridView As DataGridView = DataGridViewUserControl1
        Dim sr, er As Integer, sc, ec As Integer, r, c As Integer
        Dim i As Object
        ' With no cell selected there are no ends to fill between.
        If GridView.SelectedCells.Count = 0 Then Exit Sub

        saveFlag = False
        '編集前のデータを保存
        Call saveUndoBuffer()

        refreshDisable = True
        '選択しているセルの一番上、左のセル位置を求める
        sr = GridView.SelectedCells(0).RowIndex
        sc = GridView.SelectedCells(0).ColumnIndex
        '選択しているセルの一番下、右のセル位置を求める
        er = sr : ec = sc
        For i = 1 To GridView.SelectedCells.Count - 1
            If GridView.SelectedCells(i).RowIndex < sr Then
                sr = GridView.SelectedCells(i).RowIndex
            End If
            If GridView.SelectedCells(i).ColumnIndex < sc Then
                sc = GridView.SelectedCells(i).ColumnIndex
            End If
            If GridView.SelectedCells(i).RowIndex > er Then
                er = GridView.SelectedCells(i).RowIndex
            End If
            If GridView.SelectedCells(i).ColumnIndex > ec Then
                ec = GridView.SelectedCells(i).ColumnIndex
            End If
        Next

        '４点の値を保持

        Dim val1 As Decimal = CDec(GridView.Item(sc, sr).Value)
        ' Corner values come from the bounding box even when those corner cells are not themselves
        ' selected.
        Dim val2 As Decimal = CDec(GridView.Item(ec, sr).Value)
        Dim val3 As Decimal = CDec(GridView.Item(sc, er).Value)
        Dim val4 As Decimal = CDec(GridView.Item(ec, er).Value)
        Dim valx As Decimal
        Dim valy As Decimal
        Dim valn As Decimal
        For i = 0 To GridView.SelectedCells.Count - 1
            r = GridView.SelectedCells(i).RowIndex
            c = GridView.SelectedCells(i).ColumnIndex
            '４点の値はスキップ
            If r = sr And c = sc Then
                Continue For
            ElseIf r = sr And c = ec Then
                Continue For
            ElseIf r = er And c = sc Then
                Continue For
            ElseIf r = er And c = ec Then
                Continue For
            End If
            '左上、右上、左下、右下からの値
            If sc = ec Then
                valy = val1 : valx = val3
            Else
                ' valy interpolates along the top row and valx along the bottom row at column c;
                ' valn then interpolates between them by row. With top values 10 and 20 over
                ' columns 0 to 4, column 2 gets valy = 10/4 × 2 + 10 = 15.
                valy = (val2 - val1) / (ec - sc) * (c - sc) + val1
                valx = (val4 - val3) / (ec - sc) * (c - sc) + val3
            End If
            '左の値、右の端から
            If sr = er Then
                valn = valy
            Else
                valn = (valx - valy) / (er - sr) * (r - sr) + valy
            End If
            ' CInt rounds to the nearest integer, with ties to even, so the value keeps a fixed
            ' number of steps. With a factor of 10, 15.27 becomes 152.7, then 153, then 15.3.
            GridView.SelectedCells(i).Value = CInt(valn * Appsetting.MAP_POINTADJUST_COMPLEMENT(dataType)) / Appsetting.MAP_POINTADJUST_COMPLEMENT(dataType)
        Next
        '周期の表示更新
        Call calcAngleTime()
        refreshDisable = False
        cell_color_flag = True
    End Sub

#End Region

    '-----------------------------------------------------------------------------------
    '　機能：戻る　の為にデータをとっておく
    '　引数：None
    '　戻値：None
    '-----------------------------------------------------------------------------------
    Public Sub saveUndoBuffer()
        ' Stores row 0 into the current slot and advances tableUndoHistory. Starting at 0, an edit
        ' saves the pre-edit values in slot 0 and moves to 1. A later undo saves the post-edit
        ' values in slot 1 and restores slot 0. tableUndo needs at least ten slots per dataType
        ' column count.
        Dim i, v, j As Integer
        Dim tableData As DataGridViewUserControl = DataGridViewUserControl1

        '最後は上書きなので
        For i = 0 To Appsetting.SPDCOLUM(dataType) - 1
            tableUndo(tableUndoHistory)(i) = CDec(tableData(i, 0).Value)
        Next
        '回数が10回になっていれば最初のデータを消して繰り上げる
        If (tableUndoHistory + 1) > 9 Then
            For v = 0 To Appsetting.SPDCOLUM(dataType) - 1
                For j = 0 To 8
                    tableUndo(j)(v) = tableUndo(j + 1)(v)
                Next
            Next
        Else
            ' tableRedoHistory records the newest slot holding a pre-edit snapshot; redo is
            ' possible while tableUndoHistory does not exceed it.
            tableRedoHistory = tableUndoHistory
            tableUndoHistory += 1
        End If
        UndoUToolStripMenuItem.Enabled = True
        UndoToolStripMenuItem.Enabled = True
        ' A new edit discards any redo path.
        RedoRToolStripMenuItem.Enabled = False
        RedoToolStripMenuItem.Enabled = False
    End Sub

    '-----------------------------------------------------------------------------------
    '　機能：元に戻す
    '　引数：None
    '　戻値：None
    '-----------------------------------------------------------------------------------
    Private Sub UndoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UndoToolStripMenuItem.Click, UndoUToolStripMenuItem.Click, UndoToolStripButton.Click
        ' Requires tableUndoHistory of at least 1; the undo items are disabled when it reaches 0.
        Dim i As Integer
        Dim tableData As DataGridViewUserControl = DataGridViewUserControl1

        '最後の上書きして履歴を消す
        For i = 0 To Appsetting.SPDCOLUM(dataType) - 1
            ' Saving the current grid into the slot being left lets redo return to it.
            tableUndo(tableUndoHistory)(i) = CDec(tableData(i, 0).Value)
        Next
        tableUndoHistory -= 1
        refreshDisable = True
        For i = 0 To Appsetting.SPDCOLUM(dataType) - 1
            tableData(i, 0).Value = tableUndo(tableUndoHistory)(i)
        Next
        Call calcAngleTime()
        refreshDisable = False
        cell_color_flag = True
        ' Redo becomes available once the index is back at or below tableRedoHistory. In the trace
        ' above, undo to 0 with tableRedoHistory 0 enables redo.
        If tableUndoHistory <= tableRedoHistory Then
            RedoRToolStripMenuItem.Enabled = True
            RedoToolStripMenuItem.Enabled = True
        Else
            RedoRToolStripMenuItem.Enabled = False
            RedoToolStripMenuItem.Enabled = False
        End If
        If tableUndoHistory = 0 Then
            UndoUToolStripMenuItem.Enabled = False
            UndoToolStripMenuItem.Enabled = False
        End If
    End Sub

    '-----------------------------------------------------------------------------------
    '　機能：やり直し
    '　引数：None
    '　戻値：None
    '-----------------------------------------------------------------------------------
    Private Sub RedoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RedoToolStripMenuItem.Click, RedoRToolStripMenuItem.Click, RedoToolStripButton.Click
        ' Steps forward one slot and loads it into row 0; it relies on the redo items being
        ' disabled when no newer snapshot exists.
        Dim i As Integer
        Dim tableData As DataGridViewUserControl = DataGridViewUserControl1
        ' Unlike undo, redo clears saveFlag.
        saveFlag = False
        tableUndoHistory += 1
        refreshDisable = True
        For i = 0 To Appsetting.SPDCOLUM(dataType) - 1
            tableData(i, 0).Value = tableUndo(tableUndoHistory)(i)
        Next
        Call calcAngleTime()
        refreshDisable = False
        cell_color_flag = True
        ' Stepping past tableRedoHistory disables redo again. Stepping from 0 to 1 with
        ' tableRedoHistory 0 ends the redo path.
        If tableUndoHistory <= tableRedoHistory Then
            RedoRToolStripMenuItem.Enabled = True
            RedoToolStripMenuItem.Enabled = True
        Else
            RedoRToolStripMenuItem.Enabled = False
            RedoToolStripMenuItem.Enabled = False
        End If
        If tableUndoHistory > 0 Then
            UndoUToolStripMenuItem.Enabled = True
            UndoToolStripMenuItem.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Clearing the current cell after the form appears removes the initial cell highlight. It also
    ''' means a paste before any click takes the selection branch of the paste handler.
    ''' </summary>
    Private Sub TimingForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        'ボタン表示後色付け解除
        DataGridViewUserControl1.CurrentCell = Nothing
    End Sub
End Class
