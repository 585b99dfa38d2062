' Checks the URLs of browser bookmarks read from the local Edge and Chrome bookmark files, shows
' each link's response and resolved IP in two tree views, and deletes the bookmarks that failed.
' Load builds both trees through JsonBookmarks, hides a tab whose file is missing, and points
' currentAdvTree at the visible tab. A check runs in order: ReadyCheck sets the state and locks
' the UI, CheckFavoritesAsync tests each checked node on thread-pool workers and posts every UI
' change back through BeginInvoke, and CheckStopped ends the run through StopCheck. Progress and
' totals are written to the status bar of the shared main form, and SetControlStatus recomputes
' which buttons are enabled after each change.
Option Explicit On
Option Strict On

Imports System.Net
Imports System.Threading
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports SOLVIREX

Public Class frmFavChecker
    ''' <summary>
    ''' Main form that hosts the status label and progress bar; it must be set before this form
    ''' loads, because UpdateStatusBarTotal already dereferences it during Load.
    ''' </summary>
    Public Shared o_frmMain As frmMain

    ''' <summary>
    ''' Nodes queued for checking, assigned from JsonBookmarks.listCheckedNodesEdgeChrome; the count
    ''' sets the progress maximum and the status total, and an empty list remains if the bookmark
    ''' file is missing.
    ''' </summary>
    Private listCheckedNodesEdge As New List(Of Node)
    Private listCheckedNodesChrome As New List(Of Node)

    ''' <summary>
    ''' A new source is created by each ReadyCheck and cancelled by the Stop button, by closing the
    ''' form and by CheckStopped.
    ''' </summary>
    Dim cancellationTokenSource As CancellationTokenSource

    ''' <summary>
    ''' Completed-node counter, incremented with Interlocked from parallel workers and reset to zero
    ''' by StopCheck.
    ''' </summary>
    Dim progressValue As Integer
    ''' <summary>
    ''' Per-request timeout passed to IsURLAccessible, read from the options in ReadyCheck.
    ''' </summary>
    Dim timeout As Byte
    ''' <summary>
    ''' Caps the parallelism of a check; as a Byte the option must be 0 to 255, otherwise CByte in
    ''' ReadyCheck throws OverflowException.
    ''' </summary>
    Dim threadNumber As Byte

    ''' <summary>
    ''' Tree of the selected tab; it stays Nothing when neither bookmark file exists, and
    ''' SetControlStatus then disables everything except Options.
    ''' </summary>
    Private currentAdvTree As AdvTree

    Private curSelectedTabText As String
    ''' <summary>
    ''' Stays False until Load has built both trees, so tab-change events raised during setup are
    ''' ignored.
    ''' </summary>
    Private isInitialized As Boolean

    ''' <summary>
    ''' True from ReadyCheck to StopCheck; Activated and SetControlStatus read it to keep a running
    ''' check's controls locked.
    ''' </summary>
    Private checkRunning As Boolean

    ' Flag variables
    Private checkingAll As Boolean

    ''' <summary>
    ''' English defaults; when the UI language is not en_US, MultiLanguage passes each one with its
    ''' text ID to StringUpdateLangText.
    ''' </summary>
    Dim strDeleteConfirmMsg As String = "Delete selected items?"
    Dim strTotalLabel As String = "Total"
    Dim strCheckingFavoritesMsg As String = "Checking Favorites.."
    Dim strConnectingMsg As String = "Connecting.."
    Dim strCheckButtonText As String = "Check"
    Dim strStoppingThreadsMsg As String = "Stopping Threads.."
    Dim strStopButtonText As String = "Stop"
    Dim strCheckCompletedMsg As String = "Check completed"

    ' Message dialogs
    Dim strDeleteToRecycleBinConfirmMsg As String = "Delete selected items to Recycle Bin?"
    Dim strRemovingToRecycleBinMsg As String = "Removing to Recycle Bin.."
    Dim strRemovingMsg As String = "Removing.."
    Dim strMovingFilesMsg As String = "Moving Files.."
    Dim strMoveFilesToMsg As String = "Moving Files to"
    Dim strSaveHostsMappingMsg As String = "Saving HostsMapping.."
    Dim strSettingCompletedMsg As String = "Setting Completed"
    Dim strBookmarkSyncWarningMsg As String = "Please ensure browser is closed before performing this operation"
    Dim strSkippedText As String = "Skipped"

    ''' <summary>
    ''' One JsonBookmarks per browser, owning the tree it fills; it stays Nothing when that
    ''' browser's file is missing, and its tab is then hidden, so the Delete handler can never reach
    ''' it.
    ''' </summary>
    Private o_EdgeJsonBookmarks As JsonBookmarks
    Private o_ChromeJsonBookmarks As JsonBookmarks
    ''' <summary>
    ''' Texts are localized and controls laid out before the trees are filled, and isInitialized is
    ''' raised only after both trees exist.
    ''' </summary>
    Private Sub FrmFavoritesChecker_Load(sender As Object, e As EventArgs) Handles Me.Load
        MultiLanguage()

        SetControlProperty()

        ' ServicePointManager.SecurityProtocol is process-wide, so these protocols apply to every
        ' later .NET web request in the application, including the URL checks.
        Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12 Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls Or SecurityProtocolType.Ssl3

        ' With the Tag at "Expand", the first click of sbToggle takes the collapse branch.
        sbToggle.Tag = "Expand"

        ' Enable sorting
        atEdgeBookmarks.DeepSort = True
        atChromeBookmarks.DeepSort = True

        ' Initialize the Edge bookmarks
        IniEdgeJosnBookmarks()

        ' Initialize the Chrome bookmarks
        InitChromeJosnBookmarks()

        ' Windows Forms clamps Opacity to the range 0 to 1, so this shows the form fully opaque.
        Opacity = 100

        isInitialized = True

        ' Set the first tab as selected and update the current tree view control
        If SuperTabControl1.SelectedTab IsNot Nothing Then
            ' Maps the selected tab to its tree; a tab hidden for a missing file is never matched
            ' here.
            curSelectedTabText = SuperTabControl1.SelectedTab.Text
            If SuperTabControl1.SelectedTab Is stiEdgeChromium Then
                currentAdvTree = atEdgeBookmarks
            ElseIf SuperTabControl1.SelectedTab Is stiChrome Then
                currentAdvTree = atChromeBookmarks
            End If
        Else
            ' With no selected tab, the first visible tab is used, Edge before Chrome; if both are
            ' hidden, currentAdvTree remains Nothing.
            If stiEdgeChromium.Visible = True Then
                curSelectedTabText = stiEdgeChromium.Text
                currentAdvTree = atEdgeBookmarks
            ElseIf stiChrome.Visible = True Then
                curSelectedTabText = stiChrome.Text
                currentAdvTree = atChromeBookmarks
            End If
        End If

        ' Lets pending window messages, such as painting, run before the totals and control states
        ' are computed.
        Application.DoEvents()

        UpdateStatusBarTotal()

        SetControlStatus()
    End Sub

    ''' <summary>
    ''' Runs only for a language other than en_US; the name, date, type and response columns of both
    ''' trees share the same text IDs.
    ''' </summary>
    Private Sub MultiLanguage()
        If SOLVIREX.MultiLanguage.CurrentLanguage <> SOLVIREX.MultiLanguage.LanguageType.en_US.ToString Then
            ' Column headers
            SOLVIREX.MultiLanguage.ComponentUpdateLangText(chEdgeName, 6)
            SOLVIREX.MultiLanguage.ComponentUpdateLangText(chEdgeCreationDate, 1498)
            SOLVIREX.MultiLanguage.ComponentUpdateLangText(chEdgeType, 84)
            SOLVIREX.MultiLanguage.ComponentUpdateLangText(chEdgeResponse, 2494)

            SOLVIREX.MultiLanguage.ComponentUpdateLangText(chChromeName, 6)
            SOLVIREX.MultiLanguage.ComponentUpdateLangText(chChromeCreationDate, 1498)
            SOLVIREX.MultiLanguage.ComponentUpdateLangText(chChromeType, 84)
            SOLVIREX.MultiLanguage.ComponentUpdateLangText(chChromeResponse, 2494)

            ' Buttons
            SOLVIREX.MultiLanguage.ComponentUpdateLangText(btnxOptions, 136)
            SOLVIREX.MultiLanguage.ComponentUpdateLangText(btnxOpen, 102)
            SOLVIREX.MultiLanguage.ComponentUpdateLangText(btnxDelete, 89)
            SOLVIREX.MultiLanguage.ComponentUpdateLangText(btnxStartCheck, 2495)

            SOLVIREX.MultiLanguage.ComponentUpdateLangText(cbSelectAll, 2)

            ' TextBoxes
            SOLVIREX.MultiLanguage.TextBoxXWatermarkUpdateLangText(tbxFind, 870)

            ' Message dialogs
            SOLVIREX.MultiLanguage.StringUpdateLangText(strDeleteConfirmMsg, 1702)
            SOLVIREX.MultiLanguage.StringUpdateLangText(strTotalLabel, 24)
            SOLVIREX.MultiLanguage.StringUpdateLangText(strCheckingFavoritesMsg, 2502)
            SOLVIREX.MultiLanguage.StringUpdateLangText(strConnectingMsg, 2499)
            SOLVIREX.MultiLanguage.StringUpdateLangText(strCheckButtonText, 2495)
            SOLVIREX.MultiLanguage.StringUpdateLangText(strStoppingThreadsMsg, 2497)
            SOLVIREX.MultiLanguage.StringUpdateLangText(strStopButtonText, 28)
            SOLVIREX.MultiLanguage.StringUpdateLangText(strCheckCompletedMsg, 2498)

            ' Message dialogs
            SOLVIREX.MultiLanguage.StringUpdateLangText(strDeleteToRecycleBinConfirmMsg, 805)
            SOLVIREX.MultiLanguage.StringUpdateLangText(strRemovingToRecycleBinMsg, 202)
            SOLVIREX.MultiLanguage.StringUpdateLangText(strRemovingMsg, 197)
            SOLVIREX.MultiLanguage.StringUpdateLangText(strMovingFilesMsg, 206)
            SOLVIREX.MultiLanguage.StringUpdateLangText(strMoveFilesToMsg, 203)
            SOLVIREX.MultiLanguage.StringUpdateLangText(strSaveHostsMappingMsg, 2500)
            SOLVIREX.MultiLanguage.StringUpdateLangText(strSettingCompletedMsg, 934)

            SOLVIREX.MultiLanguage.StringUpdateLangText(strBookmarkSyncWarningMsg, 1907)

            ' Node status
            SOLVIREX.MultiLanguage.StringUpdateLangText(strSkippedText, 1034)
        End If
    End Sub
    ''' <summary>
    ''' Font sizes are set first so that sbToggle and cbSelectAll can then be placed 30 pixels
    ''' relative to tbxFind at the final size.
    ''' </summary>
    Private Sub SetControlProperty()
        SOLVIREX.FormSetting.SetFormAllControlsFontSize(Me)

        ' Positions sbToggle relative to tbxFind.
        SOLVIREX.FormSetting.ControlLocationFollowFront(sbToggle, tbxFind, 30)
        SOLVIREX.FormSetting.ControlLocationFollowFront(cbSelectAll, tbxFind, 30)

        ' Set the column widths for the AdvTree controls
        SOLVIREX.FormSetting.SetAdvTreeColumnWidths(atEdgeBookmarks, configKeyName, True)

        ' Set the node spacing and expand/collapse button images
        SOLVIREX.FormSetting.SetAdvTreeNodeSpacing(atEdgeBookmarks)

        ' Called before each tree's expand and checkbox images are set, once per tree.
        SOLVIREX.FormSetting.PrepareAdvTreeNodeHeightContext()

        SOLVIREX.FormSetting.SetAdvTreeExpandButtonImages(atEdgeBookmarks)
        SOLVIREX.FormSetting.SetAdvTreeCheckboxImages(atEdgeBookmarks)

        ' Set the column widths for the AdvTree controls
        SOLVIREX.FormSetting.SetAdvTreeColumnWidths(atChromeBookmarks, configKeyName, True)

        ' Set the node spacing and expand/collapse button images
        SOLVIREX.FormSetting.SetAdvTreeNodeSpacing(atChromeBookmarks)

        SOLVIREX.FormSetting.PrepareAdvTreeNodeHeightContext()

        SOLVIREX.FormSetting.SetAdvTreeExpandButtonImages(atChromeBookmarks)
        SOLVIREX.FormSetting.SetAdvTreeCheckboxImages(atChromeBookmarks)

        SOLVIREX.SetDotNetBar.SetSymbolIconColor(Me)
    End Sub
    ''' <summary>
    ''' Passing Nothing is harmless because the tab handler reads only SuperTabControl1, and this
    ''' resyncs currentAdvTree and the total whenever the form is reactivated.
    ''' </summary>
    Private Sub FrmFavoritesChecker_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        SuperTabControl1_SelectedTabChanged(Nothing, Nothing)

        ' A running check keeps its controls; CheckStopped resets them when it ends.
        If Not checkRunning Then StopCheck()
    End Sub

    ''' <summary>
    ''' Cancelling stops Parallel.ForEach from starting new nodes, but a request already in flight
    ''' still runs until its timeout.
    ''' </summary>
    Private Sub frmFavChecker_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' A check still running stops starting new links.
        If cancellationTokenSource IsNot Nothing Then cancellationTokenSource.Cancel()
        FormSetting.WriteAdvTreeColumnWidths(atEdgeBookmarks, configKeyName)
        FormSetting.WriteAdvTreeColumnWidths(atChromeBookmarks, configKeyName)
    End Sub
    ''' <summary>
    ''' checkingAll suppresses the SetControlStatus call that AfterCheck would make for every node,
    ''' so the counts are computed only once, after all nodes are set.
    ''' </summary>
    Private Sub cbSelectAll_Click(sender As Object, e As EventArgs) Handles cbSelectAll.Click
        checkingAll = True

        ' Call the function to recursively set the CheckState property for all visible nodes
        SOLVIREX.SetAdvTree.SetAllVisibleNodesChecked(currentAdvTree.Nodes, cbSelectAll.Checked)

        SetControlStatus()

        checkingAll = False
    End Sub
    ''' <summary>
    ''' Only the Default profile under LocalApplicationData is read; without that file the tab is
    ''' hidden and nothing else is initialized.
    ''' </summary>
    Private Sub IniEdgeJosnBookmarks()
        Dim filePath As String = String.Format("{0}\Microsoft\Edge\User Data\Default\Bookmarks",
                                 Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData))

        If Not System.IO.File.Exists(filePath) Then
            stiEdgeChromium.Visible = False
            Exit Sub
        End If

        ' Type, GUID and ID columns stay filled but hidden.
        chEdgeType.Visible = False
        chEdgeGuid.Visible = False
        chEdgeID.Visible = False

        ' Column 2 holds the creation date and is sorted as a date rather than as text.
        SOLVIREX.AdvTreeSpecialColumnSorter.SortDateSizeColumn(atEdgeBookmarks, 2, False, eSortDirection.None)

        o_EdgeJsonBookmarks = New JsonBookmarks(filePath, atEdgeBookmarks)
        o_EdgeJsonBookmarks.GetBookmarks()

        ' Edge's checking list comes from the bookmark loader.
        listCheckedNodesEdge = o_EdgeJsonBookmarks.listCheckedNodesEdgeChrome
    End Sub
    ''' <summary>
    ''' Mirrors IniEdgeJosnBookmarks for the Default Chrome profile.
    ''' </summary>
    Private Sub InitChromeJosnBookmarks()
        Dim filePath As String = String.Format("{0}\Google\Chrome\User Data\Default\Bookmarks",
                                 Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData))

        If Not System.IO.File.Exists(filePath) Then
            stiChrome.Visible = False
            Exit Sub
        End If

        chChromeType.Visible = False
        chChromeGuid.Visible = False
        chChromeID.Visible = False

        ' Column 2 holds the creation date and is sorted as a date rather than as text.
        SOLVIREX.AdvTreeSpecialColumnSorter.SortDateSizeColumn(atChromeBookmarks, 2, False, eSortDirection.None)

        o_ChromeJsonBookmarks = New JsonBookmarks(filePath, atChromeBookmarks)
        o_ChromeJsonBookmarks.GetBookmarks()

        ' Chrome's checking list comes from the bookmark loader.
        listCheckedNodesChrome = o_ChromeJsonBookmarks.listCheckedNodesEdgeChrome
    End Sub
    ''' <summary>
    ''' Options are modal, and their values take effect at the next ReadyCheck, not during a running
    ''' check.
    ''' </summary>
    Private Sub btnXOptions_Click(sender As Object, e As EventArgs) Handles btnxOptions.Click
        Dim o_frmFavCheckerOptions = New frmFavCheckerOptions
        o_frmFavCheckerOptions.ShowDialog()
    End Sub
    Private Sub btnxOpen_Click(sender As Object, e As EventArgs) Handles btnxOpen.Click
        ' Column 1 holds the URL, which is handed to the shell to open in the default handler.
        Process.Start(currentAdvTree.SelectedNode.Cells(1).Text)
    End Sub
    ''' <summary>
    ''' The Tag switches between "Start" and "Stop"; stopping only cancels and disables the button,
    ''' and the UI is reset later by CheckStopped once the workers have drained.
    ''' </summary>
    Private Sub btnXStartCheck_Click(sender As Object, e As EventArgs) Handles btnxStartCheck.Click
        If btnxStartCheck.Tag.ToString = "Start" Then
            btnxStartCheck.Tag = "Stop"

            If SuperTabControl1.SelectedTab Is stiEdgeChromium Then
                ' ReadyCheck must come first because it creates the token source read on the next
                ' line; column 6 receives the IP and column 7 the response.
                ReadyCheck(listCheckedNodesEdge.Count)

                CheckFavoritesAsync(listCheckedNodesEdge.ToArray, 6, 7, cancellationTokenSource.Token)
            ElseIf SuperTabControl1.SelectedTab Is stiChrome Then
                ReadyCheck(listCheckedNodesChrome.Count)

                ' Same as the Edge branch, for the Chrome list.
                CheckFavoritesAsync(listCheckedNodesChrome.ToArray, 6, 7, cancellationTokenSource.Token)
            End If
        Else
            If cancellationTokenSource IsNot Nothing Then
                cancellationTokenSource.Cancel()
            End If

            ' Stays disabled until CheckStopped calls StopCheck, whose SetControlStatus enables it
            ' again.
            btnxStartCheck.Enabled = False

            UpdateStatusText($"{curSelectedTabText} : {strStoppingThreadsMsg}")

            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Returns at once; the work runs in Task.Run, so each UI change is posted to the UI thread and
    ''' the end of the run is signalled by CheckStopped.
    ''' </summary>
    Public Sub CheckFavoritesAsync(Nodes As Node(),
                               IPColumnIndex As Byte,
                               ReponseColumnIndex As Byte,
                               CancellationToken As CancellationToken)

        ' Run the check logic in a background task
        Task.Run(Sub()
                     Dim workerThreads As Integer, completionPortThreads As Integer
                     ' Raises the pool minimum so that threadNumber workers start at once instead
                     ' of waiting for the pool's gradual thread injection; for example, a minimum
                     ' of 8 with threadNumber 20 becomes 20, while threadNumber 4 leaves it at 8.
                     ThreadPool.GetMinThreads(workerThreads, completionPortThreads)

                     ' Set the minimum number of threads if less than threadNumber
                     Dim desiredThreadCount As Integer = Math.Max(workerThreads, threadNumber)
                     If desiredThreadCount > workerThreads Then
                         ThreadPool.SetMinThreads(desiredThreadCount, completionPortThreads)
                     End If

                     Dim options As New ParallelOptions With {
                        .CancellationToken = CancellationToken,
                        .MaxDegreeOfParallelism = threadNumber
                    }

                     ' Cancellation ends ForEach with OperationCanceledException and node errors
                     ' are swallowed inside, so control always falls through to posting
                     ' CheckStopped.
                     Try
                         Parallel.ForEach(Nodes, options, Sub(node)
                                                              Try
                                                                  ' Column 1 holds the URL.
                                                                  Dim TargetURL As String = node.Cells(1).Text

                                                                  ' "http" covers https too; any other scheme, such as
                                                                  ' ftp or file, is marked Skipped, unchecked and
                                                                  ' counted without a request.
                                                                  If Not TargetURL.StartsWith("http", StringComparison.OrdinalIgnoreCase) Then
                                                                      UpdateNodeCellText(node, ReponseColumnIndex, strSkippedText)

                                                                      SafeInvoke(Sub()
                                                                                     SOLVIREX.SetAdvTree.SetNodeAsNormalElementStyle(node)

                                                                                     node.Checked = False
                                                                                 End Sub)

                                                                      ' A skipped node is counted here and then returns,
                                                                      ' so it is not counted again at the bottom.
                                                                      Interlocked.Increment(progressValue)

                                                                      ' Update progress bar
                                                                      UpdateProgressBar(progressValue)

                                                                      ' Shows done and total, for example "37 / 120".
                                                                      UpdateStatusText($"{progressValue} / {Nodes.Count}")

                                                                      Return
                                                                  End If

                                                                  ' The cell shows the connecting text while the
                                                                  ' request is pending and is then overwritten with
                                                                  ' the result.
                                                                  UpdateNodeCellText(node, ReponseColumnIndex, strConnectingMsg)

                                                                  ' Only the exact string "OK" counts as success; any
                                                                  ' other returned text is shown as the response and
                                                                  ' treated as a failure.
                                                                  Dim ping = SOLVIREX.InternetConnectionCheck.IsURLAccessible(TargetURL, timeout)

                                                                  UpdateNodeCellText(node, ReponseColumnIndex, ping)

                                                                  If ping = "OK" Then
                                                                      ' DNS resolution runs only for reachable links, on
                                                                      ' the same worker thread.
                                                                      Dim ipString = HostNameToIP(TargetURL)

                                                                      UpdateNodeCellText(node, IPColumnIndex, ipString)

                                                                      ' Passed links are restyled as normal and unchecked.
                                                                      SafeInvoke(Sub()
                                                                                     SOLVIREX.SetAdvTree.SetNodeAsNormalElementStyle(node)

                                                                                     node.Checked = False
                                                                                 End Sub)
                                                                  Else
                                                                      ' Failed links are styled critical and left checked,
                                                                      ' which is what makes them count toward enabling
                                                                      ' Delete.
                                                                      SafeInvoke(Sub()
                                                                                     SOLVIREX.SetAdvTree.SetNodeAsCriticalElementStyle(node)

                                                                                     node.Checked = True
                                                                                 End Sub)
                                                                  End If
                                                              Catch
                                                              End Try

                                                              ' Reached after success, after failure, or after a
                                                              ' swallowed exception, so every node that is started
                                                              ' is counted exactly once.
                                                              Interlocked.Increment(progressValue)

                                                              ' Update progress bar
                                                              UpdateProgressBar(progressValue)

                                                              UpdateStatusText($"{progressValue} / {Nodes.Count}")
                                                          End Sub)
                     Catch ex As OperationCanceledException
                         ' Handle cancellation (optional)
                     Catch ex As AggregateException
                         ' Handle other parallel execution errors (optional)
                     End Try

                     ' Check completed
                     SafeInvoke(AddressOf CheckStopped)
                 End Sub)

    End Sub
    ' Helper subs for UI updates
    Private Sub UpdateNodeCellText(node As Node, columnIndex As Integer, text As String)
        ' BeginInvoke posts without waiting, so a worker never blocks on the UI thread; the lambda
        ' captures node, column and text.
        If Me.InvokeRequired Then
            BeginInvoke(Sub() node.Cells(columnIndex).Text = text)
        Else
            node.Cells(columnIndex).Text = text
        End If
    End Sub
    ''' <summary>
    ''' The value stays within Maximum because ReadyCheck sets it to the count of the same list
    ''' whose array is being checked.
    ''' </summary>
    Private Sub UpdateProgressBar(value As Integer)
        If o_frmMain.InvokeRequired Then
            o_frmMain.BeginInvoke(Sub() o_frmMain.liPB.Value = value)
        Else
            o_frmMain.liPB.Value = value
        End If
    End Sub
    Private Sub UpdateStatusText(text As String)
        If o_frmMain.InvokeRequired Then
            o_frmMain.BeginInvoke(Sub() o_frmMain.liStatus.Text = text)
        Else
            o_frmMain.liStatus.Text = text
        End If
    End Sub
    ''' <summary>
    ''' Runs the action inline on the UI thread and otherwise posts it asynchronously.
    ''' </summary>
    Private Sub SafeInvoke(action As Action)
        If InvokeRequired Then
            BeginInvoke(action)
        Else
            action()
        End If
    End Sub
    ''' <summary>
    ''' checkRunning is set first so that the SetControlStatus at the end locks the UI; a fresh
    ''' token source makes each check cancellable on its own.
    ''' </summary>
    Private Sub ReadyCheck(CheckedCount As Integer)
        checkRunning = True

        cancellationTokenSource = New CancellationTokenSource()

        ' Display the progress-related controls in the status bar
        If o_frmMain.InvokeRequired Then
            o_frmMain.BeginInvoke(Sub()
                                      o_frmMain.liPB.Visible = True
                                      o_frmMain.liPB.TextVisible = True
                                      ' The maximum equals the number of nodes queued, so the bar
                                      ' is full when every node has been counted.
                                      o_frmMain.liPB.Maximum = CheckedCount
                                      o_frmMain.Bar2.Refresh()
                                      o_frmMain.liStatus.Text = $"{curSelectedTabText} : {strCheckingFavoritesMsg}"
                                  End Sub)
        Else
            o_frmMain.liPB.Visible = True
            o_frmMain.liPB.TextVisible = True
            o_frmMain.liPB.Maximum = CheckedCount
            o_frmMain.Bar2.Refresh()
            o_frmMain.liStatus.Text = $"{curSelectedTabText} : {strCheckingFavoritesMsg}"
        End If

        ' Settings are read now, so any change made in Options applies to this run.
        threadNumber = CByte(Module_FavCheckerOptions.FCThreadNumber)
        timeout = Module_FavCheckerOptions.FCTimeout

        If Me.btnxStartCheck.InvokeRequired Then
            Me.btnxStartCheck.BeginInvoke(Sub()
                                              btnxStartCheck.Text = strStopButtonText
                                              Me.btnxStartCheck.Tag = "Stop"
                                          End Sub)
        Else
            btnxStartCheck.Text = strStopButtonText
            Me.btnxStartCheck.Tag = "Stop"
        End If

        SetControlStatus()
    End Sub
    ''' <summary>
    ''' Resets the button, the progress bar and the counter so the next check starts from zero.
    ''' </summary>
    Private Sub StopCheck()
        checkRunning = False

        If Me.btnxStartCheck.InvokeRequired Then
            Me.btnxStartCheck.BeginInvoke(Sub()
                                              btnxStartCheck.Text = strCheckButtonText
                                              Me.btnxStartCheck.Tag = "Start"
                                          End Sub)
        Else
            btnxStartCheck.Text = strCheckButtonText
            Me.btnxStartCheck.Tag = "Start"
        End If

        ' Clear progress-related controls in the status bar
        If o_frmMain.InvokeRequired Then
            o_frmMain.BeginInvoke(Sub()
                                      o_frmMain.liPB.Visible = False
                                      o_frmMain.liPB.TextVisible = False
                                      o_frmMain.liPB.Text = ""
                                      o_frmMain.liPB.Value = 0
                                  End Sub)
        Else
            o_frmMain.liPB.Visible = False
            o_frmMain.liPB.TextVisible = False
            o_frmMain.liPB.Text = ""
            o_frmMain.liPB.Value = 0
        End If

        progressValue = 0

        SetControlStatus()
    End Sub
    ''' <summary>
    ''' Cancelling here is harmless after a normal finish; the summary then counts nodes using the
    ''' same arguments SetControlStatus uses for its checked-critical count.
    ''' </summary>
    Private Sub CheckStopped()
        If cancellationTokenSource IsNot Nothing Then
            cancellationTokenSource.Cancel()
        End If

        StopCheck()

        ' Update the status text
        Dim counts = SOLVIREX.SetAdvTree.GetAllNodeCounts(currentAdvTree.Nodes, True, True, False, False, -1, -1)

        UpdateStatusText($"{curSelectedTabText} : {strCheckCompletedMsg} - {counts.ToString}")
    End Sub
    Private Function HostNameToIP(url As String) As String
        Try
            Dim hostname As String = url

            ' Parse URL to extract hostname if possible
            Dim uri As Uri = Nothing
            If Uri.TryCreate(url, UriKind.Absolute, uri) AndAlso Not String.IsNullOrEmpty(uri.Host) Then
                ' IdnHost gives the punycode form that DNS expects for internationalized names.
                hostname = uri.IdnHost  ' handles punycode (internationalized domain names)
            End If

            ' Resolve hostname to IP addresses
            Dim hostEntry As IPHostEntry = Dns.GetHostEntry(hostname)
            ' Returns the first address, which may be IPv4 or IPv6; a lookup failure or an empty
            ' list yields "".
            If hostEntry.AddressList IsNot Nothing AndAlso hostEntry.AddressList.Length > 0 Then
                Return hostEntry.AddressList(0).ToString()
            End If
        Catch ex As Exception
            ' Resolution failures return an empty string
        End Try

        Return ""
    End Function

    ''' <summary>
    ''' The warning asks for the browser to be closed before its bookmark file is rewritten;
    ''' SetControlStatus runs whether or not the user confirms.
    ''' </summary>
    Private Sub btnXDelete_Click(sender As Object, e As EventArgs) Handles btnxDelete.Click
        If SuperTabControl1.SelectedTab Is stiEdgeChromium Then
            If MessageBox.Show($"{strBookmarkSyncWarningMsg}{Environment.NewLine}{strDeleteConfirmMsg}", My.Application.Info.Title, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                o_EdgeJsonBookmarks.RemoveCheckedItems()

                UpdateStatusBarTotal()
            End If
        ElseIf SuperTabControl1.SelectedTab Is stiChrome Then
            If MessageBox.Show($"{strBookmarkSyncWarningMsg}{Environment.NewLine}{strDeleteConfirmMsg}", My.Application.Info.Title, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                o_ChromeJsonBookmarks.RemoveCheckedItems()

                UpdateStatusBarTotal()
            End If
        End If

        SetControlStatus()
    End Sub
    ' Function to update the status bar total
    Private Sub UpdateStatusBarTotal()
        Dim CheckedCount As Integer = 0

        Dim text As String = curSelectedTabText

        ' Falls back to the live tab text if curSelectedTabText has not been set yet.
        If String.IsNullOrEmpty(text) AndAlso SuperTabControl1.SelectedTab IsNot Nothing Then
            text = SuperTabControl1.SelectedTab.Text
        End If

        ' The count follows currentAdvTree and falls back to the selected tab when neither tree
        ' matches.
        If currentAdvTree Is atEdgeBookmarks Then
            If listCheckedNodesEdge IsNot Nothing Then CheckedCount = listCheckedNodesEdge.Count
        ElseIf currentAdvTree Is atChromeBookmarks Then
            If listCheckedNodesChrome IsNot Nothing Then CheckedCount = listCheckedNodesChrome.Count
        Else
            If SuperTabControl1.SelectedTab Is stiEdgeChromium Then
                If listCheckedNodesEdge IsNot Nothing Then CheckedCount = listCheckedNodesEdge.Count
            ElseIf SuperTabControl1.SelectedTab Is stiChrome Then
                If listCheckedNodesChrome IsNot Nothing Then CheckedCount = listCheckedNodesChrome.Count
            End If
        End If

        Dim statusText As String
        If String.IsNullOrEmpty(text) Then
            statusText = $"{strTotalLabel} : {CheckedCount.ToString}"
        Else
            statusText = $" {text} : {strTotalLabel} : {CheckedCount.ToString}"
        End If

        If o_frmMain.InvokeRequired Then
            o_frmMain.BeginInvoke(Sub()
                                      o_frmMain.liStatus.Text = statusText
                                  End Sub)
        Else
            o_frmMain.liStatus.Text = statusText
        End If
    End Sub
    ''' <summary>
    ''' Skipped during Select All, which refreshes the controls once when it finishes.
    ''' </summary>
    Private Sub AdvTree_AfterCheck(sender As Object, e As AdvTreeCellEventArgs) Handles atEdgeBookmarks.AfterCheck, atChromeBookmarks.AfterCheck
        If checkingAll = False Then
            SetControlStatus()
        End If
    End Sub

    Private Sub AdvTree_SelectedIndexChanged(sender As Object, e As EventArgs) Handles atEdgeBookmarks.SelectedIndexChanged, atChromeBookmarks.SelectedIndexChanged
        SetControlStatus()
    End Sub

    ''' <summary>
    ''' Ignored before Load finishes; afterwards it updates the tab text, the tree, the total and
    ''' the control states together.
    ''' </summary>
    Private Sub SuperTabControl1_SelectedTabChanged(sender As Object, e As SuperTabStripSelectedTabChangedEventArgs) Handles SuperTabControl1.SelectedTabChanged
        If isInitialized = True AndAlso SuperTabControl1.SelectedTab IsNot Nothing Then
            curSelectedTabText = SuperTabControl1.SelectedTab.Text

            If SuperTabControl1.SelectedTab Is stiEdgeChromium Then
                currentAdvTree = atEdgeBookmarks
            ElseIf SuperTabControl1.SelectedTab Is stiChrome Then
                currentAdvTree = atChromeBookmarks
            End If

            UpdateStatusBarTotal()

            SetControlStatus()
        End If
    End Sub
    ''' <summary>
    ''' Debounce: every keystroke restarts the timer, so the search runs once typing pauses for the
    ''' interval set in SetControlStatus.
    ''' </summary>
    Private Sub tbxFind_TextChanged(sender As Object, e As EventArgs) Handles tbxFind.TextChanged
        TimerFindText.Stop()
        Application.DoEvents()
        TimerFindText.Start()
    End Sub
    Private Sub TimerFindText_Tick(sender As Object, e As EventArgs) Handles TimerFindText.Tick
        ' Stopped first so each pause triggers only one search; the returned count is shown on the
        ' box's custom button.
        TimerFindText.Stop()

        ' Search for the query in the TreeView
        tbxFind.ButtonCustom.Text = CStr(SOLVIREX.SetAdvTree.SearchAdvTree(currentAdvTree, tbxFind.Text))

        SetControlStatus()

    End Sub
    ''' <summary>
    ''' The Tag records the state to move to next, and the symbol is swapped to match it.
    ''' </summary>
    Private Sub sbToggle_Click(sender As Object, e As EventArgs) Handles sbToggle.Click
        If sbToggle.Tag.ToString = "Collapse" Then
            sbToggle.Tag = "Expand"

            currentAdvTree.ExpandAll()

            sbToggle.SymbolSet = DevComponents.DotNetBar.eSymbolSet.Material
            sbToggle.Symbol = ChrW(&HE316)
        Else
            sbToggle.Tag = "Collapse"

            currentAdvTree.CollapseAll()

            sbToggle.SymbolSet = DevComponents.DotNetBar.eSymbolSet.Material
            sbToggle.Symbol = ChrW(&HE313)
        End If
    End Sub
    ''' <summary>
    ''' Recomputes the enabled state of every control from node counts and checkRunning.
    ''' </summary>
    Private Sub SetControlStatus()
        If currentAdvTree Is Nothing Then
            btnxOptions.Enabled = True
            btnxDelete.Enabled = False
            btnxOpen.Enabled = False
            btnxStartCheck.Enabled = False

            sbToggle.Enabled = False
            cbSelectAll.Enabled = False

            tbxFind.Enabled = False

            Exit Sub
        End If

        Dim countsAll = SOLVIREX.SetAdvTree.GetAllNodeCounts(currentAdvTree.Nodes, False, False, False, False, -1, -1)
        Dim countsAllChecked = SOLVIREX.SetAdvTree.GetAllNodeCounts(currentAdvTree.Nodes, True, False, False, False, -1, -1)
        Dim countsCriticalChecked = SOLVIREX.SetAdvTree.GetAllNodeCounts(currentAdvTree.Nodes, True, True, False, False, -1, -1)
        Dim countsAllCheckedAndOpened = SOLVIREX.SetAdvTree.GetAllNodeCounts(currentAdvTree.Nodes, True, False, False, True, -1, -1)

        ' The search delay grows with tree size; 1200 nodes gives CInt(1.2) = 1 and so (1 + 1) *
        ' 100 = 200 ms, while 3500 gives CInt(3.5) = 4 and so 500 ms.
        TimerFindText.Interval = (CInt(countsAll / 1000) + 1) * 100

        If checkRunning = True Then
            ' While a check runs, the other browser's tab is disabled so currentAdvTree cannot
            ' change; btnxStartCheck is left enabled so it can act as Stop.
            If SuperTabControl1.SelectedTab Is stiEdgeChromium Then
                stiChrome.Enabled = False
            ElseIf SuperTabControl1.SelectedTab Is stiChrome Then
                stiEdgeChromium.Enabled = False
            End If
            btnxOptions.Enabled = False
            btnxDelete.Enabled = False
            btnxOpen.Enabled = False
            sbToggle.Enabled = False
            cbSelectAll.Enabled = False
            tbxFind.Enabled = False
            Exit Sub
        Else
            stiEdgeChromium.Enabled = True
            stiChrome.Enabled = True
            sbToggle.Enabled = True
            cbSelectAll.Enabled = True
            btnxOptions.Enabled = True

            ' Start, Find, Open and Delete all depend on at least one node being checked.
            If countsAllChecked > 0 Then
                btnxStartCheck.Enabled = True

                tbxFind.Enabled = True

                If countsAllCheckedAndOpened > 0 Then
                    btnxOpen.Enabled = True
                Else
                    btnxOpen.Enabled = False
                End If

                ' Delete needs checked nodes that a check has marked as failed.
                If countsCriticalChecked > 0 Then
                    btnxDelete.Enabled = True
                Else
                    btnxDelete.Enabled = False
                End If
            Else
                btnxDelete.Enabled = False
                btnxOpen.Enabled = False
                btnxStartCheck.Enabled = False

                tbxFind.Enabled = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' The Delete key reuses the Delete button's handler, including its confirmation.
    ''' </summary>
    Private Sub AdvTree_KeyDown(sender As Object, e As KeyEventArgs) Handles atEdgeBookmarks.KeyDown, atChromeBookmarks.KeyDown
        If e.KeyCode = Keys.Delete Then
            btnxDelete.PerformClick()
        End If
    End Sub
End Class
