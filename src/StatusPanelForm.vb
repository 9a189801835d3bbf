''' <summary>
''' The status panel: the live values Form1's Timer1 decodes from the controller's status
''' while connected, temperatures in the unit My.Settings.unitTemperature picks.
''' </summary>
Public Class StatusPanelForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents Timer1 As New Timer With {.Interval = 200}
    Friend ValuesLabel As New Label

    Public Sub New()
        Text = "Status"
        StartPosition = FormStartPosition.Manual
        FormBorderStyle = FormBorderStyle.SizableToolWindow
        ' The panel stays for the program's lifetime, so it has no close box.
        ControlBox = False
        ValuesLabel.Dock = DockStyle.Fill
        ValuesLabel.Font = New Font(FontFamily.GenericMonospace, 9.0!)
        Controls.Add(ValuesLabel)
        ShowValues()
        Timer1.Start()
    End Sub

    ''' <summary>Converts a temperature in °C to the unit chosen in the settings.</summary>
    Public Shared Function TemperatureText(ByVal celsius As Integer) As String
        If My.Settings.unitTemperature Then Return (celsius * 9 / 5 + 32).ToString("0") & " °F"
        Return celsius & " °C"
    End Function

    Public Sub ShowValues()
        Dim f As Form1 = Form1
        If Not f.commOK Then
            ValuesLabel.Text = My.Resources.status_connect_Disconnect
            Return
        End If
        ValuesLabel.Text = "Rpm        " & f.nowrpm & vbLf &
            "Throttle   " & (f.nowtps / 10).ToString("0.0") & " %" & vbLf &
            "Adapted    " & (f.nowRate / 10).ToString("0.0") & " %" & vbLf &
            "Rev limit  " & f.revlimit & vbLf &
            "Temp.      " & TemperatureText(f.nowtemp) & vbLf &
            "Intake air " & TemperatureText(f.nowkion) & vbLf &
            "Voltage    " & (f.nowVolt / 100).ToString("0.00") & " V" & vbLf &
            "Injector   " & (f.nowECUInjecterOn / 1000).ToString("0.000") & " ms" & vbLf &
            "Ignition   " & (f.nowECUIgniter / 10).ToString("0.0") & " °" & vbLf &
            "Dwell      " & (f.nowECUDwell / 100).ToString("0.00") & " ms"
    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer1.Tick
        ShowValues()
    End Sub
End Class
