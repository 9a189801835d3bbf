''' <summary>
''' Round-trips the editor windows through their files. Editors made from the New menu item must
''' start empty, and every value and text written by WriteMapFile must come back through loadMAP.
''' Malformed or unknown files must be refused with a single message, and the recent-files list must
''' stay newest first, hold no duplicates and survive a restore. Opened snapshots the MDI children,
''' runs an action and returns the one new editor, so a refusal shows up as Nothing. Close answers
''' No to any box raised while an editor closes and then disposes it. All files go into one fixed
''' folder under the temp path, so file names repeat and files are overwritten from run to run.
''' </summary>
Public Class FilesTests
    ''' <summary>
    ''' CreateDirectory returns the existing folder when it is already there, so this succeeds on
    ''' every run and earlier files stay until they are overwritten.
    ''' </summary>
    Private Shared ReadOnly Dir As String = System.IO.Directory.CreateDirectory(System.IO.Path.Combine(System.IO.Path.GetTempPath(), "filestests")).FullName

    ''' <summary>Runs action and returns the editor window it opened (Nothing if none).</summary>
    Private Shared Function Opened(ByVal action As Action) As Form
        ' Snapshot taken before the action, so windows that were already open cannot be mistaken
        ' for the one the action opens.
        Dim before As Form() = App().MdiChildren
        action()
        ' Processes pending window messages so a window shown during the action is in MdiChildren
        ' before the comparison.
        Application.DoEvents()
        ' Except drops every child that existed before. LastOrDefault takes the newest of the four
        ' editor types, so dialogs and other children are ignored, and it gives Nothing when the
        ' action opened no editor, which the refusal tests assert.
        Return App().MdiChildren.Except(before).LastOrDefault(Function(w) TypeOf w Is TableForm OrElse TypeOf w Is TimingForm OrElse TypeOf w Is TempForm OrElse TypeOf w Is pumpForm)
    End Function

    Private Shared Sub Close(ByVal w As Form)
        ' Every box shown while the window closes is answered No, so closing an edited editor does
        ' not stall the test.
        Answering(Sub() w.Close(), Function(m) DialogResult.No)
        w.Dispose()
    End Sub

    Private Shared Function Values(ByVal a As Array) As Decimal()
        ' Each element goes through Object and CDec, so arrays of any numeric element type compare
        ' as Decimal. A multi-dimensional array is enumerated in row-major order, which flattens
        ' it.
        Return a.Cast(Of Object)().Select(Function(v) CDec(v)).ToArray()
    End Function

    <Fact>
    Public Sub NewOpensTheEditorOfEachTypeCodeWithAnEmptyMap()
        Dim f As Form1 = App()
        ' -1 stands for the pump file; 0 to 8 index MAP_NAME and MAP_EXT.
        For d As Integer = -1 To 8
            Dim label As String = If(d < 0, PUMP_NAME, MAP_NAME(d)).Trim()
            Dim ext As String = If(d < 0, PUMP_EXT, MAP_EXT(d))
            ' One answer function serves every dialog: the type chooser gets the label of the type
            ' under test, the name box gets "new", and both are closed with OK.
            Dim w As Form = Opened(Sub() Answering(Sub() f.NewNToolStripMenuItem.PerformClick(),
                Function(m)
                    If TypeOf m Is NewMapTypeForm Then DirectCast(m, NewMapTypeForm).TypeListBox.SelectedItem = label
                    If TypeOf m Is NewFileNameForm Then DirectCast(m, NewFileNameForm).NameTextBox.Text = "new"
                    Return DialogResult.OK
                End Function))
            ' Held as Object so the lines below can read the same fields late-bound from whichever
            ' of the four editor types opened.
            Dim o As Object = w
            ' Expected editor by code: -1 gives pumpForm, 5 gives TimingForm, 4, 7 and 8 give
            ' TempForm, and the rest give TableForm; for example, d = 7 must open a TempForm.
            Assert.Equal(If(d < 0, GetType(pumpForm), If(d = 5, GetType(TimingForm), If(d = 4 OrElse d = 7 OrElse d = 8, GetType(TempForm), GetType(TableForm)))), w.GetType())
            If d >= 0 Then Assert.Equal(d, CInt(o.dataType))
            ' The name is "new" plus the type's extension, and an unsaved editor has no full path.
            Assert.Equal("new" & ext, CStr(o.filename))
            Assert.Equal("", CStr(o.fullpathname))
            Assert.Equal("", CStr(o.comment))
            ' Values are checked in pumpdata for a pump, in subdata2 for a TempForm and in
            ' maindata otherwise.
            Dim data As Array = If(d < 0, o.pumpdata, If(TypeOf w Is TempForm, o.subdata2, o.maindata))
            Assert.All(Values(data), Sub(v) Assert.Equal(0D, v))
            If TypeOf w Is TableForm Then
                ' A new table is SPDCOLUM(d) + 1 by 21, the size of a VB array declared with upper
                ' bounds SPDCOLUM(d) and 20, and a map never saved keeps Save disabled.
                Assert.Equal({SPDCOLUM(d) + 1, 21}, {data.GetLength(0), data.GetLength(1)})
                Assert.False(DirectCast(w, TableForm).SaveSToolStripMenuItem.Enabled)
            End If
            Close(w)
        Next
        ' Cancel in the type chooser creates nothing.
        Assert.Null(Opened(Sub() Answering(Sub() f.NewNToolStripMenuItem.PerformClick(), Function(m) DialogResult.Cancel)))
    End Sub

    <Fact>
    Public Sub TableFormSavesAndReopensEveryValueAndText()
        Dim f As Form1 = App()
        For Each d As Integer In {1, 2}
            Dim file As String = System.IO.Path.Combine(Dir, "table" & MAP_EXT(d))
            Dim t As TableForm = Opened(Sub() Assert.True(f.loadMAP(file, True, "CREATE", 0)))
            For x As Integer = 0 To SPDCOLUM(d) - 1
                For y As Integer = 0 To 20
                    ' Every cell gets a distinct value, because the row part stays at or below 0.2
                    ' while columns step by 0.5; for example, x = 3 and y = 4 gives 1.54, so a
                    ' swapped or shifted cell fails the compare.
                    t.DataGridViewUserControl1(x, y).Value = x * 0.5D + y * 0.01D
                Next
            Next
            ' Each loop stops before the last element, which keeps the value it was loaded with.
            For i As Integer = 0 To t.subdata.Length - 2 : t.subdata(i) = i * 0.25D : Next
            For i As Integer = 0 To t.subdata2.Length - 2 : t.subdata2(i) = i * 0.5D - 3 : Next
            For i As Integer = 0 To t.subdata3.Length - 2 : t.subdata3(i) = i - 4D : Next
            ' The model holds "=", the separator of the key=value lines the files use, so a parse
            ' that splits at every "=" would lose it.
            t.version = "V 1.2" : t.model = "M=2" : t.writedate = "2026/01/02 03:04:05"
            ' A real line feed mixed with a literal backslash and the letters \n: the round trip
            ' must keep the two apart.
            t.comment = "two" & vbLf & "lines \ and \n"
            Assert.True(f.WriteMapFile(t, file))
            ' A successful write must mark the editor saved and give it the path it was written
            ' to.
            Assert.True(t.saveFlag)
            Assert.Equal(file, t.fullpathname)
            Dim r As TableForm = Opened(Sub() Assert.True(f.loadMAP(file, False, "CREATE", 0)))
            For x As Integer = 0 To SPDCOLUM(d) - 1
                For y As Integer = 0 To 20
                    Assert.Equal(x * 0.5D + y * 0.01D, CDec(r.DataGridViewUserControl1(x, y).Value))
                Next
            Next
            If ModelSetting.SUBFORM_FLAG(d) Then Assert.Equal(Values(t.subdata), Values(r.subdata))
            If ModelSetting.SUBFORM2_FLAG(d) Then Assert.Equal(Values(t.subdata2), Values(r.subdata2))
            If ModelSetting.SUBFORM3_FLAG(d) Then Assert.Equal(Values(t.subdata3), Values(r.subdata3))
            ' savedate is compared as well, whatever the write set it to; filename must be the
            ' bare name without the folder.
            Assert.Equal({t.version, t.model, t.writedate, t.savedate, t.comment, DATATYPE_CONST(d), "table" & MAP_EXT(d), file},
                         {r.version, r.model, r.writedate, r.savedate, r.comment, r.typestring, r.filename, r.fullpathname})
            ' Save (toolbar) writes the reopened editor's edits back to its file.
            r.DataGridViewUserControl1(3, 4).Value = 7.5D
            ' Cleared so the checks below prove that Save set a new date and showed it in the
            ' status bar.
            r.savedate = ""
            r.SaveToolStripButton.PerformClick()
            Assert.Equal(r.savedate, r.SaveDateToolStripStatusLabel.Text)
            Assert.NotEqual("", r.savedate)
            Dim r2 As TableForm = Opened(Sub() f.loadMAP(file, False, "CREATE", 0))
            Assert.Equal(7.5D, CDec(r2.DataGridViewUserControl1(3, 4).Value))
            Close(t) : Close(r) : Close(r2)
        Next
    End Sub

    <Fact>
    Public Sub TimingTempAndPumpSaveAndReopenEveryValueAndText()
        Dim f As Form1 = App()
        ' Built without being shown, with its grid replaced by a one-row grid holding SPDCOLUM(5)
        ' cells, the only row the test fills and checks.
        Dim tm As New TimingForm With {.dataType = 5, .openCamAngle = -12.5D, .closeCamAngle = 170.5D}
        tm.DataGridViewUserControl1 = New DataGridViewUserControl With {.AllowUserToAddRows = False, .ColumnCount = SPDCOLUM(5), .RowCount = 1}
        For x As Integer = 0 To SPDCOLUM(5) - 1 : tm.DataGridViewUserControl1(x, 0).Value = x * 10.5D : Next
        ' Declared with upper bound SPDCOLUM(7)... rather SUBFORM2_COLUM(7), so it has one element
        ' more than the loop fills, and that last element stays 0.
        Dim sub2(SUBFORM2_COLUM(7)) As Decimal
        For i As Integer = 0 To SUBFORM2_COLUM(7) - 1 : sub2(i) = i * 0.125D : Next
        Dim tp As New TempForm With {.dataType = 7, .subdata2 = sub2}
        ' pumpdata is 3 by 17; only the first 16 columns of rows 0 and 1 are set and the rest stay
        ' 0.
        Dim pumpdata(2, 16) As Decimal, enrich(ModelSetting.ENRICH_COLUM) As Decimal
        For i As Integer = 0 To 15 : pumpdata(0, i) = i * 10 : pumpdata(1, i) = i + 1 : Next
        For i As Integer = 0 To ModelSetting.ENRICH_COLUM - 1 : enrich(i) = i * 1.5D : Next
        Dim pm As New pumpForm With {.pumpdata = pumpdata, .enrichdata = enrich, .accelpumpSwitch = True, .accelpumpBetween = 2.5D, .enrichSwitch = False}
        For Each w As Object In New Object() {tm, tp, pm}
            w.version = "v" & w.GetType().Name : w.model = "model" : w.writedate = "2026/03/04 05:06:07" : w.comment = "c " & w.GetType().Name
            ' A pump file takes PUMP_EXT; the others take the extension of their dataType.
            Dim file As String = System.IO.Path.Combine(Dir, "other" & If(w Is pm, PUMP_EXT, MAP_EXT(CInt(w.dataType))))
            Assert.True(f.WriteMapFile(w, file))
            Assert.Equal(file, CStr(w.fullpathname))
            Dim r As Object = Opened(Sub() Assert.True(f.loadMAP(file, False, "CREATE", 0)))
            Assert.Equal(w.GetType(), r.GetType())
            ' CallByName reads each named property from both editors so the texts compare as
            ' strings, whatever the editor type.
            For Each k As String In {"version", "model", "writedate", "savedate", "comment", "filename", "fullpathname"}
                Assert.Equal(CStr(CallByName(w, k, CallType.Get)), CStr(CallByName(r, k, CallType.Get)))
            Next
            If w Is tm Then
                Assert.True(tm.saveFlag)
                ' Only the first SPDCOLUM(5) flattened values of the reloaded map are compared,
                ' the cells the one-row grid held.
                Assert.Equal(Enumerable.Range(0, SPDCOLUM(5)).Select(Function(x) x * 10.5D), Values(r.maindata).Take(SPDCOLUM(5)))
                Assert.Equal({-12.5D, 170.5D}, {CDec(r.openCamAngle), CDec(r.closeCamAngle)})
            ElseIf w Is tp Then
                Assert.Equal(sub2, Values(r.subdata2))
            Else
                ' Cast flattens pumpdata in the same row-major order as Values, so the two
                ' sequences line up element for element.
                Assert.Equal(pumpdata.Cast(Of Decimal)(), Values(r.pumpdata))
                Assert.Equal(enrich, Values(r.enrichdata))
                ' The two switches are saved in opposite states, so swapping them on save or load
                ' would fail.
                Assert.Equal({True, False}, {CBool(r.accelpumpSwitch), CBool(r.enrichSwitch)})
                Assert.Equal(2.5D, CDec(r.accelpumpBetween))
            End If
            Close(r) : Close(w)
        Next
    End Sub

    <Fact>
    Public Sub UnknownExtensionMissingAndTruncatedFilesAreRefused()
        Dim f As Form1 = App()
        Dim good As String = System.IO.Path.Combine(Dir, "good.dtm"), cut As String = System.IO.Path.Combine(Dir, "cut.dtm")
        Dim sub2(SUBFORM2_COLUM(7)) As Decimal
        Dim t As New TempForm With {.dataType = 7, .subdata2 = sub2}
        f.WriteMapFile(t, good)
        t.Dispose()
        Dim text As String = System.IO.File.ReadAllText(good)
        ' Three bad versions of a good file: half of it, all but its last five characters, and one
        ' whose type line names another type than its .dtm extension.
        For Each bad As String In {text.Substring(0, text.Length \ 2), text.Substring(0, text.Length - 5), text.Replace("type=DEADTIME", "type=INTAKEAIR")}
            System.IO.File.WriteAllText(cut, bad)
            Dim seen As List(Of String) = Nothing
            ' No editor may open, and seen is filled inside the lambda so that exactly one message
            ' can be asserted after it runs.
            Assert.Null(Opened(Sub() seen = Answering(Sub() Assert.False(f.loadMAP(cut, False, "CREATE", 0)))))
            Assert.Single(seen)
        Next
        ' A cam angle outside -180..180 is malformed too.
        Dim cam As String = System.IO.Path.Combine(Dir, "cam" & MAP_EXT(5))
        ' A minimal file with every key and a zero map, where only camopen = 500 is out of range,
        ' so the refusal can come from the angle alone.
        System.IO.File.WriteAllLines(cam, {"type=" & DATATYPE_CONST(5), "version=", "model=", "writedate=", "savedate=", "comment=",
                                           "map=" & String.Join(" ", Enumerable.Repeat("0", SPDCOLUM(5))), "camopen=500", "camclose=0"})
        Dim camSeen As List(Of String) = Nothing
        Assert.Null(Opened(Sub() camSeen = Answering(Sub() Assert.False(f.loadMAP(cam, False, "CREATE", 0)))))
        Assert.Contains("could not be read", Assert.Single(camSeen))
        ' An unknown extension and a file that does not exist must each be refused with one
        ' message naming the file.
        For Each name As String In {"map.txt", "missing.ign"}
            Dim seen As List(Of String) = Nothing
            Assert.Null(Opened(Sub() seen = Answering(Sub() Assert.False(f.loadMAP(System.IO.Path.Combine(Dir, name), False, "CREATE", 0)))))
            Assert.Contains(name, Assert.Single(seen))
        Next
    End Sub

    <Fact>
    Public Sub RecentListIsNewestFirstWithoutDuplicatesAndReopens()
        Dim f As Form1 = App()
        Dim a As String = System.IO.Path.Combine(Dir, "a.dtm"), b As String = System.IO.Path.Combine(Dir, "b.dtm")
        Dim sub2(SUBFORM2_COLUM(7)) As Decimal
        Dim tp As New TempForm With {.dataType = 7, .subdata2 = sub2}
        ' Writing a, b, a must move a back to the front and must not add it twice.
        For Each p As String In {a, b, a}
            f.WriteMapFile(tp, p)
        Next
        Assert.Equal({a, b}, f.mruList.Items.Take(2))
        Assert.Equal(1, f.mruList.Items.Where(Function(p) p = a).Count())
        ' The list is kept for the next start.
        f.mruList.Items.Clear()
        f.restoreRecentFiles()
        Assert.Equal({a, b}, f.mruList.Items.Take(2))
        ' The menu lists items newest first, so index 1 is the second newest, b.
        Dim r As TempForm = Opened(Sub() f.RecentFilesToolStripMenuItem.DropDownItems(1).PerformClick())
        Assert.Equal(b, r.fullpathname)
        Close(r) : tp.Dispose()
    End Sub
End Class
