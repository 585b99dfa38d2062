Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar.Controls
Imports URLManager

''' <summary>
''' The hosts editor on a hosts file each test writes in its own temporary folder.
''' </summary>
Public Class HostEditorTests
    ' Lines 0-7: comments, an entry with wide spacing, a blocked entry with a comment, a blank line, a
    ' commented-out entry with a comment, a plain comment and an entry with another address.
    Private Shared ReadOnly SampleLines As String() = {"# hosts sample", "#", "127.0.0.1   localhost", "0.0.0.0 ads.example.com # ad server", "",
        "#127.0.0.1 old.example.org # retired", "# plain comment line", "198.51.100.7 intranet.example.net"}
    ''' <summary>
    ''' Set by each OpenEditor call and used later by FakeNslookup and by the backup, save and open
    ''' tests.
    ''' </summary>
    Private folder As String

    Private Function OpenEditor(Optional lines As String() = Nothing) As frmHostEditor
        ' Each call gets a fresh folder, so a second editor in the same test gets its own file and
        ' data root.
        folder = NewTempFolder()
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", folder)
        ' hostsFile is the shared module field the editor reads and saves, so it is assigned
        ' before the editor is built.
        hostsFile = Path.Combine(folder, "hosts")
        File.WriteAllLines(hostsFile, If(lines, SampleLines))
        Dim editor As New frmHostEditor()
        ' Message boxes raised while the form shows are answered OK, and Pump(100) gives loading
        ' time to run before rows are read.
        Using AnswerMessageBoxes("OK")
            editor.Show()
            Pump(100)
        End Using
        Return editor
    End Function

    ''' <summary>
    ''' DNS answers NXDOMAIN for every name on this machine, so this script stands in for nslookup, first
    ''' on PATH: it prints nslookup's output for the name asked, 203.0.113.20 for www. names, NXDOMAIN
    ''' for names holding "nothere" and 203.0.113.10 for the rest. Returns the PATH to put back.
    ''' </summary>
    Private Function FakeNslookup() As String
        Dim script As String = Path.Combine(folder, "nslookup")
        ' The Server and Address lines copy nslookup's preamble, so the editor must skip the
        ' resolver's own address and take the one after the answer header. NXDOMAIN names exit 1
        ' and print no address for the name.
        File.WriteAllText(script, "#!/bin/sh" & vbLf & "printf 'Server:\t\t127.0.0.53\nAddress:\t127.0.0.53#53\n\n'" & vbLf &
            "case ""$1"" in *nothere*) printf ""** server can't find %s: NXDOMAIN\n"" ""$1""; exit 1;; www.*) a=203.0.113.20;; *) a=203.0.113.10;; esac" & vbLf &
            "printf 'Non-authoritative answer:\nName:\t%s\nAddress: %s\n\n' ""$1"" ""$a""" & vbLf)
        MakeExecutable(script)
        Dim oldPath As String = Environment.GetEnvironmentVariable("PATH")
        ' With the folder first on PATH, a bare nslookup finds the script; the caller restores the
        ' returned value in Finally.
        Environment.SetEnvironmentVariable("PATH", folder & ":" & oldPath)
        Return oldPath
    End Function

    Private Shared Sub MakeExecutable(file As String)
        ' UseShellExecute False runs chmod directly, and waiting for it ensures the script is
        ' executable before anything starts it.
        Process.Start(New ProcessStartInfo("chmod", $"+x ""{file}""") With {.UseShellExecute = False}).WaitForExit()
    End Sub

    Private Shared Function Nodes(editor As frmHostEditor) As IEnumerable(Of Node)
        ' Only top-level nodes are read, since each hosts entry is a row of its own.
        Return editor.atHostEditor.Nodes.Cast(Of Node)
    End Function

    Private Shared Function Row(editor As frmHostEditor, host As String) As Node
        ' Matches the host column exactly and returns Nothing once the row is gone, as after
        ' Remove.
        Return Nodes(editor).FirstOrDefault(Function(n) n.Text = host)
    End Function

    ''' <summary>
    ''' Selects the row of the host, as a click on it does.
    ''' </summary>
    Private Shared Sub Pick(editor As frmHostEditor, host As String)
        editor.atHostEditor.SelectedNode = Row(editor, host)
    End Sub

    Private Shared Function Hosts(editor As frmHostEditor) As String
        ' Joins the row hosts in tree order, e.g.
        ' localhost,ads.example.com,old.example.org,intranet.example.net for the sample.
        Return String.Join(",", Nodes(editor).Select(Function(n) n.Text))
    End Function

    ''' <summary>
    ''' Types the text into the cell being edited in place and presses Enter.
    ''' </summary>
    Private Shared Sub TypeInCell(editor As frmHostEditor, text As String)
        ' Single finds the one in-place editor inside the tree and fails if no cell is being
        ' edited.
        Dim box As TextBox = AllControls(editor.atHostEditor).OfType(Of TextBox).Single()
        box.Text = text
        ' Enter is sent through OnKeyDown, which commits the edit so the editor acts on the new
        ' text.
        CallMember(box, "OnKeyDown", New KeyEventArgs(Keys.Enter))
    End Sub

    ''' <summary>
    ''' The text of the newest toast, which is brought to the front: first among the form's controls.
    ''' </summary>
    Private Shared Function Toast(editor As frmHostEditor) As String
        ' Matches by the control's Name and returns Nothing when no toast is shown.
        Dim label As Control = editor.Controls.Cast(Of Control).FirstOrDefault(Function(c) c.Name = "ToastNotification")
        Return If(label Is Nothing, Nothing, label.Text)
    End Function

    Private Shared Function Text(editor As frmHostEditor, name As String) As String
        ' Message texts come from the form's own string members, so assertions follow them instead
        ' of fixed wording.
        Return Member(Of String)(editor, name)
    End Function

    <Fact>
    Public Sub LoadShowsOneRowPerEntryWithStateAndComment()
        Dim editor As frmHostEditor = OpenEditor()
        Try
            ' Eight lines give four rows. The comments, the bare #, the blank line and the plain
            ' comment line are skipped, while the commented-out entry becomes a row.
            Assert.Equal("localhost,ads.example.com,old.example.org,intranet.example.net", Hosts(editor))
            Dim cells = Nodes(editor).Select(Function(n) $"{n.Cells(1).Text}|{n.Cells(2).Text}|{n.Checked}|{If(n.Style Is Nothing, "", n.Style.TextColor.Name)}")
            ' The wide spacing reduces to the bare address and the comment loses its # and spaces.
            ' The commented-out entry is unticked and gray, while enabled rows have no style.
            Assert.Equal({"127.0.0.1||True|", "0.0.0.0|ad server|True|", "127.0.0.1|retired|False|Gray", "198.51.100.7||True|"}, cells)
        Finally
            editor.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ButtonsFollowRowsAndSelection()
        ' A file holding only a comment yields no rows, so nothing that needs a row or a list can
        ' be used.
        Dim editor As frmHostEditor = OpenEditor({"# no entries"})
        Dim find As TextBox = Member(Of TextBox)(editor, "tbxFind")
        Try
            ' Or evaluates every operand, and the assertion fails if any of the four controls is
            ' enabled.
            Assert.False(editor.biVerify.Enabled Or editor.biEdit.Enabled Or editor.biRemove.Enabled Or find.Enabled)
        Finally
            editor.Close()
        End Try
        editor = OpenEditor()
        find = Member(Of TextBox)(editor, "tbxFind")
        Try
            ' Rows exist but none is selected: the list-wide actions are on and the row actions
            ' off.
            Assert.True(editor.biVerify.Enabled And find.Enabled)
            Assert.False(editor.biEdit.Enabled Or editor.biRemove.Enabled Or editor.biEnableDisable.Enabled Or editor.biOpenHost.Enabled)
            ' An enabled row with its own address can be blocked and disabled.
            Pick(editor, "intranet.example.net")
            Assert.True(editor.biEdit.Enabled And editor.biRemove.Enabled And editor.biBlock.Enabled And editor.biVerifySelected.Enabled)
            Assert.Equal(Text(editor, "strDisableText"), editor.biEnableDisable.Text)
            ' Rows already on 0.0.0.0 or 127.0.0.1, and disabled rows, cannot be blocked.
            For Each host As String In {"ads.example.com", "localhost", "old.example.org"}
                Pick(editor, host)
                Assert.False(editor.biBlock.Enabled, host)
            Next
            Assert.Equal(Text(editor, "strEnableText"), editor.biEnableDisable.Text)
        Finally
            editor.Close()
        End Try
    End Sub

    <Fact>
    Public Sub AddPermittedResolvesTheHostAndAddsItsTwin()
        Dim editor As frmHostEditor = OpenEditor()
        Dim oldPath As String = FakeNslookup()
        Try
            editor.biAddPermitted.RaiseClick()
            ' A new row opens for editing with the strClickToAdd caption as its text.
            Assert.Equal(strClickToAdd, AllControls(editor.atHostEditor).OfType(Of TextBox).Single().Text)
            TypeInCell(editor, "example.com")
            ' The www. twin opens for editing next, and each row gets its own address.
            Assert.Equal("www.example.com", Nodes(editor).Last().Text)
            TypeInCell(editor, "www.example.com")
            ' The addresses arrive later from the fake lookup, so the test waits for both rows.
            Assert.True(WaitUntil(Function() Row(editor, "example.com").Cells(1).Text = "203.0.113.10" AndAlso Row(editor, "www.example.com").Cells(1).Text = "203.0.113.20"))
            ' A www. name brings its bare twin; no more rows follow.
            editor.biAddPermitted.RaiseClick()
            TypeInCell(editor, "www.sample.org")
            TypeInCell(editor, "sample.org")
            Assert.EndsWith(",www.sample.org,sample.org", Hosts(editor))
            ' A row left with its caption, which is no domain, or given a host already listed is dropped;
            ' the second also says why.
            editor.biAddPermitted.RaiseClick()
            TypeInCell(editor, strClickToAdd)
            editor.biAddPermitted.RaiseClick()
            ' ADS.example.com matches the loaded ads.example.com despite the case, so it counts as
            ' a host already listed.
            TypeInCell(editor, "ADS.example.com")
            Assert.Equal(Text(editor, "strSameHostExistsMsg"), Toast(editor))
            ' Both dropped rows leave the count at 8: the four loaded rows plus two added pairs.
            Assert.Equal(8, editor.atHostEditor.Nodes.Count)
            ' A dropped row ends the adding: a host edited afterwards brings no twin.
            Pick(editor, "intranet.example.net")
            editor.biEditHost.RaiseClick()
            ' Renaming intranet.example.net adds no row, so the count stays 8.
            TypeInCell(editor, "intra.example.net")
            Assert.Equal(8, editor.atHostEditor.Nodes.Count)
            ' The wait keeps the fake lookup first on PATH while lookups started above may still
            ' be running.
            Pump(1000)
        Finally
            Environment.SetEnvironmentVariable("PATH", oldPath)
            editor.Close()
        End Try
    End Sub

    <Fact>
    Public Sub AddBlockedAddsHostAndTwinOnTheBlockAddress()
        Dim editor As frmHostEditor = OpenEditor()
        Try
            ' Blocked hosts need no lookup, so no fake nslookup is set up here.
            editor.biAddBlocked.RaiseClick()
            TypeInCell(editor, "www.tracker.example.com")
            TypeInCell(editor, "tracker.example.com")
            Assert.Equal("0.0.0.0 0.0.0.0", Row(editor, "www.tracker.example.com").Cells(1).Text & " " & Row(editor, "tracker.example.com").Cells(1).Text)
            ' Six rows: the four loaded plus the added pair.
            Assert.Equal(6, editor.atHostEditor.Nodes.Count)
        Finally
            editor.Close()
        End Try
    End Sub

    <Fact>
    Public Sub EditHostAndCommentFromMenuAndDoubleClick()
        Dim editor As frmHostEditor = OpenEditor()
        Dim tree As AdvTree = editor.atHostEditor
        Try
            Pick(editor, "ads.example.com")
            ' Edit Host opens the selected row's host cell, and Edit Comments then opens the
            ' comment cell of the same row.
            editor.biEditHost.RaiseClick()
            TypeInCell(editor, "ads2.example.com")
            editor.biEditComments.RaiseClick()
            TypeInCell(editor, "tracker")
            ' The edited row stays at index 1, where ads.example.com was loaded, and keeps its
            ' address.
            Dim node As Node = tree.Nodes(1)
            Assert.Equal("ads2.example.com|0.0.0.0|tracker", $"{node.Text}|{node.Cells(1).Text}|{node.Cells(2).Text}")
            ' A double-click opens the cell under the mouse: host and comment, not the address.
            Dim typed As String() = {"ads3.example.com", Nothing, "by click"}
            For cell As Integer = 0 To 2
                Dim bounds As Rectangle = node.Cells(cell).Bounds
                CallMember(tree, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, bounds.X + 5, bounds.Y + 5, 0))
                ' An in-place TextBox appears exactly for the host and comment cells.
                Assert.Equal(typed(cell) IsNot Nothing, AllControls(tree).OfType(Of TextBox).Any())
                If typed(cell) IsNot Nothing Then TypeInCell(editor, typed(cell))
            Next
            Assert.Equal("ads3.example.com|0.0.0.0|by click", $"{node.Text}|{node.Cells(1).Text}|{node.Cells(2).Text}")
        Finally
            editor.Close()
        End Try
    End Sub

    <Fact>
    Public Sub EnableDisableByButtonAndTick()
        Dim editor As frmHostEditor = OpenEditor()
        Try
            Dim node As Node = Row(editor, "localhost")
            editor.atHostEditor.SelectedNode = node
            ' Disabling unticks the row, grays it and switches the button to its enable text.
            ' Enabling ticks it again and clears the style back to Nothing.
            editor.biEnableDisable.RaiseClick()
            Assert.False(node.Checked)
            Assert.Equal(Color.Gray, node.Style.TextColor)
            Assert.Equal(Text(editor, "strEnableText"), editor.biEnableDisable.Text)
            editor.biEnableDisable.RaiseClick()
            Assert.True(node.Checked)
            Assert.Null(node.Style)
            Dim old As Node = Row(editor, "old.example.org")
            ' Ticking or unticking a row by hand has the same effect as the button, in both
            ' directions.
            old.Checked = True
            Assert.Null(old.Style)
            old.Checked = False
            Assert.Equal(Color.Gray, old.Style.TextColor)
        Finally
            editor.Close()
        End Try
    End Sub

    <Fact>
    Public Sub RemoveAndBlockChangeTheSelectedRow()
        Dim editor As frmHostEditor = OpenEditor()
        Try
            Dim node As Node = Row(editor, "intranet.example.net")
            editor.atHostEditor.SelectedNode = node
            editor.biBlock.RaiseClick()
            ' The new address is not in place as soon as the click returns, so the test waits for
            ' it.
            Assert.True(WaitUntil(Function() node.Cells(1).Text = "0.0.0.0"))
            Pick(editor, "localhost")
            editor.biRemove.RaiseClick()
            Assert.Equal("ads.example.com,old.example.org,intranet.example.net", Hosts(editor))
            ' Once the selected row is removed nothing is selected, so Remove turns off.
            Assert.False(editor.biRemove.Enabled)
        Finally
            editor.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ResolvePutsTheAddressFromDnsInTheRow()
        Dim editor As frmHostEditor = OpenEditor({"198.51.100.7 intranet.example.net", "198.51.100.8 nothere.example.net"})
        Dim oldPath As String = FakeNslookup()
        Try
            ' The DNS server's own address in nslookup's output is no answer: a name it does not know
            ' gets an empty address.
            For Each node As Node In editor.atHostEditor.Nodes
                editor.atHostEditor.SelectedNode = node
                ' Each row is selected and resolved in turn, both lookups running against the fake
                ' script.
                editor.biResolve.RaiseClick()
            Next
            Assert.True(WaitUntil(Function() String.Join(",", Nodes(editor).Select(Function(n) n.Cells(1).Text)) = "203.0.113.10,"))
            ' The wait keeps the fake script on PATH while a lookup may still be running.
            Pump(1000)
        Finally
            Environment.SetEnvironmentVariable("PATH", oldPath)
            editor.Close()
        End Try
    End Sub

    <Fact>
    Public Sub VerifyPingsTheAddressOfSelectedOrAllRows()
        ' Mono's Ping refuses 0.0.0.0, so that row gets no answer; the disabled row is pinged too.
        Dim editor As frmHostEditor = OpenEditor({"127.0.0.1 localhost", "0.0.0.0 ads.example.com", "#127.0.0.1 off.example.com"})
        Try
            Pick(editor, "localhost")
            ' Only the selected localhost row is pinged; the other status cells stay empty.
            editor.biVerifySelected.RaiseClick()
            Dim accessible As String = Text(editor, "strAccessibleStatus"), unknown As String = Text(editor, "strUnknownStatus")
            Assert.Equal({accessible, "", ""}, Nodes(editor).Select(Function(n) n.Cells(3).Text))
            editor.biVerifyAll.RaiseClick()
            Assert.Equal({accessible, unknown, accessible}, Nodes(editor).Select(Function(n) n.Cells(3).Text))
        Finally
            editor.Close()
        End Try
    End Sub

    <Fact>
    Public Sub FindShowsOnlyMatchingRowsAndCountsThem()
        Dim editor As frmHostEditor = OpenEditor()
        Dim find As TextBoxX = Member(Of TextBoxX)(editor, "tbxFind")
        Try
            ' Matching ignores case. EXAMPLE.o fits only old.example.org, since the other hosts
            ' continue with example.c or example.n or lack example altogether.
            find.Text = "EXAMPLE.o"
            ' The count on the find box's button comes after the typing pause, hence the wait.
            Assert.True(WaitUntil(Function() find.ButtonCustom.Text = "1"))
            Assert.Equal({"old.example.org"}, Nodes(editor).Where(Function(n) n.Visible).Select(Function(n) n.Text))
            ' retired appears only in old.example.org's comment, so the comment column is searched
            ' too.
            find.Text = "retired"
            Assert.True(WaitUntil(Function() Row(editor, "old.example.org").Visible AndAlso Not Row(editor, "localhost").Visible))
            find.Text = ""
            ' An empty search shows every row and resets the count to 0.
            Assert.True(WaitUntil(Function() find.ButtonCustom.Text = "0" AndAlso Nodes(editor).All(Function(n) n.Visible)))
        Finally
            editor.Close()
        End Try
    End Sub

    <Fact>
    Public Sub RightClickMenuOffersTheRowActions()
        Dim editor As frmHostEditor = OpenEditor()
        Dim tree As AdvTree = editor.atHostEditor
        Try
            ' The click lands on the address cell of the ads row, 5 pixels inside its bounds.
            Dim bounds As Rectangle = Row(editor, "ads.example.com").Cells(1).Bounds
            Dim click As New MouseEventArgs(MouseButtons.Right, 1, bounds.X + 5, bounds.Y + 5, 0)
            ' Down and up are sent directly, and the menu is then looked for with a wait, since it
            ' may show after the calls return.
            CallMember(tree, "OnMouseDown", click)
            CallMember(tree, "OnMouseUp", click)
            Dim menu As ContextMenuStrip = Nothing
            Assert.True(WaitUntil(Function()
                                      ' ToolStripManager keeps its tool strips in a private list
                                      ' of weak references; the first live, visible
                                      ' ContextMenuStrip there is the open menu.
                                      menu = Member(Of List(Of WeakReference))(GetType(ToolStripManager), "toolstrips").Select(Function(w) TryCast(w.Target, ContextMenuStrip)).
                                          FirstOrDefault(Function(m) m IsNot Nothing AndAlso m.Visible)
                                      Return menu IsNot Nothing
                                  End Function))
            Dim entries As List(Of ToolStripMenuItem) = menu.Items.Cast(Of ToolStripMenuItem).ToList()
            ' The menu mirrors four toolbar items by text, in this order, and the Verify and Edit
            ' entries each hold two sub-entries.
            Assert.Equal({editor.biOpenHost.Text, editor.biVerify.Text, editor.biEdit.Text, editor.biRemove.Text}, entries.Select(Function(m) m.Text))
            Assert.Equal({2, 2}, {entries(1).DropDownItems.Count, entries(2).DropDownItems.Count})
            ' Remove from the menu acts on the row under the right click.
            entries(3).PerformClick()
            Assert.Null(Row(editor, "ads.example.com"))
            menu.Close()
        Finally
            editor.Close()
        End Try
    End Sub

    <Fact>
    Public Sub SaveKeepsUntouchedLinesAndRewritesChangedOnes()
        Dim editor As frmHostEditor = OpenEditor()
        Try
            Pick(editor, "ads.example.com")
            ' Removing ads.example.com drops its line, ticking old.example.org enables it, and
            ' blocking intranet.example.net moves it to 0.0.0.0.
            editor.biRemove.RaiseClick()
            Row(editor, "old.example.org").Checked = True
            Pick(editor, "intranet.example.net")
            editor.biBlock.RaiseClick()
            editor.biAddBlocked.RaiseClick()
            TypeInCell(editor, "tracker.example.com")
            TypeInCell(editor, "www.tracker.example.com")
            Pump(1000) ' until the new address has stopped flashing
            editor.biSave.RaiseClick()
            Assert.Equal(Text(editor, "strHostsListSavedMsg"), Toast(editor))
            ' Untouched lines, including the wide-spaced localhost, are kept verbatim.
            ' old.example.org is rewritten without its leading # and with its comment as #retired,
            ' and the two added hosts are appended in the order typed.
            Dim expected As New List(Of String) From {"# hosts sample", "#", "127.0.0.1   localhost", "", "127.0.0.1 old.example.org #retired", "# plain comment line",
                "0.0.0.0 intranet.example.net", "0.0.0.0 tracker.example.com", "0.0.0.0 www.tracker.example.com"}
            Assert.Equal(expected, File.ReadAllLines(hostsFile))
            ' Ctrl+S saves again, on the lines of the file as last saved.
            Pick(editor, "tracker.example.com")
            ' The second round disables tracker.example.com and removes localhost.
            editor.biEnableDisable.RaiseClick()
            Pick(editor, "localhost")
            editor.biRemove.RaiseClick()
            ' Ctrl+S reaches the form through OnKeyDown.
            CallMember(editor, "OnKeyDown", New KeyEventArgs(Keys.Control Or Keys.S))
            ' RemoveAt(2) drops the localhost line, which puts the tracker line at index 6, now
            ' written with a leading #.
            expected.RemoveAt(2)
            expected(6) = "#0.0.0.0 tracker.example.com"
            Assert.Equal(expected, File.ReadAllLines(hostsFile))
        Finally
            editor.Close()
        End Try
    End Sub

    <Fact>
    Public Sub SaveThatCannotWriteSaysSo()
        Dim editor As frmHostEditor = OpenEditor()
        Dim messages As New List(Of String)
        Try
            ' Pointing hostsFile at the directory OpenEditor created makes the save fail, since a
            ' directory cannot be written as a file.
            hostsFile = folder
            Using AnswerMessageBoxes("OK", messages)
                editor.biSave.RaiseClick()
            End Using
            ' Exactly one message is shown, and it is the failure text.
            Assert.Equal({Text(editor, "strOperationFailedMsg")}, messages)
        Finally
            editor.Close()
        End Try
    End Sub

    <Fact>
    Public Sub AHostsFileThatCouldNotBeReadIsNotSavedOver()
        Dim editor As frmHostEditor = OpenEditor()
        Dim messages As New List(Of String)
        Try
            Using AnswerMessageBoxes("OK", messages)
                ' The file is held open without sharing while LoadHosts runs again, and the
                ' assertions expect that read to fail.
                Using New FileStream(hostsFile, FileMode.Open, FileAccess.Read, FileShare.None)
                    CallMember(editor, "LoadHosts")
                End Using
                ' The failed load produces one message starting with the failure text.
                Assert.Single(messages)
                Assert.StartsWith(Text(editor, "strOperationFailedMsg"), messages(0))
                ' Saving after the failed load shows a second message and leaves the file as the
                ' sample lines, so the earlier rows are not written back.
                editor.biSave.RaiseClick()
            End Using
            Assert.Equal(2, messages.Count)
            Assert.Equal(SampleLines, File.ReadAllLines(hostsFile))
        Finally
            editor.Close()
        End Try
    End Sub

    <Fact>
    Public Sub BackupWritesDatedCopiesAndRestoreReloadsOne()
        Dim editor As frmHostEditor = OpenEditor()
        ' restoreFrom is filled in just before Restore, so the same answerer can type it into the
        ' open-file dialog.
        Dim target As String = Path.Combine(folder, "sub"), restoreFrom As String = Nothing
        Directory.CreateDirectory(target)
        ' Mono's dialogs are answered through their own controls: the folders opened one by one in the
        ' folder tree down to "sub" and that one chosen, a file name typed in the box. A dialog object
        ' shows the same form each time, so each click gets its own answerer.
        Dim answer As Func(Of Form, Boolean) =
            Function(dialog)
                Dim browser As FolderBrowserDialog = editor.FolderBrowserDialog1, opener As OpenFileDialog = editor.OpenFileDialog1
                ' The folder dialog's form is compared by identity to tell it apart from the
                ' open-file dialog.
                If dialog Is Member(Of Form)(browser, "form") Then
                    ' From My Computer the walk goes to the node whose RealPath is /, then down
                    ' one name per path part, expanding each node before its children are
                    ' searched.
                    Dim node As TreeNode = Member(Of TreeView)(browser, "folderBrowserTreeView").Nodes(0).Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = "My Computer")
                    node.Expand()
                    node = node.Nodes.Cast(Of TreeNode).Single(Function(n) Member(Of String)(n, "RealPath") = "/")
                    For Each part As String In target.Split("/"c).Where(Function(p) p <> "")
                        node.Expand()
                        node = node.Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = part)
                    Next
                    node.TreeView.SelectedNode = node
                    Member(Of Button)(browser, "okButton").PerformClick()
                Else
                    Member(Of ComboBox)(opener, "fileNameComboBox").Text = restoreFrom
                    Member(Of Button)(opener, "openSaveButton").PerformClick()
                End If
                Return True
            End Function
        Try
            ' Two backups on the same day: the first takes the day-only name, and the second finds
            ' it taken and adds the time.
            For i As Integer = 1 To 2
                Using AnswerDialogs(answer)
                    editor.biBackup.RaiseClick()
                End Using
            Next
            ' Sorting by length puts the day-only name first, since it is six time digits shorter.
            Dim names As String() = Directory.GetFiles(target).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f.Length).ToArray()
            Dim day As String = Format(Now, "yyyyMMdd")
            Assert.Equal($"Hosts.{day}.bak", names(0))
            Assert.Matches($"^Hosts\.{day}\d{{6}}\.bak$", names(1))
            ' The backup holds the hosts file as it was loaded.
            Assert.Equal(SampleLines, File.ReadAllLines(Path.Combine(target, names(1))))
            ' BackupHostsDir remembers the chosen folder.
            Assert.Equal(target, BackupHostsDir)
            Assert.Equal(Text(editor, "strBackupCompletedMsg"), Toast(editor))
            ' The list is changed and saved, then the backup brings the file and the rows back.
            Pick(editor, "localhost")
            editor.biRemove.RaiseClick()
            editor.biSave.RaiseClick()
            ' Restoring the first backup brings back the original file and reloads the rows, the
            ' removed localhost included.
            restoreFrom = Path.Combine(target, names(0))
            Using AnswerDialogs(answer)
                editor.biRestore.RaiseClick()
            End Using
            Assert.Equal(SampleLines, File.ReadAllLines(hostsFile))
            Assert.Equal("localhost,ads.example.com,old.example.org,intranet.example.net", Hosts(editor))
            Assert.Equal(Text(editor, "strBackupRestoredMsg"), Toast(editor))
        Finally
            editor.Close()
        End Try
    End Sub

    <Fact>
    Public Sub BackupNameCountsUpWhenTheTimedNameIsTaken()
        ' This local folder shadows the class field, and no hosts file or shown editor is
        ' involved.
        Dim folder As String = NewTempFolder()
        ' The editor is built but never shown; only its backup-name method is called, by name.
        Dim editor As New frmHostEditor(), start As Date = Now
        ' Stamps for the start second and the two after it cover a call landing up to two seconds
        ' later. For each second both the dotted name and the _2 name are taken, as is the
        ' day-only name, so the method must go on to _3.
        Dim stamps As List(Of String) = Enumerable.Range(0, 3).Select(Function(i) Format(start.AddSeconds(i), "yyyyMMddHHmmss")).ToList()
        For Each name As String In stamps.SelectMany(Function(s) {$"Hosts.{s}.bak", $"Hosts_{s}_2.bak"}).Concat({$"Hosts.{Format(Now, "yyyyMMdd")}.bak"})
            File.WriteAllText(Path.Combine(folder, name), "")
        Next
        Dim backup As String = CStr(CallMember(editor, "GetUniqueBackupFilePath", folder))
        ' The result must be the _3 name of one of the three seconds.
        Assert.Contains(Path.GetFileName(backup), stamps.Select(Function(s) $"Hosts_{s}_3.bak"))
    End Sub

    <Theory>
    <InlineData("#      102.54.94.97     rhino.acme.com          # source server", "rhino.acme.com|102.54.94.97|source server|False")>
    <InlineData("::1" & vbTab & "localhost", "localhost|::1||True")>
    <InlineData("127.0.0.1 a.example.com b.example.com # two names", "a.example.com|127.0.0.1|two names|True")>
    <InlineData("# Copyright (c) 1993-2009 Microsoft Corp.", Nothing)>
    <InlineData("localhost 127.0.0.1", Nothing)>
    Public Sub EntryLinesBecomeRowsOfHostAddressCommentAndState(line As String, expected As String)
        ' A commented-out entry with wide spacing becomes a disabled row, and the tab-separated
        ' ::1 line an enabled row. With two names only the first becomes a row, while a plain
        ' comment or a name before the address gives none.
        hostsFile = Path.Combine(NewTempFolder(), "hosts")
        File.WriteAllLines(hostsFile, {line})
        Dim editor As New frmHostEditor()
        ' ReadHostsFile fills the tree without the form being shown.
        editor.ReadHostsFile()
        Dim rows = Nodes(editor).Select(Function(n) $"{n.Text}|{n.Cells(1).Text}|{n.Cells(2).Text}|{n.Checked}")
        ' A Nothing expectation means no row at all.
        Assert.Equal(If(expected Is Nothing, {}, {expected}), rows)
    End Sub

    <Fact>
    Public Sub OpenHandsHttpAndTheHostToTheSystem()
        Dim editor As frmHostEditor = OpenEditor()
        Dim oldFolder As String = Environment.CurrentDirectory
        ' Mono's shell execute starts a program of the given name relative to the current folder when
        ' there is one (it opens no URL here): this script stands in for the browser and writes down
        ' the name it was started by.
        Dim opened As String = Path.Combine(folder, "opened")
        Directory.CreateDirectory(Path.Combine(folder, "http:"))
        Dim browser As String = Path.Combine(folder, "http:", "intranet.example.net")
        File.WriteAllText(browser, $"#!/bin/sh{vbLf}echo ""$0"" > ""{opened}""{vbLf}")
        MakeExecutable(browser)
        Try
            ' The current folder is switched so the relative name finds the script, and Finally
            ' restores it.
            Environment.CurrentDirectory = folder
            Pick(editor, "intranet.example.net")
            editor.biOpenHost.RaiseClick()
            Assert.True(WaitUntil(Function() File.Exists(opened) AndAlso File.ReadAllText(opened) <> ""))
            Assert.Equal(folder & "/http://intranet.example.net", File.ReadAllText(opened).Trim())
        Finally
            Environment.CurrentDirectory = oldFolder
            editor.Close()
        End Try
    End Sub

    <Fact>
    Public Sub HostsFileDialogSavesTheEditedTextAndTheListFollows()
        Dim editor As frmHostEditor = OpenEditor()
        Dim shown As String = Nothing
        Try
            Using AnswerDialogs(Function(dialog)
                                    Dim fileDialog As frmHostEditorFile = TryCast(dialog, frmHostEditorFile)
                                    If fileDialog Is Nothing Then Return False
                                    ' The text the dialog shows is captured before the edit.
                                    shown = fileDialog.txtHosts.Text
                                    ' The ads host is renamed and a new entry is appended with a
                                    ' Unix newline before Save is pressed.
                                    fileDialog.txtHosts.Text = shown.Replace("ads.example.com", "ads.example.net") & "127.0.0.1 added.example.com" & vbLf
                                    fileDialog.btnXSave.PerformClick()
                                    Return True
                                End Function)
                Pick(editor, "localhost")
                editor.biHostsFile.RaiseClick()
            End Using
            ' The dialog shows the file's lines joined by the platform newline, with one after the
            ' last line.
            Assert.Equal(String.Join(Environment.NewLine, SampleLines) & Environment.NewLine, shown)
            ' The list reloads from the saved text: the rename shows in place and the new host
            ' comes last.
            Assert.Equal("localhost,ads.example.net,old.example.org,intranet.example.net,added.example.com", Hosts(editor))
            ' The new rows have no selection yet.
            Assert.True(editor.biVerify.Enabled And Member(Of TextBox)(editor, "tbxFind").Enabled And Not editor.biRemove.Enabled)
            ' Saving from the list works on the lines of the file as the dialog left it.
            Pick(editor, "ads.example.net")
            editor.biRemove.RaiseClick()
            editor.biSave.RaiseClick()
            ' The collection initializer appends the added line after the copied sample lines.
            ' RemoveAt(3) then drops the ads line, which sits where ads.example.com was.
            Dim expected As New List(Of String)(SampleLines) From {"127.0.0.1 added.example.com"}
            expected.RemoveAt(3)
            Assert.Equal(expected, File.ReadAllLines(hostsFile))
        Finally
            editor.Close()
        End Try
    End Sub
End Class
