Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.Xml.Linq
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar.Controls
Imports Microsoft.Win32
Imports SOLVIREX

''' <summary>
''' The rules the shared SOLVIREX classes carry for the screens: registry defaults, the language table,
''' tree counts and search, the hosts-line patterns, the link check and the size sort.
''' </summary>
Public Class SharedRulesTests

    ''' <summary>
    ''' The default must come back while the key or the value is missing, and the stored value once
    ''' it has been set.
    ''' </summary>
    <Fact>
    Public Sub RegistryValuesReadTheirDefaultUntilSetAndAfterTheKeyIsDeleted()
        Dim root As RegistryKey = Registry.CurrentUser
        ' A fresh GUID-named subkey keeps values left by earlier runs from answering in place of
        ' the default.
        Dim key As String = "Software\SOLVIREX\Tests\" & Guid.NewGuid().ToString("N")
        Try
            Assert.Equal(7, OperateRegistry.REG_DWORD_GetValue(root, key, "Count", 7))
            Assert.Equal("none", OperateRegistry.REG_SZ_GetValue(root, key, "Name", "none"))
            Assert.True(OperateRegistry.REG_DWORD_Boolean_GetValue(root, key, "On", True))

            OperateRegistry.REG_DWORD_SetValue(root, key, "Count", 3)
            OperateRegistry.REG_SZ_SetValue(root, key, "Name", "x")
            OperateRegistry.REG_DWORD_Boolean_SetValue(root, key, "On", False)
            ' A plain DWORD of 5 read through the Boolean getter gives True, so any nonzero value
            ' counts as True, not only 1.
            OperateRegistry.REG_DWORD_SetValue(root, key, "Flag", 5)
            Assert.Equal(3, OperateRegistry.REG_DWORD_GetValue(root, key, "Count", 7))
            Assert.Equal("x", OperateRegistry.REG_SZ_GetValue(root, key, "Name", "none"))
            Assert.False(OperateRegistry.REG_DWORD_Boolean_GetValue(root, key, "On", True))
            Assert.True(OperateRegistry.REG_DWORD_Boolean_GetValue(root, key, "Flag", False))
            ' A value never written inside an existing key also falls back to the default.
            Assert.Equal("none", OperateRegistry.REG_SZ_GetValue(root, key, "Other", "none"))

            OperateRegistry.REG_DeleteSubKey(root, key)
            Assert.Equal(7, OperateRegistry.REG_DWORD_GetValue(root, key, "Count", 7))
            OperateRegistry.REG_DeleteSubKey(root, key)
        Finally
            ' False lets cleanup succeed whether or not the test body already removed the key.
            root.DeleteSubKeyTree(key, False)
        End Try
    End Sub

    ''' <summary>
    ''' The text of an id in the language table that ships beside the program, Nothing when it has none.
    ''' </summary>
    Private Shared Function TableText(language As String, id As Integer) As String
        Dim table As XDocument = XDocument.Load(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Language", language & ".xml"))
        ' Keys are compared as text; FirstOrDefault gives Nothing when no item has the id.
        Return table.Descendants("item").Where(Function(i) i.@key = id.ToString()).Select(Function(i) i.@value).FirstOrDefault()
    End Function

    <Fact>
    Public Sub LanguageTableGivesTheTextOfEachIdAndKeepsTheOthers()
        Dim close As New Button With {.Text = "Close"}
        Dim column As New DevComponents.AdvTree.ColumnHeader With {.Text = "State"}
        Dim item As New DevComponents.DotNetBar.ButtonItem With {.Text = "Edit"}
        Dim search As New TextBoxX With {.WatermarkText = "Search..."}
        Dim unknown As String = "Unknown"
        Dim missing As New Button With {.Text = "Keep"}
        ' With the stored Language value removed, CurrentLanguage falls back to en_US; False stops
        ' an error when the value is already absent.
        Registry.CurrentUser.CreateSubKey(SoftwareInfo.SubProgramRegistryConfigKey).DeleteValue("Language", False)
        Assert.Equal("en_US", MultiLanguage.CurrentLanguage)
        MultiLanguage.ComponentUpdateLangText(close, MultiLanguage.FormComponent.Button)
        Assert.Equal("Close", close.Text)

        ' Setting CurrentLanguage also stores the code under the config key, which the first check
        ' in the Try reads back.
        MultiLanguage.CurrentLanguage = MultiLanguage.LanguageType.zh_TW.ToString()
        Try
            Assert.Equal("zh_TW", OperateRegistry.REG_SZ_GetValue(Registry.CurrentUser, SoftwareInfo.SubProgramRegistryConfigKey, "Language", ""))
            ' This overload takes a component kind instead of an id; the expected list shows it
            ' gives the close button the text of id 54.
            MultiLanguage.ComponentUpdateLangText(close, MultiLanguage.FormComponent.Button)
            MultiLanguage.ComponentUpdateLangText(column, 413)
            MultiLanguage.ComponentUpdateLangText(item, 122)
            MultiLanguage.StringUpdateLangText(unknown, 439)
            MultiLanguage.TextBoxXWatermarkUpdateLangText(search, 870)
            ' Id 12345 is first shown to be absent, so the button updated with it must keep "Keep"
            ' rather than be blanked.
            Assert.Null(TableText("zh_TW", 12345))
            MultiLanguage.ComponentUpdateLangText(missing, 12345)
            ' Expected texts are read from the shipped table, so a changed translation does not
            ' break the test.
            Assert.Equal({TableText("zh_TW", 54), TableText("zh_TW", 413), TableText("zh_TW", 122), TableText("zh_TW", 439), TableText("zh_TW", 870), "Keep"},
                         {close.Text, column.Text, item.Text, unknown, search.WatermarkText, missing.Text})
        Finally
            MultiLanguage.CurrentLanguage = MultiLanguage.LanguageType.en_US.ToString()
        End Try
    End Sub

    ''' <summary>
    ''' Five nodes in all: Favourites holds checked Alpha and unchecked Beta, Other holds checked
    ''' Gamma, which is the selected node.
    ''' </summary>
    <Fact>
    Public Sub NodeCountsAndSearchFollowTheFilters()
        Dim tree As New AdvTree()
        Dim favourites As New Node("Favourites"), other As New Node("Other")
        Dim alpha As New Node("Alpha site") With {.CheckBoxVisible = True, .Checked = True}
        Dim beta As New Node("Beta") With {.CheckBoxVisible = True}
        Dim gamma As New Node("Gamma") With {.CheckBoxVisible = True, .Checked = True}
        alpha.Cells.Add(New Cell("http://alpha.example/"))
        beta.Cells.Add(New Cell("http://beta.example/"))
        ' Gamma's link has "ALPHA" in capitals, so the search must read cells past the node text
        ' and ignore case.
        gamma.Cells.Add(New Cell("http://ALPHA-mirror.example/"))
        favourites.Nodes.Add(alpha)
        favourites.Nodes.Add(beta)
        other.Nodes.Add(gamma)
        tree.Nodes.Add(favourites)
        tree.Nodes.Add(other)
        tree.SelectedNode = gamma

        ' Worked counts: no filter gives 5; the first flag gives 3, the child nodes; adding the
        ' second gives 2, the checked Alpha and Gamma; the fourth instead gives 1, the selected
        ' Gamma; level 0 gives the 2 groups and the last argument 1 the 3 nodes under them.
        Assert.Equal(5, SetAdvTree.GetAllNodeCounts(tree.Nodes, False, False, False, False, -1, -1))
        Assert.Equal(3, SetAdvTree.GetAllNodeCounts(tree.Nodes, True, False, False, False, -1, -1))
        Assert.Equal(2, SetAdvTree.GetAllNodeCounts(tree.Nodes, True, True, False, False, -1, -1))
        Assert.Equal(1, SetAdvTree.GetAllNodeCounts(tree.Nodes, True, False, False, True, -1, -1))
        Assert.Equal(2, SetAdvTree.GetAllNodeCounts(tree.Nodes, False, False, False, False, 0, -1))
        Assert.Equal(3, SetAdvTree.GetAllNodeCounts(tree.Nodes, False, False, False, False, -1, 1))

        ' The trimmed text matches Alpha by name and Gamma by its link, giving 2; both groups stay
        ' visible as parents of a match and only Beta is hidden, so the visible-only count is 4.
        Assert.Equal(2, SetAdvTree.SearchAdvTree(tree, " alpha "))
        Assert.Equal({True, True, False, True, True}, {favourites.Visible, alpha.Visible, beta.Visible, other.Visible, gamma.Visible})
        Assert.Equal(4, SetAdvTree.GetAllNodeCounts(tree.Nodes, False, False, True, False, -1, -1))
        ' Checking reaches only visible nodes, so the hidden Beta stays False.
        SetAdvTree.SetAllVisibleNodesChecked(tree.Nodes, False)
        Assert.Equal({False, False, False}, {alpha.Checked, beta.Checked, gamma.Checked})
        SetAdvTree.SetAllVisibleNodesChecked(tree.Nodes, True)
        Assert.Equal({True, False, True}, {alpha.Checked, beta.Checked, gamma.Checked})

        ' An empty search returns 0 and shows all five nodes again.
        Assert.Equal(0, SetAdvTree.SearchAdvTree(tree, ""))
        Assert.Equal(5, SetAdvTree.GetAllNodeCounts(tree.Nodes, False, False, True, False, -1, -1))
    End Sub

    ''' <summary>
    ''' The address is found past leading spaces and past a "#" that turns the entry off, and may be
    ''' IPv6; the host ends at whitespace or "#". Without an address both results are empty, even
    ''' for a bare host name.
    ''' </summary>
    <Theory>
    <InlineData("127.0.0.1 localhost", "127.0.0.1", "localhost")>
    <InlineData("  #0.0.0.0    ads.example.com   # blocked", "0.0.0.0", "ads.example.com")>
    <InlineData("10.0.0.2" & vbTab & "nas_1.home#note", "10.0.0.2", "nas_1.home")>
    <InlineData("::1 ip6-localhost", "::1", "ip6-localhost")>
    <InlineData("# a comment line", "", "")>
    <InlineData("www.example.com", "", "")>
    <InlineData("", "", "")>
    Public Sub HostsLinePatternsFindTheAddressAndTheHost(line As String, address As String, host As String)
        Assert.Equal(address, MyClsRegex.GetMatchedIPAddress(line))
        Assert.Equal(host, MyClsRegex.GetMatchedDomain(line))
    End Sub

    ''' <summary>
    ''' A domain needs a dot, no leading hyphen and no spaces; a dotted IPv4 address does not count,
    ''' and letter case does not matter.
    ''' </summary>
    <Theory>
    <InlineData("example.com", True)>
    <InlineData("www.Example.co.uk", True)>
    <InlineData("localhost", False)>
    <InlineData("-bad.example.com", False)>
    <InlineData("exa mple.com", False)>
    <InlineData("192.168.0.1", False)>
    Public Sub IsDomainTellsDomainNames(text As String, isDomain As Boolean)
        Assert.Equal(isDomain, MyClsRegex.IsDomain(text))
    End Sub

    Private Shared Function FreePort() As Integer
        ' Port 0 lets the system choose a free loopback port, which is released again for the
        ' caller.
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = DirectCast(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Return port
    End Function

    ''' <summary>
    ''' /ok answers 200, /moved redirects to /ok, /slow waits 3 seconds, and anything else gets 404
    ''' "Not Found".
    ''' </summary>
    <Fact>
    Public Sub IsURLAccessibleGivesOKOrTheReason()
        Dim port As Integer = FreePort()
        Dim address As String = $"http://127.0.0.1:{port}/"
        Dim server As New HttpListener()
        server.Prefixes.Add(address)
        server.Start()
        ' GetContext throws once server.Stop runs in the Finally, which ends the accept loop.
        Dim serve As New Thread(Sub()
                                    While server.IsListening
                                        Dim context As HttpListenerContext
                                        Try
                                            context = server.GetContext()
                                        Catch
                                            Exit While
                                        End Try
                                        ' Requests are answered on pool threads, so the sleeping
                                        ' /slow request does not block the accept loop.
                                        ThreadPool.QueueUserWorkItem(Sub()
                                                                         Select Case context.Request.Url.AbsolutePath
                                                                             Case "/ok"
                                                                                 context.Response.StatusCode = 200
                                                                             Case "/moved"
                                                                                 context.Response.Redirect(address & "ok")
                                                                             Case "/slow"
                                                                                 Thread.Sleep(3000)
                                                                             Case Else
                                                                                 context.Response.StatusCode = 404
                                                                                 context.Response.StatusDescription = "Not Found"
                                                                         End Select
                                                                         ' Close can fail once the client has already given
                                                                         ' up on /slow, so the error is swallowed.
                                                                         Try
                                                                             context.Response.Close()
                                                                         Catch
                                                                         End Try
                                                                     End Sub)
                                    End While
                                End Sub) With {.IsBackground = True}
        serve.Start()
        Try
            Assert.Equal("OK", InternetConnectionCheck.IsURLAccessible(address & "ok", 5))
            Assert.Equal("OK", InternetConnectionCheck.IsURLAccessible(address & "moved", 5))
            ' A failing status comes back as its code and description.
            Assert.Equal("404 Not Found", InternetConnectionCheck.IsURLAccessible(address & "gone", 5))
            ' A limit of 1 is shorter than the 3-second wait, so the check gives up with a message
            ' about time.
            Dim slow As String = InternetConnectionCheck.IsURLAccessible(address & "slow", 1)
            Assert.Contains("time", slow, StringComparison.OrdinalIgnoreCase)
            ' Nothing listens on a fresh free port, so the refused connection must give a
            ' non-empty reason other than "OK".
            Dim refused As String = InternetConnectionCheck.IsURLAccessible($"http://127.0.0.1:{FreePort()}/", 5)
            Assert.NotEqual("OK", refused)
            Assert.NotEqual("", refused)
            Assert.NotEqual("OK", InternetConnectionCheck.IsURLAccessible("not a link", 5))
        Finally
            server.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub SizeSortOrdersSizesByTheirUnits()
        ' Ascending order is 512 B, 900, 1,536 bytes, 3 KB, 2 MB, 1.5 GB, 1 PB, so the bare 900
        ' lands between the two byte sizes.
        Dim tree As AdvTree = SolvirexTests.NewTree("a|2 MB", "b|3 KB", "c|1.5 GB", "d|1,536 bytes", "e|512 B", "f|1 PB", "g|900")
        ' The first Sort on column 1 then runs ascending through this comparer and the second
        ' reverses it.
        AdvTreeSpecialColumnSorter.SortDateSizeColumn(tree, 1)
        tree.Columns(1).Sort()
        Assert.Equal("e|g|d|b|a|c|f", SolvirexTests.Names(tree))
        tree.Columns(1).Sort()
        Assert.Equal("f|c|a|b|d|g|e", SolvirexTests.Names(tree))
    End Sub
End Class
