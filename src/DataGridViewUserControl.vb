Public Class DataGridViewUserControl
    Inherits System.Windows.Forms.DataGridView
End Class
