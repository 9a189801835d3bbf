''' <summary>
''' The accelerator pump editor: the two pump rows of 16, the enrich table, the two switches, the
''' interval and the texts. Every accepted edit lands at once in the public fields, which Form1's
''' write, verify and file code read.
''' </summary>
Public Class pumpForm
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Two rows of 16, indexed (row, column): row 0 is the amount and row 1 the duration, matching
    ''' the grid rows.
    ''' </summary>
    Public pumpdata As Array
    ''' <summary>
    ''' One row, indexed by column, with ModelSetting.ENRICH_COLUM items.
    ''' </summary>
    Public enrichdata As Array
    Public accelpumpSwitch As Boolean
    Public accelpumpBetween As Decimal
    Public enrichSwitch As Boolean
    ''' <summary>
    ''' These fields must be set before the form loads; Load copies them into the controls and the
    ''' editors copy edits back.
    ''' </summary>
    Public datatype As String
    Public filename As String
    Public fullpathname As String
    Public writedate As String
    Public savedate As String
    Public version As String
    Public model As String
    Public comment As String
    Public writedmap As Integer
    ' True while the shown data equals the saved file.
    Public saveFlag As Boolean = True

    Friend WithEvents MenuStrip1 As New MenuStrip
    Friend WithEvents FileFToolStripMenuItem As New ToolStripMenuItem("&File")
    Friend WithEvents SaveSToolStripMenuItem As New ToolStripMenuItem("&Save")
    Friend WithEvents SaveAsAToolStripMenuItem As New ToolStripMenuItem("Save &As...")
    Friend WithEvents CloseCToolStripMenuItem As New ToolStripMenuItem("&Close")
    Friend WithEvents EnigmaNToolStripMenuItem As New ToolStripMenuItem("Semi-Full (&N)")
    Friend WithEvents WriteToolStripMenuItem As New ToolStripMenuItem(My.Resources.title_data_write)
    Friend WithEvents VerifyToolStripMenuItem As New ToolStripMenuItem(My.Resources.title_data_verify)
    Friend WithEvents ToolStrip1 As New ToolStrip
    Friend WithEvents WriteToolStripButton As New ToolStripButton(My.Resources.title_data_write)
    Friend WithEvents VerifyToolStripButton As New ToolStripButton(My.Resources.title_data_verify)
    Friend WithEvents PumpSwitchCheckBox As New CheckBox With {.Text = "Accel pump"}
    Friend WithEvents EnrichSwitchCheckBox As New CheckBox With {.Text = "Enrich"}
    Friend WithEvents IntervalNumericUpDown As New NumericUpDown With {.DecimalPlaces = 3, .Increment = 0.1D, .Minimum = 0.1D, .Maximum = 5D}
    Friend WithEvents PumpGrid As New DataGridView
    Friend WithEvents EnrichGrid As New DataGridView
    Friend WithEvents VersionTextBox As New TextBox With {.MaxLength = 32}
    Friend WithEvents ModelTextBox As New TextBox With {.MaxLength = 32}
    Friend WithEvents CommentTextBox As New TextBox With {.MaxLength = 256}
    Private WithEvents childToolStripStatuslabel As New ToolStripStatusLabel
    ''' <summary>
    ''' Starts True, so the change events raised while Load fills the controls do not mark the data
    ''' unsaved; only Load clears it.
    ''' </summary>
    Private loading As Boolean = True

    Public Sub New()
        ' MatchOnly lets these menus merge their items into the parent menu items of the same name
        ' instead of adding new top-level menus.
        FileFToolStripMenuItem.MergeAction = MergeAction.MatchOnly
        EnigmaNToolStripMenuItem.MergeAction = MergeAction.MatchOnly
        FileFToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {SaveSToolStripMenuItem, SaveAsAToolStripMenuItem, New ToolStripSeparator, CloseCToolStripMenuItem})
        EnigmaNToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {WriteToolStripMenuItem, VerifyToolStripMenuItem})
        MenuStrip1.Items.AddRange(New ToolStripItem() {FileFToolStripMenuItem, EnigmaNToolStripMenuItem})
        ToolStrip1.Items.AddRange(New ToolStripItem() {WriteToolStripButton, VerifyToolStripButton})
        MainMenuStrip = MenuStrip1
        ClientSize = New Size(810, 330)
        PumpSwitchCheckBox.SetBounds(10, 60, 100, 22)
        EnrichSwitchCheckBox.SetBounds(120, 60, 80, 22)
        IntervalNumericUpDown.SetBounds(300, 60, 70, 22)
        PumpGrid.SetBounds(10, 90, 790, 75)
        EnrichGrid.SetBounds(10, 175, 790, 52)
        ' The pump grid holds whole numbers, 2 rows by 16; the enrich grid shows one decimal.
        SetupGrid(PumpGrid, 2, 16, "0")
        SetupGrid(EnrichGrid, 1, ModelSetting.ENRICH_COLUM, "0.0")
        PumpGrid.Rows(0).HeaderCell.Value = "Amount"
        PumpGrid.Rows(1).HeaderCell.Value = "Duration"
        EnrichGrid.Rows(0).HeaderCell.Value = "Enrich"
        Controls.AddRange(New Control() {PumpSwitchCheckBox, EnrichSwitchCheckBox, IntervalNumericUpDown, PumpGrid, EnrichGrid, VersionTextBox, ModelTextBox, CommentTextBox})
        Dim captions() As String = {"Interval (s)", "Version", "Model", "Comment"}
        Dim boxes() As Control = {IntervalNumericUpDown, VersionTextBox, ModelTextBox, CommentTextBox}
        ' The interval box keeps its bounds at (300, 60) and only gets a label, at x 215; the
        ' other boxes go to x 90 at y 238, 266 and 294, and the comment box is 700 wide.
        For i As Integer = 0 To 3
            If i > 0 Then boxes(i).SetBounds(90, 210 + i * 28, If(i = 3, 700, 250), 22)
            ' Each label sits 85 pixels left of its box and 3 pixels lower.
            Controls.Add(New Label With {.Text = captions(i), .Bounds = New Rectangle(boxes(i).Left - 85, boxes(i).Top + 3, 80, 20)})
        Next
        Controls.Add(ToolStrip1)
        Controls.Add(MenuStrip1)
    End Sub

    ''' <summary>
    ''' Headers are the column indexes 0 to cols - 1, and sorting is off so cell positions keep
    ''' matching the array indexes.
    ''' </summary>
    Private Sub SetupGrid(ByVal grid As DataGridView, ByVal rows As Integer, ByVal cols As Integer, ByVal format As String)
        grid.AllowUserToAddRows = False
        grid.ColumnCount = cols
        grid.RowCount = rows
        grid.AllowUserToDeleteRows = False
        grid.AllowUserToResizeRows = False
        grid.RowHeadersWidth = 80
        grid.DefaultCellStyle.Format = format
        For Each col As DataGridViewColumn In grid.Columns
            col.HeaderText = CStr(col.Index)
            col.Width = 44
            col.SortMode = DataGridViewColumnSortMode.NotSortable
        Next
    End Sub

    Private Sub pumpForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        PumpSwitchCheckBox.Checked = accelpumpSwitch
        EnrichSwitchCheckBox.Checked = enrichSwitch
        ' readPumpdata clamps the interval to 0.1-5.0; a value outside shows (and holds) the bound.
        accelpumpBetween = Math.Min(Math.Max(accelpumpBetween, IntervalNumericUpDown.Minimum), IntervalNumericUpDown.Maximum)
        IntervalNumericUpDown.Value = accelpumpBetween
        ' The grid is addressed (column, row) and pumpdata (row, column).
        For j As Integer = 0 To 15
            PumpGrid(j, 0).Value = pumpdata(0, j)
            PumpGrid(j, 1).Value = pumpdata(1, j)
        Next
        For i As Integer = 0 To ModelSetting.ENRICH_COLUM - 1
            EnrichGrid(i, 0).Value = enrichdata(i)
        Next
        VersionTextBox.Text = version
        ModelTextBox.Text = model
        CommentTextBox.Text = comment
        childToolStripStatuslabel.BorderSides = ToolStripStatusLabelBorderSides.All
        childToolStripStatuslabel.BorderStyle = Border3DStyle.RaisedInner
        ' The label goes on the main window's status strip, is removed again in FormClosed, and
        ' activates this window when clicked.
        Form1.StatusStrip1.Items.Add(childToolStripStatuslabel)
        loading = False
        ' Called after loading is cleared; saveFlag is still True, so the title has no asterisk.
        titleSet()
    End Sub

    ''' <summary>The title and the status label: the name, the file name, and * while unsaved.</summary>
    Public Sub titleSet()
        Dim name As String = filename
        If name = "" Then name = My.Resources.newmapname
        ' For example, filename "a.map" with saveFlag False gives PUMP_NAME & " - a.map *".
        Text = Appsetting.PUMP_NAME & " - " & name & If(saveFlag, "", " *")
        childToolStripStatuslabel.Text = Text
    End Sub

    ''' <summary>
    ''' Shared by every editor: edits made while loading are ignored; any other edit marks the data
    ''' unsaved and refreshes the title.
    ''' </summary>
    Private Sub Edited()
        If loading Then Return
        saveFlag = False
        titleSet()
    End Sub

    ''' <summary>
    ''' A cell edit is stored only when it is a number within the row's limits (a number out of
    ''' them gives a message); otherwise it is refused and the cell shows the old value.
    ''' </summary>
    Private Sub Grid_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles PumpGrid.CellValueChanged, EnrichGrid.CellValueChanged
        ' Header cells report row -1 and are skipped.
        If loading OrElse e.RowIndex < 0 Then Return
        Dim grid As DataGridView = DirectCast(sender, DataGridView)
        Dim isPump As Boolean = grid Is PumpGrid
        ' Pump limits are looked up by row, so amount and duration each have their own range; the
        ' enrich row has one range.
        Dim min As Decimal = If(isPump, ModelSetting.PUMPFORM_Y_MIN(e.RowIndex), ModelSetting.ENRICHFORM_Y_MIN)
        Dim max As Decimal = If(isPump, ModelSetting.PUMPFORM_Y_MAX(e.RowIndex), ModelSetting.ENRICHFORM_Y_MAX)
        ' Pump values use scale 1, so they are whole numbers. Math.Round rounds halves to even: at
        ' scale 10, 2.25 gives 22.5, then 22 and 2.2.
        Dim scale As Decimal = If(isPump, 1D, Appsetting.ENRICH_POINTADJUST_ENIGMA)
        Dim value As Decimal
        Dim ok As Boolean = Decimal.TryParse(CStr(grid(e.ColumnIndex, e.RowIndex).Value), value)
        ' The controller keeps value x scale as a whole number, so finer decimals are rounded off.
        value = Math.Round(value * scale) / scale
        Dim message As String = ""
        If value > max Then
            message = My.Resources.setting_value_over
        ElseIf value < min Then
            message = My.Resources.setting_value_under
        End If
        ' An edit is accepted only if it parsed and is within range.
        ok = ok And message = ""
        ' Set while the cell is rewritten, so these writes do not come back through this handler.
        loading = True
        If Not ok Then
            ' A refused edit puts back the value the array still holds.
            grid(e.ColumnIndex, e.RowIndex).Value = If(isPump, pumpdata(e.RowIndex, e.ColumnIndex), enrichdata(e.ColumnIndex))
        ElseIf isPump Then
            pumpdata(e.RowIndex, e.ColumnIndex) = value
        Else
            enrichdata(e.ColumnIndex) = value
        End If
        ' The cell shows the rounded value, so the display matches what was stored.
        If ok Then grid(e.ColumnIndex, e.RowIndex).Value = value
        loading = False
        ' Edited runs only after loading is cleared, since it returns early while loading is True.
        If ok Then Edited()
        ' The message comes last, after the cell and the arrays are settled.
        If message <> "" Then MessageBox.Show(message, My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    ''' <summary>
    ''' Any change copies all six controls back into the fields, so every field always matches what
    ''' is shown.
    ''' </summary>
    Private Sub Fields_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles PumpSwitchCheckBox.CheckedChanged, EnrichSwitchCheckBox.CheckedChanged, IntervalNumericUpDown.ValueChanged, VersionTextBox.TextChanged, ModelTextBox.TextChanged, CommentTextBox.TextChanged
        If loading Then Return
        accelpumpSwitch = PumpSwitchCheckBox.Checked
        enrichSwitch = EnrichSwitchCheckBox.Checked
        accelpumpBetween = IntervalNumericUpDown.Value
        version = VersionTextBox.Text
        model = ModelTextBox.Text
        comment = CommentTextBox.Text
        Edited()
    End Sub

    Private Sub Save_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SaveSToolStripMenuItem.Click, SaveAsAToolStripMenuItem.Click
        ' The title is refreshed only when SaveMapFile returns True; the item clicked decides
        ' between Save and Save As.
        If Form1.SaveMapFile(Me, sender Is SaveAsAToolStripMenuItem) Then titleSet()
    End Sub

    Private Sub CloseCToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CloseCToolStripMenuItem.Click
        Close()
    End Sub

    Private Sub Write_Click(ByVal sender As Object, ByVal e As EventArgs) Handles WriteToolStripMenuItem.Click, WriteToolStripButton.Click
        ' Verification runs only when the write returns True; the True argument marks it as a
        ' check after a write, and the Verify command passes False.
        If Form1.WritePumpData(Me) Then
            Form1.VerifyPumpData(Me, True)
        End If
    End Sub

    Private Sub Verify_Click(ByVal sender As Object, ByVal e As EventArgs) Handles VerifyToolStripMenuItem.Click, VerifyToolStripButton.Click
        Form1.VerifyPumpData(Me, False)
    End Sub

    Private Sub childToolStripStatuslabel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles childToolStripStatuslabel.Click
        Activate()
    End Sub

    Private Sub pumpForm_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        ' Removes the label that Load added, so it does not stay on the main window's status
        ' strip.
        Form1.StatusStrip1.Items.Remove(childToolStripStatuslabel)
    End Sub
End Class
