Public Class pumpForm
    Inherits System.Windows.Forms.Form
    Public pumpdata As Array
    Public enrichdata As Array
    Public accelpumpSwitch As Boolean
    Public accelpumpBetween As Decimal
    Public enrichSwitch As Boolean
    Public datatype As String
    Public filename As String
    Public fullpathname As String
    Public writedate As String
    Public savedate As String
    Public version As String
    Public model As String
    Public comment As String
    Public writedmap As Integer
End Class
