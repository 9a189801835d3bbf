Public Class ToolsTests
    Private Shared Function Settings() As SemiFull_DATA_Editer_MONKEY125_JB02_PRO.My.MySettings
        Return SemiFull_DATA_Editer_MONKEY125_JB02_PRO.My.MySettings.Default
    End Function

    ''' <summary>Runs the menu item; hands the window of type T to look, returns the windows seen.</summary>
    Private Shared Function Open(Of T As Form)(ByVal item As ToolStripMenuItem, ByVal look As Action(Of T)) As List(Of String)
        Return Answering(Sub() item.PerformClick(),
                         Function(w)
                             ' Windows of other types, such as message boxes, are closed with OK
                             ' without reaching look.
                             If TypeOf w Is T Then look(DirectCast(w, T))
                             Return DialogResult.OK
                         End Function)
    End Function

    <Fact>
    Public Sub MapConfirmListsTheHeaderOfEveryTypeAndSlot()
        Dim f As Form1 = App()
        Dim unit As ControllerStandIn = ConnectTo("TOOLS1")
        Dim expected As New List(Of String)
        ' readTemp is the staging buffer that StringToByte writes into; it is cleared so that no
        ' earlier bytes leak into the headers.
        Array.Clear(f.readTemp, 0, 4096)
        For i As Integer = 0 To MAP_BANK.Count - 1
            ' Every slot gets a second bank except a non-pump type whose MAP_BANK_1 is 0; type 0,
            ' the pump, always gets two.
            For k As Integer = 0 To If(MAP_BANK_1(i) = 0 And i <> 0, 0, 1)
                ' Type 0 takes its addresses from PUMP_BANK and PUMP_BANK1, while the other types
                ' add 1024 to their bank when MAP_HAS2BANK is set.
                Dim bank As Integer = If(i = 0, If(k = 0, PUMP_BANK, PUMP_BANK1), If(k = 0, MAP_BANK(i), MAP_BANK_1(i)) + If(MAP_HAS2BANK(i), 1024, 0))
                Dim texts() As String = {"V" & i & k, "M" & i & k, "D" & i & k, "T" & i & k, "F" & i & k, "C" & i & k}
                Dim places() As Integer = {512, 544, 576, 608, 640, 768}
                Dim sizes() As Integer = {32, 32, 32, 32, 128, 256}
                For n As Integer = 0 To 5
                    ' The six fields lie back to back from 512 to 1024 (32 x 4 + 128 + 256 = 512
                    ' bytes). Each text is tagged with its type and slot, so V01 belongs to type
                    ' 0's second slot.
                    f.StringToByte(places(n), texts(n), sizes(n))
                Next
                Array.Copy(f.readTemp, 512, unit.Memory, bank + 512, 512)
                expected.Add(If(i = 0, PUMP_NAME, MAP_NAME(i)).Trim() & "|" & k & "|" & String.Join("|", texts))
            Next
        Next
        Dim shown As New List(Of String)
        Open(Of MapConfirmForm)(f.MapConfirmToolStripMenuItem,
            Sub(d)
                For Each row As DataGridViewRow In d.MapGridView.Rows
                    shown.Add(String.Join("|", row.Cells.Cast(Of DataGridViewCell)().Select(Function(c) CStr(c.Value))))
                Next
            End Sub)
        f.Disconnect()
        Assert.Equal(14, expected.Count)
        Assert.Equal(expected, shown)
    End Sub

    <Fact>
    Public Sub IgnitionModeWriteSendsTheModeAndAppModeFollows()
        Dim f As Form1 = App()
        Dim unit As ControllerStandIn = ConnectTo("TOOLS2")
        Dim before As Boolean = f.appMode
        ' Both mode registers read 0x10, which the dialog shows as 0010. Choosing index 1 and
        ' writing is expected to send m01:0011 and leave nowMode at 0x11.
        unit.Mode = &H10
        unit.EEPROMMode = &H10
        Dim shownMode As String = ""
        Open(Of IgnitionModeForm)(f.IgnitionModeSettingToolStripMenuItem,
            Sub(m)
                shownMode = m.ModeLabel.Text
                m.ModeComboBox.SelectedIndex = 1
                m.Write_Button.PerformClick()
            End Sub)
        Dim appMode As Boolean = f.appMode
        f.appMode = before
        f.Disconnect()
        Assert.Contains("0010", shownMode)
        Assert.Contains("m01:0011", unit.Commands)
        Assert.Equal(&H11, f.nowMode)
        Assert.True(appMode)
    End Sub

    <Fact>
    Public Sub TestShowsTheSecondStatusFields()
        Dim f As Form1 = App()
        Dim unit As ControllerStandIn = ConnectTo("TOOLS3")
        unit.Status2(0) = &H1234
        ' Grid rows 0 and 16 show these words as four upper-case hex digits.
        unit.Status2(16) = &HABCD
        Dim cells As New List(Of Object)
        Open(Of Status2Form)(f.TestToolStripMenuItem,
            Sub(t)
                cells.Add(t.StatusGridView.Rows(0).Cells(1).Value)
                cells.Add(t.StatusGridView.Rows(16).Cells(1).Value)
            End Sub)
        f.Disconnect()
        Assert.Equal(New Object() {"1234", "ABCD"}, cells)
    End Sub

    <Fact>
    Public Sub LiveValuesReachTpsRevLimitAndReplacer()
        Dim f As Form1 = App()
        Dim unit As ControllerStandIn = ConnectTo("TOOLS4")
        unit.Status(1) = 8000 : unit.Status(2) = 505 : unit.Status(7) = 1000 : unit.Status(8) = 12000
        ' Each value maps to one expected text: Status(2) = 505 shows as 50.5 %, Status(7) = 1000
        ' shows as 100.0 %, and &HFFEC, which is -20 as a signed word, shows as -2.0 deg.
        unit.Status(12) = 2500 : unit.Status(13) = 300 : unit.Status(14) = &HFFEC
        Dim until As Date = Now.AddSeconds(3)
        ' Waits up to three seconds for Form1's igniter value to reach -20, which shows that the
        ' status words have arrived.
        Do While f.nowECUIgniter <> -20 And Now < until
            Application.DoEvents()
        Loop
        Dim hadReplacer As Boolean = Settings().hasReplacer
        ' The replacer dialog opens only with hasReplacer set to True; the last test shows that
        ' False gives a message instead.
        Settings().hasReplacer = True
        Dim texts As New List(Of String)
        Open(Of TpsSettingForm)(f.TPSSettingToolStripMenuItem, Sub(w) texts.AddRange({w.ValueLabels(0).Text, w.ValueLabels(1).Text}))
        Open(Of RevLimitForm)(f.RevLimitToolStripMenuItem, Sub(w) texts.AddRange({w.ValueLabels(0).Text, w.ValueLabels(1).Text}))
        Open(Of ReplacerSettingForm)(f.ReplacerSettingToolStripMenuItem, Sub(w) texts.AddRange({w.ValueLabels(0).Text, w.ValueLabels(1).Text, w.ValueLabels(2).Text}))
        Settings().hasReplacer = hadReplacer
        f.Disconnect()
        Assert.Equal({"Throttle position: 50.5 %", "Adapted throttle: 100.0 %", "Engine speed: 8000 rpm", "Rev limit: 12000 rpm",
                      "ECU injector on time: 2500", "ECU dwell: 300", "ECU igniter: -2.0 deg"}, texts)
    End Sub

    <Fact>
    Public Sub ReplacerWithoutReplacerGivesTheMessageAndNoDialog()
        Dim f As Form1 = App()
        ConnectTo("TOOLS5")
        Dim hadReplacer As Boolean = Settings().hasReplacer
        Settings().hasReplacer = False
        ' look does nothing here; Assert.Single then proves that no window opened besides the
        ' message.
        Dim seen As List(Of String) = Open(Of ReplacerSettingForm)(f.ReplacerSettingToolStripMenuItem, Sub(w) Return)
        Settings().hasReplacer = hadReplacer
        f.Disconnect()
        Assert.Single(seen)
        Assert.Contains("No replacer", seen(0))
    End Sub
End Class
