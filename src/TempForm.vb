Public Class TempForm
    Inherits System.Windows.Forms.Form
    Public subdata2 As Array
    Public dataType As Integer
    Public typestring As String
    Public filename As String
    Public fullpathname As String
    Public writedate As String
    Public savedate As String
    Public version As String
    Public model As String
    Public comment As String
    Public writedmap As Integer
End Class
