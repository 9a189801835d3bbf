Public Class Form25
    Inherits System.Windows.Forms.Form
    Public extension As String
    Public filename As String = ""
End Class
