Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar

Namespace SOLVIREX
''' <summary>
''' A right-click menu on a tree's rows, made of buttons that the form already shows in an item panel.
''' Each entry runs its button's Click and is enabled as the button is when the menu opens; the item
''' panel and image list of the original menu add nothing to it here.
''' </summary>
Public Class CreateDevContextMenu
    Private ReadOnly tree As AdvTree
    Private ReadOnly items As ButtonItem()
    Private ReadOnly menu As New ContextMenuStrip

    Public Sub New(TreeName As AdvTree, ItemPanelName As ItemPanel, ImageListName As ImageList, MenuItems As ButtonItem())
        tree = TreeName
        items = MenuItems
    End Sub

    ''' <summary>
    ''' Opens the menu when a row is right-clicked, after selecting that row.
    ''' </summary>
    Public Sub ContextMenuFromItemPanelForAdvTreeNode()
        AddHandler tree.MouseUp, AddressOf Tree_MouseUp
    End Sub

    Private Sub Tree_MouseUp(sender As Object, e As MouseEventArgs)
        If e.Button <> MouseButtons.Right OrElse tree.SelectedNode Is Nothing Then Exit Sub
        menu.Items.Clear()
        For Each item As ButtonItem In items
            menu.Items.Add(CreateEntry(item))
        Next
        menu.Show(tree, e.Location)
    End Sub

    Private Function CreateEntry(item As BaseItem) As ToolStripMenuItem
        Dim entry As New ToolStripMenuItem(item.Text) With {.Enabled = item.Enabled, .Visible = item.Visible}
        If item.SubItems.Count > 0 Then
            For Each subItem As BaseItem In item.SubItems
                entry.DropDownItems.Add(CreateEntry(subItem))
            Next
        Else
            AddHandler entry.Click, Sub() item.RaiseClick()
        End If
        Return entry
    End Function
End Class
End Namespace
