''' <summary>
''' Map tables with the controller stand-in: write, read back, verify, slot choice, batch calls.
''' </summary>
Public Class MapLinkTests
    ''' <summary>
    ''' One port name serves every test here, and the unit's memory carries over between them, so
    ''' the read tests first write what they check.
    ''' </summary>
    Private Const PORT As String = "MAPLINK"

    ' A map of type dtype with every cell, sub table value and text set, built and shown as
    ' Form1.tableForm_Create does.
    Private Function NewMap(ByVal dtype As Integer) As TableForm
        ' main is (SPDCOLUM + 1) by 21, but only columns up to SPDCOLUM - 1 are filled.
        Dim main(SPDCOLUM(dtype), 20) As Decimal
        Dim s1(SUBFORM_COLUM(dtype)) As Decimal, s2(SUBFORM2_COLUM(dtype)) As Decimal, s3(SUBFORM3_COLUM(dtype)) As Decimal
        ' The number of raw steps between the type's minimum and maximum; for example, with a
        ' minimum of 0, a maximum of 10 and MAP_POINTADJUST 10, span is 100.
        Dim span As Integer = CInt((ModelSetting.VALUE_MAX(dtype) - ModelSetting.VALUE_MIN(dtype)) * MAP_POINTADJUST(dtype))
        For x As Integer = 0 To SPDCOLUM(dtype) - 1
            For r As Integer = 0 To 20
                ' The Mod keeps each raw step within 0 to span, so every value is in range and a
                ' whole number of steps, with cells scattered across the range; for example, with
                ' span 100, x = 1 and r = 2 give 205 Mod 101 = 3, that is minimum + 0.3.
                main(x, r) = ModelSetting.VALUE_MIN(dtype) + ((x * 131 + r * 37) Mod (span + 1)) / MAP_POINTADJUST(dtype)
            Next
        Next
        For x As Integer = 0 To SUBFORM_COLUM(dtype) - 1
            ' * binds before Mod, so this is (x * 37) Mod 1000 raw steps.
            s1(x) = (x * 37 Mod 1000) / SUBFORM_POINTADJUST(dtype)
        Next
        For x As Integer = 0 To SUBFORM2_COLUM(dtype) - 1
            ' Rises 13 raw steps per column from SUBFORM2_Y_MIN.
            s2(x) = ModelSetting.SUBFORM2_Y_MIN(dtype) + (x * 13) / SUBFORM2_POINTADJUST(dtype)
        Next
        For x As Integer = 0 To SUBFORM3_COLUM(dtype) - 1
            s3(x) = -50 + (x * 97) / SUBFORM3_POINTADJUST(dtype)
        Next
        ' Made a shown MDI child, as a created map would be, so Finish closes it with the rest.
        Dim f As New TableForm With {.MdiParent = App(), .maindata = main, .subdata = s1, .subdata2 = s2, .subdata3 = s3,
            .dataType = dtype, .typestring = DATATYPE_CONST(dtype), .filename = "map" & dtype & MAP_EXT(dtype), .fullpathname = "",
            .writedate = "", .savedate = "", .version = "v1.2", .model = "M1 ß", .comment = "test comment " & dtype}
        f.Show()
        Return f
    End Function

    Private Function Connected(ByVal slots As Boolean) As ControllerStandIn
        Dim unit As ControllerStandIn = ConnectTo(PORT)
        ' Connected(True) stores 3 at byte 17 of the setting bank and Connected(False) stores 0;
        ' the tests with True expect a MapSelectForm slot choice, and those with False expect
        ' none.
        unit.Memory(SETTING_BANK + 16) = 0
        unit.Memory(SETTING_BANK + 17) = If(slots, CByte(3), CByte(0))
        Return unit
    End Function

    ' Closes the child windows opened since before and disconnects.
    Private Sub Finish(ByVal before As List(Of Form))
        ' Every box shown while a new child closes is answered No, and the link is disconnected
        ' for the next test.
        For Each c As Form In App().MdiChildren.Except(before).ToList()
            Answering(Sub() c.Close(), Function(w) DialogResult.No)
        Next
        App().Disconnect()
    End Sub

    Private Function Slot(ByVal n As Integer) As Func(Of Form, DialogResult)
        Return Function(w)
                   ' Slot 1 is checked only for n = 1; a negative n cancels the chooser and any
                   ' other n answers OK.
                   If TypeOf w Is MapSelectForm Then DirectCast(w, MapSelectForm).Slot1RadioButton.Checked = (n = 1)
                   Return If(n < 0, DialogResult.Cancel, DialogResult.OK)
               End Function
    End Function

    <Theory>
    <InlineData(3)>
    <InlineData(1)>
    <InlineData(2)>
    Public Sub WrittenMapReadsBackCellForCellThroughTheReadMenu(ByVal dtype As Integer)
        Dim before As List(Of Form) = App().MdiChildren.ToList()
        Connected(False)
        Dim f As TableForm = NewMap(dtype)
        Assert.True(App().WriteMapDatagrid(f))
        Dim shown As List(Of Form) = App().MdiChildren.ToList()
        ' dtype indexes these four read items, so each case of the theory uses the read menu item
        ' of its own map type.
        Dim item As ToolStripMenuItem = {App().ReadInjectionAdjToolStripMenuItem, App().ReadInjectionToolStripMenuItem, App().ReadIgnitionToolStripMenuItem, App().ReadIgnitionAdjToolStripMenuItem}(dtype)
        Dim seen As List(Of String) = Answering(Sub() item.PerformClick())
        ' The read must not show a single message or box.
        Assert.Empty(seen)
        ' The read's result is the one new TableForm not present before the click.
        Dim rd As TableForm = App().MdiChildren.Except(shown).OfType(Of TableForm)().Single()
        For x As Integer = 0 To SPDCOLUM(dtype) - 1
            For r As Integer = 0 To 20
                ' Each grid cell is compared with the value written, so any loss in the raw
                ' conversion fails here.
                Assert.Equal(CDec(f.maindata(x, r)), CDec(rd.DataGridViewUserControl1(x, r).Value))
            Next
        Next
        Assert.Equal(f.subdata.Cast(Of Decimal), rd.subdata.Cast(Of Decimal))
        Assert.Equal(f.subdata2.Cast(Of Decimal), rd.subdata2.Cast(Of Decimal))
        Assert.Equal(f.subdata3.Cast(Of Decimal), rd.subdata3.Cast(Of Decimal))
        ' The texts come back from the controller too, the model with its non-ASCII letter
        ' included.
        Assert.Equal({DATATYPE_CONST(dtype), f.filename, f.writedate, f.version, f.model, f.comment},
                     {rd.typestring, rd.filename, rd.writedate, rd.version, rd.model, rd.comment})
        Finish(before)
    End Sub

    <Fact>
    Public Sub ReadMenuOffersTheIgnitionMapOfTheMode()
        Dim f As Form1 = App()
        Dim was As Boolean = f.appMode
        For Each mode As Boolean In {True, False}
            f.appMode = mode
            ' The drop-down is opened so its opening code runs and sets which items are available.
            f.ControllerToolStripMenuItem.ShowDropDown()
            ' Exactly one of the two ignition read items may be available, chosen by appMode.
            Assert.Equal({mode, Not mode}, {f.ReadIgnitionToolStripMenuItem.Available, f.ReadIgnitionAdjToolStripMenuItem.Available})
            f.ControllerToolStripMenuItem.HideDropDown()
        Next
        ' appMode is restored for the tests that follow.
        f.appMode = was
    End Sub

    <Fact>
    Public Sub WriteButtonThenVerifyButtonReportsAChangedCell()
        Dim before As List(Of Form) = App().MdiChildren.ToList()
        Dim unit As ControllerStandIn = Connected(False)
        Dim f As TableForm = NewMap(3)
        Dim seen As List(Of String) = Answering(Sub() f.WriteToolStripButton.PerformClick())
        Assert.Equal({"Information: Write complete: the data was written and verified."}, seen)
        Assert.Equal(f.writedate, f.WriteDateToolStripStatusLabel.Text)
        Assert.Equal("map3.iga - Ignition adjust  Write...", f.WriteToolStripMenuItem.Text)
        ' Throttle row 2 (10%), column 5 (5000 rpm): one raw step up.
        unit.Memory(MAP_BANK(3) + (2 * 32 + 5) * 2 + 1) += CByte(1)
        seen = Answering(Sub() f.VerifyToolStripMenuItem.PerformClick())
        ' Grid rows run opposite to throttle rows, so throttle row 2 is grid row 18, and the test
        ' expects one raw step to read as 0.1 more.
        Dim expected As String = "Map Data: Th=10% Rpm=5000 Data=" & CStr(CDec(f.maindata(5, 18))) & " Read=" & CStr(CDec(f.maindata(5, 18)) + 0.1D)
        Assert.Contains(seen, Function(s) s.StartsWith("Error: ") AndAlso s.Contains(expected))
        Finish(before)
    End Sub

    <Fact>
    Public Sub SlotOneWritesGoToMapBank1AndVerifyPreselectsIt()
        Dim before As List(Of Form) = App().MdiChildren.ToList()
        Dim unit As ControllerStandIn = Connected(True)
        ' Both banks are zeroed so the checks below see only what this write put there.
        Array.Clear(unit.Memory, MAP_BANK(0), &H800)
        Array.Clear(unit.Memory, MAP_BANK_1(0), &H800)
        Dim f As TableForm = NewMap(0)
        Dim shownName As String = Nothing
        Dim seen As List(Of String) = Answering(Sub() Assert.True(App().WriteMapDatagrid(f)),
                                                Function(w)
                                                    shownName = DirectCast(w, MapSelectForm).MapLabel.Text
                                                    Return Slot(1)(w)
                                                End Function)
        Assert.Equal({MAP_NAME(0), 1}, {shownName, seen.Count})
        Assert.Equal(1, f.writedmap)
        ' The file name is stored as text in 128 bytes at &H680, padded with zero bytes.
        Assert.Equal("map0.ija", App().ByteToString(&H680, 128).TrimEnd(Chr(0)))
        ' The default bank must stay untouched, and the slot-1 bank must hold the bytes that were
        ' sent from readTemp.
        Assert.True(unit.Memory.Skip(MAP_BANK(0)).Take(&H800).All(Function(b) b = 0))
        Assert.Equal(App().readTemp.Take(&H800), unit.Memory.Skip(MAP_BANK_1(0)).Take(&H800))
        Dim preselected As Boolean
        seen = Answering(Sub() Assert.True(App().VerifyMapDatagrid(f, False)),
                         Function(w)
                             If TypeOf w Is MapSelectForm Then preselected = DirectCast(w, MapSelectForm).Slot1RadioButton.Checked
                             Return DialogResult.OK
                         End Function)
        Assert.True(preselected)
        ' Everything after the first entry must be only the verify message.
        Assert.Equal({"Information: Verify complete: the controller holds the same data."}, seen.Skip(1))
        Finish(before)
    End Sub

    <Fact>
    Public Sub OutOfRangeDwellStopsTheReadNamingItsTable()
        Dim before As List(Of Form) = App().MdiChildren.ToList()
        Dim unit As ControllerStandIn = Connected(False)
        Assert.True(App().WriteMapDatagrid(NewMap(2)))
        ' Dwell at 1500 rpm (column 3) raised to 20.00, above its limit of 10.
        unit.Memory(MAP_BANK(2) + &H540 + 6) = CByte(2000 \ 256)
        unit.Memory(MAP_BANK(2) + &H540 + 7) = CByte(2000 Mod 256)
        ' The failed read must open no window.
        Dim shown As Integer = App().MdiChildren.Length
        Dim seen As List(Of String) = Answering(Sub() Assert.False(App().readMap1(2)))
        Assert.Equal({"Error: A value read from the controller is out of range." & vbLf & "Dwell: Rpm=1500 Read=20" & vbLf & vbLf}, seen)
        Assert.Equal(shown, App().MdiChildren.Length)
        Finish(before)
    End Sub

    <Fact>
    Public Sub CancelledSlotChoiceWritesNothing()
        Dim before As List(Of Form) = App().MdiChildren.ToList()
        Dim unit As ControllerStandIn = Connected(True)
        Dim f As TableForm = NewMap(0)
        ' Cleared so only commands sent by this call are checked.
        unit.Commands.Clear()
        Answering(Sub() Assert.False(App().WriteMapDatagrid(f)), Slot(-1))
        ' Neither a staging command nor a commit command may go out.
        Assert.DoesNotContain(unit.Commands, Function(c) c.StartsWith("b") OrElse c.StartsWith("w"))
        Finish(before)
    End Sub

    <Fact>
    Public Sub BatchWriteThenBatchVerifyAgreeInSlotOne()
        Dim before As List(Of Form) = App().MdiChildren.ToList()
        Dim unit As ControllerStandIn = Connected(True)
        Dim m As TableForm = NewMap(1)
        Dim args As Object() = {m.maindata, m.subdata, m.subdata2, m.subdata3, 1, m.typestring, m.filename, "", "old date", "", m.version, m.model, m.comment, 1}
        Dim seen As List(Of String) = Answering(Sub()
                                                    Assert.True(App().tableForm_Write(args(0), args(1), args(2), args(3), 1, args(5), args(6), "", "old date", "", args(10), args(11), args(12), 1))
                                                    Assert.True(App().tableForm_Verify(args(0), args(1), args(2), args(3), 1, args(5), args(6), "", "old date", "", args(10), args(11), args(12), 1, False, True))
                                                End Sub)
        ' The test expects neither the write nor the verify to show any message.
        Assert.Empty(seen)
        ' Column 32 of throttle row 0 (grid row 20) sits at the start of the slot's high bank.
        Dim raw As Integer = CInt(CDec(m.maindata(32, 20)) * MAP_POINTADJUST(1))
        Assert.Equal(raw, unit.Memory(MAP_BANK_1H(1)) * 256 + unit.Memory(MAP_BANK_1H(1) + 1))
        ' The changed low byte, at &H5C0 + 1 of the slot-1 bank, must be reported as point 8 of
        ' the voltage correction table.
        unit.Memory(MAP_BANK_1(1) + &H5C0 + 1) += CByte(1)
        seen = Answering(Sub() App().tableForm_Verify(args(0), args(1), args(2), args(3), 1, args(5), args(6), "", "", "", args(10), args(11), args(12), 1, False, True))
        Assert.Contains(seen, Function(s) s.Contains("Voltage correction: POINT=8"))
        Finish(before)
    End Sub
End Class
