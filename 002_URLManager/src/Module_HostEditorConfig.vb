Imports System.Environment
Module Module_HostEditorConfig
    ''' <summary>
    ''' The hosts file path is built from Environment.SystemDirectory, so it follows the Windows
    ''' system folder instead of a fixed drive letter.
    ''' </summary>
    Public hostsFile As String = $"{SystemDirectory}\drivers\etc\hosts"
    ''' <summary>
    ''' The caption of a new row until its host is typed; it is no domain, so a row left as it is gets
    ''' dropped.
    ''' </summary>
    Public strClickToAdd As String = "Click to add"
    ''' <summary>
    ''' The blocking address beside 0.0.0.0: a host pointed at it is not reached either.
    ''' </summary>
    Public strLoopbackIP As String = "127.0.0.1"
    ''' <summary>
    ''' Adding a host adds its twin with or without this prefix, built with strWwwHostFormat.
    ''' </summary>
    Public strWwwPrefix As String = "www."
    Public strWwwHostFormat As String = "www.{0}"
    Public Enum EnumHostStaus
        Blocked
        Accessible
        Unavailable
        Disabled
        Unknown
    End Enum

    ''' <summary>
    ''' This is kept under HKCU in configKeyName, and it reads as an empty string until something
    ''' has been stored.
    ''' </summary>
    Public Property OriginalNicNameDNS() As String
        Get
            Return SOLVIREX.OperateRegistry.REG_SZ_GetValue(Microsoft.Win32.Registry.CurrentUser, configKeyName, "OriginalNicNameDNS", "")
        End Get
        Set(ByVal value As String)
            SOLVIREX.OperateRegistry.REG_SZ_SetValue(Microsoft.Win32.Registry.CurrentUser, configKeyName, "OriginalNicNameDNS", value)
        End Set
    End Property
    ''' <summary>
    ''' This reads as False when the value has never been written.
    ''' </summary>
    Public Property OriginalDNSAutomatic() As Boolean
        Get
            Return SOLVIREX.OperateRegistry.REG_DWORD_Boolean_GetValue(Microsoft.Win32.Registry.CurrentUser, configKeyName, "OriginalDNSAutomatic", False)
        End Get
        Set(ByVal value As Boolean)
            SOLVIREX.OperateRegistry.REG_DWORD_Boolean_SetValue(Microsoft.Win32.Registry.CurrentUser, configKeyName, "OriginalDNSAutomatic", value)
        End Set
    End Property
    Public Property BackupHostsDir() As String
        Get
            ' When no backup directory is stored, backups go to the application's startup folder.
            Return SOLVIREX.OperateRegistry.REG_SZ_GetValue(Microsoft.Win32.Registry.CurrentUser, configKeyName, "Hostfile backup directory", Application.StartupPath)
        End Get
        Set(ByVal value As String)
            SOLVIREX.OperateRegistry.REG_SZ_SetValue(Microsoft.Win32.Registry.CurrentUser, configKeyName, "Hostfile backup directory", value)
        End Set
    End Property
End Module
