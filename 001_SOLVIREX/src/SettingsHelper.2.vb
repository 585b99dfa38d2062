' Lists Windows Settings page URIs and looks up a localized group and display name for each one.
' The URI list comes from scanning SystemSettingsBroker.DLL as UTF-16 text. The names come from
' per-version tables whose entries are resolved as indirect resource strings. Both results live in
' shared fields guarded by one lock and are saved to a line-based file under local app data. That
' file is keyed by the DLL's last write time and by whether the system is Windows 11. Every public
' method first calls EnsureCacheMetadataLoaded, which reloads state when a key changes, then fills
' any missing entries and saves the file.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

Namespace SOLVIREX
Public Class SettingsHelper
    ''' <summary>
    ''' Single lock for every shared field below; methods ending in _NoLock assume the caller
    ''' already holds it.
    ''' </summary>
    Private Shared ReadOnly settingsHelperSyncRoot As New Object()
    Private Shared ReadOnly settingsCacheFile As String = Path.Combine(
        Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "SOLVIREX", "cache", "SettingsInfo.cache")
    ''' <summary>
    ''' Both the source of the URI scan and, through its last write time, part of the cache key.
    ''' </summary>
    Private Shared ReadOnly systemSettingsFile As String = Path.Combine(
        Environment.GetFolderPath(Environment.SpecialFolder.Windows), "System32", "SystemSettingsBroker.DLL")

    ''' <summary>
    ''' Together with the two key fields that follow, decides whether the in-memory state still
    ''' matches the current system.
    ''' </summary>
    Private Shared cacheMetadataLoaded As Boolean
    ''' <summary>
    ''' MinValue is also what GetCurrentSystemSettingsWriteTimeUtc returns on failure, so an
    ''' unreadable DLL still gives a stable key.
    ''' </summary>
    Private Shared cachedDllWriteTimeUtc As DateTime = DateTime.MinValue
    Private Shared cachedIsWindows11 As Boolean
    ''' <summary>
    ''' Nothing means the DLL has not been scanned for the current keys; the loader also leaves it
    ''' Nothing when the file has no U| lines.
    ''' </summary>
    Private Shared cachedSettingsUris As List(Of String)
    ''' <summary>
    ''' Keyed case-insensitively by URI. Entries with empty names are kept too, so a URI with no
    ''' table match is not looked up again.
    ''' </summary>
    Private Shared cachedSettingsDisplayNames As Dictionary(Of String, SettingsPageInfo)

    ''' <summary>
    ''' One entry per settings URI; GroupName and DisplayName are empty when no table entry matched.
    ''' </summary>
    Public Structure SettingsPageInfo
        Public Uri As String
        Public GroupName As String
        Public DisplayName As String

        Public Sub New(pageUri As String, pageGroupName As String, pageDisplayName As String)
            Me.Uri = pageUri
            Me.GroupName = pageGroupName
            Me.DisplayName = pageDisplayName
        End Sub
    End Structure

    ''' <summary>
    ''' Any error, such as a missing file, yields MinValue instead of an exception.
    ''' </summary>
    Private Shared Function GetCurrentSystemSettingsWriteTimeUtc() As DateTime
        Try
            Return File.GetLastWriteTimeUtc(systemSettingsFile)
        Catch
            Return DateTime.MinValue
        End Try
    End Function

    ''' <summary>
    ''' Base64 keeps "|" and line breaks out of stored values, so each field stays on one line and
    ''' splits cleanly; Nothing is treated as empty text.
    ''' </summary>
    Private Shared Function EncodeCacheValue(value As String) As String
        If value Is Nothing Then value = ""
        Return Convert.ToBase64String(Encoding.UTF8.GetBytes(value))
    End Function

    ''' <summary>
    ''' Malformed Base64 decodes to empty text, so one damaged field never aborts the whole load.
    ''' </summary>
    Private Shared Function DecodeCacheValue(value As String) As String
        If value = "" Then Return ""

        Try
            Return Encoding.UTF8.GetString(Convert.FromBase64String(value))
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Reads both keys outside the lock, then compares them under it. If either differs from the
    ''' loaded keys, all cached data is dropped and the file is read again; the file is kept only
    ''' when its header matches the new keys. Example: an update rewrites the DLL, its write time
    ''' changes, the stored D| ticks no longer match, so the next listing rescans the DLL.
    ''' </summary>
    Private Shared Sub EnsureCacheMetadataLoaded()
        Dim currentDllWriteTimeUtc = GetCurrentSystemSettingsWriteTimeUtc()
        Dim currentIsWindows11 = DetectWindowsVersion.IsCurrentWindows11()

        SyncLock settingsHelperSyncRoot
            If cacheMetadataLoaded AndAlso cachedDllWriteTimeUtc = currentDllWriteTimeUtc AndAlso
               cachedIsWindows11 = currentIsWindows11 Then
                Return
            End If

            cachedDllWriteTimeUtc = currentDllWriteTimeUtc
            cachedIsWindows11 = currentIsWindows11
            cachedSettingsUris = Nothing
            ' A fresh dictionary here lets later code index it directly even when the file is
            ' missing or rejected.
            cachedSettingsDisplayNames = New Dictionary(Of String, SettingsPageInfo)(StringComparer.OrdinalIgnoreCase)
            ' Set before loading, so a missing or rejected file still counts as loaded for these
            ' keys and is not re-read on every call.
            cacheMetadataLoaded = True

            TryLoadPersistentCache_NoLock()
        End SyncLock
    End Sub

    ''' <summary>
    ''' Caller must hold the lock and must already have set cachedDllWriteTimeUtc and
    ''' cachedIsWindows11, because the header is checked against them. Expected layout: a version
    ''' tag line, "D|ticks", "P|1" or "P|0", then any number of U| and I| lines. Any mismatch
    ''' returns early and leaves the empty state the caller set up.
    ''' </summary>
    Private Shared Sub TryLoadPersistentCache_NoLock()
        Try
            If Not File.Exists(settingsCacheFile) Then Return

            Dim lines = File.ReadAllLines(settingsCacheFile, Encoding.UTF8)
            If lines.Length < 3 Then Return
            If lines(0) <> "SettingsInfoCacheV1" Then Return

            Dim dllWriteTimeLine = lines(1)
            Dim platformLine = lines(2)
            If Not dllWriteTimeLine.StartsWith("D|") OrElse Not platformLine.StartsWith("P|") Then Return

            Dim cachedWriteTicks As Long
            If Not Long.TryParse(dllWriteTimeLine.Substring(2), cachedWriteTicks) Then Return
            ' Example: a stored "D|100" against a current write time of 200 ticks rejects the
            ' whole file.
            If cachedWriteTicks <> cachedDllWriteTimeUtc.Ticks Then Return

            ' Any value other than "1" reads as not Windows 11.
            Dim cachedWin11 = platformLine.Substring(2) = "1"
            If cachedWin11 <> cachedIsWindows11 Then Return

            Dim settingsUris As New List(Of String)
            Dim settingsDisplayNames As New Dictionary(Of String, SettingsPageInfo)(StringComparer.OrdinalIgnoreCase)

            ' A file with no U| lines, as saved by a name lookup before any listing, leaves the
            ' list Nothing, so listAllSettingsURIs scans the DLL.
            For i = 3 To lines.Length - 1
                Dim line = lines(i)

                If line.StartsWith("U|") Then
                    settingsUris.Add(DecodeCacheValue(line.Substring(2)))
                ElseIf line.StartsWith("I|") Then
                    ' Base64 never contains "|", so a well-formed I| line splits into exactly four
                    ' parts: the tag, the URI, the group and the name. Lines with any other count
                    ' are skipped.
                    Dim parts = line.Split("|"c)
                    If parts.Length = 4 Then
                        Dim infoUri = DecodeCacheValue(parts(1))
                        ' A URI that appears twice keeps the values from its last line.
                        settingsDisplayNames(infoUri) = New SettingsPageInfo(
                            infoUri,
                            DecodeCacheValue(parts(2)),
                            DecodeCacheValue(parts(3)))
                    End If
                End If
            Next

            If settingsUris.Count > 0 Then cachedSettingsUris = settingsUris
            ' Assigned only after the whole file has parsed, so an exception part way through
            ' leaves the empty dictionary from EnsureCacheMetadataLoaded in place.
            cachedSettingsDisplayNames = settingsDisplayNames
        Catch
            ' 缓存损坏时忽略，后续直接重新分析 DLL。
        End Try
    End Sub

    ''' <summary>
    ''' Caller must hold the lock. Writes the full current state under the keys it was loaded for,
    ''' so the next load accepts it only on the same DLL and platform.
    ''' </summary>
    Private Shared Sub SavePersistentCache_NoLock()
        Try
            Dim cacheDirectory = Path.GetDirectoryName(settingsCacheFile)
            If Not String.IsNullOrEmpty(cacheDirectory) Then
                Directory.CreateDirectory(cacheDirectory)
            End If

            ' Writing to a side file and then copying it means a failed write leaves the previous
            ' cache file unchanged.
            Dim tempCacheFile = settingsCacheFile & ".tmp"
            Dim lines As New List(Of String) From {
                "SettingsInfoCacheV1",
                "D|" & cachedDllWriteTimeUtc.Ticks.ToString(System.Globalization.CultureInfo.InvariantCulture),
                "P|" & If(cachedIsWindows11, "1", "0")
            }

            If cachedSettingsUris IsNot Nothing Then
                For Each uri As String In cachedSettingsUris
                    lines.Add("U|" & EncodeCacheValue(uri))
                Next
            End If

            If cachedSettingsDisplayNames IsNot Nothing Then
                For Each info As KeyValuePair(Of String, SettingsPageInfo) In cachedSettingsDisplayNames
                    lines.Add("I|" & EncodeCacheValue(info.Key) & "|" & EncodeCacheValue(info.Value.GroupName) & "|" & EncodeCacheValue(info.Value.DisplayName))
                Next
            End If

            File.WriteAllLines(tempCacheFile, lines.ToArray(), Encoding.UTF8)
            File.Copy(tempCacheFile, settingsCacheFile, True)
            File.Delete(tempCacheFile)
        Catch
            ' 写缓存失败时不影响应用正常运行，下次启动重新分析 DLL 即可。
        End Try
    End Sub

    ''' <summary>
    ''' Decodes the whole DLL as UTF-16 so that embedded wide strings become searchable text; binary
    ''' parts turn into noise the pattern does not match. If reading fails, whatever was collected
    ''' so far is returned, usually an empty list.
    ''' </summary>
    Private Shared Function ExtractSettingsUrisFromDll() As List(Of String)
        Dim settingsUris As New List(Of String)

        Try
            Dim buffer() As Byte = File.ReadAllBytes(systemSettingsFile)
            Dim dllText = Encoding.Unicode.GetString(buffer)

            Dim uris As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            ' Matches run from the prefix up to the next whitespace or the string's terminating
            ' NUL. Results are lowercased and put in a case-insensitive set, so "MS-Settings:Fonts"
            ' and "ms-settings:fonts" become one entry.
            For Each settingMatch As Match In Regex.Matches(dllText, "(?:ms-settings|windowsdefender)[^\s\0]+", RegexOptions.IgnoreCase)
                uris.Add(settingMatch.Value.ToLowerInvariant())
            Next

            For Each uri In uris
                settingsUris.Add(uri)
            Next

            ' Ordinal case-insensitive sorting gives the same order on every scan of the same DLL.
            settingsUris.Sort(StringComparer.OrdinalIgnoreCase)
        Catch
            ' DLL 被锁定或无权限访问时，直接返回当前已解析的结果。
        End Try

        Return settingsUris
    End Function

    ''' <summary>
    ''' Checks the Windows version again rather than using cachedIsWindows11. The lookup returns
    ''' "Group$Suffix". For example, "Touchpad$SystemSettingsAdminFlows" gives the group "Touchpad",
    ''' and "SystemSettingsAdminFlows" is passed to GetDisplayName with "Touchpad" as the page key.
    ''' </summary>
    Private Shared Function BuildSettingsPageInfo(uri As String) As SettingsPageInfo
        Dim temp As String

        If DetectWindowsVersion.IsCurrentWindows11() Then
            temp = GetSettingFullNameWin11(uri)
        Else
            temp = GetSettingFullNameWin10(uri)
        End If

        ' Table misses return empty text, which falls through to an entry with empty names.
        If temp <> "" Then
            Dim parts = temp.Split("$"c)
            ' A value with no "$" splits into one part and also ends as an entry with empty names.
            If parts.Length >= 2 Then
                Return New SettingsPageInfo(uri, parts(0), GetDisplayName(parts(1), parts(0)))
            End If
        End If

        Return New SettingsPageInfo(uri, "", "")
    End Function

    ''' <summary>
    ''' Scans and saves only when no list is cached, and returns a copy so callers cannot change the
    ''' shared list. An empty scan result is cached in memory but saved with no U| lines, so the
    ''' loader sees no list after a restart and the DLL is scanned again.
    ''' </summary>
    Public Shared Function listAllSettingsURIs() As List(Of String)
        EnsureCacheMetadataLoaded()

        SyncLock settingsHelperSyncRoot
            If cachedSettingsUris Is Nothing Then
                cachedSettingsUris = ExtractSettingsUrisFromDll()
                SavePersistentCache_NoLock()
            End If

            Return New List(Of String)(cachedSettingsUris)
        End SyncLock
    End Function

    ''' <summary>
    ''' An empty or Nothing URI returns two empty strings without touching the cache. Lookups ignore
    ''' case, so "MS-SETTINGS:FONTS" finds an entry stored as "ms-settings:fonts". Each miss
    ''' rewrites the whole cache file.
    ''' </summary>
    Public Shared Function GetSettingsDisplayName(uri As String) As Tuple(Of String, String)
        If String.IsNullOrEmpty(uri) Then Return Tuple.Create("", "")

        EnsureCacheMetadataLoaded()

        SyncLock settingsHelperSyncRoot
            If cachedSettingsDisplayNames IsNot Nothing AndAlso cachedSettingsDisplayNames.ContainsKey(uri) Then
                Dim cached = cachedSettingsDisplayNames(uri)
                Return Tuple.Create(cached.GroupName, cached.DisplayName)
            End If

            Dim result = BuildSettingsPageInfo(uri)
            ' Stored even when both names are empty, so the miss is remembered.
            cachedSettingsDisplayNames(uri) = result
            SavePersistentCache_NoLock()
            Return Tuple.Create(result.GroupName, result.DisplayName)
        End SyncLock
    End Function

    ''' <summary>
    ''' Returns one entry per cached URI in the list's sorted order. Unlike listAllSettingsURIs, a
    ''' freshly scanned list is not saved on its own. It reaches the file only when at least one
    ''' name had to be built, which is always the case for a fresh scan with at least one URI.
    ''' </summary>
    Public Shared Function GetAllSettingsPageInfos() As List(Of SettingsPageInfo)
        EnsureCacheMetadataLoaded()

        SyncLock settingsHelperSyncRoot
            If cachedSettingsUris Is Nothing Then
                cachedSettingsUris = ExtractSettingsUrisFromDll()
            End If

            Dim result As New List(Of SettingsPageInfo)(cachedSettingsUris.Count)
            Dim cacheChanged As Boolean = False

            ' Names are built here one URI at a time, and each build may resolve a resource
            ' string, so the first call on a fresh cache is the slow one.
            For Each uri In cachedSettingsUris
                Dim pageInfo As SettingsPageInfo
                If cachedSettingsDisplayNames.ContainsKey(uri) Then
                    pageInfo = cachedSettingsDisplayNames(uri)
                Else
                    pageInfo = BuildSettingsPageInfo(uri)
                    cachedSettingsDisplayNames(uri) = pageInfo
                    cacheChanged = True
                End If

                result.Add(pageInfo)
            Next

            ' A single save after the loop, instead of one save per new entry.
            If cacheChanged Then
                SavePersistentCache_NoLock()
            End If

            Return result
        End SyncLock
    End Function

    '获取控制面板项名称
    Private Shared Function GetDisplayName(ByVal MapSubtreeName As String, ByVal PageKey As String) As String
        ' Example: "Touchpad$SystemSettingsAdminFlows" arrives as MapSubtreeName
        ' "SystemSettingsAdminFlows" and PageKey "Touchpad". The string then names the
        ' SystemSettingsAdminFlows .pri file and ends in "/Resources/Touchpad}".
        Dim indirectString = "@{Microsoft." & MapSubtreeName & ".pri?ms-resource://Microsoft./Resources/" & PageKey & "}"
        Dim resolvedName = GetResourceStringFromFile.GetResourceFromIndirectString(indirectString)

        ' A Nothing result becomes empty text, so callers always receive a string.
        Return If(resolvedName, "")
    End Function

    '获取设置页在Windows 10中的全名
    Private Shared Function GetSettingFullNameWin10(ByVal uri As String) As String
        ' Keys are compared after lowercasing, so mixed-case input still matches. The result is
        ' "PageKey$Subtree", or empty text for any URI not listed. Several URIs map to different
        ' keys than in the Windows 11 table; for example, "ms-settings:fonts" gives Fonts here but
        ' FontGallery there.
        Select Case uri.ToLower
            '===========System==========
            Case "ms-settings:notifications"
                Return "notifications$SystemSettingsAdminFlows"
            Case "ms-settings:powersleep"
                Return "Feature_PowerSleep$SystemSettingsAdminFlows"
            Case "ms-settings:batterysaver"
                Return "BatterySaver$SystemSettingsAdminFlows"
            Case "ms-settings:batterysaver-settings"
                Return "BatterySaver_Settings$SystemSettingsAdminFlows"
            Case "ms-settings:devices-touchpad"
                Return "Touchpad$SystemSettingsAdminFlows"
            Case "ms-settings:connecteddevices"
                Return "CrossDevice$SystemSettingsAdminFlows"
            Case "ms-settings:maps"
                Return "Maps_SettingsSection$SystemSettingsAdminFlows"
            Case "ms-settings:spatial-sound"
                Return "SpatialSound$SystemSettingsAdminFlows"
            Case "ms-settings:display-advanced"
                Return "GraphicsSettings$SystemSettingsAdminFlows"
            Case "ms-settings:storagesense"
                Return "SystemStorageManagement$SystemSettingsAdminFlows"
            Case "ms-settings:quiethours"
                Return "AssistHours$SystemSettingsAdminFlows"
            Case "ms-settings:screensketch"
                Return "ScreenSketch$SystemSettingsAdminFlows"
            Case "ms-settings:cortana-windowssearch"
                Return "SearchSettings$SystemSettingsAdminFlows"
            Case "ms-settings:windowsdefender"
                Return "WindowsDefender$SystemSettingsAdminFlows"
            Case "ms-settings:developers"
                Return "DeveloperToolsSettings$SystemSettingsAdminFlows"
            Case "ms-settings:defaultapps-camera"
                Return "Camera_DefaultApp$SystemSettingsAdminFlows"
            Case "ms-settings:notifications-cortana"
                Return "Cortana_Notifications$SystemSettingsAdminFlows"

                '===========Devices===========
            Case "ms-settings:devices"
                Return "DevicesFlow_Devices$SystemSettingsAdminFlows"
            Case "ms-settings:devices-autoplay"
                Return "AutoPlay$SystemSettingsAdminFlows"
            Case "ms-settings:fonts"
                Return "Fonts$SystemSettingsAdminFlows"

                '===========Personalization==========
            Case "ms-settings:personalization-background"
                Return "Personalization_Background$SystemSettingsAdminFlows"
            Case "ms-settings:personalization-colors"
                Return "Personalization_Color$SystemSettingsAdminFlows"
            Case "ms-settings:personalization-lockscreen"
                Return "Personalization_LockScreen$SystemSettingsAdminFlows"
            Case "ms-settings:themes"
                Return "Themes$SystemSettingsAdminFlows"
            Case "ms-settings:personalization-start"
                Return "Start$SystemSettingsAdminFlows"
            Case "ms-settings:taskbar"
                Return "Taskbar$SystemSettingsAdminFlows"

                '===========Accounts===========
            Case "ms-settings:yourinfo"
                Return "YourInfo$SystemSettingsAdminFlows"
            Case "ms-settings:emailandaccounts"
                Return "EmailandAccounts$SystemSettingsAdminFlows"
            Case "ms-settings:signinoptions"
                Return "SignInOptions$SystemSettingsAdminFlows"
            Case "ms-settings:workplace"
                Return "SamP_WPSettings$SystemSettingsAdminFlows"
            Case "ms-settings:sync"
                Return "SyncYourSettings$SystemSettingsAdminFlows"

                '===========Privacy==========
            Case "ms-settings:privacy-location"
                Return "LocationInSettings$SystemSettingsAdminFlows"
            Case "ms-settings:privacy-speechtyping"
                Return "Speech_Inking_Typing$SystemSettingsAdminFlows"
            Case "ms-settings:privacy-accountinfo"
                Return "AccountInfoPrivacy$SystemSettingsAdminFlows"
            Case "ms-settings:privacy-contacts"
                Return "ContactsPrivacy$SystemSettingsAdminFlows"
            Case "ms-settings:privacy-appointments"
                Return "CalendarPrivacy$SystemSettingsAdminFlows"
            Case "ms-settings:privacy-feedback"
                Return "FeedbackDiagnostics$SystemSettingsAdminFlows"
            Case "ms-settings:privacy-backgroundapps"
                Return "BackgroundApps$SystemSettingsAdminFlows"
            Case "ms-settings:appdiagnostics"
                Return "Breadth_AppDiagnostics_Flyout$SystemSettingsAdminFlows"

                '===========Network===========
            Case "ms-settings:datausage"
                Return "DataUsageFlow$SystemSettingsAdminFlows"

            Case "microsoft.soundandhardware"
                Return "SoundAndHardware$åA ‚1SBtùØ¢h"
            Case "microsoft.security"
                Return "Security$åA ‚1SBtùØ¢h"
            Case "ms-settings:tabletmode"
                Return "UseTabletMode$åA ‚1SBtùØ!abletModehvòÆ!ò£±SÑâGtùØ¢h"

            ' Unlisted URIs, including most of those found in the DLL, get empty text and
            ' therefore empty names.
            Case Else
                Return ""
        End Select
    End Function

    '获取设置页在Windows 11中的全名
    Private Shared Function GetSettingFullNameWin11(ByVal uri As String) As String
        ' Same lookup contract as the Windows 10 table, with its own set of keys. AutoPlay is
        ' listed here under "ms-settings:autoplay", but under "ms-settings:devices-autoplay" in
        ' the Windows 10 table, so the same URI can resolve on one version only.
        Select Case uri.ToLower
            '===========System==========
            Case "ms-settings:notifications"
                Return "notifications$SystemSettingsAdminFlows"
            Case "ms-settings:powersleep"
                Return "Feature_PowerSleep$SystemSettingsAdminFlows"
            Case "ms-settings:batterysaver"
                Return "BatterySaver$SystemSettingsAdminFlows"
            Case "ms-settings:batterysaver-settings"
                Return "BatterySaver_Settings$SystemSettingsAdminFlows"
            Case "ms-settings:devices-touchpad"
                Return "Touchpad$SystemSettingsAdminFlows"
            Case "ms-settings:connecteddevices"
                Return "CrossDevice$SystemSettingsAdminFlows"
            Case "ms-settings:maps"
                Return "Navigation$SystemSettingsAdminFlows"
            Case "ms-settings:display-advanced"
                Return "AdvancedDisplaySettings$SystemSettingsAdminFlows"
            Case "ms-settings:storagesense"
                Return "StorageRecommendations$SystemSettingsAdminFlows"
            Case "ms-settings:quiethours"
                Return "Assist_Hours$SystemSettingsAdminFlows"
            Case "ms-settings:screensketch"
                Return "SnippingToolAppList$SystemSettingsAdminFlows"
            Case "ms-settings:cortana-windowssearch"
                Return "search$SystemSettingsAdminFlows"
            Case "ms-settings:windowsdefender"
                Return "WindowsDefender$SystemSettingsAdminFlows"
            Case "ms-settings:developers"
                Return "EnablingStudioFlows$SystemSettingsAdminFlows"
            Case "ms-settings:tabletmode"
                Return "UseTabletMode$SystemSettingsAdminFlows"
            Case "ms-settings:defaultapps-camera"
                Return "Camera_DefaultApp$SystemSettingsAdminFlows"

                '===========Devices===========
            Case "ms-settings:devices"
                Return "DevicesFlow_Devices$SystemSettingsAdminFlows"
            Case "ms-settings:autoplay"
                Return "AutoPlay$SystemSettingsAdminFlows"
            Case "ms-settings:fonts"
                Return "FontGallery$SystemSettingsAdminFlows"

                '===========Personalization==========
            Case "ms-settings:personalization-background"
                Return "DesktopBackgroundTile$SystemSettingsAdminFlows"
            Case "ms-settings:personalization-colors"
                Return "DWMColorsSettings$SystemSettingsAdminFlows"
            Case "ms-settings:personalization"
                Return "Settings_Personalization$SystemSettingsAdminFlows"
            Case "ms-settings:deviceencryption"
                Return "SettingsBDE$SystemSettingsAdminFlows"
            Case "ms-settings:privacy-speech"
                Return "Speech_Inking_Typing$SystemSettingsAdminFlows"
            Case "ms-settings:privacy-feedback"
                Return "SendDataToMicrosoft$SystemSettingsAdminFlows"
            Case "ms-settings:privacy-backgroundapps"
                Return "BackgroundApps$SystemSettingsAdminFlows"

            Case "microsoft.soundandhardware"
                Return "SoundAndHardware$åA ‚1SBtùØ¢h"
            Case "microsoft.security"
                Return "Security$åA ‚1SBtùØ¢h"

            ' As in the Windows 10 table, empty text here leads to an entry with empty names.
            Case Else
                Return ""
        End Select
    End Function
End Class
End Namespace
