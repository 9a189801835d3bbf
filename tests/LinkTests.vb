Public Class LinkTests
    <Fact>
    Public Sub ConnectThenWriteAndReadABankGivesTheBytesBack()
        Dim f As Form1 = App()
        Dim unit As ControllerStandIn = ConnectTo("LINK1")
        Assert.True(f.ConnectToolStripMenuItem.Checked)
        For i As Integer = 0 To 1023
            f.readTemp(i) = CByte(i Mod 251)
        Next
        Assert.True(f.writedata("t", &H2800))
        Array.Clear(f.readTemp, 0, 4096)
        Assert.True(f.readdata("t", &H2800))
        Assert.Equal(CByte(1000 Mod 251), f.readTemp(1000))
        Assert.Equal(CByte(1000 Mod 251), unit.Memory(&H2800 + 1000))
        f.Disconnect()
        Assert.False(f.ConnectToolStripMenuItem.Checked)
    End Sub

    <Fact>
    Public Sub SocketInUseIsReported()
        Dim f As Form1 = App()
        Dim unit As ControllerStandIn = ConnectTo("LINK2")
        unit.SocketInUse = True
        Dim seen As List(Of String) = Answering(Sub() Assert.False(f.readdata("t", &H2800)))
        unit.SocketInUse = False
        f.Disconnect()
        Assert.Contains(seen, Function(s) s.Contains("in use"))
    End Sub
End Class
