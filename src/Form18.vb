Public Class Form18
    Inherits System.Windows.Forms.Form
    Public result As String
End Class
