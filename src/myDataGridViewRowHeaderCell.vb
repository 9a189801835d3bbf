Public Class myDataGridViewRowHeaderCell
    Inherits System.Windows.Forms.DataGridViewRowHeaderCell
End Class
