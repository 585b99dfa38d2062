' Finds the ms-settings: page URIs inside the system's SystemSettings.dll and maps each URI to a
' group name and a display name, keeping both in memory and in a file under LocalAppData. Each
' public entry point first calls EnsureCacheMetadataLoaded, which compares the DLL's last write
' time and the Windows 11 flag with the cached values, resets the caches when either differs, and
' reloads the file if the file's header matches. The entry point then takes
' settingsHelperSyncRoot, fills in whatever is missing by scanning the DLL or building page info,
' and saves the whole state back to the file. The _NoLock methods are only called while that lock
' is held.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

Namespace SOLVIREX
''' <summary>
''' Has only Shared members, so all callers share one set of caches guarded by a single lock.
''' </summary>
Public Class SettingsHelper
    'A class to get information about Win10/11 Setting.

    ''' <summary>
    ''' Cache settings page display names by URI for faster UI population.
    ''' Keys are URIs like "ms-settings:developers".
    ''' </summary>
    Private Shared cachedSettingsDisplayNames As Dictionary(Of String, SettingsPageInfo)

    ''' <summary>
    ''' Persistent cache for SettingsHelper metadata.
    ''' Stored in LocalAppData to avoid repeated resource scanning/resolution.
    ''' </summary>
    Private Shared ReadOnly settingsCacheFile As String = Path.Combine(
        Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData),
        "SOLVIREX", "Cache", "SettingsHelper.cache")

    ''' <summary>
    ''' The same DLL is both the source of the URI list and the stamp that decides whether cached
    ''' data is still valid.
    ''' </summary>
    Private Shared ReadOnly systemSettingsFile As String = Path.Combine(
        Environment.GetFolderPath(Environment.SpecialFolder.Windows),
        "System32", "SystemSettings.dll")

    ''' <summary>
    ''' Guards every cached field below and every read or write of the cache file, so a reset, a
    ''' load and a save never interleave.
    ''' </summary>
    Private Shared ReadOnly settingsHelperSyncRoot As New Object()

    ' In-memory cache metadata. Any DLL update changes WriteTimeUtc and invalidates this data.
    Private Shared cacheMetadataLoaded As Boolean
    ''' <summary>
    ''' Date.MinValue is also what GetCurrentSystemSettingsWriteTimeUtc returns when the time can't
    ''' be read, so repeated read failures still compare equal and keep the cache.
    ''' </summary>
    Private Shared cachedDllWriteTimeUtc As Date = Date.MinValue
    ''' <summary>
    ''' Stored so that a cache built under one Windows version is dropped when the detected version
    ''' changes, because the two name tables differ.
    ''' </summary>
    Private Shared cachedIsWindows11 As Boolean
    ''' <summary>
    ''' Nothing means the DLL has not been scanned yet. An empty list counts as scanned, so it is
    ''' not rescanned in this process. It is saved with no U= lines, though, so the next process
    ''' reloads it as Nothing and scans again.
    ''' </summary>
    Private Shared cachedSettingsUris As List(Of String)

    ''' <summary>
    ''' Any exception becomes Date.MinValue, so the comparison in EnsureCacheMetadataLoaded always
    ''' has a value to work with.
    ''' </summary>
    Private Shared Function GetCurrentSystemSettingsWriteTimeUtc() As Date
        Try
            ' Read on every public call, so updating the DLL invalidates the cache without a
            ' restart.
            Return File.GetLastWriteTimeUtc(systemSettingsFile)
        Catch
            Return Date.MinValue
        End Try
    End Function

    ''' <summary>
    ''' Base64 output contains no '|' and no line breaks, so any URI or name fits safely into the
    ''' line-and-pipe cache format.
    ''' </summary>
    Private Shared Function EncodeCacheValue(ByVal value As String) As String
        ' Nothing is stored as an empty string, so after a round trip through the file Nothing and
        ' "" come back the same.
        If value Is Nothing Then value = ""
        Return Convert.ToBase64String(Encoding.UTF8.GetBytes(value))
    End Function

    ''' <summary>
    ''' Reverses EncodeCacheValue. In VB a Nothing string compares equal to "", so both return ""
    ''' here.
    ''' </summary>
    Private Shared Function DecodeCacheValue(ByVal value As String) As String
        If value = "" Then Return ""

        ' Malformed Base64 yields "" instead of throwing, so one damaged field blanks that value
        ' without aborting the whole file load.
        Try
            Return Encoding.UTF8.GetString(Convert.FromBase64String(value))
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Runs on every public call. The DLL time and the Windows version are read before the lock is
    ''' taken, so the file I/O and version detection don't hold other callers up. Only the
    ''' comparison and the reset run under the lock.
    ''' </summary>
    Private Shared Sub EnsureCacheMetadataLoaded()
        Dim currentDllWriteTimeUtc As Date = GetCurrentSystemSettingsWriteTimeUtc()
        Dim currentIsWindows11 As Boolean = DetectWindowsVersion.IsCurrentWindows11()

        SyncLock settingsHelperSyncRoot
            ' Fast path. Nothing is reset when the metadata is already loaded and both stamps
            ' still match what was cached.
            If cacheMetadataLoaded AndAlso
                cachedDllWriteTimeUtc = currentDllWriteTimeUtc AndAlso
                cachedIsWindows11 = currentIsWindows11 Then
                Return
            End If

            ' New stamps are stored before the file load, because TryLoadPersistentCache_NoLock
            ' accepts the file only if its D= and W= lines equal these fields.
            cachedDllWriteTimeUtc = currentDllWriteTimeUtc
            cachedIsWindows11 = currentIsWindows11
            ' The caches are cleared first, so a stale file or a failed load leaves empty caches
            ' that the callers refill, never entries from an older DLL.
            cachedSettingsUris = Nothing
            ' Case-insensitive keys let "MS-SETTINGS:Display" and "ms-settings:display" share one
            ' entry.
            cachedSettingsDisplayNames = New Dictionary(Of String, SettingsPageInfo)(StringComparer.OrdinalIgnoreCase)
            ' Set even if the file load fails. Later calls then skip this reset and rely on the
            ' callers to fill the caches lazily.
            cacheMetadataLoaded = True

            ' Replaces the empty caches only when the file's header matches the stamps set just
            ' above.
            TryLoadPersistentCache_NoLock()
        End SyncLock
    End Sub

    ''' <summary>
    ''' Expected layout: "v1", then "D=&lt;ticks&gt;", then "W=1" or "W=0", then any mix of
    ''' "U=&lt;uri&gt;" and "I=&lt;uri&gt;|&lt;group&gt;|&lt;name&gt;" lines with Base64 values. For
    ''' example, a file whose D= line holds different ticks from the current DLL time is ignored
    ''' completely.
    ''' </summary>
    Private Shared Sub TryLoadPersistentCache_NoLock()
        Try
            If Not File.Exists(settingsCacheFile) Then Return

            Dim lines As String() = File.ReadAllLines(settingsCacheFile, Encoding.UTF8)
            ' Fewer than three lines means the header is incomplete, so the empty caches set by
            ' the caller stay as they are.
            If lines.Length < 3 Then Return
            ' The version tag lets a future layout change be rejected without misreading it.
            If lines(0) <> "v1" Then Return

            Dim dllLine As String = lines(1)
            Dim windowsLine As String = lines(2)
            ' Both header lines must carry their prefixes before Substring(2) is safe to use
            ' below.
            If Not dllLine.StartsWith("D=") OrElse Not windowsLine.StartsWith("W=") Then Return

            Dim cachedDllTicks As Long
            If Not Long.TryParse(dllLine.Substring(2), cachedDllTicks) Then Return
            ' The ticks must match exactly. Any change to the DLL's write time discards the whole
            ' file.
            If cachedDllTicks <> cachedDllWriteTimeUtc.Ticks Then Return
            ' Only "W=1" counts as Windows 11. Any other value is read as not Windows 11.
            If (windowsLine.Substring(2) = "1") <> cachedIsWindows11 Then Return

            Dim uris As New List(Of String)()
            Dim displayNames As New Dictionary(Of String, SettingsPageInfo)(StringComparer.OrdinalIgnoreCase)

            ' Lines with any other prefix are skipped. Repeated U= lines are kept as repeats, and
            ' for repeated I= lines with the same URI the last one wins.
            For i = 3 To lines.Length - 1
                Dim line As String = lines(i)

                If line.StartsWith("U=") Then
                    ' A value that fails to decode is added as an empty string, not dropped.
                    uris.Add(DecodeCacheValue(line.Substring(2)))
                ElseIf line.StartsWith("I=") Then
                    ' SavePersistentCache_NoLock writes "I=" & uri & "|" & group & "|" & name.
                    Dim parts As String() = line.Substring(2).Split("|"c)
                    ' Base64 never contains '|', so a well-formed I= line always splits into
                    ' exactly three parts. Any other count is skipped silently.
                    If parts.Length = 3 Then
                        Dim decodedUri As String = DecodeCacheValue(parts(0))
                        ' The key and the stored Uri are the same decoded string, so lookups and
                        ' the returned info agree.
                        displayNames(decodedUri) = New SettingsPageInfo(
                            decodedUri,
                            DecodeCacheValue(parts(1)),
                            DecodeCacheValue(parts(2)))
                    End If
                End If
            Next

            ' Assigned only after the whole file parsed. An exception part way through leaves the
            ' empty caches in place rather than half-filled ones. A file without URI lines, as a
            ' name lookup saves it before any listing, leaves the list Nothing so it is scanned.
            If uris.Count > 0 Then cachedSettingsUris = uris
            ' Always assigned after a successful parse, even when no I= lines were read.
            cachedSettingsDisplayNames = displayNames
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Rewrites the entire state each time instead of appending, so the file always mirrors the
    ''' in-memory caches and the current stamps.
    ''' </summary>
    Private Shared Sub SavePersistentCache_NoLock()
        Try
            ' Creates the LocalAppData folder on first use. CreateDirectory does nothing if the
            ' folder already exists.
            Dim cacheDir As String = Path.GetDirectoryName(settingsCacheFile)
            If Not String.IsNullOrEmpty(cacheDir) Then
                Directory.CreateDirectory(cacheDir)
            End If

            ' The full file is written to a temporary name first. A failure while writing leaves
            ' the previous cache file untouched.
            Dim tempFile As String = settingsCacheFile & ".tmp"
            Dim lines As New List(Of String)()
            lines.Add("v1")
            ' Invariant culture gives plain digits that the reader's Long.TryParse reads back
            ' unchanged.
            lines.Add("D=" & cachedDllWriteTimeUtc.Ticks.ToString(System.Globalization.CultureInfo.InvariantCulture))
            lines.Add("W=" & If(cachedIsWindows11, "1", "0"))

            ' When the list has not been scanned, no U= lines are written, so the next load leaves
            ' the list Nothing and a scan happens then.
            If cachedSettingsUris IsNot Nothing Then
                For Each uri In cachedSettingsUris
                    lines.Add("U=" & EncodeCacheValue(uri))
                Next
            End If

            If cachedSettingsDisplayNames IsNot Nothing Then
                ' Written in dictionary order. The reader does not depend on the order of I=
                ' lines.
                For Each pair As KeyValuePair(Of String, SettingsPageInfo) In cachedSettingsDisplayNames
                    lines.Add("I=" & EncodeCacheValue(pair.Key) & "|" &
                        EncodeCacheValue(pair.Value.GroupName) & "|" &
                        EncodeCacheValue(pair.Value.DisplayName))
                Next
            End If

            ' WriteAllLines overwrites any temporary file left over from an earlier failed save.
            File.WriteAllLines(tempFile, lines.ToArray(), Encoding.UTF8)
            ' Copy with overwrite replaces the live file only after the temporary file has been
            ' fully written.
            File.Copy(tempFile, settingsCacheFile, True)
            ' If Copy throws, this line is skipped and the temporary file stays until the next
            ' save overwrites it. The Catch below swallows the error.
            File.Delete(tempFile)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Finds page URIs by reading the DLL's raw bytes as text instead of loading it. Any exception
    ''' returns an empty list, not Nothing, so a failed read still counts as a completed scan for
    ''' this process.
    ''' </summary>
    Private Shared Function ExtractSettingsUrisFromDll() As List(Of String)
        Dim uris As New List(Of String)()

        Try
            Dim fileBytes() As Byte = File.ReadAllBytes(systemSettingsFile)
            ' Decoding as UTF-16 turns wide strings embedded in the binary into readable text.
            ' Strings stored in single-byte form come out as unrelated characters and are not
            ' matched.
            Dim dllContent As String = Encoding.Unicode.GetString(fileBytes)
            Dim pageUris As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

            ' A match stops at the first character outside letters, digits and '-'. For example,
            ' "ms-settings:display-advanced" is captured whole, while "ms-settings:foo.bar" yields
            ' only "ms-settings:foo".
            For Each match As Match In Regex.Matches(dllContent, "ms-settings:[a-z0-9-]+", RegexOptions.IgnoreCase)
                ' Lower-casing plus a case-insensitive set merges different spellings into one
                ' URI.
                pageUris.Add(match.Value.ToLowerInvariant())
            Next

            ' Copied into a list because HashSet has no defined order and the result needs to be
            ' sorted.
            For Each pageUri In pageUris
                uris.Add(pageUri)
            Next

            ' Sorted so the listing order is stable from run to run.
            uris.Sort(StringComparer.OrdinalIgnoreCase)
        Catch
        End Try

        Return uris
    End Function

    ''' <summary>
    ''' Picks the Windows 10 or Windows 11 table and splits the chosen entry on '$'. The first
    ''' segment becomes the group name as written, and the second segment is resolved through
    ''' GetDisplayName. For example, on Windows 10 "ms-settings:gaming-gamebar" gives the group
    ''' "GameBar_Microsoft.SystemSettings.Navigation.Gaming.GameBar", and "GameBar_Text_Main_Title"
    ''' is sent for resolution.
    ''' </summary>
    Private Shared Function BuildSettingsPageInfo(ByVal uri As String) As SettingsPageInfo
        Dim fullName As String

        ' The Windows version is detected again here rather than read from cachedIsWindows11. If
        ' the two disagree, EnsureCacheMetadataLoaded resets the caches on the next call anyway.
        If DetectWindowsVersion.IsCurrentWindows11() Then
            fullName = GetSettingFullNameWin11(uri)
        Else
            fullName = GetSettingFullNameWin10(uri)
        End If

        ' Unknown URIs get "" from both tables and fall through to the blank result.
        If fullName <> "" Then
            Dim parts As String() = fullName.Split("$"c)
            ' Entries without a '$' give a single part and end up blank. Entries with more than
            ' one '$', such as Windows 10 "ms-settings:powersleep", use only the first two parts.
            If parts.Length >= 2 Then
                Return New SettingsPageInfo(uri, parts(0), GetDisplayName(parts(1)))
            End If
        End If

        ' Callers still cache this blank info, so an unmapped URI is not looked up again until the
        ' caches are reset.
        Return New SettingsPageInfo(uri, "", "")
    End Function

    ''' <summary>
    ''' The list is built once per DLL stamp and persisted immediately. A copy is returned so
    ''' callers can't change the shared cache.
    ''' </summary>
    Public Shared Function listAllSettingsURIs() As List(Of String)
        EnsureCacheMetadataLoaded()

        SyncLock settingsHelperSyncRoot
            ' Nothing means "not scanned". An empty list from a failed scan is kept for the rest
            ' of the process and not retried.
            If cachedSettingsUris Is Nothing Then
                cachedSettingsUris = ExtractSettingsUrisFromDll()
                SavePersistentCache_NoLock()
            End If

            Return New List(Of String)(cachedSettingsUris)
        End SyncLock
    End Function

    ''' <summary>
    ''' Returns a tuple of (group name, display name). A Nothing or empty URI returns two empty
    ''' strings without touching the cache. Otherwise the name is served from the cache or built and
    ''' saved, so each new URI costs one full rewrite of the cache file.
    ''' </summary>
    Public Shared Function GetSettingsDisplayName(ByVal uri As String) As Tuple(Of String, String)
        If String.IsNullOrEmpty(uri) Then Return New Tuple(Of String, String)("", "")

        EnsureCacheMetadataLoaded()

        SyncLock settingsHelperSyncRoot
            ' The comparer ignores case, so a URI in any casing finds the same entry.
            If cachedSettingsDisplayNames IsNot Nothing AndAlso cachedSettingsDisplayNames.ContainsKey(uri) Then
                Dim cached As SettingsPageInfo = cachedSettingsDisplayNames(uri)
                Return New Tuple(Of String, String)(cached.GroupName, cached.DisplayName)
            End If

            ' The key is stored as the caller spelled it, and the dictionary still matches other
            ' casings.
            Dim info As SettingsPageInfo = BuildSettingsPageInfo(uri)
            cachedSettingsDisplayNames(uri) = info
            ' Saved on each miss, because this method handles one URI at a time and has no later
            ' point to batch the write.
            SavePersistentCache_NoLock()
            Return New Tuple(Of String, String)(info.GroupName, info.DisplayName)
        End SyncLock
    End Function

    ''' <summary>
    ''' Returns one info per cached URI, in the list's sorted order. Missing entries are built in a
    ''' single pass, and the file is written at most once at the end instead of once per URI.
    ''' </summary>
    Public Shared Function GetAllSettingsPageInfos() As List(Of SettingsPageInfo)
        EnsureCacheMetadataLoaded()

        SyncLock settingsHelperSyncRoot
            ' A scan made here is not saved straight away. It reaches the file only through the
            ' save at the end, which runs when at least one name had to be built.
            If cachedSettingsUris Is Nothing Then cachedSettingsUris = ExtractSettingsUrisFromDll()

            ' Pre-sized to the URI count, since exactly one info is added per URI.
            Dim result As New List(Of SettingsPageInfo)(cachedSettingsUris.Count)
            Dim hasNewMetadata As Boolean = False

            For Each uri In cachedSettingsUris
                Dim info As SettingsPageInfo
                ' Names loaded from the file are reused. Only URIs missing from the dictionary go
                ' through BuildSettingsPageInfo.
                If cachedSettingsDisplayNames.ContainsKey(uri) Then
                    info = cachedSettingsDisplayNames(uri)
                Else
                    info = BuildSettingsPageInfo(uri)
                    cachedSettingsDisplayNames(uri) = info
                    ' Marks that the file is now behind memory. Blank infos for unmapped URIs
                    ' count too, so they are persisted and not rebuilt.
                    hasNewMetadata = True
                End If

                ' SettingsPageInfo is a structure, so the list holds copies and callers' changes
                ' don't reach the cache.
                result.Add(info)
            Next

            ' When every name came from the cache, the file already matches and is not rewritten.
            If hasNewMetadata Then SavePersistentCache_NoLock()

            Return result
        End SyncLock
    End Function

    ''' <summary>
    ''' Holds the URI, the group segment taken as written from the name table, and the display name
    ''' resolved through GetDisplayName. Empty strings mean that no name is known.
    ''' </summary>
    Public Structure SettingsPageInfo
        Public Uri As String
        Public GroupName As String
        Public DisplayName As String

        Public Sub New(ByVal uri As String, ByVal groupName As String, ByVal displayName As String)
            Me.Uri = uri
            Me.GroupName = groupName
            Me.DisplayName = displayName
        End Sub
    End Structure
    ''' <summary>
    ''' Wraps the second segment of a table entry into an indirect resource string and resolves it
    ''' through GetResourceStringFromFile.GetResourceFromIndirectString. A Nothing result becomes
    ''' "", so callers never see Nothing.
    ''' </summary>
    Private Shared Function GetDisplayName(ByVal MapSubtreeName As String) As String
        'Get the Name of the Setting's Subtree
        Dim RelName As String = "@{SystemSettings_DefaultBrowser_Platform_Client;" & MapSubtreeName & "?ms-resource://SystemSettings/SystemSettings"
        Dim ResolvedStr As String = SOLVIREX.GetResourceStringFromFile.GetResourceFromIndirectString(RelName)
        ' Only Nothing is mapped to "". Any other string, including an empty one, is returned as
        ' resolved.
        If IsNothing(ResolvedStr) Then
            Return ""
        Else
            Return ResolvedStr
        End If
    End Function
    ''' <summary>
    ''' Lookup table for Windows 10, keyed on the lower-cased URI. An entry yields names only if it
    ''' contains a '$' between the group segment and the resource key. Entries without one, such as
    ''' "ms-settings:privacy", produce blank info. The "os.previewbuilds" key can't come from the
    ''' DLL scan, which yields only ms-settings: URIs, so it is reachable only through
    ''' GetSettingsDisplayName.
    ''' </summary>
    Private Shared Function GetSettingFullNameWin10(uri As String) As String
        ' Every key is lower case, so lower-casing here makes the match case-insensitive,
        ' consistent with the caches.
        Dim value As String = uri.ToLower()
        Select Case value
            Case "ms-settings:savelocations"
                Return "StorageSettings_Microsoft.SystemSettings.Storage$StorageSettings_Text_SaveLocations_Header"
            Case "ms-settings:autoplay"
                Return "DevicesAssociatedDevices_Microsoft.SystemSettings.Set.Devices.AutoPlay.AutoPlayViewResources$AutoPlaySettings_Text_AutoPlay_Title"
            Case "ms-settings:gaming-gamebar"
                Return "GameBar_Microsoft.SystemSettings.Navigation.Gaming.GameBar$GameBar_Text_Main_Title"
            Case "ms-settings:gaming-gamedvr"
                Return "GameDvr_Microsoft.SystemSettings.Navigation.Gaming.GameSettings$GameDvr_Text_Recording_Title"
            Case "ms-settings:gaming-gamemode"
                Return "GameMode_Microsoft.SystemSettings.Navigation.Gaming.GameSettings$GameMode_Text_Main_Title"
            Case "ms-settings:connecteddevices"
                Return "Connections_Microsoft.SystemSettings.Misc.PeopleLib.Connections.ViewModel$Connections_TextBlock_Title"
            Case "ms-settings:yourinfo"
                Return "YourInfo_Microsoft.SystemSettings.Accounts.AccountStartupTasksResources$YourInfo_Text_MainTitle"
            Case "ms-settings:emailandaccounts"
                Return "CoreAccountSettings_Microsoft.SystemSettings.Accounts.AccountsResources$CoreAccountSettings_Text_MainTitle"
            Case "ms-settings:signinoptions"
                Return "SignInOptions_Microsoft.SystemSettings.CloudDomainJoin.SignInOptionsResources$SignInOptions_Text_MainTitle"
            Case "ms-settings:workplace"
                Return "BusinessSettings_Microsoft.SystemSettings.Accounts.AccountManagementResources$BusinessSettings_Text_MainTitle"
            Case "ms-settings:otherusers"
                Return "FamilyUsersPageHeader_Microsoft.SystemSettings.DefaultUXSvc.FamilySafetyResources$FamilyUsersPageHeader_Text_MainTitle"
            Case "ms-settings:sync"
                Return "MDMSettingsHeader_Microsoft.SystemSettings.Accounts.ViewModels.MDMSettings$MdmSync_Text_Title"
            Case "ms-settings:comm-calling"
                Return "EnhancedChannels_Microsoft.SystemSettings.AppControl.Resources$EnhancedChannels_Text_MainTitle"
            Case "ms-settings:comm-messaging"
                Return "CommMessaging_Microsoft.SystemSettings.Accounts.MMS.MmsResources$MMS_Text_Title"
            Case "ms-settings:family-group"
                Return "FamilyGroupsTitle_Microsoft.SystemSettings.DefaultUXSvc.FamilySafetyV3Resources$FamilyGroupsTitle_Text_PageHeader"
            Case "ms-settings:family-notifications"
                Return "ReportsPreferences_Microsoft.SystemSettings.DefaultUXSvc.FamilySafetyV3Resources$ReportsPreferences_Text_Top_Section_Title"
            Case "ms-settings:screenrotation"
                Return "DisplayAdvancedGraphicsSettings_System_Settings_Model_2$DisplayAdvancedGraphicsSettings_AutoRotationToggle_Header"
            Case "ms-settings:screensaver"
                Return "PersonalizationScreenSaver_Control_Panel_New_PersonalizationCpl2$PersonalizationScreenSaverControl_Text_ToBeDisplayedWord"
            Case "ms-settings:presence-sensing"
                Return "PresenceSensing_Microsoft.SystemSettings.AppControl.Resources$PresenceSensing_Text_AddText"
            Case "ms-settings:colors"
                Return "Personalization_Microsoft.SystemSettings.Accessibility.AccessibilityVisualColorsPage$Personalization_Text_Color_Title"
            Case "ms-settings:lockscreen"
                Return "Personalization_Microsoft.SystemSettings.Accessibility.BkgResources$Personalization_LockScreenNoGroupTitle_Text"
            Case "ms-settings:themes"
                Return "Personalization_Microsoft.SystemSettings.Accessibility.BkgResources$Personalization_Themes_Title"
            Case "ms-settings:startupapps"
                Return "AppStartupSettings_Microsoft.SystemSettings.DefaultUXSvc.StartupApps.AppStartupPanel$AppStartupSettings_Text_AllAppsSection_Title"
            Case "ms-settings:appsfeatures"
                Return "Apps_Microsoft.SystemSettings.AppControl.Resources$Apps_Text_Apps_Features"
            Case "ms-settings:defaultapps"
                Return "DefaultApps_Settings_Microsoft.SystemSettings.AppControl.DefaultApps.SetDefaults.DefaultsTemplate.SetDefaultsPageResources$SetDefaults_Header_ApplicationAssociations_Text"
            Case "ms-settings:findmydevice"
                Return "FindMyDevices_Microsoft.SystemSettings.Accounts.FindMyDevices.MdmEditableHelpers.MdmEditableResources$MdmEditable_Text_Title"
            Case "ms-settings:glance"
                Return "MicrosoftContentDelivery_Microsoft.SystemSettings.Glance.GlanceResources$MicrosoftContentDelivery_Text_MainTitle"
            Case "ms-settings:language-us"
                Return "Language_Birch_Resources$Language_Title_Text"
            Case "ms-settings:privacy"
                Return "PrivacySettingsPage_PrivacyToastApp_Text_PrivacyTitle"
            Case "ms-settings:security"
                Return "SoftwareProtection_Microsoft.SystemSettings.DeviceEncryption.Resources$Windows.PrivacyAndSecurity"
            Case "ms-settings:windowsdefender"
                Return "WindowsSecurityCenter_Microsoft.SystemSettings.WindowsDefender.DefenderResources$WindowsSecurityCenter_Main_PageTitle"
            Case "ms-settings:quiethours"
                Return "SystemNotificationProductionName_Microsoft.SystemSettings.DefaultUXSvc.RestrictionPanel.Resources.RestrictionResources$EffectiveOpaqueBrush"
            Case "ms-settings:zoomandscale"
                Return "Display_Microsoft.SystemSettings.Accessibility.DisplayResources$Display_Title_ChangeSizeOfAppsAndTextDynamic"
            Case "ms-settings:workspaces"
                Return "Workspaces_Microsoft.SystemSettings.DefaultUXSvc.WorkspacePanel.WorkspacesResources_2$Workspaces_Name"
            Case "ms-settings:mobile-devices"
                Return "PCHealthBackupSection_Microsoft.SystemSettings.Personalization.Syncv2.SyncResources$Sync_WP8_PhoneTitle"
            Case "ms-settings:windowsspotlight"
                Return "Personalization_Microsoft.SystemSettings.Accessibility.BkgResources$Personalization_WindowsSpotlight_Text"
            Case "ms-settings:crossdevice"
                Return "MultitaskingTitle_Microsoft.SystemSettings.DefaultUXSvc.MultiTaskingPanel.Resources$MultitaskingTitle_Text"
            Case "ms-settings:windows-anytimeupgrade"
                Return "Activation_Text_Link_UpgradeLaunch_CPL$@QuickAction_GoToStoreSys_Upgrade_1"
            Case "ms-settings:windowsinsider"
                Return "Insider_CustomTitle_Microsoft.SystemSettings.DeveloperCustomization.resources$Windows.Insider.PageTitle"
            Case "ms-settings:easeofaccess-cursorandpointersize"
                Return "SpiBackCursorandPointerSize_Microsoft.SystemSettings.Visual.PCMBackUI.PCMBackUIResources$Accessibility_BackupRestore_Page_Title"
            Case "ms-settings:easeofaccess-display"
                Return "EaseOfAccess_TextBlock_SimplicityMakeEverythingEasierToSeeDynamic$EaseOfAccess_Header_MakeTextBigger"
            Case "ms-settings:easeofaccess-otheroptions"
                Return "EaseOfAccess_TextBlock_SeeAllSettingsPageTitle"
            Case "ms-settings:easeofaccess-narrator"
                Return "Accessibility_Options_Narrator_Title"
            Case "ms-settings:easeofaccess-eyecontrol"
                Return "Accessibility_EyeControl_Settings_Intro_Panel_Pre_Title"
            Case "ms-settings:easeofaccess-colorfilter"
                Return "AccessibilityColorFilter_Color_Filters_Title_Dyn_Color_Filters"
            Case "ms-settings:easeofaccess-audio"
                Return "EaseOfAccess_TextBlock_SimplicityHearingAids"
            Case "ms-settings:easeofaccess-cursor"
                Return "EaseOfAccess_Cursor_EasyTextBlock_ChangeCursorThicknessDyn"
            Case "ms-settings:easeofaccess-speechrecognition"
                Return "Accessibility_Options_Heading_Speech_Recognition"
            Case "ms-settings:appcapabilities"
                Return "IdAppCapabilities_Microsoft.SystemSettings.Set.Security.AppCapabilityAccess.AppCapabilityAccessResources$IdAppCapabilities_AppAccessToMicrosoftAccountInfo_Label$AppsVolume_Microsoft-Windows-SoundThemes_Text_ProgramsVolume"
            Case "ms-settings:colorscheme"
                Return "Personalization_Microsoft.SystemSettings.Accessibility.AccessibilityVisualColorsPage$Personalization_Text_DefaultMode"
            Case "ms-settings:display-night-light"
                Return "NightLight_Microsoft.SystemSettings.Display.NightLightSettingsPage.Resources$NightLight_Text_Activation_ColorTemperature"
            Case "ms-settings:display-advancedgraphics"
                Return "GraphicsOptionsPage_Settings_Shell$GraphicsOptionsPage_Shell_GraphicsSettingsOptions"
            Case "ms-settings:display"
                Return "Display_Microsoft.SystemSettings.Accessibility.DisplayResources$Display_Title_BrightnessDynamic"
            Case "ms-settings:bluetooth"
                Return "Bluetooth_Settings_Microsoft.Bluetooth.Resources.Strings/BluetoothPanelResourcesSwitch_Title$Bluetooth_Toggle_On"
            Case "ms-settings:emoji"
                Return "CharacterInputPanelSettingsControlHeader_SettingsControls.CharacterInput.Resources$CharacterInputPanelSettingsControlHeader_Text"
            Case "ms-settings:wheel"
                Return "EnteringStuffPage_DialTitle_EnteringStuffResources$EnteringStuffPage_Dial_EnableDial"
            Case "ms-settings:touchpad"
                Return "TouchpadText_Microsoft.SystemSettings.Input.TouchControlPanel.Resources$TouchpadText_Title"
            Case "ms-settings:typing"
                Return "TypingSettings_Microsoft.SystemSettings.Accessibility.TypingSettingsPage_KeyboardCPL_TypingWizardResources$TypingSettings_Text_VirtualFriendlyName"
            Case "ms-settings:powersleep"
                Return "PowerandSleep_Microsoft.SystemSettings.DefaultUXSvc.PowerAndSleepPanel$PowerPage_Settings_Shell$PowerPage_SleepAfter_Battery"
            Case "ms-settings:usb"
                Return "USBusespowerbrowsingprotection_Unified_Platform_USB_Microsoft$usb_Text_DataSection"
            Case "ms-settings:network-proxy"
                Return "ProxySection_Microsoft.SystemSettings.DefaultUXSvc.VpnSettings.Resources.VpnResources$ProxySection_Text_ProxyLink"
            Case "ms-settings:network-cellular"
                Return "CellularSettingsDescripion_Microsoft.SystemSettings.WirelessNetwork.Resources$CellularSettings_Text_Header"
            Case "ms-settings:network-wifi"
                Return "Network_Microsoft.SystemSettings.WirelessNetwork.Resources$Network_Text_Header"
            Case "ms-settings:network-status"
                Return "Stopusingmydata_Microsoft.SystemSettings.DefaultUXSvc.StopUsingMyDataPanel.Resources$Stopusingmydata_Heading"
            Case "ms-settings:printers"
                Return "DevicesPrinters_Text_AddPrintersAndScanners_a590583000d573402b452678bce98b0af8369e3132a4f3b2159400dfc0b9ab03"
            Case "ms-settings:devices-touchinput-left-and-right-handed"
                Return "DevicesBasicInput_Text_SwitchButtonsDyn"
            Case "os.previewbuilds"
                Return "PreviewBuilds_Microsoft.SystemSettings.Insider.PreviewBuildsPanel.resources$PreviewBuilds_FirstParaText_HeaderText"
            Case "ms-settings:windows-update"
                Return "UpdateAndRecovery_Microsoft.SystemSettings.Set.Control.Update.ControlPanel.Resources$UpdateAndRecovery_Text_WindowsUpdate"
            ' An empty string tells BuildSettingsPageInfo that there is no mapping.
            Case Else : Return ""
        End Select
    End Function
    ''' <summary>
    ''' Lookup table for Windows 11, matched the same way as the Windows 10 table. Most entries here
    ''' have no '$', so BuildSettingsPageInfo gives them blank info. Names come only from '$'
    ''' entries such as "ms-settings:savelocations", "ms-settings:autoplay", the three gaming pages
    ''' and "ms-settings:speech-related".
    ''' </summary>
    Private Shared Function GetSettingFullNameWin11(uri As String) As String
        ' Lower-cased to match the all-lowercase keys below.
        Dim value As String = uri.ToLower()
        Select Case value
            Case "ms-settings:savelocations"
                Return "SystemSettings_Optimize_Drive_Usage$SystemSettings_Save_Locations"
            Case "ms-settings:autoplay"
                Return "DAssociatedDevices_Microsoft.SystemSettings.Set.Devices.AutoPlay.AutoPlayViewResources$AutoPlaySettings_Text_AutoPlay_Title"
            Case "ms-settings:gaming-gamebar"
                Return "SystemSettings_Pivot_GameBar$SystemSettings_GameBar_Main_Title_Text_Header"
            Case "ms-settings:gaming-gamedvr"
                Return "SystemSettings_Pivot_Recording$Settings_GameDvr_ControlDescription_P"
            Case "ms-settings:gaming-gamemode"
                Return "SystemSettings_Pivot_GameMode$SGaming.SystemSettings.Settings.GameMode.Resources/GameMode_Text_Main_Title"
            Case "ms-settings:connecteddevices"
                Return "SystemSettings_CDP_Connections_Title"
            Case "ms-settings:workplace"
                Return "SystemSettings_AAD_JoinOrManage_Header"
            Case "ms-settings:yourinfo"
                Return "EC_ClientResources_2!Microsoft.SystemSettings.Accounts.AccountStartupTasksResources/YourInfo_Text_MainTitle"
            Case "ms-settings:emailandaccounts"
                Return "EC_ClientResources_2!Microsoft.SystemSettings.Accounts.AccountsResources/CoreAccountSettings_Text_MainTitle"
            Case "ms-settings:signinoptions"
                Return "SystemSettings_CDJ_SignInOptionsPanel_header"
            Case "ms-settings:family-group"
                Return "!Windows.Family.Safety/FamilyGroupsTitle_Text_PageHeader"
            Case "ms-settings:otherusers"
                Return "!Windows.Family.Safety/FamilyUsersPageHeader_Text_MainTitle"
            Case "ms-settings:screenrotation"
                Return "DisplayAdvancedGraphicsSettings_AutoRotationToggle_Header"
            Case "ms-settings:screensaver"
                Return "Personalization_Control_Panel_New_PersonalizationCpl2!Control_Panel/PersonalizationScreenSaverControl_Text_ToBeDisplayedWordInt"

            Case "ms-settings:bluetooth"
                Return "DevicesSettings_Microsoft_Bluetooth_Resources!Microsoft.Bluetooth.Resources/BluetoothPanelResourcesSwitch_Title"
            Case "ms-settings:emoji"
                Return "Control_Panel_Resources3!SettingsControls_CharacterInput_Resources/CharacterInputPanelSettingsControlHeader_Text"
            Case "ms-settings:wheel"
                Return "DevicesSettings_Microsoft_System_Devices_EnteringStuff_Resources!EnteringStuffPageDialTitle/EnteringStuffPageDialTitle_DialTitle_EnteringStuffResources"
            Case "ms-settings:touchpad"
                Return "DevicesSettings_Microsoft_System_Devices!Microsoft.Windows.SettingsApp/TouchpadText_Title"
            Case "ms-settings:typing"
                Return "DevicesSettings_Typing_Panel_Title_3!Microsoft.SystemSettings.Accessibility.TypingSettingsPage_KeyboardCPL_TypingWizardResources/TypingSettings_Text_VirtualFriendlyName"
            Case "ms-settings:powersleep"
                Return "Control_Panel_Resources1!Microsoft.SystemSettings.DefaultUXSvc.PowerAndSleepPanel/PowerPage_Settings_Shell_SimplifyWift"
            Case "ms-settings:usb"
                Return "DevicesSettings_Usb_ResetSwitch_Title_3!Unified_Platform_USB_Microsoft/usb_Text_DataSection"
            Case "ms-settings:network-proxy"
                Return "Settings_Proxy_Connections_IpSection_Title"
            Case "ms-settings:network-vpn"
                Return "NetworkAndInternet_Microsoft.SystemSettings.WirelessNetwork.Resources!Microsoft.SystemSettings.DefaultUXSvc/Heading4"
            Case "ms-settings:network-cellular"
                Return "Microsoft.SystemSettings.WirelessNetwork.Resources!Microsoft.SystemSettings.WirelessNetwork.Resources/CellularSettings_Text_Header"
            Case "ms-settings:network-wifi"
                Return "Microsoft.SystemSettings.WirelessNetwork.Resources!Microsoft.SystemSettings.WirelessNetwork.Resources/Network_Text_Header"
            Case "ms-settings:network-status"
                Return "Microsoft.SystemSettings.DefaultUXSvc.StopUsingMyDataPanel.Resources!Microsoft.SystemSettings.DefaultUXSvc.StopUsingMyDataPanel.Resources/StopUsingMyData_Text_StopUsingMyData"
            Case "ms-settings:printers"
                Return "Settings_Listing_AddPrintersAndScanners"
            Case "ms-settings:dateandtime"
                Return "Control_Panel_Resources!Control_Panel/DataAndTime_DateTime_Control_Panel/DATETIME_DateAndTimeTab"
            Case "ms-settings:regionlanguage-formacyclocalizationpage"
                Return "System_LocalizationSettings_FormattingRegion_Header_2!Control_Panel/Globalization_Tab_Formats"
            Case "ms-settings:regionlanguage-administrativepage"
                Return "Control_Panel_Resources!Control_Panel/Administrative_settings"
            Case "ms-settings:keyboard"
                Return "@{DeviceSettings_DefaultBrowser_Platform_Server?ms-resource://SystemSettings/Devices}"
            Case "ms-settings:tabletmode"
                Return "SystemSettings_System_TabletModeSettings_TabletModeDesc"
            Case "ms-settings:multitasking"
                Return "SystemSettings_System_MultitaskingSettings_Header_Text"
            Case "ms-settings:devices-touchinput-left-and-right-handed"
                Return "@{DeviceSettings_DefaultBrowser_Platform_Server?ms-resource://SystemSettings/Value_Left}"
            Case "ms-settings:delivery-optimization"
                Return "Devices_DeliveryOptimization_Title"
            Case "ms-settings:camera"
                Return "@{WindowsMixedRealitySettings_1_0_0_Platform_Client?ms-resource://WindowsMixedRealitySettings/Resources/AutomaticWindowsMixedRealityOpeningHeader_Title}"
            Case "ms-settings:linkphone"
                Return "MyCortana_Cortana_DisplayName"
            Case "ms-settings:speech"
                Return "Speech_microsoft.system.settings.search_displayName_d5ba4c95fc572d8f601f9f89b131a10dd7e8e46c8125598fa66ae6301930117f"
            Case "ms-settings:defaultapps"
                Return "Apps_Microsoft.SystemSettings.AppControl.DefaultApps.SetDefaults.DefaultsTemplate.SetDefaultsPanel/SetDefaults_Header_ApplicationAssociations_Text"
            Case "ms-settings:appsforwebsites"
                Return "Settings_HomePageSettings_LocalizableBrand_Text"
            Case "ms-settings:videoplayback"
                Return "!Apps_Microsoft_SystemSettings_AppControl/Apps_Text_VideoPlayback"
            Case "ms-settings:startupapps"
                Return "SystemSettings_SUA_SettingsPageHeader"
            Case "ms-settings:appsfeatures"
                Return "SystemSettings_Apps_Features"
            Case "ms-settings:findmydevice"
                Return "SystemSettings_DeviceEncryption_FMD_Title"
            Case "ms-settings:about"
                Return "SystemSettings_Device_SettingsPageHeader"
            Case "ms-settings:glance"
                Return "SystemSettings_Glance_Title.SystemSettings_Glance_Page_Title"
            Case "ms-settings:language-us"
                Return "@{SystemSettings_DefaultBrowser_Platform_Client?ms-resource://SystemSettings/SystemSettings_DefaultBrowser_Platform_Client_CustomMenuItem_Language_ShellApplet}"
            Case "ms-settings:privacy"
                Return "PrivacyResourceName"
            Case "ms-settings:security"
                Return "SystemSettings_DeviceEncryption_Header"
            Case "ms-settings:windowsdefender"
                Return "SystemSettings.SecurityCenter_PageResources!WindowsSecurityCenter_Main_PageTitle"
            Case "ms-settings:quiethours"
                Return "Smart_Settings_Microsoft.SystemSettings.DefaultUXSvc.RestrictionPanel.Resources!Microsoft.SystemSettings.DefaultUXSvc.RestrictionPanel.Resources/Smart_Settings_QuietHours_Settings_QuietHours_heading"
            Case "ms-settings:workspaces"
                Return "Workspaces_Microsoft.SystemSettings.DefaultUXSvc.WorkspacePanel.WorkspacesResources_2!Microsoft.SystemSettings.DefaultUXSvc.WorkspacePanel.WorkspacesResources_2/Workspaces_Name"
            Case "ms-settings:windowsspotlight"
                Return "Personalization_ContentDelivery_Resources_Microsoft.SystemSettings.Personalization.DesktopSpotlight.Resources!Microsoft.SystemSettings.Personalization.DesktopSpotlight.Resources/DesktopSpotlight_Text_Headers_DesktopBackground"
            Case "ms-settings:display-advanced"
                Return "DisplayAdvancedSettings_LayoutTitle_Microsoft.SystemSettings.Accessibility.DisplayResources!Microsoft.SystemSettings.Accessibility.DisplayResources/DisplayAdvancedSettings_LayoutTitle"
            Case "ms-settings:windows-anytimeupgrade"
                Return "Microsoft.Security.Ngc.ClientResources!Microsoft.Security.Ngc.ClientResources/AnyUpgrade_Link_Install"
            Case "ms-settings:windowsinsider"
                Return "SystemSettings_Developer_Insider_Page_Header"
            Case "ms-settings:easeofaccess-cursorandpointersize"
                Return "SystemSettings_ColorsAndAppearance_Header_Text"
            Case "ms-settings:screenclipping"
                Return "Devices_ScreenClip_Title"
            Case "ms-settings:contrast-granular"
                Return "Microsoft.SettingsAppX!ms-resource://EaseOfAccess_Resources/ContrastThemesToggle_Array__ContrastTheme_ContrastThemes_Setting_Toggles_AdjustValue"
            Case "ms-settings:easeofaccess-display"
                Return "Microsoft.SettingsAppX!ms-resource://EaseOfAccess_Resources/EaseOfAccess_TextBlock_SimplicityMakeEverythingDynamic"
            Case "ms-settings:easeofaccess-magnifier"
                Return "Microsoft.SettingsAppX!ms-resource://EaseOfAccess_Resources/EaseOfAccess_MagnificationModeComboBox_Docked_DisplayName"
            Case "ms-settings:easeofaccess-colorfilter"
                Return "@{EaseOfAccess.InternalResources?ms-resource://EaseOfAccess_Resources/ColorFilters/Accessibility_ColorFilters_ToggleOn.OnContent}"
            Case "ms-settings:easeofaccess-highcontrast"
                Return "@{WindowsAcceCenterClientResources?ms-resource://WindowsAccessibility_CenterClientResources/Resources/settings_color_contrast_ms_settings_accessibility_highcontrast_text?ms-resource://WindowsAccessibility_CenterClientResources/HighContrastEditLink.EditLink}"
            Case "ms-settings:easeofaccess-narrator"
                Return "Accessibility_Options_Narrator_Title"
            Case "ms-settings:easeofaccess-speechrecognition"
                Return "Accessibility_Speech_Title_Text"
            Case "ms-settings:easeofaccess-closedcaptioning"
                Return "EaseOfAocess_TextBlock_ClosedCaptionCustomization"
            Case "ms-settings:cortana-permissions"
                Return "Cortana_resource_Settings_findYourselfUsing"
            Case "ms-settings:cortana-notifications"
                Return "!Cortana_resource/Setting_ShowMyReminderOnLockScreen_Content.Cortana_resource/Settings_ShowReminderNotificationOnLockScreen"
            Case "ms-settings:speech-related"
                Return "Cortana_Settings_Related_Speech$Cortana_Settings_Speech_Privacy"
            Case "ms-settings:safety-and-privacy"
                Return "Cortana_Settings_ResourceID_anyScreens"
            Case "ms-settings:cortana-windowssearch"
                Return "Search_Microsoft.SystemSettings.Cortana.SearchResources!Microsoft.SystemSettings.Cortana.SearchResources/Settings_Search_SearchHistory"
            Case "ms-settings:easeofaccess-cursor"
                Return "Microsoft.SettingsAppX!ms-resource://EaseOfAccess_Resources/EaseOfAccess_CursorSizeHeader"
            Case "ms-settings:colorscheme"
                Return "Personalization_ContentDelivery_Resources_Microsoft.SystemSettings.Personalization.DesktopSpotlight.Resources!Microsoft.SystemSettings.Personalization.DesktopSpotlight.Resources/DesktopSpotlight_Text_Headers_DesktopBackground"
            Case "ms-settings:display-night-light"
                Return "SystemSettings_Display_NightLight_Controls_SettingsCard_Header"
            Case "ms-settings:display-advancedgraphics"
                Return "Settings-Settings-Shell_Systems_Resource_Strings!Settings-Settings-Shell_Systems_Resource_Strings/GraphicsSettingsLink.Text"
            Case "ms-settings:display"
                Return "DevicesSettings_Devices_DeviceDisplay_TabHeader"
            Case "ms-settings:backup"
                Return "SpiBackupOld_Microsoft.SystemSettings.Visual.PCMBackUI.PCMBackUIResources!Microsoft.SystemSettings.Visual.PCMBackUI.PCMBackUIResources/Accessibility_BackupRestore_Page_configuring_backup_suggestion_title"
            Case "ms-settings:default-printer"
                Return "SystemSettings_Devices_Printers_ers_Subtitle3"
            Case "ms-settings:superfetch-title"
                Return "Settings_SuperFetch_Category_Title"
            Case "ms-settings:windowssecurity"
                Return "SystemSettings_PCHealth_SecurityStatusMessage_Title"
            Case "ms-settings:flight-settings"
                Return "FD_ResourcesId_The_Insider_Program_for_Business"
            ' Unlisted URIs return "", which BuildSettingsPageInfo turns into blank info that is
            ' still cached.
            Case Else : Return ""
        End Select

    End Function
End Class
End Namespace
