Imports System.Collections
Imports System.Text.RegularExpressions
Imports DevComponents.AdvTree

Namespace SOLVIREX
''' <summary>
''' Orders tree nodes by one column's cell text. Both cells are compared as numbers when both parse
''' as numbers, and as dates otherwise.
''' </summary>
Public Class AdvTreeSpecialColumnSorter
	Implements IComparer
	Private isAsc As Boolean
	Private indexColumn As Integer

	''' <summary>
	''' Instances are only created by SortDateSizeColumn, one for each direction.
	''' </summary>
	Private Sub New(ColumnIndex As Integer, Ascending As Boolean)
		isAsc = Ascending
		indexColumn = ColumnIndex
	End Sub

	Private Function IComparer_Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
		' Any cell that fails date parsing gets this fixed early date, so unparseable cells group
		' together.
		Dim NeverDateString As String = "1-1-1000 0:00:00.0000"

		Dim node1 As Node = DirectCast(x, Node)
		Dim node2 As Node = DirectCast(y, Node)

		Dim cellText1 As String = GetCellTextSafe(node1, indexColumn)
		Dim cellText2 As String = GetCellTextSafe(node2, indexColumn)

		Dim numericValue1 As Double = GetNumericValue(cellText1)
		Dim numericValue2 As Double = GetNumericValue(cellText2)
		' Numeric order is used only when both cells parse. If either one is Double.MinValue, both
		' fall through to date order.
		If numericValue1 <> Double.MinValue And numericValue2 <> Double.MinValue Then
			If isAsc Then
				' ascending
				Return numericValue1.CompareTo(numericValue2)
			Else
				' descending
				Return numericValue2.CompareTo(numericValue1)
			End If
		End If

		Dim dateString1 As String
		Dim dateTime1 As DateTime
		Try
			dateString1 = CleanDateString(cellText1)
			dateTime1 = Convert.ToDateTime(dateString1)
		Catch
			dateTime1 = Convert.ToDateTime(NeverDateString)
		End Try

		Dim dateString2 As String
		Dim dateTime2 As DateTime
		Try
			dateString2 = CleanDateString(cellText2)
			dateTime2 = Convert.ToDateTime(dateString2)
		Catch
			dateTime2 = Convert.ToDateTime(NeverDateString)
		End Try

		If isAsc Then
			Return DateTime.Compare(dateTime1, dateTime2)
		Else
			Return DateTime.Compare(dateTime2, dateTime1)
		End If
	End Function

	''' <summary>
	''' Returns "" for a missing node, missing cells or a column past the row's end, so short rows
	''' never throw while sorting.
	''' </summary>
	Private Function GetCellTextSafe(n As Node, colIndex As Integer) As String
		If n Is Nothing OrElse n.Cells Is Nothing Then Return ""
		If colIndex < 0 OrElse colIndex >= n.Cells.Count Then Return ""
		Try
			Return n.Cells(colIndex).Text
		Catch
			Return ""
		End Try
	End Function

	Private Function CleanDateString(dateString As String) As String
		' Keeps digits only, e.g. "12:30 x" becomes "1230".
		Dim regexDateDigit As Regex = New Regex("[^\d]")
		Return regexDateDigit.Replace(dateString, "").Trim()
	End Function

	Private Function GetNumericValue(text As String) As Double
		Dim unit As String = ""
		Dim sizeRegex As Regex = New Regex("(-?\d+(\,\d+)?(\.\d+)?)\s*(KB|MB|GB|TB|PB|kB|Mb|Gb|Tb|Pb|K|M|G|T|P|)\b", RegexOptions.IgnoreCase)

		Dim sizeMatch As Match = sizeRegex.Match(text)
		' Double.MinValue marks text that has no number in it.
		If sizeMatch.Success Then
			' Commas are dropped as thousands separators, and InvariantCulture makes "." the
			' decimal point, e.g. "1,536.5" becomes 1536.5.
			Dim value As Double = Double.Parse(sizeMatch.Groups(1).Value.Replace(",", ""), System.Globalization.CultureInfo.InvariantCulture)
			unit = sizeMatch.Groups(3).Value.ToUpper()

			Select Case unit
				Case "K", "KB", "Kb"
					Return value * 1024
				Case "M", "MB", "Mb"
					Return value * 1024 * 1024
				Case "G", "GB", "Gb"
					Return value * 1024 * 1024 * 1024
				Case "T", "TB", "Tb"
					Return value * 1024 * 1024 * 1024 * 1024
				Case "P", "PB", "Pb"
					Return value * 1024 * 1024 * 1024 * 1024 * 1024
				Case "", ""
					Return value
				Case Else
					Return Double.MinValue
			End Select
		End If
		Return Double.MinValue
	End Function

	''' <summary>
	''' Returns without change for a null tree or an out-of-range column. Any error is swallowed.
	''' </summary>
	Public Shared Sub SortDateSizeColumn(AdvTreeName As DevComponents.AdvTree.AdvTree, IndexColumn As Integer, Optional SortNow As Boolean = False, Optional SortDirection As DevComponents.AdvTree.eSortDirection = Nothing)
		Try
			If AdvTreeName Is Nothing Then Return
			If IndexColumn < 0 OrElse IndexColumn >= AdvTreeName.Columns.Count Then Return

			Dim comparerAsc As IComparer = New AdvTreeSpecialColumnSorter(IndexColumn, True)
			Dim comparerDesc As IComparer = New AdvTreeSpecialColumnSorter(IndexColumn, False)

			Dim column As DevComponents.AdvTree.ColumnHeader = AdvTreeName.Columns(IndexColumn)
			If column Is Nothing Then Return

			column.SortComparer = comparerAsc
			column.SortComparerReverse = comparerDesc

			If SortNow Then column.Sort()

			' The direction is set after the optional sort.
			column.SortDirection = SortDirection

		Catch
		End Try
	End Sub

End Class
End Namespace
