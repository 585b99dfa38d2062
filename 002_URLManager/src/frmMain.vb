''' <summary>
''' The program's window: the bookmark checker and the hosts editor, each filling it, and the status bar
''' that the checker writes to.
''' </summary>
Public Class frmMain
    Private o_frmFavChecker As frmFavChecker
    Private o_frmHostEditor As frmHostEditor
    Private closingMain As Boolean

    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Text = appTitle

        ' The checker writes its status here from its own Load on, so the link comes first.
        frmFavChecker.o_frmMain = Me

        ' Both screens are MDI children, so that the checker's Activated handler runs when it is shown.
        o_frmHostEditor = New frmHostEditor With {.MdiParent = Me, .ControlBox = False, .WindowState = FormWindowState.Maximized}
        o_frmHostEditor.Show()
        o_frmFavChecker = New frmFavChecker With {.MdiParent = Me, .ControlBox = False, .WindowState = FormWindowState.Maximized}
        o_frmFavChecker.Show()
        AddHandler o_frmHostEditor.FormClosing, AddressOf Screen_FormClosing
        AddHandler o_frmFavChecker.FormClosing, AddressOf Screen_FormClosing
        tsbFavChecker.Checked = True
    End Sub

    Private Sub tsbFavChecker_Click(sender As Object, e As EventArgs) Handles tsbFavChecker.Click
        ShowScreen(o_frmFavChecker, tsbFavChecker)
    End Sub

    Private Sub tsbHostEditor_Click(sender As Object, e As EventArgs) Handles tsbHostEditor.Click
        ShowScreen(o_frmHostEditor, tsbHostEditor)
    End Sub

    Private Sub ShowScreen(screen As Form, button As ToolStripButton)
        screen.Activate()
        screen.WindowState = FormWindowState.Maximized
        tsbFavChecker.Checked = button Is tsbFavChecker
        tsbHostEditor.Checked = button Is tsbHostEditor
    End Sub

    ''' <summary>
    ''' The screens live as long as the window: Mono draws a close button for them although ControlBox is False.
    ''' </summary>
    Private Sub Screen_FormClosing(sender As Object, e As FormClosingEventArgs)
        e.Cancel = e.CloseReason = CloseReason.UserClosing AndAlso Not closingMain
    End Sub

    ''' <summary>
    ''' The screens are closed first, so that the column widths they save on FormClosed are kept.
    ''' </summary>
    Private Sub frmMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        closingMain = True
        For Each screen As Form In MdiChildren
            screen.Close()
        Next
    End Sub
End Class
