''' <summary>
''' The chart of a map window: one line per throttle row over rpm, drawn from the grid in
''' PictureBox5 (x from 0 in steps of SPDRESOLUTION, y from VALUE_MIN to VALUE_MAX). The map
''' window redraws it through chartForm_PictureBox5_Refresh; it closes with the map window.
''' </summary>
Public Class ChartForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents PictureBox5 As New PictureBox With {.Dock = DockStyle.Fill, .BackColor = Color.White}
    Private table As TableForm

    Public Sub New(ByVal table As TableForm)
        Me.table = table
        Text = Appsetting.MAP_NAME(table.dataType) & "- Graph"
        Controls.Add(PictureBox5)
        AddHandler table.FormClosed, Sub() Me.Close()
    End Sub

    ' The value of a grid cell; a monitor cell ("average" & vbLf & "(count)") gives its average.
    Private Function cellValue(ByVal v As Object) As Decimal
        If TypeOf v Is String Then
            Dim d As Decimal
            Decimal.TryParse(CStr(v).Split(CChar(vbLf))(0), d)
            Return d
        End If
        Return CDec(v)
    End Function

    Private Sub PictureBox5_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox5.Resize
        PictureBox5.Invalidate()
    End Sub

    Private Sub PictureBox5_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles PictureBox5.Paint
        DrawChart(e.Graphics, PictureBox5.ClientRectangle)
    End Sub

    Public Sub DrawChart(ByVal g As Graphics, ByVal bounds As Rectangle)
        Dim dtype As Integer = table.dataType
        Dim grid As DataGridView = table.DataGridViewUserControl1
        Dim cols As Integer = Appsetting.SPDCOLUM(dtype)
        If grid Is Nothing OrElse grid.ColumnCount < cols OrElse grid.RowCount < 21 Then Exit Sub
        Dim vmin As Decimal = ModelSetting.VALUE_MIN(dtype)
        Dim vmax As Decimal = ModelSetting.VALUE_MAX(dtype)
        Dim plot As New Rectangle(bounds.X + 40, bounds.Y + 16, bounds.Width - 52, bounds.Height - 38)
        If plot.Width < 10 OrElse plot.Height < 10 Then Exit Sub
        Dim f As New Font("Calibri", 8.0!)
        Dim xAt = Function(i As Integer) CSng(plot.X + plot.Width * i / Math.Max(1, cols - 1))
        Dim yAt = Function(v As Decimal) CSng(plot.Bottom - plot.Height * (Math.Max(vmin, Math.Min(vmax, v)) - vmin) / (vmax - vmin))

        g.Clear(Color.White)
        ' Value axis in steps of 1, 2 or 5 times a power of ten (at most eight of them), rpm axis
        ' labelled at most about eight times.
        Dim vstep As Decimal = CDec(Math.Pow(10, Math.Floor(Math.Log10((vmax - vmin) / 8))))
        For Each m As Decimal In {1D, 2D, 5D, 10D}
            If (vmax - vmin) / (vstep * m) <= 8 Then vstep = vstep * m : Exit For
        Next
        For v As Decimal = Math.Ceiling(vmin / vstep) * vstep To vmax Step vstep
            g.DrawLine(If(v = 0, Pens.Gray, Pens.Gainsboro), plot.X, yAt(v), plot.Right, yAt(v))
            g.DrawString(v.ToString("0.###"), f, Brushes.Black, bounds.X + 2, yAt(v) - 7)
        Next
        Dim stepCol As Integer = Math.Max(1, CInt(Math.Ceiling(cols / 8)))
        For i As Integer = 0 To cols - 1 Step stepCol
            g.DrawLine(Pens.Gainsboro, xAt(i), plot.Y, xAt(i), plot.Bottom)
            g.DrawString(CStr(i * Appsetting.SPDRESOLUTION(dtype)), f, Brushes.Black, xAt(i) - 10, plot.Bottom + 3)
        Next
        g.DrawRectangle(Pens.Black, plot)
        g.DrawString("rpm", f, Brushes.Black, plot.Right - 18, bounds.Y + 2)

        ' Grid row 0 is throttle 100% (red), row 20 is 0% (blue).
        For j As Integer = 20 To 0 Step -1
            Dim t As Double = (20 - j) / 20
            Using pen As New Pen(Color.FromArgb(CInt(230 * t), 40, CInt(230 * (1 - t))))
                Dim pts(cols - 1) As PointF
                For i As Integer = 0 To cols - 1
                    pts(i) = New PointF(xAt(i), yAt(cellValue(grid.Item(i, j).Value)))
                Next
                If cols > 1 Then g.DrawLines(pen, pts)
            End Using
        Next
        g.DrawString("0%", f, Brushes.Blue, plot.X, bounds.Y + 2)
        g.DrawString("100%", f, Brushes.Red, plot.X + 22, bounds.Y + 2)
    End Sub
End Class
