''' <summary>
''' Row header cell of the map grid: paints the header's text (the throttle, "100%" down to
''' "  0%") in the header style's font, colour and alignment, with no current-row glyph.
''' </summary>
Public Class myDataGridViewRowHeaderCell
    Inherits System.Windows.Forms.DataGridViewRowHeaderCell

    Protected Overrides Sub Paint(ByVal graphics As Graphics, ByVal clipBounds As Rectangle, ByVal cellBounds As Rectangle, ByVal rowIndex As Integer, ByVal cellState As DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As DataGridViewCellStyle, ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle, ByVal paintParts As DataGridViewPaintParts)
        ' Background, border and error icon as usual; the text is drawn below instead of the glyph.
        MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts And Not DataGridViewPaintParts.ContentForeground)
        If (paintParts And DataGridViewPaintParts.ContentForeground) = 0 Or value Is Nothing Then Return

        Dim flags As TextFormatFlags = TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine Or TextFormatFlags.NoPrefix
        Select Case cellStyle.Alignment
            Case DataGridViewContentAlignment.TopRight, DataGridViewContentAlignment.MiddleRight, DataGridViewContentAlignment.BottomRight
                flags = flags Or TextFormatFlags.Right
            Case DataGridViewContentAlignment.TopCenter, DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.BottomCenter
                flags = flags Or TextFormatFlags.HorizontalCenter
        End Select
        Dim textBounds As New Rectangle(cellBounds.X + 2, cellBounds.Y, cellBounds.Width - 6, cellBounds.Height)
        TextRenderer.DrawText(graphics, CStr(value), cellStyle.Font, textBounds, cellStyle.ForeColor, flags)
    End Sub
End Class
