' Formats byte counts and transfer rates as readable text, and parses such text back into a byte
' count. Both formatters divide by 1024 until the value drops below 1024 or reaches the largest
' unit, then round to one decimal place. Parsing reads a number and a unit suffix with a regex,
' and ConvertToBytes multiplies it by the matching power of 1024.
Imports System.Globalization
Imports System.Text.RegularExpressions

Namespace SOLVIREX
Public Class FormatUnit

    ''' <summary>
    ''' Members must stay in ascending order, because the size loop moves to the next unit by
    ''' incrementing the enum value.
    ''' </summary>
    Public Enum EnumSizeUnit
        [Byte]
        KB
        MB
        GB
        TB
        PB
    End Enum

    Public Shared Function ConvertBytesToNumberAndUnitSize(ByVal bytes As Long) As String

        If bytes < 0 Then
            Return "N/A"
        Else

            Dim number As Double = bytes
            Dim unit As EnumSizeUnit = EnumSizeUnit.Byte

            ' Convert bytes to TB, GB, MB, KB
            While number >= 1024 AndAlso unit < EnumSizeUnit.PB
                number /= 1024
                unit += 1
            End While

            ' Round to 1 decimal place
            number = Math.Round(number, 1)

            ' Rounding happens after the loop, so 1048524 bytes (1023.95 KB) prints as "1024.0 KB"
            ' rather than moving up to MB. The enum name is printed, so plain bytes show as
            ' "Byte".
            Return String.Format("{0} {1}", number.ToString("0.0"), unit.ToString)

        End If

    End Function


    Public Shared Function ConvertBytesPerSecondToNumberAndUnitSpeed(ByVal bytesPerSecond As Double) As String

        Dim units As String() = {"B/s", "KB/s", "MB/s", "GB/s", "TB/s"}
        Dim i As Integer = 0

        ' Convert bytes per second to the largest possible unit
        While bytesPerSecond >= 1024 AndAlso i < units.Length - 1
            bytesPerSecond /= 1024
            i += 1
        End While

        ' Round to 1 decimal place
        Dim roundedValue As Double = Math.Round(bytesPerSecond, 1)

        ' Default Double formatting drops trailing zeros, so 2048 gives "2 KB/s" and 1536 gives
        ' "1.5 KB/s".
        Return $"{roundedValue} {units(i)}"

    End Function


    Public Shared Function ConvertDifferentUnitToBytes(ByVal value As String) As Long
        ' Parse the string using a regular expression
        Dim pattern As String = "^\s*([\d,.]+)\s*(([KMGTP]?B))\s*$"
        Dim regex As New Regex(pattern, RegexOptions.IgnoreCase)
        Dim match As Match = regex.Match(value.Trim())

        If match.Success Then
            ' Parse the numeric value
            ' Read in the current culture, whose separators ConvertBytesToNumberAndUnitSize writes.
            Dim numericValue As Double = Double.Parse(match.Groups(1).Value, NumberStyles.Number, CultureInfo.CurrentCulture)
            ' Group 3 is inside group 2 and the pattern requires a B, so this group succeeds
            ' whenever the match does. Uppercasing turns "kb" into the "KB" key.
            Dim unit As String = If(match.Groups(3).Success, match.Groups(3).Value.ToUpper(), "B")
            ' Convert to bytes
            Return ConvertToBytes(numericValue, unit)
        End If
        ' Return 0 if parsing fails
        Return 0
    End Function

    ''' <summary>
    ''' CLng rounds to the nearest whole number, so "1.5 MB" gives 1572864. It throws
    ''' OverflowException once the product exceeds Long.MaxValue, as it does at 8192 PB.
    ''' </summary>
    Private Shared Function ConvertToBytes(ByVal value As Double, ByVal unit As String) As Long

        Select Case unit
            Case "B"
                Return CLng(value)
            Case "KB"
                Return CLng(value * 1024)
            Case "MB"
                Return CLng(value * 1024 * 1024)
            Case "GB"
                Return CLng(value * 1024 * 1024 * 1024)
            Case "TB"
                Return CLng(value * 1024 * 1024 * 1024 * 1024)
            Case "PB"
                Return CLng(value * 1024 * 1024 * 1024 * 1024 * 1024)
            Case Else
                Return 0
        End Select
    End Function

End Class
End Namespace
