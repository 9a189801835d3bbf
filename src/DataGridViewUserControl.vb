''' <summary>
''' The map grid TableForm's Load builds in code and styles itself: a plain DataGridView, so Load
''' can set DataGridView's non-public DoubleBuffered on it.
''' </summary>
Public Class DataGridViewUserControl
    Inherits System.Windows.Forms.DataGridView
End Class
