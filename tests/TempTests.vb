Public Class TempTests
    ' Opens a TempForm as Form1.tempForm_Create does, holding evenly spread values of the type's
    ' range (rounded to the decimals of the type).
    Private Function OpenTemp(ByVal dtype As Integer) As TempForm
        Dim t As New TempForm()
        t.MdiParent = App()
        ' VB sizes an array by its upper bound, so d holds one element more than the column count,
        ' and the loop leaves that last element at zero.
        Dim d(SUBFORM2_COLUM(dtype)) As Decimal
        Dim span As Decimal = SUBFORM2_Y_MAX(dtype) - SUBFORM2_Y_MIN(dtype)
        For i As Integer = 0 To SUBFORM2_COLUM(dtype) - 1
            ' Point i sits i/COLUM of the way up the range: with a minimum of 0, a span of 100 and
            ' 10 columns, point 3 gets 30.
            d(i) = Math.Round(SUBFORM2_Y_MIN(dtype) + span * i / SUBFORM2_COLUM(dtype), 1)
        Next
        t.subdata2 = d
        t.dataType = dtype
        t.typestring = DATATYPE_CONST(dtype)
        t.filename = "temp" & MAP_EXT(dtype)
        t.fullpathname = ""
        t.writedate = ""
        t.savedate = ""
        t.version = "v1.0"
        t.model = "M1"
        t.comment = "test " & dtype
        t.Show()
        Return t
    End Function

    Private Function Word(ByVal unit As ControllerStandIn, ByVal adr As Integer) As Integer
        Dim w As Integer = unit.Memory(adr) * 256 + unit.Memory(adr + 1)
        ' Words of 32768 and above are negative in two's complement: bytes FF FE give 65534, which
        ' is read as -2.
        Return If(w >= 32768, w - 65536, w)
    End Function

    <Fact>
    Public Sub WriteOfEachTypeVerifiesAndStoresSignedWordsAt384()
        Dim unit As ControllerStandIn = ConnectTo("TEMP1")
        For Each dtype As Integer In {4, 7, 8}
            Dim t As TempForm = OpenTemp(dtype)
            Dim seen As List(Of String) = Answering(Sub() t.WriteToolStripMenuItem.PerformClick())
            Assert.Single(seen)
            Assert.Contains("Write complete", seen(0))
            For i As Integer = 0 To SUBFORM2_COLUM(dtype) - 1
                ' Each point is stored as a two-byte word, 384 bytes into the type's bank, holding
                ' its value times the point adjust; with an adjust of 10, a value of 12.3 would be
                ' stored as 123.
                Assert.Equal(CInt(t.subdata2(i) * SUBFORM2_POINTADJUST(dtype)), Word(unit, MAP_BANK(dtype) + 384 + i * 2))
            Next
            t.Close()
        Next
        App().Disconnect()
    End Sub

    <Fact>
    Public Sub VerifyReportsAValueChangedOnTheController()
        Dim unit As ControllerStandIn = ConnectTo("TEMP2")
        Dim t As TempForm = OpenTemp(8)
        Answering(Sub() Assert.True(App().WriteTempData(t)))
        ' Raising the low byte of point 3's word adds one raw step, which the verify then reports
        ' as 0.1 more.
        unit.Memory(MAP_BANK(8) + 384 + 3 * 2 + 1) += CByte(1)
        Dim seen As List(Of String) = Answering(Sub() t.VerifyToolStripMenuItem.PerformClick())
        Assert.Single(seen)
        ' Point 3 of the intake air axis is -20 + 3 x 10 = 10; its value -20 now reads -19.9.
        Assert.Contains("POINT=10 Data=-20 Read=-19.9", seen(0))
        t.Close()
        App().Disconnect()
    End Sub

    <Fact>
    Public Sub BatchWriteThenVerifyAgreeSilently()
        ConnectTo("TEMP3")
        Dim d() As Decimal = {0, 0.25D, 0.5D, 1, 1.5D, 2, 3, 4, 5, 0}
        Dim seen As List(Of String) = Answering(
            Sub()
                Assert.True(App().tempForm_Write(d, 7, "DEADTIME", "b.dtm", "", "", "", "v", "m", "c", 0))
                Assert.True(App().tempForm_Verify(d, 7, "DEADTIME", "b.dtm", "", "", "", "v", "m", "c", 0, False, True))
            End Sub)
        Assert.Empty(seen)
        App().Disconnect()
    End Sub

    <Fact>
    Public Sub EditLandsInSubdata2AndOneOutsideTheLimitsIsRefused()
        Dim labels As Integer = App().StatusStrip1.Items.Count
        Dim t As TempForm = OpenTemp(4)
        Assert.Equal(labels + 1, App().StatusStrip1.Items.Count)
        Dim g As DataGridView = t.DataGridView1
        g.CurrentCell = g(2, 0)
        g.BeginEdit(True)
        g.EditingControl.Text = "301"
        ' The refused value raises a modal box, so EndEdit runs under Answering; otherwise that
        ' box would block the call.
        Dim seen As List(Of String) = Answering(Sub() Assert.False(g.EndEdit()))
        Assert.Single(seen)
        Assert.Contains("above the maximum", seen(0))
        Assert.Equal(CDec(t.subdata2(2)), CDec(g(2, 0).Value))
        Assert.EndsWith(t.filename, t.Text)
        g.EditingControl.Text = "12.34"
        Assert.True(g.EndEdit())
        Assert.Equal(12.3D, CDec(t.subdata2(2)))
        Assert.EndsWith(" *", t.Text)
        t.Close()
        Assert.Equal(labels, App().StatusStrip1.Items.Count)
    End Sub
End Class
