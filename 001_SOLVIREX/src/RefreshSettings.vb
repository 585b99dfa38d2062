Imports System.IO

Namespace SOLVIREX
''' <summary>
''' Makes the desktop shell pick up changed settings.
''' </summary>
Public Class RefreshSettings
    ''' <summary>
    ''' Ends the running Windows Explorer and starts it again; where no Explorer runs, nothing happens.
    ''' </summary>
    Public Shared Sub RestartExplorer()
        Dim explorers() As Process = Process.GetProcessesByName("explorer")
        If explorers.Length = 0 Then Exit Sub
        For Each explorer As Process In explorers
            Try
                explorer.Kill()
                explorer.WaitForExit(5000)
            Catch ex As Exception
            End Try
        Next
        Try
            Process.Start(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Windows), "explorer.exe"))
        Catch ex As Exception
        End Try
    End Sub
End Class
End Namespace
