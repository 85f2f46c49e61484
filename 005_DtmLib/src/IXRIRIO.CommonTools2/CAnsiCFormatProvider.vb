Imports System.Globalization
Imports System.Text.RegularExpressions

Namespace Global.IXRIRIO.CommonTools2

    ''' <summary>
    ''' Formats numbers with C printf conversions inside String.Format, e.g.
    ''' String.Format(New CAnsiCFormatProvider(), "{0:%5.1lf}", 3.14159) gives "  3.1".
    ''' Flags - + space 0, width, precision, length modifiers (ignored) and d i u o x X f F e E g G s %
    ''' are understood; decimal marks follow the current culture. Other formats are .NET formats.
    ''' </summary>
    Public Class CAnsiCFormatProvider
        Implements IFormatProvider, ICustomFormatter

        Private Shared ReadOnly s_Spec As New Regex("%([-+ 0#]*)(\d*)(?:\.(\d*))?(?:hh|h|ll|l|L)?([diuoxXfFeEgGs%])")

        Public Function GetFormat(ByVal a_formatType As Type) As Object Implements IFormatProvider.GetFormat
            Return If(a_formatType Is GetType(ICustomFormatter), Me, Nothing)
        End Function

        Public Function Format(ByVal a_format As String, ByVal a_arg As Object, ByVal a_provider As IFormatProvider) As String Implements ICustomFormatter.Format
            If a_arg Is Nothing Then Return ""
            If a_format Is Nothing OrElse Not a_format.Contains("%") Then
                Dim f As IFormattable = TryCast(a_arg, IFormattable)
                Return If(f Is Nothing, a_arg.ToString(), f.ToString(a_format, CultureInfo.CurrentCulture))
            End If
            Return s_Spec.Replace(a_format, Function(m) Convert(m, a_arg))
        End Function

        ''' <summary>One conversion of a_arg.</summary>
        Private Shared Function Convert(ByVal a_spec As Match, ByVal a_arg As Object) As String
            Dim flags As String = a_spec.Groups(1).Value
            Dim width As Integer = If(a_spec.Groups(2).Value = "", 0, Integer.Parse(a_spec.Groups(2).Value))
            Dim precision As Integer = If(a_spec.Groups(3).Success, If(a_spec.Groups(3).Value = "", 0, Integer.Parse(a_spec.Groups(3).Value)), -1)
            Dim type As Char = a_spec.Groups(4).Value(0)
            Dim culture As CultureInfo = CultureInfo.CurrentCulture
            Dim body As String
            Dim negative As Boolean = False
            Select Case type
                Case "%"c
                    Return "%"
                Case "s"c
                    body = a_arg.ToString()
                    If precision >= 0 AndAlso precision < body.Length Then body = body.Substring(0, precision)
                    Return If(flags.Contains("-"), body.PadRight(width), body.PadLeft(width))
                Case "d"c, "i"c, "u"c, "o"c, "x"c, "X"c
                    Dim n As Long = CLng(Math.Truncate(System.Convert.ToDouble(a_arg, culture)))
                    negative = n < 0
                    Select Case type
                        Case "o"c : body = System.Convert.ToString(n, 8)
                        Case "x"c : body = System.Convert.ToString(n, 16)
                        Case "X"c : body = System.Convert.ToString(n, 16).ToUpperInvariant()
                        Case Else : body = Math.Abs(n).ToString(culture)
                    End Select
                    If precision >= 0 Then body = body.PadLeft(precision, "0"c)
                Case Else
                    Dim v As Double = System.Convert.ToDouble(a_arg, culture)
                    negative = v < 0 OrElse (v = 0 AndAlso Double.IsNegativeInfinity(1 / v))
                    v = Math.Abs(v)
                    If precision < 0 Then precision = 6
                    Select Case Char.ToLowerInvariant(type)
                        Case "f"c : body = v.ToString("F" & precision, culture)
                        Case "e"c : body = v.ToString("0." & New String("0"c, precision) & "e+00", culture).Replace(culture.NumberFormat.NumberDecimalSeparator & "e", "e")
                        Case Else : body = v.ToString("G" & Math.Max(precision, 1), culture)
                    End Select
                    If Char.IsUpper(type) Then body = body.ToUpperInvariant()
            End Select
            Dim sign As String = If(negative, "-", If(flags.Contains("+"), "+", If(flags.Contains(" "), " ", "")))
            If flags.Contains("-") Then Return (sign & body).PadRight(width)
            If flags.Contains("0") Then Return sign & body.PadLeft(Math.Max(0, width - sign.Length), "0"c)
            Return (sign & body).PadLeft(width)
        End Function

    End Class

End Namespace
