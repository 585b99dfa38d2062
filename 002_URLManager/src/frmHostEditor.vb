' Edits the system hosts file as a list of entries while keeping every raw line of the file, so a
' save changes only what the user touched. ReadHostsFile stores each line in hostsFileLines. Each
' line that holds both a domain and an IP becomes a tree node, tagged with its line index and a
' signature of its values. WriteHostFile walks those lines, keeps unchanged entries verbatim,
' rewrites edited ones, drops removed ones and appends new nodes, then retags the nodes against
' the rewritten file. Add, edit, block, resolve and verify actions change only the tree until Save
' is pressed, and SetControlStatus refreshes the buttons after each change. Backup and restore
' copy the whole file, and restore or the hosts-file dialog rereads it so the tags match the disk
' again.
Imports SOLVIREX
Imports System.IO
Imports SOLVIREX.MultiLanguage

Public Class frmHostEditor
    ''' <summary>
    ''' Stored in a node's Tag to link the node to the file. LineIndex is the node's position in
    ''' hostsFileLines as of the last read or write. Signature is its host, IP, comment and checked
    ''' state at that moment, so WriteHostFile can tell whether the user changed it.
    ''' </summary>
    Private Class HostsLineInfo
        Public ReadOnly LineIndex As Integer
        Public ReadOnly Signature As String

        Public Sub New(ByVal lineIndex As Integer, ByVal signature As String)
            Me.LineIndex = lineIndex
            Me.Signature = signature
        End Sub
    End Class

    ''' <summary>
    ''' While set, AfterCheck leaves node styling and button state alone.
    ''' </summary>
    Private checkingAll As Boolean
    ''' <summary>
    ''' True from an Add click until the first host edit completes, so only that edit spawns a
    ''' companion www/non-www entry.
    ''' </summary>
    Private adding As Boolean
    Private strHostsFileDescription As String = "電腦中用於指定一些主機名和IP位址之間的對應關係"
    Private strHostEditorTitle As String = "Host編輯器"
    Private strEnableText As String = "啟用"
    Private strFavoritesImportedMsg As String = "收藏夾已匯入"
    Private strNotConnectedMsg As String = "電腦沒有連線到網際網路,請連線後再操作"
    Private strHostsListSavedMsg As String = "Hosts清單已儲存"
    Private strSameHostExistsMsg As String = "相同的Host已 存在!"
    Private strBlockedStatus As String = "阻止"
    Private strAccessibleStatus As String = "可訪問的"
    Private strUnavailableStatus As String = "不可用"
    Private strUnknownStatus As String = "未知"
    Private strDisableText As String = "禁用"
    Private strDisabledStatus As String = "禁用"
    Private strBackupCompletedMsg As String = "備份已完成"
    Private strBackupRestoredMsg As String = "備份已恢復"
    Private strOperationFailedMsg As String = "操作失敗"
    ''' <summary>
    ''' Every line of the hosts file in order, including comments and blanks, so they can be written
    ''' back unchanged.
    ''' </summary>
    Private hostsFileLines As New List(Of String)()
    ''' <summary>
    ''' Indexes into hostsFileLines of the lines shown as tree nodes. A listed index with no node
    ''' claiming it at save time is an entry the user removed, and that line is dropped.
    ''' </summary>
    Private hostsEntryLineIndexes As New HashSet(Of Integer)()
    ' Set while the last read of the hosts file failed, so that no save writes the part read over it.
    Private hostsFileReadFailed As Boolean

    Private Sub frmHostEditor_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        MultiLanguage()
        SetControlProperty()
        ' Hands this form to the permit-list form through its shared field, before that form can
        ' be opened.
        frmHostEditorPermitList.o_frmHostEditor = Me
        Dim contextMenu As New CreateDevContextMenu(atHostEditor, ipHost, Nothing, {biOpenHost, biVerify, biEdit, biRemove})
        contextMenu.ContextMenuFromItemPanelForAdvTreeNode()
        ShowHelpTip.SetSuperTooltipText(sbHelp, strHostsFileDescription, strHostEditorTitle, Nothing, Nothing, Nothing, Nothing, 500)
        ' Creates an empty hosts file when none exists, so the read below has a file to open.
        If Not File.Exists(hostsFile) Then
            Dim stream As FileStream = File.Create(hostsFile)
            ' Pumps messages until the new file is visible, and only then closes the stream.
            While Not File.Exists(hostsFile)
                Application.DoEvents()
            End While
            stream.Close()
        End If

        ' A missing connection only produces a notice; the file is still loaded.
        If InternetConnectionCheck.IsInternetConnected() = False Then
            MessageBox.Show(strNotConnectedMsg, appTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        ' LoadHosts runs only after the file exists and the tree settings are applied, so new
        ' nodes get the prepared height context.
        LoadHosts()
    End Sub

    Private Sub MultiLanguage()
        ' For en_US the designer texts and the field defaults stay as they are. Any other language
        ' replaces each text from the language table by its id.
        If CurrentLanguage = LanguageType.en_US.ToString Then Exit Sub
        ComponentUpdateLangText(chHost, 2705)                                   '原始值= '稱號'
        ComponentUpdateLangText(chComments, 1435)                               '原始值= '註釋'
        ComponentUpdateLangText(chStatus, 413)                                  '原始值= '狀態'
        ComponentUpdateLangText(biAddHost, 87)                                  '原始值= '增加'
        ComponentUpdateLangText(biAddPermitted, 448)                            '原始值= '允许'
        ComponentUpdateLangText(biAddBlocked, 449)                              '原始值= '阻止'
        ComponentUpdateLangText(biBlock, 1731)
        ComponentUpdateLangText(biResolve, 3060)                                '原始值= '解決'
        ComponentUpdateLangText(biOpenHost, 450)                                '原始值= '開啟所選'
        ComponentUpdateLangText(biVerify, 451)                                  '原始值= '驗證'
        ComponentUpdateLangText(biVerifySelected, 452)                          '原始值= '所選'
        ComponentUpdateLangText(biVerifyAll, 400)                               '原始值= '全部'
        ComponentUpdateLangText(biEdit, 122)                                    '原始值= '編輯'
        ComponentUpdateLangText(biEditHost, 2705)                               '原始值= '稱號'
        ComponentUpdateLangText(biEditComments, 1435)                           '原始值= '註釋'
        ComponentUpdateLangText(biRemove, 45)
        ComponentUpdateLangText(biSave, 47)
        ComponentUpdateLangText(biBackup, 115)
        ComponentUpdateLangText(biRestore, 116)
        ComponentUpdateLangText(biHostsFile, 2926)
        ComponentUpdateLangText(btnXPermit, 457)                                '原始值= '白名單'
        TextBoxXWatermarkUpdateLangText(tbxFind, 870)
        StringUpdateLangText(strHostsFileDescription, 458)                      '原始值= '電腦中用於指定一些主機名和IP位址之間的對應關係'
        StringUpdateLangText(strHostEditorTitle, 1996)                          '原始值= 'Host編輯器'
        StringUpdateLangText(strEnableText, 1410)                               '原始值= '啟用'
        StringUpdateLangText(strFavoritesImportedMsg, 460)                      '原始值= '收藏夾已匯入'
        StringUpdateLangText(strNotConnectedMsg, 461)                           '原始值= '電腦沒有連線到網際網路,請連線後再操作'
        StringUpdateLangText(strHostsListSavedMsg, 462)                         '原始值= 'Hosts清單已儲存'
        StringUpdateLangText(strSameHostExistsMsg, 463)
        StringUpdateLangText(strBlockedStatus, 1741)
        StringUpdateLangText(strAccessibleStatus, 2704)
        StringUpdateLangText(strUnavailableStatus, 946)                         '原始值= '不可用'
        StringUpdateLangText(strUnknownStatus, 439)                             '原始值= '未知'
        StringUpdateLangText(strDisableText, 1411)                              '原始值= '禁用'
        StringUpdateLangText(strDisabledStatus, 484)                            '原始值= '禁用'
        StringUpdateLangText(strBackupCompletedMsg, 1561)                       '原始值= '備份已完成'
        StringUpdateLangText(strBackupRestoredMsg, 1747)                        '原始值= '備份已恢復'
        StringUpdateLangText(strOperationFailedMsg, 508)                        '原始值= '操作失敗'
    End Sub

    ''' <summary>
    ''' Maps an EnumHostStaus name to the display text in the current language, or "" for any other
    ''' string. SetControlStatus compares cell text against this result, so status checks work in
    ''' whatever language is active.
    ''' </summary>
    Function GetEnumHostStausLanguae(ByVal Status As String) As String
        If Status = EnumHostStaus.Blocked.ToString Then
            Return strBlockedStatus
        ElseIf Status = EnumHostStaus.Accessible.ToString Then
            Return strAccessibleStatus
        ElseIf Status = EnumHostStaus.Disabled.ToString Then
            Return strDisabledStatus
        ElseIf Status = EnumHostStaus.Unavailable.ToString Then
            Return strUnavailableStatus
        ElseIf Status = EnumHostStaus.Unknown.ToString Then
            Return strUnknownStatus
        End If
        Return ""
    End Function

    Private Sub SetControlProperty()
        FormSetting.SetFormAllControlsFontSize(Me)
        FormSetting.SetAdvTreeColumnWidths(atHostEditor, configKeyName, True)
        FormSetting.SetAdvTreeNodeSpacing(atHostEditor)
        ' Prepares the context that SetAdvTreeNodeHeightFromContext uses for every node added
        ' later.
        FormSetting.PrepareAdvTreeNodeHeightContext()
        FormSetting.SetAdvTreeCheckboxImages(atHostEditor)
        SetDotNetBar.SetSymbolIconColor(Me)
    End Sub

    Private Sub frmHostEditor_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        FormSetting.WriteAdvTreeColumnWidths(atHostEditor, configKeyName)
    End Sub

    ''' <summary>
    ''' Rebuilds the tree from disk. The Enable/Disable button is reset to its enable form until a
    ''' node is selected.
    ''' </summary>
    Private Sub LoadHosts()
        atHostEditor.Nodes.Clear()
        ReadHostsFile()
        SetButtonItemToEnableDisable(biEnableDisable, False)
        SetControlStatus()
    End Sub

    ''' <summary>
    ''' Fills hostsFileLines, hostsEntryLineIndexes and the tree in one pass. The three must be
    ''' cleared together so that line indexes in node tags match the new list.
    ''' </summary>
    Sub ReadHostsFile()
        hostsFileLines.Clear()
        hostsEntryLineIndexes.Clear()
        hostsFileReadFailed = False

        Try
            ' Read and write use the same encoding, so bytes in untouched lines survive a save.
            Using sr As New StreamReader(hostsFile, System.Text.Encoding.Default)
                While sr.Peek() >= 0
                    ' 讀取檔案中的每一行
                    Dim strLine As String = sr.ReadLine()

                    ' 將每一行的數據加入集合
                    hostsFileLines.Add(strLine)

                    If strLine <> "" Then
                        Dim strHosts As String = MyClsRegex.GetMatchedDomain(strLine)
                        Dim strIP As String = MyClsRegex.GetMatchedIPAddress(strLine)
                        If strHosts <> "" AndAlso strIP <> "" Then
                            Dim bEnable As Boolean
                            Dim strComment As String = ""
                            If strLine.StartsWith("#") Then
                                bEnable = False
                                Dim strOut() As String = strLine.Split("#"c)
                                If strOut.Length > 2 Then
                                    strComment = strOut(2).Trim
                                End If
                            Else
                                bEnable = True
                                Dim strOut() As String = strLine.Split("#"c)
                                If strOut.Length > 1 Then
                                    strComment = strOut(1).Trim
                                End If
                            End If
                            Dim hostNode As New DevComponents.AdvTree.Node(strHosts)
                            hostNode.Cells.Add(New DevComponents.AdvTree.Cell(strIP))
                            hostNode.Cells.Add(New DevComponents.AdvTree.Cell(strComment))
                            ' Cell 3 holds the status text, filled later by PingIP.
                            hostNode.Cells.Add(New DevComponents.AdvTree.Cell(""))
                            hostNode.CheckBoxVisible = True
                            hostNode.Checked = bEnable
                            If bEnable = False Then
                                SetAdvTree.SetNodeAsDisabledElementStyle(hostNode)
                            End If

                            ' The line was just added, so its index is Count - 1. For example, the
                            ' fifth line read gives index 4.
                            Dim currentLineIndex As Integer = hostsFileLines.Count - 1
                            ' The signature is taken after the cells and Checked are set, so an
                            ' untouched node matches it exactly on save.
                            hostNode.Tag = New HostsLineInfo(currentLineIndex, GetHostsEntrySignature(hostNode))
                            hostsEntryLineIndexes.Add(currentLineIndex)

                            FormSetting.SetAdvTreeNodeHeightFromContext(hostNode)
                            atHostEditor.Nodes.Add(hostNode)
                        End If
                    End If
                    ' Keeps the window responsive while a long file is read.
                    Application.DoEvents()
                End While
            End Using
        Catch ex As Exception
            ' The tree and line list keep whatever was read before the error. The flag stops
            ' WriteHostFile from saving that partial content.
            hostsFileReadFailed = True
            MessageBox.Show(String.Format("{0}{1}{2}", strOperationFailedMsg, vbCrLf, ex.Message), appTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the file was rewritten and the tags were refreshed. False means
    ''' nothing was written or the write failed, and the caller shows the failure message.
    ''' </summary>
    Function WriteHostFile() As Boolean
        If hostsFileReadFailed Then Return False
        ' If the file cannot be deleted, tries to change its permissions first, and gives up when
        ' that fails.
        If Not FilePermission.CanDeleteFileFolder(hostsFile) Then
            If Not FilePermission.ChangeFileDirPermission(hostsFile, False, True) Then
                Return False
            End If
        End If

        Try
            Dim editedEntriesByLine As New Dictionary(Of Integer, DevComponents.AdvTree.Node)()
            Dim entriesToAppend As New List(Of DevComponents.AdvTree.Node)()

            ' Sorts nodes into in-place edits and appends. A node with a tag whose line is still a
            ' known entry claims that line. Untagged new nodes, and any second node claiming an
            ' already claimed line, are appended at the end.
            For Each node As DevComponents.AdvTree.Node In atHostEditor.Nodes
                Dim lineInfo As HostsLineInfo = TryCast(node.Tag, HostsLineInfo)
                If lineInfo IsNot Nothing AndAlso hostsEntryLineIndexes.Contains(lineInfo.LineIndex) AndAlso
                   Not editedEntriesByLine.ContainsKey(lineInfo.LineIndex) Then
                    editedEntriesByLine(lineInfo.LineIndex) = node
                Else
                    entriesToAppend.Add(node)
                End If
            Next

            Dim updatedLines As New List(Of String)()
            Dim lineNodesByLineIndex As New Dictionary(Of DevComponents.AdvTree.Node, Integer)()

            For lineIndex As Integer = 0 To hostsFileLines.Count - 1
                Dim editedNode As DevComponents.AdvTree.Node = Nothing
                If editedEntriesByLine.TryGetValue(lineIndex, editedNode) Then
                    ' An unchanged node keeps its raw line verbatim, so original spacing, tabs and
                    ' extra names on that line survive. Only changed nodes are reformatted by
                    ' FormatHostsEntryLine.
                    If GetHostsEntrySignature(editedNode) = DirectCast(editedNode.Tag, HostsLineInfo).Signature Then
                        updatedLines.Add(hostsFileLines(lineIndex))
                    Else
                        updatedLines.Add(FormatHostsEntryLine(editedNode))
                    End If
                    ' Records where each node's line now sits in the new list, for retagging after
                    ' the write.
                    lineNodesByLineIndex(editedNode) = updatedLines.Count - 1
                ElseIf Not hostsEntryLineIndexes.Contains(lineIndex) Then
                    updatedLines.Add(hostsFileLines(lineIndex))
                End If
            Next

            For Each node As DevComponents.AdvTree.Node In entriesToAppend
                ' New nodes are written only with a non-blank host and IP. An allowed entry whose
                ' IP cell is still empty is left out of the file but stays in the tree.
                If node.Text.Trim() <> "" AndAlso node.Cells(1).Text.Trim() <> "" Then
                    updatedLines.Add(FormatHostsEntryLine(node))
                    lineNodesByLineIndex(node) = updatedLines.Count - 1
                End If
            Next

            ' Overwrites the whole file with the rebuilt lines.
            Using sw As New StreamWriter(hostsFile, False, System.Text.Encoding.Default)
                For Each line As String In updatedLines
                    sw.WriteLine(line)
                Next
            End Using

            ' The new lines become the reference copy, so the next save compares against what is
            ' now on disk.
            hostsFileLines = updatedLines

            ' Retags every written node with its new index and current signature, so only later
            ' edits count as changes. Unwritten appended nodes stay untagged and are tried again
            ' on the next save.
            hostsEntryLineIndexes.Clear()
            For Each entry As KeyValuePair(Of DevComponents.AdvTree.Node, Integer) In lineNodesByLineIndex
                entry.Key.Tag = New HostsLineInfo(entry.Value, GetHostsEntrySignature(entry.Key))
                hostsEntryLineIndexes.Add(entry.Value)
            Next

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Function FormatHostsEntryLine(ByVal node As DevComponents.AdvTree.Node) As String
        Dim strHost As String = node.Text.Trim()
        Dim strIP As String = node.Cells(1).Text.Trim()
        Dim strComment As String = node.Cells(2).Text.Trim()

        Dim strLine As String = strIP & " " & strHost
        If strComment <> "" Then
            strLine = String.Format("{0} #{1}", strLine, strComment)
        End If
        If node.Checked = False Then
            strLine = String.Format("#{0}", strLine)
        End If

        Return strLine
    End Function

    ''' <summary>
    ''' Joins host, IP, comment and checked state with spaces. The status cell is left out, so ping
    ''' results do not count as edits.
    ''' </summary>
    Private Function GetHostsEntrySignature(ByVal node As DevComponents.AdvTree.Node) As String
        Return String.Join(" ", New String() {
            node.Text.Trim(),
            node.Cells(1).Text.Trim(),
            node.Cells(2).Text.Trim(),
            node.Checked.ToString()
        })
    End Function

    Private Sub biAddPermitted_Click(sender As Object, e As EventArgs) Handles biAddPermitted.Click
        adding = True
        AddAllowedEntry(strClickToAdd)
    End Sub

    ''' <summary>
    ''' Adds an entry with an empty IP and opens its host cell for editing. AfterCellEditComplete
    ''' then validates the name and resolves the IP. The node has no tag, so a save appends it.
    ''' </summary>
    Private Sub AddAllowedEntry(ByVal Caption As String)
        Dim hostNode As New DevComponents.AdvTree.Node(Caption)
        hostNode.Cells.Add(New DevComponents.AdvTree.Cell(""))
        hostNode.Cells.Add(New DevComponents.AdvTree.Cell(""))
        hostNode.Cells.Add(New DevComponents.AdvTree.Cell(""))
        hostNode.CheckBoxVisible = True
        hostNode.Checked = True

        FormSetting.SetAdvTreeNodeHeightFromContext(hostNode)
        atHostEditor.Nodes.Add(hostNode)
        hostNode.BeginEdit()
        SetControlStatus()
    End Sub

    Private Sub biAddBlocked_Click(sender As Object, e As EventArgs) Handles biAddBlocked.Click
        adding = True
        AddBlockedEntry(strClickToAdd)
    End Sub

    Private Sub AddBlockedEntry(ByVal Caption As String)
        Dim hostNode As New DevComponents.AdvTree.Node(Caption)
        hostNode.Cells.Add(New DevComponents.AdvTree.Cell("0.0.0.0"))
        hostNode.Cells.Add(New DevComponents.AdvTree.Cell(""))
        hostNode.Cells.Add(New DevComponents.AdvTree.Cell(""))
        hostNode.CheckBoxVisible = True
        hostNode.Checked = True

        FormSetting.SetAdvTreeNodeHeightFromContext(hostNode)
        atHostEditor.Nodes.Add(hostNode)
        hostNode.BeginEdit()
        SetControlStatus()
    End Sub

    Private Sub biEditHost_Click(sender As Object, e As EventArgs) Handles biEditHost.Click
        atHostEditor.SelectedNode.BeginEdit()
    End Sub

    Private Sub biEditComment_Click(sender As Object, e As EventArgs) Handles biEditComments.Click
        atHostEditor.SelectedNode.BeginEdit(2)
    End Sub

    Private Sub BiEnableDisable_Click(sender As Object, e As EventArgs) Handles biEnableDisable.Click
        ' The Tag names the node's current state. "Enable" means the node is checked, so a click
        ' unchecks it. Setting Checked raises AfterCheck, which restyles the node and refreshes
        ' this button.
        If biEnableDisable.Tag = "Enable" Then
            atHostEditor.SelectedNode.Checked = False
        Else
            atHostEditor.SelectedNode.Checked = True
        End If
    End Sub

    Private Sub biRemove_Click(sender As Object, e As EventArgs) Handles biRemove.Click
        ' Removing the node is enough to delete the entry: WriteHostFile drops any entry line that
        ' no node claims.
        atHostEditor.SelectedNode.Remove()
        SetControlStatus()
    End Sub

    Private Sub BiSaveHosts_Click(sender As Object, e As EventArgs) Handles biSave.Click
        If WriteHostFile() Then
            ShowHelpTip.ShowToastNotification(Me, strHostsListSavedMsg, 4000, DevComponents.DotNetBar.eToastPosition.MiddleCenter, False, False)
        Else
            MessageBox.Show(strOperationFailedMsg, appTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    Private Sub BiBlock_Click(sender As Object, e As EventArgs) Handles biBlock.Click
        SetAdvTree.StartFlashNodeCellMultithreading(atHostEditor.SelectedNode, 1, "0.0.0.0", 3, 300)
        SetControlStatus()
    End Sub

    Private Sub BiResolve_Click(sender As Object, e As EventArgs) Handles biResolve.Click
        ' Disables the button and pumps messages so the disabled state shows during the blocking
        ' lookup.
        biResolve.Enabled = False
        Application.DoEvents()
        HostToIP(atHostEditor.SelectedNode)
        biResolve.Enabled = True
    End Sub

    Private Sub biVerifySelected_Click(sender As Object, e As EventArgs) Handles biVerifySelected.Click
        PingIP(atHostEditor.SelectedNode)
    End Sub

    Private Sub biVerifyAll_Click(sender As Object, e As EventArgs) Handles biVerifyAll.Click
        UseWaitCursor = True
        ' Pings each top-level entry in turn, under a wait cursor.
        For Each node As DevComponents.AdvTree.Node In atHostEditor.Nodes
            PingIP(node)
        Next
        UseWaitCursor = False
    End Sub

    Private Sub biOpenHost_Click(sender As Object, e As EventArgs) Handles biOpenHost.Click
        ' Opens the host in the default browser over http.
        System.Diagnostics.Process.Start(String.Format("http://{0}", atHostEditor.SelectedNode.Text))
    End Sub

    Private Sub BiBackup_Click(sender As Object, e As EventArgs) Handles biBackup.Click
        With FolderBrowserDialog1
            .SelectedPath = BackupHostsDir
            .ShowNewFolderButton = True
            If .ShowDialog() = DialogResult.OK Then
                Try
                    ' The backup name comes from GetUniqueBackupFilePath, so the copy never
                    ' overwrites an existing backup. The folder is remembered only after a
                    ' successful copy.
                    System.IO.File.Copy(hostsFile, GetUniqueBackupFilePath(.SelectedPath))
                    BackupHostsDir = .SelectedPath
                    ShowHelpTip.ShowToastNotification(Me, strBackupCompletedMsg, 3000, DevComponents.DotNetBar.eToastPosition.MiddleCenter, False, False)
                Catch ex As Exception
                    MessageBox.Show(String.Format("{0}{1}{2}", strOperationFailedMsg, vbCrLf, ex.Message), appTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
        End With
    End Sub

    ''' <summary>
    ''' Tries Hosts.yyyyMMdd.bak first. If that exists it tries Hosts.yyyyMMddHHmmss.bak, and if
    ''' that exists too it tries Hosts_yyyyMMddHHmmss_2.bak, then _3, and so on until a free name is
    ''' found.
    ''' </summary>
    Private Function GetUniqueBackupFilePath(ByVal folder As String) As String
        Dim baseFilePath As String = Path.Combine(folder, String.Format("Hosts.{0}.bak", Format(Now, "yyyyMMdd")))
        If Not File.Exists(baseFilePath) Then Return baseFilePath
        Dim timeSuffix As String = Format(Now, "yyyyMMddHHmmss")
        Dim newBaseFilePath As String = Path.Combine(folder, String.Format("Hosts.{0}.bak", timeSuffix))
        Dim counter As Integer = 2
        While File.Exists(newBaseFilePath)
            newBaseFilePath = Path.Combine(folder, String.Format("Hosts_{0}_{1}.bak", timeSuffix, counter))
            counter += 1
        End While
        Return newBaseFilePath
    End Function

    Private Sub BiRestore_Click(sender As Object, e As EventArgs) Handles biRestore.Click
        With OpenFileDialog1
            .InitialDirectory = BackupHostsDir
            .FileName = ""
            If .ShowDialog() = DialogResult.OK Then
                Try
                    ' Overwrites the hosts file with the chosen backup. LoadHosts then rereads it,
                    ' so unsaved edits are discarded and all tags are rebuilt.
                    System.IO.File.Copy(.FileName, hostsFile, True)
                    LoadHosts()
                    ShowHelpTip.ShowToastNotification(Me, strBackupRestoredMsg, 3000, DevComponents.DotNetBar.eToastPosition.MiddleCenter, False, False)
                Catch ex As Exception
                    MessageBox.Show(String.Format("{0}{1}{2}", strOperationFailedMsg, vbCrLf, ex.Message), appTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
        End With
    End Sub

    Private Sub biHostFile_Click(sender As Object, e As EventArgs) Handles biHostsFile.Click
        Dim frm As New frmHostEditorFile
        frm.ShowDialog()
        ' After the dialog closes, the tree and line list are rebuilt from the file as it now is
        ' on disk.
        atHostEditor.Nodes.Clear()
        ReadHostsFile()
        SetControlStatus()
    End Sub

    Private Sub BtnXPermit_Click(sender As Object, e As EventArgs) Handles btnXPermit.Click
        Dim frm As New frmHostEditorPermitList
        frm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Gives an unchecked node the disabled style and a checked node the normal style, matching the
    ''' "#" prefix it will get when saved.
    ''' </summary>
    Private Sub atHostEditor_AfterCheck(sender As Object, e As DevComponents.AdvTree.AdvTreeCellEventArgs) Handles atHostEditor.AfterCheck
        If checkingAll = False Then
            If e.Cell.Parent.Checked Then
                SetAdvTree.SetNodeAsNormalElementStyle(e.Cell.Parent)
            Else
                SetAdvTree.SetNodeAsDisabledElementStyle(e.Cell.Parent)
            End If
            SetControlStatus()
        End If
    End Sub

    Private Sub atHostEditor_SelectedIndexChanged(sender As Object, e As EventArgs) Handles atHostEditor.SelectedIndexChanged
        SetControlStatus()
    End Sub

    ''' <summary>
    ''' Validates a finished edit. A host that is not a valid domain, or that matches another
    ''' entry's host ignoring case, cancels the edit and removes the node. This also removes an
    ''' existing entry whose host is edited into such a name. An empty new text is ignored.
    ''' </summary>
    Private Sub atHostEditor_AfterCellEditComplete(sender As Object, e As DevComponents.AdvTree.CellEditEventArgs) Handles atHostEditor.AfterCellEditComplete
        If e.NewText <> "" Then
            Dim selectedNode As DevComponents.AdvTree.Node = e.Cell.Parent
            If e.Cell.ColumnHeader Is chHost Then
                If Not MyClsRegex.IsDomain(e.NewText.Trim.ToLower) Then
                    e.Cancel = True
                    selectedNode.Remove()
                    adding = False
                    Exit Sub
                Else
                    For Each node As DevComponents.AdvTree.Node In atHostEditor.Nodes
                        If Not node Is e.Cell.Parent Then
                            If e.NewText.Trim.ToLower = node.Text.ToLower Then
                                ShowHelpTip.ShowToastNotification(Me, strSameHostExistsMsg, 4000, DevComponents.DotNetBar.eToastPosition.MiddleCenter, False, False)
                                e.Cancel = True
                                e.Cell.Parent.Remove()
                                adding = False
                                Exit Sub
                            End If
                        End If
                    Next
                End If
            End If

            If Not selectedNode.Cells(1).Text = "0.0.0.0" AndAlso
               Not selectedNode.Cells(1).Text = strLoopbackIP Then
                If e.Cell.ColumnHeader Is chHost Then
                    HostToIP(selectedNode)
                    ' During an add, the first host edit also adds the companion name.
                    ' "example.com" gets the form from strWwwHostFormat, and a name starting with
                    ' strWwwPrefix gets that prefix removed. Clearing adding right after means the
                    ' companion's own edit does not chain another.
                    If adding Then
                        If Not selectedNode.Text.StartsWith(strWwwPrefix) Then
                            AddAllowedEntry(String.Format(strWwwHostFormat, selectedNode.Text))
                        Else
                            AddAllowedEntry(selectedNode.Text.ToLower.Replace(strWwwPrefix, ""))
                        End If
                        adding = False
                    End If
                End If
            Else
                If adding Then
                    If Not selectedNode.Text.StartsWith(strWwwPrefix) Then
                        AddBlockedEntry(String.Format(strWwwHostFormat, selectedNode.Text))
                    Else
                        AddBlockedEntry(selectedNode.Text.ToLower.Replace(strWwwPrefix, ""))
                    End If
                    adding = False
                End If
            End If
        End If
    End Sub

    Private Sub PingIP(ByVal node As DevComponents.AdvTree.Node)
        ' Pings the IP cell rather than the host name. Any non-empty reply marks the entry
        ' accessible; otherwise its status is unknown.
        Dim strIP As String = InternetConnectionCheck.PingHostOrIP(node.Cells(1).Text, 120)
        If strIP <> "" Then
            node.Cells(3).Text = GetEnumHostStausLanguae(EnumHostStaus.Accessible.ToString)
        Else
            node.Cells(3).Text = GetEnumHostStausLanguae(EnumHostStaus.Unknown.ToString)
        End If
    End Sub

    Private Sub HostToIP(ByVal node As DevComponents.AdvTree.Node)
        ' Resolves the host text and flashes the result into the IP cell, cell 1.
        Dim strIP As String = InternetConnectionCheck.HostNameToIPWithNSLOOKUP(node.Text)
        SetAdvTree.StartFlashNodeCellMultithreading(node, 1, strIP, 3, 300)
    End Sub

    Private Sub atHostEditor_NodeDoubleClick(sender As Object, e As DevComponents.AdvTree.TreeNodeMouseEventArgs) Handles atHostEditor.NodeDoubleClick
        ' Double-clicking inside the host cell edits the host, and inside cell 2 edits the
        ' comment. The IP cell is not opened this way, and points on a cell's left or right edge
        ' are ignored.
        Dim bounds1 As Rectangle = e.Node.Cells(0).Bounds
        Dim bounds3 As Rectangle = e.Node.Cells(2).Bounds
        If e.X > bounds1.X AndAlso e.X < bounds1.X + bounds1.Width Then
            e.Node.BeginEdit()
        End If
        If e.X > bounds3.X AndAlso e.X < bounds3.X + bounds3.Width Then
            e.Node.BeginEdit(2)
        End If
    End Sub

    Private Sub tbxFind_TextChanged(sender As Object, e As EventArgs) Handles tbxFind.TextChanged
        ' Restarting the timer on every keystroke means the search runs once, after typing pauses.
        TimerFindText.Stop()
        Application.DoEvents()
        TimerFindText.Start()
    End Sub

    Private Sub TimerFindText_Tick(sender As Object, e As EventArgs) Handles TimerFindText.Tick
        ' Stopped first so each pause triggers one search. The match result is shown on the
        ' textbox's custom button.
        TimerFindText.Stop()
        tbxFind.ButtonCustom.Text = SetAdvTree.SearchAdvTree(atHostEditor, tbxFind.Text)
        SetControlStatus()
    End Sub

    Sub SetControlStatus()
        Dim allCount As Integer = SetAdvTree.GetAllNodeCounts(atHostEditor.Nodes, True, False, False, False, -1, -1)
        Dim checkedCount As Integer = SetAdvTree.GetAllNodeCounts(atHostEditor.Nodes, True, True, False, False, -1, -1)
        Dim selectedCount As Integer = SetAdvTree.GetAllNodeCounts(atHostEditor.Nodes, True, False, False, True, -1, -1)
        If allCount > 0 Then
            If selectedCount > 0 Then
                biRemove.Enabled = True
                biResolve.Enabled = True
                biOpenHost.Enabled = True
                biEdit.Enabled = True
                biEnableDisable.Enabled = True
                ' A checked node puts the button in its disable form, and an unchecked node in its
                ' enable form.
                SetButtonItemToEnableDisable(biEnableDisable, atHostEditor.SelectedNode.Checked)
                If atHostEditor.SelectedNode.Checked AndAlso
                   Not atHostEditor.SelectedNode.Cells(1).Text = "0.0.0.0" AndAlso
                   Not atHostEditor.SelectedNode.Cells(1).Text = strLoopbackIP Then
                    biBlock.Enabled = True
                Else
                    biBlock.Enabled = False
                End If
                If atHostEditor.SelectedNode.Cells(3).Text = GetEnumHostStausLanguae(EnumHostStaus.Blocked.ToString) Then
                    biVerifySelected.Enabled = False
                Else
                    biVerifySelected.Enabled = True
                End If
            Else
                biEnableDisable.Enabled = False
                biRemove.Enabled = False
                biEdit.Enabled = False
                biBlock.Enabled = False
                biResolve.Enabled = False
                biVerifySelected.Enabled = False
                biOpenHost.Enabled = False
            End If
            biVerify.Enabled = True
            tbxFind.Enabled = True
        Else
            biEnableDisable.Enabled = False
            biEdit.Enabled = False
            biBlock.Enabled = False
            biResolve.Enabled = False
            biVerify.Enabled = False
            biRemove.Enabled = False
            biOpenHost.Enabled = False
            tbxFind.Enabled = False
        End If
    End Sub

    Private Sub SetButtonItemToEnableDisable(ByVal ButtonItemName As DevComponents.DotNetBar.ButtonItem,
                                              ByVal ToDisable As Boolean)
        ' ToDisable set means the node is enabled: the Tag becomes "Enable" and the text offers
        ' disabling. BiEnableDisable_Click reads this Tag.
        If ToDisable Then
            ButtonItemName.Tag = "Enable"
            ButtonItemName.Text = strDisableText
            biEnableDisable.Symbol = ""
            biEnableDisable.SymbolSet = DevComponents.DotNetBar.eSymbolSet.Material
        Else
            ButtonItemName.Tag = "Disable"
            ButtonItemName.Text = strEnableText
            biEnableDisable.Symbol = ""
            biEnableDisable.SymbolSet = DevComponents.DotNetBar.eSymbolSet.Material
        End If
    End Sub

End Class
