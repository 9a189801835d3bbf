Public Class MapSelectForm
    Inherits System.Windows.Forms.Form
    Public mapname As String
    Public check As Integer
    Public result As Integer
End Class
