Partial Public Class TableForm
    Inherits System.Windows.Forms.Form

    Public Property typestring As String
        Get
            Return _typestring
        End Get
        Set(ByVal value As String)
            _typestring = value
        End Set
    End Property

    Public Property writedate As String
        Get
            Return _writedate
        End Get
        Set(ByVal value As String)
            _writedate = value
        End Set
    End Property

    Public Property savedate As String
        Get
            Return _savedate
        End Get
        Set(ByVal value As String)
            _savedate = value
        End Set
    End Property

    Public Property version As String
        Get
            Return _version
        End Get
        Set(ByVal value As String)
            _version = value
        End Set
    End Property

    Public Property model As String
        Get
            Return _model
        End Get
        Set(ByVal value As String)
            _model = value
        End Set
    End Property

    Public Property comment As String
        Get
            Return _comment
        End Get
        Set(ByVal value As String)
            _comment = value
        End Set
    End Property

    Public Property subdata As System.Array
        Get
            Return _subdata
        End Get
        Set(ByVal value As System.Array)
            _subdata = value
        End Set
    End Property

    Public Property subdata2 As System.Array
        Get
            Return _subdata2
        End Get
        Set(ByVal value As System.Array)
            _subdata2 = value
        End Set
    End Property

    Public Property subdata3 As System.Array
        Get
            Return _subdata3
        End Get
        Set(ByVal value As System.Array)
            _subdata3 = value
        End Set
    End Property

    Public Function igtocolorWithArea(ByVal col As Integer, ByVal row As Integer, ByVal saturation As Integer, ByVal dtype As Integer) As Color
        Return Color.White
    End Function
    Public Function idleArea(ByVal col As Integer, ByVal row As Integer, ByVal dtype As Integer) As Boolean
        Return False
    End Function
    Public Function counttocolor(ByVal count As ULong, ByVal saturation As Integer) As Color
        Return Color.White
    End Function
    Public Sub formTitleSet()
    End Sub
    Private Sub childToolStripStatuslabel_Click(ByVal sender As Object, ByVal e As EventArgs)
    End Sub
    Private Sub DataGridView1_CellPainting(ByVal sender As Object, ByVal e As DataGridViewCellPaintingEventArgs)
    End Sub
    Private Sub DataGridViewUserControl1_CellMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs)
    End Sub
    Private Sub DataGridViewUserControl1_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
    End Sub
    Private Sub DataGridViewUserControl1_DataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs)
    End Sub
    Private Sub DataGridViewUserControl1_CellValidating(ByVal sender As Object, ByVal e As DataGridViewCellValidatingEventArgs)
    End Sub
    Private Sub DataGridViewUserControl1_CellParsing(ByVal sender As Object, ByVal e As DataGridViewCellParsingEventArgs)
    End Sub
    Private Sub DataGridViewUserControl1_CellValidated(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
    End Sub
    Private Sub DataGridViewUserControl1_CellFormatting(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs)
    End Sub
    Private Sub DataGridViewUserControl1_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs)
    End Sub
    Private Sub DataGridViewUserControl1_CellBeginEdit(ByVal sender As Object, ByVal e As DataGridViewCellCancelEventArgs)
    End Sub
    Private Sub dataGridViewTextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
    End Sub
End Class
