Imports System.Net
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports System.Management
Imports System.IO
Imports System.Security.AccessControl
Imports System.Text
Imports Microsoft.Win32
Imports System.Linq
Imports SOLVIREX
Imports ResourceCodec

Public Class frmHostEditorPermitList
    ''' <summary>
    ''' Must be set before this form loads. Selecting the first adapter during Load can already call
    ''' SetControlStatus on it, and Apply and HasPermittedHost read its host tree.
    ''' </summary>
    Public Shared o_frmHostEditor As frmHostEditor


    Dim strConnectionIDLabel As String = StringLookup.GetString(10166)
    Dim strConnectionStatusLabel As String = StringLookup.GetString(10193)
    Dim strStatusLabel As String = StringLookup.GetString(3185)
    Dim strAppliedStatus As String = StringLookup.GetString(10228)
    Dim strNotAppliedStatus As String = StringLookup.GetString(10243)
    Dim strFeatureDescription As String = StringLookup.GetString(10266)
    Dim strPermitHostsTitle As String = StringLookup.GetString(10650)

    Dim strNoAccessWarningMsg As String = StringLookup.GetString(10721)
    Dim strOnlyAccessListedHostsMsg As String = StringLookup.GetString(10889)
    Dim strAccessBasedOnHostListMsg As String = StringLookup.GetString(10982)
    Dim strSettingCompletedMsg As String = StringLookup.GetString(11085)
    Dim strOperationFailedMsg As String = StringLookup.GetString(7067)

    Dim strNicDisconnected As String = StringLookup.GetString(11192)
    Dim strNicConnecting As String = StringLookup.GetString(1946)
    Dim strNicConnected As String = StringLookup.GetString(11217)
    Dim strNicDisconnecting As String = StringLookup.GetString(11236)
    Dim strNicHardwareNotPresent As String = StringLookup.GetString(11263)
    Dim strNicHardwareDisabled As String = StringLookup.GetString(11304)
    Dim strNicHardwareMalfunction As String = StringLookup.GetString(11339)
    Dim strNicMediaDisconnected As String = StringLookup.GetString(11380)
    Dim strNicAuthenticating As String = StringLookup.GetString(11417)
    Dim strNicAuthenticationSucceeded As String = StringLookup.GetString(11446)
    Dim strNicAuthenticationFailed As String = StringLookup.GetString(11495)
    Dim strNicInvalidAddress As String = StringLookup.GetString(11538)
    Dim strNicCredentialsRequired As String = StringLookup.GetString(11569)

    Private currentNetConnectionID As String
    Private currentNetConnectionStatus As String

    Private Sub frmPermitListOnly_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Must run before the adapter list is filled, because the selection handler formats labels
        ' from these strings.
        MultiLanguage()
        SetControlProperty()

        ShowHelpTip.SetSuperTooltipText(sbHelp, strFeatureDescription, strPermitHostsTitle, "", Nothing, Nothing, Nothing, 500, Nothing, CType(18, DevComponents.DotNetBar.eTooltipColor), 2, 180, Nothing)

        ' Populate NIC dropdown
        For Each strNICName As String In GetNICNames()
            CBNIC.Items.Add(strNICName)
        Next
        ' Selecting an item raises SelectedIndexChanged, which fills the labels and sets the
        ' button state. This is why MultiLanguage must run first.
        If CBNIC.Items.Count > 0 Then CBNIC.SelectedItem = CBNIC.Items(0)

        ' Disable Change IP options default status
        cbDisableChangeIP.Checked = DisableChangeIP
    End Sub

    Private Sub MultiLanguage()
        ' For en_us the StringLookup values set at construction are kept unchanged.
        If SOLVIREX.MultiLanguage.CurrentLanguage <> SOLVIREX.MultiLanguage.LanguageType.en_us.ToString Then
            SOLVIREX.MultiLanguage.ComponentUpdateLangText(PanelEx1, 464)
            SOLVIREX.MultiLanguage.ComponentUpdateLangText(gbNetwork, 465)
            SOLVIREX.MultiLanguage.ComponentUpdateLangText(cbDisableChangeIP, 468)
            SOLVIREX.MultiLanguage.ComponentUpdateLangText(btnXRestore, 116)
            SOLVIREX.MultiLanguage.ComponentUpdateLangText(btnXApply, 471)
            SOLVIREX.MultiLanguage.ComponentUpdateLangText(btnXCancel, 54)

            SOLVIREX.MultiLanguage.StringUpdateLangText(strConnectionIDLabel, 466)
            SOLVIREX.MultiLanguage.StringUpdateLangText(strConnectionStatusLabel, 467)
            SOLVIREX.MultiLanguage.StringUpdateLangText(strStatusLabel, 413)
            SOLVIREX.MultiLanguage.StringUpdateLangText(strAppliedStatus, 469)
            SOLVIREX.MultiLanguage.StringUpdateLangText(strNotAppliedStatus, 470)
            SOLVIREX.MultiLanguage.StringUpdateLangText(strFeatureDescription, 472)
            SOLVIREX.MultiLanguage.StringUpdateLangText(strPermitHostsTitle, 473)

            SOLVIREX.MultiLanguage.StringUpdateLangText(strNoAccessWarningMsg, 474)
            SOLVIREX.MultiLanguage.StringUpdateLangText(strOnlyAccessListedHostsMsg, 475)
            SOLVIREX.MultiLanguage.StringUpdateLangText(strAccessBasedOnHostListMsg, 476)
            SOLVIREX.MultiLanguage.StringUpdateLangText(strSettingCompletedMsg, 2244)
            SOLVIREX.MultiLanguage.StringUpdateLangText(strOperationFailedMsg, 508)

            SOLVIREX.MultiLanguage.StringUpdateLangText(strNicDisconnected, 2734)
            SOLVIREX.MultiLanguage.StringUpdateLangText(strNicConnecting, 2499)
            SOLVIREX.MultiLanguage.StringUpdateLangText(strNicConnected, 1744)
            SOLVIREX.MultiLanguage.StringUpdateLangText(strNicDisconnecting, 3531)
            SOLVIREX.MultiLanguage.StringUpdateLangText(strNicHardwareNotPresent, 3532)
            SOLVIREX.MultiLanguage.StringUpdateLangText(strNicHardwareDisabled, 3533)
            SOLVIREX.MultiLanguage.StringUpdateLangText(strNicHardwareMalfunction, 3534)
            SOLVIREX.MultiLanguage.StringUpdateLangText(strNicMediaDisconnected, 3535)
            SOLVIREX.MultiLanguage.StringUpdateLangText(strNicAuthenticating, 3227)
            SOLVIREX.MultiLanguage.StringUpdateLangText(strNicAuthenticationSucceeded, 3536)
            SOLVIREX.MultiLanguage.StringUpdateLangText(strNicAuthenticationFailed, 3537)
            SOLVIREX.MultiLanguage.StringUpdateLangText(strNicInvalidAddress, 3538)
            SOLVIREX.MultiLanguage.StringUpdateLangText(strNicCredentialsRequired, 3539)
        End If
    End Sub

    Private Sub SetControlProperty()
        FormSetting.SetFormAllControlsFontSize(Me)
        SetDotNetBar.SetSymbolIconColor(Me)
    End Sub

    ''' <summary>
    ''' Only IP-enabled adapters are listed, the same filter DNSInfo and IsDNSAutomatic use, so
    ''' every listed caption can be found there.
    ''' </summary>
    Public Function GetNICNames() As ArrayList
        Try
            Dim netConnections As New ArrayList

            Dim objmc As New ManagementClass("Win32_NetworkAdapterConfiguration")
            Dim objMOC As ManagementObjectCollection = objmc.GetInstances

            For Each objMO As ManagementObject In objMOC
                Try
                    ' The inner Try skips an adapter whose properties cannot be read without
                    ' dropping the rest.
                    If CBool(objMO("IPEnabled")) = True Then
                        netConnections.Add(objMO("Caption"))
                    Else
                        'If network is disabled the caption will still be there
                        'but will show a blank. This way we will skip the blank value.
                    End If
                Catch ex As Exception
                End Try
            Next

            Return netConnections
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Get Connection ID and Connection Status of selected NIC and display in form
    ''' </summary>
    Private Sub CBNIC_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CBNIC.SelectedIndexChanged
        GetNICConnectionStatus(CBNIC.Text)
        lblConnectionID.Text = String.Format("{0}: {1}", strConnectionIDLabel, currentNetConnectionID)
        lblConnectionStatus.Text = String.Format("{0}: {1}", strConnectionStatusLabel, currentNetConnectionStatus)

        Dim dnsServers As List(Of String) = GetDNSServers(CBNIC.Text)
        Dim dnsText = String.Join(", ", dnsServers)
        lblDNS.Text = String.Format("DNS: {0}", dnsText)

        ' Set Apply / Restore button in different status
        If dnsText <> "" Then
            ' dnsServers is non-empty here because blank entries were dropped, so dnsText is empty
            ' only for an empty list. Applied means the first DNS is 127.0.0.1. Restore is enabled
            ' only when the saved NIC name is this adapter.
            If dnsServers(0) = "127.0.0.1" Then
                If ParseSavedNicName(OriginalNicNameDNS) = CBNIC.Text Then
                    OnlyAccessListButtonStatus(True, True)
                Else
                    OnlyAccessListButtonStatus(True, False)
                End If
            Else
                OnlyAccessListButtonStatus(False, False)
            End If
        Else
            OnlyAccessListButtonStatus(False, False)
        End If
    End Sub

    ''' <summary>
    ''' The fields are overwritten only when a Caption matches. With no match or an exception they
    ''' keep the previous adapter's values.
    ''' </summary>
    Public Sub GetNICConnectionStatus(ByVal NICCaption As String)
        Try
            Using objmc As New ManagementClass("Win32_NetworkAdapter")

                Using objMOC As ManagementObjectCollection = objmc.GetInstances

                    For Each objMO As ManagementObject In objMOC

                        If Convert.ToString(objMO("Caption")) = NICCaption Then
                            ' Retrieve NIC Connection ID and Connection Status
                            currentNetConnectionID = Convert.ToString(objMO("NetConnectionID"))
                            currentNetConnectionStatus = NetConnectionStatus(Convert.ToInt32(objMO("NetConnectionStatus")))
                            Exit For
                        End If
                    Next
                End Using
            End Using
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Codes 0 to 12 map to localized texts. Any other code gives an empty string.
    ''' </summary>
    Private Function NetConnectionStatus(ByVal StatusValue As Integer) As String
        Select Case StatusValue
            Case 0 'Disconnected
                Return strNicDisconnected
            Case 1 'Connecting
                Return strNicConnecting
            Case 2 'Connected
                Return strNicConnected
            Case 3 'Disconnecting
                Return strNicDisconnecting
            Case 4 'Hardware not present
                Return strNicHardwareNotPresent
            Case 5 'Hardware disabled
                Return strNicHardwareDisabled
            Case 6 'Hardware malfunction
                Return strNicHardwareMalfunction
            Case 7 'Media disconnected
                Return strNicMediaDisconnected
            Case 8 'Authenticating
                Return strNicAuthenticating
            Case 9 'Authentication succeeded
                Return strNicAuthenticationSucceeded
            Case 10 'Authentication failed
                Return strNicAuthenticationFailed
            Case 11 'Invalid Address
                Return strNicInvalidAddress
            Case 12 'Credentials Required
                Return strNicCredentialsRequired
            Case Else : Return ""
        End Select
    End Function

    ''' <summary>
    ''' Both get and set act on the first IP-enabled adapter whose Caption equals NICCaption. The
    ''' getter returns Nothing when none matches or WMI throws.
    ''' </summary>
    Private Property DNSInfo(ByVal NICCaption As String) As String()
        Get
            Try
                Dim objmc As New ManagementClass("Win32_NetworkAdapterConfiguration")
                Dim objMOC As ManagementObjectCollection = objmc.GetInstances
                For Each mo As ManagementObject In objMOC
                    If CBool(mo("IPEnabled")) = True Then
                        If Convert.ToString(mo("Caption")) = NICCaption Then
                            Return CType(mo("DNSServerSearchOrder"), String())
                        End If
                    End If
                Next
            Catch ex As Exception
            End Try
        End Get
        Set(ByVal Value As String())
            Try
                Dim objmc As New ManagementClass("Win32_NetworkAdapterConfiguration")
                Dim objMOC As ManagementObjectCollection = objmc.GetInstances
                For Each mo As ManagementObject In objMOC
                    If CBool(mo("IPEnabled")) = True Then
                        If Convert.ToString(mo("Caption")) = NICCaption Then
                            Dim objNewDNSSet As ManagementBaseObject = mo.GetMethodParameters("SetDNSServerSearchOrder")

                            ' Nothing is treated as an empty list.
                            Dim dnsServers = If(Value, Array.Empty(Of String)())

                            Dim cleanedServers = dnsServers.Where(Function(s) Not String.IsNullOrWhiteSpace(s)) _
                                      .Select(Function(s) s.Trim()) _
                                      .ToArray()

                            ' An empty or all-blank list leaves the parameter unset, so the call
                            ' goes out with no server list. Restore relies on this by passing
                            ' Nothing.
                            If cleanedServers.Length > 0 Then objNewDNSSet("DNSServerSearchOrder") = cleanedServers
                            mo.InvokeMethod("SetDNSServerSearchOrder", objNewDNSSet, Nothing)
                            Exit For
                        End If
                    End If
                Next

            Catch ex As Exception
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Get DNS servers from Property DNSINFO.
    ''' </summary>
    ''' <param name="NICCaption">Set the NIC to retrieve DNS servers from.</param>
    ''' <returns>Returns a list of strings representing the DNS servers found by Property DNSINFO.</returns>
    Private Function GetDNSServers(ByVal NICCaption As String) As List(Of String)
        Dim dnsList As New List(Of String)()

        ' Always returns a list, empty when no adapter matches or it has no DNS. Entries are
        ' trimmed and blanks are dropped.
        Dim DNSServers As String() = Me.DNSInfo(NICCaption)

        If DNSServers IsNot Nothing Then
            For Each dns In DNSServers
                If Not String.IsNullOrWhiteSpace(dns) Then
                    dnsList.Add(dns.Trim())
                End If
            Next
        End If

        Return dnsList
    End Function

    ''' <summary>
    ''' Check whether DNS is set to be automatic (Determined by NetworkAddress which gets from DHCP servers.
    ''' </summary>
    ''' <param name="NICCaption"></param>
    ''' <returns>Return True: Auto; False: Manual assigned.</returns>
    Private Function IsDNSAutomatic(ByVal NICCaption As String) As Boolean
        Try
            Dim objmc As New ManagementClass("Win32_NetworkAdapterConfiguration")
            Dim objMOC As ManagementObjectCollection = objmc.GetInstances
            For Each mo As ManagementObject In objMOC
                If CBool(mo("IPEnabled")) = True AndAlso
               Convert.ToString(mo("Caption")) = NICCaption Then

                    ' DHCPEnabled = True indicates that the adapter is configured to obtain its IP address from DHCP.
                    ' If DHCPEnabled = True, the DNS is also automatic.
                    If Not CBool(mo("DHCPEnabled")) Then
                        ' DHCP is disabled
                        Return False
                    Else
                        ' Check if the IP address is excluded (empty) in the registry
                        ' If DHCPEnabled = True but IP address is excluded, it indicates static IP settings.
                        Dim regNicConfig As String = $"SYSTEM\CurrentControlSet\Services\Tcpip\Parameters\Interfaces\{Convert.ToString(mo("SettingID"))}"
                        ' A missing DhcpIPAddress value comes back as String.Empty and is treated
                        ' the same as a blank one.
                        Return Not String.IsNullOrWhiteSpace(OperateRegistry.REG_SZ_GetValue(Registry.LocalMachine, regNicConfig, "DhcpIPAddress", String.Empty)) ' Is there a leased ipaddress?
                    End If
                End If
            Next
        Catch ex As Exception
        End Try

        ' Also False when no IP-enabled adapter matches or WMI throws.
        Return False
    End Function

    ''' <summary>
    ''' Extracts the NIC name from the saved registry data.
    ''' </summary>
    ''' <param name="savedValue">A string containing the saved NIC name and optional DNS servers, separated by semicolons.</param>
    ''' <returns>
    ''' Returns the NIC name portion of the string if present and not empty; otherwise, returns null/empty.
    ''' </returns>
    Private Function ParseSavedNicName(savedValue As String) As String
        If String.IsNullOrEmpty(savedValue) Then Return ""

        Return savedValue.Split(";"c)(0).Trim()
    End Function

    ''' <summary>
    ''' Parses a semicolon-delimited string to extract saved DNS server addresses.
    ''' </summary>
    ''' <param name="savedValue">
    ''' The extended NIC name string containing a NIC name followed by DNS server IPs,
    ''' e.g., "Ethernet;8.8.8.8;4.4.4.4", the NIC is and paired with DNS server addresses.
    ''' </param>
    ''' <returns>
    ''' A List(Of String) containing the extracted DNS server IPs.
    ''' Returns an empty list if input is null/empty or has only the NIC name.
    ''' </returns>
    Private Function ParseSavedDNSServers(savedValue As String) As List(Of String)
        Dim serverList As New List(Of String)

        If String.IsNullOrEmpty(savedValue) Then Return serverList

        Dim parts = savedValue.Split(";"c)

        ' DNS servers start from index 1
        For i As Integer = 1 To parts.Length - 1
            If Not String.IsNullOrWhiteSpace(parts(i)) Then
                serverList.Add(parts(i).Trim())
            End If
        Next

        Return serverList
    End Function

    ''' <summary>
    ''' Click fires after a user toggle, so Checked already holds the new value.
    ''' </summary>
    Private Sub cbDisableChangeIP_Click(sender As Object, e As EventArgs) Handles cbDisableChangeIP.Click
        DisableChangeIP = cbDisableChangeIP.Checked
        ShowHelpTip.ShowToastNotification(Me, strSettingCompletedMsg, 4000, eToastPosition.MiddleCenter, False, False)
        ' Explorer is restarted only when the settings are shown again, not when they are hidden.
        If Not cbDisableChangeIP.Checked Then RefreshSettings.RestartExplorer()
    End Sub

    ''' <summary>
    ''' Get/Set IP Setting option status of Windows Network Settings
    ''' </summary>
    ''' <returns></returns>
    Private Property DisableChangeIP As Boolean
        Get
            Try
                ' A missing ShellFolder key means hidden, so True. A read error gives False.
                Dim shellFolderKey As RegistryKey = Registry.ClassesRoot.OpenSubKey("CLSID\{7007ACC7-3202-11D1-AAD2-00805FC1270E}\ShellFolder")
                If shellFolderKey Is Nothing Then
                    Return True
                Else
                    shellFolderKey.Close()
                    Return False
                End If
            Catch ex As Exception
            End Try

            Return False
        End Get
        Set(value As Boolean)
            Dim regKeyName = "CLSID\{7007ACC7-3202-11D1-AAD2-00805FC1270E}\ShellFolder"
            If value Then
                ' Script 1:
                ' Remove registry key 
                ' "HKEY_CLASSES_ROOT\CLSID\{7007ACC7-3202-11D1-AAD2-00805FC1270E}\shellfolder"
                ' [-HKEY_CLASSES_ROOT\CLSID\{7007ACC7-3202-11D1-AAD2-00805FC1270E}\shellfolder]
                If Not RegistryPermission.CanDeleteRegistryKey(Registry.ClassesRoot, regKeyName) Then
                    RegistryPermission.ChangeRegistryKeyPermission(Registry.ClassesRoot, regKeyName, False, True)
                End If
                OperateRegistry.REG_DeleteSubKey(Registry.ClassesRoot, regKeyName)
            Else
                Dim regKey = Registry.ClassesRoot.CreateSubKey(regKeyName)
                If regKey IsNot Nothing Then
                    ' From here on, a failing SetValue or CreateSubKey is skipped and the
                    ' remaining values are still written.
                    On Error Resume Next

                    ' [HKEY_CLASSES_ROOT\CLSID\{7007ACC7-3202-11D1-AAD2-00805FC1270E}\shellfolder]
                    regKey.SetValue("", "Network Connections")
                    regKey.SetValue("System.ControlPanel.Category", "5", RegistryValueKind.ExpandString)
                    regKey.SetValue("ParsingName", "::{7007acc7-3202-11d1-aad2-00805fc1270e}", RegistryValueKind.ExpandString)

                    ' [HKEY_CLASSES_ROOT\CLSID\{7007ACC7-3202-11D1-AAD2-00805FC1270E}\shellfolder\Background]
                    With regKey.CreateSubKey(".\Background") : .SetValue("", "Advanced Advanced &Settings...", RegistryValueKind.ExpandString) : .Close() : End With

                    ' [HKEY_CLASSES_ROOT\CLSID\{7007ACC7-3202-11D1-AAD2-00805FC1270E}\shellfolder\Background\shell\AdvancedSettings]@="Advanced Advanced &Settings..."
                    With regKey.CreateSubKey(".\Background\shell\AdvancedSettings") : .SetValue("", "Advanced Advanced &Settings...", RegistryValueKind.ExpandString) : .Close() : End With
                    With regKey.CreateSubKey(".\Background\shell\AdvancedSettings") : .SetValue("LegacySettingsVerb", "rundll32.exe netshell.dll,Control_RunDLL ncpa.cpl,,5") : .Close() : End With

                    regKey.CreateSubKey(".\Background\shell\AdvancedSettings\command").Close()

                    ' [HKEY_CLASSES_ROOT\CLSID\{7007ACC7-3202-11D1-AAD2-00805FC1270E}\shellfolder\Background\shell\AdvancedSettings\command]@=hex(2):00,00,00,20
                    ' hex(2) is an expandable string, given as its UTF-16 bytes.
                    Dim RegTypeValue() As Byte = {&H0, &H0, &H0, &H20}
                    With regKey.CreateSubKey(".\Background\shell\AdvancedSettings\command") : .SetValue("", Encoding.Unicode.GetString(RegTypeValue), RegistryValueKind.ExpandString) : .Close() : End With
                    regKey.Close()

                End If
            End If
        End Set

    End Property

    Private Sub btnXApply_Click(sender As Object, e As EventArgs) Handles btnXApply.Click
        ' Important: All DNS values that configured to Host file will be reset in this function
        '            Must save orignal DNS settings before restore Host file.
        ' Apply ONLY access list into Host file
        ' 1. Save original DNS settings
        ' 2. Conduct changes in registry
        ' 3. Write host file
        ' 4. Change DNS setting
        ' 5. Set relavent function button status

        If Not HasPermittedHost() Then
            ' Answering No leaves the saved DNS, the hosts file and DNS unchanged.
            If MessageBox.Show(strNoAccessWarningMsg, appTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then Exit Sub
        End If

        FormSetting.WaitCursor(True, Me, sender)
        Dim dnsServers = GetDNSServers(CBNIC.Text)
        ' Retrieve orginal DNS server before change DNS
        If Not (dnsServers.Count > 0 AndAlso dnsServers(0) = "127.0.0.1" AndAlso
           ParseSavedNicName(OriginalNicNameDNS) = CBNIC.Text) Then

            ' Save_NicCaption
            Dim _OriginalNicNameDNS As String = CBNIC.Text
            For Each _DNSServer As String In dnsServers
                _OriginalNicNameDNS = String.Format("{0};{1}", _OriginalNicNameDNS, _DNSServer)
            Next
            OriginalNicNameDNS = _OriginalNicNameDNS

            ' Save DHCP automatic or not
            OriginalDNSAutomatic = IsDNSAutomatic(CBNIC.Text)
        End If

        ' The hosts file is written before DNS is touched, so a failed write leaves DNS unchanged.
        ' The original settings saved above stay stored.
        If Not o_frmHostEditor.WriteHostFile() Then
            MessageBox.Show(strOperationFailedMsg, appTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' The wait cursor must be reset on this early exit as well as at the end.
            FormSetting.WaitCursor(False, Me, sender)
            Exit Sub
        End If

        ' Set DNS to 127.0.0.1
        DNSInfo(CBNIC.Text) = {"127.0.0.1"}
        ' The setter swallows failures, so the adapter is read back to see whether DNS changed.
        Dim appliedServers = GetDNSServers(CBNIC.Text)
        If appliedServers.Count = 0 OrElse appliedServers(0) <> "127.0.0.1" Then
            MessageBox.Show(strOperationFailedMsg, appTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            FormSetting.WaitCursor(False, Me, sender)
            Exit Sub
        End If
        lblDNS.Text = "DNS: 127.0.0.1"
        ' Lets the label repaint before the next step.
        Application.DoEvents()

        ' Setting Checked in code does not raise Click, so this only updates the box. The registry
        ' key and the Explorer restart change only when the user clicks it.
        cbDisableChangeIP.Checked = True
        Application.DoEvents()


        ' Restore is enabled at once, because the saved NIC name now matches the selection.
        OnlyAccessListButtonStatus(True, True)
        ShowHelpTip.ShowToastNotification(Me, strOnlyAccessListedHostsMsg, 4000, eToastPosition.MiddleCenter, False, False)

        FormSetting.WaitCursor(False, Me, sender)
    End Sub

    Private Sub btnXRestore_Click(sender As Object, e As EventArgs) Handles btnXRestore.Click
        FormSetting.WaitCursor(True, Me, sender)
        Try
            Dim dnsServers = ParseSavedDNSServers(OriginalNicNameDNS)
            ' When the original was automatic or had no servers, Nothing is passed. The setter
            ' then sends the call with no server list. The adapter used is the current selection,
            ' and Restore is only enabled when it matches the saved NIC name.
            If OriginalDNSAutomatic OrElse dnsServers.Count = 0 Then
                DNSInfo(CBNIC.Text) = Nothing
            Else
                DNSInfo(CBNIC.Text) = dnsServers.ToArray()
            End If

            Dim dnsDisplay As String = String.Join(", ", GetDNSServers(CBNIC.Text))
            lblDNS.Text = $"DNS: {dnsDisplay}"

            Application.DoEvents()

            ' Inside the Try, so an exception before it skips this status reset.
            OnlyAccessListButtonStatus(False, False)
        Catch ex As Exception
        End Try


        ' As in Apply, this does not raise Click, so DisableChangeIP and Explorer are left as they
        ' are. It runs even when the Try above threw.
        cbDisableChangeIP.Checked = False
        Application.DoEvents()
        ShowHelpTip.ShowToastNotification(Me, strAccessBasedOnHostListMsg, 4000, eToastPosition.MiddleCenter, False, False)
        FormSetting.WaitCursor(False, Me, sender)
    End Sub

    ''' <summary>
    ''' Set status of Apply/Restore button status
    ''' </summary>
    ''' <param name="BlockApplied">Whether access list has been applied</param>
    ''' <param name="RestoreButtonEnabled">Whether the restore button is set available</param>
    Private Sub OnlyAccessListButtonStatus(BlockApplied As Boolean, RestoreButtonEnabled As Boolean)
        ' Restore's enabled state is set apart from the applied or not-applied label.
        btnXRestore.Enabled = RestoreButtonEnabled
        If BlockApplied Then
            lblStatus.Text = String.Format("{0}: {1}", strStatusLabel, strAppliedStatus)
        Else
            ' Restore Apply button box status
            o_frmHostEditor.SetControlStatus()
            lblStatus.Text = String.Format("{0}: {1}", strStatusLabel, strNotAppliedStatus)
        End If

    End Sub

    ''' <summary>
    ''' Figure out if there is any permitted host in Host Editor
    ''' </summary>
    ''' <returns></returns>
    Private Function HasPermittedHost() As Boolean
        Dim strAccessible As String = o_frmHostEditor.GetEnumHostStausLanguae(EnumHostStaus.Accessible.ToString)
        Dim strUnknown As String = o_frmHostEditor.GetEnumHostStausLanguae(EnumHostStaus.Unknown.ToString)
        For Each hostNode As Node In o_frmHostEditor.atHostEditor.Nodes
            ' Column 1 holds the IP and column 3 the status.
            Dim strIPCell As String = hostNode.Cells.Item(1).Text.Trim()
            Dim strStatusCell As String = hostNode.Cells.Item(3).Text
            Dim bResult As Boolean
            If hostNode.Checked Then
                If strIPCell <> "" AndAlso strIPCell <> "127.0.0.1" AndAlso strIPCell <> StringLookup.GetString(4527) Then
                    bResult = (strStatusCell = "" OrElse strStatusCell = strAccessible OrElse strStatusCell = strUnknown)
                Else
                    bResult = False
                End If
            Else
                bResult = False
            End If

            If bResult Then Return True
        Next
        Return False
    End Function

    Private Sub btnXCancel_Click(sender As Object, e As EventArgs) Handles btnXCancel.Click
        Me.Close()
    End Sub
End Class
