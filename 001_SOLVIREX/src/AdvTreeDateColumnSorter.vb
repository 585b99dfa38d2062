' Sorts AdvTree rows by the date shown in one column. SortDateColumn builds an ascending and a
' descending sorter for the column index and attaches both to that column header. It can sort at
' once, and then it sets the column's sort direction. Compare parses each node's cell text as a
' date and swaps the operands for the descending sorter.
Namespace SOLVIREX
Public Class AdvTreeDateColumnSorter
    Implements IComparer

    Dim isAsc As Boolean
    Dim indexColumn As Integer

    Private Sub New(ColumnIndex As Integer, Ascending As Boolean)
        isAsc = Ascending
        indexColumn = ColumnIndex
    End Sub

    ''' <summary>
    ''' Text from the first "(" onward is dropped before parsing, so "05/10/2020 (edited)" is read
    ''' as its date part. A cell that fails to parse becomes 01/01/0001, the earliest DateTime, so
    ''' it sorts first ascending and last descending.
    ''' </summary>
    Private Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
        Dim DefaultString As String = "01/01/0001"
        Dim Node_X As DevComponents.AdvTree.Node = x
        Dim Node_Y As DevComponents.AdvTree.Node = y

        Dim dtX As DateTime
        Dim dtY As DateTime
        Try
            Dim s As String = Node_X.Cells(indexColumn).Text
            If s.Contains("(") Then s = s.Split("("c)(0)
            dtX = Convert.ToDateTime(s)
        Catch ex As Exception
            dtX = Convert.ToDateTime(DefaultString)
        End Try
        Try
            Dim s As String = Node_Y.Cells(indexColumn).Text
            If s.Contains("(") Then s = s.Split("("c)(0)
            dtY = Convert.ToDateTime(s)
        Catch ex As Exception
            dtY = Convert.ToDateTime(DefaultString)
        End Try
        If (isAsc) Then
            Return DateTime.Compare(dtX, dtY)
        Else
            Return DateTime.Compare(dtY, dtX)
        End If
    End Function

    Public Shared Sub SortDateColumn(AdvTreeName As DevComponents.AdvTree.AdvTree, IndexDateColumn As Integer, Optional SortNow As Boolean = False, Optional SortDirection As DevComponents.AdvTree.eSortDirection = DevComponents.AdvTree.eSortDirection.None)
        Dim asc As New AdvTreeDateColumnSorter(IndexDateColumn, True)
        Dim des As New AdvTreeDateColumnSorter(IndexDateColumn, False)

        Dim Column As DevComponents.AdvTree.ColumnHeader = AdvTreeName.Columns(IndexDateColumn)

        Column.SortComparer = asc
        Column.SortComparerReverse = des

        If SortNow Then
            Column.Sort()
        End If
        Column.SortDirection = SortDirection
    End Sub
End Class
End Namespace
