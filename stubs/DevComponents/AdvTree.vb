' Stand-in for the commercial DevComponents AdvTree control (namespace DevComponents.AdvTree): a
' multi-column tree written from URL Manager's callers. It draws its column headers and its nodes as
' rows, indented by level, with expand buttons, check boxes, one cell per column and each node's
' style colour; it scrolls, selects, toggles, sorts by column and edits cells in place.

Imports DevComponents.DotNetBar

Namespace DevComponents.AdvTree

    Public Enum eSortDirection
        None
        Ascending
        Descending
    End Enum

    Public Class ColumnWidth
        Private _absolute As Integer = 100
        Friend Owner As ColumnHeader

        Public Property Absolute As Integer
            Get
                Return _absolute
            End Get
            Set(value As Integer)
                _absolute = Math.Max(value, 0)
                If Owner IsNot Nothing AndAlso Owner.Tree IsNot Nothing Then Owner.Tree.RefreshLayout()
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A column. Sorting uses SortComparer for ascending and SortComparerReverse for descending order;
    ''' a click on the header, Sort() and setting SortDirection all sort the tree's nodes.
    ''' </summary>
    Public Class ColumnHeader
        Private _text As String = ""
        Private _visible As Boolean = True
        Private _sortDirection As eSortDirection = eSortDirection.None
        Friend Tree As AdvTree

        Public Property Name As String
        Public ReadOnly Property Width As New ColumnWidth
        Public Property SortComparer As IComparer
        Public Property SortComparerReverse As IComparer

        Public Sub New()
            Width.Owner = Me
        End Sub

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = value
                If Tree IsNot Nothing Then Tree.Invalidate()
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                If Tree IsNot Nothing Then Tree.RefreshLayout()
            End Set
        End Property

        Public Property SortDirection As eSortDirection
            Get
                Return _sortDirection
            End Get
            Set(value As eSortDirection)
                _sortDirection = value
                If value <> eSortDirection.None Then ApplySort(value)
            End Set
        End Property

        ''' <summary>
        ''' Sorts ascending, or descending when the column is already sorted ascending.
        ''' </summary>
        Public Sub Sort()
            _sortDirection = If(_sortDirection = eSortDirection.Ascending, eSortDirection.Descending, eSortDirection.Ascending)
            ApplySort(_sortDirection)
        End Sub

        Private Sub ApplySort(direction As eSortDirection)
            If Tree Is Nothing Then Return
            Dim index As Integer = Tree.Columns.IndexOf(Me)
            Dim comparer As IComparer = If(direction = eSortDirection.Descending, SortComparerReverse, SortComparer)
            If comparer Is Nothing Then comparer = New CellTextComparer(index, direction = eSortDirection.Descending)
            Tree.Nodes.Sort(comparer, Tree.DeepSort)
            Tree.RefreshLayout()
        End Sub
    End Class

    Friend Class CellTextComparer
        Implements IComparer
        Private ReadOnly index As Integer
        Private ReadOnly descending As Boolean

        Public Sub New(columnIndex As Integer, isDescending As Boolean)
            index = columnIndex
            descending = isDescending
        End Sub

        Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
            Dim a As Node = DirectCast(x, Node), b As Node = DirectCast(y, Node)
            Dim textA As String = If(index < a.Cells.Count, a.Cells(index).Text, "")
            Dim textB As String = If(index < b.Cells.Count, b.Cells(index).Text, "")
            Return If(descending, String.Compare(textB, textA), String.Compare(textA, textB))
        End Function
    End Class

    Public Class ColumnHeaderCollection
        Inherits System.Collections.ObjectModel.Collection(Of ColumnHeader)
        Private ReadOnly tree As AdvTree

        Friend Sub New(owner As AdvTree)
            tree = owner
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As ColumnHeader)
            item.Tree = tree
            MyBase.InsertItem(index, item)
            tree.RefreshLayout()
        End Sub
    End Class

    Public Class NodeConnector
        Public Property LineColor As Color
    End Class

    ''' <summary>
    ''' A cell of a node; the node's own text is its cell 0.
    ''' </summary>
    Public Class Cell
        Private _text As String = ""
        Friend ParentNode As Node

        Public Sub New(text As String)
            _text = If(text, "")
        End Sub

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = If(value, "")
                Dim tree As AdvTree = If(ParentNode Is Nothing, Nothing, ParentNode.TreeControl)
                If tree IsNot Nothing Then tree.Invalidate()
            End Set
        End Property

        Public ReadOnly Property Parent As Node
            Get
                Return ParentNode
            End Get
        End Property

        ''' <summary>
        ''' The column the cell stands under, Nothing past the last column.
        ''' </summary>
        Public ReadOnly Property ColumnHeader As ColumnHeader
            Get
                Dim tree As AdvTree = If(ParentNode Is Nothing, Nothing, ParentNode.TreeControl)
                If tree Is Nothing Then Return Nothing
                Dim index As Integer = ParentNode.Cells.IndexOf(Me)
                Return If(index >= 0 AndAlso index < tree.Columns.Count, tree.Columns(index), Nothing)
            End Get
        End Property

        ''' <summary>
        ''' The rectangle the cell takes in the tree's client area, empty while it is not shown.
        ''' </summary>
        Public ReadOnly Property Bounds As Rectangle
            Get
                Dim tree As AdvTree = If(ParentNode Is Nothing, Nothing, ParentNode.TreeControl)
                If tree Is Nothing Then Return Rectangle.Empty
                Return tree.GetCellBounds(ParentNode, ParentNode.Cells.IndexOf(Me))
            End Get
        End Property
    End Class

    Public Class CellCollection
        Inherits System.Collections.ObjectModel.Collection(Of Cell)
        Private ReadOnly owner As Node

        Friend Sub New(node As Node)
            owner = node
        End Sub

        ''' <summary>
        ''' Adds the cell and returns its index.
        ''' </summary>
        Public Shadows Function Add(cell As Cell) As Integer
            MyBase.Add(cell)
            Return Count - 1
        End Function

        Protected Overrides Sub InsertItem(index As Integer, item As Cell)
            item.ParentNode = owner
            MyBase.InsertItem(index, item)
        End Sub
    End Class

    ''' <summary>
    ''' Child nodes of a node, or the top nodes of a tree.
    ''' </summary>
    Public Class NodeCollection
        Inherits System.Collections.ObjectModel.Collection(Of Node)
        Private ReadOnly ownerNode As Node
        Private ReadOnly ownerTree As AdvTree

        Friend Sub New(node As Node)
            ownerNode = node
        End Sub

        Friend Sub New(tree As AdvTree)
            ownerTree = tree
        End Sub

        Friend ReadOnly Property Tree As AdvTree
            Get
                Return If(ownerTree, If(ownerNode Is Nothing, Nothing, ownerNode.TreeControl))
            End Get
        End Property

        ''' <summary>
        ''' Adds the node and returns its index.
        ''' </summary>
        Public Shadows Function Add(node As Node) As Integer
            MyBase.Add(node)
            Return Count - 1
        End Function

        Protected Overrides Sub InsertItem(index As Integer, item As Node)
            If item.ParentCollection IsNot Nothing Then item.ParentCollection.Remove(item)
            item.ParentCollection = Me
            item.ParentNode = ownerNode
            MyBase.InsertItem(index, item)
            If Tree IsNot Nothing Then Tree.RefreshLayout()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            Dim item As Node = Me(index)
            Dim currentTree As AdvTree = Tree
            MyBase.RemoveItem(index)
            item.ParentCollection = Nothing
            item.ParentNode = Nothing
            If currentTree IsNot Nothing Then currentTree.NodeRemoved(item)
        End Sub

        Protected Overrides Sub ClearItems()
            Dim currentTree As AdvTree = Tree
            Dim removed As New List(Of Node)(Me)
            MyBase.ClearItems()
            For Each item As Node In removed
                item.ParentCollection = Nothing
                item.ParentNode = Nothing
                If currentTree IsNot Nothing Then currentTree.NodeRemoved(item)
            Next
        End Sub

        Friend Sub Sort(comparer As IComparer, deep As Boolean)
            Dim sorted As New List(Of Node)(Me)
            ' A stable sort, so rows that compare equal keep their order.
            Dim order As List(Of Node) = sorted.Select(Function(n, i) New KeyValuePair(Of Node, Integer)(n, i)).
                OrderBy(Function(p) p.Key, New NodeComparer(comparer)).ThenBy(Function(p) p.Value).
                Select(Function(p) p.Key).ToList()
            For i As Integer = 0 To order.Count - 1
                Items(i) = order(i)
            Next
            If deep Then
                For Each child As Node In order
                    child.Nodes.Sort(comparer, True)
                Next
            End If
        End Sub

        Private Class NodeComparer
            Implements IComparer(Of Node)
            Private ReadOnly inner As IComparer

            Public Sub New(comparer As IComparer)
                inner = comparer
            End Sub

            Public Function Compare(x As Node, y As Node) As Integer Implements IComparer(Of Node).Compare
                Return inner.Compare(x, y)
            End Function
        End Class
    End Class

    ''' <summary>
    ''' A row of the tree. Changing Checked while the node is in a tree raises the tree's AfterCheck.
    ''' </summary>
    Public Class Node
        Private _checked As Boolean
        Private _expanded As Boolean
        Private _visible As Boolean = True
        Private _style As ElementStyle
        Friend ParentCollection As NodeCollection
        Friend ParentNode As Node

        Public ReadOnly Property Cells As CellCollection
        Public ReadOnly Property Nodes As NodeCollection
        Public Property Tag As Object
        Public Property CheckBoxVisible As Boolean
        Public Property MinHeight As Integer

        Public Sub New(text As String)
            Cells = New CellCollection(Me)
            Nodes = New NodeCollection(Me)
            Cells.Add(New Cell(text))
        End Sub

        Public Property Text As String
            Get
                Return Cells(0).Text
            End Get
            Set(value As String)
                Cells(0).Text = value
            End Set
        End Property

        Public ReadOnly Property Parent As Node
            Get
                Return ParentNode
            End Get
        End Property

        Public ReadOnly Property TreeControl As AdvTree
            Get
                Return If(ParentCollection Is Nothing, Nothing, ParentCollection.Tree)
            End Get
        End Property

        Public ReadOnly Property Level As Integer
            Get
                Return If(ParentNode Is Nothing, 0, ParentNode.Level + 1)
            End Get
        End Property

        Public ReadOnly Property HasChildNodes As Boolean
            Get
                Return Nodes.Count > 0
            End Get
        End Property

        Public ReadOnly Property IsSelected As Boolean
            Get
                Return TreeControl IsNot Nothing AndAlso TreeControl.SelectedNode Is Me
            End Get
        End Property

        Public Property Checked As Boolean
            Get
                Return _checked
            End Get
            Set(value As Boolean)
                If value = _checked Then Return
                _checked = value
                Dim tree As AdvTree = TreeControl
                If tree IsNot Nothing Then tree.OnNodeChecked(Me)
            End Set
        End Property

        Public Property Expanded As Boolean
            Get
                Return _expanded
            End Get
            Set(value As Boolean)
                _expanded = value
                If TreeControl IsNot Nothing Then TreeControl.RefreshLayout()
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                If TreeControl IsNot Nothing Then TreeControl.RefreshLayout()
            End Set
        End Property

        Public Property Style As ElementStyle
            Get
                Return _style
            End Get
            Set(value As ElementStyle)
                _style = value
                If TreeControl IsNot Nothing Then TreeControl.Invalidate()
            End Set
        End Property

        Public Sub Remove()
            If ParentCollection IsNot Nothing Then ParentCollection.Remove(Me)
        End Sub

        ''' <summary>
        ''' Edits the node's own text in place.
        ''' </summary>
        Public Sub BeginEdit()
            BeginEdit(0)
        End Sub

        Public Sub BeginEdit(columnIndex As Integer)
            If TreeControl IsNot Nothing AndAlso columnIndex < Cells.Count Then TreeControl.BeginCellEdit(Cells(columnIndex))
        End Sub
    End Class

    Public Class AdvTreeCellEventArgs
        Inherits EventArgs
        Public ReadOnly Property Cell As Cell

        Public Sub New(eventCell As Cell)
            Cell = eventCell
        End Sub
    End Class

    Public Class CellEditEventArgs
        Inherits EventArgs
        Public ReadOnly Property Cell As Cell
        Public Property NewText As String
        Public Property Cancel As Boolean

        Public Sub New(editedCell As Cell, text As String)
            Cell = editedCell
            NewText = text
        End Sub
    End Class

    Public Class TreeNodeMouseEventArgs
        Inherits MouseEventArgs
        Public ReadOnly Property Node As Node

        Public Sub New(eventNode As Node, button As MouseButtons, clicks As Integer, delta As Integer, x As Integer, y As Integer)
            MyBase.New(button, clicks, x, y, delta)
            Node = eventNode
        End Sub
    End Class

    Public Class AdvTree
        Inherits Control
        Implements System.ComponentModel.ISupportInitialize

        Private Const Indent As Integer = 16
        Private Const GlyphSize As Integer = 13
        Private _selectedNode As Node
        Private updateDepth As Integer
        Private rows As New List(Of Node)
        Private ReadOnly vScroll As New VScrollBar With {.Dock = DockStyle.Right, .Visible = False}
        Private ReadOnly hScroll As New HScrollBar With {.Dock = DockStyle.Bottom, .Visible = False}
        Private editBox As TextBox
        Private editCell As Cell
        Private resizeColumn As ColumnHeader
        Private resizeStartX As Integer
        Private resizeStartWidth As Integer

        Public Event AfterCheck(sender As Object, e As AdvTreeCellEventArgs)
        Public Event SelectedIndexChanged As EventHandler
        Public Event NodeDoubleClick(sender As Object, e As TreeNodeMouseEventArgs)
        Public Event AfterCellEditComplete(sender As Object, e As CellEditEventArgs)

        Public ReadOnly Property Columns As ColumnHeaderCollection
        Public ReadOnly Property Nodes As NodeCollection
        Public ReadOnly Property Styles As New List(Of ElementStyle)
        ''' <summary>
        ''' BackgroundStyle is never read when painting. The stub clears the client area with
        ''' BackColor alone, while DotNetBar's AdvTree paints its background from this style.
        ''' </summary>
        Public ReadOnly Property BackgroundStyle As New ElementStyle
        Public Property NodeStyle As ElementStyle
        ''' <summary>
        ''' NodesConnector is only stored here: the stub paints no lines between parent and child
        ''' rows, unlike DotNetBar's AdvTree, which draws connector lines between nodes using the
        ''' settings of this NodeConnector, its LineColor among them.
        ''' </summary>
        Public Property NodesConnector As NodeConnector
        Public Property DeepSort As Boolean
        Public Property DoubleClickTogglesNode As Boolean = True
        ''' <summary>
        ''' DragDropEnabled and DragDropNodeCopyEnabled are only stored, and no mouse handler here
        ''' starts a drag. DotNetBar's AdvTree lets the user drag nodes to a new place when drag and
        ''' drop is enabled.
        ''' </summary>
        Public Property DragDropEnabled As Boolean
        Public Property DragDropNodeCopyEnabled As Boolean
        Public Property ExpandWidth As Integer = GlyphSize
        ''' <summary>
        ''' GridColumnLines is never read here. Column separators are drawn only in the header, not
        ''' through the rows, whereas DotNetBar's AdvTree draws grid lines between the columns of
        ''' the node rows when this is on.
        ''' </summary>
        Public Property GridColumnLines As Boolean = True
        Public Property LicenseKey As String
        Public Property PathSeparator As String = "\"
        Public Property NodeSpacing As Integer
        Public Property ExpandButtonImage As Image
        Public Property CollapseButtonImage As Image
        Public Property CheckBoxImageChecked As Image
        Public Property CheckBoxImageUnChecked As Image

        Public Sub New()
            Columns = New ColumnHeaderCollection(Me)
            Nodes = New NodeCollection(Me)
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or
                     ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            BackColor = SystemColors.Window
            Controls.Add(vScroll)
            Controls.Add(hScroll)
            AddHandler vScroll.ValueChanged, Sub() Invalidate()
            AddHandler hScroll.ValueChanged, Sub() Invalidate()
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
            RefreshLayout()
        End Sub

        Public Sub BeginUpdate()
            updateDepth += 1
        End Sub

        Public Sub EndUpdate()
            If updateDepth > 0 Then updateDepth -= 1
            If updateDepth = 0 Then RefreshLayout()
        End Sub

        Public Sub ExpandAll()
            SetExpanded(Nodes, True)
        End Sub

        Public Sub CollapseAll()
            SetExpanded(Nodes, False)
        End Sub

        Private Sub SetExpanded(list As NodeCollection, expand As Boolean)
            BeginUpdate()
            For Each node As Node In list
                node.Expanded = expand
                SetExpanded(node.Nodes, expand)
            Next
            EndUpdate()
        End Sub

        Public Property SelectedNode As Node
            Get
                Return _selectedNode
            End Get
            Set(value As Node)
                If value Is _selectedNode Then Return
                _selectedNode = value
                EnsureVisible(value)
                Invalidate()
                RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Friend Sub OnNodeChecked(node As Node)
            Invalidate()
            RaiseEvent AfterCheck(Me, New AdvTreeCellEventArgs(node.Cells(0)))
        End Sub

        Friend Sub NodeRemoved(node As Node)
            If _selectedNode IsNot Nothing AndAlso (_selectedNode Is node OrElse IsDescendant(_selectedNode, node)) Then
                SelectedNode = Nothing
            End If
            If editCell IsNot Nothing AndAlso (editCell.Parent Is node OrElse editCell.Parent Is Nothing OrElse IsDescendant(editCell.Parent, node)) Then
                EndCellEdit(False)
            End If
            RefreshLayout()
        End Sub

        Private Shared Function IsDescendant(node As Node, ancestor As Node) As Boolean
            Dim current As Node = node.Parent
            While current IsNot Nothing
                If current Is ancestor Then Return True
                current = current.Parent
            End While
            Return False
        End Function

        ' ---- Layout ----

        Private ReadOnly Property HeaderHeight As Integer
            Get
                Return If(Columns.Count > 0, Font.Height + 8, 0)
            End Get
        End Property

        Private ReadOnly Property RowHeight As Integer
            Get
                Dim height As Integer = Math.Max(Font.Height + 4, GlyphSize + 4)
                Return height + NodeSpacing
            End Get
        End Property

        Private Function NodeHeight(node As Node) As Integer
            Return Math.Max(RowHeight, node.MinHeight + NodeSpacing)
        End Function

        ''' <summary>
        ''' Recomputes the shown rows and scroll bars, and repaints; deferred while BeginUpdate is open.
        ''' </summary>
        Friend Sub RefreshLayout()
            If updateDepth > 0 Then Return
            rows = New List(Of Node)
            CollectRows(Nodes)
            Dim contentHeight As Integer = rows.Sum(Function(n) NodeHeight(n))
            Dim contentWidth As Integer = ColumnsWidth()
            Dim viewHeight As Integer = ClientSize.Height - HeaderHeight - If(contentWidth > ClientSize.Width, hScroll.Height, 0)
            vScroll.Visible = contentHeight > viewHeight AndAlso viewHeight > 0
            If vScroll.Visible Then
                vScroll.Maximum = contentHeight
                vScroll.LargeChange = Math.Max(viewHeight, 1)
                vScroll.SmallChange = RowHeight
                If vScroll.Value > contentHeight - viewHeight Then vScroll.Value = Math.Max(contentHeight - viewHeight, 0)
            Else
                vScroll.Value = 0
            End If
            Dim viewWidth As Integer = ClientSize.Width - If(vScroll.Visible, vScroll.Width, 0)
            hScroll.Visible = contentWidth > viewWidth AndAlso viewWidth > 0
            If hScroll.Visible Then
                hScroll.Maximum = contentWidth
                hScroll.LargeChange = Math.Max(viewWidth, 1)
                If hScroll.Value > contentWidth - viewWidth Then hScroll.Value = Math.Max(contentWidth - viewWidth, 0)
            Else
                hScroll.Value = 0
            End If
            Invalidate()
        End Sub

        Private Sub CollectRows(list As NodeCollection)
            For Each node As Node In list
                If Not node.Visible Then Continue For
                rows.Add(node)
                If node.Expanded Then CollectRows(node.Nodes)
            Next
        End Sub

        Private Function ColumnsWidth() As Integer
            If Columns.Count = 0 Then Return 0
            Return Columns.Where(Function(c) c.Visible).Sum(Function(c) c.Width.Absolute)
        End Function

        ''' <summary>
        ''' Left edge and width of a column in client coordinates; with no columns the single cell takes
        ''' the whole width.
        ''' </summary>
        Private Function ColumnSpan(index As Integer) As Rectangle
            If Columns.Count = 0 Then Return If(index = 0, New Rectangle(-hScroll.Value, 0, ClientSize.Width, 0), Rectangle.Empty)
            If index >= Columns.Count OrElse Not Columns(index).Visible Then Return Rectangle.Empty
            Dim x As Integer = -hScroll.Value
            For i As Integer = 0 To index - 1
                If Columns(i).Visible Then x += Columns(i).Width.Absolute
            Next
            Return New Rectangle(x, 0, Columns(index).Width.Absolute, 0)
        End Function

        Private Function RowTop(node As Node) As Integer
            Dim y As Integer = HeaderHeight - vScroll.Value
            For Each row As Node In rows
                If row Is node Then Return y
                y += NodeHeight(row)
            Next
            Return Integer.MinValue
        End Function

        Friend Function GetCellBounds(node As Node, index As Integer) As Rectangle
            If updateDepth > 0 Then Return Rectangle.Empty
            If Not rows.Contains(node) Then RefreshLayout()
            Dim top As Integer = RowTop(node)
            If top = Integer.MinValue OrElse index < 0 Then Return Rectangle.Empty
            Dim span As Rectangle = ColumnSpan(index)
            If span.Width = 0 Then Return Rectangle.Empty
            If index = 0 Then
                Dim offset As Integer = TextOffset(node)
                Return New Rectangle(span.X + offset, top, Math.Max(span.Width - offset, 0), NodeHeight(node))
            End If
            Return New Rectangle(span.X, top, span.Width, NodeHeight(node))
        End Function

        Private Function GlyphLeft(node As Node) As Integer
            Return node.Level * Indent + 2
        End Function

        Private Function CheckLeft(node As Node) As Integer
            Return GlyphLeft(node) + If(ExpandWidth > 0, GlyphSize + 3, 0)
        End Function

        Private Function TextOffset(node As Node) As Integer
            Return CheckLeft(node) + If(node.CheckBoxVisible, GlyphSize + 4, 0)
        End Function

        Private Function NodeAt(y As Integer) As Node
            Dim top As Integer = HeaderHeight - vScroll.Value
            For Each row As Node In rows
                Dim height As Integer = NodeHeight(row)
                If y >= top AndAlso y < top + height Then Return row
                top += height
            Next
            Return Nothing
        End Function

        Private Sub EnsureVisible(node As Node)
            If node Is Nothing OrElse Not vScroll.Visible Then Return
            Dim top As Integer = RowTop(node)
            If top = Integer.MinValue Then Return
            Dim bottomLimit As Integer = ClientSize.Height - If(hScroll.Visible, hScroll.Height, 0)
            If top < HeaderHeight Then
                vScroll.Value = Math.Max(vScroll.Value - (HeaderHeight - top), 0)
            ElseIf top + NodeHeight(node) > bottomLimit Then
                vScroll.Value = Math.Min(vScroll.Value + top + NodeHeight(node) - bottomLimit, Math.Max(vScroll.Maximum - vScroll.LargeChange, 0))
            End If
        End Sub

        Protected Overrides Sub OnResize(e As EventArgs)
            MyBase.OnResize(e)
            RefreshLayout()
        End Sub

        Protected Overrides Sub OnFontChanged(e As EventArgs)
            MyBase.OnFontChanged(e)
            RefreshLayout()
        End Sub

        ' ---- Painting ----

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            g.Clear(BackColor)
            Dim defaultColor As Color = If(NodeStyle IsNot Nothing AndAlso Not NodeStyle.TextColor.IsEmpty, NodeStyle.TextColor, ForeColor)
            Dim top As Integer = HeaderHeight - vScroll.Value
            For Each node As Node In rows
                Dim height As Integer = NodeHeight(node)
                If top + height >= HeaderHeight AndAlso top < ClientSize.Height Then PaintNode(g, node, top, height, defaultColor)
                top += height
            Next
            PaintHeader(g)
        End Sub

        Private Sub PaintNode(g As Graphics, node As Node, top As Integer, height As Integer, defaultColor As Color)
            Dim rowRect As New Rectangle(0, top, ClientSize.Width, height)
            If node.Style IsNot Nothing AndAlso Not node.Style.BackColor.IsEmpty Then
                Using brush As New SolidBrush(node.Style.BackColor)
                    g.FillRectangle(brush, rowRect)
                End Using
            End If
            If node Is _selectedNode Then
                Using brush As New SolidBrush(Color.FromArgb(204, 228, 247))
                    g.FillRectangle(brush, rowRect)
                End Using
            End If
            Dim textColor As Color = If(node.Style IsNot Nothing AndAlso Not node.Style.TextColor.IsEmpty, node.Style.TextColor, defaultColor)
            Dim firstColumn As Rectangle = ColumnSpan(0)
            Dim glyphTop As Integer = top + (height - GlyphSize) \ 2
            If ExpandWidth > 0 AndAlso node.HasChildNodes AndAlso firstColumn.Width > 0 Then
                Dim glyph As New Rectangle(firstColumn.X + GlyphLeft(node), glyphTop, GlyphSize - 1, GlyphSize - 1)
                Dim image As Image = If(node.Expanded, CollapseButtonImage, ExpandButtonImage)
                If image IsNot Nothing Then
                    g.DrawImage(image, glyph)
                Else
                    g.DrawRectangle(SystemPens.ControlDark, glyph)
                    g.DrawLine(SystemPens.ControlText, glyph.Left + 3, glyph.Top + glyph.Height \ 2, glyph.Right - 3, glyph.Top + glyph.Height \ 2)
                    If Not node.Expanded Then g.DrawLine(SystemPens.ControlText, glyph.Left + glyph.Width \ 2, glyph.Top + 3, glyph.Left + glyph.Width \ 2, glyph.Bottom - 3)
                End If
            End If
            If node.CheckBoxVisible AndAlso firstColumn.Width > 0 Then
                Dim box As New Rectangle(firstColumn.X + CheckLeft(node), glyphTop, GlyphSize, GlyphSize)
                Dim image As Image = If(node.Checked, CheckBoxImageChecked, CheckBoxImageUnChecked)
                If image IsNot Nothing Then
                    g.DrawImage(image, box)
                Else
                    ControlPaint.DrawCheckBox(g, box, If(node.Checked, ButtonState.Checked Or ButtonState.Flat, ButtonState.Normal Or ButtonState.Flat))
                End If
            End If
            For index As Integer = 0 To node.Cells.Count - 1
                Dim bounds As Rectangle = CellRect(node, index, top, height)
                If bounds.Width <= 0 Then Continue For
                TextRenderer.DrawText(g, node.Cells(index).Text, Font, bounds, textColor,
                                      TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix Or TextFormatFlags.SingleLine)
            Next
        End Sub

        Private Function CellRect(node As Node, index As Integer, top As Integer, height As Integer) As Rectangle
            Dim span As Rectangle = ColumnSpan(index)
            If span.Width = 0 Then Return Rectangle.Empty
            Dim offset As Integer = If(index = 0, TextOffset(node), 2)
            Return New Rectangle(span.X + offset, top, span.Width - offset - 2, height)
        End Function

        Private Sub PaintHeader(g As Graphics)
            If Columns.Count = 0 Then Return
            Dim header As New Rectangle(0, 0, ClientSize.Width, HeaderHeight)
            g.FillRectangle(SystemBrushes.Control, header)
            For index As Integer = 0 To Columns.Count - 1
                Dim span As Rectangle = ColumnSpan(index)
                If span.Width = 0 Then Continue For
                Dim cellRect As New Rectangle(span.X, 0, span.Width, HeaderHeight)
                Dim caption As String = Columns(index).Text
                If Columns(index).SortDirection = eSortDirection.Ascending Then caption &= " ▲"
                If Columns(index).SortDirection = eSortDirection.Descending Then caption &= " ▼"
                TextRenderer.DrawText(g, caption, Font, New Rectangle(cellRect.X + 4, 0, cellRect.Width - 6, HeaderHeight), SystemColors.ControlText,
                                      TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis Or TextFormatFlags.SingleLine)
                g.DrawLine(SystemPens.ControlDark, cellRect.Right - 1, 3, cellRect.Right - 1, HeaderHeight - 4)
            Next
            g.DrawLine(SystemPens.ControlDark, 0, HeaderHeight - 1, ClientSize.Width, HeaderHeight - 1)
        End Sub

        ' ---- Mouse and keyboard ----

        Private Function ColumnBorderAt(x As Integer) As ColumnHeader
            For index As Integer = 0 To Columns.Count - 1
                Dim span As Rectangle = ColumnSpan(index)
                If span.Width > 0 AndAlso Math.Abs(span.Right - x) <= 3 Then Return Columns(index)
            Next
            Return Nothing
        End Function

        Private Function ColumnAt(x As Integer) As ColumnHeader
            For index As Integer = 0 To Columns.Count - 1
                Dim span As Rectangle = ColumnSpan(index)
                If span.Width > 0 AndAlso x >= span.X AndAlso x < span.Right Then Return Columns(index)
            Next
            Return Nothing
        End Function

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Focus()
            If e.Y < HeaderHeight Then
                resizeColumn = ColumnBorderAt(e.X)
                If resizeColumn IsNot Nothing Then
                    resizeStartX = e.X
                    resizeStartWidth = resizeColumn.Width.Absolute
                ElseIf e.Button = MouseButtons.Left Then
                    Dim column As ColumnHeader = ColumnAt(e.X)
                    If column IsNot Nothing Then column.Sort()
                End If
                Return
            End If
            Dim node As Node = NodeAt(e.Y)
            If node Is Nothing Then Return
            SelectedNode = node
            If e.Button <> MouseButtons.Left OrElse e.Clicks > 1 Then Return
            Dim x As Integer = e.X - ColumnSpan(0).X
            If ExpandWidth > 0 AndAlso node.HasChildNodes AndAlso x >= GlyphLeft(node) AndAlso x < GlyphLeft(node) + GlyphSize Then
                node.Expanded = Not node.Expanded
            ElseIf node.CheckBoxVisible AndAlso x >= CheckLeft(node) AndAlso x < CheckLeft(node) + GlyphSize + 2 Then
                node.Checked = Not node.Checked
            End If
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            If resizeColumn IsNot Nothing AndAlso e.Button = MouseButtons.Left Then
                resizeColumn.Width.Absolute = Math.Max(resizeStartWidth + e.X - resizeStartX, 10)
            Else
                Cursor = If(e.Y < HeaderHeight AndAlso ColumnBorderAt(e.X) IsNot Nothing, Cursors.VSplit, Cursors.Default)
            End If
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            resizeColumn = Nothing
        End Sub

        Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
            MyBase.OnMouseDoubleClick(e)
            If e.Y < HeaderHeight Then Return
            Dim node As Node = NodeAt(e.Y)
            If node Is Nothing Then Return
            RaiseEvent NodeDoubleClick(Me, New TreeNodeMouseEventArgs(node, e.Button, e.Clicks, e.Delta, e.X, e.Y))
            If DoubleClickTogglesNode AndAlso node.HasChildNodes Then node.Expanded = Not node.Expanded
        End Sub

        Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            If Not vScroll.Visible Then Return
            Dim maxValue As Integer = Math.Max(vScroll.Maximum - vScroll.LargeChange, 0)
            vScroll.Value = Math.Max(0, Math.Min(maxValue, vScroll.Value - Math.Sign(e.Delta) * RowHeight * 3))
        End Sub

        Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
            Select Case keyData And Keys.KeyCode
                Case Keys.Up, Keys.Down, Keys.Left, Keys.Right, Keys.Space
                    Return True
            End Select
            Return MyBase.IsInputKey(keyData)
        End Function

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.Handled Then Return
            Dim index As Integer = If(_selectedNode Is Nothing, -1, rows.IndexOf(_selectedNode))
            Select Case e.KeyCode
                Case Keys.Down
                    If index + 1 < rows.Count Then SelectedNode = rows(index + 1)
                Case Keys.Up
                    If index > 0 Then SelectedNode = rows(index - 1)
                Case Keys.Right
                    If _selectedNode IsNot Nothing Then _selectedNode.Expanded = True
                Case Keys.Left
                    If _selectedNode IsNot Nothing Then _selectedNode.Expanded = False
                Case Keys.Space
                    If _selectedNode IsNot Nothing AndAlso _selectedNode.CheckBoxVisible Then _selectedNode.Checked = Not _selectedNode.Checked
            End Select
        End Sub

        ' ---- In-place editing ----

        ''' <summary>
        ''' Lays a text box over the cell. Enter or leaving the box keeps the new text, Escape drops it.
        ''' </summary>
        Friend Sub BeginCellEdit(cell As Cell)
            If editCell IsNot Nothing Then EndCellEdit(True)
            Dim node As Node = cell.Parent
            Dim ancestor As Node = node.Parent
            While ancestor IsNot Nothing
                ancestor.Expanded = True
                ancestor = ancestor.Parent
            End While
            RefreshLayout()
            EnsureVisible(node)
            Dim bounds As Rectangle = cell.Bounds
            If bounds.Width <= 0 Then Return
            editCell = cell
            editBox = New TextBox With {.Text = cell.Text, .BorderStyle = BorderStyle.FixedSingle, .Font = Font}
            editBox.Bounds = New Rectangle(bounds.X, bounds.Y + Math.Max((bounds.Height - editBox.PreferredHeight) \ 2, 0), Math.Max(bounds.Width, 40), editBox.PreferredHeight)
            AddHandler editBox.KeyDown, AddressOf EditBoxKeyDown
            AddHandler editBox.Leave, AddressOf EditBoxLeave
            AddHandler editBox.LostFocus, AddressOf EditBoxLeave
            Controls.Add(editBox)
            editBox.BringToFront()
            editBox.Focus()
            editBox.SelectAll()
        End Sub

        Private Sub EditBoxKeyDown(sender As Object, e As KeyEventArgs)
            If sender IsNot editBox Then Return
            If e.KeyCode = Keys.Enter Then
                e.SuppressKeyPress = True
                EndCellEdit(True)
            ElseIf e.KeyCode = Keys.Escape Then
                e.SuppressKeyPress = True
                EndCellEdit(False)
            End If
        End Sub

        Private Sub EditBoxLeave(sender As Object, e As EventArgs)
            If sender Is editBox Then EndCellEdit(True)
        End Sub

        ''' <summary>
        ''' Closes the edit box. On commit the new text is put in the cell first and then
        ''' AfterCellEditComplete is raised; a handler that sets Cancel puts the old text back.
        ''' </summary>
        Private Sub EndCellEdit(commit As Boolean)
            Dim box As TextBox = editBox
            Dim cell As Cell = editCell
            If box Is Nothing Then Return
            editBox = Nothing
            editCell = Nothing
            Dim newText As String = box.Text
            RemoveHandler box.Leave, AddressOf EditBoxLeave
            RemoveHandler box.LostFocus, AddressOf EditBoxLeave
            Controls.Remove(box)
            box.Dispose()
            If Not commit OrElse cell.Parent Is Nothing Then Return
            Dim oldText As String = cell.Text
            cell.Text = newText
            Dim args As New CellEditEventArgs(cell, newText)
            RaiseEvent AfterCellEditComplete(Me, args)
            If args.Cancel AndAlso cell.Parent IsNot Nothing Then cell.Text = oldText
        End Sub
    End Class

End Namespace
