Partial Public Class TableForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Must be set before the form loads; Load uses it to index every per-type setting, and the
    ''' icon choice below covers values 0 to 3.
    ''' </summary>
    Public Property dataType As Integer
    Public Property saveFlag As Boolean '保存されている場合:true 編集などで保存されていない場合:false
    Public Property filename As String
    Public Property fullpathname As String
    ''' <summary>
    ''' Read late-bound as maindata(i, j), so it must be a two-dimensional array assigned before
    ''' Load.
    ''' </summary>
    Public Property maindata As Array

#Region "Style"
    '-----------------------------------------------------------------------------------
    ' FORM LOAD
    '-----------------------------------------------------------------------------------
    Private Sub TableForm_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load


        '------------------------------------------------------------------------------
        ' PROPERTY SETTING
        '------------------------------------------------------------------------------
        'set doublebuffer true in Datagridview. it is not shown in property
        Dim dgvType As Type = GetType(DataGridView)
        Dim pi As System.Reflection.PropertyInfo
        pi = dgvType.GetProperty("DoubleBuffered", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        ' Change global Q or SQ
        Me.EnigmaNToolStripMenuItem.Text = String.Format(Me.EnigmaNToolStripMenuItem.Text, "Semi-Full")
        ' Each of these texts is used as a format string with {0} replaced by "Semi-Full"; a
        ' literal brace in the designer text would need doubling or String.Format throws.
        Me.WriteToolStripButton.Text = String.Format(Me.WriteToolStripButton.Text, "Semi-Full")
        Me.VerifyToolStripButton.Text = String.Format(Me.VerifyToolStripButton.Text, "Semi-Full")
        Me.WriteToolStripButton.ToolTipText = String.Format(Me.WriteToolStripButton.ToolTipText, "Semi-Full")
        Me.VerifyToolStripButton.ToolTipText = String.Format(Me.VerifyToolStripButton.ToolTipText, "Semi-Full")

        'undo,redo mem initializating
        tableUndoHistory = 0
        tableRedoHistory = 0
        r_old = 0
        t_old = 0
        cell_color_flag = False
        monitor_flag = False
        refreshDisable = False
        tableForm_zoom = False 'zoom off
        zoom_size = 0

        'create DataGridViewUserControl1 object.
        DataGridViewUserControl1 = New DataGridViewUserControl()
        'add new Datagridview to TableFrom because DataGridview object can not read by Visual Studio
        'As a result, DataGridview need to install on TableForm by VB program.
        Dim ColumnHeaderStyle As New DataGridViewCellStyle
        Dim CellStyle As New DataGridViewCellStyle
        Dim RowHeaderStyle As New DataGridViewCellStyle
        ' This With block runs to the end of Load; Me inside it still means the form.
        With DataGridViewUserControl1
            .AllowUserToAddRows = False  'disable auto row add
            .AllowUserToDeleteRows = False  'disable row delete
            .AllowUserToResizeColumns = False  'disable col/row size change
            .AllowUserToResizeRows = False
            .BorderStyle = BorderStyle.None
            ColumnHeaderStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            ColumnHeaderStyle.BackColor = Color.PaleGoldenrod
            ColumnHeaderStyle.Font = New System.Drawing.Font("Calibri", 10.0!, System.Drawing.FontStyle.Bold)
            ColumnHeaderStyle.ForeColor = System.Drawing.SystemColors.WindowText
            ColumnHeaderStyle.SelectionBackColor = System.Drawing.Color.Black
            ColumnHeaderStyle.SelectionForeColor = System.Drawing.SystemColors.HighlightText
            ColumnHeaderStyle.WrapMode = DataGridViewTriState.[True]
            .ColumnHeadersDefaultCellStyle = ColumnHeaderStyle
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            CellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            CellStyle.BackColor = SystemColors.Window
            CellStyle.Font = New Font("Calibri", 10.0!)
            CellStyle.ForeColor = SystemColors.ControlText
            CellStyle.SelectionBackColor = System.Drawing.Color.LightBlue
            CellStyle.SelectionForeColor = SystemColors.ControlText
            CellStyle.WrapMode = DataGridViewTriState.[False]
            .DefaultCellStyle = CellStyle
            .EnableHeadersVisualStyles = False
            .GridColor = SystemColors.ControlLight
            .Name = "DataGridViewUserControl1"
            RowHeaderStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            RowHeaderStyle.BackColor = Color.PaleGoldenrod
            RowHeaderStyle.Font = New Font("Calibri", 10.0!)
            RowHeaderStyle.ForeColor = SystemColors.WindowText
            RowHeaderStyle.SelectionBackColor = SystemColors.Highlight
            RowHeaderStyle.SelectionForeColor = SystemColors.HighlightText
            .RowHeadersDefaultCellStyle = RowHeaderStyle
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            .RowTemplate.Height = 21
            .SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
            .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
            AddHandler .CellPainting, AddressOf DataGridViewUserControl1_CellPainting  'for line draw
            AddHandler .CellMouseClick, AddressOf DataGridViewUserControl1_CellMouseClick  'currently disable but delete requesite
            AddHandler .CellValueChanged, AddressOf DataGridViewUserControl1_CellValueChanged  'most important event
            AddHandler .DataError, AddressOf DataGridViewUserControl1_DataError
            AddHandler .CellValidating, AddressOf DataGridViewUserControl1_CellValidating
            AddHandler .CellParsing, AddressOf DataGridViewUserControl1_CellParsing
            AddHandler .CellValidated, AddressOf DataGridViewUserControl1_CellValidated
            AddHandler .CellFormatting, AddressOf DataGridViewUserControl1_CellFormatting  'for column name change
            AddHandler .EditingControlShowing, AddressOf DataGridViewUserControl1_EditingControlShowing
            AddHandler .KeyPress, AddressOf dataGridViewTextBox_KeyPress
            AddHandler .CellBeginEdit, AddressOf DataGridViewUserControl1_CellBeginEdit
            ' pi is the non-public DoubleBuffered property found by reflection; setting it True
            ' reduces flicker when the coloured cells repaint. It needs DataGridViewUserControl1
            ' to be a DataGridView, since the property was taken from that type, and pi Nothing
            ' would throw here.
            pi.SetValue(DataGridViewUserControl1, True, Nothing)

            'set location and size of new Datagridview on TableForm
            Dim init_x As Single = 0
            Dim init_y As Single = ToolStrip1.Height
            Dim init_w As Single = ClientSize.Width
            ' The grid fills the space between ToolStrip1 and StatusStrip1: a client height of 500
            ' with strips of 25 and 22 leaves 453.
            Dim init_h As Single = ClientSize.Height - ToolStrip1.Height - StatusStrip1.Height  'statusbar add
            'set Datagridview location and size
            .Location = New System.Drawing.Point(CInt(init_x), CInt(init_y))
            .Size = New System.Drawing.Size(CInt(init_w), CInt(init_h))

            Me.Controls.Add(DataGridViewUserControl1)
            CType(DataGridViewUserControl1, System.ComponentModel.ISupportInitialize).EndInit()

            'set TableForm location size
            Me.Location = New System.Drawing.Point(Form1.tableForm_x(dataType), Form1.tableForm_y(dataType))
            Me.Size = New System.Drawing.Size(Form1.tableForm_w(dataType), Form1.tableForm_h(dataType))

            'set chartForm location size
            chartForm_x = Me.Location.X + Me.Size.Width
            chartForm_y = Me.Location.Y
            chartForm_w = Form1.graphForm_w(dataType)
            chartForm_h = Form1.graphForm_h(dataType)

            'set DwellForm location size
            dwellForm_x = Me.Location.X
            dwellForm_y = Form1.subForm_y(dataType)
            dwellForm_h = Form1.subForm_h(dataType)

            If ModelSetting.SUBFORM3_FLAG(dataType) = True Then
                ' Sub-form 3 takes a fixed 135 pixels on the right and the dwell window the rest:
                ' with width 700 dwell gets 565 and subForm3_x is Location.X + 565.
                subForm3_w = 135
                dwellForm_w = Me.Size.Width - subForm3_w
                subForm3_x = Me.Location.X + dwellForm_w
                subForm3_y = dwellForm_y
                subForm3_h = dwellForm_h
            Else
                dwellForm_w = Me.Size.Width
            End If

            'set TorqueForm location size
            subForm2_x = Me.Location.X
            subForm2_y = Form1.subForm2_y(dataType)
            subForm2_w = Me.Size.Width
            subForm2_h = Form1.subForm2_h(dataType)

            'subform menu
            If ModelSetting.SUBFORM_FLAG(dataType) = True Then
                Me.DwellToolStripMenuItem.Visible = True
                Me.DwellToolStripButton.Visible = True
                Me.DwellToolStripMenuItem.Text = appsetting.SUBFORM_TITLE(dataType)
                Me.DwellToolStripButton.Text = appsetting.SUBFORM_TITLE(dataType)
                ' Calling the click handler opens the sub-window at load, as if the user had
                ' chosen the menu item.
                DwellToolStripMenuItem_Click(Me, e)
            Else
                Me.DwellToolStripMenuItem.Visible = False
                Me.DwellToolStripButton.Visible = False
            End If

            If ModelSetting.SUBFORM2_FLAG(dataType) = True Then
                Me.Subform2ToolStripMenuItem.Visible = True
                Me.Subform2ToolStripButton.Visible = True
                Me.Subform2ToolStripMenuItem.Text = appsetting.SUBFORM2_TITLE(dataType)
                Me.Subform2ToolStripButton.Text = appsetting.SUBFORM2_TITLE(dataType)
                Subform2ToolStripMenuItem_Click(Me, e)
            Else
                Me.Subform2ToolStripMenuItem.Visible = False
                Me.Subform2ToolStripButton.Visible = False
            End If

            If ModelSetting.SUBFORM3_FLAG(dataType) = True Then
                Me.Subform3ToolStripMenuItem.Visible = True
                Me.Subform3ToolStripButton.Visible = True
                Me.Subform3ToolStripMenuItem.Text = appsetting.SUBFORM3_TITLE(dataType)
                Me.Subform3ToolStripButton.Text = appsetting.SUBFORM3_TITLE(dataType)
                Subform3ToolStripMenuItem_Click(Me, e)
            Else
                Me.Subform3ToolStripMenuItem.Visible = False
                Me.Subform3ToolStripButton.Visible = False
            End If

            'Icon grobal setting
            Me.Icon = appsetting.FormIcon(dataType)

            'tableform title grobal setting
            Call formTitleSet()

            'editmenu grobal setting
            Call editMenuSet()

            'enigmamenu grobal setting
            Call enigmaMenuSet()

            'calibration
            'initialize look-up table value for undo,redo
            ReDim tableUndo(10)
            ' ReDim tableUndo(10) gives slots 0 to 10 but only 0 to 9 get a table here, so slot 10
            ' stays Nothing. VB bounds are inclusive, so each table is (SPDCOLUM + 1) by 22 while
            ' the grid uses SPDCOLUM by 21.
            For r As Integer = 0 To 9
                ReDim tableUndo(r)(appsetting.SPDCOLUM(dataType), 21)
            Next

            Dim i, j, k As Integer

            For i = 0 To appsetting.SPDCOLUM(dataType) - 1
                For j = 0 To 20
                    For k = 0 To 9
                        tableUndo(k)(i, j) = 0
                    Next
                Next
            Next

            tableUndoHistory = 0

            'set color of Toolstrip
            ToolStrip1.BackColor = appsetting.ToolStrpColor(dataType)

            'datagridview configulation
            With DataGridViewUserControl1
                'row headers different from other, it is made originally
                .RowTemplate.HeaderCell = New myDataGridViewRowHeaderCell()
                .ReadOnly = False 'default setting:false it should be editable
                .ColumnHeadersVisible = True  'set headername to column
                .RowHeadersVisible = True 'set headername to row
                'disable to change the size of column length and row height
                .AllowUserToResizeColumns = False
                .AllowUserToResizeRows = False
                'disable auto row add and row delete
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                'disable to change the size of headercell
                .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
                .RowHeadersWidth = 53
                .RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .TopLeftHeaderCell.Value = "TPS/rpm"
                .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                'set default color of cell color. it will be overwritten when reading the data file
                .ColumnHeadersDefaultCellStyle.BackColor = appsetting.HeaderColor(dataType)
                .RowHeadersDefaultCellStyle.BackColor = appsetting.HeaderColor(dataType)
                .DefaultCellStyle.Padding = New Padding(0, 0, 0, 0)
                .DefaultCellStyle.SelectionBackColor = appsetting.tableSelectColor
                .DefaultCellStyle.Format = appsetting.cellFormat(dataType)
                .ColumnHeadersDefaultCellStyle.Padding = New Padding(0, 0, 0, 0)
                'set column count	
                .ColumnCount = appsetting.SPDCOLUM(dataType)
                'row count 21 is fixed value
                .RowCount = 21
                .VirtualMode = False
                .ScrollBars = ScrollBars.Both

                ' Inclusive bounds give SPDCOLUM + 1 column flags and 21 row flags, one per table
                ' row.
                ReDim Select_Col(appsetting.SPDCOLUM(dataType))
                ReDim Select_Row(20)

                'speed resolution is different in 1 col/row
                'charage form this default value with going over the spdcolum
                'it's made originally not default of datagridview
                i = 0
                For Each col As DataGridViewColumn In .Columns
                    col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    col.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
                    col.HeaderCell.SortGlyphDirection = SortOrder.None
                    col.SortMode = DataGridViewColumnSortMode.NotSortable
                    ' The header shows the speed value of the column: with SPDRESOLUTION 500 the
                    ' headers are 0, 500, 1000 and so on. Name holds the same value, so columns
                    ' can be looked up by that text.
                    col.HeaderText = i
                    col.Name = CStr(i)
                    col.Width = 45
                    col.Frozen = False
                    i = i + appsetting.SPDRESOLUTION(dataType)
                Next

                'headername load
                j = 100
                For Each row As DataGridViewRow In DataGridViewUserControl1.Rows
                    ' Right(..., 4) pads each label to four characters: 100 gives "100%", 5 gives
                    ' "  5%". Rows run from 100% at row 0 down to 0% at row 20 in steps of 5.
                    row.HeaderCell.Value = Strings.Right("   " & j & "%", 4)
                    j = j - 5
                Next

                .Invalidate()

                'load the value to cell
                For i = 0 To appsetting.SPDCOLUM(dataType) - 1
                    'NG minimum width for column of datagridview 2pixel
                    .Columns(i).MinimumWidth = 2

                    For j = 0 To 20
                        'idleArea(column,row) is valiavle for using check the cell area is active or idle. 
                        'The area dosn't have value is idle
                        If idleArea(i, j, dataType) = True Then  'idle area is set to "0"
                            .Item(i, j).Value = 0
                        Else
                            'load the value from maindata array to each cell
                            .Item(i, j).Value = maindata(i, j)
                        End If
                        'color set from maindata value
                        .Item(i, j).Style.BackColor = igtocolorWithArea(i, j, appsetting.tableColor_saturation, dataType)
                    Next
                Next
            End With

            'menu save/saveas confgurate
            saveFlag = True
            Call formTitleSet()
            SaveAsAToolStripMenuItem.Enabled = True
            ' Save needs a path, so a new map with no fullpathname only offers Save As. VB treats
            ' Nothing as equal to "", so a Nothing path also disables Save.
            If fullpathname <> "" Then  'when file is already existing, save knob can be actived
                SaveSToolStripMenuItem.Enabled = True
                SaveToolStripButton.Enabled = True
            Else
                SaveSToolStripMenuItem.Enabled = False
                SaveToolStripButton.Enabled = False
            End If
            WriteToolStripMenuItem.Enabled = True
            VerifyToolStripMenuItem.Enabled = True
            WriteToolStripButton.Enabled = True
            VerifyToolStripButton.Enabled = True

            cell_color_flag = False

            '並行でビューが起動するのを防ぐタイマー
            Timer1.Enabled = True
            'it is used for blocking the change event of cell just before executing
            Application.DoEvents()

            Call datagridresize()
            '-------------------------------------------------------------------------------------
            ' ADD status strip task tray
            '-------------------------------------------------------------------------------------
            'add new textbox object to the formstrip in mainform
            childToolStripStatuslabel = New ToolStripStatusLabel()
            childToolStripStatuslabel.AutoSize = True
            childToolStripStatuslabel.BorderSides = ToolStripStatusLabelBorderSides.All
            childToolStripStatuslabel.BorderStyle = Border3DStyle.RaisedInner
            childToolStripStatuslabel.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
            Dim myIcon As System.Drawing.Icon = My.Resources.injection_sub
            ' Any dataType outside 0 to 3 keeps the injection_sub icon.
            Select Case dataType
                Case 0
                    myIcon = My.Resources.injection_sub
                Case 1
                    myIcon = My.Resources.injection_full
                Case 2
                    myIcon = My.Resources.ignition_pro
                Case 3
                    myIcon = My.Resources.ignition_regurer
            End Select
            childToolStripStatuslabel.Image = myIcon.ToBitmap
            'File Nameal name for new file
            If filename = "" Then
                childToolStripStatuslabel.Text = appsetting.MAP_NAME(dataType) & My.Resources.newmapname
            Else
                childToolStripStatuslabel.Text = filename
            End If
            childToolStripStatuslabel.BackColor = appsetting.ToolStrpColor(dataType)
            AddHandler childToolStripStatuslabel.Click, AddressOf childToolStripStatuslabel_Click
            'EnigmaハンドリングはForm1で行われる　なんかおかしいなあ。
            Form1.StatusStrip1.Items.Add(childToolStripStatuslabel)

            '印刷設定
            pd.DefaultPageSettings.Margins = New Drawing.Printing.Margins(My.Settings.printMarginLeft, My.Settings.printMarginRight, My.Settings.printMarginTop, My.Settings.printMarginBottom)
            pd.DefaultPageSettings.Landscape = My.Settings.printLandscape
            AddHandler pd.PrintPage, AddressOf Me.pd_PrintPage

            'chartform start
            Me.GraphToolStripMenuItem_Click(Me, e)
        End With

    End Sub
#End Region

End Class
