' STAND-IN: CMRmedia.MRUMenu, an outside recent-files menu component that is not to be had here.
' Only the members Form1 uses: it lists recent paths as items under a menu item, newest first
' and without duplicates, and raises MRUItemClicked with the path of the item clicked.
Namespace CMRmedia
    Public Class MRUMenu
        Public Event MRUItemClicked(ByVal sender As Object, ByVal path As String)

        Private ReadOnly owner As ToolStripMenuItem
        Public ReadOnly Items As New List(Of String)
        Public MaxItems As Integer = 8

        Public Sub New(ByVal menuItem As ToolStripMenuItem)
            owner = menuItem
        End Sub

        Public Sub AddItem(ByVal path As String)
            Items.RemoveAll(Function(p) String.Equals(p, path, StringComparison.OrdinalIgnoreCase))
            Items.Insert(0, path)
            If Items.Count > MaxItems Then Items.RemoveRange(MaxItems, Items.Count - MaxItems)
            owner.DropDownItems.Clear()
            For i As Integer = 0 To Items.Count - 1
                Dim item As New ToolStripMenuItem((i + 1) & " " & Items(i))
                item.Tag = Items(i)
                AddHandler item.Click, Sub(s, e) RaiseEvent MRUItemClicked(Me, CStr(DirectCast(s, ToolStripMenuItem).Tag))
                owner.DropDownItems.Add(item)
            Next
            owner.Enabled = Items.Count > 0
        End Sub
    End Class
End Namespace
