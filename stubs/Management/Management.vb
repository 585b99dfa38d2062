' Stand-in for Windows WMI (System.Management), which Mono does not implement.
' It answers the two classes the hosts editor queries, Win32_NetworkAdapterConfiguration and
' Win32_NetworkAdapter, from this machine's own adapters (System.Net.NetworkInformation),
' leaving out loopback. SetDNSServerSearchOrder never touches the machine's real DNS: the order
' is kept in a file of this stand-in's own, one server per line, under
' LocalApplicationData/WmiStandIn/dns-<SettingID>.txt, and is read back from there.

Namespace System.Management

    ''' <summary>A WMI class; GetInstances lists its objects. Unknown classes have none.</summary>
    Public Class ManagementClass
        Implements IDisposable

        Private ReadOnly _className As String

        Public Sub New(className As String)
            _className = className
        End Sub

        Public Function GetInstances() As ManagementObjectCollection
            Dim items As New List(Of ManagementObject)
            Dim isConfig = String.Equals(_className, ConfigClass, StringComparison.OrdinalIgnoreCase)
            Dim isAdapter = String.Equals(_className, AdapterClass, StringComparison.OrdinalIgnoreCase)
            If isConfig OrElse isAdapter Then
                Dim index = 0
                For Each nic In NetworkInterface.GetAllNetworkInterfaces()
                    If nic.NetworkInterfaceType = NetworkInterfaceType.Loopback Then Continue For
                    index += 1
                    Dim caption = String.Format("[{0:D8}] {1}", index, nic.Description)
                    Dim mo As New ManagementObject(If(isConfig, ConfigClass, AdapterClass), nic.Id)
                    mo("Caption") = caption
                    If isConfig Then
                        mo("SettingID") = nic.Id
                        mo("IPEnabled") = nic.OperationalStatus = OperationalStatus.Up AndAlso HasIPv4(nic)
                        mo("DHCPEnabled") = DhcpEnabled(nic)
                        mo("DNSServerSearchOrder") = DnsStore.Read(nic)
                    Else
                        mo("NetConnectionID") = nic.Name
                        Dim status As UShort = 0
                        If nic.OperationalStatus = OperationalStatus.Up Then status = 2US
                        If nic.OperationalStatus = OperationalStatus.Down Then status = 7US
                        mo("NetConnectionStatus") = status
                    End If
                    items.Add(mo)
                Next
            End If
            Return New ManagementObjectCollection(items)
        End Function

        Friend Const ConfigClass As String = "Win32_NetworkAdapterConfiguration"
        Friend Const AdapterClass As String = "Win32_NetworkAdapter"

        Private Shared Function HasIPv4(nic As NetworkInterface) As Boolean
            Try
                Return nic.GetIPProperties().UnicastAddresses.Any(Function(a) a.Address.AddressFamily = AddressFamily.InterNetwork)
            Catch
                Return False
            End Try
        End Function

        Private Shared Function DhcpEnabled(nic As NetworkInterface) As Boolean
            Try
                Return nic.GetIPProperties().GetIPv4Properties().IsDhcpEnabled
            Catch
                ' Mono does not know this on every platform.
                Return False
            End Try
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>The objects GetInstances found.</summary>
    Public Class ManagementObjectCollection
        Implements IEnumerable(Of ManagementObject), IDisposable

        Private ReadOnly _items As List(Of ManagementObject)

        Friend Sub New(items As List(Of ManagementObject))
            _items = items
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of ManagementObject) Implements IEnumerable(Of ManagementObject).GetEnumerator
            Return _items.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As Collections.IEnumerator Implements Collections.IEnumerable.GetEnumerator
            Return _items.GetEnumerator()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>A bag of named properties; a property never set reads as Nothing.</summary>
    Public Class ManagementBaseObject
        Private ReadOnly _props As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Default Public Property Item(propertyName As String) As Object
            Get
                Dim value As Object = Nothing
                _props.TryGetValue(propertyName, value)
                Return value
            End Get
            Set(value As Object)
                _props(propertyName) = value
            End Set
        End Property
    End Class

    ''' <summary>One adapter, as seen through one of the two WMI classes.</summary>
    Public Class ManagementObject
        Inherits ManagementBaseObject

        Private ReadOnly _className As String
        Private ReadOnly _settingId As String

        Friend Sub New(className As String, settingId As String)
            _className = className
            _settingId = settingId
        End Sub

        Public Function GetMethodParameters(methodName As String) As ManagementBaseObject
            Return New ManagementBaseObject()
        End Function

        ''' <summary>Only SetDNSServerSearchOrder on Win32_NetworkAdapterConfiguration is known.
        ''' A server list stores that order; no list (Nothing) goes back to automatic.
        ''' ReturnValue is 0, or 70 (invalid IP address) when an entry is no IP address.</summary>
        Public Function InvokeMethod(methodName As String, inParams As ManagementBaseObject, options As Object) As ManagementBaseObject
            If _className <> ManagementClass.ConfigClass OrElse
               Not String.Equals(methodName, "SetDNSServerSearchOrder", StringComparison.OrdinalIgnoreCase) Then
                Throw New NotSupportedException("WMI stand-in: method not available: " & _className & "." & methodName)
            End If
            Dim servers = TryCast(If(inParams Is Nothing, Nothing, inParams("DNSServerSearchOrder")), String())
            Dim result As New ManagementBaseObject()
            Dim parsed As IPAddress = Nothing
            If servers IsNot Nothing AndAlso Not servers.All(Function(s) IPAddress.TryParse(s, parsed)) Then
                result("ReturnValue") = 70UI
                Return result
            End If
            DnsStore.Write(_settingId, servers)
            Me("DNSServerSearchOrder") = servers
            result("ReturnValue") = 0UI
            Return result
        End Function
    End Class

    ''' <summary>The stand-in's own record of DNS orders set through SetDNSServerSearchOrder.</summary>
    Friend NotInheritable Class DnsStore
        Private Sub New()
        End Sub

        Private Shared Function FileFor(settingId As String) As String
            Dim safeId = String.Concat(settingId.Select(Function(c) If(Path.GetInvalidFileNameChars().Contains(c), "_"c, c)))
            Dim folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "WmiStandIn")
            Return Path.Combine(folder, "dns-" & safeId & ".txt")
        End Function

        ''' <summary>The stored order, else the interface's own IPv4 DNS servers, else Nothing.</summary>
        Friend Shared Function Read(nic As NetworkInterface) As String()
            Dim file = FileFor(nic.Id)
            If IO.File.Exists(file) Then
                Dim stored = IO.File.ReadAllLines(file).Where(Function(l) l.Trim() <> "").Select(Function(l) l.Trim()).ToArray()
                If stored.Length > 0 Then Return stored
            End If
            Try
                Dim own = nic.GetIPProperties().DnsAddresses.
                    Where(Function(a) a.AddressFamily = AddressFamily.InterNetwork).
                    Select(Function(a) a.ToString()).ToArray()
                If own.Length > 0 Then Return own
            Catch
            End Try
            Return Nothing
        End Function

        ''' <summary>Stores the order; Nothing or an empty list removes it.</summary>
        Friend Shared Sub Write(settingId As String, servers As String())
            Dim file = FileFor(settingId)
            If servers Is Nothing OrElse servers.Length = 0 Then
                If IO.File.Exists(file) Then IO.File.Delete(file)
            Else
                Directory.CreateDirectory(Path.GetDirectoryName(file))
                IO.File.WriteAllLines(file, servers)
            End If
        End Sub
    End Class

End Namespace
