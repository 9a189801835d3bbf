''' <summary>
''' Replacer setting: the stock ECU's signals as the replacer sees them, which Form1's Timer1
''' decodes (injector on time, dwell, igniter in tenths of a degree).
''' </summary>
Public Class ReplacerSettingForm
    Inherits LiveValuesForm

    Public Sub New()
        MyBase.New("Replacer setting", 3)
    End Sub

    Protected Overrides Function Values() As String()
        Return {"ECU injector on time: " & Form1.nowECUInjecterOn,
                "ECU dwell: " & Form1.nowECUDwell,
                "ECU igniter: " & (Form1.nowECUIgniter / 10).ToString("0.0") & " deg"}
    End Function
End Class
