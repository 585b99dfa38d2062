Namespace SOLVIREX

Public Class SetListView
    ''' <summary>
    ''' Shared by every ListView. Calling BackupSearch on another list replaces this backup.
    ''' </summary>
    Private Shared allItems As List(Of ListViewItem) = New List(Of ListViewItem)()

    Public Shared Sub DeleteListViewItemMoveToNext(ListViewName As ListView)

        Dim index As Integer

        If ListViewName.SelectedItems.Count > 0 Then
            index = ListViewName.SelectedItems.Item(0).Index

            For Each item As ListViewItem In ListViewName.SelectedItems
                item.Remove()
            Next

            If ListViewName.Items.Count > 0 Then
                ' Index is the first removed row. The next row now sits there; if the removed rows
                ' were at the end, selection wraps to the first row.
                If index <> ListViewName.Items.Count Then
                    ListViewName.Items(index).EnsureVisible()
                    ListViewName.Items(index).Selected = True
                Else
                    ListViewName.Items(0).EnsureVisible()
                    ListViewName.Items(0).Selected = True
                End If

            End If

            ListViewName.Focus()

        End If

    End Sub

    Public Shared Sub BackupSearch(ListViewName As ListView)

        allItems.Clear()

        For Each item As ListViewItem In ListViewName.Items
            ' A copy is kept because a ListViewItem can belong to only one ListView, and the
            ' original stays in the visible list.
            Dim cloneItem As ListViewItem = DirectCast(item.Clone(), ListViewItem)
            cloneItem.Group = item.Group
            allItems.Add(cloneItem)
        Next

    End Sub

    Public Shared Sub RemoveItemFromSearchBackup(RemovedListViewItem As ListViewItem)

        ' Rows match when every subitem text is equal. Only one matching copy, the last one, is
        ' removed per call.
        For itemindex As Integer = allItems.Count - 1 To 0 Step -1

            Dim sourceItem = allItems(itemindex)
            Dim isMatch = True

            If sourceItem.SubItems.Count = RemovedListViewItem.SubItems.Count Then
                For i As Integer = 0 To sourceItem.SubItems.Count - 1

                    If sourceItem.SubItems(i).Text <> RemovedListViewItem.SubItems(i).Text Then
                        isMatch = False
                        Exit For
                    End If
                Next
            Else
                isMatch = False
            End If

            If isMatch Then
                allItems.RemoveAt(itemindex)
                Exit For
            End If
        Next

    End Sub

    Public Shared Sub AddItemToSearchBackup(AddedListViewItem As ListViewItem)
        ' 将ListView项添加到搜索备份
        Dim cloneItem As ListViewItem = DirectCast(AddedListViewItem.Clone(), ListViewItem)
        cloneItem.Group = AddedListViewItem.Group
        allItems.Add(cloneItem)

    End Sub

    Public Shared Function SearchItems(ListViewName As ListView, ComparedString As String, ColumnIndexes As Byte()) As Integer

        Dim foundCount As Integer = 0

        ' 暂停ListView绘制
        ListViewName.BeginUpdate()

        Try
            ' 清空ListView
            ListViewName.Items.Clear()

            ' 根据搜索条件添加匹配的项
            If String.IsNullOrEmpty(ComparedString) Then
                ' 空搜索词时显示所有项目
                For Each item As ListViewItem In allItems
                    ' Clones are added so backup entries never become owned by the ListView and
                    ' survive the next Clear.
                    Dim newItem = ListViewName.Items.Add(DirectCast(item.Clone(), ListViewItem))
                Next
            Else
                ' 搜索匹配的项
                For Each item As ListViewItem In allItems
                    For Each ArrColumnIndexes As Byte In ColumnIndexes

                        If ArrColumnIndexes >= 0 AndAlso ArrColumnIndexes < item.SubItems.Count Then
                            Dim columnText As String = item.SubItems(ArrColumnIndexes).Text

                            ' Case-insensitive substring match on any listed column. Exit For adds
                            ' each row at most once.
                            If columnText.ToLower.Contains(ComparedString.ToLower) Then
                                Dim itemAdd As ListViewItem = DirectCast(item.Clone(), ListViewItem)
                                Dim newItem = ListViewName.Items.Add(itemAdd)

                                foundCount += 1
                                Exit For
                            End If
                        End If
                    Next
                Next
            End If

        Finally
            ' 恢复ListView绘制
            ListViewName.EndUpdate()
        End Try

        ' An empty search shows all rows but still returns 0.
        Return foundCount

    End Function

End Class

End Namespace
