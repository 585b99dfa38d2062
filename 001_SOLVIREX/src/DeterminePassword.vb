Namespace SOLVIREX
    Public Class DeterminePassword
        ''' <summary>
        ''' Opened or created once, when the class is first used, and shared by every method here;
        ''' each method except RemoveRegPwd treats Nothing as having no password stored.
        ''' </summary>
        Private Shared rk As Microsoft.Win32.RegistryKey = SoftwareInfo.softPrivacyMainKey.CreateSubKey(Obfuscation.StringDecoder.GetString(136))
        Public Shared Function DeterminePWD() As Boolean
            ' The prompt appears only when a non-empty password is stored and the
            ' MainProgramPasswordPass flag is False; otherwise access is granted at once.
            If IsSetedPwd() Then
                If Not MainProgramPasswordPass Then
                    Dim fp As New frmLoginPassword
                    fp.ShowDialog()
                    fp.Dispose()
                    ' The result is whatever pwdPass holds after the modal login dialog closes.
                    Return pwdPass
                End If
            End If
            Return True
        End Function
        Public Shared Function IsSetedPwd() As Boolean
            If rk IsNot Nothing Then
                If rk.GetValue(Obfuscation.StringDecoder.GetString(98), "").ToString <> "" Then
                    Return True
                End If
            End If
            Return False
        End Function
        Public Shared Function PwdIsRight(strPwd As String) As Boolean
            Dim strRegPwd As String = ""
            If rk IsNot Nothing Then strRegPwd = rk.GetValue(Obfuscation.StringDecoder.GetString(98), "").ToString
            ' The input is encrypted and compared with the stored text, so the stored value must
            ' come from the same EncryptCode used by WriteRegPwd; with nothing stored, only an
            ' empty input passes.
            If strRegPwd <> "" Then
                If MyClsDetermineRegister.MyClsEncrypt.EncryptCode(strPwd) = strRegPwd Then Return True Else Return False
            ElseIf strPwd = "" Then
                Return True
            End If
            Return False
        End Function
        Public Shared Function WriteRegPwd(strPwd As String) As Boolean
            Dim val As String = MyClsDetermineRegister.MyClsEncrypt.EncryptCode(strPwd)
            ' Both statements after Then belong to the single-line If, so True is returned only
            ' when the value was written.
            If rk IsNot Nothing Then rk.SetValue(Obfuscation.StringDecoder.GetString(98), val) : Return True
            Return False
        End Function
        Public Shared Function RemoveRegPwd() As Boolean
            Try
                ' A Nothing key or a missing value throws, and the catch turns either case into
                ' False.
                rk.DeleteValue(Obfuscation.StringDecoder.GetString(98))
                Return True
            Catch ex As Exception
            End Try
            Return False
        End Function
        Private Shared ReadOnly Property MainProgramPasswordPass As Boolean
            Get
                Return OperateRegistry.REG_DWORD_Boolean_GetValue(SoftwareInfo.softPrivacyMainKey, SoftwareInfo.configRootKeyName, Obfuscation.StringDecoder.GetString(113), False, False)
            End Get
        End Property
    End Class
End Namespace
