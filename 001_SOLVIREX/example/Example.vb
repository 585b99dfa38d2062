Imports DevComponents.AdvTree
Imports SOLVIREX

''' <summary>
''' Calls the SOLVIREX library on a few files listed in items.txt (name|size|date a line), or on the
''' lines given on the command line, prints what each call gives back and ends by showing the
''' PowerShell output dialog.
''' </summary>
Module Example

    ''' <summary>
    ''' Joins the item texts in the list's current display order, so each line printed after a sort
    ''' shows the order that sort left.
    ''' </summary>
    Private Function Names(list As ListView) As String
        Return String.Join(", ", list.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
    End Function

    Sub Main(args As String())
        Dim inputFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "items.txt")
        ' Arguments given on the command line replace the file's lines. Lines that are empty or
        ' only spaces are dropped before splitting.
        Dim lines As String() = If(args.Length > 0, args, File.ReadAllLines(inputFile)).Where(Function(l) l.Trim() <> "").ToArray()
        ' Column 0 is the name, 1 the size text and 2 the date text; r(1) and r(2) are read below.
        Dim rows As String()() = lines.Select(Function(l) l.Split("|"c)).ToArray()

        ' ---- FormatUnit: the size texts added up, then written back as a size and a speed ----
        Dim total As Long = rows.Sum(Function(r) FormatUnit.ConvertDifferentUnitToBytes(r(1)))
        Console.WriteLine($"ConvertDifferentUnitToBytes, summed: {total} bytes")
        Console.WriteLine($"ConvertBytesToNumberAndUnitSize: {FormatUnit.ConvertBytesToNumberAndUnitSize(total)}")
        ' The speed is the rate if the whole total moved in 60 seconds. For example, 6000 bytes
        ' gives 100 bytes per second; "/" yields a Double.
        Console.WriteLine($"ConvertBytesPerSecondToNumberAndUnitSpeed (all in a minute): {FormatUnit.ConvertBytesPerSecondToNumberAndUnitSpeed(total / 60)}")

        ' ---- ListView sorters ----
        Dim list As New ListView With {.View = View.Details, .Size = New Size(400, 200)}
        list.Columns.Add("Name")
        list.Columns.Add("Size")
        list.Columns.Add("Date")
        ' A ListView sorts only once it has a window.
        list.CreateControl()
        For Each r As String() In rows
            list.Items.Add(New ListViewItem(r))
        Next
        ' The returned order is kept and handed to the InvertLastOrder calls below as the previous
        ' order.
        Dim order As SortOrder = ListViewItemSorter.SortColumn(list, 0, SortOrder.Ascending)
        Console.WriteLine($"SortColumn by name: {order}: {Names(list)}")
        ' Column 2 holds the date texts, hence IsDateColumn.
        order = ListViewItemSorter.SortColumnInvertLastOrder(list, 2, order, IsDateColumn:=True)
        Console.WriteLine($"SortColumnInvertLastOrder by date: {order}: {Names(list)}")
        ' Column 1 holds size texts such as "12 KB".
        order = ListViewSpecialColumnSorter.SortDateSizeColumn(list, 1)
        Console.WriteLine($"SortDateSizeColumn by size: {order}: {Names(list)}")
        order = ListViewSpecialColumnSorter.SortDateSizeColumnInvertLastOrder(list, 1, order)
        Console.WriteLine($"SortDateSizeColumnInvertLastOrder by size: {order}: {Names(list)}")

        ' ---- SetListView: delete a row, add one, and search the backup ----
        list.ListViewItemSorter = Nothing
        ' The backup is taken first. Each later change to the list is followed by the matching
        ' backup call, RemoveItemFromSearchBackup or AddItemToSearchBackup.
        SetListView.BackupSearch(list)
        Dim removed As ListViewItem = list.Items(0)
        ' The first row is selected so that DeleteListViewItemMoveToNext has a selected row to
        ' remove; the reference stays in removed for the backup call.
        removed.Selected = True
        SetListView.DeleteListViewItemMoveToNext(list)
        SetListView.RemoveItemFromSearchBackup(removed)
        Console.WriteLine($"DeleteListViewItemMoveToNext: removed {removed.Text}, selected now: {String.Join(", ", list.SelectedItems.Cast(Of ListViewItem).Select(Function(i) i.Text))}")
        ' The new row follows the same name, size, date layout as the file's lines.
        Dim added As New ListViewItem({"example.log", "12 KB", Now.ToString("yyyy-M-d HH:mm")})
        list.Items.Add(added)
        SetListView.AddItemToSearchBackup(added)
        Dim word As String = "ex"
        ' The column list {0} limits the search to the names; Names then shows what the list holds
        ' after the search.
        Dim found As Integer = SetListView.SearchItems(list, word, {0})
        Console.WriteLine($"SearchItems for ""{word}"" in the names: {found} found: {Names(list)}")

        ' ---- MyClsAccessXML: write the search result into a small settings file and read it back ----
        Dim xmlFile As String = Path.Combine(Path.GetTempPath(), $"solvirex-example-{Process.GetCurrentProcess().Id}", "settings.xml")
        ' A folder named after the process id, seeded with an empty Settings root, gives
        ' XMLWriteNode a document to write into.
        Directory.CreateDirectory(Path.GetDirectoryName(xmlFile))
        File.WriteAllText(xmlFile, "<Settings />")
        ' The search word is written as the key and the count as the value; XMLRead2 returns them
        ' as rows with key and value columns.
        MyClsAccessXML.XMLWriteNode(xmlFile, "Search", word, found.ToString())
        For Each row As DataRow In MyClsAccessXML.XMLRead2(xmlFile, "Search").Rows
            Console.WriteLine($"XMLRead2 of {xmlFile}: key={row("key")} value={row("value")}")
        Next
        ' Removes the temporary folder together with the settings file.
        Directory.Delete(Path.GetDirectoryName(xmlFile), True)

        ' ---- AdvTree: sort by date, edit a cell ----
        Dim tree As New AdvTree With {.Size = New Size(400, 200)}
        For Each title As String In {"Name", "Size", "Date"}
            tree.Columns.Add(New DevComponents.AdvTree.ColumnHeader With {.Text = title})
        Next
        For Each r As String() In rows
            ' The node's own text is its first cell, so the two added cells sit at indexes 1 and
            ' 2, matching Cells(2) below.
            Dim node As New Node(r(0))
            node.Cells.Add(New Cell(r(1)))
            node.Cells.Add(New Cell(r(2)))
            tree.Nodes.Add(node)
        Next
        AdvTreeDateColumnSorter.SortDateColumn(tree, 2, SortNow:=True)
        Console.WriteLine($"SortDateColumn: {String.Join(", ", tree.Nodes.Select(Function(n) $"{n.Text} ({n.Cells(2).Text})"))}")
        Dim editor As New AdvTreeCellEditor(tree, 1)
        ' Prints the node, the column and the old and new text whenever the event is raised.
        AddHandler editor.CellValueChanged, Sub(n, column, oldValue, newValue) Console.WriteLine($"StopEdit saved {n.Text} column {column}: ""{oldValue}"" > ""{newValue}""")
        editor.StartEdit(tree.Nodes(0), 1)
        Console.WriteLine($"StartEdit: editing the size of {tree.Nodes(0).Text}")
        editor.StopEdit(save:=True)
        editor.Dispose()

        ' ---- SystemCommandRunner ----
        Dim ok As Boolean
        ' The same ok variable is passed to each runner call and printed after it.
        Dim cmdOut As String = SystemCommandRunner.RunCmd($"echo {rows.Length} items", ok)
        Console.WriteLine($"RunCmd ({ok}): {cmdOut.Trim()}")
        Dim dismOut As String = SystemCommandRunner.RunDism("/Online /Get-Features", runOk:=ok, forceEnglishOutput:=True)
        Console.WriteLine($"RunDism ({ok}): {dismOut.Trim()}")
        Console.WriteLine("LaunchCMD:")
        SystemCommandRunner.LaunchCMD("echo launched by LaunchCMD", isShowWindow:=False)
        ' The same lines, as PowerShell strings, laid out as a table.
        Dim psLines As String = String.Join(", ", lines.Select(Function(l) $"'{l.Replace("'", "''")}'"))
        ' Each line is quoted with its single quotes doubled and split on "|" into Name, Size and
        ' Date. The doubled braces become literal braces in PowerShell. For "a.txt|1 KB|x", the
        ' name is padded to 12 characters, the size is right-aligned in 8, then two spaces and x.
        Dim psOut As String = SystemCommandRunner.RunPowerShell(
            $"{psLines} | ConvertFrom-Csv -Delimiter '|' -Header Name,Size,Date | ForEach-Object {{ '{{0,-12}} {{1,8}}  {{2}}' -f $_.Name, $_.Size, $_.Date }}", runOk:=ok)
        Console.WriteLine($"RunPowerShell ({ok}):{vbCrLf}{psOut.TrimEnd()}")

        ' ---- frmPowerShellOut shows the PowerShell output; closing it ends the example ----
        Using dialog As New frmPowerShellOut()
            ' Splitting on CRLF before LF and joining with CRLF gives every line the CRLF break a
            ' multiline TextBox shows as a new line.
            dialog.txtPSOut.Text = String.Join(vbCrLf, psOut.TrimEnd().Split({vbCrLf, vbLf}, StringSplitOptions.None))
            ' ShowDialog blocks until the dialog is closed, after which Using disposes it and Main
            ' ends.
            dialog.ShowDialog()
        End Using
    End Sub

End Module
