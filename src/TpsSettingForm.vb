''' <summary>
''' TPS setting: the live throttle position and the adapted throttle position that Form1's
''' Timer1 decodes (0-1000), shown in percent.
''' </summary>
Public Class TpsSettingForm
    Inherits LiveValuesForm

    Public Sub New()
        MyBase.New("TPS setting", 2)
    End Sub

    Protected Overrides Function Values() As String()
        Return {"Throttle position: " & (Form1.nowtps / 10).ToString("0.0") & " %",
                "Adapted throttle: " & (Form1.nowRate / 10).ToString("0.0") & " %"}
    End Function
End Class
