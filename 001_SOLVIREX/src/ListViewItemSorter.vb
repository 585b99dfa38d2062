' Orders ListView rows by the text of one subitem column. Values are compared as numbers, as dates
' or as strings, depending on what both values parse as. SortColumn installs a new sorter with the
' chosen order, sorts at once and returns that order so the caller can keep it.
' SortColumnInvertLastOrder flips a stored order and hands it to SortColumn.
Namespace SOLVIREX
Public Class ListViewItemSorter
    Implements IComparer
    Private Sub New(ByVal column_number As Integer, ByVal sort_order As SortOrder, Optional ByVal is_date_column As Boolean = False)
        ' Store the column number.
        m_ColumnNumber = column_number
        ' Store the sort order.
        m_SortOrder = sort_order
        ' store if column is date or not
        m_IsDateColumn = is_date_column
    End Sub

    Private m_ColumnNumber As Integer
    Private m_SortOrder As SortOrder
    Private m_IsDateColumn As Boolean

    Private Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim item_x As ListViewItem = CType(x, ListViewItem)
        Dim item_y As ListViewItem = CType(y, ListViewItem)

        Dim string_x As String
        ' A row with fewer subitems than the column index compares as an empty string instead of
        ' throwing.
        If item_x.SubItems.Count <= m_ColumnNumber Then
            string_x = ""
        Else
            string_x = item_x.SubItems(m_ColumnNumber).Text
        End If

        Dim string_y As String
        If item_y.SubItems.Count <= m_ColumnNumber Then
            string_y = ""
        Else
            string_y = item_y.SubItems(m_ColumnNumber).Text
        End If

        ' Only for date columns, any annotation from the first "(" onward is removed and the rest
        ' is trimmed.
        If m_IsDateColumn Then
            If string_x.Contains("(") Then
                string_x = string_x.Split("("c)(0).Trim()
            End If
            If string_y.Contains("(") Then
                string_y = string_y.Split("("c)(0).Trim()
            End If
        End If

        ' Remove Disk (sfx)
        If IsNumeric(string_x.Replace("(sfx)", "")) Then
            ' The "(sfx)" marker is removed only when what remains is numeric, so "700(sfx)"
            ' compares as 700, while non-numeric text keeps the marker.
            string_x = string_x.Replace("(sfx)", "")
        End If
        If IsNumeric(string_y.Replace("(sfx)", "")) Then
            string_y = string_y.Replace("(sfx)", "")
        End If
        Dim result As Integer
        ' A numeric comparison is tried first, then a date comparison, then a culture-aware string
        ' comparison. Each needs both values to qualify, so "9" against "10" puts 9 first, while
        ' "9" against "abc" falls back to string order. Descending swaps the operands instead of
        ' negating the result.
        If m_SortOrder = SortOrder.Ascending Then
            If IsNumeric(string_x) AndAlso IsNumeric(string_y) Then
                result = Val(string_x).CompareTo(Val(string_y))
            ElseIf IsDate(string_x) AndAlso IsDate(string_y) Then
                Dim Comparer As DateTime = DateTime.Parse(string_x)
                result = Comparer.CompareTo(DateTime.Parse(string_y))
            Else
                result = String.Compare(string_x, string_y)
            End If
        Else
            If IsNumeric(string_x) AndAlso IsNumeric(string_y) Then
                result = Val(string_y).CompareTo(Val(string_x))
            ElseIf IsDate(string_x) AndAlso IsDate(string_y) Then
                Dim Comparer As DateTime = DateTime.Parse(string_y)
                result = Comparer.CompareTo(DateTime.Parse(string_x))
            Else
                result = String.Compare(string_y, string_x)
            End If
        End If

        Return result
    End Function

    Public Shared Function SortColumn(ByVal listViewName As ListView, ByVal IndexColumn As Integer, Optional ByVal SortOrder As SortOrder = SortOrder.Descending, Optional ByVal IsDateColumn As Boolean = False) As SortOrder
        listViewName.ListViewItemSorter = New ListViewItemSorter(IndexColumn, SortOrder, IsDateColumn)
        listViewName.Sort()
        Return SortOrder
    End Function

    Public Shared Function SortColumnInvertLastOrder(ByVal listViewName As ListView, ByVal IndexColumn As Integer, Optional ByVal LastSortOrder As SortOrder = SortOrder.Ascending, Optional ByVal IsDateColumn As Boolean = False) As SortOrder
        Dim NewSortOrder As SortOrder
        ' Only Descending flips to Ascending, while Ascending and None both give Descending, so a
        ' call with the default sorts descending.
        If LastSortOrder = SortOrder.Descending Then
            NewSortOrder = SortOrder.Ascending
        Else
            NewSortOrder = SortOrder.Descending
        End If
        Return SortColumn(listViewName, IndexColumn, NewSortOrder, IsDateColumn)
    End Function
End Class
End Namespace
