' Displays text in a dark-styled box and closes when its button is clicked; on load the close
' button's caption is translated unless the current language is en_US.
Namespace SOLVIREX
Public Class frmPowerShellOut

    Private Sub frmPowerShellOut_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        '更新語系
        Call MultiLanguage()
    End Sub

    '多國語系化
    Private Sub MultiLanguage()
        ' Compares against the enum member's name string, so en_US leaves the button caption as
        ' designed.
        If SOLVIREX.MultiLanguage.CurrentLanguage = SOLVIREX.MultiLanguage.LanguageType.en_US.ToString Then Exit Sub

        SOLVIREX.MultiLanguage.ComponentUpdateLangText(btnXClose, SOLVIREX.MultiLanguage.FormComponent.Button)
    End Sub

    Private Sub txtPSOut_TextChanged(sender As Object, e As EventArgs) Handles txtPSOut.TextChanged
        ' Colors are reapplied on every text change.
        txtPSOut.BackColor = Color.FromArgb(1, 36, 86)
        txtPSOut.ForeColor = SystemColors.Window
    End Sub

    Private Sub btnXClose_Click(sender As Object, e As EventArgs) Handles btnXClose.Click
        Me.Close()
    End Sub
End Class
End Namespace
