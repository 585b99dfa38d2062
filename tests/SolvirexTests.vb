Imports System.Data
Imports System.Xml.Linq
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports SOLVIREX

''' <summary>
''' The SOLVIREX classes that other programs of the suite call: size texts, list and tree sorters, the
''' tree cell editor, list search, XML settings files, the command runners and the PowerShell dialog.
''' </summary>
Public Class SolvirexTests

    ' ---- FormatUnit ----

    <Fact>
    Public Sub FormatUnitWritesSizesAndSpeeds()
        ' 1610612736 is 1.5 × 1024³, so "1.5 GB"; 1023 stays below 1024 and is written in Byte
        ' with one decimal; 2048 << 50 is 2048 PB, since PB is the largest unit the number may
        ' pass 1024; a negative size gives "N/A".
        Assert.Equal("1.5 GB", FormatUnit.ConvertBytesToNumberAndUnitSize(1610612736))
        Assert.Equal("1023.0 Byte", FormatUnit.ConvertBytesToNumberAndUnitSize(1023))
        Assert.Equal("2048.0 PB", FormatUnit.ConvertBytesToNumberAndUnitSize(2048L << 50))
        Assert.Equal("N/A", FormatUnit.ConvertBytesToNumberAndUnitSize(-1))
        ' Speeds drop a trailing ".0", so 1024 gives "1 KB/s" while 1536 gives "1.5 KB/s", and 500
        ' stays in B/s.
        Assert.Equal("1.5 KB/s", FormatUnit.ConvertBytesPerSecondToNumberAndUnitSpeed(1536))
        Assert.Equal("1 KB/s", FormatUnit.ConvertBytesPerSecondToNumberAndUnitSpeed(1024))
        Assert.Equal("500 B/s", FormatUnit.ConvertBytesPerSecondToNumberAndUnitSpeed(500))
    End Sub

    ''' <summary>
    ''' Parsing trims the text, ignores unit case, needs no space before the unit and reads "," as a
    ''' thousands separator; 2 TB is 2 × 1024⁴ = 2199023255552. A missing unit, a word for the
    ''' number or an unknown unit gives 0.
    ''' </summary>
    <Theory>
    <InlineData("3 KB", 3072L)>
    <InlineData(" 1.5mb ", 1572864L)>
    <InlineData("1,024 B", 1024L)>
    <InlineData("2 TB", 2199023255552L)>
    <InlineData("1024", 0L)>
    <InlineData("three KB", 0L)>
    <InlineData("2 XB", 0L)>
    Public Sub FormatUnitReadsSizeTexts(text As String, bytes As Long)
        Assert.Equal(bytes, FormatUnit.ConvertDifferentUnitToBytes(text))
    End Sub

    <Fact>
    Public Sub FormatUnitReadsBackASizeItWroteWithADecimalComma()
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' de-DE writes the decimal as a comma, so reading "1,5 GB" back must give 1.5 GB and not
        ' 15 GB.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Dim text As String = FormatUnit.ConvertBytesToNumberAndUnitSize(1610612736)
            Assert.Equal("1,5 GB", text)
            Assert.Equal(1610612736L, FormatUnit.ConvertDifferentUnitToBytes(text))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    <Fact>
    Public Sub FormatUnitThrowsOnASizeBeyondLong()
        ' 9000 × 1024⁵ is about 1.01 × 10¹⁹, past Long.MaxValue of about 9.22 × 10¹⁸, so the
        ' conversion throws instead of returning 0.
        Assert.Throws(Of OverflowException)(Function() FormatUnit.ConvertDifferentUnitToBytes("9000 PB"))
    End Sub

    ' ---- ListView sorters ----

    Private Shared Function NewListView(ParamArray rows As String()) As ListView
        Dim list As New ListView With {.View = View.Details, .Dock = DockStyle.Fill}
        list.Columns.Add("Name")
        ' ListView sorts only once it has a window.
        list.CreateControl()
        For Each row As String In rows
            ' Each row is split on "|": the first piece is the item text and the rest are
            ' sub-items, kept even past the single column header.
            list.Items.Add(New ListViewItem(row.Split("|"c)))
        Next
        Return list
    End Function

    Private Shared Function Texts(list As ListView, column As Integer) As String
        Return String.Join("|", list.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(column).Text))
    End Function

    Private Shared Function Reversed(texts As String) As String
        ' The descending order is the ascending one read backwards, which holds because no two
        ' test cells are equal.
        Return String.Join("|", texts.Split("|"c).Reverse())
    End Function

    ''' <summary>
    ''' Column 0 sorts as numbers, 9 before 10 before 100, not as text; with isDate True the dates
    ''' parse despite the "(Thu)" tail, while as text "2024-10-1" comes before "2024-2-15"; text
    ''' compare ignores case, so Apple precedes banana.
    ''' </summary>
    <Theory>
    <InlineData(0, False, "9|10|100")>
    <InlineData(1, True, "2023-12-31 23:59|2024-2-15 10:30 (Thu)|2024-10-1 9:00")>
    <InlineData(1, False, "2023-12-31 23:59|2024-10-1 9:00|2024-2-15 10:30 (Thu)")>
    <InlineData(2, False, "Apple|banana|cherry")>
    Public Sub ListViewItemSorterSortsNumbersDatesAndTextBothWays(column As Integer, isDate As Boolean, ascending As String)
        Dim list As ListView = NewListView("10|2024-2-15 10:30 (Thu)|banana", "9|2024-10-1 9:00|Apple", "100|2023-12-31 23:59|cherry")
        Assert.Equal(SortOrder.Ascending, ListViewItemSorter.SortColumn(list, column, SortOrder.Ascending, isDate))
        Assert.Equal(ascending, Texts(list, column))
        ' SortColumnInvertLastOrder flips the order it is given and returns the order it applied.
        Assert.Equal(SortOrder.Descending, ListViewItemSorter.SortColumnInvertLastOrder(list, column, SortOrder.Ascending, isDate))
        Assert.Equal(Reversed(ascending), Texts(list, column))
        Assert.Equal(SortOrder.Ascending, ListViewItemSorter.SortColumnInvertLastOrder(list, column, SortOrder.Descending, isDate))
        Assert.Equal(ascending, Texts(list, column))
    End Sub

    ''' <summary>
    ''' This sorter finds the kind of each column itself, sizes included by their units; its first
    ''' sort and an inversion of None both give Descending.
    ''' </summary>
    <Theory>
    <InlineData(0, "9|10|100")>
    <InlineData(1, "2023-12-31 23:59|2024-2-15 10:30|2024-10-1 9:00")>
    <InlineData(2, "Apple|banana|cherry")>
    <InlineData(3, "3 KB|2 MB|1.5 GB")>
    Public Sub ListViewSpecialColumnSorterSortsNumbersDatesTextAndSizesBothWays(column As Integer, ascending As String)
        Dim list As ListView = NewListView("10|2024-2-15 10:30|banana|2 MB", "9|2024-10-1 9:00|Apple|3 KB", "100|2023-12-31 23:59|cherry|1.5 GB")
        Assert.Equal(SortOrder.Descending, ListViewSpecialColumnSorter.SortDateSizeColumn(list, column))
        Assert.Equal(Reversed(ascending), Texts(list, column))
        Assert.Equal(SortOrder.Ascending, ListViewSpecialColumnSorter.SortDateSizeColumnInvertLastOrder(list, column, SortOrder.Descending))
        Assert.Equal(ascending, Texts(list, column))
        Assert.Equal(SortOrder.Descending, ListViewSpecialColumnSorter.SortDateSizeColumnInvertLastOrder(list, column, SortOrder.None))
        Assert.Equal(Reversed(ascending), Texts(list, column))
    End Sub

    ' ---- AdvTree sorters and cell editor ----

    Friend Shared Function NewTree(ParamArray rows As String()) As AdvTree
        ' Each row "name|value" becomes a node whose text is the name, with the value in the
        ' second cell; the fixed size gives the columns room for header clicks.
        Dim tree As New AdvTree With {.Size = New Size(400, 200)}
        tree.Columns.Add(New DevComponents.AdvTree.ColumnHeader With {.Text = "Name"})
        tree.Columns.Add(New DevComponents.AdvTree.ColumnHeader With {.Text = "Value"})
        For Each row As String In rows
            Dim cells As String() = row.Split("|"c)
            Dim node As New Node(cells(0))
            node.Cells.Add(New Cell(cells(1)))
            tree.Nodes.Add(node)
        Next
        Return tree
    End Function

    Friend Shared Function Names(tree As AdvTree) As String
        Return String.Join("|", tree.Nodes.Select(Function(n) n.Text))
    End Function

    Private Shared Sub ClickHeader(tree As AdvTree, column As Integer)
        ' The press lands 10 pixels into the wanted column: the widths of the earlier columns are
        ' summed, and y 5 falls in the header row.
        Dim x As Integer = tree.Columns.Take(column).Sum(Function(c) c.Width.Absolute) + 10
        CallMember(tree, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, x, 5, 0))
    End Sub

    <Fact>
    Public Sub AdvTreeDateColumnSorterSortsDatesWithBadCellsFirst()
        ' The "(3 days ago)" tail is ignored when reading a date; "n/a" cannot be read, so it
        ' sorts first when ascending and last when descending.
        Dim tree As AdvTree = NewTree("a|2018-8-22 10:00 (3 days ago)", "b|n/a", "c|2018-3-1 9:00", "d|2019-1-5 8:00")
        AdvTreeDateColumnSorter.SortDateColumn(tree, 1)
        ClickHeader(tree, 1)
        Assert.Equal("b|c|a|d", Names(tree))
        ClickHeader(tree, 1)
        Assert.Equal("d|a|c|b", Names(tree))
    End Sub

    <Fact>
    Public Sub AdvTreeSpecialColumnSorterSortsDatesWithBadCellsFirst()
        Dim tree As AdvTree = NewTree("a|2018-8-22 10:00 (3 days ago)", "b|", "c|2018-3-1 9:00", "d|not a date", "e|2019-1-5 8:00")
        ' True sorts at once, ascending; the empty cell and the non-date keep their order b then d
        ' at the low end in both directions.
        AdvTreeSpecialColumnSorter.SortDateSizeColumn(tree, 1, True)
        Assert.Equal("b|d|c|a|e", Names(tree))
        AdvTreeSpecialColumnSorter.SortDateSizeColumn(tree, 1, SortDirection:=eSortDirection.Descending)
        Assert.Equal("e|a|c|b|d", Names(tree))
        ' A column the tree does not have leaves it as it is.
        AdvTreeSpecialColumnSorter.SortDateSizeColumn(tree, 2, True)
        Assert.Equal("e|a|c|b|d", Names(tree))
    End Sub

    Private Shared Sub DoubleClick(tree As AdvTree, bounds As Rectangle)
        CallMember(tree, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, bounds.X + bounds.Width \ 2, bounds.Y + bounds.Height \ 2, 0))
    End Sub

    <Fact>
    Public Sub AdvTreeCellEditorSavesOnEnterAndDropsOnEscape()
        Dim tree As AdvTree = NewTree("a|old")
        tree.Columns.Add(New DevComponents.AdvTree.ColumnHeader With {.Text = "Other"})
        tree.Nodes(0).Cells.Add(New Cell("x"))
        Dim form As New Form With {.ClientSize = New Size(420, 220)}
        form.Controls.Add(tree)
        form.Show()
        Try
            Pump(200)
            ' The editor is bound to column 1 only, so the double-click on the column 2 cell below
            ' leaves its edit box hidden.
            Dim editor As New AdvTreeCellEditor(tree, 1)
            Dim changes As New List(Of String)
            ' Each change is logged as "node column: old > new", so the number of entries shows
            ' how many edits were committed.
            AddHandler editor.CellValueChanged, Sub(node, column, oldValue, newValue) changes.Add($"{node.Text} {column}: {oldValue} > {newValue}")
            Dim box As TextBoxX = Member(Of TextBoxX)(editor, "_editBox")
            Dim cell As Cell = tree.Nodes(0).Cells(1)

            DoubleClick(tree, tree.Nodes(0).Cells(2).Bounds)
            Assert.False(box.Visible)
            DoubleClick(tree, cell.Bounds)
            Assert.True(box.Visible)
            Assert.Equal("old", box.Text)
            ' The edit box opens over the cell, filled with the cell's text.
            Assert.True(cell.Bounds.Contains(box.Bounds.Location))
            box.Text = "new"
            ' Enter commits: the box hides, the cell takes the new text and one change is reported
            ' with both values.
            CallMember(box, "OnKeyDown", New KeyEventArgs(Keys.Enter))
            Pump(100)
            Assert.False(box.Visible)
            Assert.Equal("new", cell.Text)
            Assert.Equal({"a 1: old > new"}, changes)

            DoubleClick(tree, cell.Bounds)
            Assert.True(box.Visible)
            box.Text = "dropped"
            ' Escape drops the typed text: the cell keeps "new" and no second change is reported.
            CallMember(box, "OnKeyDown", New KeyEventArgs(Keys.Escape))
            Pump(100)
            Assert.False(box.Visible)
            Assert.Equal("new", cell.Text)
            Assert.Single(changes)
        Finally
            form.Close()
        End Try
    End Sub

    ' ---- SetListView ----

    Private Shared Sub SelectOnly(list As ListView, ParamArray texts As String())
        ' Selects exactly the items with a listed text and clears the selection of all others.
        For Each item As ListViewItem In list.Items
            item.Selected = texts.Contains(item.Text)
        Next
    End Sub

    ''' <summary>
    ''' Removing c selects d, which moves into its place; removing the last row e wraps the
    ''' selection to the first row a; removing a and b together selects d, the only row left.
    ''' </summary>
    <Fact>
    Public Sub DeleteListViewItemMoveToNextSelectsTheRowThatTakesItsPlace()
        Dim list As ListView = NewListView("a", "b", "c", "d", "e")
        Dim form As New Form()
        form.Controls.Add(list)
        form.Show()
        Try
            SelectOnly(list, "c")
            SetListView.DeleteListViewItemMoveToNext(list)
            Assert.Equal("a|b|d|e", Texts(list, 0))
            Assert.Equal("d", list.SelectedItems.Cast(Of ListViewItem).Single().Text)
            SelectOnly(list, "e")
            SetListView.DeleteListViewItemMoveToNext(list)
            Assert.Equal("a|b|d", Texts(list, 0))
            Assert.Equal("a", list.SelectedItems.Cast(Of ListViewItem).Single().Text)
            SelectOnly(list, "a", "b")
            SetListView.DeleteListViewItemMoveToNext(list)
            Assert.Equal("d", Texts(list, 0))
            Assert.Equal("d", list.SelectedItems.Cast(Of ListViewItem).Single().Text)
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub SearchItemsShowsTheMatchingRowsOfTheBackup()
        ' Rows apple, banana and cherry, with only cherry in the Fruit group, are copied by
        ' BackupSearch before any search.
        Dim list As ListView = NewListView("apple|red", "banana|yellow", "cherry|Red")
        Dim fruit As New ListViewGroup("Fruit")
        list.Groups.Add(fruit)
        list.Items(2).Group = fruit
        SetListView.BackupSearch(list)
        ' "RED" in column 1 matches red and Red, so matching ignores case; the rebuilt cherry row
        ' is put back in its group.
        Assert.Equal(2, SetListView.SearchItems(list, "RED", {1}))
        Assert.Equal("apple|cherry", Texts(list, 0))
        Assert.Same(fruit, list.Items(1).Group)
        ' A search that matches nothing empties the list and returns 0.
        Assert.Equal(0, SetListView.SearchItems(list, "red", {0}))
        Assert.Equal(0, list.Items.Count)

        SetListView.AddItemToSearchBackup(New ListViewItem({"date", "red"}))
        ' Removal matches on every column: the apple item with both texts is taken out, but the
        ' one-column banana item differs from banana|yellow and removes nothing.
        SetListView.RemoveItemFromSearchBackup(New ListViewItem({"apple", "red"}))
        SetListView.RemoveItemFromSearchBackup(New ListViewItem({"banana"}))
        ' "E" over both columns now finds banana by yellow, cherry, and the added date, giving 3.
        Assert.Equal(3, SetListView.SearchItems(list, "E", {0, 1}))
        Assert.Equal("banana|cherry|date", Texts(list, 0))

        ' Empty search text returns 0, with the backed-up rows listed and cherry still in its
        ' group.
        Assert.Equal(0, SetListView.SearchItems(list, "", {0}))
        Assert.Equal("banana|cherry|date", Texts(list, 0))
        Assert.Same(fruit, list.Items(1).Group)
    End Sub

    ' ---- MyClsAccessXML ----

    Private Shared Function Rows(table As DataTable) As String
        ' Values of a row are joined by "," and rows by ";", so an empty value leaves a trailing
        ' comma.
        Return String.Join(";", table.Rows.Cast(Of DataRow).Select(Function(r) String.Join(",", r.ItemArray)))
    End Function

    <Fact>
    Public Sub XMLReadGivesTheItemsOfASectionAsTable()
        Dim file As String = Path.Combine(NewTempFolder(), "settings.xml")
        IO.File.WriteAllText(file, "<Settings><Texts><item key='1' value='one' three='I'/><item key='2' value='two' three='II'/></Texts>" &
                                   "<Other><item key='x' value='y' three='z'/></Other><texts><item key='3' value='three'/><item key='4' value='four' three='IV'/></texts></Settings>")
        ' The section name is matched ignoring case, so "TEXTS" gathers items from both Texts and
        ' texts; XMLRead1 gives keys only, XMLRead2 key and value.
        Assert.Equal("1;2;3;4", Rows(MyClsAccessXML.XMLRead1(file, "TEXTS")))
        Assert.Equal("1,one;2,two;3,three;4,four", Rows(MyClsAccessXML.XMLRead2(file, "Texts")))
        ' An item without the third attribute ends the reading of its section.
        Assert.Equal("1,one,I;2,two,II", Rows(MyClsAccessXML.XMLRead3(file, "Texts")))

        ' A missing file gives an empty table that still has its key and value columns.
        Dim missing As DataTable = MyClsAccessXML.XMLRead2(Path.Combine(NewTempFolder(), "none.xml"), "Texts")
        Assert.Equal(0, missing.Rows.Count)
        Assert.Equal({"key", "value"}, missing.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))
    End Sub

    <Fact>
    Public Sub ReadNodeValueByXMLnsURLReadsANodeOfTheNamespace()
        Dim file As String = Path.Combine(NewTempFolder(), "feed.xml")
        IO.File.WriteAllText(file, "<feed xmlns='http://example.com/ns'><entry><version>2.1</version></entry></feed>")
        ' The node is looked up by namespace and local name; a wrong namespace or a missing file
        ' gives empty text.
        Assert.Equal("2.1", MyClsAccessXML.ReadNodeValueByXMLnsURL(file, "http://example.com/ns", "version"))
        Assert.Equal("", MyClsAccessXML.ReadNodeValueByXMLnsURL(file, "http://example.com/other", "version"))
        Assert.Equal("", MyClsAccessXML.ReadNodeValueByXMLnsURL(file & ".missing", "http://example.com/ns", "version"))
    End Sub

    <Fact>
    Public Sub XMLWriteReplacesTheSectionWithTheNewItems()
        Dim file As String = Path.Combine(NewTempFolder(), "settings.xml")
        IO.File.WriteAllText(file, "<Settings><Hosts><item key='old'/></Hosts><Version><item key='v' value='1'/></Version></Settings>")
        Dim table As New DataTable()
        table.Columns.Add("host")
        table.Columns.Add("ip")
        table.Columns.Add("note")
        table.Rows.Add("a.example", "1.2.3.4", "first")
        table.Rows.Add("b.example", "5.6.7.8", "")
        ' The old Hosts item is replaced, not kept; XMLWriteNode then finds the Version section
        ' from "version" and sets the value of item v to 2.
        MyClsAccessXML.XMLWriteDataTable(file, "Hosts", table)
        MyClsAccessXML.XMLWriteNode(file, "version", "v", "2")

        Assert.Equal("a.example;b.example", Rows(MyClsAccessXML.XMLRead1(file, "Hosts")))
        Assert.Equal("a.example,1.2.3.4,first;b.example,5.6.7.8,", Rows(MyClsAccessXML.XMLRead3(file, "Hosts")))
        Assert.Equal("v,2", Rows(MyClsAccessXML.XMLRead2(file, "Version")))
        Dim first As XElement = XDocument.Load(file).Root.Element("Hosts").Element("item")
        ' Attributes are named key, value and three by position, whatever the DataTable's columns
        ' are called; the empty note is written as an empty three.
        Assert.Equal({"key=a.example", "value=1.2.3.4", "three=first"}, first.Attributes().Select(Function(a) $"{a.Name}={a.Value}"))

        Dim pairs As New DataTable()
        pairs.Columns.Add("name")
        pairs.Columns.Add("text")
        pairs.Rows.Add("1", "one")
        ' Writing a section the file lacks creates it, and a two-column table becomes key and
        ' value.
        MyClsAccessXML.XMLWriteDataTable(file, "Texts", pairs)
        Assert.Equal("1,one", Rows(MyClsAccessXML.XMLRead2(file, "Texts")))
    End Sub

    <Fact>
    Public Sub ListViewToDataTableTakesEveryColumnAndTheCheckState()
        Dim list As ListView = NewListView("a.example|1.2.3.4|first", "b.example|5.6.7.8|")
        For Each title As String In {"IP", "Note"}
            list.Columns.Add(title)
        Next
        Dim table As DataTable = MyClsAccessXML.ListViewToDataTable(list)
        ' Columns are named key, value1 and value2 by position rather than after the headers.
        Assert.Equal({"key", "value1", "value2"}, table.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))
        Assert.Equal("a.example,1.2.3.4,first;b.example,5.6.7.8,", Rows(table))

        Dim checks As ListView = NewListView("on", "off")
        checks.CheckBoxes = True
        checks.Items(0).Checked = True
        ' With check boxes on, a single-column list gives each key with its Checked state as text.
        Assert.Equal("on,True;off,False", Rows(MyClsAccessXML.ListViewToDataTable(checks)))
    End Sub

    ' ---- SystemCommandRunner (through the stand-ins cmd.exe, dism.exe and pwsh.exe on PATH) ----

    <Fact>
    Public Sub RunCmdReturnsTheOutputOrTheErrorOfTheCommand()
        Dim ok As Boolean
        ' Exit 0 returns the standard output with ok True; a failing command returns its error
        ' text if it wrote any, else its output; with showWindow nothing is captured and "" comes
        ' back.
        Assert.Equal("hello" & vbLf, SystemCommandRunner.RunCmd("echo hello", ok))
        Assert.True(ok)
        Assert.Equal("oops" & vbLf, SystemCommandRunner.RunCmd("echo out; echo oops 1>&2; exit 3", ok))
        Assert.False(ok)
        Assert.Equal("out" & vbLf, SystemCommandRunner.RunCmd("echo out; exit 2", ok))
        Assert.False(ok)
        Assert.Equal("", SystemCommandRunner.RunCmd("exit 4", ok, showWindow:=True))
        Assert.False(ok)

        Dim marker As String = Path.Combine(NewTempFolder(), "done")
        ' Without waiting, RunCmd returns "" and True at once, before the 1-second sleep ends, so
        ' the marker only appears later.
        Assert.Equal("", SystemCommandRunner.RunCmd($"sleep 1; echo done > {marker}", ok, waitForExit:=False))
        Assert.True(ok)
        Assert.False(File.Exists(marker))
        Assert.True(WaitUntil(Function() File.Exists(marker)))

        ' Much error text while the output is still open does not stall the command.
        Dim noisy = Task.Run(Function() SystemCommandRunner.RunCmd("head -c 100000 /dev/zero | tr '\0' e >&2; echo out", Nothing))
        Assert.True(noisy.Wait(20000))
        Assert.Equal("out" & vbLf, noisy.Result)
    End Sub

    <Fact>
    Public Sub LaunchCMDRunsTheCommandLine()
        Dim file As String = Path.Combine(NewTempFolder(), "launched")
        ' The file is read straight after the call, so LaunchCMD with False has finished the
        ' command by the time it returns.
        SystemCommandRunner.LaunchCMD($"echo launched > {file}", False)
        Assert.Equal("launched" & vbLf, IO.File.ReadAllText(file))
    End Sub

    <Fact>
    Public Sub RunDismPassesTheArgumentsToDism()
        Dim ok As Boolean
        ' Trailing spaces are trimmed and /English is appended when English output is forced; the
        ' expected text echoes the arguments received.
        Assert.Equal("dism.exe stand-in: /Online /Get-Features /English" & vbLf, SystemCommandRunner.RunDism("/Online /Get-Features  ", runOk:=ok, forceEnglishOutput:=True))
        Assert.True(ok)
        Assert.Equal("dism.exe stand-in: /Online" & vbLf, SystemCommandRunner.RunDism("/Online"))
        ok = False
        ' With a window that closes itself nothing is captured, yet ok is set True.
        Assert.Equal("", SystemCommandRunner.RunDism("/Online", runOk:=ok, showWindow:=True, autoCloseWindow:=True))
        Assert.True(ok)
    End Sub

    <Fact>
    Public Sub RunPowerShellRunsCommandsArraysAndScripts()
        Dim ok As Boolean
        ' A string runs as a command, an array runs all its commands into one output, and a path
        ' to a .ps1 file runs as a script; forcing English makes Get-Culture report en-US.
        Assert.Equal("hi", SystemCommandRunner.RunPowerShell("Write-Output hi", runOk:=ok).Trim())
        Assert.True(ok)
        Assert.Equal({"a", "b"}, SystemCommandRunner.RunPowerShell({"Write-Output a", "Write-Output b"}, runOk:=ok).Split({vbLf, vbCr}, StringSplitOptions.RemoveEmptyEntries))
        Assert.True(ok)
        Dim script As String = Path.Combine(NewTempFolder(), "test.ps1")
        IO.File.WriteAllText(script, "Write-Output ""script $((Get-Culture).Name)""")
        Assert.Equal("script en-US", SystemCommandRunner.RunPowerShell(script, forceEnglishOutput:=True).Trim())

        ' Much error text while the output is still open does not stall the command.
        Dim noisy = Task.Run(Function() SystemCommandRunner.RunPowerShell("Write-Output done; [Console]::Error.Write('e' * 100000)"))
        ' The output "done" survives 100,000 characters on the error stream.
        Assert.True(noisy.Wait(30000))
        Assert.Equal("done", noisy.Result.Trim())
    End Sub

    <Fact>
    Public Sub RunPowerShellReportsFailures()
        Dim ok As Boolean = True
        ' A failure returns the error text, here containing "boom", with ok False.
        Assert.Contains("boom", SystemCommandRunner.RunPowerShell("Write-Error boom; exit 3", runOk:=ok))
        Assert.False(ok)
        ' A failure without error text gives no text, in English too.
        Assert.Equal("", SystemCommandRunner.RunPowerShell("Write-Output hi; exit 5", runOk:=ok))
        Assert.Equal("", SystemCommandRunner.RunPowerShell("Write-Output hi; exit 5", runOk:=ok, forceEnglishOutput:=True))
        Assert.False(ok)
        ok = True
        ' An empty array and an argument that is neither text nor an array both give "" with ok
        ' False.
        Assert.Equal("", SystemCommandRunner.RunPowerShell(New String() {}, runOk:=ok))
        Assert.False(ok)
        ok = True
        Assert.Equal("", SystemCommandRunner.RunPowerShell(42, runOk:=ok))
        Assert.False(ok)
        ok = True
        ' A 300 ms limit ends the 3-second sleep as a failure, whether output is captured or not.
        Assert.Equal("", SystemCommandRunner.RunPowerShell("Start-Sleep 3", runOk:=ok, captureOutput:=False, timeoutMs:=300))
        Assert.False(ok)
        ok = True
        Assert.Equal("", SystemCommandRunner.RunPowerShell("Start-Sleep 3", runOk:=ok, timeoutMs:=300))
        Assert.False(ok)
    End Sub

    <Fact>
    Public Sub CommandRunnersReportAProgramNotFound()
        Dim path As String = Environment.GetEnvironmentVariable("PATH")
        ' Cutting PATH to /usr/bin:/bin hides the cmd, dism and pwsh programs the tests use, so
        ' each runner must report a non-empty message with ok False; the Finally restores PATH for
        ' later tests.
        Environment.SetEnvironmentVariable("PATH", "/usr/bin:/bin")
        Try
            Dim ok As Boolean = True
            Assert.NotEqual("", SystemCommandRunner.RunCmd("echo hello", ok))
            Assert.False(ok)
            ok = True
            Assert.NotEqual("", SystemCommandRunner.RunDism("/Online", runOk:=ok))
            Assert.False(ok)
            ok = True
            Assert.NotEqual("", SystemCommandRunner.RunPowerShell("Write-Output hi", runOk:=ok))
            Assert.False(ok)
        Finally
            Environment.SetEnvironmentVariable("PATH", path)
        End Try
    End Sub

    ' ---- frmPowerShellOut ----

    <Fact>
    Public Sub PowerShellOutputDialogShowsTheTextDarkAndCloses()
        Dim dialog As New frmPowerShellOut()
        dialog.txtPSOut.Text = "PS> Get-Date" & vbCrLf & "Monday"
        Dim shownText As String = Nothing
        ' The callback ignores other forms; for this dialog it records the text if the box is
        ' visible, then clicks Close, which makes ShowDialog return Cancel.
        Using AnswerDialogs(Function(form)
                                If form IsNot dialog Then Return False
                                shownText = If(dialog.txtPSOut.Visible, dialog.txtPSOut.Text, Nothing)
                                Member(Of ButtonX)(dialog, "btnXClose").PerformClick()
                                Return True
                            End Function)
            Assert.Equal(DialogResult.Cancel, dialog.ShowDialog())
        End Using
        Assert.Equal("PS> Get-Date" & vbCrLf & "Monday", shownText)
        ' After closing, the text box keeps the RGB 1, 36, 86 background and the system Window
        ' colour as its text colour, and the dialog is hidden.
        Assert.Equal(Color.FromArgb(1, 36, 86).ToArgb(), dialog.txtPSOut.BackColor.ToArgb())
        Assert.Equal(SystemColors.Window.ToArgb(), dialog.txtPSOut.ForeColor.ToArgb())
        Assert.False(dialog.Visible)
        dialog.Dispose()
    End Sub
End Class
