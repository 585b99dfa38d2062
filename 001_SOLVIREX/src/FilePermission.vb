Imports System.IO
Imports System.Security.AccessControl
Imports System.Security.Principal

Namespace SOLVIREX
''' <summary>
''' Write access to files and folders such as the system's hosts file.
''' </summary>
Public Class FilePermission
    ''' <summary>
    ''' True when the file (or folder) can be opened for writing, or is missing and its folder takes
    ''' new files.
    ''' </summary>
    Public Shared Function CanDeleteFileFolder(FileFolderPath As String) As Boolean
        Try
            If Directory.Exists(FileFolderPath) Then
                Dim probe As String = Path.Combine(FileFolderPath, Path.GetRandomFileName())
                File.WriteAllText(probe, "")
                File.Delete(probe)
                Return True
            End If
            If Not File.Exists(FileFolderPath) Then Return CanDeleteFileFolder(Path.GetDirectoryName(FileFolderPath))
            Using stream As FileStream = File.Open(FileFolderPath, FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Clears the read-only flag and, where the system keeps access lists, grants the current user full
    ''' control (or takes it away when Grant is False). Returns whether the path can then be written.
    ''' </summary>
    Public Shared Function ChangeFileDirPermission(FileFolderPath As String, IsDirectory As Boolean, Grant As Boolean) As Boolean
        Try
            If Not IsDirectory AndAlso File.Exists(FileFolderPath) Then
                File.SetAttributes(FileFolderPath, File.GetAttributes(FileFolderPath) And Not FileAttributes.ReadOnly)
            End If
            Dim rule As New FileSystemAccessRule(WindowsIdentity.GetCurrent().Name, FileSystemRights.FullControl, AccessControlType.Allow)
            If IsDirectory Then
                Dim security As DirectorySecurity = Directory.GetAccessControl(FileFolderPath)
                If Grant Then security.AddAccessRule(rule) Else security.RemoveAccessRule(rule)
                Directory.SetAccessControl(FileFolderPath, security)
            Else
                Dim security As FileSecurity = File.GetAccessControl(FileFolderPath)
                If Grant Then security.AddAccessRule(rule) Else security.RemoveAccessRule(rule)
                File.SetAccessControl(FileFolderPath, security)
            End If
        Catch ex As Exception
            ' Systems without access lists end here; the read-only flag is already cleared.
        End Try
        Return CanDeleteFileFolder(FileFolderPath)
    End Function
End Class
End Namespace
