' Stands in for the Foxtable host program's Chinese functions.
Imports System.Text
Imports System.Text.RegularExpressions

Namespace Foxtable

    Public Module ChineseFunctions
        Private Const Digits As String = "零壹贰叁肆伍陆柒捌玖"
        Private ReadOnly Places() As String = {"", "拾", "佰", "仟"}
        Private ReadOnly Groups() As String = {"", "万", "亿", "万亿"}

        ''' <summary>
        ''' The amount in Chinese capital money form: 1234.5 gives 壹仟贰佰叁拾肆元伍角, 100 gives 壹佰元整.
        ''' Takes a number, or text that starts with the number ("1234.50  元").
        ''' </summary>
        Public Function CUMoney(ByVal value As Object) As String
            Dim amount As Decimal
            If TypeOf value Is String Then
                Dim lead As Match = Regex.Match(CStr(value).Trim(), "^-?\d+(\.\d+)?")
                If lead.Success Then amount = Decimal.Parse(lead.Value, Globalization.CultureInfo.InvariantCulture)
            ElseIf value IsNot Nothing AndAlso Not IsDBNull(value) Then
                amount = Convert.ToDecimal(value)
            End If
            Dim negative As Boolean = amount < 0
            amount = Math.Round(Math.Abs(amount), 2, MidpointRounding.AwayFromZero)
            Dim whole As Decimal = Decimal.Truncate(amount)
            Dim cents As Integer = CInt((amount - whole) * 100)
            Dim result As New StringBuilder(Whole_(whole.ToString(Globalization.CultureInfo.InvariantCulture)))
            If whole > 0 Then result.Append("元")
            If cents = 0 Then
                If whole = 0 Then result.Append("零元")
                result.Append("整")
            Else
                If cents >= 10 Then
                    result.Append(Digits(cents \ 10)).Append("角")
                ElseIf whole > 0 Then
                    result.Append("零")
                End If
                If cents Mod 10 > 0 Then result.Append(Digits(cents Mod 10)).Append("分")
            End If
            Return If(negative, "负", "") & result.ToString()
        End Function

        Private Function Whole_(ByVal number As String) As String
            If number = "0" Then Return ""
            Dim result As New StringBuilder()
            Dim zero As Boolean = False
            For i As Integer = 0 To number.Length - 1
                Dim place As Integer = number.Length - 1 - i
                Dim d As Integer = AscW(number(i)) - AscW("0"c)
                If d = 0 Then
                    zero = True
                Else
                    If zero Then result.Append("零")
                    zero = False
                    result.Append(Digits(d)).Append(Places(place Mod 4))
                End If
                If place Mod 4 = 0 AndAlso place > 0 Then
                    Dim start As Integer = Math.Max(0, i - 3)
                    If number.Substring(start, i - start + 1).Trim("0"c) <> "" Then result.Append(Groups(place \ 4))
                End If
            Next
            Return result.ToString()
        End Function
    End Module

End Namespace
