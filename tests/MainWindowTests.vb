Imports DevComponents.DotNetBar
Imports URLManager

Public Class MainWindowTests
    Public Sub New()
        Dim data As String = NewTempFolder()
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", data)
        BookmarkFiles.Write(data, BookmarkFiles.Edge)
        Module_HostEditorConfig.hostsFile = Path.Combine(data, "hosts")
        File.WriteAllText(Module_HostEditorConfig.hostsFile, "127.0.0.1 localhost" & vbLf)
    End Sub

    ''' <summary>
    ''' The window as Main starts it, without the message loop: both screens are loaded inside it and
    ''' the status bar shows the total that the checker writes.
    ''' </summary>
    <Fact>
    Public Sub MainWindowHoldsBothScreensAndShowsTheCheckerTotal()
        Using AnswerMessageBoxes("OK")
            Dim main As frmMain = OpenMain()
            Try
                Dim checker As frmFavChecker = main.MdiChildren.OfType(Of frmFavChecker).Single()
                Dim editor As frmHostEditor = main.MdiChildren.OfType(Of frmHostEditor).Single()
                Assert.True(checker.Visible AndAlso editor.Visible)
                Assert.Same(main, frmFavChecker.o_frmMain)
                Assert.Equal(1, editor.atHostEditor.Nodes.Count)
                Assert.False(Member(Of SuperTabItem)(checker, "stiChrome").Visible)
                Assert.Equal(" Edge Chromium : Total : 4", main.liStatus.Text)
            Finally
                main.Close()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' A screen shown from the toolstrip covers the whole MDI client. Mono draws close, minimize and restore
    ''' buttons for the screen on show; the screen stays open, and its toolstrip button shows it again filling the window.
    ''' </summary>
    <Fact>
    Public Sub ScreensClosedOrRestoredFromMonosStripComeBackFillingTheWindow()
        Using AnswerMessageBoxes("OK")
            Dim main As frmMain = OpenMain()
            Try
                Dim checker As frmFavChecker = main.MdiChildren.OfType(Of frmFavChecker).Single()
                Dim editor As frmHostEditor = main.MdiChildren.OfType(Of frmHostEditor).Single()
                Dim client As MdiClient = main.Controls.OfType(Of MdiClient).Single()
                main.tsbHostEditor.PerformClick()
                main.tsbFavChecker.PerformClick()
                Assert.True(checker.Bounds.Contains(client.ClientRectangle))
                checker.Close()
                main.tsbHostEditor.PerformClick()
                editor.WindowState = FormWindowState.Normal
                main.tsbFavChecker.PerformClick()
                Assert.False(checker.IsDisposed)
                Assert.Same(checker, main.ActiveMdiChild)
                Assert.Equal(FormWindowState.Maximized, checker.WindowState)
                main.tsbHostEditor.PerformClick()
                Assert.Same(editor, main.ActiveMdiChild)
                Assert.Equal(FormWindowState.Maximized, editor.WindowState)
            Finally
                main.Close()
            End Try
        End Using
    End Sub
End Class
