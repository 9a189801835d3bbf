' Edits the numeric table grid DataGridViewUserControl1 by pasting tab-separated clipboard text,
' scaling, stepping up or down, or setting one typed value for the selected cells. Each edit takes
' an undo snapshot with saveUndoBuffer, raises the shared refreshDisable flag while it writes
' cells and lowers it afterwards, then calls chartForm_PictureBox5_Refresh once unless it aborted.
' Parsed, scaled and stepped numbers are clamped to ModelSetting.VALUE_MIN/VALUE_MAX for the
' current dataType, while ValueSet rejects out-of-range input instead. Each written cell gets a
' recomputed back colour. The step handlers and ValueSet skip cells for which idleArea is true,
' and they set saveFlag to False and cell_color_flag to True.
Partial Public Class TableForm
    Inherits Form

    'flag for refresh enable/disable

    ''' <summary>
    ''' スプレッドシートからデータセルへの貼り付け
    ''' </summary>
    Private Sub PasteVToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PastePToolStripMenuItem.Click, PasteToolStripMenuItem.Click, PasteToolStripMenuItem2.Click, PasteToolStripMenuItem3.Click, PasteToolStripButton.Click
        ' i and j are untyped Object counters; throughout, i indexes grid columns and j rows,
        ' because grid.Item takes the column first and the row second.
        Dim i, j As Object
        Dim setdata As Decimal 'Decimal型取得実体
        Dim grid As DataGridView = DataGridViewUserControl1
        ' Indexed by row 0 to 20: True marks a row whose every column is selected, used when one
        ' pasted line is broadcast to rows.
        Dim selectedColumn(20) As Boolean
        ' Indexed by column: True marks a column whose 21 rows are all selected, used when one
        ' pasted column is broadcast.
        Dim selectedLine(Appsetting.SPDCOLUM(dataType)) As Boolean

        Dim SelectColumnCount As Integer = 0
        Dim SelectLineCount As Integer = 0

        Dim pasteStringTmp As String 'まず中継地点に
        Dim pasteString() As String '行の切り出し
        pasteStringTmp = Clipboard.GetText() '一回回収
        If String.IsNullOrEmpty(pasteStringTmp) Then Exit Sub '空なら中断

        '改行コードをLFに統一してから末尾の改行を取り除く
        pasteStringTmp = pasteStringTmp.Replace(vbCrLf, vbLf)
        pasteStringTmp = pasteStringTmp.Replace(vbCr, vbLf)
        ' Spreadsheet copies end with a line break; without the trim, one copied row of N cells
        ' would split into two lines and N+1 cells, and the single-row broadcast below would not
        ' be chosen.
        pasteStringTmp = pasteStringTmp.TrimEnd(vbLf)
        pasteString = pasteStringTmp.Split(vbLf) '行の切り出し

        ' The undo snapshot is taken before any validation, so it is stored even when a message
        ' below aborts the paste.
        saveUndoBuffer()

        ' Taken whenever any cell is selected; the Else branch runs only when nothing is selected
        ' but a current cell exists.
        If grid.SelectedCells.Count >= 1 Or grid.CurrentCell Is Nothing Then

            'Multi-select paste
            If grid.SelectedCells.Count = 0 Then
                MessageBox.Show(My.Resources.paste_notselect, My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            '貼り付け開始セルのインデックス
            Dim ColumnIndexStart As Integer = -1
            Dim LineIndexStart As Integer = 0

            '選択されている最初のセルを探す
            For j = 0 To 20
                For i = 0 To Appsetting.SPDCOLUM(dataType) - 1
                    If grid.Item(i, j).selected Then
                        ColumnIndexStart = i
                        LineIndexStart = j
                        Exit For
                    End If
                Next
                If ColumnIndexStart >= 0 Then Exit For
            Next

            '貼り付けデータの行数・列数・個数を数え、値をチェックする
            Dim LineCount As Integer = 0
            Dim ColumnCount As Integer = 0
            Dim CellCount As Integer = 0

            For Each data1 As String In pasteString

                Dim dataSPD() As String = data1.Split(vbTab)
                ColumnCount = 0
                For Each SPDvalue As String In dataSPD
                    CellCount += 1

                    ' Empty fields pass; in the write pass they leave the target cell unchanged
                    ' but still advance the column position.
                    If SPDvalue <> "" Then
                        ' Parsed in the current culture with sign, exponent, thousands separators
                        ' and surrounding blanks allowed, so for example 1e3 reads as 1000.
                        If Decimal.TryParse(SPDvalue, System.Globalization.NumberStyles.AllowDecimalPoint Or _
                System.Globalization.NumberStyles.AllowLeadingSign Or _
                System.Globalization.NumberStyles.AllowLeadingWhite Or _
                System.Globalization.NumberStyles.AllowTrailingWhite Or _
                System.Globalization.NumberStyles.AllowThousands Or _
                System.Globalization.NumberStyles.AllowExponent, Nothing, setdata) Then
                        Else
                            'data has error 不正な値が存在
                            MessageBox.Show(My.Resources.paste_invaliddata + "(" + SPDvalue + ")", My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Sub
                        End If
                    End If

                    ColumnCount += 1
                Next

                LineCount += 1

            Next

            ' Exactly one line whose field count equals the column count is a whole row, written
            ' into every fully selected row; with rows 2 and 7 fully selected, both receive the
            ' same values.
            If CellCount = Appsetting.SPDCOLUM(dataType) And LineCount = 1 Then '1行分のデータを選択行へ貼り付け
                For j = 0 To 20
                    Dim flagLine As Integer = 0
                    For i = 0 To Appsetting.SPDCOLUM(dataType) - 1
                        If grid.Item(i, j).selected Then
                            flagLine += 1
                        End If
                    Next
                    'ここで選択チェック
                    If flagLine = Appsetting.SPDCOLUM(dataType) Then
                        selectedColumn(j) = True
                        SelectColumnCount += 1
                    Else
                        selectedColumn(j) = False
                    End If

                Next

                ' A full row was pasted but no row is fully selected, so nothing is written.
                If SelectColumnCount = 0 Then
                    '選択ラインがない場合
                    MessageBox.Show(My.Resources.paste_notline, My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If

            ElseIf CellCount = 21 And ColumnCount = 1 Then '1列分のデータを選択列へ貼り付け
                For i = 0 To Appsetting.SPDCOLUM(dataType) - 1
                    Dim flagLine As Integer = 0
                    For j = 0 To 20
                        If grid.Item(i, j).selected Then
                            flagLine += 1
                        End If
                    Next
                    'ここで選択チェック
                    If flagLine = 21 Then
                        selectedLine(i) = True

                        SelectLineCount += 1 'こちらは選択値が増えるたびにカウント
                    Else
                        selectedLine(i) = False
                    End If
                Next

                If SelectLineCount = 0 Then
                    '選択ラインがない場合
                    MessageBox.Show(My.Resources.paste_notcolum, My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If

            End If

            ' LineCount is reused as the current line offset during the write pass.
            LineCount = 0
            refreshDisable = True

            For Each spdline As String In pasteString 'spread line

                Dim dataSPD() As String = spdline.Split(vbTab)

                ColumnCount = 0

                For Each SPDvalue As String In dataSPD

                    If SPDvalue <> "" Then
                        If Decimal.TryParse(SPDvalue, System.Globalization.NumberStyles.AllowDecimalPoint Or _
System.Globalization.NumberStyles.AllowLeadingSign Or _
System.Globalization.NumberStyles.AllowLeadingWhite Or _
System.Globalization.NumberStyles.AllowTrailingWhite Or _
System.Globalization.NumberStyles.AllowThousands Or _
System.Globalization.NumberStyles.AllowExponent, Nothing, setdata) Then

                            ' Clamp into the data type's range; with a maximum of 100, a pasted
                            ' 250 is stored as 100.
                            If setdata < ModelSetting.VALUE_MIN(dataType) Then
                                setdata = ModelSetting.VALUE_MIN(dataType)
                            End If
                            If setdata > ModelSetting.VALUE_MAX(dataType) Then
                                setdata = ModelSetting.VALUE_MAX(dataType)
                            End If

                            ' Row broadcast: the field index is the column, and the same value
                            ' goes to each marked row.
                            If SelectColumnCount > 0 Then '選択行すべてに書き込み
                                For j = 0 To 20
                                    If selectedColumn(j) Then
                                        grid.Item(ColumnCount, j).Value = setdata
                                        grid.Item(ColumnCount, j).Style.BackColor = igtocolorWithArea(ColumnCount, j, Appsetting.tableColor_saturation, dataType)
                                    End If
                                Next
                            ElseIf SelectLineCount > 0 Then '選択列すべてに書き込み
                                ' Column broadcast: LineCount is the row, and the value goes to
                                ' each marked column.
                                For i = 0 To Appsetting.SPDCOLUM(dataType) - 1
                                    If selectedLine(i) Then
                                        grid.Item(i, LineCount).value = setdata
                                        grid.Item(i, LineCount).style.backcolor = igtocolorWithArea(i, LineCount, Appsetting.tableColor_saturation, dataType)
                                    End If
                                Next
                            ElseIf ColumnIndexStart + ColumnCount <= Appsetting.SPDCOLUM(dataType) - 1 And LineIndexStart + LineCount <= 20 Then
                                '開始セルからの貼り付け(範囲内のみ)
                                grid.Item(ColumnIndexStart + ColumnCount, LineIndexStart + LineCount).Value = setdata
                                ' Block mode writes relative to the anchor, and a field landing
                                ' past the last column or beyond row 20 is dropped; a 3x3 paste
                                ' anchored at row 19 writes only rows 19 and 20.
                                grid.Item(ColumnIndexStart + ColumnCount, LineIndexStart + LineCount).Style.BackColor = igtocolorWithArea(ColumnIndexStart + ColumnCount, LineIndexStart + LineCount, Appsetting.tableColor_saturation, dataType)
                            End If

                        End If

                    End If

                    ColumnCount += 1

                Next

                LineCount += 1

            Next

            refreshDisable = False

        Else 'アクティブセル選択の場合(単一選択貼り付け動作)

            ' Each pasted line replaces a whole grid row, starting at the current cell's row
            ' whatever its column.
            Dim LineIndexStart As Integer = grid.CurrentCell.RowIndex 'この段階で スタートラインを求める

            For Each data1 As String In pasteString

                Dim dataSPD() As String = data1.Split(vbTab)

                ' Every line must have exactly as many fields as the grid has columns; rows
                ' written for earlier lines stay written when a later line is rejected.
                If dataSPD.Length <> grid.ColumnCount Then
                    MessageBox.Show(My.Resources.paste_notcolum, My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If

                Dim dataGridRow As DataGridViewRow = grid.Rows(LineIndexStart)

                '先頭の値が不正なら中断
                If Decimal.TryParse(dataSPD(0), System.Globalization.NumberStyles.AllowDecimalPoint Or _
                System.Globalization.NumberStyles.AllowLeadingSign Or _
                System.Globalization.NumberStyles.AllowLeadingWhite Or _
                System.Globalization.NumberStyles.AllowTrailingWhite Or _
                System.Globalization.NumberStyles.AllowThousands Or _
                System.Globalization.NumberStyles.AllowExponent, Nothing, setdata) Then

                Else

                    MessageBox.Show(My.Resources.paste_invaliddata, My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub

                End If

                ' Raised only after the line's checks pass and lowered once its row is written, so
                ' an abort on a later line leaves it False.
                refreshDisable = True

                Dim ColumnCount As Integer = 0 'Cell用
                For ColumnCount = 0 To dataGridRow.Cells.Count - 1

                    If Decimal.TryParse(dataSPD(ColumnCount), System.Globalization.NumberStyles.AllowDecimalPoint Or _
                System.Globalization.NumberStyles.AllowLeadingSign Or _
                System.Globalization.NumberStyles.AllowLeadingWhite Or _
                System.Globalization.NumberStyles.AllowTrailingWhite Or _
                System.Globalization.NumberStyles.AllowThousands Or _
                System.Globalization.NumberStyles.AllowExponent, Nothing, setdata) Then

                        '値は正しい
                        If setdata < ModelSetting.VALUE_MIN(dataType) Then
                            setdata = ModelSetting.VALUE_MIN(dataType)
                        End If
                        If setdata > ModelSetting.VALUE_MAX(dataType) Then
                            setdata = ModelSetting.VALUE_MAX(dataType)
                        End If

                    Else

                        ' Nothing assigned to a Decimal is 0, so an empty or unparsable field is
                        ' stored as 0 without clamping.
                        setdata = Nothing

                    End If

                    'セルへの書き込み
                    dataGridRow.Cells(ColumnCount).Value = setdata

                    ' This colour comes from the value through Appsetting.igtocolor, not from the
                    ' cell position as in the other writes.
                    dataGridRow.Cells(ColumnCount).Style.BackColor = Appsetting.igtocolor(setdata, Appsetting.tableColor_saturation, dataType)

                Next

                refreshDisable = False

                ' Lines beyond the grid's last row are ignored.
                LineIndexStart += 1

                If LineIndexStart >= grid.RowCount Then

                    Exit For

                End If

            Next

        End If

        ' One chart refresh after all writes; every Exit Sub path above returns before reaching
        ' it.
        chartForm_PictureBox5_Refresh()

    End Sub



    'VALUE MAXを超えない範囲で指定数値*1～5
    Private Sub sub倍率変更_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' DirectCast throws if the sender is not a ToolStripMenuItem; its caption supplies the
        ' factor.
        Dim menu As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        magnifications(menu)
    End Sub

    Public Sub magnifications(ByVal menu As ToolStripMenuItem)

        'サブメニュー用
        Dim grid As DataGridView = DataGridViewUserControl1
        Dim multi_count '選択範囲の数を一時的に記録する用

        Dim VALUE_MINvalue As Decimal = ModelSetting.VALUE_MIN(dataType)
        Dim VALUE_MAXvalue As Decimal = ModelSetting.VALUE_MAX(dataType)

        saveFlag = False
        saveUndoBuffer()

        refreshDisable = True

        ' The factor is the caption minus its first character. Each product is snapped to steps of
        ' 1/MAP_POINTADJUST_COMPLEMENT: with value 10.3, factor 1.5 and a complement of 10, 15.45
        ' becomes CInt(154.5) = 154 by banker's rounding, stored as 15.4.
        For multi_count = 0 To grid.SelectedCells.Count - 1

            ' Cells for which idleArea is true for this column, row and data type keep their value
            ' and colour.
            If idleArea(grid.SelectedCells(multi_count).ColumnIndex, grid.SelectedCells(multi_count).RowIndex, dataType) Then Continue For

            'セルへの書き込み
            grid.SelectedCells(multi_count).Value = CInt((grid.SelectedCells(multi_count).Value * Convert.ToDecimal(menu.Text.Remove(0, 1))) * Appsetting.MAP_POINTADJUST_COMPLEMENT(dataType)) / Appsetting.MAP_POINTADJUST_COMPLEMENT(dataType)
            'セルカラーは計算後,調節後に設定
            If grid.SelectedCells(multi_count).Value > VALUE_MAXvalue Then
                grid.SelectedCells(multi_count).Value = VALUE_MAXvalue
            End If
            If grid.SelectedCells(multi_count).Value < VALUE_MINvalue Then
                grid.SelectedCells(multi_count).Value = VALUE_MINvalue
            End If

            ' Colour is set only once the final value is known.
            grid.SelectedCells(multi_count).Style.BackColor = igtocolorWithArea(grid.SelectedCells(multi_count).ColumnIndex, grid.SelectedCells(multi_count).RowIndex, Appsetting.tableColor_saturation, dataType)
        Next

        refreshDisable = False

        ' cell_color_flag is raised after the loop, then the chart is refreshed once.
        cell_color_flag = True
        chartForm_PictureBox5_Refresh()
    End Sub

    'VALUE MAXを超えない範囲で選択数値増加
    Private Sub sub増_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim menu As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        increase(menu)
    End Sub

    ''' <summary>
    ''' Adds the caption's number after its first character to each selected non-idle cell, with no
    ''' rounding step; 99.8 plus 0.5 with a maximum of 100 is stored as 100.
    ''' </summary>
    Public Sub increase(ByVal menu As ToolStripMenuItem)
        saveFlag = False
        saveUndoBuffer()

        'サブメニュー用
        Dim grid As DataGridView = DataGridViewUserControl1

        Dim multi_count '選択範囲の数を一時的に記録する用

        Dim VALUE_MINvalue As Decimal = ModelSetting.VALUE_MIN(dataType)
        Dim VALUE_MAXvalue As Decimal = ModelSetting.VALUE_MAX(dataType)

        refreshDisable = True

        For multi_count = 0 To grid.SelectedCells.Count - 1
            If idleArea(grid.SelectedCells(multi_count).ColumnIndex, grid.SelectedCells(multi_count).RowIndex, dataType) Then Continue For

            'セルへの書き込み
            grid.SelectedCells(multi_count).Value = grid.SelectedCells(multi_count).Value + Convert.ToDecimal(menu.Text.Remove(0, 1))

            If grid.SelectedCells(multi_count).Value > VALUE_MAXvalue Then
                grid.SelectedCells(multi_count).Value = VALUE_MAXvalue
            End If
            If grid.SelectedCells(multi_count).Value < VALUE_MINvalue Then
                grid.SelectedCells(multi_count).Value = VALUE_MINvalue
            End If

            grid.SelectedCells(multi_count).Style.BackColor = igtocolorWithArea(grid.SelectedCells(multi_count).ColumnIndex, grid.SelectedCells(multi_count).RowIndex, Appsetting.tableColor_saturation, dataType)
        Next


        refreshDisable = False

        cell_color_flag = True
        chartForm_PictureBox5_Refresh()
    End Sub

    'VALUE MINを下回らない範囲で選択数値減少
    Private Sub sub減_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim menu As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        decrease(menu)
    End Sub

    Public Sub decrease(ByVal menu As ToolStripMenuItem)

        'サブメニュー用
        Dim grid As DataGridView = DataGridViewUserControl1
        Dim multi_count '選択範囲の数を一時的に記録する用

        Dim VALUE_MINvalue As Decimal = ModelSetting.VALUE_MIN(dataType)
        Dim VALUE_MAXvalue As Decimal = ModelSetting.VALUE_MAX(dataType)

        saveFlag = False
        saveUndoBuffer()

        refreshDisable = True

        For multi_count = 0 To grid.SelectedCells.Count - 1
            If idleArea(grid.SelectedCells(multi_count).ColumnIndex, grid.SelectedCells(multi_count).RowIndex, dataType) Then Continue For

            'セルへの書き込み
            grid.SelectedCells(multi_count).Value = grid.SelectedCells(multi_count).Value - Convert.ToDecimal(menu.Text.Remove(0, 1))

            ' A colour is assigned from the unclamped result here and reassigned after clamping
            ' below, so the final colour matches the stored value.
            grid.SelectedCells(multi_count).Style.BackColor = igtocolorWithArea(grid.SelectedCells(multi_count).ColumnIndex, grid.SelectedCells(multi_count).RowIndex, Appsetting.tableColor_saturation, dataType)

            If grid.SelectedCells(multi_count).Value > VALUE_MAXvalue Then
                grid.SelectedCells(multi_count).Value = VALUE_MAXvalue
            End If
            ' 0.3 minus a step of 1 with a minimum of 0 is stored as 0.
            If grid.SelectedCells(multi_count).Value < VALUE_MINvalue Then
                grid.SelectedCells(multi_count).Value = VALUE_MINvalue
            End If

            grid.SelectedCells(multi_count).Style.BackColor = igtocolorWithArea(grid.SelectedCells(multi_count).ColumnIndex, grid.SelectedCells(multi_count).RowIndex, Appsetting.tableColor_saturation, dataType)

        Next


        refreshDisable = False

        cell_color_flag = True
        chartForm_PictureBox5_Refresh()
    End Sub

    ''' <summary>
    ''' Parses valtext with default number styles; an in-range number goes to every selected
    ''' non-idle cell and True is returned. Out-of-range input shows a message and returns False,
    ''' while text that does not parse writes nothing, shows nothing and still returns True.
    ''' </summary>
    Public Function ValueSet(ByVal valtext As String) As Boolean
        Dim grid As DataGridView = DataGridViewUserControl1
        Dim multi_count '一時的に範囲数を記録する

        Dim VALUE_MINvalue As Decimal = ModelSetting.VALUE_MIN(dataType)
        Dim VALUE_MAXvalue As Decimal = ModelSetting.VALUE_MAX(dataType)

        Dim num As Decimal
        If Decimal.TryParse(valtext, num) Then '数値チェック
            '範囲内外チェック
            If num <= VALUE_MAXvalue Then '範囲内
                If num >= VALUE_MINvalue Then
                Else
                    MessageBox.Show(My.Resources.setting_value_under, My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If
            Else
                MessageBox.Show(My.Resources.setting_value_over, My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If

            saveFlag = False
            ' The undo snapshot is taken only after validation passes, unlike in the paste
            ' handler.
            saveUndoBuffer()

            refreshDisable = True

            'セルへの書き込み
            For multi_count = 0 To grid.SelectedCells.Count - 1
                If idleArea(grid.SelectedCells(multi_count).ColumnIndex, grid.SelectedCells(multi_count).RowIndex, dataType) Then Continue For
                ' The same parsed number goes to each cell, with no rounding to the adjustment
                ' step.
                grid.SelectedCells(multi_count).Value = num
                grid.SelectedCells(multi_count).Style.BackColor = igtocolorWithArea(grid.SelectedCells(multi_count).ColumnIndex, grid.SelectedCells(multi_count).RowIndex, Appsetting.tableColor_saturation, dataType)
            Next

            refreshDisable = False

            cell_color_flag = True
            chartForm_PictureBox5_Refresh()
        End If

        Return True
    End Function

End Class
