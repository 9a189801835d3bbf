''' <summary>
''' The link selector: the serial port (the machine's ports and the last one used) and the
''' controller's socket number.
''' </summary>
Public Class ConnectForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents PortComboBox As New ComboBox
    Friend WithEvents SocketNumericUpDown As New NumericUpDown
    Friend WithEvents OK_Button As New Button
    Friend WithEvents Cancel_Button As New Button

    Public Property portName As String
        Get
            Return PortComboBox.Text.Trim()
        End Get
        Set(ByVal value As String)
            PortComboBox.Text = value
        End Set
    End Property

    Public Property socket As Integer
        Get
            Return CInt(SocketNumericUpDown.Value)
        End Get
        Set(ByVal value As Integer)
            SocketNumericUpDown.Value = Math.Max(0, Math.Min(99, value))
        End Set
    End Property

    Public Sub New()
        Text = "Connect"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(260, 110)
        Dim portLabel As New Label With {.Text = "Port", .Location = New Point(10, 14), .AutoSize = True}
        Dim socketLabel As New Label With {.Text = "Socket", .Location = New Point(10, 44), .AutoSize = True}
        PortComboBox.SetBounds(80, 10, 170, 24)
        For Each p As String In System.IO.Ports.SerialPort.GetPortNames()
            PortComboBox.Items.Add(p)
        Next
        SocketNumericUpDown.SetBounds(80, 40, 60, 24)
        SocketNumericUpDown.Maximum = 99
        OK_Button.Text = "OK"
        OK_Button.DialogResult = DialogResult.OK
        OK_Button.SetBounds(90, 75, 75, 26)
        Cancel_Button.Text = "Cancel"
        Cancel_Button.DialogResult = DialogResult.Cancel
        Cancel_Button.SetBounds(175, 75, 75, 26)
        AcceptButton = OK_Button
        CancelButton = Cancel_Button
        Controls.AddRange(New Control() {portLabel, socketLabel, PortComboBox, SocketNumericUpDown, OK_Button, Cancel_Button})
    End Sub
End Class
