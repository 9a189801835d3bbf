Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Public Function loadMAP(ByVal filename As String, ByVal create As Boolean, ByVal mode As String, ByVal map As Integer) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Saves an editor (TableForm, TimingForm, pumpForm or TempForm) to its file; saveAs, or no
    ''' full path yet, asks for the path first.
    ''' </summary>
    Public Function SaveMapFile(ByVal childFrm As Form, ByVal saveAs As Boolean) As Boolean
        Return False
    End Function
End Class
