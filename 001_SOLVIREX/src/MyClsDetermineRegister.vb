Imports System.Security.Cryptography
Imports System.IO
Imports System.Text
Imports Microsoft.Win32

Namespace SOLVIREX
Public Class MyClsDetermineRegister
    Enum EnumRegisterStatus
        Registered = 0
        Expired = 1
    End Enum

    Enum EnumVerifySeverResult
        SubscriptionExpired = 0
        SubscriptionAvailable = 1
    End Enum
    Private Class MyClsDetermineExpired
        ''' <summary>
        ''' Captured once, when the class is first used, as a yyyy-MM-dd string, so a process that
        ''' runs past midnight keeps comparing against the day it started.
        ''' </summary>
        Private Shared strNowDay As String = Today.ToString("yyyy-MM-dd")
        Private Shared strStartDay As String

        Private Shared encryptedStartDay As String
        Private Shared rk As RegistryKey = SoftwareInfo.softPrivacyMainKey.CreateSubKey("Privacy")
        ''' <summary>
        ''' Returns True when the trial is over. On first run it stores today's date, shifted by
        ''' Encode at depth 5, as the trial start and sets byteRemainDays to the full ExpiredDays.
        ''' Any path that reaches End Function without a Return yields the Boolean default, False.
        ''' </summary>
        Public Shared Function IsExpired(ByVal ExpiredDays As Byte) As Boolean
            ' Once set, the stored flag ends the trial permanently; only DetermineRegistered
            ' clears it, after a successful registration check.
            If TrialExpired = True Then Return True
            encryptedStartDay = TrialDate
            If encryptedStartDay = "" Then
                ' Digits and '-' have character codes 45 to 57, so a shift of 5 gives 50 to 62,
                ' which never reaches the 255 wrap in Encode.
                TrialDate = Encode(strNowDay, 5)
                byteRemainDays = ExpiredDays
            Else
                Try
                    strStartDay = Decode(encryptedStartDay, 5)
                    byteRemainDays = RemainDays(ExpiredDays, strStartDay, strNowDay)
                    ' A zero-padded yyyy-MM-dd string sorts in the same order as the date, so a
                    ' plain string comparison catches a clock set back before the stored start.
                    If byteRemainDays <= 0 OrElse strNowDay < strStartDay Then
                        TrialExpired = True
                        Return True
                    End If
                Catch ex As Exception
                    ' A stored value that does not decode to a parseable date is deleted, and this
                    ' call returns False. The next call then finds no date and starts the trial
                    ' again from today.
                    TrialDate = ""
                End Try
            End If
        End Function
        ''' <summary>
        ''' Counts whole days from StartDay to NowDay and subtracts them from ExpiredDays, never
        ''' returning below 0. For example, with 20 days and a start 5 days ago the result is 15;
        ''' with a start 25 days ago it is 20 − 25 = −5, clamped to 0. ParseExact throws on a
        ''' malformed string, and IsExpired catches that.
        ''' </summary>
        Private Shared Function RemainDays(ByVal ExpiredDays As Byte, ByVal StartDay As String, ByVal NowDay As String) As Integer
            Dim StartD As Date = Date.ParseExact(StartDay, "yyyy-MM-dd", Nothing)
            Dim NowD As Date = Date.ParseExact(NowDay, "yyyy-MM-dd", Nothing)
            Dim spanTmp As TimeSpan = NowD.Subtract(StartD)
            Dim iSpan As Integer = spanTmp.Days
            Dim remains As Integer = ExpiredDays - iSpan
            If remains <= 0 Then Return 0
            Return ExpiredDays - iSpan
        End Function

    End Class

    ''' <summary>
    ''' A keyed substitution over a fixed 94-character alphabet. The constructor derives the key and
    ''' builds the rotated alphabet rows; Encrypt then maps each character through them. The
    ''' instance fields are working state that Encrypt overwrites on every call.
    ''' </summary>
    Public Class MyClsEncrypt

        Dim lcw As Integer
        Dim ls2e As Integer
        Dim lam As Integer
        Dim mp As Integer
        Dim matrix As String
        Dim mov1 As String
        Dim mov2 As String
        Dim codeWord As String
        Dim cwl As String
        Dim encryptedString As String
        Dim encryptedLetter As String
        Dim strCryptMatrix(97) As String
        ''' <summary>
        ''' The key is EncryptCode applied to a fixed prefix, then the version word, then the
        ''' caller's word, so a change in any of the three gives a different key.
        ''' </summary>
        Public Sub New(ByVal strCodeWord As String, ByVal TopFourVersionInclude_v As String)
            codeWord = EncryptCode("Robin" + TopFourVersionInclude_v + strCodeWord)
            matrix = " {}|:%+-=,./?@#$&^_*()[]<>;!'`~""" & "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz"
            Dim i As Integer = 1
            lam = Len(matrix)
            strCryptMatrix(1) = matrix
            ' Row k is row k−1 rotated left by one place, so row k is the alphabet rotated by k−1
            ' and starts with the alphabet's k-th character. Rows 1 to 94 of the array are used.
            For k = 2 To lam
                mov1 = Left(strCryptMatrix(i), 1)
                mov2 = Right(strCryptMatrix(i), lam - 1)
                strCryptMatrix(k) = mov2 & mov1
                i = i + 1
            Next
        End Sub

        '合并进行加密运算   
        Public Shared Function EncryptCode(ByVal strEncrypted As String) As String
            Try
                Dim md As New MD5CryptoServiceProvider()
                Dim encoder As New UTF8Encoding()
                Dim strEncode As String = ""
                Dim s As Byte
                For Each s In md.ComputeHash(encoder.GetBytes(strEncrypted))
                    strEncode = strEncode & s.ToString()
                Next

                Return ROT13Encode(strEncode)
            Catch
            End Try

            Return strEncrypted
        End Function
        '只加密Letter，不含数字
        Private Shared Function ROT13Encode(ByVal InputText As String) As String

            '将一个文本用简单的ROT13加密
            Dim intAsciiValue As Integer
            Dim ResultText As String
            Dim intPosition As Integer

            ResultText = ""

            '开始循环将整个文本进行ROT13加密

            For intPosition = 0 To (InputText.Length - 1)

                '现逐次获取一个字符并取得其ASCII值
                intAsciiValue = Microsoft.VisualBasic.Asc(Convert.ToChar(InputText.Substring(intPosition, 1)))

                '若其为以下范围就转大26个文字
                If (intAsciiValue >= 97 And intAsciiValue <= 109) Then
                    intAsciiValue = intAsciiValue + 13
                ElseIf (intAsciiValue >= 110 And intAsciiValue <= 122) Then
                    intAsciiValue = intAsciiValue - 13
                ElseIf (intAsciiValue >= 65 And intAsciiValue <= 77) Then
                    intAsciiValue = intAsciiValue + 13
                ElseIf (intAsciiValue >= 78 And intAsciiValue <= 90) Then
                    intAsciiValue = intAsciiValue - 13
                End If


                '把已进行ROT13加密的字符附在结果上
                ResultText = ResultText & ChrW(intAsciiValue)

            Next

            ROT13Encode = ResultText

        End Function


        ''' <summary>
        ''' For each plaintext character at alphabet position mp, it finds the row whose character
        ''' at mp equals the current key character. It then outputs that row's first character,
        ''' which is alphabet character (key − mp) mod 94 in 0-based terms. The key is used
        ''' cyclically.
        ''' </summary>
        Public Function Encrypt(ByVal strEncrypted As String) As String
            Try
                Dim m_Num2 As String
                Dim strWord As String = strEncrypted
                Dim i As Integer
                Dim j As Integer

                ls2e = strEncrypted.Length
                lcw = codeWord.Length
                encryptedLetter = ""
                encryptedString = ""
                j = 1
                ' The loop stops before the last character, so the final character only pads the
                ' input. GetEncryptedRegisterCode relies on this to get one output character for
                ' each of the five in a group.
                For i = 1 To ls2e - 1
                    m_Num2 = Mid$(strWord, i, 1)
                    ' A character outside the alphabet gives mp = 0, and Mid$ then throws. The
                    ' Catch turns that into an empty result, which matches no license group.
                    mp = InStr(1, matrix, m_Num2)
                    cwl = Mid$(codeWord, j, 1)
                    For a = 1 To lam
                        If Mid$(strCryptMatrix(a), mp, 1) = cwl Then
                            encryptedLetter = Left$(strCryptMatrix(a), 1)
                            encryptedString = encryptedString & encryptedLetter
                            Exit For
                        End If
                    Next
                    j = j + 1
                    If j > lcw Then
                        j = 1
                    End If
                Next
                Return encryptedString
            Catch
            End Try
            Return ""
        End Function
    End Class
#Region "ROT13 编代码函数"
    ''' <summary>
    ''' Adds Depth to each character code, wrapping by subtracting 255. A Depth of 0 becomes 40 and
    ''' anything above 254 becomes 254. Because Depth is ByRef, that change is written back to a
    ''' variable passed by the caller.
    ''' </summary>
    Private Shared Function Encode(ByRef Data As String, Optional ByRef Depth As Short = 0) As String
        Dim strTmp As String
        Dim dtmp As String
        Dim Result As String = ""
        Dim intTmp As Integer
        Dim x As Integer

        For x = 1 To Len(Data)
            strTmp = Mid(Data, x, 1)
            intTmp = Asc(strTmp)
            If Depth = 0 Then
                Depth = 40
            ElseIf Depth > 254 Then
                Depth = 254
            End If
            intTmp = intTmp + Depth

            If intTmp > 255 Then
                intTmp = intTmp - 255
            End If

            dtmp = Chr(intTmp)
            Result = Result & dtmp

        Next
        Encode = Result
    End Function

    ''' <summary>
    ''' Reverses Encode by subtracting Depth and adding 255 when the code goes below 0, with the
    ''' same Depth defaults and the same ByRef write-back.
    ''' </summary>
    Private Shared Function Decode(ByRef Data As String, Optional ByRef Depth As Short = 0) As String
        Dim strTmp As String
        Dim dtmp As String
        Dim Result As String = ""
        Dim intTmp As Integer
        Dim x As Integer

        For x = 1 To Len(Data)
            strTmp = Mid(Data, x, 1)
            intTmp = Asc(strTmp)
            If Depth = 0 Then
                Depth = 40
            ElseIf Depth > 254 Then
                Depth = 254
            End If
            intTmp = intTmp - Depth

            If intTmp < 0 Then
                intTmp = intTmp + 255
            End If

            dtmp = Chr(intTmp)
            Result = Result & dtmp
        Next
        Decode = Result
    End Function
#End Region '/ROT13 编代码函数
    ''' <summary>
    ''' Filled in by Registered and later read by VerifyCodeFromSever, so the server check only
    ''' sends real values after DetermineRegistered has run.
    ''' </summary>
    Private Shared licenseCode As String
    Private Shared licenseEmail As String

    Private Shared version10Words As String = "Vcx4"
    Private Shared version11Words As String = "Vcx4"
    Private Shared versionAllWords As String = "VcxF"

    ''' <summary>
    ''' Reads the stored name, code and email. Registration needs a non-empty name and a code
    ''' holding four 5-character groups at offsets 0, 6, 12 and 18. The separators at 5, 11 and 17
    ''' are never checked, and a code shorter than 23 characters fails in Substring. The code is
    ''' accepted if any one of the version words validates it.
    ''' </summary>
    Private Shared Function Registered() As Boolean
        Dim strStringCodeUserName As String = RegisterUserName
        licenseCode = RegisterCode
        licenseEmail = RegisterEmail
        If licenseCode = "" OrElse strStringCodeUserName = "" Then Return False
        Dim bAccess As Boolean
        Dim TXTNO1 As String
        Dim TXTNO2 As String
        Dim TXTNO3 As String
        Dim TXTNO4 As String
        Try
            TXTNO1 = licenseCode.Substring(0, 5)
            TXTNO2 = licenseCode.Substring(6, 5)
            TXTNO3 = licenseCode.Substring(12, 5)
            TXTNO4 = licenseCode.Substring(18, 5)
        Catch
            Return False
        End Try

        '检查授权码是否是正确运算得出的
        bAccess = CodeIsEqual(versionAllWords, TXTNO1, TXTNO2, TXTNO3, TXTNO4)
        If bAccess = False Then
            bAccess = CodeIsEqual(version11Words, TXTNO1, TXTNO2, TXTNO3, TXTNO4)
        End If
        If bAccess = False Then
            bAccess = CodeIsEqual(version10Words, TXTNO1, TXTNO2, TXTNO3, TXTNO4)
        End If
        Return bAccess
    End Function


    ''' <summary>
    ''' The fourth group must equal the upper-cased encryption of the third group, keyed by the
    ''' first two groups plus the version word. The comparison is case-sensitive, so a lower-case
    ''' fourth group always fails.
    ''' </summary>
    Private Shared Function CodeIsEqual(ByVal CodeWord As String, ByVal TXTNO1 As String, ByVal TXTNO2 As String, ByVal TXTNO3 As String, ByVal TXTNO4 As String) As Boolean
        Dim pencrypted As String = GetEncryptedRegisterCode(TXTNO1 & TXTNO2 & CodeWord, TXTNO3, CodeWord)
        If TXTNO4 <> pencrypted Then
            Return False
        Else
            Return True
        End If
    End Function

    Private Shared Function GetEncryptedRegisterCode(ByVal strCodeWord As String, ByVal NO3Code As String, ByVal CodeWord As String) As String

        Dim enc As New MyClsEncrypt(strCodeWord, CodeWord)
        ' The first character of the key, which is the first character of group 1, is appended
        ' only as padding. The loop in Encrypt skips it, so the output has five characters.
        Dim encryptedstring As String = enc.Encrypt(NO3Code & strCodeWord(0))
        Return encryptedstring.ToUpper

    End Function

    ''' <summary>
    ''' Returns "Registered", "Expired", or the remaining trial days as a number string, and callers
    ''' tell them apart by the text. A valid registration also clears any trial state. An expired
    ''' trial shows the message and exits the application before "Expired" is returned.
    ''' </summary>
    Public Shared Function DetermineRegistered() As String
        If Registered() = True Then
            TrialExpired = False
            TrialDate = ""
            Return EnumRegisterStatus.Registered.ToString()
        Else
            If MyClsDetermineExpired.IsExpired(20) Then
                ProcessTrialExpired(True)
                Return EnumRegisterStatus.Expired.ToString()
            Else
                Return byteRemainDays.ToString()
            End If
        End If
    End Function

    ''' <summary>
    ''' Set only inside IsExpired. When the stored start date fails to decode it keeps its previous
    ''' value, which starts at 0.
    ''' </summary>
    Private Shared byteRemainDays As Integer

    ''' <summary>
    ''' Each setter deletes its registry value when given an empty string. If a later write throws,
    ''' the earlier writes stay and the function returns False.
    ''' </summary>
    Public Shared Function WriteRegisterInfo(ByVal CodeValue As String, ByVal UserName As String, ByVal Email As String) As Boolean
        Try
            RegisterCode = CodeValue
            RegisterUserName = UserName
            RegisterEmail = Email
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 验证注册码是否有效
    '''   1.验证该Order订单的时期是否有效
    '''    1. 如果订单无效，则不再提示升级，直接推出时，记录"订单期已过，不能继续使用；不再提示升级。"
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function VerifyCodeFromSever() As EnumVerifySeverResult
        ' Goes on only when the reachability check returns an empty string. Any other result, or
        ' an empty server reply, falls through to report the subscription as available.
        If InternetConnectionCheck.IsURLAccessible(SoftwareInfo.getOrderDatePHPURL, 10) = "" Then
            Dim CustomerSubscriptionDate As String = SeverData.PostDataToPHP(SoftwareInfo.getOrderDatePHPURL, "order", licenseCode, "email", licenseEmail)
            If CustomerSubscriptionDate <> "" Then
                If CustomerSubscriptionDate = "ILLEGALCODE" Then
                    ProcessTrialExpired(False, True)
                Else
                    Dim OrderStartDate As String = ""
                    Dim SubscriptionDuration As String = ""
                    ' The server reply is expected as "start date,months". With fewer than two
                    ' parts the start date stays empty, Date.Parse fails, and the date check below
                    ' is skipped.
                    Dim split() As String = CustomerSubscriptionDate.Split(","c)
                    If split.Length >= 2 Then
                        OrderStartDate = split(0)
                        SubscriptionDuration = split(1)
                    End If
                    Dim Order_StartD As Date = Date.MinValue
                    Try
                        Order_StartD = Date.Parse(OrderStartDate)
                    Catch ex As Exception

                    End Try

                    If Order_StartD <> Date.MinValue Then
                        Dim DurationMonths As Integer = CInt(SubscriptionDuration)
                        ' For example, an order for 12 months counts as expired once today is
                        ' later than the start date plus 12 months.
                        If Now.Date > Order_StartD.AddMonths(DurationMonths) Then
                            ' The leading character of ProductVersion is dropped before it is
                            ' sent. When this version was released after the subscription ended,
                            ' the program wipes the registration and exits.
                            If MoreThanRleasedDate(Order_StartD, SoftwareInfo.ProductVersion.Remove(0, 1), DurationMonths) Then
                                ProcessTrialExpired(True)
                            End If
                            ' The message and the SubscriptionExpired result come only when the
                            ' stored flag was not already set, and that flag is stored before the
                            ' message is shown.
                            If Not SubscriptionExpired Then
                                SubscriptionExpired = True
                                Dim tmpstring As String = "Your subscription has expired"
                                If MultiLanguage.CurrentLanguage <> MultiLanguage.LanguageType.English.ToString Then
                                    MultiLanguage.StringUpdateLangText(tmpstring, 1883)
                                End If
                                Dim rslt As DialogResult = MessageBox.Show(tmpstring, My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Return EnumVerifySeverResult.SubscriptionExpired
                            End If
                        End If
                    End If
                End If
            End If
        End If

        SubscriptionExpired = False
        Return EnumVerifySeverResult.SubscriptionAvailable
    End Function
    ''' <summary>
    ''' Asks the server for the release date of the given version and returns True only if the
    ''' order's end date is earlier than that release date. An unparseable date leaves MinValue,
    ''' which no end date precedes. Any exception gives False.
    ''' </summary>
    Private Shared Function MoreThanRleasedDate(ByVal OrderDate As Date, ByVal CurrentVersion As String, ByVal subscriptionDurationMonths As Integer) As Boolean
        Try
            ' 如果 SubscriptioN使用该Order到期前的版本 则返回 True
            Dim CurrentVersionUpdateDate As String = SeverData.PostDataToPHP(SoftwareInfo.getVersionDatePHPURL, "version", CurrentVersion, "", "")
            If CurrentVersionUpdateDate <> "" Then
                Dim dtCurrent As Date = Date.MinValue
                Try
                    dtCurrent = Date.Parse(CurrentVersionUpdateDate)
                Catch ex As Exception

                End Try

                If OrderDate <> Date.MinValue Then
                    If OrderDate.AddMonths(subscriptionDurationMonths) < dtCurrent Then Return True
                End If
            End If

        Catch ex As Exception

        End Try
        Return False
    End Function
    ''' <summary>
    ''' Marks the trial expired, clears the trial date, user name, code and subscription flag, and
    ''' leaves the email in place. It shows whichever messages apply, opens the company page and
    ''' asks the application to exit. Application.Exit returns, so the calling method still runs to
    ''' its own Return.
    ''' </summary>
    Private Shared Sub ProcessTrialExpired(RealTrial As Boolean, Optional IllegalCode As Boolean = False)
        TrialExpired = True
        TrialDate = ""
        RegisterUserName = ""
        RegisterCode = ""
        SubscriptionExpired = False
        If RealTrial Then
            Dim tmpstring As String = "Your 20-days trial has expired"
            If MultiLanguage.CurrentLanguage <> MultiLanguage.LanguageType.English.ToString Then
                MultiLanguage.StringUpdateLangText(tmpstring, 1893)
            End If
            Dim rslt As DialogResult = MessageBox.Show(tmpstring, My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        If IllegalCode Then
            Dim strMessage As String = "Invalid registration"
            If MultiLanguage.CurrentLanguage <> MultiLanguage.LanguageType.English.ToString Then
                MultiLanguage.StringUpdateLangText(strMessage, 2000)
            End If
            MessageBox.Show(strMessage, My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        Try
            Process.Start(SoftwareInfo.CompanyURL)
        Catch
        End Try
        Application.Exit()
        Application.DoEvents()
        Exit Sub
    End Sub
    ''' <summary>
    ''' Stored as a DWORD under the Privacy subkey and read from the registry on every access, with
    ''' False when the value is missing.
    ''' </summary>
    Public Shared Property TrialExpired() As Boolean
        Get
            Dim strValue As Boolean = OperateRegistry.REG_DWORD_Boolean_GetValue(SoftwareInfo.softPrivacyMainKey, "Privacy", "TrialExpired", False, False)
            Return strValue
        End Get
        Set(ByVal value As Boolean)
            OperateRegistry.REG_DWORD_Boolean_SetValue(SoftwareInfo.softPrivacyMainKey, "Privacy", "TrialExpired", value, True, False)
        End Set
    End Property

    ''' <summary>
    ''' Kept under the configuration root key rather than Privacy, and assigning an empty string
    ''' deletes the value. The same holds for RegisterEmail and RegisterCode.
    ''' </summary>
    Public Shared Property RegisterUserName() As String
        Get
            Dim strValue As String = OperateRegistry.REG_SZ_GetValue(SoftwareInfo.softPrivacyMainKey, SoftwareInfo.configRootKeyName, "RUsn", "")
            Return strValue
        End Get
        Set(ByVal value As String)
            If value <> "" Then
                OperateRegistry.REG_SZ_SetValue(SoftwareInfo.softPrivacyMainKey, SoftwareInfo.configRootKeyName, "RUsn", value, False)
            Else
                OperateRegistry.REG_DeleteValue(SoftwareInfo.softPrivacyMainKey, SoftwareInfo.configRootKeyName, "RUsn")
            End If
        End Set
    End Property

    Public Shared Property RegisterEmail() As String
        Get
            Dim strValue As String = OperateRegistry.REG_SZ_GetValue(SoftwareInfo.softPrivacyMainKey, SoftwareInfo.configRootKeyName, "REmil", "")
            Return strValue
        End Get
        Set(ByVal value As String)
            If value <> "" Then
                OperateRegistry.REG_SZ_SetValue(SoftwareInfo.softPrivacyMainKey, SoftwareInfo.configRootKeyName, "REmil", value, False)
            Else
                OperateRegistry.REG_DeleteValue(SoftwareInfo.softPrivacyMainKey, SoftwareInfo.configRootKeyName, "REmil")
            End If
        End Set
    End Property

    Public Shared Property RegisterCode() As String
        Get
            Dim strValue As String = OperateRegistry.REG_SZ_GetValue(SoftwareInfo.softPrivacyMainKey, SoftwareInfo.configRootKeyName, "RegisterCode", "")
            Return strValue
        End Get
        Set(ByVal value As String)
            If value <> "" Then
                OperateRegistry.REG_SZ_SetValue(SoftwareInfo.softPrivacyMainKey, SoftwareInfo.configRootKeyName, "RegisterCode", value, False)
            Else
                OperateRegistry.REG_DeleteValue(SoftwareInfo.softPrivacyMainKey, SoftwareInfo.configRootKeyName, "RegisterCode")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Holds the Encode-shifted trial start date. Assigning an empty string deletes the value, and
    ''' reading then returns an empty string.
    ''' </summary>
    Public Shared Property TrialDate() As String
        Get
            Dim strValue As String = OperateRegistry.REG_SZ_GetValue(SoftwareInfo.softPrivacyMainKey, "Privacy", "TrialDate", "")
            Return strValue
        End Get
        Set(ByVal value As String)
            If value <> "" Then
                OperateRegistry.REG_SZ_SetValue(SoftwareInfo.softPrivacyMainKey, "Privacy", "TrialDate", value, False)
            Else
                OperateRegistry.REG_DeleteValue(SoftwareInfo.softPrivacyMainKey, "Privacy", "TrialDate")
            End If
        End Set
    End Property

    Public Shared Property SubscriptionExpired As Boolean
        Get
            Dim strValue As Boolean = OperateRegistry.REG_DWORD_Boolean_GetValue(SoftwareInfo.softPrivacyMainKey, "Privacy", "SubsExpired", False, False)
            Return strValue
        End Get
        Set(ByVal value As Boolean)
            OperateRegistry.REG_DWORD_Boolean_SetValue(SoftwareInfo.softPrivacyMainKey, "Privacy", "SubsExpired", value, True, False)
        End Set
    End Property


#Region "Remove Blocked for Quanoren Rundll32.exe && Adobe ActiveX"
    ''' <summary>
    ''' Reads the system hosts file and drops every line that is not a comment, contains the
    ''' loopback address and names either vendor host. Every other line, blank ones included, is
    ''' kept in order. The file is rewritten only when at least one such line was found.
    ''' </summary>
    Public Shared Sub UnBlockQuanorenFromHost()
        Dim bFound As Boolean = False
        Dim ReSetArray As New ArrayList()
        Dim strReSet As String = Environment.SystemDirectory & "\drivers\etc\hosts"
        Dim sr As New StreamReader(strReSet, System.Text.Encoding.Default)
        If sr IsNot Nothing Then
            Try
                Do While sr.Peek >= 0
                    Dim strLine As String = sr.ReadLine
                    If strLine <> "" Then
                        If Not strLine.StartsWith("#") AndAlso strLine.Contains("127.0.0.1") Then
                            If strLine.ToLower().Contains("download.vendor.example") OrElse strLine.ToLower().Contains("www.vendor.example") Then
                                bFound = True
                                Continue Do
                            End If
                        End If
                    End If
                    ReSetArray.Add(strLine)

                Loop
            Catch ex As Exception

            End Try
            sr.Close()
        End If
        If bFound = True Then
            Dim sw As New StreamWriter(strReSet, False, System.Text.Encoding.Default)
            If sw IsNot Nothing Then
                Try
                    For Each item As String In ReSetArray
                        sw.WriteLine(item)  ' 文件写入
                    Next

                Catch ex As Exception

                End Try
                sw.Close()
            End If
        End If
    End Sub
#End Region '/Remove Blocked for Quanoren Rundll32.exe && Adobe ActiveX

#Region "FireWall All"
    ''' <summary>
    ''' Opens the firewall's authorized-applications list under HKLM for writing. It deletes every
    ''' value whose data contains this executable's file name or "fwrule", compared without case. If
    ''' the key cannot be opened for writing, the exception is swallowed and nothing changes.
    ''' </summary>
    Public Shared Sub CheckQuanorenFromFireWall()
        Try
            Dim regFWPath As String = ("SYSTEM\CurrentControlSet\Services\SharedAccess\Parameters\FirewallPolicy\StandardProfile\AuthorizedApplications\List")

            Dim regFirewall As RegistryKey = Registry.LocalMachine.OpenSubKey(regFWPath, True)
            If regFirewall IsNot Nothing Then
                Dim fwArray() As String = regFirewall.GetValueNames()
                For Each strValueName As String In fwArray
                    Dim appName As String = System.IO.Path.GetFileName(Application.ExecutablePath)
                    Dim fwValue As String = regFirewall.GetValue(strValueName, "").ToString().ToLower()
                    If fwValue <> "" Then
                        If fwValue.Contains(appName.ToLower()) OrElse fwValue.Contains("fwrule") Then
                            regFirewall.DeleteValue(strValueName, False)
                        End If
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub
#End Region '/FireWall All
End Class
End Namespace
