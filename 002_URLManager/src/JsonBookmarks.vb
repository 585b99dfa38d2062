' Loads a bookmarks JSON file into an AdvTree and writes the file back after checked entries are
' deleted. The tree gets one top node per root folder (bookmark bar, other, synced), with that
' folder's entries nested below it. GetBookmarks must run first: it parses the file into
' o_JObject, which every later method reads, and each tree node's Tag keeps the JSON path of its
' token. RemoveCheckedItems resolves those paths back to tokens, removes the topmost checked
' entries from both the JSON and the tree, refreshes the stored paths and saves. Entry nodes
' holding a URL are also gathered in listCheckedNodesEdgeChrome.
Imports System.IO
Imports DevComponents.AdvTree
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Public Class JsonBookmarks
    Private bookmarkPath As String
    Private AdvTreeControl As AdvTree
    Private o_JObject As JObject
    Private jsonString As String
    Private nameBookmarksBar As String
    Private nameOther As String
    ''' <summary>
    ''' Filled during loading with every leaf entry node whose url is not empty; RemoveCheckedItems
    ''' drops removed nodes and all their descendants from it.
    ''' </summary>
    Public listCheckedNodesEdgeChrome As New List(Of Node)
    Public Sub New(BookmarkFile As String, AdvTreeName As AdvTree)
        bookmarkPath = BookmarkFile
        AdvTreeControl = AdvTreeName
    End Sub

    ''' <summary>
    ''' Any failure, such as a missing file, invalid JSON or no roots object, is swallowed; if
    ''' reading or parsing fails on the first call, o_JObject stays Nothing, which
    ''' RemoveCheckedItems checks before doing anything.
    ''' </summary>
    Public Sub GetBookmarks()
        Try
            jsonString = File.ReadAllText(bookmarkPath)
            o_JObject = JObject.Parse(jsonString)
            GetBookmarkFolderName()
            GetAllBookmarks()
            AdvTreeControl.ExpandAll()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A missing name leaves the field Nothing, which VB compares equal to "", so GetAllBookmarks
    ''' skips that root; a missing roots or bookmark_bar object throws into the Catch of
    ''' GetBookmarks.
    ''' </summary>
    Private Sub GetBookmarkFolderName()
#Disable Warning BC42016 ' Conversion from 'JToken' to 'String' is not supported.
        Dim tokenBookmarksBar As JToken = o_JObject("roots")("bookmark_bar")
        nameBookmarksBar = tokenBookmarksBar.Value(Of String)("name")
        Dim tokenOther As JToken = o_JObject("roots")("other")
        nameOther = tokenOther.Value(Of String)("name")
#Enable Warning BC42016 ' Conversion from 'JToken' to 'String' is not supported.
    End Sub

    Private Sub GetAllBookmarks()
        AdvTreeControl.BeginUpdate()

        'Add Bookmarks Bar Folder Node and Child Nodes
        If nameBookmarksBar <> "" Then
            ' Seven empty cells match the seven cells CreateNode gives each entry (url, date
            ' added, type, guid, id and two blanks), keeping root rows aligned with the columns.
            Dim RootNode As New Node(nameBookmarksBar)
            RootNode.Tag = o_JObject("roots")("bookmark_bar").Path
            RootNode.Cells.Add(New Cell(""))
            RootNode.Cells.Add(New Cell(""))
            RootNode.Cells.Add(New Cell(""))
            RootNode.Cells.Add(New Cell(""))
            RootNode.Cells.Add(New Cell(""))
            RootNode.Cells.Add(New Cell(""))
            RootNode.Cells.Add(New Cell(""))

            SetAdvTreeNodeHeightFromContext(RootNode)
            AdvTreeControl.Nodes.Add(RootNode)
            GetBookmarkChildren(RootNode)

        End If
        'end Add Bookmarks Bar Folder Node

        'Add Other Folder Node
        If nameOther <> "" Then
            Dim OtherNode As New Node(nameOther)
            OtherNode.Tag = o_JObject("roots")("other").Path
            OtherNode.Cells.Add(New Cell(""))
            OtherNode.Cells.Add(New Cell(""))
            OtherNode.Cells.Add(New Cell(""))
            OtherNode.Cells.Add(New Cell(""))
            OtherNode.Cells.Add(New Cell(""))
            OtherNode.Cells.Add(New Cell(""))
            OtherNode.Cells.Add(New Cell(""))

            SetAdvTreeNodeHeightFromContext(OtherNode)
            AdvTreeControl.Nodes.Add(OtherNode)
            ' The third argument names the roots key whose children are loaded; left out, it
            ' defaults to bookmark_bar.
            GetBookmarkChildren(OtherNode, , "other")

        End If
        'end Add Other Folder Node

        'Add Synced Bookmarks Bar
        TryAddBookmarkRoot("synced")

        AdvTreeControl.EndUpdate()
    End Sub
    ''' <summary>
    ''' Unlike the two fixed roots, an absent key or empty name here just adds nothing, and any
    ''' other error stays inside this method, so the roots added before it remain in the tree.
    ''' </summary>
    Private Sub TryAddBookmarkRoot(rootKey As String)
        Try
            Dim tokenRoot As JToken = o_JObject("roots")(rootKey)
            If tokenRoot Is Nothing Then Exit Sub

            Dim nameRoot As String = tokenRoot.Value(Of String)("name")
            If String.IsNullOrEmpty(nameRoot) Then Exit Sub

            Dim RootNode As New Node(nameRoot)
            RootNode.Tag = tokenRoot.Path

            For k = 1 To 7
                RootNode.Cells.Add(New Cell(""))
            Next

            SetAdvTreeNodeHeightFromContext(RootNode)
            AdvTreeControl.Nodes.Add(RootNode)
            GetBookmarkChildren(RootNode, Nothing, rootKey)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' When jobject has a children key, the method recurses into that value; otherwise it walks
    ''' jobject's items. Indexing an array by name throws, which HasKey reports as False, so arrays
    ''' reach the loop.
    ''' </summary>
    Private Sub GetBookmarkChildren(node As Node, Optional jobject As JToken = Nothing, Optional ByVal type As String = "bookmark_bar")
        If jobject Is Nothing Then
            jobject = o_JObject("roots")(type)("children")
        End If
        If jobject Is Nothing Then Return

        If HasKey(jobject) Then
            GetBookmarkChildren(node, jobject("children"), type)
        Else
            For Each tokenChild As JToken In jobject
                Try
                    Dim nodeChild As Node = Nothing
                    ' An item with date_modified is handled as a folder: its url is not read and
                    ' its own children are loaded beneath it; otherwise an item with a name is
                    ' handled as a leaf entry.
                    If HasKey(tokenChild, "date_modified") Then
                        ' A missing id, name, date_added, guid or type key makes ToString throw,
                        ' and the Catch below skips only that item.
                        nodeChild = CreateNode(tokenChild("id").ToString, tokenChild("name").ToString, tokenChild("date_added").ToString, tokenChild("guid").ToString, tokenChild("type").ToString, , tokenChild("date_modified").ToString, tokenChild.Path)
                        Dim tokenChildren As JToken = tokenChild("children")
                        If nodeChild IsNot Nothing AndAlso tokenChildren IsNot Nothing Then
                            GetBookmarkChildren(nodeChild, tokenChildren, type)
                        End If

                    ElseIf HasKey(tokenChild, "name") Then

                        Dim url As String = ""
                        If tokenChild("url") IsNot Nothing Then url = tokenChild("url").ToString
                        nodeChild = CreateNode(tokenChild("id").ToString, tokenChild("name").ToString, tokenChild("date_added").ToString, tokenChild("guid").ToString, tokenChild("type").ToString, url, , tokenChild.Path)
                        ' Leaf items with no url are shown in the tree but not listed.
                        If url <> "" Then listCheckedNodesEdgeChrome.Add(nodeChild)
                    End If
                    If nodeChild IsNot Nothing Then
                        SetAdvTreeNodeHeightFromContext(nodeChild)

                        node.Nodes.Add(nodeChild)
                    End If

                Catch ex As Exception

                End Try

            Next
        End If
    End Sub

    Private Function CreateNode(id As String, name As String, dateadded As String, guid As String, type As String, Optional url As String = "", Optional datemodified As String = "", Optional path As String = "") As Node
        If id Is Nothing AndAlso type Is Nothing Then Return Nothing
        Dim Node As New Node(name)
        Node.CheckBoxVisible = True
        SetAdvTreeNodeHeightFromContext(Node)

        Node.Cells.Add(New Cell(url))
        'Convert value datime origin (long) to datime format 
        dateadded = ConvertDate(dateadded)
        Node.Cells.Add(New Cell(dateadded))

        Node.Cells.Add(New Cell(type))
        Node.Cells.Add(New Cell(guid))
        Node.Cells.Add(New Cell(id))
        Node.Cells.Add(New Cell("")) 'placehoder for Column Icon image
        Node.Cells.Add(New Cell(""))

        ' The Tag holds the token's JSON path, such as roots.bookmark_bar.children[2], which
        ' RemoveCheckedItems resolves with SelectToken.
        Node.Tag = path
        Return Node
    End Function

    ''' <summary>
    ''' Returns True only when jtoken has a non-null value under key; any exception from the
    ''' indexer, as when jtoken is an array, counts as False.
    ''' </summary>
    Private Function HasKey(jtoken As JToken, Optional key As String = "children") As Boolean
        Dim res As Boolean = False
        Try
            If jtoken(key) IsNot Nothing Then
                res = True
            End If
        Catch ex As Exception

        End Try
        Return res
    End Function

    Public Sub RemoveCheckedItems()
        'Exit when load o_jobject failed
        If o_JObject Is Nothing Then Exit Sub

        'Dictionary to store all JToken objects corresponding to nodes
        Dim nodeTokens As New Dictionary(Of Node, JToken)
        ' Every node's token is resolved before anything is removed, because removing an array
        ' item shifts the indexes of its later siblings and the stored paths would then select the
        ' wrong tokens.
        CollectNodeTokens(AdvTreeControl.Nodes, nodeTokens)

        'Collect the the first level checked nodes for removing
        Dim nodesToRemove As New List(Of Node)()
        ' Only descendants of each root are scanned, so a checked root node itself is never
        ' removed.
        For Each root As Node In AdvTreeControl.Nodes
            CollectTopCheckedNodes(root.Nodes, nodesToRemove)
        Next

        'No bookmark for remove, exit
        If nodesToRemove.Count = 0 Then Exit Sub

        AdvTreeControl.BeginUpdate()

        'We remove top nodes only
        For Each nodeToRemove In nodesToRemove
            Dim tokenToRemove As JToken = Nothing
            If nodeTokens.TryGetValue(nodeToRemove, tokenToRemove) Then
                tokenToRemove.Remove()

                'Remove all child nodes from check node list
                RemoveFromCheckList(nodeToRemove)

                'Remove removed node from AdvTree
                nodeToRemove.Remove()

            End If
        Next

        'Update the index of Json Path attributes of all nodes 
        For Each kvp As KeyValuePair(Of Node, JToken) In nodeTokens
            ' Example: after children[1] is removed, the token that was children[2] now reports
            ' children[1] as its Path, so each Tag points at its token again.
            kvp.Key.Tag = kvp.Value.Path
        Next

        AdvTreeControl.EndUpdate()

        ' Reached only when at least one node was found to remove.
        SaveBookmark()

    End Sub

    Private Sub CollectNodeTokens(nodes As DevComponents.AdvTree.NodeCollection, nodeTokens As Dictionary(Of Node, JToken))
        For Each node As Node In nodes
            If node.Tag IsNot Nothing Then
                Dim token As JToken = o_JObject.SelectToken(node.Tag.ToString)
                If token IsNot Nothing Then
                    nodeTokens(node) = token
                End If
            End If
            If node.HasChildNodes Then
                CollectNodeTokens(node.Nodes, nodeTokens)
            End If
        Next
    End Sub

    Private Sub CollectTopCheckedNodes(nodes As DevComponents.AdvTree.NodeCollection, nodesToRemove As List(Of Node))
        For Each node As Node In nodes
            ' Recursion stops at a checked node, so only the topmost checked node of a branch is
            ' listed; its checked descendants go with it rather than being removed twice.
            If node.Checked Then
                nodesToRemove.Add(node)
            ElseIf node.HasChildNodes Then
                CollectTopCheckedNodes(node.Nodes, nodesToRemove)
            End If
        Next
    End Sub
    Private Sub RemoveFromCheckList(node As Node)
        listCheckedNodesEdgeChrome.Remove(node)

        For Each subNode As Node In node.Nodes
            RemoveFromCheckList(subNode)
        Next
    End Sub
    Private Sub SaveBookmark()

        ' Drops the top-level checksum property; the whole object is then serialized indented and
        ' overwrites the file at bookmarkPath.
        o_JObject.Remove("checksum")

        ' Serialize the JObject to a JSON string
        Dim editedJson As String = JsonConvert.SerializeObject(o_JObject, Formatting.Indented)

        ' Save the edited JSON string back to the file
        File.WriteAllText(bookmarkPath, editedJson)
    End Sub

    ''' <summary>
    ''' Reads the value as microseconds counted from the FILETIME epoch, and multiplying by 10 gives
    ''' 100-nanosecond ticks (5 becomes 50). An empty string, text that is not a whole number, an
    ''' overflow in the multiplication, or a value out of range for FromFileTimeUtc comes back
    ''' unchanged.
    ''' </summary>
    Private Function ConvertDate(OriginalTime As String) As String

        If OriginalTime <> "" Then
            Try
                Dim longNumber As Long = Convert.ToInt64(OriginalTime)
                ' Convert microseconds to ticks (1 microsecond = 10 ticks)
                Dim ticks As Long = 10L * longNumber

                ' Convert FILETIME to DateTime
                Dim dateTimeResult As DateTime = DateTime.FromFileTimeUtc(ticks)

                ' Convert UTC to local time (optional)
                Dim localDateTimeResult As DateTime = TimeZoneInfo.ConvertTimeFromUtc(dateTimeResult, TimeZoneInfo.Local)

                ' Formatted with the current culture's default date and time pattern.
                Return localDateTimeResult.ToString()
            Catch ex As Exception
                Return OriginalTime
            End Try
        End If
        Return OriginalTime
    End Function
End Class
