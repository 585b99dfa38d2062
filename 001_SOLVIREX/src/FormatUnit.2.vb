Imports System.Text.RegularExpressions

Namespace SOLVIREX
''' <summary>
''' Every member is Shared and keeps no state, so the class is used without an instance.
''' </summary>
Public Class FormatUnit

    '這裡負責資料大小相關

    Public Enum EnumSizeUnit
        [Byte] = 0
        KB = 1
        MB = 2
        GB = 3
        TB = 4
        PB = 5
    End Enum

    '將Bytes轉成對應的單位與Size
    Public Shared Function ConvertBytesToNumberAndUnitSize(bytes As Long) As String
        If bytes < 0 Then Return String.Format("0 {0}", EnumSizeUnit.[Byte].ToString())
        Dim dValue As Double = bytes
        Dim usedUnit As EnumSizeUnit = EnumSizeUnit.[Byte]
        ' The loop stops at PB, so larger counts stay in PB with a number above 1024. Example:
        ' 1536 bytes gives 1.5 KB.
        While dValue >= 1024 AndAlso (usedUnit < EnumSizeUnit.PB)
            dValue /= 1024
            usedUnit = CType(usedUnit + 1, EnumSizeUnit)
        End While

        ' Rounding comes after the unit is chosen, so 1048575 bytes gives "1024 KB", not "1 MB".
        dValue = Math.Round(dValue, 1)
        ' InvariantCulture keeps "." as the decimal separator on every system.
        Return String.Format("{0} {1}", dValue.ToString(System.Globalization.CultureInfo.InvariantCulture), usedUnit.ToString())
    End Function

    Public Shared Function ConvertBytesPerSecondToNumberAndUnitSpeed(bytesPerSecond As Double) As String
        Dim units As String() = {"b/s", "kb/s", "Mb/s", "Gb/s", "Tb/s"}
        Dim index As Integer = 0

        While bytesPerSecond >= 1024 AndAlso index < units.Length - 1
            bytesPerSecond /= 1024
            index += 1
        End While

        Dim roundedSpeed As Double = Math.Round(bytesPerSecond, 1)
        ' No culture is passed, so the decimal separator follows the current Windows settings.
        Return String.Format("{0} {1}", roundedSpeed, units(index))
    End Function

    '回傳轉換後的Bytes. 範例 : "3KB" => "3072"
    Public Shared Function ConvertDifferentUnitToBytes(value As String) As Long
        Dim regex = New Regex("([-+]?[0-9]*\.?[0-9]+)\s*([A-Za-z]+)?", RegexOptions.IgnoreCase)
        ' A Nothing value throws here. Only the first number in the text is read.
        Dim match As Match = regex.Match(value.Trim())

        If match.Success Then
            Dim parsedValue As Double = Double.Parse(match.Groups(1).Value.Replace(",", ""), System.Globalization.CultureInfo.InvariantCulture)
            Dim parsedUnit As String = If(match.Groups(3).Success, match.Groups(3).Value.ToUpper(), "B") 'byte大寫, 不是小寫, 小寫b是Bit

            Return ConvertToBytes(parsedValue, parsedUnit)
        End If

        Return 0
    End Function

    ''' <summary>
    ''' CLng rounds half to even, and an out-of-range product throws OverflowException.
    ''' </summary>
    Private Shared Function ConvertToBytes(value As Double, unit As String) As Long
        Select Case unit
            Case "B", "BYTE_ALIAS_1", "BYTE_ALIAS_2"
                Return CLng(value)
            Case "KB_ALIAS_1", "KB_ALIAS_2", "KB_ALIAS_3", "KB_ALIAS_4"
                Return CLng(value * 1024)
            Case "MB_ALIAS_1", "MB_ALIAS_2", "MB_ALIAS_3", "MB_ALIAS_4"
                Return CLng(value * 1024 * 1024)
            Case "GB_ALIAS_1", "GB_ALIAS_2", "GB_ALIAS_3", "GB_ALIAS_4"
                Return CLng(value * 1024 * 1024 * 1024)
            Case "TB_ALIAS_1", "TB_ALIAS_2", "TB_ALIAS_3", "TB_ALIAS_4"
                Return CLng(value * 1024 * 1024 * 1024 * 1024)
            Case "PB_ALIAS_1", "PB_ALIAS_2", "PB_ALIAS_3", "PB_ALIAS_4"
                Return CLng(value * 1024 * 1024 * 1024 * 1024 * 1024)
            Case Else
                Return 0
        End Select
    End Function

End Class
End Namespace
