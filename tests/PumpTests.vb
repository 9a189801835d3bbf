''' <summary>
''' Checks the pump editor against a connected controller. A known pump map is opened, written, then
''' read back into a fresh window and compared value by value, and its grids are edited past their
''' limits. OpenPump fills a map whose entries all differ. NewPumpForms finds the window a read
''' creates by comparing the MDI children with a snapshot taken just before the read. SlotAnswer
''' answers every dialog the write or read raises.
''' </summary>
Public Class PumpTests
    ' A pump editor built as Form1.pumpForm_Create builds it, with a recognisable map.
    Private Function OpenPump() As pumpForm
        ' Upper bounds of 2 and 16 give three rows of 17 entries, but only rows 0 and 1 and
        ' entries 0 to 15 are filled; entry 15, for example, is 150 in row 0 and 1000 - 105 = 895
        ' in row 1.
        Dim pump(2, 16) As Decimal
        Dim enrich(ModelSetting.ENRICH_COLUM) As Decimal
        For i As Integer = 0 To 15
            pump(0, i) = i * 10
            pump(1, i) = 1000 - i * 7
            enrich(i) = i * 1.5D
        Next
        ' Both switches are on and the between value is 2.5, so the read-back test can check that
        ' they survive the trip through the controller.
        Dim f As New pumpForm With {.MdiParent = App(), .pumpdata = pump, .enrichdata = enrich, .accelpumpSwitch = True, .accelpumpBetween = 2.5D,
            .enrichSwitch = True, .datatype = "ACCELPUMP", .filename = "p1.apm", .fullpathname = "", .writedate = "", .savedate = "", .version = "V 1.0",
            .model = "M1", .comment = "pump comment"}
        f.Show()
        Return f
    End Function

    ''' <summary>
    ''' Except drops every child that existed before the action, so only windows the action opened
    ''' remain; the callers' Single then proves exactly one was opened.
    ''' </summary>
    Private Function NewPumpForms(ByVal before As Form()) As List(Of pumpForm)
        Return App().MdiChildren.Except(before).OfType(Of pumpForm)().ToList()
    End Function

    ''' <summary>
    ''' The returned responder stores the slot in any MapSelectForm it is handed and answers OK to
    ''' every dialog, slot picker or not.
    ''' </summary>
    Private Function SlotAnswer(ByVal slot As Integer) As Func(Of Form, DialogResult)
        Return Function(w)
                   If TypeOf w Is MapSelectForm Then DirectCast(w, MapSelectForm).result = slot
                   Return DialogResult.OK
               End Function
    End Function

    <Fact>
    Public Sub WrittenPumpMapReadsBackThroughTheReadItem()
        Dim unit As ControllerStandIn = ConnectTo("PUMP1")
        Dim f As pumpForm = OpenPump()
        Dim seen As List(Of String) = Answering(Sub() f.WriteToolStripButton.PerformClick())
        Assert.Equal({"Information: " & SemiFull_DATA_Editer_MONKEY125_JB02_PRO.My.Resources.data_write_complete}, seen)
        ' The snapshot is taken after the write, so the written window f cannot be mistaken for
        ' the read's new window.
        Dim before As Form() = App().MdiChildren
        Answering(Sub() App().ReadPumpToolStripMenuItem.PerformClick())
        App().Disconnect()
        f.Close()
        Dim r As pumpForm = NewPumpForms(before).Single()
        r.Close()
        For i As Integer = 0 To 15
            Assert.Equal(CDec(f.pumpdata(0, i)), CDec(r.pumpdata(0, i)))
            Assert.Equal(CDec(f.pumpdata(1, i)), CDec(r.pumpdata(1, i)))
            Assert.Equal(CDec(f.enrichdata(i)), CDec(r.enrichdata(i)))
        Next
        Assert.True(r.accelpumpSwitch And r.enrichSwitch)
        Assert.Equal(2.5D, r.accelpumpBetween)
        ' writedate is compared with whatever f holds after the write, so the value the write
        ' stamps must come back unchanged.
        Assert.Equal({"ACCELPUMP", "p1.apm", "V 1.0", "M1", "pump comment", f.writedate}, {r.datatype, r.filename, r.version, r.model, r.comment, r.writedate})
    End Sub

    <Fact>
    Public Sub SlotOneGoesToPumpBank1()
        Dim unit As ControllerStandIn = ConnectTo("PUMP2")
        ' This setting byte is 1 before anything is written; the test then expects writedmap to
        ' record slot 1 and the data to land in PUMP_BANK1.
        unit.Memory(Appsetting.SETTING_BANK + 17) = 1
        Dim f As pumpForm = OpenPump()
        Answering(Sub() Assert.True(App().WritePumpData(f)), SlotAnswer(1))
        f.Close()
        Dim before As Form() = App().MdiChildren
        Answering(Sub() Assert.True(App().readPumpdata()), SlotAnswer(1))
        App().Disconnect()
        Dim r As pumpForm = NewPumpForms(before).Single()
        r.Close()
        Assert.Equal(1, f.writedmap)
        ' Entry 15 of row 1 is 1000 - 15 * 7 = 895; its low byte, 895 And &HFF = 127, is what bank
        ' 1 must hold at this offset.
        Assert.Equal(CByte(1000 - 15 * 7 And &HFF), unit.Memory(Appsetting.PUMP_BANK1 + 32 + 32 + 31))
        Assert.Equal(0, unit.Memory(Appsetting.PUMP_BANK + 1))
        Assert.Equal(1000 - 15 * 7, CInt(r.pumpdata(1, 15)))
    End Sub

    <Fact>
    Public Sub OutOfRangeValueOnTheControllerStopsTheRead()
        Dim unit As ControllerStandIn = ConnectTo("PUMP3")
        ' The two bytes form &H03E9 = 1001 for entry 3 of row 1, one past the 1000 the editor
        ' refuses below; the read must report it and open no window.
        unit.Memory(Appsetting.PUMP_BANK + &H20 + 32 + 6) = &H3
        unit.Memory(Appsetting.PUMP_BANK + &H20 + 32 + 7) = &HE9
        Dim before As Form() = App().MdiChildren
        Dim seen As List(Of String) = Answering(Sub() Assert.False(App().readPumpdata()))
        App().Disconnect()
        Assert.Empty(NewPumpForms(before))
        Assert.Contains(seen, Function(s) s.Contains(SemiFull_DATA_Editer_MONKEY125_JB02_PRO.My.Resources.comm_failure_num) AndAlso s.Contains("Map =1 Rpm=3 Read=1001"))
    End Sub

    <Fact>
    Public Sub EditOutsideTheLimitsIsRefused()
        Dim f As pumpForm = OpenPump()
        Dim edit = Sub(grid As DataGridView, col As Integer, row As Integer, text As String)
                       grid.CurrentCell = grid(col, row)
                       grid.BeginEdit(True)
                       grid.EditingControl.Text = text
                       grid.EndEdit()
                   End Sub
        ' Column 3 of row 1 holds 1000 - 3 * 7 = 979, written below as 1000 - 21.
        Dim seen As List(Of String) = Answering(Sub() edit(f.PumpGrid, 3, 1, "1001"))
        Assert.Equal({"Error: " & SemiFull_DATA_Editer_MONKEY125_JB02_PRO.My.Resources.setting_value_over}, seen)
        Assert.Equal(1000D - 21, CDec(f.pumpdata(1, 3)))
        Assert.Equal(1000D - 21, CDec(f.PumpGrid(3, 1).Value))
        Assert.DoesNotContain("*", f.Text)
        seen = Answering(Sub() edit(f.EnrichGrid, 2, 0, "-0.1"))
        Assert.Equal({"Error: " & SemiFull_DATA_Editer_MONKEY125_JB02_PRO.My.Resources.setting_value_under}, seen)
        Assert.Equal(3D, CDec(f.enrichdata(2)))
        ' Accepted input is kept to one decimal place, so 12.34 becomes 12.3, and the title gains
        ' the "*" that a refused edit must not add.
        seen = Answering(Sub() edit(f.EnrichGrid, 2, 0, "12.34"))
        Assert.Empty(seen)
        Assert.Equal(12.3D, CDec(f.enrichdata(2)))
        Assert.EndsWith("*", f.Text)
        ' Each pump window owns a status-bar label carrying its title; closing the window must
        ' remove it.
        Dim labels = Function() App().StatusStrip1.Items.Cast(Of ToolStripItem)().Select(Function(i) i.Text).ToList()
        Assert.Contains(f.Text, labels())
        f.Close()
        Assert.DoesNotContain(f.Text, labels())
    End Sub
End Class
