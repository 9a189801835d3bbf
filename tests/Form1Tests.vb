''' <summary>
''' Checks that text written into memory by StringToByte reads back unchanged through ByteToString.
''' </summary>
Public Class Form1Tests
    <Fact>
    Public Sub StringToByteThenByteToStringGivesTheTextBack()
        Dim f As Form1 = App()
        f.StringToByte(&H600, "Ver 1.2 ÄB", 32)
        Assert.Equal("Ver 1.2 ÄB", f.ByteToString(&H600, 32).TrimEnd(Chr(0), " "c))
    End Sub
End Class
