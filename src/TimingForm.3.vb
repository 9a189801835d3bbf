Partial Public Class TimingForm
    Inherits System.Windows.Forms.Form

    Public Property dataType As Integer
        Get
            Return _dataType
        End Get
        Set(ByVal value As Integer)
            _dataType = value
        End Set
    End Property

    Public Property saveFlag As Boolean
        Get
            Return _saveFlag
        End Get
        Set(ByVal value As Boolean)
            _saveFlag = value
        End Set
    End Property

    Public Property typestring As String
        Get
            Return _typestring
        End Get
        Set(ByVal value As String)
            _typestring = value
        End Set
    End Property

    Public Property filename As String
        Get
            Return _filename
        End Get
        Set(ByVal value As String)
            _filename = value
        End Set
    End Property

    Public Property fullpathname As String
        Get
            Return _fullpathname
        End Get
        Set(ByVal value As String)
            _fullpathname = value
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

    Public Property maindata As System.Array
        Get
            Return _maindata
        End Get
        Set(ByVal value As System.Array)
            _maindata = value
        End Set
    End Property

    Public Property openCamAngle As Decimal
        Get
            Return _openCamAngle
        End Get
        Set(ByVal value As Decimal)
            _openCamAngle = value
        End Set
    End Property

    Public Property closeCamAngle As Decimal
        Get
            Return _closeCamAngle
        End Get
        Set(ByVal value As Decimal)
            _closeCamAngle = value
        End Set
    End Property

    Public Sub calcAngleTime()
    End Sub
End Class
