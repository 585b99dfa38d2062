''' <summary>
''' The options of the bookmark check: the timeout of each link and how many links are checked at once.
''' OK saves them for the next check; Cancel leaves them as they were.
''' </summary>
Public Class frmFavCheckerOptions
    Private Sub frmFavCheckerOptions_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        nudTimeout.Value = Math.Max(Module_FavCheckerOptions.FCTimeout, nudTimeout.Minimum)
        ' A stored number outside what the check accepts is shown within the box's bounds.
        nudThreadNumber.Value = Math.Min(Math.Max(Module_FavCheckerOptions.FCThreadNumber, nudThreadNumber.Minimum), nudThreadNumber.Maximum)
    End Sub

    Private Sub btnXOK_Click(sender As Object, e As EventArgs) Handles btnXOK.Click
        Module_FavCheckerOptions.FCTimeout = CByte(nudTimeout.Value)
        Module_FavCheckerOptions.FCThreadNumber = CInt(nudThreadNumber.Value)
    End Sub
End Class
