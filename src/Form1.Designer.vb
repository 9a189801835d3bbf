<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NewNToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenOToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RecentFilesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ControllerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ReadInjectionAdjToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReadInjectionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReadIgnitionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReadIgnitionAdjToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReadIgnitionLimitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReadTimingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReadPumpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MapConfirmToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TPSSettingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RevLimitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TestToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReplacerSettingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents IgnitionModeSettingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WindowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CascadeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HorizontalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VerticalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents LayoutResetToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ConnectToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ConnectToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewNToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenOToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RecentFilesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CelsiusToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FahrenheitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ControllerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConnectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DisconnectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ReadInjectionAdjToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReadInjectionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReadIgnitionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReadIgnitionAdjToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReadIgnitionLimitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReadTimingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReadPumpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.MapConfirmToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TPSSettingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RevLimitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TestToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReplacerSettingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.IgnitionModeSettingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WindowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CascadeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HorizontalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VerticalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.LayoutResetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        Me.NewNToolStripMenuItem.Name = "NewNToolStripMenuItem"
        Me.NewNToolStripMenuItem.Text = "&New..."
        Me.OpenOToolStripMenuItem.Name = "OpenOToolStripMenuItem"
        Me.OpenOToolStripMenuItem.Text = "&Open..."
        Me.RecentFilesToolStripMenuItem.Name = "RecentFilesToolStripMenuItem"
        Me.RecentFilesToolStripMenuItem.Text = "&Recent files"
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Text = "&File"
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewNToolStripMenuItem, Me.OpenOToolStripMenuItem, Me.RecentFilesToolStripMenuItem})
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        Me.EditToolStripMenuItem.Text = "&Edit"
        Me.CelsiusToolStripMenuItem.Name = "CelsiusToolStripMenuItem"
        Me.CelsiusToolStripMenuItem.Text = "&Celsius"
        Me.FahrenheitToolStripMenuItem.Name = "FahrenheitToolStripMenuItem"
        Me.FahrenheitToolStripMenuItem.Text = "&Fahrenheit"
        Me.ViewToolStripMenuItem.Name = "ViewToolStripMenuItem"
        Me.ViewToolStripMenuItem.Text = "&View"
        Me.ViewToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CelsiusToolStripMenuItem, Me.FahrenheitToolStripMenuItem})
        Me.ConnectToolStripMenuItem.Name = "ConnectToolStripMenuItem"
        Me.ConnectToolStripMenuItem.Text = "&Connect"
        Me.DisconnectToolStripMenuItem.Name = "DisconnectToolStripMenuItem"
        Me.DisconnectToolStripMenuItem.Text = "&Disconnect"
        Me.ReadInjectionAdjToolStripMenuItem.Name = "ReadInjectionAdjToolStripMenuItem"
        Me.ReadInjectionAdjToolStripMenuItem.Text = "Read Injection adjust map"
        Me.ReadInjectionToolStripMenuItem.Name = "ReadInjectionToolStripMenuItem"
        Me.ReadInjectionToolStripMenuItem.Text = "Read Injection map"
        Me.ReadIgnitionToolStripMenuItem.Name = "ReadIgnitionToolStripMenuItem"
        Me.ReadIgnitionToolStripMenuItem.Text = "Read Ignition map"
        Me.ReadIgnitionAdjToolStripMenuItem.Name = "ReadIgnitionAdjToolStripMenuItem"
        Me.ReadIgnitionAdjToolStripMenuItem.Text = "Read Ignition adjust map"
        Me.ReadIgnitionLimitToolStripMenuItem.Name = "ReadIgnitionLimitToolStripMenuItem"
        Me.ReadIgnitionLimitToolStripMenuItem.Text = "Read Ignition limit map"
        Me.ReadTimingToolStripMenuItem.Name = "ReadTimingToolStripMenuItem"
        Me.ReadTimingToolStripMenuItem.Text = "Read Injection timing"
        Me.ReadPumpToolStripMenuItem.Name = "ReadPumpToolStripMenuItem"
        Me.ReadPumpToolStripMenuItem.Text = "Read Accel pump"
        Me.MapConfirmToolStripMenuItem.Name = "MapConfirmToolStripMenuItem"
        Me.MapConfirmToolStripMenuItem.Text = "&Map confirm..."
        Me.TPSSettingToolStripMenuItem.Name = "TPSSettingToolStripMenuItem"
        Me.TPSSettingToolStripMenuItem.Text = "&TPS setting..."
        Me.RevLimitToolStripMenuItem.Name = "RevLimitToolStripMenuItem"
        Me.RevLimitToolStripMenuItem.Text = "&Rev limit..."
        Me.TestToolStripMenuItem.Name = "TestToolStripMenuItem"
        Me.TestToolStripMenuItem.Text = "T&est..."
        Me.ReplacerSettingToolStripMenuItem.Name = "ReplacerSettingToolStripMenuItem"
        Me.ReplacerSettingToolStripMenuItem.Text = "R&eplacer setting..."
        Me.IgnitionModeSettingToolStripMenuItem.Name = "IgnitionModeSettingToolStripMenuItem"
        Me.IgnitionModeSettingToolStripMenuItem.Text = "&Ignition mode setting..."
        Me.ControllerToolStripMenuItem.Name = "ControllerToolStripMenuItem"
        Me.ControllerToolStripMenuItem.Text = "Semi-Full (&N)"
        Me.ControllerToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ConnectToolStripMenuItem, Me.DisconnectToolStripMenuItem, Me.ToolStripSeparator1, Me.ReadInjectionAdjToolStripMenuItem, Me.ReadInjectionToolStripMenuItem, Me.ReadIgnitionToolStripMenuItem, Me.ReadIgnitionAdjToolStripMenuItem, Me.ReadIgnitionLimitToolStripMenuItem, Me.ReadTimingToolStripMenuItem, Me.ReadPumpToolStripMenuItem, Me.ToolStripSeparator2, Me.MapConfirmToolStripMenuItem, Me.TPSSettingToolStripMenuItem, Me.RevLimitToolStripMenuItem, Me.TestToolStripMenuItem, Me.ReplacerSettingToolStripMenuItem, Me.IgnitionModeSettingToolStripMenuItem})
        Me.CascadeToolStripMenuItem.Name = "CascadeToolStripMenuItem"
        Me.CascadeToolStripMenuItem.Text = "&Cascade"
        Me.HorizontalToolStripMenuItem.Name = "HorizontalToolStripMenuItem"
        Me.HorizontalToolStripMenuItem.Text = "&Horizontal"
        Me.VerticalToolStripMenuItem.Name = "VerticalToolStripMenuItem"
        Me.VerticalToolStripMenuItem.Text = "&Vertical"
        Me.LayoutResetToolStripMenuItem.Name = "LayoutResetToolStripMenuItem"
        Me.LayoutResetToolStripMenuItem.Text = "&Layout reset"
        Me.WindowToolStripMenuItem.Name = "WindowToolStripMenuItem"
        Me.WindowToolStripMenuItem.Text = "&Window"
        Me.WindowToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CascadeToolStripMenuItem, Me.HorizontalToolStripMenuItem, Me.VerticalToolStripMenuItem, Me.ToolStripSeparator3, Me.LayoutResetToolStripMenuItem})
        Me.CelsiusToolStripMenuItem.CheckOnClick = False
        Me.DisconnectToolStripMenuItem.Enabled = False
        Me.RecentFilesToolStripMenuItem.Enabled = False
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.EditToolStripMenuItem, Me.ViewToolStripMenuItem, Me.ControllerToolStripMenuItem, Me.WindowToolStripMenuItem})
        Me.MenuStrip1.MdiWindowListItem = Me.WindowToolStripMenuItem
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.ConnectToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ConnectToolStripButton.Name = "ConnectToolStripButton"
        Me.ConnectToolStripButton.Text = "Connect"
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ConnectToolStripButton})
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ConnectToolStripStatusLabel.BackColor = System.Drawing.Color.LightGray
        Me.ConnectToolStripStatusLabel.Name = "ConnectToolStripStatusLabel"
        Me.ConnectToolStripStatusLabel.Text = "Disconnected"
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ConnectToolStripStatusLabel})
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.Timer1.Interval = 200
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1260, 880)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.IsMdiContainer = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "Form1"
        Me.Text = "Semi-Full DATA Editor"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class
