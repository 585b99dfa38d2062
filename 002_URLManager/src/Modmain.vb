' Child holds the text fields of one bookmark entry, and Module_Main starts the application by
' opening frmMain. Module_FavCheckerOptions exposes two settings stored as DWORD values under
' configKeyName in the current user's registry hive.
Imports Newtonsoft.Json

Public Class Child
    Public dateadded As String

    Public guid As String

    Public id As String

    Public name As String

    Public type As String

    Public url As String

    Public Sub New(date_added As String, guid As String, id As String, name As String, type As String, url As String)
        dateadded = date_added
        Me.guid = guid
        Me.id = id
        Me.name = name
        Me.type = type
        Me.url = url
    End Sub
End Class

Module Module_Main
    Public appTitle As String = My.Application.Info.Title
    Public configKeyName As String = SOLVIREX.SoftwareInfo.SubProgramRegistryConfigKey

    Public Sub Main()
        SOLVIREX.FormSetting.StartMainForm(Of frmMain)()
    End Sub

End Module

Module Module_FavCheckerOptions
    Public Enum EnumDeleteType
        RecycleBin
        InvalidURLDir
    End Enum
    ''' <summary>
    ''' Stored under the value name FC Timeout, with 5 passed as the fallback; the value read is
    ''' narrowed to Byte.
    ''' </summary>
    Property FCTimeout() As Byte
        Get
            Return SOLVIREX.OperateRegistry.REG_DWORD_GetValue(Microsoft.Win32.Registry.CurrentUser, configKeyName, "FC Timeout", 5)
        End Get
        Set(ByVal value As Byte)
            SOLVIREX.OperateRegistry.REG_DWORD_SetValue(Microsoft.Win32.Registry.CurrentUser, configKeyName, "FC Timeout", value)
        End Set
    End Property
    ''' <summary>
    ''' Same pattern under the value name FC Thread Number, also with a fallback of 5.
    ''' </summary>
    Property FCThreadNumber() As Integer
        Get
            Return SOLVIREX.OperateRegistry.REG_DWORD_GetValue(Microsoft.Win32.Registry.CurrentUser, configKeyName, "FC Thread Number", 5)
        End Get
        Set(ByVal value As Integer)
            SOLVIREX.OperateRegistry.REG_DWORD_SetValue(Microsoft.Win32.Registry.CurrentUser, configKeyName, "FC Thread Number", value)
        End Set
    End Property
End Module
