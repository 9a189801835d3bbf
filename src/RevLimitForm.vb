''' <summary>
''' Rev limit: the live engine speed and the rev limit that Form1's Timer1 decodes.
''' </summary>
Public Class RevLimitForm
    Inherits LiveValuesForm

    Public Sub New()
        MyBase.New("Rev limit", 2)
    End Sub

    Protected Overrides Function Values() As String()
        Return {"Engine speed: " & Form1.nowrpm & " rpm",
                "Rev limit: " & Form1.revlimit & " rpm"}
    End Function
End Class
