Partial Public Class TimingForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Index of the map type, used throughout to pick per-type settings from the Appsetting,
    ''' ModelSetting and Form1 arrays (column count, rpm step, colours, menu texts, geometry). Load
    ''' sizes the grid and the undo buffers by it, so it must be set before the form loads.
    ''' </summary>
    Public Property dataType As Integer
        Get
            Return _dataType
        End Get
        Set(ByVal value As Integer)
            _dataType = value
        End Set
    End Property

    ''' <summary>
    ''' True means the map has no unsaved changes. Every edit path sets it False, and Load sets it
    ''' True once the window is built. The early return below keeps formTitleSet from being rerun on
    ''' every cell change while the flag is already False.
    ''' </summary>
    Public Property saveFlag As Boolean
        Get
            Return _saveFlag
        End Get
        Set(ByVal value As Boolean)
            If value = _saveFlag Then Return
            _saveFlag = value
            ' The title's " *" follows the flag once Load has put up the window's labels.
            If childToolStripStatuslabel IsNot Nothing Then Call formTitleSet()
        End Set
    End Property

    Public Property typestring As String
        Get
            Return _typestring
        End Get
        Set(ByVal value As String)
            _typestring = value
        End Set
    End Property

    ''' <summary>
    ''' An empty name marks a map not yet named. formTitleSet then shows MAP_NAME for the type
    ''' followed by the new-map text instead.
    ''' </summary>
    Public Property filename As String
        Get
            Return _filename
        End Get
        Set(ByVal value As String)
            _filename = value
        End Set
    End Property

    ''' <summary>
    ''' formTitleSet enables Save only while this is not empty. Without a path, only Save As can
    ''' store the map.
    ''' </summary>
    Public Property fullpathname As String
        Get
            Return _fullpathname
        End Get
        Set(ByVal value As String)
            _fullpathname = value
        End Set
    End Property

    ''' <summary>
    ''' Shown in the comment status label and after the title in the printed heading.
    ''' </summary>
    Public Property comment As String
        Get
            Return _comment
        End Get
        Set(ByVal value As String)
            _comment = value
        End Set
    End Property

    ''' <summary>
    ''' Shown in the write-date status label by formTitleSet.
    ''' </summary>
    Public Property writedate As String
        Get
            Return _writedate
        End Get
        Set(ByVal value As String)
            _writedate = value
        End Set
    End Property

    ''' <summary>
    ''' Shown in the save-date status label by formTitleSet.
    ''' </summary>
    Public Property savedate As String
        Get
            Return _savedate
        End Get
        Set(ByVal value As String)
            _savedate = value
        End Set
    End Property

    Public Property version As String
        Get
            Return _version
        End Get
        Set(ByVal value As String)
            _version = value
        End Set
    End Property

    Public Property model As String
        Get
            Return _model
        End Get
        Set(ByVal value As String)
            _model = value
        End Set
    End Property

    ''' <summary>
    ''' One timing value per rpm column. Load reads indexes 0 to SPDCOLUM - 1 into row 0, so the
    ''' array needs at least that many elements. CellValueChanged writes each edited cell back at
    ''' the same index.
    ''' </summary>
    Public Property maindata As System.Array
        Get
            Return _maindata
        End Get
        Set(ByVal value As System.Array)
            _maindata = value
        End Set
    End Property

    ''' <summary>
    ''' Load copies this into its numeric box. The box's ValueChanged writes it back, rounded to the
    ''' box's decimals. CSV export and printing read it from here.
    ''' </summary>
    Public Property openCamAngle As Decimal
        Get
            Return _openCamAngle
        End Get
        Set(ByVal value As Decimal)
            _openCamAngle = value
        End Set
    End Property

    Public Property closeCamAngle As Decimal
        Get
            Return _closeCamAngle
        End Get
        Set(ByVal value As Decimal)
            _closeCamAngle = value
        End Set
    End Property

    '-----------------------------------------------------------------------------------
    '　機能：周期の表示更新
    '　Row 1 of the grid shows, for each rpm column, the time in milliseconds the crank takes to
    '　turn through row 0's timing angle at that rpm: ms = angle / (rpm * 360 / 60) * 1000, so
    '　360 degrees at 500 rpm is 120 ms. Column 0 (0 rpm) has no time and stays blank.
    '-----------------------------------------------------------------------------------
    Public Sub calcAngleTime()
        Dim rpm As Decimal
        With DataGridViewUserControl1
            ' Each column's rpm is its index times the type's rpm step, the same number Load puts
            ' in the column header.
            For i As Integer = 0 To Appsetting.SPDCOLUM(dataType) - 1
                rpm = i * Appsetting.SPDRESOLUTION(dataType)
                ' A 0 rpm column would divide by zero, so its time cell is cleared instead.
                If rpm = 0 Then
                    .Item(i, 1).Value = Nothing
                Else
                    ' rpm * 6 is degrees turned per second, so 30 degrees at 1000 rpm gives 30 *
                    ' 1000 / 6000 = 5 ms. Writing row 1 raises CellValueChanged, which ignores any
                    ' row but 0, so this does not loop back here.
                    .Item(i, 1).Value = CDec(.Item(i, 0).Value) * 1000 / (rpm * 6)
                End If
            Next
        End With
    End Sub

#Region "Style"
    '-----------------------------------------------------------------------------------
    ' FORM LOAD
    '-----------------------------------------------------------------------------------
    Private Sub TimingForm_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        Dim i As Integer
        ' Change global Q or SQ
        Me.EnigmaNToolStripMenuItem.Text = String.Format(Me.EnigmaNToolStripMenuItem.Text, "Semi-Full")

        'undo,redo mem initializating
        tableUndoHistory = 0
        ' The undo and redo counts start at zero for a newly opened map.
        tableRedoHistory = 0
        cell_color_flag = False
        refreshDisable = False
        ' Ten snapshot slots, each sized to one row of SPDCOLUM timing values.
        ReDim tableUndo(9)
        For i = 0 To 9
            ReDim tableUndo(i)(Appsetting.SPDCOLUM(dataType) - 1)
        Next
        ' One flag per column, indexed by column number. Header clicks set the flags, and the
        ' insert and delete column commands consume them.
        ReDim Select_Col(Appsetting.SPDCOLUM(dataType))

        ' The resources hold texts only: toolbar buttons without an image show their text, and the
        ' cam angle boxes are placed here.
        For Each item As ToolStripItem In ToolStrip1.Items
            ' Only image-style items that lack an image are switched to text; items that have an
            ' image keep their style.
            If item.Image Is Nothing AndAlso item.DisplayStyle = ToolStripItemDisplayStyle.Image Then
                item.DisplayStyle = ToolStripItemDisplayStyle.Text
            End If
        Next
        ' The group box docks to the top, and the grid added below docks to Fill in the space that
        ' is left.
        GroupBox1.Dock = DockStyle.Top
        GroupBox1.Height = 48
        Label1.SetBounds(10, 21, 40, 16)
        CamOpenNumericUpDown.SetBounds(52, 18, 70, 22)
        Label2.SetBounds(140, 21, 40, 16)
        CamCloseNumericUpDown.SetBounds(182, 18, 70, 22)
        Label3.SetBounds(270, 21, 600, 16)
        ' Setting these boxes raises their ValueChanged handlers, which set saveFlag False. Load
        ' restores it to True further down, after this point.
        CamOpenNumericUpDown.Value = openCamAngle
        CamCloseNumericUpDown.Value = closeCamAngle

        'create DataGridViewUserControl1 object: row 0 the timing values, row 1 their times
        DataGridViewUserControl1 = New DataGridViewUserControl()
        With DataGridViewUserControl1
            .Name = "DataGridViewUserControl1"
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToResizeColumns = False
            .AllowUserToResizeRows = False
            .BorderStyle = BorderStyle.None
            .EnableHeadersVisualStyles = False
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            .RowHeadersWidth = 60
            .ColumnHeadersDefaultCellStyle.BackColor = Appsetting.HeaderColor(dataType)
            .RowHeadersDefaultCellStyle.BackColor = Appsetting.HeaderColor(dataType)
            .DefaultCellStyle.Font = New Font("Calibri", 10.0!)
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .DefaultCellStyle.Format = Appsetting.cellFormat(dataType)
            .DefaultCellStyle.SelectionBackColor = tableSelectColorTiming
            ' One grid column per rpm step and two rows. Row 0 holds the editable timing values
            ' and row 1 the computed times.
            .ColumnCount = Appsetting.SPDCOLUM(dataType)
            .RowCount = 2
            .TopLeftHeaderCell.Value = "rpm"
            .Rows(0).HeaderCell.Value = "deg"
            .Rows(1).HeaderCell.Value = "ms"
            ' Row 1 is computed by calcAngleTime, so it is locked and given the lock colour. Its
            ' own "0.00" format overrides the type's cell format.
            .Rows(1).ReadOnly = True
            .Rows(1).DefaultCellStyle.BackColor = CellColorLock
            .Rows(1).DefaultCellStyle.Format = "0.00"
            For i = 0 To Appsetting.SPDCOLUM(dataType) - 1
                .Columns(i).HeaderText = CStr(i * Appsetting.SPDRESOLUTION(dataType))
                .Columns(i).Name = CStr(i * Appsetting.SPDRESOLUTION(dataType))
                .Columns(i).SortMode = DataGridViewColumnSortMode.NotSortable
                ' Decimal columns make the grid parse typed text as Decimal. Text that cannot be
                ' parsed goes to the DataError handler.
                .Columns(i).ValueType = GetType(Decimal)
                .Columns(i).Width = 45
                ' The values and colours are filled before the handlers below are attached.
                ' Loading therefore neither marks the map unsaved nor writes back into maindata.
                .Item(i, 0).Value = CDec(maindata(i))
                .Item(i, 0).Style.BackColor = Appsetting.igtocolor(CDec(maindata(i)), Appsetting.tableColor_saturation, dataType)
            Next
            .Dock = DockStyle.Fill
            AddHandler .CellMouseClick, AddressOf DataGridViewUserControl1_CellMouseClick
            AddHandler .CellValueChanged, AddressOf DataGridViewUserControl1_CellValueChanged
            AddHandler .DataError, AddressOf DataGridViewUserControl1_DataError
            AddHandler .CellEndEdit, AddressOf DataGridViewUserControl1_CellEndEdit
            AddHandler .CellBeginEdit, AddressOf DataGridViewUserControl1_CellBeginEdit
        End With
        Me.Controls.Add(DataGridViewUserControl1)
        ' WinForms docks the front-most control last. Bringing the grid to the front lets Fill
        ' take only the area left by the top-docked group box and toolbar.
        DataGridViewUserControl1.BringToFront()
        ' Row 1 is filled once here, after all timing values are in place.
        Call calcAngleTime()

        'set TimingForm location size
        Me.Location = New System.Drawing.Point(Form1.tableForm_x(dataType), Form1.tableForm_y(dataType))
        ' Position and size come from Form1's per-type arrays, indexed by dataType.
        Me.Size = New System.Drawing.Size(Form1.tableForm_w(dataType), Form1.tableForm_h(dataType))
        Me.Icon = Appsetting.FormIcon(dataType)
        ToolStrip1.BackColor = Appsetting.ToolStrpColor(dataType)

        'editmenu: increase, decrease, magnification and completion in the edit menu, the
        'right-click menu and the toolbar
        Call stepMenuSet(Appsetting.INCREASEMENU_TEXT(dataType), CType(Appsetting.INCREASEMENU_VALUE(dataType), String()), AddressOf sub増_Click, IncreaseToolStripDropDownButton)
        Call stepMenuSet(Appsetting.DECREASEMENU_TEXT(dataType), CType(Appsetting.DECREASEMENU_VALUE(dataType), String()), AddressOf sub減_Click, DecreaseToolStripDropDownButton)
        Call stepMenuSet(My.Resources.menu_magnification, Appsetting.magnificationsMenu, AddressOf sub倍率変更_Click, MagnificationsToolStripDropDownButton)
        EditEToolStripMenuItem.DropDownItems.Add(New ToolStripMenuItem(My.Resources.menu_completion, Nothing, AddressOf ComplementToolStripButton_Click))
        ContextMenuStrip1.Items.Add(New ToolStripMenuItem(My.Resources.menu_completion, Nothing, AddressOf ComplementToolStripButton_Click))
        ' The undo and redo commands start disabled, because the history was just reset above.
        UndoUToolStripMenuItem.Enabled = False
        UndoToolStripMenuItem.Enabled = False
        RedoRToolStripMenuItem.Enabled = False
        RedoToolStripMenuItem.Enabled = False
        UndoToolStripButton.Enabled = False
        RedoToolStripButton.Enabled = False

        '-------------------------------------------------------------------------------------
        ' ADD status strip task tray
        '-------------------------------------------------------------------------------------
        childToolStripStatuslabel = New ToolStripStatusLabel()
        childToolStripStatuslabel.AutoSize = True
        childToolStripStatuslabel.BorderSides = ToolStripStatusLabelBorderSides.All
        childToolStripStatuslabel.BorderStyle = Border3DStyle.RaisedInner
        childToolStripStatuslabel.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
        childToolStripStatuslabel.Image = Appsetting.FormIcon(dataType).ToBitmap
        childToolStripStatuslabel.BackColor = Appsetting.ToolStrpColor(dataType)
        AddHandler childToolStripStatuslabel.Click, AddressOf childToolStripStatuslabel_Click
        Form1.StatusStrip1.Items.Add(childToolStripStatuslabel)

        'title, labels, save and write/verify captions
        Call formTitleSet()
        ' This comes after formTitleSet and after the cam boxes were filled, so the freshly loaded
        ' map starts as saved. If the flag changes here, the setter rebuilds the title without "
        ' *".
        saveFlag = True

        '印刷設定
        pd.DefaultPageSettings.Margins = New Drawing.Printing.Margins(My.Settings.printMarginLeft, My.Settings.printMarginRight, My.Settings.printMarginTop, My.Settings.printMarginBottom)
        pd.DefaultPageSettings.Landscape = My.Settings.printLandscape
        AddHandler pd.PrintPage, AddressOf Me.pd_PrintPage
    End Sub
#End Region

    ' One parent item with the given steps in the edit menu and the right-click menu, and the
    ' same steps under the toolbar button.
    Private Sub stepMenuSet(title As String, steps() As String, handler As EventHandler, button As ToolStripDropDownButton)
        ' A ToolStripItem can belong to only one owner at a time, so each menu gets its own item
        ' objects for the same title and steps. An empty steps array leaves parent items with no
        ' children.
        Dim editItem As New ToolStripMenuItem(title)
        Dim contextItem As New ToolStripMenuItem(title)
        EditEToolStripMenuItem.DropDownItems.Add(editItem)
        ContextMenuStrip1.Items.Add(contextItem)
        button.Text = title
        For Each stepText As String In steps
            editItem.DropDownItems.Add(New ToolStripMenuItem(stepText, Nothing, handler))
            contextItem.DropDownItems.Add(New ToolStripMenuItem(stepText, Nothing, handler))
            button.DropDownItems.Add(New ToolStripMenuItem(stepText, Nothing, handler))
        Next
    End Sub

    ' The title, the status label and the map labels follow the file name, the dates and the
    ' comment; Save needs a full path; the write and verify captions and tooltips carry the name.
    Public Sub formTitleSet()
        ' The full name goes into the title and status labels. Only the write and verify captions
        ' below are shortened.
        Dim name As String = filename
        If filename = "" Then name = Appsetting.MAP_NAME(dataType) & My.Resources.newmapname
        Me.Text = name & If(saveFlag, "", " *")
        ' Mono's MDI frame repaints its caption for a new Text only when sent WM_NCPAINT (&H85).
        If IsHandleCreated Then WndProc(Message.Create(Handle, &H85, New IntPtr(1), IntPtr.Zero))
        childToolStripStatuslabel.Text = name
        MapnameToolStripStatusLabel.Text = name
        SaveDateToolStripStatusLabel.Text = savedate
        WriteDateToolStripStatusLabel.Text = writedate
        CommentToolStripStatusLabel.Text = comment
        ' Save is enabled only while a full path is known, which keeps it in step with the
        ' fullpathname check.
        SaveSToolStripMenuItem.Enabled = (fullpathname <> "")
        SaveToolStripButton.Enabled = (fullpathname <> "")
        ' Names longer than 10 characters are cut for the captions. For example, "IdleTimingTable"
        ' (15 characters) becomes "IdleTiming...", while a name of 10 characters or fewer is kept
        ' as is.
        If name.Length > 10 Then name = name.Substring(0, 10) & "..."
        WriteToolStripMenuItem.Text = name & " - " & Appsetting.ENIGMAMENU_TITLE(dataType) & My.Resources.title_data_write
        WriteToolStripMenuItem.ToolTipText = name
        WriteToolStripButton.ToolTipText = WriteToolStripMenuItem.Text
        VerifyToolStripMenuItem.Text = name & " - " & Appsetting.ENIGMAMENU_TITLE(dataType) & My.Resources.title_data_verify
        VerifyToolStripMenuItem.ToolTipText = name
        VerifyToolStripButton.ToolTipText = VerifyToolStripMenuItem.Text
    End Sub

    Private Sub childToolStripStatuslabel_Click(sender As Object, e As EventArgs)
        Me.Activate()
    End Sub

    Private Sub TimingForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Removes this form's label so the main status strip lists only open maps.
        Form1.StatusStrip1.Items.Remove(childToolStripStatuslabel)
    End Sub

    Private Sub CamOpenNumericUpDown_ValueChanged(sender As Object, e As EventArgs) Handles CamOpenNumericUpDown.ValueChanged
        ' The box shows one decimal; a typed value may hold more.
        openCamAngle = Math.Round(CamOpenNumericUpDown.Value, CamOpenNumericUpDown.DecimalPlaces, MidpointRounding.AwayFromZero)
        ' Any change of the open angle, including the one Load makes, marks the map unsaved.
        saveFlag = False
    End Sub

    Private Sub CamCloseNumericUpDown_ValueChanged(sender As Object, e As EventArgs) Handles CamCloseNumericUpDown.ValueChanged
        ' AwayFromZero rounds a typed 12.25 to 12.3 with one decimal, where the default to-even
        ' rounding would give 12.2.
        closeCamAngle = Math.Round(CamCloseNumericUpDown.Value, CamCloseNumericUpDown.DecimalPlaces, MidpointRounding.AwayFromZero)
        saveFlag = False
    End Sub

    ' The toolbar's undo and redo follow the menu items that saveUndoBuffer, undo and redo set.
    Private Sub UndoUToolStripMenuItem_EnabledChanged(sender As Object, e As EventArgs) Handles UndoUToolStripMenuItem.EnabledChanged
        ' EnabledChanged fires only on a real change. The buttons are also set directly in Load,
        ' where the menu items may not change state.
        UndoToolStripButton.Enabled = UndoUToolStripMenuItem.Enabled
    End Sub

    Private Sub RedoRToolStripMenuItem_EnabledChanged(sender As Object, e As EventArgs) Handles RedoRToolStripMenuItem.EnabledChanged
        RedoToolStripButton.Enabled = RedoRToolStripMenuItem.Enabled
    End Sub

#Region "Grid"
    ' A click on a column header selects that column (Ctrl adds to the selection) for copy, paste
    ' and insert/delete column; a click on the row header selects the row. The right button
    ' opens the menu of the place clicked.
    Private Sub DataGridViewUserControl1_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs)
        With DataGridViewUserControl1
            ' Row index -1 is the column header row. Without Ctrl, the earlier selection and every
            ' column flag are cleared first; with Ctrl, the column is added to those already
            ' marked.
            If e.RowIndex = -1 AndAlso e.ColumnIndex >= 0 Then
                If (Control.ModifierKeys And Keys.Control) = 0 Then
                    .ClearSelection()
                    Array.Clear(Select_Col, 0, Select_Col.Length)
                End If
                Select_Col(e.ColumnIndex) = True
                ' Only the timing cell of the column is selected, since the time row is read-only.
                .Item(e.ColumnIndex, 0).Selected = True
                If e.Button = MouseButtons.Right Then ContextMenuStrip2.Show(Cursor.Position)
            ElseIf e.ColumnIndex = -1 AndAlso e.RowIndex >= 0 Then
                ' The row header replaces any selection with the whole row and sets Select_Row.
                .ClearSelection()
                For Each cell As DataGridViewCell In .Rows(e.RowIndex).Cells
                    cell.Selected = True
                Next
                Select_Row = True
                If e.Button = MouseButtons.Right Then ContextMenuStrip3.Show(Cursor.Position)
            ElseIf e.Button = MouseButtons.Right Then
                ContextMenuStrip1.Show(Cursor.Position)
            End If
        End With
    End Sub

    ' Every change of a timing value goes back into maindata, recolours its cell and marks the
    ' map unsaved; single edits also refresh the times (bulk edits call calcAngleTime once).
    Private Sub DataGridViewUserControl1_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs)
        ' Row 1 and header positions are ignored. This also skips the time cells that
        ' calcAngleTime writes.
        If e.RowIndex <> 0 OrElse e.ColumnIndex < 0 Then Exit Sub
        Dim value As Decimal = CDec(DataGridViewUserControl1.Item(e.ColumnIndex, 0).Value)
        maindata(e.ColumnIndex) = value
        DataGridViewUserControl1.Item(e.ColumnIndex, 0).Style.BackColor = Appsetting.igtocolor(value, Appsetting.tableColor_saturation, dataType)
        saveFlag = False
        ' Bulk commands set refreshDisable so that each moved value does not recompute every time;
        ' they call calcAngleTime once at the end.
        If refreshDisable = False Then Call calcAngleTime()
    End Sub

    ' A typed value that is not a number is refused with a message and stays in the editor.
    Private Sub DataGridViewUserControl1_DataError(sender As Object, e As DataGridViewDataErrorEventArgs)
        ' Suppressing the exception hides the grid's default error dialog. Cancel keeps the bad
        ' text in the open editor.
        e.ThrowException = False
        e.Cancel = True
        ' Only parse and commit failures show the message; data errors in other contexts are
        ' dropped silently.
        If (e.Context And (DataGridViewDataErrorContexts.Parsing Or DataGridViewDataErrorContexts.Commit)) <> 0 Then
            MessageBox.Show(My.Resources.input_invaliddata, My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    ' A typed value is clamped to the type's range and rounded to its resolution
    ' (1 / MAP_POINTADJUST), as the controller stores it.
    Private Sub DataGridViewUserControl1_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs)
        If e.RowIndex <> 0 OrElse e.ColumnIndex < 0 Then Exit Sub
        Dim value As Decimal = CDec(DataGridViewUserControl1.Item(e.ColumnIndex, 0).Value)
        ' The value is first clamped to the type's minimum and maximum. It is then scaled by
        ' MAP_POINTADJUST, rounded to a whole number and scaled back. With MAP_POINTADJUST 2, 12.3
        ' becomes 24.6, rounds to 25 and is stored as 12.5.
        Dim clamped As Decimal = Math.Min(Math.Max(value, ModelSetting.VALUE_MIN(dataType)), ModelSetting.VALUE_MAX(dataType))
        clamped = Math.Round(clamped * Appsetting.MAP_POINTADJUST(dataType)) / Appsetting.MAP_POINTADJUST(dataType)
        ' The cell is written only when the value changed. The write raises CellValueChanged
        ' again, so maindata, the colour and the times follow the corrected value.
        If clamped <> value Then DataGridViewUserControl1.Item(e.ColumnIndex, 0).Value = clamped
    End Sub

    Private Sub DataGridViewUserControl1_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs)
        '編集前のデータを保存
        Call saveUndoBuffer()
    End Sub

    Private Sub CopyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyToolStripMenuItem.Click, CopyToolStripMenuItem2.Click, CopyToolStripMenuItem3.Click, CopyCToolStripMenuItem.Click, CopyToolStripButton.Click
        ' GetClipboardContent uses the grid's EnableWithoutHeaderText mode, so only the selected
        ' cell values are copied. Nothing is copied when no cell is selected.
        If DataGridViewUserControl1.GetCellCount(DataGridViewElementStates.Selected) > 0 Then
            Clipboard.SetDataObject(DataGridViewUserControl1.GetClipboardContent())
        End If
    End Sub

    ' Inserts a 0 at each marked column; the columns right of it move one place right and the
    ' last one drops off.
    Private Sub InsertColumnToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles InsertColumnToolStripMenuItem.Click
        Dim i, j As Integer
        With DataGridViewUserControl1
            saveFlag = False
            ' The undo snapshot is taken before any value moves, so a single undo reverts the
            ' whole insert.
            saveUndoBuffer()
            refreshDisable = True
            For j = 0 To Appsetting.SPDCOLUM(dataType) - 1
                ' Each flag is cleared when used, and the flags do not move with the data. Marks
                ' at columns 1 and 2 on a, b, c, d give a, 0, b, c after column 1, then a, 0, 0, b
                ' after column 2.
                If Select_Col(j) = True Then
                    Select_Col(j) = False
                    For i = Appsetting.SPDCOLUM(dataType) - 1 To j + 1 Step -1
                        .Item(i, 0).Value = .Item(i - 1, 0).Value
                    Next
                    .Item(j, 0).Value = 0D
                End If
            Next
            ' Each shifted value has already passed through CellValueChanged for maindata and its
            ' colour. The times are computed once here, before refreshDisable is turned back off.
            Call calcAngleTime()
            refreshDisable = False
            cell_color_flag = True
            ' Clearing the current cell, the selection and every flag leaves no column marked for
            ' the next command.
            .CurrentCell = Nothing
            .ClearSelection()
            Array.Clear(Select_Col, 0, Select_Col.Length)
        End With
    End Sub

    ' Deletes each marked column; the columns right of it move one place left and the last one
    ' becomes 0.
    Private Sub DeleteColumnToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteColumnToolStripMenuItem.Click
        Dim i, j, last As Integer
        last = Appsetting.SPDCOLUM(dataType) - 1
        With DataGridViewUserControl1
            saveFlag = False
            saveUndoBuffer()
            refreshDisable = True
            j = 0
            ' After a deletion j does not advance, because the next column and its flag have moved
            ' into position j. Marks at 1 and 2 on a, b, c, d give a, c, d, 0, then a, d, 0, 0.
            Do While j <= last
                If Select_Col(j) = True Then
                    For i = j To last - 1
                        .Item(i, 0).Value = .Item(i + 1, 0).Value
                        Select_Col(i) = Select_Col(i + 1)
                    Next
                    .Item(last, 0).Value = 0D
                    ' The last flag is cleared after each shift, so the zero-filled end column is
                    ' never deleted again and the loop ends.
                    Select_Col(last) = False
                Else
                    j += 1
                End If
            Loop
            Call calcAngleTime()
            refreshDisable = False
            cell_color_flag = True
            .CurrentCell = Nothing
            .ClearSelection()
            Array.Clear(Select_Col, 0, Select_Col.Length)
        End With
    End Sub
#End Region

#Region "File"
    Private Sub NewNToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NewNToolStripMenuItem.Click, NewToolStripButton.Click
        ' Opens a new timing map of the same type through the main form.
        Form1.createInjectionTiming(dataType)
    End Sub

    Private Sub CloseCToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CloseCToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub InfoToolStripButton_Click(sender As Object, e As EventArgs) Handles InfoToolStripButton.Click
        PropertyForm.ShowInfo(Me)
    End Sub

    Private Sub PropertyPToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PropertyPToolStripMenuItem.Click
        ' The title and labels are rebuilt only when the properties dialog returns True.
        If PropertyForm.EditProperties(Me) Then Call formTitleSet()
    End Sub

    Private Sub SaveSToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveSToolStripMenuItem.Click, SaveToolStripButton.Click
        ' False asks for a plain save and True, below, for Save As. The labels are refreshed only
        ' after a successful save.
        If Form1.SaveMapFile(Me, False) = True Then Call formTitleSet()
    End Sub

    Private Sub SaveAsAToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveAsAToolStripMenuItem.Click
        If Form1.SaveMapFile(Me, True) = True Then Call formTitleSet()
    End Sub

    Private Sub WriteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles WriteToolStripMenuItem.Click, WriteToolStripButton.Click
        ' A successful write is followed by a verify with True. The Verify command alone passes
        ' False.
        If Form1.WriteTimingData(Me) = True Then
            Call formTitleSet()
            Form1.VerifyTimingData(Me, True)
        End If
    End Sub

    Private Sub VerifyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles VerifyToolStripMenuItem.Click, VerifyToolStripButton.Click
        Form1.VerifyTimingData(Me, False)
    End Sub

    ' The grid as CSV: the rpm line, the timing line, the time line, then the cam angles.
    Public Function csvText() As String
        ' The invariant culture keeps "." as the decimal mark on every locale, so the commas stay
        ' unambiguous as separators.
        Dim inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
        Dim sb As New System.Text.StringBuilder
        With DataGridViewUserControl1
            sb.Append("rpm")
            For Each col As DataGridViewColumn In .Columns
                sb.Append(",").Append(col.HeaderText)
            Next
            sb.AppendLine()
            ' Each row starts with its header text ("deg" or "ms"), so the first line starts with
            ' the literal "rpm" instead.
            For Each row As DataGridViewRow In .Rows
                sb.Append(row.HeaderCell.Value)
                For Each cell As DataGridViewCell In row.Cells
                    sb.Append(",")
                    ' Each cell uses its inherited format: the type's cell format in row 0 and
                    ' "0.00" in row 1. The blank 0 rpm time leaves an empty field, so that line
                    ' begins "ms,,".
                    If cell.Value IsNot Nothing Then sb.Append(CDec(cell.Value).ToString(cell.InheritedStyle.Format, inv))
                Next
                sb.AppendLine()
            Next
        End With
        sb.AppendLine(Label1.Text & "," & openCamAngle.ToString(inv))
        sb.AppendLine(Label2.Text & "," & closeCamAngle.ToString(inv))
        Return sb.ToString()
    End Function

    Private Sub ExportCSVToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExportCSVToolStripMenuItem.Click
        Dim dlg As New SaveFileDialog
        dlg.Filter = "CSV (*.csv)|*.csv"
        ' The default name comes from the window title without its extension. "base.tmg *" has the
        ' extension ".tmg *", so both it and "base.tmg" give "base.csv".
        dlg.FileName = System.IO.Path.GetFileNameWithoutExtension(Me.Text) & ".csv"
        If dlg.ShowDialog() = DialogResult.OK Then
            ' Encoding.UTF8 writes a byte order mark at the start of the file.
            System.IO.File.WriteAllText(dlg.FileName, csvText(), System.Text.Encoding.UTF8)
        End If
        dlg.Dispose()
    End Sub

    Private Sub PageSettingUToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PageSettingUToolStripMenuItem.Click
        PageSettingForm.EditPageSetting(pd)
    End Sub

    Private Sub PreviewVToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PreviewVToolStripMenuItem.Click
        PageSettingForm.Preview(Text, pd, AddressOf pd_PrintPage)
    End Sub

    Private Sub PrintPToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PrintPToolStripMenuItem.Click
        Dim dlg As New PrintDialog
        dlg.Document = pd
        ' The document prints only when the dialog closes with OK.
        If dlg.ShowDialog() = DialogResult.OK Then pd.Print()
        dlg.Dispose()
    End Sub

    ' One page: the title, the cam angles, then the grid in blocks of as many columns as the
    ' page width holds.
    Private Sub pd_PrintPage(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs)
        Dim g As Graphics = e.Graphics
        Dim f As New Font("Calibri", 9)
        Dim x0 As Integer = e.MarginBounds.Left
        Dim y As Integer = e.MarginBounds.Top
        Dim w As Integer = 45, h As Integer = 18, head As Integer = 50
        ' Columns per block is the margin width minus the row-header cell, divided by 45 px and
        ' never less than 1. A 650 px width gives 600 \ 45 = 13, so a 21-column grid prints blocks
        ' of 13 and 8.
        Dim per As Integer = Math.Max(1, (e.MarginBounds.Width - head) \ w)
        Dim text As String
        g.DrawString(Me.Text & "  " & comment, New Font("Calibri", 12, FontStyle.Bold), Brushes.Black, x0, y)
        y += 25
        g.DrawString(GroupBox1.Text & ":  " & Label1.Text & " " & openCamAngle & "   " & Label2.Text & " " & closeCamAngle, f, Brushes.Black, x0, y)
        y += 25
        With DataGridViewUserControl1
            For start As Integer = 0 To .ColumnCount - 1 Step per
                ' Row -1 stands for the header line, which draws "rpm" and the column rpm values.
                ' The grid rows follow it.
                For r As Integer = -1 To .RowCount - 1
                    text = CStr(If(r = -1, .TopLeftHeaderCell.Value, .Rows(r).HeaderCell.Value))
                    g.DrawRectangle(Pens.Gray, x0, y, head, h)
                    g.DrawString(text, f, Brushes.Black, x0 + 2, y + 2)
                    For c As Integer = start To Math.Min(start + per, .ColumnCount) - 1
                        ' FormattedValue applies each cell's format, so printed numbers match
                        ' those on screen.
                        text = If(r = -1, .Columns(c).HeaderText, CStr(.Item(c, r).FormattedValue))
                        g.DrawRectangle(Pens.Gray, x0 + head + (c - start) * w, y, w, h)
                        g.DrawString(text, f, Brushes.Black, x0 + head + (c - start) * w + 2, y + 2)
                    Next
                    ' Each line is 18 px high, and a 10 px gap separates the blocks.
                    y += h
                Next
                y += 10
            Next
        End With
        ' Everything is drawn on this single page; any block lying below the bottom margin is not
        ' continued on another page.
        e.HasMorePages = False
    End Sub
#End Region
End Class
