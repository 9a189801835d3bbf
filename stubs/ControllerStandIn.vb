' STAND-IN: the engine controller (a device) at the far end of the serial link. This machine
' has no controller, so this class plays its part: one per port name, each with a 64 KiB memory,
' a 1 KiB staging buffer, a mode pair and two status records, kept while the program runs (a
' reconnect sees what was written). It answers the link commands with their real checksums.
Public Class ControllerStandIn
    Private Shared ReadOnly units As New Dictionary(Of String, ControllerStandIn)(StringComparer.OrdinalIgnoreCase)

    Public ReadOnly Memory(65535) As Byte
    Public ReadOnly Staging(1023) As Byte
    Public Mode As Integer
    Public EEPROMMode As Integer
    Public ReadOnly Status(17) As Integer
    Public ReadOnly Status2(17) As Integer
    ' Set by a test: a port that will not open, a socket held by another program ("E1"), a
    ' controller that does not answer at all, or read replies whose checksum arrives garbled.
    Public Unplugged As Boolean
    Public SocketInUse As Boolean
    Public Silent As Boolean
    Public NoisyChecksum As Boolean
    Public ReadOnly Commands As New List(Of String)

    Public Shared Function ForPort(ByVal portName As String) As ControllerStandIn
        SyncLock units
            If Not units.ContainsKey(portName) Then units(portName) = New ControllerStandIn()
            Return units(portName)
        End SyncLock
    End Function

    ''' <summary>The reply to one command, or an empty array when none is sent.</summary>
    Public Function Answer(ByVal command As String) As Byte()
        Commands.Add(command)
        If Silent OrElse command.Length < 3 Then Return New Byte() {}
        If SocketInUse Then Return System.Text.Encoding.ASCII.GetBytes("E1")
        Dim args As String = command.Substring(3).TrimStart(":"c)
        Dim reply As String
        Select Case command(0)
            Case "q"c
                Return New Byte() {}
            Case "r"c
                Dim address As Integer = Convert.ToInt32(args, 16)
                reply = "R" & args & ":"
                For i As Integer = 0 To 31
                    reply &= Memory((address + i) And &HFFFF).ToString("X2")
                Next
                reply &= If(NoisyChecksum, "G?Z!", Sum(reply, 70).ToString("X4"))
            Case "b"c
                Dim parts() As String = args.Split(":"c)
                Dim offset As Integer = Convert.ToInt32(parts(0), 16)
                Dim count As Integer = Convert.ToInt32(parts(1), 16)
                For i As Integer = 0 To count - 1
                    Staging((offset + i) And &H3FF) = Convert.ToByte(parts(2).Substring(i * 2, 2), 16)
                Next
                reply = "B" & parts(0) & ":" & Sum(command, command.Length).ToString("X4")
            Case "w"c
                Array.Copy(Staging, 0, Memory, Convert.ToInt32(args, 16), 1024)
                reply = "W" & args & vbCr
            Case "m"c
                If args <> "" Then Mode = Convert.ToInt32(args, 16)
                reply = "M" & Mode.ToString("X4") & "," & EEPROMMode.ToString("X4")
            Case "s"c, "t"c
                Dim fields() As Integer = If(command(0) = "s"c, Status, Status2)
                reply = Char.ToUpper(command(0))
                For Each v As Integer In fields
                    reply &= (v And &HFFFF).ToString("X4")
                Next
                reply = reply.PadRight(70, "0"c).Substring(0, 70)
            Case Else
                reply = "E2"
        End Select
        Return System.Text.Encoding.ASCII.GetBytes(reply)
    End Function

    Private Shared Function Sum(ByVal text As String, ByVal count As Integer) As Integer
        Dim total As Integer = 0
        For i As Integer = 0 To count - 1
            total += AscW(text(i))
        Next
        Return total And &HFFFF
    End Function
End Class
