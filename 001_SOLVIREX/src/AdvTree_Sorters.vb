' Provides two helpers for DevComponents AdvTree columns: a comparer that sorts cells as file
' sizes or dates, and an in-place text editor for one column. SortDateSizeColumn builds an
' ascending and a descending instance of the comparer and attaches them to a column header, which
' then calls Compare for each pair of nodes. AdvTreeCellEditor overlays a TextBoxX on a cell when
' a node is double-clicked or StartEdit is called. It writes the text back through StopEdit on
' Enter or lost focus and raises CellValueChanged when it saves.
Namespace SOLVIREX

''' <summary>
''' 改进的AdvTreeSpecialColumnSorter - 支持多种日期格式和改进的数值排序
''' </summary>
Public Class AdvTreeSpecialColumnSorter
    Implements IComparer
    Private isAsc As Boolean
    ''' <summary>
    ''' Column whose cell text is compared; an index outside a node's cells makes that node compare
    ''' as empty text.
    ''' </summary>
    Private indexColumn As Integer
    ''' <summary>
    ''' Private, so instances come only from SortDateSizeColumn, which makes one of each direction.
    ''' </summary>
    Private Sub New(ColumnIndex As Integer, Ascending As Boolean)
        isAsc = Ascending
        indexColumn = ColumnIndex
    End Sub
    ''' <summary>
    ''' Uses size order only when both cells parse as sizes. In every other case it falls back to
    ''' date order, where text that cannot be read as a date counts as the default date.
    ''' </summary>
    Private Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
        Dim defaultDateTimeString As String = Global_Tools_and_Defaults.default_date

        Dim node1 = DirectCast(x, DevComponents.AdvTree.Node)
        Dim node2 = DirectCast(y, DevComponents.AdvTree.Node)

        Dim cellText1 As String = GetCellTextSafe(node1, indexColumn)
        Dim cellText2 As String = GetCellTextSafe(node2, indexColumn)

        ' 尝试数值排序（适用于文件大小列）
        Dim value1 As Double = GetNumericValue(cellText1)
        Dim value2 As Double = GetNumericValue(cellText2)

        ' Double.MinValue marks text that is not a size. If only one side is a size, the pair
        ' drops through to date comparison.
        If value1 <> Double.MinValue And value2 <> Double.MinValue Then
            ' 都是数值型数据，进行数值比较
            If isAsc Then
                Return value1.CompareTo(value2)
            Else
                ' Swapping the operands gives descending order without negating the result.
                Return value2.CompareTo(value1)
            End If
        End If

        ' 尝试日期排序（适用于时间列）
        Dim oneTime As Date
        Dim secTime As Date

        ' 尝试解析第一个时间字符串
        Try
            ' 清理时间字符串，移除相对时间部分
            Dim time1 As String = CleanDateString(cellText1)
            ' Convert.ToDateTime parses with the current culture, so accepted date formats depend
            ' on the machine settings.
            oneTime = Convert.ToDateTime(time1)
        Catch ex As Exception
            ' Text that cannot be parsed, including empty cells, is treated as the default date.
            ' It therefore sorts together with other unreadable cells.
            oneTime = Convert.ToDateTime(defaultDateTimeString)
        End Try

        ' 尝试解析第二个时间字符串
        Try
            ' 清理时间字符串，移除相对时间部分
            Dim time2 As String = CleanDateString(cellText2)
            secTime = Convert.ToDateTime(time2)
        Catch ex As Exception
            secTime = Convert.ToDateTime(defaultDateTimeString)
        End Try

        If isAsc Then
            ' Reached for any pair that is not two sizes, so two plain words compare as equal
            ' here.
            Return Date.Compare(oneTime, secTime)
        Else
            Return Date.Compare(secTime, oneTime)
        End If

    End Function

    ''' <summary>
    ''' 安全地获取单元格文本 - 防止 NullReferenceException
    ''' </summary>
    ''' <param name="n">节点</param>
    ''' <param name="colIndex">列索引</param>
    ''' <returns>单元格文本，如果获取失败则返回空字符串</returns>
    Private Function GetCellTextSafe(n As DevComponents.AdvTree.Node, colIndex As Integer) As String
        ' 检查空引用
        If n Is Nothing Then Return ""
        If n.Cells Is Nothing Then Return ""

        ' 检查索引范围
        If colIndex < 0 OrElse colIndex >= n.Cells.Count Then
            ' A missing column yields "" rather than an exception, so sorting continues and the
            ' node is ranked as non-numeric.
            Return ""
        End If

        ' 安全获取单元格文本
        Try
            Return n.Cells(colIndex).Text
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' 清理日期字符串，移除相对时间部分
    ''' </summary>
    Private Function CleanDateString(dateString As String) As String
        ' 移除括号中的相对时间部分，如 "(2018-8-22)" 这样的内容
        Dim regex As New System.Text.RegularExpressions.Regex("\s*\([^)]*\).*$")
        ' The pattern cuts from the first parenthesised group to the end: "2018-8-22 10:00 (3 days
        ' ago)" becomes "2018-8-22 10:00".
        Return regex.Replace(dateString, "").Trim()
    End Function

    ''' <summary>
    ''' 改进的数值解析函数 - 支持多种文件大小格式
    ''' </summary>
    Private Function GetNumericValue(text As String) As Double
        Dim unit As String = ""
        ' 正则表达式匹配文件大小格式 (支持小数点)
        Dim regex As New System.Text.RegularExpressions.Regex("^(\d+(?:,\d{3})*(?:\.\d+)?)\s*(bytes?|KB|MB|GB|TB|PB)?(?:\s.*)?$", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        ' The number may carry thousands commas and a decimal part, followed by an optional
        ' case-insensitive unit and any trailing words. "1,536 KB" matches; "abc" and "" do not.
        Dim match As System.Text.RegularExpressions.Match = regex.Match(text)

        If match.Success Then
            ' 提取数值部分，处理千分位分隔符
            Dim numStr As String = match.Groups(1).Value.Replace(",", "")
            ' Parsing with the invariant culture keeps "." as the decimal point whatever the
            ' machine settings are.
            Dim numValue As Double = Double.Parse(numStr, System.Globalization.CultureInfo.InvariantCulture)

            ' 提取单位并转换为字节
            unit = match.Groups(2).Value.ToUpper()

            ' Units use powers of 1024: "1,536 KB" gives 1536 * 1024 = 1572864, and "2.5 MB" gives
            ' 2.5 * 1048576 = 2621440. A bare number such as "42" is returned unchanged.
            Select Case unit
                Case "BYTE", "BYTES"
                    Return numValue
                Case "KB"
                    Return numValue * 1024
                Case "MB"
                    Return numValue * 1024 * 1024
                Case "GB"
                    Return numValue * 1024 * 1024 * 1024
                Case "TB"
                    Return numValue * 1024 * 1024 * 1024 * 1024
                Case "PB"
                    Return numValue * 1024 * 1024 * 1024 * 1024 * 1024
                Case ""
                    ' 无单位，直接返回数值
                    Return numValue
            End Select
        End If

        ' 如果不是数值格式，返回一个标识值
        Return Double.MinValue
    End Function

    ''' <summary>
    ''' 改进的排序器设置函数
    ''' </summary>
    Public Shared Sub SortDateSizeColumn(AdvTreeName As DevComponents.AdvTree.AdvTree, IndexColumn As Integer, Optional SortNow As Boolean = False, Optional SortDirection As DevComponents.AdvTree.eSortDirection = DevComponents.AdvTree.eSortDirection.None)
        Try
            ' A null tree or an index outside the column list leaves the column untouched.
            If AdvTreeName Is Nothing OrElse IndexColumn < 0 OrElse IndexColumn >= AdvTreeName.Columns.Count Then
                Return
            End If

            Dim specialSorterAsc As AdvTreeSpecialColumnSorter = New AdvTreeSpecialColumnSorter(IndexColumn, True)
            Dim specialSorterDesc As AdvTreeSpecialColumnSorter = New AdvTreeSpecialColumnSorter(IndexColumn, False)
            Dim column As DevComponents.AdvTree.ColumnHeader = AdvTreeName.Columns(IndexColumn)

            If column Is Nothing Then
                Return
            End If

            ' The header calls SortComparer for ascending sorts and SortComparerReverse for
            ' descending ones.
            column.SortComparer = specialSorterAsc
            column.SortComparerReverse = specialSorterDesc

            ' Sorting happens before SortDirection is assigned. With the default of None, the sort
            ' arrow is cleared even after an immediate sort.
            If SortNow Then column.Sort()
            column.SortDirection = SortDirection
        Catch ex As Exception
            ' 静默处理异常，避免界面卡住
        End Try
    End Sub
End Class

''' <summary>
''' AdvTree 单元格编辑器（双击编辑并失焦保存）
''' </summary>
Public Class AdvTreeCellEditor
    Private ReadOnly _tree As DevComponents.AdvTree.AdvTree
    Private ReadOnly _editBox As DevComponents.DotNetBar.Controls.TextBoxX
    ''' <summary>
    ''' Starts at -1 and is replaced by the constructor argument; only this column opens the editor.
    ''' </summary>
    Private _editableColumnIndex As Integer = -1
    ''' <summary>
    ''' The node being edited; set by StartEdit and cleared by StopEdit.
    ''' </summary>
    Private _currentNode As DevComponents.AdvTree.Node

    ''' <summary>
    ''' 单元格值发生变化时触发
    ''' </summary>
    Public Event CellValueChanged(node As DevComponents.AdvTree.Node, columnIndex As Integer, oldValue As String, newValue As String)

    Public Sub New(tree As DevComponents.AdvTree.AdvTree, editableColumnIndex As Integer)
        _tree = tree
        _editableColumnIndex = editableColumnIndex

        ' One hidden box is reused for every edit, parented to the tree so that cell bounds can be
        ' used as its location.
        _editBox = New DevComponents.DotNetBar.Controls.TextBoxX With {
            .Visible = False,
            .Parent = _tree,
            .BorderStyle = BorderStyle.FixedSingle
        }

        ' Dispose removes these three handlers.
        AddHandler _tree.NodeDoubleClick, AddressOf Tree_NodeDoubleClick
        AddHandler _editBox.LostFocus, AddressOf EditBox_LostFocus
        AddHandler _editBox.KeyDown, AddressOf EditBox_KeyDown
    End Sub

    ''' <summary>
    ''' 获取或设置允许编辑的列索引
    ''' </summary>
    Public Property EditableColumnIndex As Integer
        Get
            Return _editableColumnIndex
        End Get
        Set(value As Integer)
            _editableColumnIndex = value
        End Set
    End Property

    ''' <summary>
    ''' 手动启动某个单元格的编辑
    ''' </summary>
    Public Sub StartEdit(node As DevComponents.AdvTree.Node, columnIndex As Integer)
        Try
            ' Calls for any other column are ignored, whether they come from a double-click or
            ' from code.
            If columnIndex <> _editableColumnIndex Then Exit Sub
            If node Is Nothing OrElse columnIndex >= node.Cells.Count Then Exit Sub

            _currentNode = node

            Dim cell As DevComponents.AdvTree.Cell = node.Cells(columnIndex)
            Dim bounds As Rectangle = cell.Bounds

            _editBox.Parent = _tree
            ' The box is inset 2 pixels horizontally and 1 vertically so the cell border stays
            ' visible.
            _editBox.Location = New Point(bounds.X + 2, bounds.Y + 1)
            _editBox.Size = New Size(bounds.Width - 4, bounds.Height - 2)
            _editBox.Text = cell.Text
            ' StopEdit reads the target cell back from Tag.
            _editBox.Tag = cell
            _editBox.Visible = True
            _editBox.BringToFront()
            _editBox.Focus()
            _editBox.SelectAll()
        Catch ex As Exception
            ' 静默忽略编辑启动错误
        End Try
    End Sub

    Private Sub Tree_NodeDoubleClick(sender As Object, e As DevComponents.AdvTree.TreeNodeMouseEventArgs)
        If e.Node Is Nothing Then Exit Sub

        Try
            Dim x As Integer = e.X
            Dim colIndex As Integer = -1
            Dim totalWidth As Integer = 0

            ' Finds the clicked column by adding up absolute widths. With widths 100 and 150, x =
            ' 120 passes 100 and stops at 250, giving column 1. A click past the last column
            ' leaves colIndex at -1.
            For i As Integer = 0 To _tree.Columns.Count - 1
                totalWidth += _tree.Columns(i).Width.Absolute
                If x < totalWidth Then
                    colIndex = i
                    Exit For
                End If
            Next

            If colIndex = _editableColumnIndex Then
                StartEdit(e.Node, colIndex)
            End If
        Catch ex As Exception
            ' 忽略计算错误
        End Try
    End Sub

    Private Sub EditBox_LostFocus(sender As Object, e As EventArgs)
        StopEdit(save:=True)
    End Sub

    Private Sub EditBox_KeyDown(sender As Object, e As KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.Enter
                StopEdit(save:=True)
                e.Handled = True
                ' SuppressKeyPress keeps Enter and Escape from reaching the box as typed keys.
                e.SuppressKeyPress = True
            Case Keys.Escape
                StopEdit(save:=False)
                e.Handled = True
                e.SuppressKeyPress = True
        End Select
    End Sub

    Public Sub StopEdit(save As Boolean)
        Try
            ' With no Tag or node, no edit is in progress, so the cell is not changed.
            If _editBox.Tag IsNot Nothing AndAlso _currentNode IsNot Nothing Then
                Dim cell As DevComponents.AdvTree.Cell = CType(_editBox.Tag, DevComponents.AdvTree.Cell)
                Dim oldText As String = cell.Text
                If save Then
                    cell.Text = _editBox.Text
                    ' Raised only when saving, even if the text is unchanged; oldText is read
                    ' before the assignment.
                    RaiseEvent CellValueChanged(_currentNode, _editableColumnIndex, oldText, cell.Text)
                End If
            End If
        Finally
            ' Finally hides and resets the editor even if writing the cell or an event handler
            ' throws.
            _editBox.Visible = False
            _editBox.Tag = Nothing
            _currentNode = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' A plain method, not IDisposable, so the owner must call it to detach the handlers and free
    ''' the box.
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
