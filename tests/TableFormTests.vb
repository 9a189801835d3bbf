Imports System.Reflection

''' <summary>
''' The map editor TableForm, opened through Form1.tableForm_Create, and its editing commands as
''' their menus, buttons and header clicks run them.
''' </summary>
Public Class TableFormTests
    ' A map whose cell (i, j) holds i + j/10, so every cell differs.
    Private Shared Function OpenMap(ByVal dtype As Integer) As TableForm
        ' The upper bound 20 gives the 21 throttle rows; columns stop at SPDCOLUM(dtype) - 1, so
        ' the grid gets SPDCOLUM(dtype) columns, as ColumnCount checks later.
        Dim map(SPDCOLUM(dtype), 20) As Decimal
        For i As Integer = 0 To SPDCOLUM(dtype) - 1
            For j As Integer = 0 To 20
                map(i, j) = i + j / 10D
            Next
        Next
        Dim before As List(Of Form) = App().MdiChildren.ToList()
        ' tableForm_Create is private to Form1, so it is reached by reflection; the sub-table
        ' arrays are empty arrays sized per map type and the seven trailing strings are all empty.
        GetType(Form1).GetMethod("tableForm_Create", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(App(),
            New Object() {map, New Decimal(SUBFORM_COLUM(dtype)) {}, New Decimal(SUBFORM2_COLUM(dtype)) {}, New Decimal(SUBFORM3_COLUM(dtype)) {},
                          dtype, DATATYPE_CONST(dtype), "", "", "", "", "", "", ""})
        ' Lets the new window finish showing before it is looked up.
        Application.DoEvents()
        ' The list taken before the call isolates the new TableForm; Single fails if the call
        ' opened none or more than one.
        Return App().MdiChildren.OfType(Of TableForm)().Single(Function(f) Not before.Contains(f))
    End Function

    Private Shared Function Cell(ByVal f As TableForm, ByVal col As Integer, ByVal row As Integer) As Decimal
        Return CDec(f.DataGridViewUserControl1.Item(col, row).Value)
    End Function

    Private Shared Sub SelectCells(ByVal f As TableForm, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
        ' Clearing first makes the selection exactly the inclusive rectangle from (x1, y1) to (x2,
        ' y2).
        f.DataGridViewUserControl1.ClearSelection()
        For i As Integer = x1 To x2
            For j As Integer = y1 To y2
                f.DataGridViewUserControl1.Item(i, j).Selected = True
            Next
        Next
    End Sub

    Private Shared Sub SetCell(ByVal f As TableForm, ByVal col As Integer, ByVal row As Integer, ByVal value As String)
        SelectCells(f, col, row, col, row)
        ' ValueSet applies the text to the selection, so the cell is selected alone first.
        f.ValueSet(value)
    End Sub

    ' Clicks the menu item with this text among items (and one level of their submenus).
    Private Shared Sub Click(ByVal items As ToolStripItemCollection, ByVal ParamArray path() As String)
        ' First throws when no item has the text, so a renamed menu item fails the test here;
        ' further path entries descend into DropDownItems recursively.
        Dim item As ToolStripMenuItem = items.OfType(Of ToolStripMenuItem)().First(Function(m) m.Text = path(0))
        If path.Length = 1 Then item.PerformClick() Else Click(item.DropDownItems, path.Skip(1).ToArray())
    End Sub

    ' A right click on a header, given to the grid as the mouse gives it (column -1: row header).
    Private Shared Sub HeaderClick(ByVal f As TableForm, ByVal col As Integer, ByVal row As Integer)
        ' For column -1 this is the row header's rectangle, and for row -1 the column header's; 5
        ' pixels in lands on that header.
        Dim r As Rectangle = f.DataGridViewUserControl1.GetCellDisplayRectangle(col, row, False)
        ' OnMouseClick is protected, so reflection raises it as a real right click would.
        GetType(Control).GetMethod("OnMouseClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f.DataGridViewUserControl1,
            New Object() {New MouseEventArgs(MouseButtons.Right, 1, r.X + 5, r.Y + 5, 0)})
        ' A row-header click must show ContextMenuStrip3 and a column-header click
        ' ContextMenuStrip2; both are closed so the next click starts with neither open.
        Assert.True(If(col < 0, f.ContextMenuStrip3, f.ContextMenuStrip2).Visible)
        f.ContextMenuStrip2.Close()
        f.ContextMenuStrip3.Close()
    End Sub

    <Fact>
    Public Sub OpensColouredWithHeadersAndStatusLabelThatLeavesOnClose()
        ' Two map types are used to show that the layout follows each type's column count and
        ' resolution.
        For Each dtype As Integer In {0, 6}
            Dim labels As Integer = App().StatusStrip1.Items.Count
            Dim f As TableForm = OpenMap(dtype)
            Dim g As DataGridView = f.DataGridViewUserControl1
            Assert.Equal(SPDCOLUM(dtype), g.ColumnCount)
            ' Row 0 is the 100% throttle row and row 20 the 0% row, padded to four characters.
            Assert.Equal("100%", g.Rows(0).HeaderCell.Value)
            Assert.Equal("  0%", g.Rows(20).HeaderCell.Value)
            ' Column headers step by SPDRESOLUTION, so column 2 shows twice it.
            Assert.Equal(CStr(2 * SPDRESOLUTION(dtype)), g.Columns(2).HeaderText)
            Assert.Equal(3.4D, Cell(f, 3, 4))
            ' The colour comes from the value, the saturation and the map type, so the expected
            ' colour is computed with igtocolor rather than fixed.
            Assert.Equal(igtocolor(3.4D, tableColor_saturation, dtype), g.Item(3, 4).Style.BackColor)
            Assert.Equal(MAP_NAME(dtype).Trim() & " - " & MAP_NAME(dtype) & "(new map)", f.Text)
            Assert.Equal("Semi-Full (&N)", f.EnigmaNToolStripMenuItem.Text)
            ' Opening adds one status-bar label, and closing through the window's own menu removes
            ' it again.
            Assert.Equal(labels + 1, App().StatusStrip1.Items.Count)
            f.CloseCToolStripMenuItem.PerformClick()
            Application.DoEvents()
            Assert.Equal(labels, App().StatusStrip1.Items.Count)
        Next
    End Sub

    <Fact>
    Public Sub StatusLabelBringsItsWindowForwardAndNewIsForm1s()
        Dim f As TableForm = OpenMap(3)
        Dim g As TableForm = OpenMap(1)
        Try
            Assert.Same(g, App().ActiveMdiChild)
            ' Last picks the newest label with f's text; clicking it must make f active again,
            ' though g was opened after it.
            App().StatusStrip1.Items.OfType(Of ToolStripStatusLabel)().Last(Function(l) l.Text = f.MapnameToolStripStatusLabel.Text).PerformClick()
            Application.DoEvents()
            Assert.Same(f, App().ActiveMdiChild)
            Dim asked As Boolean = False
            ' The responder records whether a NewMapTypeForm was shown and cancels every dialog it
            ' is handed.
            Answering(Sub() f.NewToolStripButton.PerformClick(), Function(w)
                                                                      asked = asked Or TypeOf w Is NewMapTypeForm
                                                                      Return DialogResult.Cancel
                                                                  End Function)
            Assert.True(asked)
        Finally
            f.Close()
            g.Close()
        End Try
    End Sub

    <Fact>
    Public Sub TypedValueMustBeWithinTheLimits()
        Dim f As TableForm = OpenMap(0)
        Try
            Dim g As DataGridView = f.DataGridViewUserControl1
            g.CurrentCell = g.Item(1, 1)
            g.BeginEdit(True)
            ' For map type 0 the maximum is 50 (see the +5 and x2 test), so 51 is refused and the
            ' cell keeps 1.1.
            g.EditingControl.Text = "51"
            Dim seen As List(Of String) = Answering(Sub() g.EndEdit())
            Assert.Contains(seen, Function(s) s.Contains("above the maximum"))
            Assert.Equal(1.1D, Cell(f, 1, 1))
            ' The refused commit leaves the editor open, so the same editing control takes a
            ' second value; -12.5 is within the limits and commits with no message.
            g.EditingControl.Text = "-12.5"
            Assert.Empty(Answering(Sub() g.EndEdit()))
            Assert.Equal(-12.5D, g.Item(1, 1).Value)
            Assert.EndsWith(" *", f.Text)
            ' Undo restores the value from before the typed edit.
            f.UndoToolStripButton.PerformClick()
            Assert.Equal(1.1D, Cell(f, 1, 1))
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub PastesARowAColumnAndABlockAndRefusesText()
        Dim f As TableForm = OpenMap(0)
        Try
            ' One row of 17 tab-separated values 0, 2, ..., 32, ending with a line break.
            Clipboard.SetText(String.Join(vbTab, Enumerable.Range(0, 17).Select(Function(i) CStr(i * 2))) & vbCrLf)
            ' Rows 2 and 5 are selected across all 17 columns; the single clipboard row fills each
            ' selected row, while row 3 between them keeps 16 + 0.3 = 16.3.
            SelectCells(f, 0, 2, 16, 2)
            For i As Integer = 0 To 16
                f.DataGridViewUserControl1.Item(i, 5).Selected = True
            Next
            f.PastePToolStripMenuItem.PerformClick()
            Assert.Equal(32D, Cell(f, 16, 2))
            Assert.Equal(32D, Cell(f, 16, 5))
            Assert.Equal(16.3D, Cell(f, 16, 3))

            ' A column of 21 values, 0 down to -20, fills column 3; column 4 keeps 4 + 0.1 = 4.1.
            Clipboard.SetText(String.Join(vbCrLf, Enumerable.Range(0, 21).Select(Function(j) CStr(-j))))
            SelectCells(f, 3, 0, 3, 20)
            f.PasteToolStripMenuItem2.PerformClick()
            Assert.Equal(-20D, Cell(f, 3, 20))
            Assert.Equal(4.1D, Cell(f, 4, 1))

            ' A 2 x 2 block with a bare line feed as the row break; 999 lands as the maximum 50
            ' while the other values go in as given.
            Clipboard.SetText("1" & vbTab & "999" & vbLf & "3" & vbTab & "4")
            SelectCells(f, 8, 10, 8, 10)
            f.PasteToolStripButton.PerformClick()
            Assert.Equal({1D, 50D, 3D, 4D}, {Cell(f, 8, 10), Cell(f, 9, 10), Cell(f, 8, 11), Cell(f, 9, 11)})

            ' One field is not a number, so nothing is pasted: cell (8, 10), still selected, keeps
            ' the 1 from the previous paste.
            Clipboard.SetText("7" & vbTab & "x")
            Dim seen As List(Of String) = Answering(Sub() f.PasteToolStripMenuItem3.PerformClick())
            Assert.Contains(seen, Function(s) s.Contains("not a number"))
            Assert.Equal(1D, Cell(f, 8, 10))
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub CopyThenPasteGivesTheSameCells()
        ' Map type 2 is used because the block pasted at column 20 reaches column 22 and column 23
        ' is read, which needs at least 24 columns.
        Dim f As TableForm = OpenMap(2)
        Try
            SelectCells(f, 1, 1, 3, 2)
            f.CopyToolStripButton.PerformClick()
            SelectCells(f, 20, 10, 20, 10)
            f.PastePToolStripMenuItem.PerformClick()
            For i As Integer = 0 To 2
                For j As Integer = 0 To 1
                    Assert.Equal(Cell(f, 1 + i, 1 + j), Cell(f, 20 + i, 10 + j))
                Next
            Next
            ' Column 23 lies just right of the pasted block and keeps 23 + 1.0 = 24.
            Assert.Equal(24D, Cell(f, 23, 10))
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub SetValueInRangeAndOutOfRange()
        Dim f As TableForm = OpenMap(0)
        Try
            SelectCells(f, 0, 0, 1, 1)
            ' 7.5 and then 5 are applied to the 2 x 2 selection, so the last one wins.
            For Each value As String In {"7.5", "5"}
                f.ValueSetToolStripComboBox.Text = value
                f.ValuesetToolStripButton.PerformClick()
            Next
            Assert.Equal({5D, 5D}, {Cell(f, 0, 0), Cell(f, 1, 1)})
            ' History lists the most recent value first, so after 7.5 then 5 the earlier 7.5 sits
            ' at index 1 in both menus, and 5 is at index 0 of the combo box.
            Assert.Equal("7.5", f.SetValueToolStripMenuItem.DropDownItems(1).Text)
            Assert.Equal("7.5", f.ChangeValueToolStripMenuItem.DropDownItems(1).Text)

            ' A history entry sets the value it shows; opening its parent item sets nothing.
            SelectCells(f, 2, 2, 2, 3)
            f.SetValueToolStripMenuItem.PerformClick()
            f.ChangeValueToolStripMenuItem.PerformClick()
            Assert.Equal({2.2D, 2.3D}, {Cell(f, 2, 2), Cell(f, 2, 3)})
            SelectCells(f, 2, 2, 2, 2)
            f.SetValueToolStripMenuItem.DropDownItems(1).PerformClick()
            SelectCells(f, 2, 3, 2, 3)
            f.ChangeValueToolStripMenuItem.DropDownItems(1).PerformClick()
            Assert.Equal({7.5D, 7.5D}, {Cell(f, 2, 2), Cell(f, 2, 3)})

            ' 60 and -60 lie outside the limits of 50 and -50 for map type 0, so each is refused
            ' with its own message and cell (2, 3) keeps 7.5.
            f.ValueSetToolStripComboBox.Text = "60"
            Assert.Contains(Answering(Sub() f.ValuesetToolStripButton.PerformClick()), Function(s) s.Contains("above the maximum"))
            f.ValueSetToolStripComboBox.Text = "-60"
            Assert.Contains(Answering(Sub() f.ValuesetToolStripButton.PerformClick()), Function(s) s.Contains("below the minimum"))
            Assert.Equal(7.5D, Cell(f, 2, 3))
            ' Choosing a history entry in the combo box applies it at once to the selection, still
            ' cell (2, 3), giving 5.
            f.ValueSetToolStripComboBox.SelectedIndex = 0
            Assert.Equal(5D, Cell(f, 2, 3))
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub IncreaseDecreaseAndMagnificationStayWithinTheLimits()
        Dim f As TableForm = OpenMap(0)
        Try
            ' 48 + 5 = 53, -48 - 5 = -53 and 30 x 2 = 60 are each clipped to the limit of 50 or
            ' -50.
            SetCell(f, 0, 0, "48")
            Click(f.IncreaseToolStripDropDownButton.DropDownItems, "+5")
            Assert.Equal(50D, Cell(f, 0, 0))
            SetCell(f, 0, 0, "-48")
            ' Decrease is reached through Form1's Edit menu, and it must change the cell in the
            ' active map window.
            Click(App().EditToolStripMenuItem.DropDownItems, "Decrease", "-5")
            Assert.Equal(-50D, Cell(f, 0, 0))
            SetCell(f, 0, 0, "30")
            Click(f.ContextMenuStrip1.Items, "Magnification", "x2")
            Assert.Equal(50D, Cell(f, 0, 0))
            ' 3.3 x 0.5 = 1.65, kept to the map's steps of 0.1 with halves to even.
            SetCell(f, 1, 0, "3.3")
            Click(f.MagnificationsToolStripDropDownButton.DropDownItems, "x0.5")
            Assert.Equal(1.6D, Cell(f, 1, 0))
        Finally
            f.Close()
        End Try
    End Sub

    ' Mono's grid begins an edit on a press of the current cell, and that edit's old text would be
    ' committed over what the cell menu sets.
    <Fact>
    Public Sub RightPressOnTheCurrentCellBeginsNoEdit()
        Dim f As TableForm = OpenMap(0)
        Try
            Dim g As DataGridView = f.DataGridViewUserControl1
            g.CurrentCell = g.Item(1, 1)
            Dim r As Rectangle = g.GetCellDisplayRectangle(1, 1, False)
            GetType(Control).GetMethod("OnMouseDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(g,
                New Object() {New MouseEventArgs(MouseButtons.Right, 1, r.X + 5, r.Y + 5, 0)})
            ' A right press on the current cell must not open an editor.
            Assert.False(g.IsCurrentCellInEditMode)
            Click(f.ContextMenuStrip1.Items, "Increase", "+5")
            ' Moving the current cell would commit any open edit; the cell staying at 1.1 + 5 =
            ' 6.1 shows that nothing overwrote the menu's result.
            g.CurrentCell = g.Item(2, 2)
            Assert.Equal(6.1D, Cell(f, 1, 1))
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub CompletionsAndRound()
        Dim f As TableForm = OpenMap(0)
        Try
            SetCell(f, 0, 0, "10") : SetCell(f, 4, 0, "20") : SetCell(f, 0, 2, "30") : SetCell(f, 4, 2, "40")
            SelectCells(f, 0, 0, 4, 2)
            Click(f.ContextMenuStrip1.Items, "Completion", "Corners")
            ' Corners 10, 20, 30 and 40 bound columns 0 to 4 and rows 0 to 2; the centre cell (2,
            ' 1) gets their mean, 25.
            Assert.Equal(25D, Cell(f, 2, 1))
            SetCell(f, 5, 2, "10") : SetCell(f, 5, 6, "20")
            SelectCells(f, 5, 2, 5, 6)
            Click(f.ContextMenuStrip1.Items, "Completion", "Each rpm column (top to bottom)")
            ' Row 4 is halfway between 10 at row 2 and 20 at row 6, giving 15.
            Assert.Equal(15D, Cell(f, 5, 4))
            SetCell(f, 6, 8, "0") : SetCell(f, 10, 8, "-8")
            SelectCells(f, 6, 8, 10, 8)
            Click(f.ContextMenuStrip1.Items, "Completion", "Each throttle row (left to right)")
            ' Column 7 is a quarter of the way from 0 at column 6 to -8 at column 10, giving -2.
            Assert.Equal(-2D, Cell(f, 7, 8))
            SetCell(f, 12, 0, "2.5") : SetCell(f, 13, 0, "3.6")
            SelectCells(f, 12, 0, 13, 0)
            Click(f.ContextMenuStrip1.Items, "Round")
            ' Round gives whole numbers with halves to even: 2.5 becomes 2 and 3.6 becomes 4.
            Assert.Equal({2D, 4D}, {Cell(f, 12, 0), Cell(f, 13, 0)})
            ' With nothing selected a completion changes nothing.
            f.DataGridViewUserControl1.ClearSelection()
            Click(f.ContextMenuStrip1.Items, "Completion", "Corners")
            Assert.Equal(25D, Cell(f, 2, 1))
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub UndoThenRedo()
        Dim f As TableForm = OpenMap(1)
        Try
            ' A fresh map has nothing to undo or redo.
            Assert.False(f.UndoToolStripButton.Enabled Or f.RedoToolStripButton.Enabled)
            SetCell(f, 2, 3, "9")
            f.UndoToolStripButton.PerformClick()
            Assert.Equal(2.3D, Cell(f, 2, 3))
            ' After one undo nothing is left to undo, so the undo menu item is disabled while redo
            ' still works.
            Assert.False(f.UndoUToolStripMenuItem.Enabled)
            f.RedoToolStripMenuItem.PerformClick()
            Assert.Equal(9D, Cell(f, 2, 3))
            f.UndoUToolStripMenuItem.PerformClick()
            Assert.Equal(2.3D, Cell(f, 2, 3))
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub TimerMarksTheOperatingPointWhileConnected()
        Dim f As TableForm = OpenMap(0)
        Try
            ' For map type 0 the column headers step by 1000, so 2000 rpm falls in column 2; the
            ' expected row for this throttle value is 10.
            App().nowrpm = 2000
            App().nowtps = 500
            App().commOK = True
            ' Each colouring pass repaints the grid, as Mono does not on a style change.
            Dim invalidated As Integer = 0
            AddHandler f.DataGridViewUserControl1.Invalidated, Sub() invalidated += 1
            ' Pumps messages for 600 ms so the form's timer can run while the test waits.
            Dim wait As Action = Sub()
                                     Dim sw As Stopwatch = Stopwatch.StartNew()
                                     While sw.ElapsedMilliseconds < 600
                                         Application.DoEvents()
                                     End While
                                 End Sub
            wait()
            ' While connected, the header column and row of the operating point take
            ' RunHeaderColor, and the cell takes the colour for its value at nowColor_saturation.
            Assert.Equal(RunHeaderColor(0), f.DataGridViewUserControl1.Columns(2).HeaderCell.Style.BackColor)
            Assert.Equal(RunHeaderColor(0), f.DataGridViewUserControl1.Rows(10).HeaderCell.Style.BackColor)
            Assert.Equal(igtocolor(Cell(f, 2, 10), nowColor_saturation, 0), f.DataGridViewUserControl1.Item(2, 10).Style.BackColor)
            Assert.True(invalidated > 0)
            invalidated = 0
            ' Dropping the connection must return the header to HeaderColor and repaint the grid
            ' again.
            App().commOK = False
            wait()
            Assert.Equal(HeaderColor(0), f.DataGridViewUserControl1.Columns(2).HeaderCell.Style.BackColor)
            Assert.True(invalidated > 0)
        Finally
            ' nowrpm, nowtps and commOK live on the shared main window, so they are reset for the
            ' tests that follow.
            App().commOK = False
            App().nowrpm = 0
            App().nowtps = 0
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub InsertAndDeleteALineAndAColumn()
        Dim f As TableForm = OpenMap(0)
        Try
            ' Inserting at row 3 puts 0 there and shifts rows down by one: old row 3 (1.3) moves
            ' to row 4, old row 19 (2.9) to row 20, and old row 20 is dropped.
            HeaderClick(f, -1, 3)
            f.InsertLineToolStripMenuItem.PerformClick()
            Assert.Equal({0D, 1.3D, 2.9D}, {Cell(f, 1, 3), Cell(f, 1, 4), Cell(f, 1, 20)})
            ' Deleting row 3 shifts the rows back up and fills the freed last row with 0.
            HeaderClick(f, -1, 3)
            f.DeleteLineToolStripMenuItem.PerformClick()
            Assert.Equal({1.3D, 2.9D, 0D}, {Cell(f, 1, 3), Cell(f, 1, 19), Cell(f, 1, 20)})

            ' Inserting at column 2 moves old column 2 (2.5 in row 5) to column 3 and old column
            ' 15 (15.5) to column 16, dropping the last column.
            HeaderClick(f, 2, -1)
            f.InsertColumnToolStripMenuItem.PerformClick()
            Assert.Equal({0D, 2.5D, 15.5D}, {Cell(f, 2, 5), Cell(f, 3, 5), Cell(f, 16, 5)})
            ' Deleting column 2 reverses this and leaves 0 in the last column.
            HeaderClick(f, 2, -1)
            f.DeleteColumnToolStripMenuItem.PerformClick()
            Assert.Equal({2.5D, 15.5D, 0D}, {Cell(f, 2, 5), Cell(f, 15, 5), Cell(f, 16, 5)})
        Finally
            f.Close()
        End Try
    End Sub
End Class
