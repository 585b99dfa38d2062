Imports Microsoft.Win32
Imports System.Security.AccessControl
Imports System.Security.Principal

Namespace SOLVIREX
''' <summary>
''' Write access to registry keys.
''' </summary>
Public Class RegistryPermission
    ''' <summary>
    ''' True when the key can be opened for writing, or does not exist.
    ''' </summary>
    Public Shared Function CanDeleteRegistryKey(RootKey As RegistryKey, SubKey As String) As Boolean
        Try
            Using key As RegistryKey = RootKey.OpenSubKey(SubKey, True)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Where the system keeps access lists, takes the key for the current user and grants (or takes
    ''' away) full control; returns whether the key can then be written.
    ''' </summary>
    Public Shared Function ChangeRegistryKeyPermission(RootKey As RegistryKey, SubKey As String, TakeOwnership As Boolean, Grant As Boolean) As Boolean
        Try
            Using key As RegistryKey = RootKey.OpenSubKey(SubKey, RegistryKeyPermissionCheck.ReadWriteSubTree, RegistryRights.ChangePermissions Or RegistryRights.TakeOwnership)
                If key IsNot Nothing Then
                    Dim user As String = WindowsIdentity.GetCurrent().Name
                    Dim security As RegistrySecurity = key.GetAccessControl()
                    If TakeOwnership Then security.SetOwner(New NTAccount(user))
                    Dim rule As New RegistryAccessRule(user, RegistryRights.FullControl, InheritanceFlags.ContainerInherit, PropagationFlags.None, AccessControlType.Allow)
                    If Grant Then security.AddAccessRule(rule) Else security.RemoveAccessRule(rule)
                    key.SetAccessControl(security)
                End If
            End Using
        Catch ex As Exception
            ' Systems without access lists end here.
        End Try
        Return CanDeleteRegistryKey(RootKey, SubKey)
    End Function
End Class
End Namespace
