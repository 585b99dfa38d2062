Imports Microsoft.Win32

Namespace SOLVIREX
''' <summary>
''' Reads and writes single registry values. A missing key or value reads as the default given.
''' </summary>
Public Class OperateRegistry

    Public Shared Function REG_DWORD_GetValue(RootKey As RegistryKey, SubKey As String, ValueName As String, DefaultValue As Integer) As Integer
        Return CInt(GetValue(RootKey, SubKey, ValueName, DefaultValue))
    End Function

    Public Shared Sub REG_DWORD_SetValue(RootKey As RegistryKey, SubKey As String, ValueName As String, Value As Integer)
        Using key As RegistryKey = RootKey.CreateSubKey(SubKey)
            key.SetValue(ValueName, Value, RegistryValueKind.DWord)
        End Using
    End Sub

    Public Shared Function REG_SZ_GetValue(RootKey As RegistryKey, SubKey As String, ValueName As String, DefaultValue As String) As String
        Return CStr(GetValue(RootKey, SubKey, ValueName, DefaultValue))
    End Function

    Public Shared Sub REG_SZ_SetValue(RootKey As RegistryKey, SubKey As String, ValueName As String, Value As String)
        Using key As RegistryKey = RootKey.CreateSubKey(SubKey)
            key.SetValue(ValueName, Value, RegistryValueKind.String)
        End Using
    End Sub

    ''' <summary>
    ''' Booleans are kept as DWORD 1 or 0; any value other than 0 reads as True.
    ''' </summary>
    Public Shared Function REG_DWORD_Boolean_GetValue(RootKey As RegistryKey, SubKey As String, ValueName As String, DefaultValue As Boolean) As Boolean
        Return REG_DWORD_GetValue(RootKey, SubKey, ValueName, If(DefaultValue, 1, 0)) <> 0
    End Function

    Public Shared Sub REG_DWORD_Boolean_SetValue(RootKey As RegistryKey, SubKey As String, ValueName As String, Value As Boolean)
        REG_DWORD_SetValue(RootKey, SubKey, ValueName, If(Value, 1, 0))
    End Sub

    ''' <summary>
    ''' Deletes the subkey with everything under it; a missing subkey is not an error.
    ''' </summary>
    Public Shared Sub REG_DeleteSubKey(RootKey As RegistryKey, SubKey As String)
        RootKey.DeleteSubKeyTree(SubKey, False)
    End Sub

    Private Shared Function GetValue(RootKey As RegistryKey, SubKey As String, ValueName As String, DefaultValue As Object) As Object
        Using key As RegistryKey = RootKey.OpenSubKey(SubKey)
            If key Is Nothing Then Return DefaultValue
            Return key.GetValue(ValueName, DefaultValue)
        End Using
    End Function
End Class
End Namespace
