Partial Class TableForm
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TableForm))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileFToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.NewNToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.PropertyPToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripSeparator()
        Me.SaveSToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveAsAToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportCSVToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator()
        Me.PageSettingUToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PreviewVToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PrintPToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripSeparator()
        Me.CloseCToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditEToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UndoUToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RedoRToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem40 = New System.Windows.Forms.ToolStripSeparator()
        Me.CopyCToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PastePToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripSeparator()
        Me.SetValueToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewVToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripSeparator()
        Me.GraphToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DwellToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Subform2ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Subform3ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EnigmaNToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.WriteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VerifyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.UndoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RedoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ChangeValueToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip3 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CopyToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.InsertLineToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteLineToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CopyToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.InsertColumnToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteColumnToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.MapnameToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.SaveDateToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel3 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.WriteDateToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel6 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.CommentToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.UndoToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.RedoToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.CopyToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.PasteToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ValueSetToolStripComboBox = New System.Windows.Forms.ToolStripComboBox()
        Me.ValuesetToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.DecreaseToolStripDropDownButton = New System.Windows.Forms.ToolStripDropDownButton()
        Me.IncreaseToolStripDropDownButton = New System.Windows.Forms.ToolStripDropDownButton()
        Me.MagnificationsToolStripDropDownButton = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.WriteToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.VerifyToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.MonitorToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.FitToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.NewToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.SaveToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.InfoToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.ZoomInToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ZoomOutToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.GraphToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.DwellToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.Subform2ToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.Subform3ToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.ContextMenuStrip3.SuspendLayout()
        Me.ContextMenuStrip2.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        resources.ApplyResources(Me.SplitContainer1, "SplitContainer1")
        Me.SplitContainer1.Name = "SplitContainer1"
        ' It only carries MenuStrip1, whose menus merge into Form1's; Load lays the grid from the
        ' top under ToolStrip1.
        Me.SplitContainer1.Visible = False
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.MenuStrip1)
        '
        'SplitContainer1.Panel2Collapsed
        '
        Me.SplitContainer1.Panel2Collapsed = True
        '
        'MenuStrip1
        '
        resources.ApplyResources(Me.MenuStrip1, "MenuStrip1")
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileFToolStripMenuItem, Me.EditEToolStripMenuItem, Me.ViewVToolStripMenuItem, Me.EnigmaNToolStripMenuItem})
        Me.MenuStrip1.Name = "MenuStrip1"
        '
        'FileFToolStripMenuItem
        '
        Me.FileFToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem3, Me.NewNToolStripMenuItem, Me.ToolStripSeparator8, Me.PropertyPToolStripMenuItem, Me.ToolStripMenuItem5, Me.SaveSToolStripMenuItem, Me.SaveAsAToolStripMenuItem, Me.ExportCSVToolStripMenuItem, Me.ToolStripMenuItem4, Me.PageSettingUToolStripMenuItem, Me.PreviewVToolStripMenuItem, Me.PrintPToolStripMenuItem, Me.ToolStripMenuItem8, Me.CloseCToolStripMenuItem})
        resources.ApplyResources(Me.FileFToolStripMenuItem, "FileFToolStripMenuItem")
        Me.FileFToolStripMenuItem.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.FileFToolStripMenuItem.MergeIndex = 0
        Me.FileFToolStripMenuItem.Name = "FileFToolStripMenuItem"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        resources.ApplyResources(Me.ToolStripMenuItem3, "ToolStripMenuItem3")
        '
        'NewNToolStripMenuItem
        '
        Me.NewNToolStripMenuItem.Name = "NewNToolStripMenuItem"
        resources.ApplyResources(Me.NewNToolStripMenuItem, "NewNToolStripMenuItem")
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        resources.ApplyResources(Me.ToolStripSeparator8, "ToolStripSeparator8")
        '
        'PropertyPToolStripMenuItem
        '
        Me.PropertyPToolStripMenuItem.Name = "PropertyPToolStripMenuItem"
        resources.ApplyResources(Me.PropertyPToolStripMenuItem, "PropertyPToolStripMenuItem")
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        resources.ApplyResources(Me.ToolStripMenuItem5, "ToolStripMenuItem5")
        '
        'SaveSToolStripMenuItem
        '
        Me.SaveSToolStripMenuItem.Name = "SaveSToolStripMenuItem"
        resources.ApplyResources(Me.SaveSToolStripMenuItem, "SaveSToolStripMenuItem")
        '
        'SaveAsAToolStripMenuItem
        '
        Me.SaveAsAToolStripMenuItem.Name = "SaveAsAToolStripMenuItem"
        resources.ApplyResources(Me.SaveAsAToolStripMenuItem, "SaveAsAToolStripMenuItem")
        '
        'ExportCSVToolStripMenuItem
        '
        Me.ExportCSVToolStripMenuItem.Name = "ExportCSVToolStripMenuItem"
        resources.ApplyResources(Me.ExportCSVToolStripMenuItem, "ExportCSVToolStripMenuItem")
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        resources.ApplyResources(Me.ToolStripMenuItem4, "ToolStripMenuItem4")
        '
        'PageSettingUToolStripMenuItem
        '
        Me.PageSettingUToolStripMenuItem.Name = "PageSettingUToolStripMenuItem"
        resources.ApplyResources(Me.PageSettingUToolStripMenuItem, "PageSettingUToolStripMenuItem")
        '
        'PreviewVToolStripMenuItem
        '
        Me.PreviewVToolStripMenuItem.Name = "PreviewVToolStripMenuItem"
        resources.ApplyResources(Me.PreviewVToolStripMenuItem, "PreviewVToolStripMenuItem")
        '
        'PrintPToolStripMenuItem
        '
        Me.PrintPToolStripMenuItem.Name = "PrintPToolStripMenuItem"
        resources.ApplyResources(Me.PrintPToolStripMenuItem, "PrintPToolStripMenuItem")
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        resources.ApplyResources(Me.ToolStripMenuItem8, "ToolStripMenuItem8")
        '
        'CloseCToolStripMenuItem
        '
        Me.CloseCToolStripMenuItem.Name = "CloseCToolStripMenuItem"
        resources.ApplyResources(Me.CloseCToolStripMenuItem, "CloseCToolStripMenuItem")
        '
        'EditEToolStripMenuItem
        '
        Me.EditEToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UndoUToolStripMenuItem, Me.RedoRToolStripMenuItem, Me.ToolStripMenuItem40, Me.CopyCToolStripMenuItem, Me.PastePToolStripMenuItem, Me.ToolStripMenuItem6, Me.SetValueToolStripMenuItem})
        resources.ApplyResources(Me.EditEToolStripMenuItem, "EditEToolStripMenuItem")
        Me.EditEToolStripMenuItem.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.EditEToolStripMenuItem.MergeIndex = 1
        Me.EditEToolStripMenuItem.Name = "EditEToolStripMenuItem"
        '
        'UndoUToolStripMenuItem
        '
        resources.ApplyResources(Me.UndoUToolStripMenuItem, "UndoUToolStripMenuItem")
        ' Undo and Redo start off: saveUndoBuffer and the two commands switch them on.
        Me.UndoUToolStripMenuItem.Enabled = False
        Me.UndoUToolStripMenuItem.Name = "UndoUToolStripMenuItem"
        '
        'RedoRToolStripMenuItem
        '
        resources.ApplyResources(Me.RedoRToolStripMenuItem, "RedoRToolStripMenuItem")
        Me.RedoRToolStripMenuItem.Enabled = False
        Me.RedoRToolStripMenuItem.Name = "RedoRToolStripMenuItem"
        '
        'ToolStripMenuItem40
        '
        Me.ToolStripMenuItem40.Name = "ToolStripMenuItem40"
        resources.ApplyResources(Me.ToolStripMenuItem40, "ToolStripMenuItem40")
        '
        'CopyCToolStripMenuItem
        '
        Me.CopyCToolStripMenuItem.Name = "CopyCToolStripMenuItem"
        resources.ApplyResources(Me.CopyCToolStripMenuItem, "CopyCToolStripMenuItem")
        '
        'PastePToolStripMenuItem
        '
        Me.PastePToolStripMenuItem.Name = "PastePToolStripMenuItem"
        resources.ApplyResources(Me.PastePToolStripMenuItem, "PastePToolStripMenuItem")
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        resources.ApplyResources(Me.ToolStripMenuItem6, "ToolStripMenuItem6")
        '
        'SetValueToolStripMenuItem
        '
        Me.SetValueToolStripMenuItem.Name = "SetValueToolStripMenuItem"
        resources.ApplyResources(Me.SetValueToolStripMenuItem, "SetValueToolStripMenuItem")
        '
        'ViewVToolStripMenuItem
        '
        Me.ViewVToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem7, Me.GraphToolStripMenuItem, Me.DwellToolStripMenuItem, Me.Subform2ToolStripMenuItem, Me.Subform3ToolStripMenuItem})
        resources.ApplyResources(Me.ViewVToolStripMenuItem, "ViewVToolStripMenuItem")
        Me.ViewVToolStripMenuItem.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.ViewVToolStripMenuItem.MergeIndex = 2
        Me.ViewVToolStripMenuItem.Name = "ViewVToolStripMenuItem"
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        resources.ApplyResources(Me.ToolStripMenuItem7, "ToolStripMenuItem7")
        '
        'GraphToolStripMenuItem
        '
        Me.GraphToolStripMenuItem.Name = "GraphToolStripMenuItem"
        resources.ApplyResources(Me.GraphToolStripMenuItem, "GraphToolStripMenuItem")
        '
        'DwellToolStripMenuItem
        '
        Me.DwellToolStripMenuItem.Name = "DwellToolStripMenuItem"
        resources.ApplyResources(Me.DwellToolStripMenuItem, "DwellToolStripMenuItem")
        '
        'Subform2ToolStripMenuItem
        '
        Me.Subform2ToolStripMenuItem.Name = "Subform2ToolStripMenuItem"
        resources.ApplyResources(Me.Subform2ToolStripMenuItem, "Subform2ToolStripMenuItem")
        '
        'Subform3ToolStripMenuItem
        '
        Me.Subform3ToolStripMenuItem.Name = "Subform3ToolStripMenuItem"
        resources.ApplyResources(Me.Subform3ToolStripMenuItem, "Subform3ToolStripMenuItem")
        '
        'EnigmaNToolStripMenuItem
        '
        Me.EnigmaNToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem2, Me.WriteToolStripMenuItem, Me.VerifyToolStripMenuItem})
        resources.ApplyResources(Me.EnigmaNToolStripMenuItem, "EnigmaNToolStripMenuItem")
        Me.EnigmaNToolStripMenuItem.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.EnigmaNToolStripMenuItem.MergeIndex = 3
        Me.EnigmaNToolStripMenuItem.Name = "EnigmaNToolStripMenuItem"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        resources.ApplyResources(Me.ToolStripMenuItem2, "ToolStripMenuItem2")
        '
        'WriteToolStripMenuItem
        '
        Me.WriteToolStripMenuItem.Name = "WriteToolStripMenuItem"
        resources.ApplyResources(Me.WriteToolStripMenuItem, "WriteToolStripMenuItem")
        '
        'VerifyToolStripMenuItem
        '
        Me.VerifyToolStripMenuItem.Name = "VerifyToolStripMenuItem"
        resources.ApplyResources(Me.VerifyToolStripMenuItem, "VerifyToolStripMenuItem")
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.BackColor = System.Drawing.SystemColors.Window
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UndoToolStripMenuItem, Me.RedoToolStripMenuItem, Me.ToolStripMenuItem1, Me.CopyToolStripMenuItem, Me.PasteToolStripMenuItem, Me.ToolStripSeparator5, Me.ChangeValueToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.ShowImageMargin = False
        Me.ContextMenuStrip1.ShowItemToolTips = False
        resources.ApplyResources(Me.ContextMenuStrip1, "ContextMenuStrip1")
        '
        'UndoToolStripMenuItem
        '
        resources.ApplyResources(Me.UndoToolStripMenuItem, "UndoToolStripMenuItem")
        Me.UndoToolStripMenuItem.Enabled = False
        Me.UndoToolStripMenuItem.Name = "UndoToolStripMenuItem"
        '
        'RedoToolStripMenuItem
        '
        resources.ApplyResources(Me.RedoToolStripMenuItem, "RedoToolStripMenuItem")
        Me.RedoToolStripMenuItem.Enabled = False
        Me.RedoToolStripMenuItem.Name = "RedoToolStripMenuItem"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        resources.ApplyResources(Me.ToolStripMenuItem1, "ToolStripMenuItem1")
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        resources.ApplyResources(Me.CopyToolStripMenuItem, "CopyToolStripMenuItem")
        '
        'PasteToolStripMenuItem
        '
        Me.PasteToolStripMenuItem.Name = "PasteToolStripMenuItem"
        resources.ApplyResources(Me.PasteToolStripMenuItem, "PasteToolStripMenuItem")
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        resources.ApplyResources(Me.ToolStripSeparator5, "ToolStripSeparator5")
        '
        'ChangeValueToolStripMenuItem
        '
        Me.ChangeValueToolStripMenuItem.Name = "ChangeValueToolStripMenuItem"
        resources.ApplyResources(Me.ChangeValueToolStripMenuItem, "ChangeValueToolStripMenuItem")
        '
        'ContextMenuStrip3
        '
        Me.ContextMenuStrip3.BackColor = System.Drawing.SystemColors.Window
        Me.ContextMenuStrip3.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopyToolStripMenuItem3, Me.PasteToolStripMenuItem3, Me.ToolStripSeparator7, Me.InsertLineToolStripMenuItem, Me.DeleteLineToolStripMenuItem})
        Me.ContextMenuStrip3.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip3.ShowImageMargin = False
        Me.ContextMenuStrip3.ShowItemToolTips = False
        resources.ApplyResources(Me.ContextMenuStrip3, "ContextMenuStrip3")
        '
        'CopyToolStripMenuItem3
        '
        Me.CopyToolStripMenuItem3.Name = "CopyToolStripMenuItem3"
        resources.ApplyResources(Me.CopyToolStripMenuItem3, "CopyToolStripMenuItem3")
        '
        'PasteToolStripMenuItem3
        '
        Me.PasteToolStripMenuItem3.Name = "PasteToolStripMenuItem3"
        resources.ApplyResources(Me.PasteToolStripMenuItem3, "PasteToolStripMenuItem3")
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        resources.ApplyResources(Me.ToolStripSeparator7, "ToolStripSeparator7")
        '
        'InsertLineToolStripMenuItem
        '
        Me.InsertLineToolStripMenuItem.Name = "InsertLineToolStripMenuItem"
        resources.ApplyResources(Me.InsertLineToolStripMenuItem, "InsertLineToolStripMenuItem")
        '
        'DeleteLineToolStripMenuItem
        '
        Me.DeleteLineToolStripMenuItem.Name = "DeleteLineToolStripMenuItem"
        resources.ApplyResources(Me.DeleteLineToolStripMenuItem, "DeleteLineToolStripMenuItem")
        '
        'ContextMenuStrip2
        '
        Me.ContextMenuStrip2.BackColor = System.Drawing.SystemColors.Window
        Me.ContextMenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopyToolStripMenuItem2, Me.PasteToolStripMenuItem2, Me.ToolStripSeparator6, Me.InsertColumnToolStripMenuItem, Me.DeleteColumnToolStripMenuItem})
        Me.ContextMenuStrip2.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip2.ShowImageMargin = False
        Me.ContextMenuStrip2.ShowItemToolTips = False
        resources.ApplyResources(Me.ContextMenuStrip2, "ContextMenuStrip2")
        '
        'CopyToolStripMenuItem2
        '
        Me.CopyToolStripMenuItem2.Name = "CopyToolStripMenuItem2"
        resources.ApplyResources(Me.CopyToolStripMenuItem2, "CopyToolStripMenuItem2")
        '
        'PasteToolStripMenuItem2
        '
        Me.PasteToolStripMenuItem2.Name = "PasteToolStripMenuItem2"
        resources.ApplyResources(Me.PasteToolStripMenuItem2, "PasteToolStripMenuItem2")
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        resources.ApplyResources(Me.ToolStripSeparator6, "ToolStripSeparator6")
        '
        'InsertColumnToolStripMenuItem
        '
        Me.InsertColumnToolStripMenuItem.Name = "InsertColumnToolStripMenuItem"
        resources.ApplyResources(Me.InsertColumnToolStripMenuItem, "InsertColumnToolStripMenuItem")
        '
        'DeleteColumnToolStripMenuItem
        '
        Me.DeleteColumnToolStripMenuItem.Name = "DeleteColumnToolStripMenuItem"
        resources.ApplyResources(Me.DeleteColumnToolStripMenuItem, "DeleteColumnToolStripMenuItem")
        '
        'Timer1
        '
        Me.Timer1.Interval = 200
        '
        'StatusStrip1
        '
        resources.ApplyResources(Me.StatusStrip1, "StatusStrip1")
        Me.StatusStrip1.BackColor = System.Drawing.Color.White
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.MapnameToolStripStatusLabel, Me.ToolStripStatusLabel2, Me.SaveDateToolStripStatusLabel, Me.ToolStripStatusLabel3, Me.WriteDateToolStripStatusLabel, Me.ToolStripStatusLabel6, Me.CommentToolStripStatusLabel})
        Me.StatusStrip1.Name = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        resources.ApplyResources(Me.ToolStripStatusLabel1, "ToolStripStatusLabel1")
        '
        'MapnameToolStripStatusLabel
        '
        resources.ApplyResources(Me.MapnameToolStripStatusLabel, "MapnameToolStripStatusLabel")
        Me.MapnameToolStripStatusLabel.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.MapnameToolStripStatusLabel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.MapnameToolStripStatusLabel.Name = "MapnameToolStripStatusLabel"
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        resources.ApplyResources(Me.ToolStripStatusLabel2, "ToolStripStatusLabel2")
        '
        'SaveDateToolStripStatusLabel
        '
        resources.ApplyResources(Me.SaveDateToolStripStatusLabel, "SaveDateToolStripStatusLabel")
        Me.SaveDateToolStripStatusLabel.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.SaveDateToolStripStatusLabel.Name = "SaveDateToolStripStatusLabel"
        '
        'ToolStripStatusLabel3
        '
        Me.ToolStripStatusLabel3.Name = "ToolStripStatusLabel3"
        resources.ApplyResources(Me.ToolStripStatusLabel3, "ToolStripStatusLabel3")
        '
        'WriteDateToolStripStatusLabel
        '
        resources.ApplyResources(Me.WriteDateToolStripStatusLabel, "WriteDateToolStripStatusLabel")
        Me.WriteDateToolStripStatusLabel.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.WriteDateToolStripStatusLabel.Name = "WriteDateToolStripStatusLabel"
        '
        'ToolStripStatusLabel6
        '
        Me.ToolStripStatusLabel6.Name = "ToolStripStatusLabel6"
        resources.ApplyResources(Me.ToolStripStatusLabel6, "ToolStripStatusLabel6")
        '
        'CommentToolStripStatusLabel
        '
        Me.CommentToolStripStatusLabel.Name = "CommentToolStripStatusLabel"
        resources.ApplyResources(Me.CommentToolStripStatusLabel, "CommentToolStripStatusLabel")
        '
        'UndoToolStripButton
        '
        Me.UndoToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.UndoToolStripButton, "UndoToolStripButton")
        Me.UndoToolStripButton.Enabled = False
        Me.UndoToolStripButton.Name = "UndoToolStripButton"
        '
        'RedoToolStripButton
        '
        Me.RedoToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.RedoToolStripButton, "RedoToolStripButton")
        Me.RedoToolStripButton.Enabled = False
        Me.RedoToolStripButton.Name = "RedoToolStripButton"
        '
        'CopyToolStripButton
        '
        Me.CopyToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.CopyToolStripButton, "CopyToolStripButton")
        Me.CopyToolStripButton.Name = "CopyToolStripButton"
        '
        'PasteToolStripButton
        '
        Me.PasteToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.PasteToolStripButton, "PasteToolStripButton")
        Me.PasteToolStripButton.Name = "PasteToolStripButton"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        '
        'ValueSetToolStripComboBox
        '
        resources.ApplyResources(Me.ValueSetToolStripComboBox, "ValueSetToolStripComboBox")
        Me.ValueSetToolStripComboBox.Name = "ValueSetToolStripComboBox"
        '
        'ValuesetToolStripButton
        '
        Me.ValuesetToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ValuesetToolStripButton, "ValuesetToolStripButton")
        Me.ValuesetToolStripButton.Name = "ValuesetToolStripButton"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        resources.ApplyResources(Me.ToolStripLabel1, "ToolStripLabel1")
        '
        'DecreaseToolStripDropDownButton
        '
        Me.DecreaseToolStripDropDownButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.DecreaseToolStripDropDownButton, "DecreaseToolStripDropDownButton")
        Me.DecreaseToolStripDropDownButton.Name = "DecreaseToolStripDropDownButton"
        '
        'IncreaseToolStripDropDownButton
        '
        Me.IncreaseToolStripDropDownButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.IncreaseToolStripDropDownButton, "IncreaseToolStripDropDownButton")
        Me.IncreaseToolStripDropDownButton.Name = "IncreaseToolStripDropDownButton"
        '
        'MagnificationsToolStripDropDownButton
        '
        Me.MagnificationsToolStripDropDownButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.MagnificationsToolStripDropDownButton, "MagnificationsToolStripDropDownButton")
        Me.MagnificationsToolStripDropDownButton.Name = "MagnificationsToolStripDropDownButton"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        resources.ApplyResources(Me.ToolStripSeparator2, "ToolStripSeparator2")
        '
        'WriteToolStripButton
        '
        Me.WriteToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.WriteToolStripButton, "WriteToolStripButton")
        Me.WriteToolStripButton.Name = "WriteToolStripButton"
        '
        'VerifyToolStripButton
        '
        Me.VerifyToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.VerifyToolStripButton, "VerifyToolStripButton")
        Me.VerifyToolStripButton.Name = "VerifyToolStripButton"
        '
        'MonitorToolStripButton
        '
        Me.MonitorToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.MonitorToolStripButton, "MonitorToolStripButton")
        Me.MonitorToolStripButton.Name = "MonitorToolStripButton"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        resources.ApplyResources(Me.ToolStripSeparator3, "ToolStripSeparator3")
        '
        'FitToolStripButton
        '
        Me.FitToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.FitToolStripButton, "FitToolStripButton")
        Me.FitToolStripButton.Name = "FitToolStripButton"
        '
        'NewToolStripButton
        '
        Me.NewToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.NewToolStripButton, "NewToolStripButton")
        Me.NewToolStripButton.Name = "NewToolStripButton"
        '
        'SaveToolStripButton
        '
        Me.SaveToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.SaveToolStripButton, "SaveToolStripButton")
        Me.SaveToolStripButton.Name = "SaveToolStripButton"
        '
        'InfoToolStripButton
        '
        Me.InfoToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.InfoToolStripButton, "InfoToolStripButton")
        Me.InfoToolStripButton.Name = "InfoToolStripButton"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        resources.ApplyResources(Me.ToolStripSeparator9, "ToolStripSeparator9")
        '
        'ZoomInToolStripButton
        '
        Me.ZoomInToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ZoomInToolStripButton, "ZoomInToolStripButton")
        Me.ZoomInToolStripButton.Name = "ZoomInToolStripButton"
        '
        'ZoomOutToolStripButton
        '
        Me.ZoomOutToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ZoomOutToolStripButton, "ZoomOutToolStripButton")
        Me.ZoomOutToolStripButton.Name = "ZoomOutToolStripButton"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UndoToolStripButton, Me.RedoToolStripButton, Me.CopyToolStripButton, Me.PasteToolStripButton, Me.ToolStripSeparator1, Me.ValueSetToolStripComboBox, Me.ValuesetToolStripButton, Me.ToolStripLabel1, Me.DecreaseToolStripDropDownButton, Me.IncreaseToolStripDropDownButton, Me.MagnificationsToolStripDropDownButton, Me.ToolStripSeparator2, Me.WriteToolStripButton, Me.VerifyToolStripButton, Me.MonitorToolStripButton, Me.ToolStripSeparator3, Me.NewToolStripButton, Me.SaveToolStripButton, Me.InfoToolStripButton, Me.ToolStripSeparator9, Me.ZoomInToolStripButton, Me.ZoomOutToolStripButton, Me.FitToolStripButton, Me.ToolStripSeparator4, Me.GraphToolStripButton, Me.DwellToolStripButton, Me.Subform2ToolStripButton, Me.Subform3ToolStripButton})
        resources.ApplyResources(Me.ToolStrip1, "ToolStrip1")
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        resources.ApplyResources(Me.ToolStripSeparator4, "ToolStripSeparator4")
        '
        'GraphToolStripButton
        '
        Me.GraphToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.GraphToolStripButton, "GraphToolStripButton")
        Me.GraphToolStripButton.Name = "GraphToolStripButton"
        '
        'DwellToolStripButton
        '
        Me.DwellToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.DwellToolStripButton, "DwellToolStripButton")
        Me.DwellToolStripButton.Name = "DwellToolStripButton"
        '
        'Subform2ToolStripButton
        '
        Me.Subform2ToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.Subform2ToolStripButton, "Subform2ToolStripButton")
        Me.Subform2ToolStripButton.Name = "Subform2ToolStripButton"
        '
        'Subform3ToolStripButton
        '
        Me.Subform3ToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        resources.ApplyResources(Me.Subform3ToolStripButton, "Subform3ToolStripButton")
        Me.Subform3ToolStripButton.Name = "Subform3ToolStripButton"
        '
        'TableForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "TableForm"
        Me.ShowInTaskbar = False
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ContextMenuStrip3.ResumeLayout(False)
        Me.ContextMenuStrip2.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
