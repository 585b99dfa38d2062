Imports DevComponents.AdvTree

Namespace SOLVIREX
''' <summary>
''' Counting, ticking, searching and styling of tree nodes.
''' </summary>
Public Class SetAdvTree

    ''' <summary>
    ''' Counts the nodes at every level that pass each filter that is switched on: a visible check box,
    ''' ticked, shown (not hidden by a search), selected; Level and CellIndex add "at that level" and
    ''' "with text in that cell", and -1 leaves them out.
    ''' </summary>
    Public Shared Function GetAllNodeCounts(Nodes As NodeCollection, CheckBoxVisibleOnly As Boolean, CheckedOnly As Boolean,
                                            VisibleOnly As Boolean, SelectedOnly As Boolean, Level As Integer, CellIndex As Integer) As Integer
        Dim count As Integer = 0
        For Each node As Node In Nodes
            Dim counted As Boolean = (Not CheckBoxVisibleOnly OrElse node.CheckBoxVisible) AndAlso
                                     (Not CheckedOnly OrElse node.Checked) AndAlso
                                     (Not VisibleOnly OrElse node.Visible) AndAlso
                                     (Not SelectedOnly OrElse node.IsSelected) AndAlso
                                     (Level < 0 OrElse node.Level = Level) AndAlso
                                     (CellIndex < 0 OrElse (CellIndex < node.Cells.Count AndAlso node.Cells(CellIndex).Text <> ""))
            If counted Then count += 1
            count += GetAllNodeCounts(node.Nodes, CheckBoxVisibleOnly, CheckedOnly, VisibleOnly, SelectedOnly, Level, CellIndex)
        Next
        Return count
    End Function

    ''' <summary>
    ''' Ticks or unticks every shown node that has a check box, at every level.
    ''' </summary>
    Public Shared Sub SetAllVisibleNodesChecked(Nodes As NodeCollection, Checked As Boolean)
        For Each node As Node In Nodes
            If Not node.Visible Then Continue For
            If node.CheckBoxVisible Then node.Checked = Checked
            SetAllVisibleNodesChecked(node.Nodes, Checked)
        Next
    End Sub

    ''' <summary>
    ''' Shows the nodes whose cells contain the text, ignoring case, with the folders that lead to them,
    ''' and hides the rest; returns how many nodes contain it. An empty text shows every node again and
    ''' returns 0.
    ''' </summary>
    Public Shared Function SearchAdvTree(Tree As AdvTree, SearchText As String) As Integer
        Dim found As Integer = 0
        Tree.BeginUpdate()
        Try
            found = SearchNodes(Tree.Nodes, If(SearchText, "").Trim.ToLower)
        Finally
            Tree.EndUpdate()
        End Try
        Return found
    End Function

    Private Shared Function SearchNodes(Nodes As NodeCollection, SearchText As String) As Integer
        Dim found As Integer = 0
        For Each node As Node In Nodes
            Dim matched As Boolean = SearchText <> "" AndAlso node.Cells.Cast(Of Cell).Any(Function(c) c.Text.ToLower.Contains(SearchText))
            Dim foundBelow As Integer = SearchNodes(node.Nodes, SearchText)
            If matched Then found += 1
            found += foundBelow
            node.Visible = SearchText = "" OrElse matched OrElse foundBelow > 0
            If foundBelow > 0 Then node.Expanded = True
        Next
        Return found
    End Function

    Public Shared Sub SetNodeAsNormalElementStyle(NodeName As Node)
        NodeName.Style = Nothing
    End Sub

    Public Shared Sub SetNodeAsCriticalElementStyle(NodeName As Node)
        NodeName.Style = New DevComponents.DotNetBar.ElementStyle With {.Name = "Critical", .TextColor = Color.Red}
    End Sub

    Public Shared Sub SetNodeAsDisabledElementStyle(NodeName As Node)
        NodeName.Style = New DevComponents.DotNetBar.ElementStyle With {.Name = "Disabled", .TextColor = Color.Gray}
    End Sub

    ''' <summary>
    ''' Flashes the cell on a worker thread, blank and new text by turns, Times times Interval
    ''' milliseconds each, then leaves the new text in it.
    ''' </summary>
    Public Shared Sub StartFlashNodeCellMultithreading(NodeName As Node, CellIndex As Integer, NewText As String, Times As Integer, Interval As Integer)
        Dim tree As AdvTree = NodeName.TreeControl
        Dim setText As Action(Of String) = Sub(text)
                                               If tree IsNot Nothing AndAlso tree.IsHandleCreated AndAlso tree.InvokeRequired Then
                                                   tree.BeginInvoke(Sub() NodeName.Cells(CellIndex).Text = text)
                                               Else
                                                   NodeName.Cells(CellIndex).Text = text
                                               End If
                                           End Sub
        Dim flash As New Threading.Thread(Sub()
                                              For i As Integer = 1 To Times
                                                  setText("")
                                                  Threading.Thread.Sleep(Interval \ 2)
                                                  setText(NewText)
                                                  Threading.Thread.Sleep(Interval \ 2)
                                              Next
                                              setText(NewText)
                                          End Sub) With {.IsBackground = True}
        flash.Start()
    End Sub
End Class
End Namespace
