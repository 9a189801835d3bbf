Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ' Default places and sizes of each data type's windows (indexed by dtype), set by
    ' adjform_init.
    Public tableForm_x(8), tableForm_y(8), tableForm_w(8), tableForm_h(8) As Integer
    Public graphForm_w(8), graphForm_h(8) As Integer
    Public subForm_y(8), subForm_h(8), subForm2_y(8), subForm2_h(8) As Integer

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ReDim readTemp(4095)
        ReDim rDATA(99)
        ReDim status_split(17)
        ReDim status2_split(17)
        ReDim confirm_version(MAP_BANK.Count - 1, 1)
        ReDim confirm_model(MAP_BANK.Count - 1, 1)
        ReDim confirm_writedate(MAP_BANK.Count - 1, 1)
        ReDim confirm_datatypestr(MAP_BANK.Count - 1, 1)
        ReDim confirm_filename(MAP_BANK.Count - 1, 1)
        ReDim confirm_comment(MAP_BANK.Count - 1, 1)
        tempmode()
        adjform_init()
        mruList = New CMRmedia.MRUMenu(RecentFilesToolStripMenuItem)
        restoreRecentFiles()
        panelform = New StatusPanelForm()
        panelform.MdiParent = Me
        panelform.Location = New Point(panelform_x, panelform_y)
        panelform.Size = New Size(panelform_w, panelform_h)
        panelform.Show()
    End Sub

    ''' <summary>
    ''' Merges the active editor's menus (File, Edit, View, controller: MergeAction MatchOnly) into
    ''' the main menu, which Mono's MDI does not do by itself; the editor's own strip is hidden.
    ''' </summary>
    Private Sub Form1_MdiChildActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MdiChildActivate
        If mergedChildMenuStrip IsNot Nothing Then ToolStripManager.RevertMerge(MenuStrip1, mergedChildMenuStrip)
        mergedChildMenuStrip = Nothing
        If ActiveMdiChild IsNot Nothing AndAlso ActiveMdiChild.MainMenuStrip IsNot Nothing Then
            mergedChildMenuStrip = ActiveMdiChild.MainMenuStrip
            ToolStripManager.Merge(mergedChildMenuStrip, MenuStrip1)
            mergedChildMenuStrip.Visible = False
        End If
    End Sub
    Private mergedChildMenuStrip As MenuStrip

    ''' <summary>
    ''' Sets the default window places: the map editor at the top left, its chart to its right,
    ''' the sub table windows below it, and the status panel at the right edge.
    ''' </summary>
    Public Sub adjform_init()
        For dtype As Integer = 0 To 8
            tableForm_x(dtype) = 0
            tableForm_y(dtype) = 0
            tableForm_w(dtype) = Math.Min(60 + SPDCOLUM(dtype) * 45, 900)
            tableForm_h(dtype) = If(dtype = 5, 260, 560)
            graphForm_w(dtype) = 360
            graphForm_h(dtype) = 300
            subForm_y(dtype) = tableForm_h(dtype)
            subForm_h(dtype) = 110
            subForm2_y(dtype) = tableForm_h(dtype) + If(ModelSetting.SUBFORM_FLAG(dtype) Or ModelSetting.SUBFORM3_FLAG(dtype), subForm_h(dtype), 0)
            subForm2_h(dtype) = 110
        Next
        panelform_w = 220
        panelform_h = 330
        panelform_x = Math.Max(0, ClientSize.Width - panelform_w - 10)
        panelform_y = graphForm_h(0) + 5
    End Sub

    Private Sub ConnectToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ConnectToolStripMenuItem.Click
        If ConnectToolStripMenuItem.Checked = False Then Connect()
    End Sub

    Private Sub DisconnectToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DisconnectToolStripMenuItem.Click
        Disconnect()
    End Sub

    ''' <summary>
    ''' Connects, then reads the controller's mode; appMode follows bit 0 of the mode (ignition
    ''' type 2 when set, 3 when clear). A failed mode read closes the link again.
    ''' </summary>
    Public Sub Connect()
        If Connect_noModeCheck() = False Then Return
        If readmode() = False Then
            If ConnectToolStripMenuItem.Checked Then Disconnect()
            Return
        End If
        appMode = (nowMode And 1) <> 0
    End Sub

    ''' <summary>
    ''' Asks for the port and socket number (ConnectForm), opens the port into hComm and shows the link
    ''' as connected. Returns False when cancelled or when the port does not open.
    ''' </summary>
    Public Function Connect_noModeCheck() As Boolean
        Dim selector As New ConnectForm
        selector.portName = My.Settings.portName
        selector.socket = My.Settings.socketNo
        Dim answer As DialogResult = selector.ShowDialog()
        Dim port As String = selector.portName
        Dim socket As Integer = selector.socket
        selector.Dispose()
        If answer <> DialogResult.OK Then Return False

        hComm = CreateFile("\\.\" & port, &HC0000000, 0, IntPtr.Zero, 3, 0, IntPtr.Zero)
        If hComm = -1 Then
            hComm = 0
            MessageBox.Show(String.Format(My.Resources.comm_port_failure, port), My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If
        socketNo = socket
        My.Settings.portName = port
        My.Settings.socketNo = socket
        My.Settings.Save()

        ConnectToolStripMenuItem.Checked = True
        ConnectToolStripMenuItem.Enabled = False
        DisconnectToolStripMenuItem.Enabled = True
        ConnectToolStripButton.BackColor = Color.LightGreen
        ConnectToolStripStatusLabel.Text = My.Resources.status_connect_Connect & " " & port
        ConnectToolStripStatusLabel.ForeColor = Color.White
        ConnectToolStripStatusLabel.BackColor = Color.Green
        Timer1.Enabled = True
        Return True
    End Function
End Class
