Imports System.Windows.Forms

Namespace SOLVIREX
Public Class SetListView

	''' <summary>
	''' Removes every selected row, then selects the row that moved into the first removed position.
	''' If that position is now past the end, it wraps to row 0. Example: five rows with index 4
	''' selected leave four rows, 4 equals the count, so row 0 is selected.
	''' </summary>
	Public Shared Sub DeleteListViewItemMoveToNext(ListViewName As ListView)
		Dim IndexNumer As Integer

		If ListViewName.SelectedItems.Count > 0 Then
			IndexNumer = ListViewName.SelectedItems.Item(0).Index

			For Each item As ListViewItem In ListViewName.SelectedItems
				item.Remove()
			Next

			If ListViewName.Items.Count > 0 Then
				If IndexNumer <> ListViewName.Items.Count Then
					ListViewName.Items.Item(IndexNumer).EnsureVisible()
					ListViewName.Items.Item(IndexNumer).Selected = True
				Else
					ListViewName.Items.Item(0).EnsureVisible()
					ListViewName.Items.Item(0).Selected = True
				End If
			End If

			ListViewName.Focus()
		End If
	End Sub

	''' <summary>
	''' Snapshot of cloned rows that SearchItems rebuilds the list from. BackupSearch must fill it
	''' first, and the Add and Remove methods keep it in step with later edits.
	''' </summary>
	Shared allItems As New List(Of ListViewItem)

	Public Shared Sub BackupSearch(ListViewName As ListView)
		allItems.Clear()
		For Each item As ListViewItem In ListViewName.Items
			Dim newItem As ListViewItem = CType(item.Clone, ListViewItem)
			newItem.Group = item.Group
			allItems.Add(newItem)
		Next
	End Sub

	''' <summary>
	''' A row matches when it has the same number of subitems and every subitem text is equal. Only
	''' one match is removed, the last in the list, because the scan runs backwards and stops at the
	''' first hit.
	''' </summary>
	Public Shared Sub RemoveItemFromSearchBackup(RemovedListViewItem As ListViewItem)
		Dim found As Boolean
		For i As Integer = allItems.Count - 1 To 0 Step -1
			Dim item As ListViewItem = allItems(i)
			found = True
			If item.SubItems.Count = RemovedListViewItem.SubItems.Count Then
				For si = 0 To item.SubItems.Count - 1
					If item.SubItems(si).Text <> RemovedListViewItem.SubItems(si).Text Then
						found = False
						Exit For
					End If
				Next
			Else
				found = False
			End If
			If found Then
				allItems.RemoveAt(i)
				Exit For
			End If
		Next
	End Sub

	Public Shared Sub AddItemToSearchBackup(AddedListViewItem As ListViewItem)
		Dim newItem As ListViewItem = CType(AddedListViewItem.Clone, ListViewItem)
		newItem.Group = AddedListViewItem.Group
		allItems.Add(newItem)
	End Sub

	''' <summary>
	''' Finds rows whose text in any listed column contains the search string, ignoring case. Exit
	''' For adds each row at most once, and column indexes past a row's subitems are skipped.
	''' </summary>
	Public Shared Function SearchItems(ListViewName As ListView, ComparedString As String, ColumnIndexes As Byte()) As Integer
		Dim matchedItemCount As Integer = 0

		ListViewName.BeginUpdate()

		Try
			ListViewName.Items.Clear()

			' An empty search restores every row, each in its group, but returns 0.
			If String.IsNullOrEmpty(ComparedString) Then
				For Each item As ListViewItem In allItems
					ListViewName.Items.Add(CType(item.Clone(), ListViewItem)).Group = item.Group
				Next
				' Exit Try still runs the Finally block, so EndUpdate is called on this path too.
				Exit Try
			End If

			Dim comparedStringLower As String = ComparedString.ToLower()

			For Each item As ListViewItem In allItems
				For Each colIndex As Byte In ColumnIndexes
					If colIndex >= 0 AndAlso colIndex < item.SubItems.Count AndAlso item.SubItems(colIndex).Text.ToLower().Contains(comparedStringLower) Then
						Dim newItem As ListViewItem = CType(item.Clone(), ListViewItem)
						newItem.Group = item.Group
						ListViewName.Items.Add(newItem)
						matchedItemCount += 1
						Exit For
					End If
				Next
			Next

		Finally
			ListViewName.EndUpdate()
		End Try

		Return matchedItemCount
	End Function

End Class
End Namespace
