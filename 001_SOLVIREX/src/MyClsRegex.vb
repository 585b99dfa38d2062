Imports System.Text.RegularExpressions

Namespace SOLVIREX
''' <summary>
''' Patterns for hosts-file lines and host names. A line reads "[#] address host [# comment]".
''' </summary>
Public Class MyClsRegex
    Private Shared ReadOnly regexHostsEntry As New Regex("^\s*#?\s*(?<ip>\d{1,3}(?:\.\d{1,3}){3}|[0-9A-Fa-f]*:[0-9A-Fa-f:.]+)\s+(?<host>[A-Za-z0-9_](?:[A-Za-z0-9_.-]*[A-Za-z0-9_])?)(?:\s|#|$)")
    Private Shared ReadOnly regexDomain As New Regex("^(?=.{1,253}$)(?:[a-z0-9](?:[a-z0-9-]{0,61}[a-z0-9])?\.)+[a-z]{2,63}$", RegexOptions.IgnoreCase)

    ''' <summary>
    ''' The host name of a hosts-file entry, enabled or commented out; "" when the line holds none.
    ''' </summary>
    Public Shared Function GetMatchedDomain(Line As String) As String
        Dim match As Match = regexHostsEntry.Match(Line)
        Return If(match.Success, match.Groups("host").Value, "")
    End Function

    ''' <summary>
    ''' The address of a hosts-file entry, IPv4 or IPv6; "" when the line holds none.
    ''' </summary>
    Public Shared Function GetMatchedIPAddress(Line As String) As String
        Dim match As Match = regexHostsEntry.Match(Line)
        Return If(match.Success, match.Groups("ip").Value, "")
    End Function

    ''' <summary>
    ''' True for a domain name such as example.com or www.example.co.uk.
    ''' </summary>
    Public Shared Function IsDomain(Text As String) As Boolean
        Return regexDomain.IsMatch(Text)
    End Function
End Class
End Namespace
