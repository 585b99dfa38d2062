Imports DevComponents.AdvTree

Namespace SOLVIREX
''' <summary>
''' Edits one column in place by laying a hidden TextBoxX over the cell.
''' </summary>
Public Class AdvTreeCellEditor
	Private ReadOnly _tree As AdvTree
	Private ReadOnly _editBox As DevComponents.DotNetBar.Controls.TextBoxX
	Private _editableColumnIndex As Integer = -1
	Public Event CellValueChanged(node As Node, columnIndex As Integer, oldValue As String, newValue As String)
	Private _currentNode As Node

	Public Sub New(tree As AdvTree, editableColumnIndex As Integer)
		_tree = tree
		Me._editableColumnIndex = editableColumnIndex

		Dim editBox_DotNetBarTextBox As New DevComponents.DotNetBar.Controls.TextBoxX()
		editBox_DotNetBarTextBox.Visible = False
		' The tree is the parent, so the box's Location is in tree coordinates.
		editBox_DotNetBarTextBox.Parent = _tree
		editBox_DotNetBarTextBox.BorderStyle = BorderStyle.FixedSingle
		_editBox = editBox_DotNetBarTextBox

		AddHandler _tree.NodeDoubleClick, AddressOf Tree_NodeDoubleClick
		AddHandler _editBox.LostFocus, AddressOf EditBox_LostFocus
		AddHandler _editBox.KeyDown, AddressOf EditBox_KeyDown
	End Sub

	Public Property EditableColumnIndex As Integer
		Get
			Return _editableColumnIndex
		End Get
		Set
			_editableColumnIndex = Value
		End Set
	End Property

	Public Sub StartEdit(node As Node, columnIndex As Integer)
		Try
			' Only the configured column can be edited.
			If columnIndex <> _editableColumnIndex Then Return
			If node Is Nothing OrElse columnIndex >= node.Cells.Count Then Return

			_currentNode = node
			Dim targetCell As Cell = node.Cells(columnIndex)
			Dim bounds As Rectangle = targetCell.Bounds

			_editBox.Parent = _tree
			' Inset keeps the cell border visible, e.g. a 100x20 cell at (10,40) gives a 96x18 box
			' at (12,41).
			_editBox.Location = New Point(bounds.X + 2, bounds.Y + 1)
			_editBox.Size = New Size(bounds.Width - 4, bounds.Height - 2)
			_editBox.Text = targetCell.Text
			' Tag holds the edited cell. StopEdit treats a non-null Tag as an edit in progress.
			_editBox.Tag = targetCell
			_editBox.Visible = True
			_editBox.BringToFront()
			_editBox.Focus()
			_editBox.SelectAll()
		Catch
		End Try
	End Sub

	Private Sub Tree_NodeDoubleClick(sender As Object, e As TreeNodeMouseEventArgs)
		If e.Node Is Nothing Then Return

		Try
			Dim x As Integer = e.X
			Dim colIndex As Integer = -1
			Dim total As Integer = 0

			' Hit test sums column widths from the left, e.g. widths 100 and 150 with x=120 give
			' column 1. A click past the last column leaves -1.
			For i As Integer = 0 To _tree.Columns.Count - 1
				total += _tree.Columns(i).Width.Absolute
				If x < total Then
					colIndex = i
					Exit For
				End If
			Next

			If colIndex = _editableColumnIndex Then
				StartEdit(e.Node, colIndex)
			End If
		Catch
		End Try
	End Sub

	''' <summary>
	''' Clicking away commits the edit.
	''' </summary>
	Private Sub EditBox_LostFocus(sender As Object, e As EventArgs)
		StopEdit(save:=True)
	End Sub

	Private Sub EditBox_KeyDown(sender As Object, e As KeyEventArgs)
		If e.KeyCode = Keys.Escape Then
			StopEdit(save:=False)
			e.Handled = True
			' Stops the key from reaching the text box after the edit ends.
			e.SuppressKeyPress = True
		ElseIf e.KeyCode = Keys.Enter Then
			StopEdit(save:=True)
			e.Handled = True
			e.SuppressKeyPress = True
		End If
	End Sub

	Public Sub StopEdit(save As Boolean)
		Try
			' No edit is in progress, so there is nothing to save.
			If _editBox.Tag Is Nothing OrElse _currentNode Is Nothing Then Return

			Dim targetCell As Cell = CType(_editBox.Tag, Cell)

			Dim oldValue As String = targetCell.Text
			If save Then
				targetCell.Text = _editBox.Text
				' Raised on every save, even when the text is unchanged.
				RaiseEvent CellValueChanged(_currentNode, _editableColumnIndex, oldValue, targetCell.Text)
			End If
		Finally
			' Runs whether or not the edit is saved or the handler throws.
			_editBox.Visible = False
			_editBox.Tag = Nothing
			_currentNode = Nothing
		End Try
	End Sub

	''' <summary>
	''' Unhooks the tree event so the tree no longer calls into this editor.
	''' </summary>
	Public Sub Dispose()
		If _editBox IsNot Nothing Then
			RemoveHandler _tree.NodeDoubleClick, AddressOf Tree_NodeDoubleClick
			RemoveHandler _editBox.LostFocus, AddressOf EditBox_LostFocus
			RemoveHandler _editBox.KeyDown, AddressOf EditBox_KeyDown
			_editBox.Dispose()
		End If
	End Sub
End Class
End Namespace
