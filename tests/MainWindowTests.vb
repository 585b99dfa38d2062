Imports DevComponents.DotNetBar
Imports URLManager

Public Class MainWindowTests
    ''' <summary>
    ''' The window as Main starts it, without the message loop: both screens are loaded inside it and
    ''' the status bar shows the total that the checker writes.
    ''' </summary>
    <Fact>
    Public Sub MainWindowHoldsBothScreensAndShowsTheCheckerTotal()
        Dim data As String = NewTempFolder()
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", data)
        BookmarkFiles.Write(data, BookmarkFiles.Edge)
        Module_HostEditorConfig.hostsFile = Path.Combine(data, "hosts")
        File.WriteAllText(Module_HostEditorConfig.hostsFile, "127.0.0.1 localhost" & vbLf)

        Using AnswerMessageBoxes("OK")
            Dim main As New frmMain()
            main.Show()
            Try
                Assert.True(WaitUntil(Function() main.MdiChildren.Length = 2))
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
End Class
