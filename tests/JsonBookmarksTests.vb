Imports DevComponents.AdvTree
Imports Newtonsoft.Json.Linq
Imports URLManager

''' <summary>
''' The rules under the checker's tree: how JsonBookmarks reads a Bookmarks file and writes it back.
''' </summary>
Public Class JsonBookmarksTests

    ''' <summary>
    ''' Removing the first link of a folder moves its sibling up; the sibling must still be found in the
    ''' JSON when it is removed next.
    ''' </summary>
    <Fact>
    Public Sub ALaterRemovalFindsTheSiblingThatMovedUp()
        Dim file As String = BookmarkFiles.Write(NewTempFolder(), BookmarkFiles.Edge)
        Dim tree As New AdvTree()
        Dim bookmarks As New JsonBookmarks(file, tree)
        bookmarks.GetBookmarks()
        FavCheckerTests.FindNode(tree, "Missing page").Checked = True
        bookmarks.RemoveCheckedItems()
        FavCheckerTests.FindNode(tree, "Settings page").Checked = True
        bookmarks.RemoveCheckedItems()

        Dim json As JObject = JObject.Parse(IO.File.ReadAllText(file))
        Assert.Equal("Folder A", json.SelectToken("roots.bookmark_bar.children[1].name").ToString())
        Assert.Empty(json.SelectToken("roots.bookmark_bar.children[1].children"))
        Assert.Equal({"Local OK", "Closed port"}, bookmarks.listCheckedNodesEdgeChrome.Select(Function(n) n.Text))
    End Sub

    ''' <summary>
    ''' date_added counts microseconds from 1601 in UTC and is shown in local time; text that is no
    ''' number is shown as it is.
    ''' </summary>
    <Fact>
    Public Sub DatesAddedAreShownInLocalTime()
        Dim json As String = BookmarkFiles.Sample().Replace("""13350000000000004""", """yesterday""")
        Dim file As String = BookmarkFiles.Write(NewTempFolder(), BookmarkFiles.Chrome, json)
        Dim zone As String = Environment.GetEnvironmentVariable("TZ")
        Environment.SetEnvironmentVariable("TZ", "America/New_York")
        TimeZoneInfo.ClearCachedData()
        Dim tree As New AdvTree()
        Try
            Dim bookmarks As New JsonBookmarks(file, tree)
            bookmarks.GetBookmarks()
        Finally
            Environment.SetEnvironmentVariable("TZ", zone)
            TimeZoneInfo.ClearCachedData()
        End Try
        ' 13340000000000000 is 2023-09-24 03:33:20 UTC, 23:33:20 the day before in New York (summer time).
        Assert.Equal(New DateTime(2023, 9, 23, 23, 33, 20).ToString(), FavCheckerTests.FindNode(tree, "Folder A").Cells(2).Text)
        Assert.Equal("yesterday", FavCheckerTests.FindNode(tree, "Closed port").Cells(2).Text)
    End Sub

    ''' <summary>
    ''' An entry without an id is left out while its siblings load.
    ''' </summary>
    <Fact>
    Public Sub AnEntryWithoutAnIdIsLeftOutAndItsSiblingsLoad()
        Dim file As String = BookmarkFiles.Write(NewTempFolder(), BookmarkFiles.Edge, BookmarkFiles.Sample().Replace("""id"": ""7"",", ""))
        Dim tree As New AdvTree()
        Dim bookmarks As New JsonBookmarks(file, tree)
        bookmarks.GetBookmarks()
        Assert.Equal({"Settings page"}, FavCheckerTests.FindNode(tree, "Folder A").Nodes.Cast(Of Node).Select(Function(n) n.Text))
        Assert.Equal(3, bookmarks.listCheckedNodesEdgeChrome.Count)
    End Sub
End Class
