Imports System.Net
Imports System.Net.NetworkInformation
Imports System.Text.RegularExpressions

Namespace SOLVIREX
''' <summary>
''' Network checks of links, hosts and this machine's connection.
''' </summary>
Public Class InternetConnectionCheck

    ''' <summary>
    ''' "OK" when the server answers the URL with a success status; otherwise the reason: the status
    ''' code and its description, or the error text.
    ''' </summary>
    Public Shared Function IsURLAccessible(URL As String, TimeoutSeconds As Integer) As String
        Try
            Dim request As HttpWebRequest = DirectCast(WebRequest.Create(URL), HttpWebRequest)
            request.Timeout = TimeoutSeconds * 1000
            request.ReadWriteTimeout = TimeoutSeconds * 1000
            request.AllowAutoRedirect = True
            request.UserAgent = "Mozilla/5.0"
            ' Mono keeps a timed-out request's connection counted against the server's limit of two, so
            ' after two time-outs no other link of that server would be fetched; each check gets its own.
            request.ConnectionGroupName = Guid.NewGuid().ToString()
            Using response As HttpWebResponse = DirectCast(request.GetResponse(), HttpWebResponse)
                Dim status As Integer = CInt(response.StatusCode)
                If status >= 200 AndAlso status < 300 Then Return "OK"
                Return $"{status} {response.StatusDescription}"
            End Using
        Catch ex As WebException
            Dim response As HttpWebResponse = TryCast(ex.Response, HttpWebResponse)
            If response IsNot Nothing Then
                Using response
                    Return $"{CInt(response.StatusCode)} {response.StatusDescription}"
                End Using
            End If
            Return ex.Message
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' True when this machine has a network interface other than loopback that is up.
    ''' </summary>
    Public Shared Function IsInternetConnected() As Boolean
        Try
            Return NetworkInterface.GetIsNetworkAvailable() AndAlso
                NetworkInterface.GetAllNetworkInterfaces().Any(Function(n) n.OperationalStatus = OperationalStatus.Up AndAlso
                                                                   n.NetworkInterfaceType <> NetworkInterfaceType.Loopback)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The address that answered the ping, or "" when none did in time.
    ''' </summary>
    Public Shared Function PingHostOrIP(HostOrIP As String, TimeoutMilliseconds As Integer) As String
        Try
            Using pinger As New Ping()
                Dim reply As PingReply = pinger.Send(HostOrIP, TimeoutMilliseconds)
                If reply.Status = IPStatus.Success Then Return reply.Address.ToString
            End Using
        Catch ex As Exception
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Asks DNS for the host's address with the nslookup tool, which does not read the hosts file;
    ''' "" when DNS gives none.
    ''' </summary>
    Public Shared Function HostNameToIPWithNSLOOKUP(HostName As String) As String
        Try
            Dim psi As New ProcessStartInfo("nslookup", HostName) With {
                .UseShellExecute = False,
                .RedirectStandardOutput = True,
                .RedirectStandardError = True,
                .CreateNoWindow = True
            }
            Dim output As String
            Using proc As Process = Process.Start(psi)
                output = proc.StandardOutput.ReadToEnd()
                proc.WaitForExit()
            End Using
            ' The answer follows the "Name:" line; the lines before it name the DNS server itself.
            Dim answer As Integer = output.IndexOf("Name:", StringComparison.OrdinalIgnoreCase)
            If answer < 0 Then Return ""
            Dim match As Match = Regex.Match(output.Substring(answer), "Address(?:es)?:\s*([0-9A-Fa-f:.]+)")
            If match.Success Then Return match.Groups(1).Value
        Catch ex As Exception
        End Try
        Return ""
    End Function
End Class
End Namespace
