Imports System.Reflection

''' <summary>
''' Checks the windows and outputs that go with a map (chart, sub-tables, zoom, monitor, printing,
''' CSV export and the property dialog) on TableForms built directly rather than through Form1.
''' </summary>
Public Class TableViewsTests
    ' Opens a map window the way Form1.tableForm_Create does; cell (i, j) holds i / 2 + j / 10.
    Private Function Open(ByVal dtype As Integer) As TableForm
        Dim cols As Integer = Appsetting.SPDCOLUM(dtype)
        ' The row bound 21 leaves a spare row; only rows 0 to 20 are filled, so row 0 runs 0.0,
        ' 0.5, 1.0 across the columns.
        Dim map(cols, 21) As Decimal
        For i As Integer = 0 To cols - 1
            For j As Integer = 0 To 20
                map(i, j) = i / 2D + j / 10D
            Next
        Next
        ' All fields are assigned before Show, so loading sees a complete map; DoEvents then lets
        ' loading open the companion windows.
        Dim f As New TableForm()
        f.MdiParent = App()
        f.maindata = map
        f.subdata = New Decimal(Appsetting.SUBFORM_COLUM(dtype)) {}
        f.subdata2 = New Decimal(Appsetting.SUBFORM2_COLUM(dtype)) {}
        f.subdata3 = New Decimal(Appsetting.SUBFORM3_COLUM(dtype)) {}
        f.dataType = dtype
        f.typestring = Appsetting.DATATYPE_CONST(dtype)
        f.filename = "views.map" : f.fullpathname = "/tmp/views.map"
        f.writedate = "2026/01/02" : f.savedate = "2026/01/03"
        f.version = "V1" : f.model = "M1" : f.comment = "C1"
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    Private Function Children(Of T As Form)() As List(Of T)
        ' Disposed children are excluded, so windows already closed do not count.
        Return App().MdiChildren.OfType(Of T)().Where(Function(c) Not c.IsDisposed).ToList()
    End Function

    <Fact>
    Public Sub ChartAndSubTablesOpenAtLoadAndCloseWithTheMap()
        ' Type 2 gets a dwell table and type 1 a third sub-table; both types get one SubTable2Form
        ' and a chart placed at chartForm_x, chartForm_y.
        For Each dtype As Integer In {1, 2}
            Dim f As TableForm = Open(dtype)
            Try
                Dim chart As ChartForm = Children(Of ChartForm)().Single()
                Assert.Equal(New Point(f.chartForm_x, f.chartForm_y), chart.Location)
                Assert.Equal(If(dtype = 2, 1, 0), Children(Of dwellForm)().Count)
                Assert.Equal(1, Children(Of SubTable2Form)().Count)
                Assert.Equal(If(dtype = 1, 1, 0), Children(Of SubTable3Form)().Count)
                chart.Close()
                ' After the chart is closed, two clicks on the graph item still leave exactly one
                ' chart open.
                f.GraphToolStripMenuItem.PerformClick()
                f.GraphToolStripMenuItem.PerformClick()
                chart = Children(Of ChartForm)().Single()
                ' Row 0 (100%) drawn in red over the plot.
                Using bmp As New Bitmap(360, 260)
                    Using g As Graphics = Graphics.FromImage(bmp)
                        chart.DrawChart(g, New Rectangle(0, 0, 360, 260))
                    End Using
                    Assert.True(Enumerable.Range(41, 300).Any(Function(x) Enumerable.Range(17, 200).Any(Function(y) bmp.GetPixel(x, y).R > 200 AndAlso bmp.GetPixel(x, y).B < 60)))
                End Using
            Finally
                f.Close()
            End Try
            ' Closing the map must close its chart and sub-tables too.
            Application.DoEvents()
            Assert.Empty(Children(Of ChartForm)())
            Assert.Empty(Children(Of SubTable2Form)())
        Next
    End Sub

    <Fact>
    Public Sub SubTableEditReachesTheArrayWithinItsLimits()
        Dim f As TableForm = Open(2)
        Try
            Dim grid As DataGridView = Children(Of dwellForm)().Single().DataGridView1
            Dim edit = Sub(col As Integer, text As String)
                           grid.CurrentCell = grid.Item(col, 0)
                           grid.BeginEdit(True)
                           grid.EditingControl.Text = text
                           grid.EndEdit()
                       End Sub
            ' Column 3 of the dwell grid edits subdata(3) directly, and an accepted edit leaves
            ' saveFlag False.
            edit(3, "2.5")
            Assert.Equal(2.5D, CDec(f.subdata(3)))
            Assert.False(f.saveFlag)
            ' 10.5 is refused with setting_value_over; CancelEdit discards it, so subdata(4) stays
            ' 0, and the joined messages become the failure text if the check fails.
            Dim seen = Answering(Sub() edit(4, "10.5"))
            Assert.True(seen.Any(Function(s) s.Contains(SemiFull_DATA_Editer_MONKEY125_JB02_PRO.My.Resources.setting_value_over)), String.Join("|", seen))
            grid.CancelEdit()
            Assert.Equal(0D, CDec(f.subdata(4)))
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ZoomInThenOutReturnsTheSizes()
        Dim f As TableForm = Open(0)
        Try
            Dim grid As DataGridView = f.DataGridViewUserControl1
            ' Column width, row height and form size are recorded so the test can check that
            ' zooming in and then out restores each one exactly.
            Dim before = {grid.Columns(0).Width, grid.Rows(0).Height, f.Width, f.Height}
            f.ZoomInToolStripButton.PerformClick()
            Assert.True(grid.Columns(0).Width > before(0) AndAlso grid.Rows(0).Height > before(1))
            Assert.True(f.Width > before(2))
            f.ZoomOutToolStripButton.PerformClick()
            Assert.Equal(before, {grid.Columns(0).Width, grid.Rows(0).Height, f.Width, f.Height})
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub MonitorOnSizesTheArraysAndOffBringsTheMapBack()
        Dim f As TableForm = Open(1)
        Try
            f.MonitorToolStripButton.PerformClick()
            ' The monitor arrays are private, so reflection reads them; for map type 1 both must
            ' have upper bounds 32 and 20.
            Dim count = DirectCast(GetType(TableForm).GetField("monitor_count", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f), ULong(,))
            Dim total = DirectCast(GetType(TableForm).GetField("monitor_total", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f), Decimal(,))
            Assert.Equal({32, 20, 32, 20}, {count.GetUpperBound(0), count.GetUpperBound(1), total.GetUpperBound(0), total.GetUpperBound(1)})
            ' A value, a line feed and a bracketed count are put in the cell; turning the monitor
            ' off must restore the map value 2 / 2 + 0.3 = 1.3 and make the grid editable again.
            f.DataGridViewUserControl1.Item(2, 3).Value = "9.3" & vbLf & "(4)"
            f.MonitorToolStripButton.PerformClick()
            Assert.Equal(1.3D, CDec(f.DataGridViewUserControl1.Item(2, 3).Value))
            Assert.False(f.DataGridViewUserControl1.ReadOnly)
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub PrintPageDrawsTheMapOnOnePage()
        Dim f As TableForm = Open(0)
        Try
            Using bmp As New Bitmap(850, 1100)
                Using g As Graphics = Graphics.FromImage(bmp)
                    g.Clear(Color.White)
                    ' The print area sits 50 in from each edge of an 850 x 1100 page; the whole
                    ' map must fit, so HasMorePages stays False.
                    Dim e As New System.Drawing.Printing.PrintPageEventArgs(g, New Rectangle(50, 50, 750, 1000), New Rectangle(0, 0, 850, 1100), New System.Drawing.Printing.PageSettings())
                    GetType(TableForm).GetMethod("pd_PrintPage", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f, {Nothing, e})
                    Assert.False(e.HasMorePages)
                End Using
                ' Sampling every fifth pixel gives 170 x 220 = 37,400 points, of which more than
                ' 500 must carry ink.
                Dim ink As Integer = 0
                For y As Integer = 0 To 1099 Step 5
                    For x As Integer = 0 To 849 Step 5
                        If bmp.GetPixel(x, y).ToArgb() <> Color.White.ToArgb() Then ink += 1
                    Next
                Next
                Assert.True(ink > 500)
            End Using
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ExportCsvWritesTheHeadersAndEveryValue()
        Dim f As TableForm = Open(0)
        Dim path As String = System.IO.Path.GetTempFileName()
        Try
            f.ExportCSV(path)
            Dim lines = System.IO.File.ReadAllLines(path)
            ' One header line plus one line per throttle row gives 1 + 21 = 22.
            Assert.Equal(22, lines.Length)
            Assert.Equal("TPS/rpm," & String.Join(",", Enumerable.Range(0, 17).Select(Function(i) CStr(i * 1000))), lines(0))
            Assert.Equal("100%," & String.Join(",", Enumerable.Range(0, 17).Select(Function(i) (i / 2D).ToString("0.0"))), lines(1))
            ' The 0% line is row 20, whose first cells hold 0 / 2 + 2.0 = 2.0 and 1 / 2 + 2.0 =
            ' 2.5.
            Assert.Equal("0%,2.0,2.5", String.Join(",", lines(21).Split(","c).Take(3)))
        Finally
            f.Close()
            System.IO.File.Delete(path)
        End Try
    End Sub

    <Fact>
    Public Sub PropertyChangesVersionModelAndComment()
        Dim f As TableForm = Open(0)
        Try
            Answering(Sub() f.PropertyPToolStripMenuItem.PerformClick(),
                      Function(w)
                          Dim p = DirectCast(w, PropertyForm)
                          p.VersionTextBox.Text = "V2" : p.ModelTextBox.Text = "M2" : p.CommentTextBox.Text = "new comment"
                          Return DialogResult.OK
                      End Function)
            Assert.Equal({"V2", "M2", "new comment"}, {f.version, f.model, f.comment})
            Assert.False(f.saveFlag)
        Finally
            f.Close()
        End Try
    End Sub
End Class
