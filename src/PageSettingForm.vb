''' <summary>
''' Print page setting: margins in hundredths of an inch and the orientation.
''' </summary>
Public Class PageSettingForm
    Inherits System.Windows.Forms.Form

    ' Left, right, top, bottom.
    Friend MarginUpDown() As NumericUpDown = {New NumericUpDown, New NumericUpDown, New NumericUpDown, New NumericUpDown}
    ''' <summary>
    ''' The DialogResult on the OK and Cancel buttons closes the modal dialog with that result
    ''' without any click handler, and AcceptButton and CancelButton below give them Enter and Esc.
    ''' </summary>
    Friend WithEvents LandscapeCheckBox As New CheckBox With {.Text = "Landscape", .AutoSize = True}
    Friend WithEvents OK_Button As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
    Friend WithEvents Cancel_Button As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}

    ''' <summary>
    ''' A new Margins is built from the four up-downs on each read, in the order left, right, top
    ''' and bottom that the constructor takes; CInt turns each Decimal Value into hundredths of an
    ''' inch.
    ''' </summary>
    Public ReadOnly Property margins As System.Drawing.Printing.Margins
        Get
            Return New System.Drawing.Printing.Margins(CInt(MarginUpDown(0).Value), CInt(MarginUpDown(1).Value), CInt(MarginUpDown(2).Value), CInt(MarginUpDown(3).Value))
        End Get
    End Property
    Public ReadOnly Property landscape As Boolean
        Get
            Return LandscapeCheckBox.Checked
        End Get
    End Property

    Public Sub New(ByVal margins As System.Drawing.Printing.Margins, ByVal landscape As Boolean)
        Text = "Page setting"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(260, 200)
        Dim captions() As String = {"Left (1/100 in)", "Right (1/100 in)", "Top (1/100 in)", "Bottom (1/100 in)"}
        ' The values are in the same order as captions and MarginUpDown, so index i pairs a label,
        ' a value and an up-down.
        Dim values() As Integer = {margins.Left, margins.Right, margins.Top, margins.Bottom}
        For i As Integer = 0 To 3
            Controls.Add(New Label With {.Text = captions(i), .Location = New Point(10, 14 + i * 30), .AutoSize = True})
            ' The rows are 30 pixels apart, with the label 4 pixels lower so its text lines up;
            ' for i = 2 the up-down is at y 70 and the label at y 74.
            MarginUpDown(i).SetBounds(150, 10 + i * 30, 90, 24)
            ' Maximum is raised before Value is set, because a Value outside Minimum..Maximum
            ' throws and the default Maximum is 100.
            MarginUpDown(i).Maximum = 500
            ' A stored margin is clamped into 0..500, so 600 shows as 500 and -5 shows as 0.
            MarginUpDown(i).Value = Math.Max(0, Math.Min(500, values(i)))
            Controls.Add(MarginUpDown(i))
        Next
        LandscapeCheckBox.Location = New Point(10, 130)
        LandscapeCheckBox.Checked = landscape
        OK_Button.SetBounds(90, 164, 75, 26)
        Cancel_Button.SetBounds(175, 164, 75, 26)
        AcceptButton = OK_Button
        CancelButton = Cancel_Button
        Controls.AddRange(New Control() {LandscapeCheckBox, OK_Button, Cancel_Button})
    End Sub

    ''' <summary>Edits the page setting of an editor's document and keeps it in My.Settings.</summary>
    Public Shared Sub EditPageSetting(ByVal pd As System.Drawing.Printing.PrintDocument)
        ' The dialog starts from the saved settings, not from pd's current page settings.
        Dim dlg As New PageSettingForm(New System.Drawing.Printing.Margins(My.Settings.printMarginLeft, My.Settings.printMarginRight, My.Settings.printMarginTop, My.Settings.printMarginBottom), My.Settings.printLandscape)
        If dlg.ShowDialog() = DialogResult.OK Then
            ' Only OK changes anything: the document gets the new page settings, and the settings
            ' get the same values for the next dialog and preview.
            pd.DefaultPageSettings.Margins = dlg.margins
            pd.DefaultPageSettings.Landscape = dlg.landscape
            My.Settings.printMarginLeft = dlg.margins.Left
            My.Settings.printMarginRight = dlg.margins.Right
            My.Settings.printMarginTop = dlg.margins.Top
            My.Settings.printMarginBottom = dlg.margins.Bottom
            My.Settings.printLandscape = dlg.landscape
            ' Save keeps the values for the program's next run.
            My.Settings.Save()
        End If
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here.
        dlg.Dispose()
    End Sub

    ''' <summary>
    ''' Shows an editor's page: the print preview where a printer is installed; else (the preview
    ''' dialog needs one, and no printer gives the paper size) the page as drawPage draws it on A4
    ''' paper, at 1/100 inch per pixel, in a plain window.
    ''' </summary>
    Public Shared Sub Preview(ByVal title As String, ByVal pd As System.Drawing.Printing.PrintDocument, ByVal drawPage As Action(Of Object, System.Drawing.Printing.PrintPageEventArgs))
        Dim dlg As Form
        ' IsValid is False when the printer name does not designate an installed printer.
        If pd.PrinterSettings.IsValid Then
            dlg = New PrintPreviewDialog With {.Document = pd}
        Else
            ' The rectangle is A4 (8.27 by 11.69 inches) at one pixel per hundredth of an inch;
            ' landscape swaps it to 1169 by 827.
            Dim paper As New Rectangle(0, 0, 827, 1169)
            If My.Settings.printLandscape Then paper.Size = New Size(paper.Height, paper.Width)
            Dim bmp As New Bitmap(paper.Width, paper.Height)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                Dim m As New System.Drawing.Printing.Margins(My.Settings.printMarginLeft, My.Settings.printMarginRight, My.Settings.printMarginTop, My.Settings.printMarginBottom)
                ' The margin bounds are the paper minus the margins: with 100 on each side of
                ' portrait paper they are (100, 100, 627, 969). drawPage gets pd as its sender, as
                ' a PrintPage handler would.
                drawPage(pd, New System.Drawing.Printing.PrintPageEventArgs(g, New Rectangle(m.Left, m.Top, paper.Width - m.Left - m.Right, paper.Height - m.Top - m.Bottom), paper, pd.DefaultPageSettings))
            End Using
            dlg = New Form With {.Text = title, .ShowInTaskbar = False, .StartPosition = FormStartPosition.CenterParent}
            ' Zoom scales the page to the window and keeps its proportions.
            dlg.Controls.Add(New PictureBox With {.Image = bmp, .SizeMode = PictureBoxSizeMode.Zoom, .Dock = DockStyle.Fill, .BackColor = Color.Gray})
        End If
        ' Both kinds of window open at the same 700 by 800 size.
        dlg.Size = New Size(700, 800)
        dlg.ShowDialog()
        dlg.Dispose()
    End Sub
End Class
