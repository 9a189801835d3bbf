Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Public Function loadMAP(ByVal filename As String, ByVal create As Boolean, ByVal mode As String, ByVal map As Integer) As Boolean
        Return False
    End Function
End Class
