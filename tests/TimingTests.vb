''' <summary>
''' The injection timing editor (TimingForm, type 5) opened as Form1.timingForm_Create opens it,
''' and its write, verify and read through the controller stand-in.
''' </summary>
Public Class TimingTests
    ' Opens the editor as Form1.timingForm_Create does.
    Private Function OpenTiming(ByVal values() As Decimal, ByVal camopen As Decimal, ByVal camclose As Decimal) As TimingForm
        ' The array's upper bound is SPDCOLUM(5), so it has one element beyond the columns. values
        ' must not be longer than the array or Array.Copy throws, and any element it does not fill
        ' stays zero.
        Dim data(SPDCOLUM(5)) As Decimal
        Array.Copy(values, data, values.Length)
        Dim frm As New TimingForm()
        frm.MdiParent = App()
        frm.maindata = data
        frm.openCamAngle = camopen
        frm.closeCamAngle = camclose
        frm.dataType = 5
        frm.typestring = "INJECTIONTIMING"
        frm.filename = "t.ijt"
        frm.fullpathname = ""
        frm.writedate = ""
        frm.savedate = ""
        frm.version = "V1"
        frm.model = "M1"
        frm.comment = "timing test"
        frm.Show()
        ' Processes the messages queued by Show, so the grid is filled before a test reads it.
        Application.DoEvents()
        Return frm
    End Function

    Private Function Row0(ByVal frm As TimingForm) As Decimal()
        ' Reads the cells shown in row 0 rather than maindata; CDec turns an empty cell into 0.
        Return Enumerable.Range(0, SPDCOLUM(5)).Select(Function(c) CDec(frm.DataGridViewUserControl1.Item(c, 0).Value)).ToArray()
    End Function

    Private Sub SelectRow0(ByVal g As DataGridView, ByVal first As Integer, ByVal last As Integer)
        ' The selection is rebuilt from scratch, while the current cell stays where it was.
        g.ClearSelection()
        For c As Integer = first To last
            g.Item(c, 0).Selected = True
        Next
    End Sub

    <Fact>
    Public Sub WriteThenReadGivesTheMapAndCamAnglesBack()
        Dim f As Form1 = App()
        ConnectTo("TIMING1")
        Dim values() As Decimal = Enumerable.Range(0, SPDCOLUM(5)).Select(Function(i) CDec(i * 20 + 0.5)).ToArray()
        Dim frm As TimingForm = OpenTiming(values, -12.5D, 45D)
        Dim back As TimingForm = Nothing
        Try
            ' Write, then the verify after it: one information box, no mismatch for the negative angle.
            Dim seen As List(Of String) = Answering(Sub() frm.WriteToolStripMenuItem.PerformClick())
            Assert.Equal(1, seen.Count)
            Assert.StartsWith("Information", seen(0))
            Assert.Equal(-12.5D, frm.openCamAngle)

            ' Taking the MDI children before the read lets the form that the read opens be told
            ' apart from the one already open.
            Dim before As List(Of Form) = f.MdiChildren.ToList()
            seen = Answering(Sub() f.ReadTimingToolStripMenuItem.PerformClick())
            Assert.Empty(seen)
            back = f.MdiChildren.OfType(Of TimingForm)().First(Function(x) Not before.Contains(x))
            Assert.Equal(values, Row0(back))
            Assert.Equal(-12.5D, back.CamOpenNumericUpDown.Value)
            Assert.Equal(45D, back.CamCloseNumericUpDown.Value)
            Assert.Equal("timing test", back.comment)
            Assert.Equal(frm.writedate, back.writedate)
        Finally
            ' Cleanup sits in Finally so that a failed assert still closes both forms and
            ' disconnects, leaving App() as the next test expects it.
            If back IsNot Nothing Then back.Close()
            frm.Close()
            f.Disconnect()
        End Try
    End Sub

    <Fact>
    Public Sub PasteSetValueComplementUndoRedoOnRow0()
        Dim frm As TimingForm = OpenTiming(Enumerable.Repeat(10D, SPDCOLUM(5)).ToArray(), 0D, 0D)
        Dim g As DataGridView = frm.DataGridViewUserControl1
        Try
            ' Paste starts at the first selected column; an empty field leaves its cell alone.
            Clipboard.SetText("1.5" & vbTab & "2.5" & vbTab & vbTab & "3.5")
            SelectRow0(g, 4, 4)
            frm.PasteToolStripButton.PerformClick()
            ' For columns 3 to 8: column 4 takes 1.5, column 5 takes 2.5, column 6 keeps 10 for
            ' the empty field, column 7 takes 3.5, and column 8 lies past the clipboard's four
            ' fields.
            Assert.Equal({10D, 1.5D, 2.5D, 10D, 3.5D, 10D}, Row0(frm).Skip(3).Take(6))

            ' Set value leaves the columns below 4 as they are; row 1 shows the time at each rpm.
            SelectRow0(g, 2, 7)
            frm.ValueSetToolStripComboBox.Text = "100"
            frm.ValuesetToolStripButton.PerformClick()
            ' Columns 4 to 7 become 100, overwriting the pasted values, while column 8, outside
            ' the selection, keeps 10.
            Assert.Equal({10D, 10D, 100D, 100D, 100D, 100D, 10D}, Row0(frm).Skip(2).Take(7))
            ' 2000 x 6 is the number of degrees turned per second at 2000 rpm, the speed this
            ' expects for column 4. So 100 degrees take 100 x 1000 / 12000 = 8.33 ms.
            Assert.Equal(100D * 1000D / (2000D * 6D), CDec(g.Item(4, 1).Value))
            Assert.Null(g.Item(0, 1).Value)
            ' The applied value is put at the head of the combo box's list.
            Assert.Equal("100", frm.ValueSetToolStripComboBox.Items(0))

            ' Completion fills the cells between the ends of the selection.
            Clipboard.SetText("10" & vbTab & vbTab & vbTab & vbTab & "50")
            SelectRow0(g, 8, 8)
            ' Column 8 gets 10 and column 12 gets 50, while the three empty fields leave columns 9
            ' to 11 at 10; these two values are the ends the completion works from.
            frm.PastePToolStripMenuItem.PerformClick()
            SelectRow0(g, 8, 12)
            ' Completion is reached as the last item of the context menu. It spreads the values
            ' linearly between the ends, in steps of (50 - 10) / 4 = 10.
            frm.ContextMenuStrip1.Items.OfType(Of ToolStripMenuItem)().Last().PerformClick()
            Assert.Equal({10D, 20D, 30D, 40D, 50D}, Row0(frm).Skip(8).Take(5))

            frm.UndoToolStripButton.PerformClick()
            ' One undo takes back only the completion, leaving the two pasted ends.
            Assert.Equal({10D, 10D, 10D, 10D, 50D}, Row0(frm).Skip(8).Take(5))
            Assert.True(frm.RedoToolStripButton.Enabled)
            frm.RedoRToolStripMenuItem.PerformClick()
            Assert.Equal({10D, 20D, 30D, 40D, 50D}, Row0(frm).Skip(8).Take(5))
            For i As Integer = 1 To 4
                ' After the redo, the history holds four actions: the two pastes, the set value
                ' and the completion. Four undos therefore return every column to its opening
                ' value.
                frm.UndoUToolStripMenuItem.PerformClick()
            Next
            Assert.Equal(Enumerable.Repeat(10D, SPDCOLUM(5)), Row0(frm))
            Assert.False(frm.UndoToolStripButton.Enabled)

            ' A current cell with nothing selected takes a whole line into row 0; completion
            ' with nothing selected then changes nothing.
            Dim line As IEnumerable(Of Decimal) = Enumerable.Range(1, SPDCOLUM(5)).Select(Function(i) CDec(i))
            Clipboard.SetText(String.Join(vbTab, line))
            g.CurrentCell = g.Item(3, 1)
            g.ClearSelection()
            frm.PasteToolStripButton.PerformClick()
            ' With no selection, the paste starts at column 0 of row 0, even though the current
            ' cell is in row 1.
            Assert.Equal(line, Row0(frm))
            frm.ContextMenuStrip1.Items.OfType(Of ToolStripMenuItem)().Last().PerformClick()
            Assert.Equal(line, Row0(frm))
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub TypedValueIsClampedAndRoundedAndTextIsRefused()
        Dim frm As TimingForm = OpenTiming(Enumerable.Repeat(10D, SPDCOLUM(5)).ToArray(), 0D, 0D)
        Dim g As DataGridView = frm.DataGridViewUserControl1
        ' Moving the current cell commits the edit, so each call ends with the typed text either
        ' accepted or refused.
        Dim type As Action(Of Integer, String) =
            Sub(c, text)
                g.CurrentCell = g.Item(c, 0)
                g.BeginEdit(True)
                g.EditingControl.Text = text
                g.CurrentCell = g.Item(c + 1, 0)
            End Sub
        Try
            type(5, "800")
            type(6, "12.34")
            Assert.Equal({720D, 12.3D}, Row0(frm).Skip(5).Take(2))
            Assert.Equal(720D, frm.maindata(5))
            Assert.False(frm.saveFlag)
            Dim seen As List(Of String) = Answering(Sub() type(7, "abc"))
            Assert.Equal(1, seen.Count)
            Assert.StartsWith("Error", seen(0))
            Assert.Equal(10D, Row0(frm)(7))
        Finally
            ' Cancels any edit still open after the refused text, before the form closes.
            g.CancelEdit()
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub SetValueHistoryEntrySetsTheValueItShows()
        Dim frm As TimingForm = OpenTiming(Enumerable.Repeat(10D, SPDCOLUM(5)).ToArray(), 0D, 0D)
        Dim g As DataGridView = frm.DataGridViewUserControl1
        Try
            SelectRow0(g, 5, 5)
            For Each value As String In {"7.5", "5"}
                frm.ValueSetToolStripComboBox.Text = value
                ' Two set values on column 5 leave it at 5 and put both values in the history.
                frm.ValuesetToolStripButton.PerformClick()
            Next
            SelectRow0(g, 6, 7)
            ' Clicking the parent items, rather than a history entry, leaves columns 6 and 7 at
            ' 10.
            frm.SetValueToolStripMenuItem.PerformClick()
            frm.ChangeValueToolStripMenuItem.PerformClick()
            Assert.Equal({10D, 10D}, Row0(frm).Skip(6).Take(2))
            SelectRow0(g, 6, 6)
            ' The second entry of each history drop-down sets 7.5 here, for Change value as well
            ' as Set value.
            frm.SetValueToolStripMenuItem.DropDownItems(1).PerformClick()
            SelectRow0(g, 7, 7)
            frm.ChangeValueToolStripMenuItem.DropDownItems(1).PerformClick()
            Assert.Equal({5D, 7.5D, 7.5D}, Row0(frm).Skip(5).Take(3))
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub PasteWithOnlyATimeCellSelectedChangesNothing()
        Dim frm As TimingForm = OpenTiming(Enumerable.Repeat(10D, SPDCOLUM(5)).ToArray(), 0D, 0D)
        Dim g As DataGridView = frm.DataGridViewUserControl1
        Try
            Clipboard.SetText("1.5")
            g.ClearSelection()
            ' Only a time cell in row 1 is selected, so the paste has no target in row 0.
            g.Item(3, 1).Selected = True
            Dim seen As List(Of String) = Answering(Sub() frm.PasteToolStripButton.PerformClick())
            Assert.Contains(SemiFull_DATA_Editer_MONKEY125_JB02_PRO.My.Resources.Resources.paste_notselect, Assert.Single(seen))
            Assert.Equal(Enumerable.Repeat(10D, SPDCOLUM(5)), Row0(frm))
            ' The times still follow a typed value.
            g.Item(4, 0).Value = 100D
            Assert.Equal(100D * 1000D / (2000D * 6D), CDec(g.Item(4, 1).Value))
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub CamAngleIsTakenAsShownAndAnEditMarksTheTitle()
        Dim frm As TimingForm = OpenTiming(Enumerable.Repeat(10D, SPDCOLUM(5)).ToArray(), 0D, 0D)
        Try
            Assert.False(frm.Text.EndsWith("*"))
            frm.CamCloseNumericUpDown.Value = -20.55D
            frm.CamOpenNumericUpDown.Value = 20.45D
            ' Both half-way values round away from zero to one decimal: -20.55 becomes -20.6 and
            ' 20.45 becomes 20.5.
            Assert.Equal({-20.6D, 20.5D}, {frm.closeCamAngle, frm.openCamAngle})
            Assert.Equal("t.ijt *", frm.Text)
        Finally
            frm.Close()
        End Try
    End Sub
End Class
