Imports System.Management
Imports System.Net.NetworkInformation
Imports System.Net.Sockets
Imports DevComponents.DotNetBar
Imports Microsoft.Win32
Imports URLManager

''' <summary>
''' Each test works on a frmHostEditorPermitList opened from a shown frmHostEditor. The shared
''' hostsFile, OriginalNicNameDNS and OriginalDNSAutomatic carry over between dialog openings, so
''' every test sets them up again through ShowEditor.
''' </summary>
Public Class PermitListTests
    ''' <summary>
    ''' Key under HKEY_CLASSES_ROOT whose presence the cbDisableChangeIP box reflects; its default
    ''' value, checked below, is "Network Connections".
    ''' </summary>
    Private Const ShellFolderKey As String = "CLSID\{7007ACC7-3202-11D1-AAD2-00805FC1270E}\ShellFolder"

    ''' <summary>
    ''' A hosts editor on a temp hosts file, with its own WMI stand-in folder and nothing saved yet.
    ''' </summary>
    Private Shared Function ShowEditor(hostsText As String) As frmHostEditor
        ' A fresh XDG_DATA_HOME and a fresh hosts file for each editor keep one test from reading
        ' another's saved data.
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", NewTempFolder())
        hostsFile = Path.Combine(NewTempFolder(), "hosts")
        File.WriteAllText(hostsFile, hostsText)
        ' Clearing both saved values makes the dialog open as if Apply had never run, so it has no
        ' original DNS to restore.
        OriginalNicNameDNS = ""
        OriginalDNSAutomatic = False
        Dim editor As New frmHostEditor()
        ' Boxes raised while the editor loads are answered OK, and WaitUntil holds the test until
        ' the form is really visible.
        Using AnswerMessageBoxes("OK")
            editor.Show()
            Assert.True(WaitUntil(Function() editor.Visible))
        End Using
        Return editor
    End Function

    ''' <summary>
    ''' Clicks the editor's permit button and hands the modal dialog, once loaded, to the steps;
    ''' message boxes get the answers in turn.
    ''' </summary>
    Private Shared Sub WithPermitDialog(editor As frmHostEditor, steps As Action(Of frmHostEditorPermitList), Optional answers As Queue(Of String) = Nothing, Optional messages As List(Of String) = Nothing)
        ' The steps run inside the modal dialog's loop, so their exception is kept here and
        ' rethrown once PerformClick returns.
        Dim failure As Exception = Nothing
        ' Set on the first sight of the dialog, so the steps run once even if the handler sees the
        ' dialog again.
        Dim started As Boolean = False
        Dim boxes = AnswerDialogs(Function(dialog)
                                    ' Only message boxes are answered, and only while answers
                                    ' remain; returning False leaves any other dialog to the next
                                    ' handler.
                                    If dialog.GetType().Name <> "MessageBoxForm" OrElse answers Is Nothing OrElse answers.Count = 0 Then Return False
                                    ' The text is recorded before the click so tests can compare
                                    ' both the warning's wording and how many boxes appeared.
                                    messages?.Add(MessageBoxText(dialog))
                                    ClickButton(dialog, answers.Dequeue())
                                    Return True
                                End Function)
        Using boxes
            Using AnswerDialogs(Function(dialog)
                                    Dim permit = TryCast(dialog, frmHostEditorPermitList)
                                    If permit Is Nothing OrElse started Then Return False
                                    started = True
                                    Try
                                        steps(permit)
                                    Catch ex As Exception
                                        failure = ex
                                    End Try
                                    ' Closing the dialog ends the modal call that btnXPermit
                                    ' started, even when the steps failed.
                                    permit.Close()
                                    Return True
                                End Function)
                ' The click opens the dialog modally; both handlers act while it is open, and the
                ' call returns only after it closes.
                editor.btnXPermit.PerformClick()
            End Using
        End Using
        ' False here means the permit dialog never appeared, so no steps ran.
        Assert.True(started)
        ' Rethrowing wraps the kept exception, so its message fails the test and the original
        ' stays as the inner exception.
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    ''' <summary>
    ''' Reads the Text of one of the dialog's controls, looked up by field name.
    ''' </summary>
    Private Shared Function Text(permit As Form, name As String) As String
        Return Member(Of Control)(permit, name).Text
    End Function

    ''' <summary>
    ''' Builds "label: value" from two string fields, the form the dialog's status labels are
    ''' expected to take.
    ''' </summary>
    Private Shared Function Shows(permit As Form, labelField As String, valueField As String) As String
        Return Member(Of String)(permit, labelField) & ": " & Member(Of String)(permit, valueField)
    End Function

    Private Shared Sub Click(permit As Form, name As String)
        Member(Of ButtonX)(permit, name).PerformClick()
    End Sub

    ''' <summary>The machine's adapters that the dialog lists: up, with IPv4, no loopback.</summary>
    Private Shared Function Nics() As List(Of NetworkInterface)
        ' Example: a loopback adapter, or one that is up with only IPv6 addresses, is left out; an
        ' Ethernet adapter that is up and has an IPv4 address stays.
        Return NetworkInterface.GetAllNetworkInterfaces().Where(Function(n) n.NetworkInterfaceType <> NetworkInterfaceType.Loopback AndAlso
            n.OperationalStatus = OperationalStatus.Up AndAlso n.GetIPProperties().UnicastAddresses.Any(Function(a) a.Address.AddressFamily = AddressFamily.InterNetwork)).ToList()
    End Function

    Private Shared Function OwnDns() As String
        Return String.Join(", ", Nics()(0).GetIPProperties().DnsAddresses.Where(Function(a) a.AddressFamily = AddressFamily.InterNetwork))
    End Function

    ''' <summary>Sets the first listed adapter's DNS through WMI, as the system would; returns its caption.</summary>
    Private Shared Function SetDns(ParamArray servers As String()) As String
        ' Takes the first configuration whose IPEnabled is true; passing the servers array sets
        ' that adapter's search order.
        Dim adapter = New ManagementClass("Win32_NetworkAdapterConfiguration").GetInstances().First(Function(m) CBool(m("IPEnabled")))
        Dim params = adapter.GetMethodParameters("SetDNSServerSearchOrder")
        params("DNSServerSearchOrder") = servers
        adapter.InvokeMethod("SetDNSServerSearchOrder", params, Nothing)
        ' The caption is what OriginalNicNameDNS names as the adapter in the Theory below.
        Return CStr(adapter("Caption"))
    End Function

    ''' <summary>
    ''' The dialog lists this machine's adapters; Apply (after its warning) writes the editor's hosts
    ''' file and points DNS at 127.0.0.1, which reopening shows; applying again keeps the saved DNS,
    ''' and Restore puts it back.
    ''' </summary>
    <Fact>
    Public Sub ApplyThenRestoreFromTheHostsEditor()
        ' Every later Nics()(0) depends on at least one adapter being listed.
        Assert.NotEmpty(Nics())
        Dim editor = ShowEditor("127.0.0.1 localhost" & vbLf)
        ' No refuses the first Apply's warning, Yes accepts the second Apply's, and the last Yes
        ' answers the one box the second opening raises.
        Dim answers As New Queue(Of String)({"No", "Yes", "Yes"})
        Dim messages As New List(Of String)
        Dim saved As String = Nothing
        Try
            ' With the only row unticked, no enabled host remains, so Apply warns; once accepted,
            ' the row is written commented out.
            editor.atHostEditor.Nodes(0).Checked = False
            WithPermitDialog(editor, Sub(permit)
                                         Dim nic = Member(Of ComboBox)(permit, "CBNIC")
                                         Assert.Equal(Nics().Count, nic.Items.Count)
                                         Assert.Equal(Member(Of String)(permit, "strConnectionIDLabel") & ": " & Nics()(0).Name, Text(permit, "lblConnectionID"))
                                         Assert.Equal(Shows(permit, "strConnectionStatusLabel", "strNicConnected"), Text(permit, "lblConnectionStatus"))
                                         Assert.Equal("DNS: " & OwnDns(), Text(permit, "lblDNS"))
                                         Assert.Equal(Shows(permit, "strStatusLabel", "strNotAppliedStatus"), Text(permit, "lblStatus"))
                                         Dim status = Member(Of Control)(permit, "lblStatus")
                                         ' Checks that no other control sits over the status
                                         ' label's top-left corner.
                                         Assert.Same(status, permit.GetChildAtPoint(status.Location))
                                         Click(permit, "btnXApply")
                                         ' After No there is one warning, nothing saved and an
                                         ' unchanged hosts file.
                                         Assert.Equal({Member(Of String)(permit, "strNoAccessWarningMsg")}, messages)
                                         Assert.Equal("", OriginalNicNameDNS)
                                         Assert.Equal("127.0.0.1 localhost" & vbLf, File.ReadAllText(hostsFile))
                                         Click(permit, "btnXApply")
                                         Assert.Equal(2, messages.Count)
                                         Assert.Equal("#127.0.0.1 localhost", File.ReadAllText(hostsFile).Trim())
                                         Assert.Equal("DNS: 127.0.0.1", Text(permit, "lblDNS"))
                                         Assert.Equal(Shows(permit, "strStatusLabel", "strAppliedStatus"), Text(permit, "lblStatus"))
                                         Assert.True(Member(Of Control)(permit, "btnXRestore").Enabled)
                                         saved = OriginalNicNameDNS
                                         Assert.Equal(nic.Text & ";" & OwnDns().Replace(", ", ";"), saved)
                                     End Sub, answers, messages)
            WithPermitDialog(editor, Sub(permit)
                                         ' A reopened dialog reads Applied from the adapter's
                                         ' current DNS, not from what it showed before.
                                         Assert.Equal("DNS: 127.0.0.1", Text(permit, "lblDNS"))
                                         Assert.Equal(Shows(permit, "strStatusLabel", "strAppliedStatus"), Text(permit, "lblStatus"))
                                         Click(permit, "btnXApply")
                                         Assert.Equal(saved, OriginalNicNameDNS)
                                         Click(permit, "btnXRestore")
                                         Assert.Equal("DNS: " & OwnDns(), Text(permit, "lblDNS"))
                                         Assert.Equal(Shows(permit, "strStatusLabel", "strNotAppliedStatus"), Text(permit, "lblStatus"))
                                         Assert.False(Member(Of Control)(permit, "btnXRestore").Enabled)
                                     End Sub, answers, messages)
            Assert.Equal(3, messages.Count)
        Finally
            editor.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The box shows whether the Network Connections key is there; ticking it deletes the key,
    ''' unticking it writes the key again. The key is left written, as Windows has it: Mono saves
    ''' the new values a little later and fails when the key is gone by then.
    ''' </summary>
    <Fact>
    Public Sub DisableChangeIPBoxDeletesAndRecreatesTheKey()
        ' Creating the key first means the box opens unticked.
        Registry.ClassesRoot.CreateSubKey(ShellFolderKey).Dispose()
        Dim editor = ShowEditor("127.0.0.1 localhost" & vbLf)
        Try
            WithPermitDialog(editor, Sub(permit)
                                         Dim box = Member(Of CheckBox)(permit, "cbDisableChangeIP")
                                         Assert.False(box.Checked)
                                         ' Raising OnClick runs the box's click handling as a user
                                         ' click would, which toggles Checked.
                                         CallMember(box, "OnClick", EventArgs.Empty)
                                         Assert.True(box.Checked)
                                         Assert.Null(Registry.ClassesRoot.OpenSubKey(ShellFolderKey))
                                         ' Completion is reported in a control named
                                         ' "ToastNotification" on the dialog.
                                         Assert.Equal(Member(Of String)(permit, "strSettingCompletedMsg"), permit.Controls("ToastNotification").Text)
                                     End Sub)
            WithPermitDialog(editor, Sub(permit)
                                         Dim box = Member(Of CheckBox)(permit, "cbDisableChangeIP")
                                         Assert.True(box.Checked)
                                         CallMember(box, "OnClick", EventArgs.Empty)
                                         Assert.False(box.Checked)
                                         Using key = Registry.ClassesRoot.OpenSubKey(ShellFolderKey)
                                             Assert.Equal("Network Connections", key.GetValue(""))
                                             Assert.Equal("::{7007acc7-3202-11d1-aad2-00805fc1270e}", key.GetValue("ParsingName"))
                                             ' The recreated key also gets a command subkey,
                                             ' checked value by value.
                                             Dim command = key.OpenSubKey(".\Background\shell\AdvancedSettings\command")
                                             Assert.Equal(RegistryValueKind.ExpandString, command.GetValueKind(""))
                                             ' Reading with DoNotExpandEnvironmentNames compares
                                             ' the ExpandString value as stored, not after
                                             ' expansion.
                                             Assert.Equal(System.Text.Encoding.Unicode.GetString({0, 0, 0, &H20}), command.GetValue("", Nothing, RegistryValueOptions.DoNotExpandEnvironmentNames))
                                         End Using
                                     End Sub)
        Finally
            editor.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The saved value is "NIC;DNS;DNS...": the name is its first part, the servers the rest,
    ''' trimmed, blanks dropped.
    ''' </summary>
    <Theory>
    <InlineData("Ethernet;8.8.8.8;4.4.4.4", "Ethernet", "8.8.8.8|4.4.4.4")>
    <InlineData(" Wi-Fi ; 1.1.1.1 ;; ", "Wi-Fi", "1.1.1.1")>
    <InlineData("Ethernet", "Ethernet", "")>
    <InlineData("", "", "")>
    Public Sub SavedValueSplitsIntoNicNameAndServers(saved As String, name As String, servers As String)
        ' The two parsing members are called by name on a dialog that is never shown; Using
        ' disposes it.
        Using permit As New frmHostEditorPermitList()
            Assert.Equal(name, CallMember(permit, "ParseSavedNicName", saved))
            Assert.Equal(servers, String.Join("|", CType(CallMember(permit, "ParseSavedDNSServers", saved), List(Of String))))
        End Using
    End Sub

    ''' <summary>
    ''' Opening shows Applied when the adapter's first DNS is 127.0.0.1, with Restore only for the
    ''' adapter that was saved; Restore sets the saved servers, or automatic DNS when the original
    ''' was automatic or had none.
    ''' </summary>
    <Theory>
    <InlineData("127.0.0.1", True, "1.1.1.1;8.8.4.4", False, True, "1.1.1.1, 8.8.4.4")>
    <InlineData("127.0.0.1", True, "1.1.1.1", True, True, "")>
    <InlineData("127.0.0.1", True, "", False, True, "")>
    <InlineData("127.0.0.1", False, "1.1.1.1", False, True, Nothing)>
    <InlineData("9.9.9.9", True, "1.1.1.1", False, False, Nothing)>
    Public Sub OpeningShowsTheStateAndRestoreSetsTheSavedDns(dns As String, sameNic As Boolean, savedServers As String, automatic As Boolean, applied As Boolean, restored As String)
        Dim editor = ShowEditor("")
        Try
            ' The adapter's DNS becomes dns, so the dialog opens on that state.
            Dim caption = SetDns(dns)
            OriginalNicNameDNS = If(sameNic, caption, "Other") & If(savedServers = "", "", ";" & savedServers)
            OriginalDNSAutomatic = automatic
            WithPermitDialog(editor, Sub(permit)
                                         Assert.Equal(Shows(permit, "strStatusLabel", If(applied, "strAppliedStatus", "strNotAppliedStatus")), Text(permit, "lblStatus"))
                                         Assert.Equal(restored IsNot Nothing, Member(Of Control)(permit, "btnXRestore").Enabled)
                                         If restored Is Nothing Then Return
                                         Click(permit, "btnXRestore")
                                         ' An empty expected value stands for automatic DNS, so
                                         ' the comparison uses whatever OwnDns reads after
                                         ' Restore.
                                         Assert.Equal("DNS: " & If(restored = "", OwnDns(), restored), Text(permit, "lblDNS"))
                                     End Sub)
        Finally
            editor.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Apply warns unless an enabled row points a host at an address other than 127.0.0.1 and has
    ''' no status, or Accessible or Unknown; answering No leaves DNS alone.
    ''' </summary>
    <Theory>
    <InlineData("93.184.216.34 example.com", "", False)>
    <InlineData("93.184.216.34 example.com", "Unknown", False)>
    <InlineData("93.184.216.34 example.com", "Unavailable", True)>
    <InlineData("#93.184.216.34 example.com", "", True)>
    <InlineData("127.0.0.1 example.com", "", True)>
    Public Sub ApplyWarnsWithoutAPermittedHost(line As String, status As String, warns As Boolean)
        Dim editor = ShowEditor(line & vbLf)
        Dim messages As New List(Of String)
        Try
            ' Cell 3 holds the row's status in the editor's display text, produced by
            ' GetEnumHostStausLanguae from the status name.
            editor.atHostEditor.Nodes(0).Cells(3).Text = editor.GetEnumHostStausLanguae(status)
            WithPermitDialog(editor, Sub(permit)
                                         Click(permit, "btnXApply")
                                         Assert.Equal(warns, messages.Count = 1)
                                         ' When the warning appears, the queued No leaves DNS as
                                         ' it was; without a warning, Apply goes straight to
                                         ' 127.0.0.1.
                                         Assert.Equal(If(warns, "DNS: " & OwnDns(), "DNS: 127.0.0.1"), Text(permit, "lblDNS"))
                                     End Sub, New Queue(Of String)({"No"}), messages)
        Finally
            editor.Close()
        End Try
    End Sub
End Class
