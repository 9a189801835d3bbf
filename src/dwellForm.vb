Public Class dwellForm
    Inherits System.Windows.Forms.Form
End Class
