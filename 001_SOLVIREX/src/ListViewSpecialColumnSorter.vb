Imports System.Text.RegularExpressions

Namespace SOLVIREX
Public Class ListViewSpecialColumnSorter
    Implements IComparer
    Private m_ColumnNumber As Integer
    Private m_SortOrder As SortOrder

    ' Constructeur avec la colonne et l'ordre de tri
    Private Sub New(column_number As Integer, sort_order As SortOrder)
        m_ColumnNumber = column_number
        m_SortOrder = sort_order
    End Sub

    ' Comparaison entre 2 éléments de la listview (ListViewItem)
    Private Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
        ' Cast des objets x et y en ListViewItem
        Dim itemX As ListViewItem = CType(x, ListViewItem)
        Dim itemY As ListViewItem = CType(y, ListViewItem)

        ' Préparation des chaînes de caractères pour la comparaison
        Dim sValueX As String = If(itemX.SubItems.Count <= m_ColumnNumber, "", itemX.SubItems(m_ColumnNumber).Text)
        Dim sValueY As String = If(itemY.SubItems.Count <= m_ColumnNumber, "", itemY.SubItems(m_ColumnNumber).Text)

        ' Nettoyage des chaînes pour retirer les caractères non numériques superflus
        sValueX = CleanString(sValueX)
        sValueY = CleanString(sValueY)

        ' Conversion des chaînes en valeurs numériques pour la comparaison
        Dim fValueX As Double = GetNumericValue(sValueX)
        Dim fValueY As Double = GetNumericValue(sValueY)

        ' Comparaison en ordre croissant
        If m_SortOrder = SortOrder.Ascending Then
            ' Double.MinValue marks an entry that did not parse as a number, since the pattern
            ' accepts no sign. Numbers are compared only when both entries parse; otherwise both
            ' are tried as dates, then as text.
            If fValueX <> Double.MinValue AndAlso fValueY <> Double.MinValue Then
                ' Comparaison numérique en ordre croissant
                Return fValueX.CompareTo(fValueY)
            ElseIf IsDate(sValueX) AndAlso IsDate(sValueY) Then
                ' Comparaison de dates en ordre croissant
                Return DateTime.Parse(sValueX).CompareTo(DateTime.Parse(sValueY))
            Else
                ' Comparaison de chaînes en ordre croissant
                Return String.Compare(sValueX, sValueY)
            End If
        Else
            ' Inverse la comparaison si l'ordre est décroissant
            If fValueX <> Double.MinValue AndAlso fValueY <> Double.MinValue Then
                ' Inverse comparaison numérique en ordre décroissant
                Return fValueY.CompareTo(fValueX)
            ElseIf IsDate(sValueX) AndAlso IsDate(sValueY) Then
                ' Inverse comparaison de dates en ordre décroissant
                Return DateTime.Parse(sValueY).CompareTo(DateTime.Parse(sValueX))
            Else
                ' Inverse comparaison de chaînes en ordre décroissant
                Return String.Compare(sValueY, sValueX)
            End If
        End If
    End Function

    ' Fonction pour nettoyer une chaîne avant la comparaison
    Private Function CleanString(input As String) As String
        Dim regex As New Regex("[^\w\.\s/:-]")
        ' Retire les caractères correspondant au motif
        Return regex.Replace(input, "").Trim()
    End Function

    ' Fonction pour obtenir la valeur numérique en octets (conversion des tailles selon les unités)
    Private Function GetNumericValue(text As String) As Double
        Dim unit As String = ""

        ' Pattern adapté pour inclure une unité optionnelle
        Dim pattern As String = "^(?<value>[\d]+[\.\,]?\d*)\s*(?<unit>[a-zA-Z]*)$"
        Dim regex As New Regex(pattern)
        Dim match As Match = regex.Match(text)

        If match.Success Then
            ' Récupère la valeur numérique et l'unité si elles existent
            Dim value As Double = Double.Parse(match.Groups(1).Value.Replace(",", ""), System.Globalization.CultureInfo.InvariantCulture)
            unit = match.Groups(2).Value.ToUpper()

            ' Conversion des tailles selon l'unité spécifiée
            Select Case unit
                Case "B", "O", "BYTE", "BYTES", ""
                    Return value
                Case "KB", "KO", "KILOBYTE", "KILOBYTES"
                    Return value * 1024
                Case "MB", "MEGABYTE", "MEGABYTES", "MO"
                    Return value * 1024 * 1024
                Case "GB", "GIGABYTE", "GIGABYTES"
                    Return value * 1024 * 1024 * 1024
                Case "TB", "TERABYTE", "TERABYTES"
                    Return value * 1024 * 1024 * 1024 * 1024
                Case "PB", "PETABYTE", "PETABYTES"
                    Return value * 1024 * 1024 * 1024 * 1024 * 1024
            End Select
        End If

        ' Retourne une valeur minimale en cas d'échec pour éviter les erreurs de comparaison
        Return Double.MinValue
    End Function

    ''' <summary>
    ''' Descending is the default. The order applied is returned so the caller can pass it back as
    ''' LastSortOrder.
    ''' </summary>
    Public Shared Function SortDateSizeColumn(listViewName As ListView, IndexColumn As Integer, Optional SortOrder As SortOrder = SortOrder.Descending) As SortOrder
        listViewName.ListViewItemSorter = New ListViewSpecialColumnSorter(IndexColumn, SortOrder)
        listViewName.Sort()
        Return SortOrder
    End Function

    Public Shared Function SortDateSizeColumnInvertLastOrder(listViewName As ListView, IndexColumn As Integer, Optional LastSortOrder As SortOrder = SortOrder.Ascending) As SortOrder
        Dim NewSortOrder As SortOrder
        ' Any order other than Descending, including None, switches to Descending.
        If LastSortOrder = SortOrder.Descending Then
            NewSortOrder = SortOrder.Ascending
        Else
            NewSortOrder = SortOrder.Descending
        End If

        Return SortDateSizeColumn(listViewName, IndexColumn, NewSortOrder)
    End Function
End Class
End Namespace
