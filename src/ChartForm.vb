Public Class ChartForm
    Inherits System.Windows.Forms.Form
End Class
