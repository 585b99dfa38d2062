Namespace SOLVIREX
Public Class ListViewSpecialColumnSorter
    Implements IComparer

    Private m_ColumnNumber As Integer
    ''' <summary>
    ''' Shared, so every new sorter sets the order that all instances read.
    ''' </summary>
    Private Shared m_SortOrder As SortOrder

    ' Constructor
    Private Sub New(column_number As Integer, sort_order As SortOrder)
        m_ColumnNumber = column_number
        m_SortOrder = sort_order
    End Sub

    ' Compare the items in the appropriate column
    Private Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
        Dim item_x As ListViewItem = CType(x, ListViewItem)
        Dim item_y As ListViewItem = CType(y, ListViewItem)

        ' Get the sub-item values.
        Dim string_x As String
        ' A row with too few sub-items gets an empty string, which is not numeric and so compares
        ' as text.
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

        ' Nettoyer les chaînes
        string_x = CleanString(string_x)
        string_y = CleanString(string_y)

        ' Obtenir les valeurs numériques
        Dim value_x As Double = GetNumericValue(string_x)
        Dim value_y As Double = GetNumericValue(string_y)

        ' Variable pour stocker la date
        Dim dateX As DateTime

        ' Compare them.
        If m_SortOrder = SortOrder.Ascending Then
            ' Double.MinValue marks a non-numeric value. Numbers are compared only when both sides
            ' parse, then dates, otherwise text.
            If value_x <> [Double].MinValue AndAlso value_y <> [Double].MinValue Then
                Return value_x.CompareTo(value_y)
            ElseIf IsDate(string_x) AndAlso IsDate(string_y) Then
                dateX = DateTime.Parse(string_x)
                Return dateX.CompareTo(DateTime.Parse(string_y))
            Else
                Return String.Compare(string_x, string_y)
            End If
        Else
            If value_x <> [Double].MinValue AndAlso value_y <> [Double].MinValue Then
                ' Swapping the operands gives descending order without negating the result.
                Return value_y.CompareTo(value_x)
            ElseIf IsDate(string_x) AndAlso IsDate(string_y) Then
                dateX = DateTime.Parse(string_y)
                Return dateX.CompareTo(DateTime.Parse(string_x))
            Else
                Return String.Compare(string_y, string_x)
            End If
        End If
    End Function

    Private Function CleanString(input As String) As String
        ' Nettoyer la chaîne en enlevant les espaces
        Dim regex As New System.Text.RegularExpressions.Regex("\s+")
        Return regex.Replace(input, "").Trim()
    End Function

    Private Function GetNumericValue(text As String) As Double
        Dim value As Double
        Dim unit As String = ""

        Dim regex As New System.Text.RegularExpressions.Regex("([\d,.]+)\s*([a-zA-Z]*)")
        Dim match As System.Text.RegularExpressions.Match = regex.Match(text)

        If match.Success Then
            ' Convertir la valeur numérique en double
            value = Double.Parse(match.Groups(1).Value.Replace(",", ""), Globalization.CultureInfo.InvariantCulture)
            unit = match.Groups(3).Value.ToUpper()

            ' Conversion des unités en valeurs numériques
            Select Case unit
                Case "KO", "KB"
                    Return value * 1024
                Case "MO", "MB"
                    Return value * 1024 * 1024
                Case "GO", "GB"
                    Return value * 1024 * 1024 * 1024
                Case "TO", "TB"
                    Return value * 1024 * 1024 * 1024 * 1024
                Case "PO", "PB"
                    Return value * 1024 * 1024 * 1024 * 1024 * 1024
                Case "", ""
                    Return value
                Case Else
                    ' An unrecognised unit makes the value non-numeric, so the pair falls back to
                    ' date or text comparison.
                    Return Double.MinValue
            End Select
        Else
            Return Double.MinValue
        End If
    End Function

    ' Sort the ListView on the indicated column
    Public Shared Function SortDateSizeColumn(listViewName As ListView, IndexColumn As Integer, Optional SortOrder As SortOrder = SortOrder.Descending) As SortOrder
        listViewName.ListViewItemSorter = New ListViewSpecialColumnSorter(IndexColumn, SortOrder)

        listViewName.Sort()

        ' The order is returned so the caller can pass it back as LastSortOrder on the next call.
        Return SortOrder
    End Function

    ''' <summary>
    ''' Sort the ListView and invert the last sort if necessary.
    ''' </summary>
    Public Shared Function SortDateSizeColumnInvertLastOrder(listViewName As ListView, IndexColumn As Integer, Optional LastSortOrder As SortOrder = SortOrder.Ascending) As SortOrder
        Dim NewSortOrder As SortOrder

        ' Inverser la dernière direction de tri si nécessaire
        If LastSortOrder = SortOrder.Descending Then
            NewSortOrder = SortOrder.Ascending
        Else
            NewSortOrder = SortOrder.Descending
        End If

        Return SortDateSizeColumn(listViewName, IndexColumn, NewSortOrder)
    End Function
End Class
End Namespace
