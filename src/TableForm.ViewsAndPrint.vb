Partial Public Class TableForm
    Inherits System.Windows.Forms.Form

    ' Map values of the grid taken when the monitor is turned on; turning it off puts them back.
    Private monitor_map(,) As Object

    ''' <summary>
    ''' Fits the window to the whole grid. Unzoomed, the window stays within the place Form1 gives
    ''' this data type; zoomed, it may grow up to the MDI area.
    ''' </summary>
    Public Sub datagridresize()
        ' Measures the grid's full content size: the row header width plus every column width, and
        ' the column header height plus every row height, each with 2 pixels added.
        Dim grid As DataGridView = DataGridViewUserControl1
        Dim w As Integer = grid.RowHeadersWidth + 2
        Dim h As Integer = grid.ColumnHeadersHeight + 2
        For Each col As DataGridViewColumn In grid.Columns
            w += col.Width
        Next
        For Each row As DataGridViewRow In grid.Rows
            h += row.Height
        Next
        ' Converts content size to window size: the outer frame for width, and for height also the
        ' grid's top offset and the status strip below it.
        Dim frameW As Integer = Size.Width - ClientSize.Width
        Dim frameH As Integer = Size.Height - ClientSize.Height + grid.Top + StatusStrip1.Height
        ' The caps come from Form1's per-type tables, so each data type has its own largest
        ' window.
        Dim maxW As Integer = Form1.tableForm_w(dataType)
        Dim maxH As Integer = Form1.tableForm_h(dataType)
        ' When zoomed inside an MDI parent, each cap may grow to the MDI client area left to the
        ' right of and below this window. Math.Max keeps the per-type cap as the lower bound.
        If tableForm_zoom = True AndAlso MdiParent IsNot Nothing Then
            Dim area As Size = MdiParent.Controls.OfType(Of MdiClient)().First().ClientSize
            maxW = Math.Max(maxW, area.Width - Location.X)
            maxH = Math.Max(maxH, area.Height - Location.Y)
        End If
        ' The width is checked first, so a horizontal scrollbar's height is counted before the
        ' height check. For example, with 900 pixels needed against a cap of 800, the bar's height
        ' is added, and that may then push the height past its cap as well.
        If w + frameW > maxW Then h += SystemInformation.HorizontalScrollBarHeight
        If h + frameH > maxH Then w += SystemInformation.VerticalScrollBarWidth
        ' Each dimension ends at the smaller of the needed size and its cap.
        Size = New Size(Math.Min(w + frameW, maxW), Math.Min(h + frameH, maxH))
    End Sub

    Public Sub chartForm_PictureBox5_Refresh()
        ' While refreshDisable is set, as during bulk cell writes, repaints are skipped so the
        ' caller can refresh once at the end.
        If refreshDisable = True Then Exit Sub
        If frmMDIchart IsNot Nothing AndAlso frmMDIchart.IsDisposed = False Then
            frmMDIchart.PictureBox5.Invalidate()
        End If
    End Sub

    ' Opens a helper window as an MDI child of Form1 at its place when it is not open yet (or was
    ' closed), and brings the open one forward otherwise.
    Private Sub showHelper(Of T As Form)(ByRef frm As T, ByVal create As Func(Of T), ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer)
        ' frm is ByRef, so the caller's field keeps the live window. A window that was closed
        ' remains as a disposed reference and is replaced, not activated.
        If frm IsNot Nothing AndAlso Not frm.IsDisposed Then
            frm.Activate()
            Return
        End If
        frm = create()
        frm.MdiParent = Me.MdiParent
        ' Manual start position is needed for the Location set next to take effect on Show.
        frm.StartPosition = FormStartPosition.Manual
        frm.Location = New Point(x, y)
        frm.Size = New Size(w, h)
        frm.Icon = FormIcon(dataType)
        frm.Show()
    End Sub

    Private Sub GraphToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles GraphToolStripMenuItem.Click, GraphToolStripButton.Click
        showHelper(frmMDIchart, Function() New ChartForm(Me), chartForm_x, chartForm_y, chartForm_w, chartForm_h)
    End Sub
    Private Sub DwellToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DwellToolStripMenuItem.Click, DwellToolStripButton.Click
        showHelper(frmMDIdwell, Function() New dwellForm(Me), dwellForm_x, dwellForm_y, dwellForm_w, dwellForm_h)
    End Sub
    Private Sub Subform2ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Subform2ToolStripMenuItem.Click, Subform2ToolStripButton.Click
        showHelper(frmMDIsubform2, Function() New SubTable2Form(Me), subForm2_x, subForm2_y, subForm2_w, subForm2_h)
    End Sub
    Private Sub Subform3ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Subform3ToolStripMenuItem.Click, Subform3ToolStripButton.Click
        showHelper(frmMDIsubform3, Function() New SubTable3Form(Me), subForm3_x, subForm3_y, subForm3_w, subForm3_h)
    End Sub

    ' Zoom: zoom_size steps of 10% from the font size 10 the grid starts with.
    Private Sub zoomSet(ByVal size As Integer)
        ' Clamping to -4..10 keeps rate between 0.6 and 2.0. For example, zoom_size 3 gives rate
        ' 1.3: font 13, header height CInt(29.9) = 30, column width CInt(58.5) = 58 (CInt rounds
        ' halves to even), and row height CInt(27.3) = 27.
        zoom_size = Math.Max(-4, Math.Min(10, size))
        ' datagridresize reads this flag to let a zoomed window grow to the MDI area.
        tableForm_zoom = (zoom_size <> 0)
        Dim rate As Single = (10 + zoom_size) / 10.0!
        With DataGridViewUserControl1
            .DefaultCellStyle.Font = New Font("Calibri", 10.0! * rate)
            .RowHeadersDefaultCellStyle.Font = New Font("Calibri", 10.0! * rate)
            .ColumnHeadersDefaultCellStyle.Font = New Font("Calibri", 10.0! * rate, FontStyle.Bold)
            .ColumnHeadersHeight = CInt(23 * rate)
            .RowHeadersWidth = CInt(53 * rate)
            ' Every column and row is reset to its base size times rate, so any manual resizing is
            ' lost on each zoom step.
            For Each col As DataGridViewColumn In .Columns
                col.Width = CInt(45 * rate)
            Next
            For Each row As DataGridViewRow In .Rows
                row.Height = CInt(21 * rate)
            Next
        End With
        ' The window is refitted after the cell sizes change.
        datagridresize()
    End Sub
    Private Sub ZoomInToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ZoomInToolStripButton.Click
        ' At either limit, a further click reapplies the same clamped size.
        zoomSet(zoom_size + 1)
    End Sub
    Private Sub ZoomOutToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ZoomOutToolStripButton.Click
        zoomSet(zoom_size - 1)
    End Sub
    Private Sub FitToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FitToolStripButton.Click
        datagridresize()
    End Sub

    ''' <summary>
    ''' On: the averaging arrays are sized to the grid and cleared, the map values are kept aside
    ''' and the grid is read-only while Timer1_Tick shows averages in it. Off: the values return.
    ''' </summary>
    Private Sub MonitorToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MonitorToolStripButton.Click
        Dim grid As DataGridView = DataGridViewUserControl1
        Dim i, j As Integer
        If monitor_flag = False Then
            ' ReDim both resizes and clears the arrays: one slot per column by rows 0 to 20.
            ReDim monitor_total(SPDCOLUM(dataType) - 1, 20)
            ReDim monitor_count(SPDCOLUM(dataType) - 1, 20)
            ReDim monitor_map(SPDCOLUM(dataType) - 1, 20)
            ' Indexed (column, row), matching grid.Item, so the restore loop below writes each
            ' value back to the same cell.
            For i = 0 To SPDCOLUM(dataType) - 1
                For j = 0 To 20
                    monitor_map(i, j) = grid.Item(i, j).Value
                Next
            Next
            ' Both labels are created on the first use only and then reused. Their sizes are reset
            ' to zero width or zero height when the monitor turns off.
            If label1 Is Nothing Then
                label1 = New Label With {.Size = New Size(0, 1)}
                label2 = New Label With {.Size = New Size(1, 0)}
                Controls.Add(label1)
                Controls.Add(label2)
            End If
            label1.BringToFront()
            label2.BringToFront()
            ' The flag is set only after the map values have been copied aside.
            monitor_flag = True
        Else
            monitor_flag = False
            ' While the values are restored, refreshDisable makes chartForm_PictureBox5_Refresh do
            ' nothing. The chart is refreshed once, after the flag is cleared again.
            refreshDisable = True
            For i = 0 To SPDCOLUM(dataType) - 1
                For j = 0 To 20
                    grid.Item(i, j).Value = monitor_map(i, j)
                Next
            Next
            refreshDisable = False
            label1.Size = New Size(0, 1)
            label2.Size = New Size(1, 0)
            cell_color_flag = True
            chartForm_PictureBox5_Refresh()
        End If
        ' Both branches end here: label visibility, read-only state and the button's check all
        ' follow monitor_flag.
        label1.Visible = monitor_flag
        label2.Visible = monitor_flag
        grid.ReadOnly = monitor_flag
        MonitorToolStripButton.Checked = monitor_flag
    End Sub

    ' A cell's text for output: numbers in the type's format, monitor text on one line.
    Private Function cellText(ByVal v As Object) As String
        ' Strings have their line feeds replaced, so one value cannot break a CSV line or a
        ' printed cell.
        If TypeOf v Is String Then Return CStr(v).Replace(vbLf, " ")
        ' Any other value is read as Decimal and formatted with the data type's format string.
        Return CDec(v).ToString(cellFormat(dataType))
    End Function

    ''' <summary>
    ''' Prints the map grid with its title, file name and dates, scaled into the page margins.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim g As Graphics = e.Graphics
        Dim area As Rectangle = e.MarginBounds
        Dim grid As DataGridView = DataGridViewUserControl1
        Dim cols As Integer = SPDCOLUM(dataType)
        Dim name As String = If(filename = "", MAP_NAME(dataType) & My.Resources.newmapname, filename)
        ' Sizes are in world units and scale with the margin height. For example, a height of 1000
        ' gives a title size of 25 and text about 16.7.
        Dim titleFont As New Font("Calibri", area.Height / 40.0!, FontStyle.Bold, GraphicsUnit.World)
        Dim textFont As New Font("Calibri", area.Height / 60.0!, FontStyle.Regular, GraphicsUnit.World)
        g.DrawString(MAP_NAME(dataType) & "- " & name, titleFont, Brushes.Black, area.X, area.Y)
        Dim y As Single = area.Y + titleFont.GetHeight(g)
        g.DrawString("Type: " & typestring & "    Write date: " & writedate & "    Save date: " & savedate, textFont, Brushes.Black, area.X, y)
        y += textFont.GetHeight(g) * 1.5!
        ' The width is split into cols + 1.2 cell widths, and the row header takes the extra 1.2.
        ' For example, 16 columns over 800 units gives cw ≈ 46.5 and a header 55.8 wide.
        Dim cw As Single = area.Width / (cols + 1.2!)
        ' 22 rows fit below y: the header row plus rows 0 to 20. Cells are never taller than 0.6
        ' of their width.
        Dim ch As Single = Math.Min((area.Bottom - y) / 22, cw * 0.6!)
        ' The cell font is the smaller of 55% of the cell height and a third and a half of the
        ' cell width.
        Dim cellFont As New Font("Calibri", Math.Min(ch * 0.55!, cw / 3.5!), FontStyle.Regular, GraphicsUnit.World)
        Dim right As New StringFormat With {.Alignment = StringAlignment.Far, .LineAlignment = StringAlignment.Center}
        ' Index -1 is the header row or the header column. Data column i starts (i + 1.2) cell
        ' widths from the left edge, and row j sits (j + 1) rows below y.
        For j As Integer = -1 To 20
            For i As Integer = -1 To cols - 1
                Dim r As New RectangleF(area.X + If(i < 0, 0, (i + 1.2!) * cw), y + (j + 1) * ch, If(i < 0, 1.2! * cw, cw), ch)
                Dim text As String
                If j < 0 Then
                    text = If(i < 0, CStr(grid.TopLeftHeaderCell.Value), grid.Columns(i).HeaderText)
                    g.FillRectangle(New SolidBrush(HeaderColor(dataType)), r)
                ElseIf i < 0 Then
                    text = CStr(grid.Rows(j).HeaderCell.Value)
                    g.FillRectangle(New SolidBrush(HeaderColor(dataType)), r)
                Else
                    text = cellText(grid.Item(i, j).Value)
                    ' Data cells take the fill color from igtocolorWithArea at the current
                    ' saturation; headers use the type's header color.
                    g.FillRectangle(New SolidBrush(igtocolorWithArea(i, j, tableColor_saturation, dataType)), r)
                End If
                g.DrawRectangle(Pens.Gray, r.X, r.Y, r.Width, r.Height)
                g.DrawString(text, cellFont, Brushes.Black, r, right)
            Next
        Next
        ' The whole table fits on one page.
        e.HasMorePages = False
    End Sub

    Private Sub PrintPToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PrintPToolStripMenuItem.Click
        Dim dlg As New PrintDialog With {.Document = pd, .UseEXDialog = True}
        ' The document prints only when the dialog returns OK; the dialog is disposed either way.
        If dlg.ShowDialog() = DialogResult.OK Then pd.Print()
        dlg.Dispose()
    End Sub
    Private Sub PreviewVToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PreviewVToolStripMenuItem.Click
        PageSettingForm.Preview(Text, pd, AddressOf pd_PrintPage)
    End Sub
    Private Sub PageSettingUToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PageSettingUToolStripMenuItem.Click
        PageSettingForm.EditPageSetting(pd)
    End Sub

    Private Sub ExportCSVToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExportCSVToolStripMenuItem.Click
        Dim dlg As New SaveFileDialog With {.Filter = "CSV (*.csv)|*.csv", .DefaultExt = "csv"}
        ' The suggested file name is the current file name without its extension, or the trimmed
        ' type name for a map not yet saved.
        dlg.FileName = System.IO.Path.GetFileNameWithoutExtension(If(filename = "", MAP_NAME(dataType).Trim(), filename)) & ".csv"
        If dlg.ShowDialog() = DialogResult.OK Then ExportCSV(dlg.FileName)
        dlg.Dispose()
    End Sub

    ''' <summary>Writes the grid to path: the rpm header line, then one line per throttle row.</summary>
    Public Sub ExportCSV(ByVal path As String)
        Dim grid As DataGridView = DataGridViewUserControl1
        Dim sb As New System.Text.StringBuilder
        ' The first line holds the top-left header text, then each column header, separated by
        ' commas.
        sb.Append(CStr(grid.TopLeftHeaderCell.Value))
        For i As Integer = 0 To SPDCOLUM(dataType) - 1
            sb.Append(",").Append(grid.Columns(i).HeaderText)
        Next
        sb.AppendLine()
        For j As Integer = 0 To 20
            sb.Append(CStr(grid.Rows(j).HeaderCell.Value).Trim())
            For i As Integer = 0 To SPDCOLUM(dataType) - 1
                sb.Append(",").Append(cellText(grid.Item(i, j).Value))
            Next
            sb.AppendLine()
        Next
        ' WriteAllText replaces any existing file at path.
        System.IO.File.WriteAllText(path, sb.ToString())
    End Sub

    Private Sub InfoToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles InfoToolStripButton.Click
        PropertyForm.ShowInfo(Me)
    End Sub
    Private Sub PropertyPToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PropertyPToolStripMenuItem.Click
        ' The title is refreshed only when the properties dialog returns True.
        If PropertyForm.EditProperties(Me) Then Call formTitleSet()
    End Sub
End Class
