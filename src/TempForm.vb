''' <summary>
''' The editor of a one-row table over a temperature or voltage axis: sub table 2 of the types 4,
''' 7 and 8 (INJECTIONRATE, DEADTIME, INTAKEAIR). Form1.tempForm_Create sets the fields before
''' Show; every edit goes straight into subdata2 and the texts, which Form1's write, verify and
''' file code read.
''' </summary>
Public Class TempForm
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Indexed by grid column. The cell handlers write each edited value here at once.
    ''' </summary>
    Public subdata2 As Array
    Public dataType As Integer
    Public typestring As String
    Public filename As String
    Public fullpathname As String
    Public writedate As String
    Public savedate As String
    Public version As String
    Public model As String
    Public comment As String
    Public writedmap As Integer
    Public saveFlag As Boolean 'True while the data equals the saved file

    Friend WithEvents MenuStrip1 As New MenuStrip
    Friend WithEvents FileFToolStripMenuItem As New ToolStripMenuItem("&File")
    Friend WithEvents SaveSToolStripMenuItem As New ToolStripMenuItem("&Save")
    Friend WithEvents SaveAsAToolStripMenuItem As New ToolStripMenuItem("Save &As...")
    Friend WithEvents CloseCToolStripMenuItem As New ToolStripMenuItem("&Close")
    Friend WithEvents EnigmaNToolStripMenuItem As New ToolStripMenuItem("Semi-Full (&N)")
    Friend WithEvents WriteToolStripMenuItem As New ToolStripMenuItem("&Write")
    Friend WithEvents VerifyToolStripMenuItem As New ToolStripMenuItem("&Verify")
    Friend WithEvents ToolStrip1 As New ToolStrip
    Friend WithEvents SaveToolStripButton As New ToolStripButton("Save")
    Friend WithEvents WriteToolStripButton As New ToolStripButton("Write")
    Friend WithEvents VerifyToolStripButton As New ToolStripButton("Verify")
    Friend WithEvents DataGridView1 As New DataGridView
    Friend WithEvents ChartPictureBox As New PictureBox
    Friend TitleLabel As New Label
    Friend VersionTextBox As New TextBox
    Friend ModelTextBox As New TextBox
    Friend CommentTextBox As New TextBox
    Private WithEvents childToolStripStatuslabel As New ToolStripStatusLabel
    ''' <summary>
    ''' The number of decimal places derived from SUBFORM2_POINTADJUST in TempForm_Load. It is used
    ''' both for the column format and for rounding edits.
    ''' </summary>
    Private decimals As Integer

    Public Sub New()
        ClientSize = New Size(760, 420)
        ' With MatchOnly, these top-level items are not added to a merged parent menu. Instead
        ' their dropdown items join the parent item whose text matches, and the leading separators
        ' divide them from the parent's own items.
        FileFToolStripMenuItem.MergeAction = MergeAction.MatchOnly
        EnigmaNToolStripMenuItem.MergeAction = MergeAction.MatchOnly
        SaveSToolStripMenuItem.ShortcutKeys = Keys.Control Or Keys.S
        FileFToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {New ToolStripSeparator, SaveSToolStripMenuItem, SaveAsAToolStripMenuItem, New ToolStripSeparator, CloseCToolStripMenuItem})
        EnigmaNToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {New ToolStripSeparator, WriteToolStripMenuItem, VerifyToolStripMenuItem})
        MenuStrip1.Items.AddRange(New ToolStripItem() {FileFToolStripMenuItem, EnigmaNToolStripMenuItem})
        ToolStrip1.Items.AddRange(New ToolStripItem() {SaveToolStripButton, New ToolStripSeparator, WriteToolStripButton, VerifyToolStripButton})
        Dim body As New Panel With {.Dock = DockStyle.Fill}
        TitleLabel.SetBounds(8, 6, 500, 20)
        DataGridView1.SetBounds(8, 28, 744, 50)
        DataGridView1.AllowUserToAddRows = False
        DataGridView1.AllowUserToDeleteRows = False
        DataGridView1.AllowUserToResizeRows = False
        DataGridView1.RowHeadersVisible = False
        DataGridView1.ScrollBars = ScrollBars.None
        DataGridView1.EnableHeadersVisualStyles = False
        ChartPictureBox.SetBounds(8, 84, 744, 180)
        ChartPictureBox.BackColor = Color.White
        ChartPictureBox.BorderStyle = BorderStyle.FixedSingle
        body.Controls.AddRange(New Control() {TitleLabel, DataGridView1, ChartPictureBox})
        ' The three caption-and-box pairs stack 30 pixels apart, and each caption is 3 pixels
        ' lower to line up with its box's text.
        Dim y As Integer = 272
        For Each t As KeyValuePair(Of String, TextBox) In {New KeyValuePair(Of String, TextBox)("Version", VersionTextBox), New KeyValuePair(Of String, TextBox)("Model", ModelTextBox), New KeyValuePair(Of String, TextBox)("Comment", CommentTextBox)}
            body.Controls.Add(New Label With {.Text = t.Key, .Location = New Point(8, y + 3), .AutoSize = True})
            t.Value.SetBounds(80, y, 672, 24)
            body.Controls.Add(t.Value)
            y += 30
        Next
        VersionTextBox.MaxLength = 32
        ModelTextBox.MaxLength = 32
        CommentTextBox.MaxLength = 256
        ' Docking is laid out from the last control to the first. The menu therefore docks
        ' topmost, the toolbar below it, and the body fills what remains.
        Controls.AddRange(New Control() {body, ToolStrip1, MenuStrip1})
        ' Setting MainMenuStrip names the strip whose items are merged into an MDI parent's menu.
        MainMenuStrip = MenuStrip1
    End Sub

    Private Sub TempForm_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        ' For example, an adjustment of 100 gives Log10 = 2, so cells show "F2" and edits round to
        ' two places.
        decimals = CInt(Math.Log10(CDbl(SUBFORM2_POINTADJUST(dataType))))
        TitleLabel.Text = SUBFORM2_TITLE(dataType)
        For i As Integer = 0 To SUBFORM2_COLUM(dataType) - 1
            ' Column headers are the axis values. For example, XMIN -20 with resolution 10 gives
            ' -20, -10, 0 and so on.
            Dim col As New DataGridViewTextBoxColumn With {.HeaderText = CStr(SUBFORM2_XMIN(dataType) + i * SUBFORM2_RESOLUTION(dataType)), .Width = 56, .ValueType = GetType(Decimal), .SortMode = DataGridViewColumnSortMode.NotSortable}
            col.DefaultCellStyle.Format = "F" & decimals
            DataGridView1.Columns.Add(col)
        Next
        DataGridView1.Rows.Add()
        For i As Integer = 0 To SUBFORM2_COLUM(dataType) - 1
            ' Values are loaded before the handlers below are attached, so loading neither rounds
            ' cells nor marks the data as changed.
            DataGridView1(i, 0).Value = CDec(subdata2(i))
        Next
        VersionTextBox.Text = version
        ModelTextBox.Text = model
        CommentTextBox.Text = comment
        AddHandler DataGridView1.CellValidating, AddressOf DataGridView1_CellValidating
        AddHandler DataGridView1.CellValueChanged, AddressOf DataGridView1_CellValueChanged
        For Each t As TextBox In New TextBox() {VersionTextBox, ModelTextBox, CommentTextBox}
            AddHandler t.TextChanged, AddressOf Texts_TextChanged
        Next

        Me.Icon = FormIcon(dataType)
        ToolStrip1.BackColor = ToolStrpColor(dataType)
        DataGridView1.ColumnHeadersDefaultCellStyle.BackColor = HeaderColor(dataType)
        childToolStripStatuslabel.BorderSides = ToolStripStatusLabelBorderSides.All
        childToolStripStatuslabel.BorderStyle = Border3DStyle.RaisedInner
        childToolStripStatuslabel.Image = FormIcon(dataType).ToBitmap
        childToolStripStatuslabel.BackColor = ToolStrpColor(dataType)
        ' The label is added to Form1's status strip and removed again in TempForm_FormClosed.
        Form1.StatusStrip1.Items.Add(childToolStripStatuslabel)
        ' Freshly loaded data counts as saved, so the title shows no " *".
        saveFlag = True
        formTitleSet()
    End Sub

    ''' <summary>Title: the type, the file name (or the new-map name) and " *" while unsaved.</summary>
    Public Sub formTitleSet()
        childToolStripStatuslabel.Text = If(filename = "", MAP_NAME(dataType) & My.Resources.newmapname, filename)
        ' The title ends with " *" while saveFlag is False.
        Text = MAP_NAME(dataType) & "- " & childToolStripStatuslabel.Text & If(saveFlag, "", " *")
    End Sub

    Private Sub changed()
        saveFlag = False
        formTitleSet()
        ' Every change repaints the chart, so it follows subdata2.
        ChartPictureBox.Invalidate()
    End Sub

    ' A value must be a number within SUBFORM2_Y_MIN..SUBFORM2_Y_MAX; anything else is refused.
    Private Sub DataGridView1_CellValidating(ByVal sender As Object, ByVal e As DataGridViewCellValidatingEventArgs)
        Dim v As Decimal
        ' Text that does not parse is refused with no message. Either way, setting Cancel keeps
        ' the cell in edit mode with the value unaccepted.
        If Not Decimal.TryParse(CStr(e.FormattedValue), v) Then
            e.Cancel = True
        ElseIf v > SUBFORM2_Y_MAX(dataType) Then
            MessageBox.Show(My.Resources.setting_value_over, My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
            e.Cancel = True
        ElseIf v < SUBFORM2_Y_MIN(dataType) Then
            MessageBox.Show(My.Resources.setting_value_under, My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
            e.Cancel = True
        End If
    End Sub

    ' The value is cut to the decimals SUBFORM2_POINTADJUST allows and lands in subdata2 at once.
    Private Sub DataGridView1_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        Dim cell As DataGridViewCell = DataGridView1(e.ColumnIndex, e.RowIndex)
        ' For example, with one decimal, 12.35 becomes 12.4 (AwayFromZero).
        Dim v As Decimal = Math.Round(CDec(cell.Value), decimals, MidpointRounding.AwayFromZero)
        ' Writing the rounded value raises CellValueChanged once more. On that pass the value
        ' already equals its rounding, so it is not written again.
        If v <> CDec(cell.Value) Then cell.Value = v
        ' The grid has one row, so the column index alone selects the slot.
        subdata2(e.ColumnIndex) = v
        changed()
    End Sub

    Private Sub Texts_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Any change in one box copies all three texts into their fields.
        version = VersionTextBox.Text
        model = ModelTextBox.Text
        comment = CommentTextBox.Text
        changed()
    End Sub

    ' The chart of the row: the axis along x, SUBFORM2_Y_MIN..SUBFORM2_Y_MAX along y.
    Private Sub ChartPictureBox_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles ChartPictureBox.Paint
        Dim n As Integer = SUBFORM2_COLUM(dataType)
        ' At least two points are needed because x is spread by dividing by n - 1.
        If subdata2 Is Nothing OrElse n < 2 Then Return
        ' Insets leave 44 pixels on the left for the y labels and 24 at the bottom for the x
        ' labels.
        Dim r As New Rectangle(44, 10, ChartPictureBox.ClientSize.Width - 60, ChartPictureBox.ClientSize.Height - 34)
        Dim ymin As Decimal = SUBFORM2_Y_MIN(dataType)
        Dim span As Single = CSng(SUBFORM2_Y_MAX(dataType) - ymin)
        Dim pts(n - 1) As PointF
        For i As Integer = 0 To n - 1
            ' x is spaced evenly across the rectangle. y maps Y_MIN to the bottom and Y_MAX to the
            ' top. For example, with a range of 0..100, a value of 25 and a height of 146, the
            ' point sits 36.5 pixels above the bottom.
            pts(i) = New PointF(r.Left + CSng(r.Width * i / (n - 1)), r.Bottom - r.Height * CSng(CDec(subdata2(i)) - ymin) / span)
            e.Graphics.DrawString(DataGridView1.Columns(i).HeaderText, Font, Brushes.Black, pts(i).X - 8, r.Bottom + 4)
        Next
        e.Graphics.DrawRectangle(Pens.Gray, r)
        e.Graphics.DrawString(CStr(SUBFORM2_Y_MAX(dataType)), Font, Brushes.Black, 2, r.Top - 6)
        e.Graphics.DrawString(CStr(ymin), Font, Brushes.Black, 2, r.Bottom - 6)
        e.Graphics.DrawLines(Pens.Blue, pts)
        For Each p As PointF In pts
            e.Graphics.FillEllipse(Brushes.Blue, p.X - 3, p.Y - 3, 6, 6)
        Next
    End Sub

    Private Sub SaveSToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SaveSToolStripMenuItem.Click, SaveToolStripButton.Click
        ' EndEdit commits a pending cell edit first, so validation and rounding run and subdata2
        ' holds the value before it is saved.
        DataGridView1.EndEdit()
        If Form1.SaveMapFile(Me, False) Then formTitleSet()
    End Sub

    Private Sub SaveAsAToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SaveAsAToolStripMenuItem.Click
        DataGridView1.EndEdit()
        If Form1.SaveMapFile(Me, True) Then formTitleSet()
    End Sub

    Private Sub CloseCToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CloseCToolStripMenuItem.Click
        Close()
    End Sub

    Private Sub WriteToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles WriteToolStripMenuItem.Click, WriteToolStripButton.Click
        DataGridView1.EndEdit()
        ' A read-back verify runs only after a write reports success.
        If Form1.WriteTempData(Me) = True Then Form1.VerifyTempData(Me, True)
    End Sub

    Private Sub VerifyToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles VerifyToolStripMenuItem.Click, VerifyToolStripButton.Click
        DataGridView1.EndEdit()
        Form1.VerifyTempData(Me, False)
    End Sub

    Private Sub childToolStripStatuslabel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles childToolStripStatuslabel.Click
        Activate()
    End Sub

    ' The status label leaves with the window.
    Private Sub TempForm_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        ' Without this, the label would stay in Form1's status strip after the window closes.
        Form1.StatusStrip1.Items.Remove(childToolStripStatuslabel)
    End Sub
End Class
