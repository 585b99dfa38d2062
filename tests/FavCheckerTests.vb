Imports System.ComponentModel
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports DevComponents.AdvTree
Imports Newtonsoft.Json.Linq
Imports URLManager

''' <summary>
''' The bookmark checker as a user drives it inside the main window, on Bookmarks files written under
''' the test's own data folder.
''' </summary>
Public Class FavCheckerTests
    Private ReadOnly data As String = NewTempFolder()

    Public Sub New()
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", data)
        Module_HostEditorConfig.hostsFile = Path.Combine(data, "hosts")
        File.WriteAllText(Module_HostEditorConfig.hostsFile, "127.0.0.1 localhost" & vbLf)
    End Sub

    <Fact>
    Public Sub LoadingShowsEachBrowsersTreeWithLocalDatesAndTheTabsTotal()
        BookmarkFiles.Write(data, BookmarkFiles.Edge)
        ' The second browser's file renames one link, so the check on atChromeBookmarks passes
        ' only if that tree was filled from its own file.
        BookmarkFiles.Write(data, BookmarkFiles.Chrome, BookmarkFiles.Sample().Replace("Local OK", "Chrome OK"))
        Dim zone As String = Environment.GetEnvironmentVariable("TZ")
        ' Dates are shown in local time, so the zone is pinned to one with no daylight saving.
        ' ClearCachedData makes TimeZoneInfo.Local read TZ again, and the Finally block puts both
        ' back.
        Environment.SetEnvironmentVariable("TZ", "Asia/Tokyo")
        TimeZoneInfo.ClearCachedData()
        Dim main As frmMain = OpenMain()
        Try
            Dim checker As frmFavChecker = CheckerOf(main)
            Dim edge As AdvTree = TreeOf(checker)
            ' The top-level nodes are the three roots in file order (bookmark_bar, other, synced),
            ' each shown by its name field. The synced root appears even though it has no
            ' children.
            Assert.Equal({"Bookmarks bar", "Other bookmarks", "Mobile bookmarks"}, edge.Nodes.Cast(Of Node).Select(Function(n) n.Text))
            Assert.Equal({"Missing page", "Settings page"}, FindNode(edge, "Folder A").Nodes.Cast(Of Node).Select(Function(n) n.Text))
            ' Cells(1) holds the link's URL. The closed-port link keeps its fixed address whatever
            ' base the sample was given.
            Assert.Equal("http://127.0.0.1:1/closed", FindNode(edge, "Closed port").Cells(1).Text)
            ' 13350000000000000 microseconds after 1601 is 2024-01-17 21:20 UTC, 06:20 the next day in Tokyo.
            Assert.Equal(New DateTime(2024, 1, 18, 6, 20, 0).ToString(), FindNode(edge, "Local OK").Cells(2).Text)
            ' Total counts links, not folders: Local OK, Missing page, Settings page and Closed
            ' port make 4, while the roots and Folder A are left out.
            Assert.Equal(" Edge Chromium : Total : 4", main.liStatus.Text)

            ' Selecting the other tab shows that browser's own tree and rewrites the status bar
            ' for it.
            checker.SuperTabControl1.SelectedTab = checker.stiChrome
            Assert.NotNull(FindNode(TreeOf(checker, "atChromeBookmarks"), "Chrome OK"))
            Assert.Equal(" Google Chrome : Total : 4", main.liStatus.Text)
        Finally
            main.Close()
            Environment.SetEnvironmentVariable("TZ", zone)
            TimeZoneInfo.ClearCachedData()
        End Try
    End Sub

    ''' <summary>
    ''' A broken file still gets its tab, empty; a missing one gets none; with no tab only Options is left.
    ''' </summary>
    <Theory>
    <InlineData("{ ""roots"": ", " Edge Chromium : Total : 0")>
    <InlineData(Nothing, "Total : 0")>
    Public Sub MissingOrBrokenFilesLeaveEmptyOrNoTabs(edgeJson As String, status As String)
        ' Nothing leaves the file unwritten, while the other case writes JSON that cannot be
        ' parsed. The expected status shows the broken file still names its browser and the
        ' missing one drops the label.
        If edgeJson IsNot Nothing Then BookmarkFiles.Write(data, BookmarkFiles.Edge, edgeJson)
        Dim main As frmMain = OpenMain()
        Try
            Dim checker As frmFavChecker = CheckerOf(main)
            Assert.Equal(edgeJson IsNot Nothing, checker.stiEdgeChromium.Visible)
            Assert.False(checker.stiChrome.Visible)
            ' No browser file exists in either case except the broken one, so the default tree
            ' must be empty both times.
            Assert.Empty(TreeOf(checker).Nodes)
            Assert.Equal(status, main.liStatus.Text)
            Assert.True(checker.btnxOptions.Enabled)
            ' OrElse folds three controls into one assertion: it fails if any of Check, the find
            ' box or Delete is enabled.
            Assert.False(checker.btnxStartCheck.Enabled OrElse FindBox(checker).Enabled OrElse checker.btnxDelete.Enabled)
        Finally
            main.Close()
        End Try
    End Sub

    <Fact>
    Public Sub FindFiltersTheTreeAfterThePauseAndCountsTheHits()
        BookmarkFiles.Write(data, BookmarkFiles.Edge)
        Dim main As frmMain = OpenMain()
        Try
            Dim checker As frmFavChecker = CheckerOf(main)
            Dim tree As AdvTree = TreeOf(checker)
            FindBox(checker).Text = "missing"
            ' Local OK is still visible right after the text is set, so the filter does not apply
            ' on the same call.
            Assert.True(FindNode(tree, "Local OK").Visible)
            ' The find box's button shows the hit count. Only Missing page matches, ignoring case,
            ' and its folder and root stay visible so the hit keeps its path.
            Assert.True(WaitUntil(Function() FindBox(checker).ButtonCustom.Text = "1"))
            Assert.Equal({"Bookmarks bar", "Folder A", "Missing page"}, VisibleNames(tree))

            ' Clearing the text resets the count to 0 and shows every node again.
            FindBox(checker).Text = ""
            Assert.True(WaitUntil(Function() FindBox(checker).ButtonCustom.Text = "0"))
            Assert.True(AllNodes(tree).All(Function(n) n.Visible))
        Finally
            main.Close()
        End Try
    End Sub

    <Fact>
    Public Sub SelectAllTicksTheVisibleBookmarksAndTheToggleCollapsesAndExpands()
        BookmarkFiles.Write(data, BookmarkFiles.Edge)
        Dim main As frmMain = OpenMain()
        Try
            Dim checker As frmFavChecker = CheckerOf(main)
            Dim tree As AdvTree = TreeOf(checker)
            ' Narrowing the tree to the one settings hit first means Select All can reach only
            ' what is visible.
            FindBox(checker).Text = "settings"
            Assert.True(WaitUntil(Function() FindBox(checker).ButtonCustom.Text = "1"))
            ' OnClick is protected on the control, so the test invokes it by name rather than
            ' through a public click method.
            CallMember(checker.cbSelectAll, "OnClick", EventArgs.Empty)
            ' Hidden links stay unticked. The visible Folder A is ticked with its hit, but the
            ' visible bar root is not.
            Assert.Equal({"Folder A", "Settings page"}, AllNodes(tree).Where(Function(n) n.Checked).Select(Function(n) n.Text))
            Assert.True(checker.btnxDelete.Enabled)

            ' The folder list is taken once, before toggling, so both checks look at the same
            ' nodes: the bar root, Folder A and the other root (the synced root has no children).
            Dim folders As List(Of Node) = AllNodes(tree).Where(Function(n) n.HasChildNodes).ToList()
            CallMember(checker.sbToggle, "OnClick", EventArgs.Empty)
            Assert.True(folders.All(Function(n) Not n.Expanded))
            CallMember(checker.sbToggle, "OnClick", EventArgs.Empty)
            Assert.True(folders.All(Function(n) n.Expanded))
        Finally
            main.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The 404 answers late, so the status bar can be seen at "3 / 4" while it is pending.
    ''' </summary>
    <Fact>
    Public Sub CheckMarksEachLinkAndShowsProgressAndTheCompletedCount()
        ' Every path except /ok is held for 1500 ms, so the missing link is the last to finish.
        Using server As New LocalServer(1500)
            BookmarkFiles.Write(data, BookmarkFiles.Edge, BookmarkFiles.Sample(server.BaseUrl))
            Dim main As frmMain = OpenMain()
            Try
                Dim checker As frmFavChecker = CheckerOf(main)
                Dim tree As AdvTree = TreeOf(checker)
                ' PerformClick starts the run and returns at once; the button reads Stop and the
                ' progress bar's maximum equals the 4 links.
                checker.btnxStartCheck.PerformClick()
                Assert.Equal("Stop", checker.btnxStartCheck.Text)
                Assert.True(main.liPB.Visible)
                Assert.Equal(4, main.liPB.Maximum)
                ' Coming back to the screen while the check runs leaves it running.
                CallMember(checker, "OnActivated", EventArgs.Empty)
                Assert.True(checker.btnxStartCheck.Text = "Stop" AndAlso main.liPB.Visible)
                Assert.True(WaitUntil(Function() main.liStatus.Text = "3 / 4"))
                Assert.Equal(3, main.liPB.Value)
                Assert.True(WaitUntil(Function() main.liStatus.Text.Contains("Check completed")))
                ' The number after the dash matches the links that failed: 2 here (the 404 and the
                ' closed port), and 3 in the options test where every link times out.
                Assert.Equal("Edge Chromium : Check completed - 2", main.liStatus.Text)
                Assert.Equal("Check", checker.btnxStartCheck.Text)
                Assert.False(main.liPB.Visible)

                Dim ok As Node = FindNode(tree, "Local OK")
                ' Cells(6) holds the address the link reached and Cells(7) the result. Failed
                ' links below get an empty address.
                Assert.Equal({"127.0.0.1", "OK"}, {ok.Cells(6).Text, ok.Cells(7).Text})
                ' A passing link keeps the default style and stays unticked, so a later Delete
                ' would not take it.
                Assert.True(ok.Style Is Nothing AndAlso Not ok.Checked)
                Dim skipped As Node = FindNode(tree, "Settings page")
                Assert.True(skipped.Cells(7).Text = "Skipped" AndAlso Not skipped.Checked)
                Assert.StartsWith("404", FindNode(tree, "Missing page").Cells(7).Text)
                For Each name As String In {"Missing page", "Closed port"}
                    Dim failed As Node = FindNode(tree, name)
                    ' Failures are ticked and shown in red, ready for Delete. The name argument
                    ' tells which link broke the assertion.
                    Assert.True(failed.Checked AndAlso failed.Style.TextColor = Color.Red, name)
                    Assert.NotEqual("OK", failed.Cells(7).Text)
                    Assert.Equal("", failed.Cells(6).Text)
                Next
            Finally
                main.Close()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub StopEndsTheRunBeforeEveryLinkIsFetched()
        ' Ten links, each held for a second, leave time to press Stop while most are still
        ' unfetched.
        Using server As New LocalServer(1000)
            BookmarkFiles.Write(data, BookmarkFiles.Edge, SlowLinks(server.BaseUrl, 10))
            Dim main As frmMain = OpenMain()
            Try
                Dim checker As frmFavChecker = CheckerOf(main)
                checker.btnxStartCheck.PerformClick()
                ' Stop is pressed only after the first request has arrived, so the run is known to
                ' be fetching.
                Assert.True(WaitUntil(Function() server.Arrivals.Count > 0))
                checker.btnxStartCheck.PerformClick()
                ' While the threads wind down the button is disabled, so another click cannot
                ' start a second run.
                Assert.False(checker.btnxStartCheck.Enabled)
                Assert.Equal("Edge Chromium : Stopping Threads..", main.liStatus.Text)
                Assert.True(WaitUntil(Function() main.liStatus.Text.Contains("Check completed"), 20000))
                ' At least one link was fetched and at least one of the ten never was, so Stop cut
                ' the run short.
                Assert.InRange(server.Arrivals.Count, 1, 9)
                Assert.True(checker.btnxStartCheck.Enabled AndAlso checker.btnxStartCheck.Text = "Check")
            Finally
                main.Close()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' OK keeps the dialog's timeout and thread count, Cancel drops its edits, and the next Check takes
    ''' one link at a time and gives up on each after a second (the links answer after one and a half).
    ''' </summary>
    <Fact>
    Public Sub OptionsOkSavesTimeoutAndThreadsAndTheNextCheckUsesThem()
        ' The options live in module fields shared by every test, so their values are saved here
        ' and restored in Finally.
        Dim saved As Tuple(Of Byte, Integer) = Tuple.Create(Module_FavCheckerOptions.FCTimeout, Module_FavCheckerOptions.FCThreadNumber)
        Using server As New LocalServer(1500)
            BookmarkFiles.Write(data, BookmarkFiles.Edge, SlowLinks(server.BaseUrl, 3))
            Dim main As frmMain = OpenMain()
            Try
                Dim checker As frmFavChecker = CheckerOf(main)
                ' The first dialog is confirmed with timeout 1 and one thread. The second is given
                ' 9 and 9 and then cancelled; the fields still reading 1 show Cancel stored
                ' nothing.
                SetOptions(checker, 1, 1, "OK")
                SetOptions(checker, 9, 9, "Cancel")
                Assert.Equal(1, Module_FavCheckerOptions.FCTimeout)
                Assert.Equal(1, Module_FavCheckerOptions.FCThreadNumber)

                checker.btnxStartCheck.PerformClick()
                Assert.True(WaitUntil(Function() main.liStatus.Text.Contains("Check completed"), 20000))
                Assert.Equal("Edge Chromium : Check completed - 3", main.liStatus.Text)
                Dim times As Long() = server.Arrivals.ToArray()
                ' With one thread and a 1 s timeout against 1.5 s answers, each request starts
                ' only after the previous one gave up, so arrivals lie about a second apart. 800
                ' ms leaves slack below the full second, and the message lists the times if the
                ' check fails.
                Assert.True(times.Length = 3 AndAlso times(1) - times(0) >= 800 AndAlso times(2) - times(1) >= 800, String.Join(", ", times))
            Finally
                main.Close()
                Module_FavCheckerOptions.FCTimeout = saved.Item1
                Module_FavCheckerOptions.FCThreadNumber = saved.Item2
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' No keeps everything; Yes removes the ticked folder with its links and the ticked link from tree
    ''' and file; the Delete key asks and removes the same way.
    ''' </summary>
    <Fact>
    Public Sub DeleteRemovesTheTickedBookmarksFromTreeAndFile()
        ' Write returns the file's path so the test can reread what Delete saved.
        Dim file As String = BookmarkFiles.Write(data, BookmarkFiles.Edge)
        Dim main As frmMain = OpenMain()
        Try
            Dim checker As frmFavChecker = CheckerOf(main)
            Dim tree As AdvTree = TreeOf(checker)
            ' Folder A is ticked without its links, which must go with it; Closed port is the one
            ' ticked link in the other root.
            FindNode(tree, "Folder A").Checked = True
            FindNode(tree, "Closed port").Checked = True
            Dim messages As New List(Of String)
            ' The No answer is recorded so the test can check the prompt text, and the file must
            ' still match the sample exactly.
            Using AnswerMessageBoxes("No", messages)
                checker.btnxDelete.PerformClick()
            End Using
            Assert.Contains("Delete selected items?", messages.Single())
            Assert.Equal(BookmarkFiles.Sample(), IO.File.ReadAllText(file))

            Using AnswerMessageBoxes("Yes")
                checker.btnxDelete.PerformClick()
            End Using
            ' AllNodes lists depth-first, so what remains is the bar, its one link, then the two
            ' other roots, now without links.
            Assert.Equal({"Bookmarks bar", "Local OK", "Other bookmarks", "Mobile bookmarks"}, AllNodes(tree).Select(Function(n) n.Text))
            Dim json As JObject = JObject.Parse(IO.File.ReadAllText(file))
            ' The rewritten file drops the checksum field but keeps the synced root and the
            ' version.
            Assert.Null(json("checksum"))
            Assert.Equal({"g-ok"}, json.SelectTokens("roots.bookmark_bar.children[*].guid").Select(Function(t) t.ToString()))
            Assert.Empty(json.SelectToken("roots.other.children"))
            Assert.Equal("Mobile bookmarks", json.SelectToken("roots.synced.name").ToString())
            Assert.Equal("1", json("version").ToString())
            ' The total follows the removal: of the four links only Local OK is left.
            Assert.Equal(" Edge Chromium : Total : 1", main.liStatus.Text)

            FindNode(tree, "Local OK").Checked = True
            Using AnswerMessageBoxes("Yes")
                ' The Delete key on the tree asks the same question and removes the ticked node,
                ' emptying the bar in the file too.
                CallMember(tree, "OnKeyDown", New KeyEventArgs(Keys.Delete))
            End Using
            Assert.Null(FindNode(tree, "Local OK"))
            Assert.Empty(JObject.Parse(IO.File.ReadAllText(file)).SelectToken("roots.bookmark_bar.children"))
        Finally
            main.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Mono's shell execute first runs the name as a program from the current folder, then fails; so
    ''' a script placed at the path that the selected row's URL names runs, and any other row fails.
    ''' </summary>
    <Fact>
    Public Sub OpenHandsTheSelectedRowsUrlToProcessStart()
        BookmarkFiles.Write(data, BookmarkFiles.Edge)
        Dim folder As String = NewTempFolder()
        Dim script As String = Path.Combine(folder, "http://127.0.0.1:1/missing")
        Directory.CreateDirectory(Path.GetDirectoryName(script))
        ' The script writes the name it was started by into opened, relative to the current
        ' folder, which is set to folder below.
        File.WriteAllText(script, "#!/bin/sh" & vbLf & "echo ""$0"" > opened" & vbLf)
        Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("chmod", $"+x ""{script}""") With {.UseShellExecute = False}).WaitForExit()
        Dim current As String = Environment.CurrentDirectory
        Dim main As frmMain = OpenMain()
        Try
            Dim checker As frmFavChecker = CheckerOf(main)
            ' The current folder is switched only after the main window has opened, and restored
            ' in Finally, because the relative program name is resolved from it.
            Environment.CurrentDirectory = folder
            TreeOf(checker).SelectedNode = FindNode(TreeOf(checker), "Missing page")
            checker.btnxOpen.PerformClick()
            Dim opened As String = Path.Combine(folder, "opened")
            ' Waiting for the trailing newline ensures echo has finished writing before the
            ' content is read.
            Assert.True(WaitUntil(Function() File.Exists(opened) AndAlso File.ReadAllText(opened).EndsWith(vbLf)))
            Assert.EndsWith("127.0.0.1:1/missing", File.ReadAllText(opened).Trim())

            TreeOf(checker).SelectedNode = FindNode(TreeOf(checker), "Local OK")
            ' No script exists for the Local OK URL, so starting it fails. The stack trace shows
            ' the exception comes out of the Open button's click handler.
            Dim failure As Win32Exception = Assert.Throws(Of Win32Exception)(Sub() checker.btnxOpen.PerformClick())
            Assert.Contains("btnxOpen_Click", failure.StackTrace)
        Finally
            Environment.CurrentDirectory = current
            main.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ColumnWidthsComeBackWhenTheScreenOpensAgain()
        BookmarkFiles.Write(data, BookmarkFiles.Edge)
        Dim main As frmMain = OpenMain()
        ' Mod 300 plus 37 always gives a width different from the current one, between 37 and 336:
        ' 100 becomes 137, and 350 becomes 87.
        Dim width As Integer = TreeOf(CheckerOf(main)).Columns(1).Width.Absolute Mod 300 + 37
        TreeOf(CheckerOf(main)).Columns(1).Width.Absolute = width
        ' The width set before closing must come back in the next main window.
        main.Close()
        main = OpenMain()
        Try
            Assert.Equal(width, TreeOf(CheckerOf(main)).Columns(1).Width.Absolute)
        Finally
            main.Close()
        End Try
    End Sub

    ' ---- helpers ----

    Private Shared Function CheckerOf(main As frmMain) As frmFavChecker
        ' Single fails the test unless the main window holds exactly one checker child.
        Return main.MdiChildren.OfType(Of frmFavChecker).Single()
    End Function

    Private Shared Function TreeOf(checker As frmFavChecker, Optional name As String = "atEdgeBookmarks") As AdvTree
        ' The tree is fetched by member name; the default is atEdgeBookmarks, and the other tree
        ' must be named.
        Return Member(Of AdvTree)(checker, name)
    End Function

    Private Shared Function FindBox(checker As frmFavChecker) As DevComponents.DotNetBar.Controls.TextBoxX
        Return Member(Of DevComponents.DotNetBar.Controls.TextBoxX)(checker, "tbxFind")
    End Function

    Private Shared Sub SetOptions(checker As frmFavChecker, timeout As Integer, threads As Integer, button As String)
        Using AnswerDialogs(Function(dialog)
                                Dim options As frmFavCheckerOptions = TryCast(dialog, frmFavCheckerOptions)
                                ' The answerer returns False for any dialog other than the options
                                ' form, so it acts only on that one.
                                If options Is Nothing Then Return False
                                options.nudTimeout.Value = timeout
                                options.nudThreadNumber.Value = threads
                                ClickButton(options, button)
                                Return True
                            End Function)
            ' The dialog opens from this click, and the answerer sets both numbers and presses the
            ' named button.
            checker.btnxOptions.PerformClick()
        End Using
    End Sub

    Friend Shared Function AllNodes(tree As AdvTree) As IEnumerable(Of Node)
        ' below is declared first and assigned after, so the lambda can call itself through the
        ' variable.
        Dim below As Func(Of NodeCollection, IEnumerable(Of Node)) = Nothing
        ' Each node is followed by all its descendants. For the sample that gives bar, Local OK,
        ' Folder A, Missing page, Settings page, Other bookmarks, Closed port, Mobile bookmarks.
        below = Function(nodes) nodes.Cast(Of Node).SelectMany(Function(n) {n}.Concat(below(n.Nodes)))
        ' ToList takes a snapshot, so nodes removed later do not change a list already taken.
        Return below(tree.Nodes).ToList()
    End Function

    Friend Shared Function FindNode(tree As AdvTree, name As String) As Node
        ' Returns Nothing when no node has the text, which the delete test relies on; with
        ' duplicate texts the first in depth-first order wins.
        Return AllNodes(tree).FirstOrDefault(Function(n) n.Text = name)
    End Function

    Private Shared Function VisibleNames(tree As AdvTree) As List(Of String)
        Return AllNodes(tree).Where(Function(n) n.Visible).Select(Function(n) n.Text).ToList()
    End Function

    ''' <summary>
    ''' A Bookmarks file whose bookmark bar holds count links to /slow0, /slow1... of the server.
    ''' </summary>
    Private Shared Function SlowLinks(baseUrl As String, count As Integer) As String
        ' Doubled braces stand for literal braces in the interpolated string. Ids start at 10,
        ' clear of the root ids 1 and 2; with count 3 the links are /slow0, /slow1 and /slow2.
        Dim links = Enumerable.Range(0, count).Select(Function(i) $"{{ ""date_added"": ""13350000000000000"", ""guid"": ""s{i}"", ""id"": ""{10 + i}"", ""name"": ""Slow {i}"", ""type"": ""url"", ""url"": ""{baseUrl}/slow{i}"" }}")
        ' The file has no checksum and no synced root, and no link is /ok, so the server delays
        ' every one.
        Return $"{{ ""roots"": {{ ""bookmark_bar"": {{ ""children"": [ {String.Join(", ", links)} ], ""date_added"": ""0"", ""date_modified"": ""0"", ""guid"": ""b"", ""id"": ""1"", ""name"": ""Bookmarks bar"", ""type"": ""folder"" }},
            ""other"": {{ ""children"": [], ""date_added"": ""0"", ""date_modified"": ""0"", ""guid"": ""o"", ""id"": ""2"", ""name"": ""Other bookmarks"", ""type"": ""folder"" }} }}, ""version"": 1 }}"
    End Function

    ''' <summary>
    ''' An HTTP server on 127.0.0.1 at a free port: /ok answers 200 at once; any other path answers after
    ''' delayMs, 404 when it holds "missing" and 200 otherwise. Arrivals holds when each request came,
    ''' in milliseconds from the start.
    ''' </summary>
    Private Class LocalServer
        Implements IDisposable
        ''' <summary>
        ''' Port 0 lets the system pick a free port, which BaseUrl reads back from the bound
        ''' endpoint after Start.
        ''' </summary>
        Private ReadOnly listener As New TcpListener(IPAddress.Loopback, 0)
        Private ReadOnly delayMs As Integer
        ''' <summary>
        ''' The stopwatch starts with the server, so arrival times count from construction.
        ''' </summary>
        Private ReadOnly clock As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()
        ''' <summary>
        ''' Answer threads enqueue concurrently, hence a concurrent queue; tests read its count or
        ''' copy it to an array.
        ''' </summary>
        Public ReadOnly Arrivals As New Concurrent.ConcurrentQueue(Of Long)

        Public Sub New(delay As Integer)
            delayMs = delay
            listener.Start()
            ' A background thread lets the constructor return and does not keep the process alive
            ' at exit.
            Dim accepting As New Thread(AddressOf Accept) With {.IsBackground = True}
            accepting.Start()
        End Sub

        Public ReadOnly Property BaseUrl As String
            Get
                Return $"http://127.0.0.1:{DirectCast(listener.LocalEndpoint, IPEndPoint).Port}"
            End Get
        End Property

        Private Sub Accept()
            Try
                Do
                    ' AcceptTcpClient blocks until a connection arrives. Once Dispose stops the
                    ' listener it throws SocketException, which ends the loop quietly.
                    Dim client As TcpClient = listener.AcceptTcpClient()
                    ' Each connection gets its own thread, so one delayed answer does not hold up
                    ' the others when the checker runs several threads.
                    Dim answering As New Thread(Sub() Answer(client)) With {.IsBackground = True}
                    answering.Start()
                Loop
            Catch ex As SocketException
            End Try
        End Sub

        Private Sub Answer(client As TcpClient)
            Try
                Using client
                    Dim stream As NetworkStream = client.GetStream()
                    Dim reader As New StreamReader(stream)
                    ' A request line reads like GET /missing HTTP/1.1, so the second
                    ' space-separated field is the path.
                    Dim target As String = reader.ReadLine().Split(" "c)(1)
                    ' The time is taken at the request line, before the headers are read or any
                    ' delay, so it marks when the checker asked.
                    Arrivals.Enqueue(clock.ElapsedMilliseconds)
                    ' Headers are skipped up to the blank line. At end of stream ReadLine returns
                    ' Nothing, which VB compares equal to an empty string, so the loop ends then
                    ' too.
                    Do While reader.ReadLine() <> ""
                    Loop
                    If target <> "/ok" Then Thread.Sleep(delayMs)
                    Dim status As String = If(target.Contains("missing"), "404 Not Found", "200 OK")
                    ' Content-Length 0 and Connection: close tell the client there is no body and
                    ' the connection ends after this reply.
                    Dim reply As Byte() = Text.Encoding.ASCII.GetBytes($"HTTP/1.1 {status}{vbCrLf}Content-Length: 0{vbCrLf}Connection: close{vbCrLf}{vbCrLf}")
                    stream.Write(reply, 0, reply.Length)
                End Using
            Catch ex As IOException
                ' The checker gave up on this link before the answer.
            End Try
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Stopping the listener unblocks the accept loop with a SocketException.
            listener.Stop()
        End Sub
    End Class
End Class
