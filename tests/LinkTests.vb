''' <summary>
''' Drives Form1's serial link against ControllerStandIn ports: connecting, bank write and read,
''' mode reads, live status, and each failure path (bad checksum, socket in use, silent controller,
''' unplugged or blank port, abort). Every test that connects uses a port name of its own. Units
''' persist per name for the whole run, so a test sets a unit's flags around its own calls and
''' clears them again before disconnecting. WaitFor polls, pumping messages, for up to three
''' seconds, for values that arrive through polling rather than from a direct call.
''' </summary>
Public Class LinkTests
    Private Shared Function WaitFor(ByVal done As Func(Of Boolean)) As Boolean
        ' A three-second deadline; each pass pumps messages so timers on the UI thread can run,
        ' and the final check lets a success at the deadline still count.
        Dim until As Date = Date.Now.AddSeconds(3)
        While Not done() AndAlso Date.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
        Return done()
    End Function

    <Fact>
    Public Sub ConnectThenWriteAndReadABankGivesTheBytesBack()
        Dim f As Form1 = App()
        Dim unit As ControllerStandIn = ConnectTo("LINK1")
        Assert.True(f.ConnectToolStripMenuItem.Checked)
        Assert.True(f.DisconnectToolStripMenuItem.Enabled)
        ' The pattern repeats every 251 bytes, not every 256, so a read from the wrong bank offset
        ' shows up; for example, byte 1000 holds 1000 Mod 251 = 247.
        For i As Integer = 0 To 1023
            f.readTemp(i) = CByte(i Mod 251)
        Next
        Assert.True(f.writedata("t", &H2800))
        ' readTemp is cleared first, so a read that put nothing back would fail the checks below.
        Array.Clear(f.readTemp, 0, 4096)
        Assert.True(f.readdata("t", &H2800))
        Assert.Equal(CByte(1000 Mod 251), f.readTemp(1000))
        ' Checks both ends: the read-back buffer, and the unit's memory at &H2800 + 1000.
        Assert.Equal(CByte(1000 Mod 251), unit.Memory(&H2800 + 1000))
        ' A checksum that is not hex fails the read as a checksum error, and frees the link.
        unit.NoisyChecksum = True
        Dim seen As List(Of String) = Answering(Sub() Assert.False(f.readdata("t", &H2800)))
        unit.NoisyChecksum = False
        Assert.Contains(SemiFull_DATA_Editer_MONKEY125_JB02_PRO.My.Resources.Resources.comm_failure_checksum, Assert.Single(seen))
        ' After the failure the link must be free and the wait cursor must be off.
        Assert.False(f.commUse)
        Assert.False(Application.UseWaitCursor)
        f.DisconnectToolStripMenuItem.PerformClick()
        Assert.False(f.ConnectToolStripMenuItem.Checked)
        Assert.Equal(0, f.hComm)
    End Sub

    <Fact>
    Public Sub ConnectReadsTheModeAndSetsAppMode()
        ' ForPort returns the same unit the connect will reach, so modes set before connecting are
        ' the ones the connect reads.
        Dim unit As ControllerStandIn = ControllerStandIn.ForPort("LINK3")
        unit.Mode = 3
        unit.EEPROMMode = 1
        ConnectTo("LINK3")
        Dim f As Form1 = App()
        Assert.Equal(3, f.nowMode)
        Assert.Equal(1, f.EEPROMMode)
        Assert.True(f.appMode)
        ' Changed after connecting, so readmode must fetch it again rather than keep the value
        ' read at connect.
        unit.Mode = 2
        Assert.True(f.readmode())
        Assert.Equal(2, f.nowMode)
        f.Disconnect()
    End Sub

    <Fact>
    Public Sub LiveStatusReachesThePanelInTheChosenUnit()
        Dim unit As ControllerStandIn = ControllerStandIn.ForPort("LINK4")
        ' The status reply encodes each field as four hex digits of its low 16 bits, so -10
        ' travels as FFF6 and must come back negative.
        unit.Status(1) = 4500 : unit.Status(2) = 1234 : unit.Status(7) = 250 : unit.Status(8) = 9000
        unit.Status(9) = -10 : unit.Status(10) = 25 : unit.Status(11) = 1250 : unit.Status(14) = 1000
        ConnectTo("LINK4")
        Dim f As Form1 = App()
        ' These values arrive through polling, not through a direct call, so the test waits for
        ' them.
        Assert.True(WaitFor(Function() f.nowrpm = 4500))
        Assert.Equal(1000, f.nowtps)
        Assert.Equal(250, f.nowRate)
        Assert.Equal(9000, f.revlimit)
        Assert.Equal(-10, f.nowtemp)
        Assert.Equal(900, f.nowECUIgniter)
        Dim panel As StatusPanelForm = f.MdiChildren.OfType(Of StatusPanelForm)().Single()
        f.FahrenheitToolStripMenuItem.PerformClick()
        panel.ShowValues()
        ' -10 °C × 9 / 5 + 32 = 14 °F.
        Assert.Contains("14 °F", panel.ValuesLabel.Text)
        Assert.True(f.FahrenheitToolStripMenuItem.Checked)
        f.CelsiusToolStripMenuItem.PerformClick()
        panel.ShowValues()
        Assert.Contains("-10 °C", panel.ValuesLabel.Text)
        Assert.Contains("4500", panel.ValuesLabel.Text)
        f.Disconnect()
    End Sub

    <Fact>
    Public Sub SocketInUseIsReportedAndLeavesTheDataUntouched()
        Dim f As Form1 = App()
        Dim unit As ControllerStandIn = ConnectTo("LINK2")
        ' A marker byte that a read failing on "socket in use" must leave unchanged.
        f.readTemp(5) = 77
        unit.SocketInUse = True
        Dim seen As List(Of String) = Answering(Sub() Assert.False(f.readdata("t", &H2800)))
        unit.SocketInUse = False
        f.Disconnect()
        Assert.Contains(seen, Function(s) s.Contains("in use"))
        Assert.Equal(77, f.readTemp(5))
    End Sub

    <Fact>
    Public Sub AFailedModeWriteLeavesTheLinkFreeForPolling()
        Dim f As Form1 = App()
        Dim unit As ControllerStandIn = ConnectTo("LINK8")
        unit.SocketInUse = True
        ' A failed mode write must still release the link, so polling can go on.
        Answering(Sub() Assert.False(f.writeMode(1)))
        unit.SocketInUse = False
        Assert.False(f.commUse)
        f.Disconnect()
    End Sub

    <Fact>
    Public Sub ASilentLinkIsReportedAndDisconnects()
        Dim f As Form1 = App()
        Dim unit As ControllerStandIn = ConnectTo("LINK5")
        unit.Silent = True
        ' Every box is answered Cancel, and the link must end disconnected.
        Dim seen As List(Of String) = Answering(Sub() Assert.False(f.readmode()), Function(w) DialogResult.Cancel)
        unit.Silent = False
        Assert.Contains(seen, Function(s) s.Contains(SemiFull_DATA_Editer_MONKEY125_JB02_PRO.My.Resources.Resources.comm_err))
        Assert.False(f.ConnectToolStripMenuItem.Checked)
    End Sub

    <Fact>
    Public Sub CancelledSelectorOrClosedPortConnectsNothing()
        Dim f As Form1 = App()
        Answering(Sub() f.ConnectToolStripMenuItem.PerformClick(), Function(w) DialogResult.Cancel)
        Assert.False(f.ConnectToolStripMenuItem.Checked)
        ' An unplugged unit makes the port refuse to open, and the message must name the port.
        ControllerStandIn.ForPort("LINK6").Unplugged = True
        Dim seen As List(Of String) = Answering(Sub() f.Connect(), Function(w)
                                                                       If TypeOf w Is ConnectForm Then DirectCast(w, ConnectForm).portName = "LINK6"
                                                                       Return DialogResult.OK
                                                                   End Function)
        Assert.False(f.ConnectToolStripMenuItem.Checked)
        Assert.Contains(seen, Function(s) s.Contains("LINK6"))
        ' A blank port name does not open, as on Windows.
        seen = Answering(Sub() f.Connect(), Function(w)
                                                If TypeOf w Is ConnectForm Then DirectCast(w, ConnectForm).portName = ""
                                                Return DialogResult.OK
                                            End Function)
        Assert.False(f.ConnectToolStripMenuItem.Checked)
        Assert.Contains(seen, Function(s) s.Contains("could not be opened"))
    End Sub

    <Fact>
    Public Sub RetryAfterNoAnswerSendsTheCommandInFlightAgain()
        Dim f As Form1 = App()
        Dim unit As ControllerStandIn = ConnectTo("LINK9")
        unit.Memory(&H2800 + 5) = 42
        unit.Silent = True
        ' Retry in the "No answer" box, then OK in ConnectForm with the controller answering again.
        Dim seen As List(Of String) = Answering(Sub() Assert.True(f.readdata("t", &H2800)),
                                                Function(w)
                                                    ' In this single-line If, the colon keeps Return
                                                    ' inside the Then, so ConnectForm gets the port and
                                                    ' OK, while any other box unsilences the unit and
                                                    ' answers Retry.
                                                    If TypeOf w Is ConnectForm Then DirectCast(w, ConnectForm).portName = "LINK9" : Return DialogResult.OK
                                                    unit.Silent = False
                                                    Return DialogResult.Retry
                                                End Function)
        ' Two boxes are seen: the no-answer box and the ConnectForm.
        Assert.Equal(2, seen.Count)
        Assert.Equal(42, f.readTemp(5))
        Assert.True(f.ConnectToolStripMenuItem.Checked)
        ' Retry, then Cancel in ConnectForm: the read fails and leaves the link free.
        unit.Silent = True
        ' Cancel in ConnectForm must fail the read, leave the link not busy and disconnect it.
        seen = Answering(Sub() Assert.False(f.readdata("t", &H2800)), Function(w) If(TypeOf w Is ConnectForm, DialogResult.Cancel, DialogResult.Retry))
        unit.Silent = False
        Assert.False(f.commBusy)
        Assert.False(f.ConnectToolStripMenuItem.Checked)
    End Sub

    <Fact>
    Public Sub AbortStopsARead()
        Dim f As Form1 = App()
        ConnectTo("LINK7")
        ' The timer ticks only while messages are pumped on the UI thread, and then clicks Abort
        ' in any visible progress dialog during the four-bank read.
        Dim t As New Timer With {.Interval = 20}
        AddHandler t.Tick, Sub()
                               For Each d As ProgDialog In Application.OpenForms.OfType(Of ProgDialog)().ToList()
                                   If d.Visible Then d.Abort_Button.PerformClick()
                               Next
                           End Sub
        t.Start()
        Dim seen As List(Of String) = Answering(Sub() Assert.False(f.readdata("t", &H2800, &H2C00, &H3000, &H3400)))
        t.Stop()
        f.Disconnect()
        Assert.Contains(seen, Function(s) s.Contains(SemiFull_DATA_Editer_MONKEY125_JB02_PRO.My.Resources.Resources.title_data_abort))
    End Sub

    <Fact>
    Public Sub LayoutResetPutsThePanelBack()
        Dim f As Form1 = App()
        Dim panel As StatusPanelForm = f.MdiChildren.OfType(Of StatusPanelForm)().Single()
        ' Moved out of place so the reset has something to put back.
        panel.Location = New Point(3, 400)
        f.LayoutResetToolStripMenuItem.PerformClick()
        Assert.Equal(New Point(f.panelform_x, f.panelform_y), panel.Location)
        ' The test expects a reset to set tableForm_h(1) to 560.
        Assert.Equal(560, f.tableForm_h(1))
    End Sub
End Class
