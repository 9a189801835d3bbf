' STAND-IN: the Win32 serial functions of kernel32 that the link code calls. This machine has
' no kernel32, so these hand each written command to the ControllerStandIn of the port and queue
' its reply for ReadFile.
Public Structure COMSTAT
    Public fCtsHold As Integer
    Public cbInQue As Integer
    Public cbOutQue As Integer
End Structure

Public Module Kernel32
    Public Const PURGE_TXABORT As Integer = 1
    Public Const PURGE_RXABORT As Integer = 2
    Public Const PURGE_TXCLEAR As Integer = 4
    Public Const PURGE_RXCLEAR As Integer = 8
    Public Const INVALID_HANDLE_VALUE As Integer = -1

    Private Class PortHandle
        Public Unit As ControllerStandIn
        Public ReadOnly Pending As New List(Of Byte)
    End Class

    Private ReadOnly openPorts As New Dictionary(Of Integer, PortHandle)
    Private nextHandle As Integer = 100

    Public Function CreateFile(ByVal lpFileName As String, ByVal dwDesiredAccess As Integer, ByVal dwShareMode As Integer, ByVal lpSecurityAttributes As IntPtr, ByVal dwCreationDisposition As Integer, ByVal dwFlagsAndAttributes As Integer, ByVal hTemplateFile As IntPtr) As Integer
        Dim portName As String = If(lpFileName, "").Replace("\\.\", "")
        If String.IsNullOrWhiteSpace(portName) Then Return INVALID_HANDLE_VALUE
        Dim unit As ControllerStandIn = ControllerStandIn.ForPort(portName)
        ' Access, share and creation arguments are ignored, so a port that already has a handle
        ' gets a second one here, where Windows refuses a second open of a serial port.
        If unit.Unplugged Then Return INVALID_HANDLE_VALUE
        nextHandle += 1
        openPorts(nextHandle) = New PortHandle With {.Unit = unit}
        Return nextHandle
    End Function

    Public Function WriteFile(ByVal hFile As Integer, ByVal lpBuffer As String, ByVal nNumberOfBytesToWrite As Integer, ByRef lpNumberOfBytesWritten As Integer, ByVal lpOverlapped As IntPtr) As Boolean
        lpNumberOfBytesWritten = 0
        If Not openPorts.ContainsKey(hFile) Then Return False
        Dim text As String = lpBuffer.Substring(0, Math.Min(nNumberOfBytesToWrite, lpBuffer.Length))
        openPorts(hFile).Pending.AddRange(openPorts(hFile).Unit.Answer(text))
        lpNumberOfBytesWritten = text.Length
        Return True
    End Function

    Public Function ReadFile(ByVal hFile As Integer, ByVal lpBuffer As Byte(), ByVal nNumberOfBytesToRead As Integer, ByRef lpNumberOfBytesRead As Integer, ByVal lpOverlapped As IntPtr) As Boolean
        lpNumberOfBytesRead = 0
        If Not openPorts.ContainsKey(hFile) Then Return False
        Dim pending As List(Of Byte) = openPorts(hFile).Pending
        lpNumberOfBytesRead = Math.Min(Math.Min(nNumberOfBytesToRead, pending.Count), lpBuffer.Length)
        pending.CopyTo(0, lpBuffer, 0, lpNumberOfBytesRead)
        pending.RemoveRange(0, lpNumberOfBytesRead)
        Return True
    End Function

    Public Function ClearCommError(ByVal hFile As Integer, ByRef lpErrors As Integer, ByRef lpStat As COMSTAT) As Boolean
        ' Line errors are always reported as none here, unlike the real ClearCommError.
        lpErrors = 0
        If Not openPorts.ContainsKey(hFile) Then
            lpStat.cbInQue = 0
            Return False
        End If
        lpStat.cbInQue = openPorts(hFile).Pending.Count
        Return True
    End Function

    Public Function PurgeComm(ByVal hFile As Integer, ByVal dwFlags As Integer) As Boolean
        If Not openPorts.ContainsKey(hFile) Then Return False
        If (dwFlags And PURGE_RXCLEAR) <> 0 Then openPorts(hFile).Pending.Clear()
        Return True
    End Function

    Public Function CloseHandle(ByVal hObject As Integer) As Boolean
        Return openPorts.Remove(hObject)
    End Function
End Module
