Imports System.IO

''' <summary>
''' The hosts file as plain text. Save writes the edited text back in the encoding the hosts editor
''' reads and writes; the editor reads the file again once this dialog closes.
''' </summary>
Public Class frmHostEditorFile
    Private Sub frmHostEditorFile_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Text = hostsFile
        Using sr As New StreamReader(hostsFile, System.Text.Encoding.Default)
            txtHosts.Text = sr.ReadToEnd()
        End Using
        txtHosts.Select(0, 0)
    End Sub

    Private Sub btnXSave_Click(sender As Object, e As EventArgs) Handles btnXSave.Click
        Try
            Using sw As New StreamWriter(hostsFile, False, System.Text.Encoding.Default)
                sw.Write(txtHosts.Text)
            End Using
            DialogResult = DialogResult.OK
            Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, appTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
