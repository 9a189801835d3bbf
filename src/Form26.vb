Public Class Form26
    Inherits System.Windows.Forms.Form
End Class
