Imports System.Globalization
Imports System.Text.RegularExpressions

Namespace Global.IXRIRIO.CommonTools2

    ''' <summary>
    ''' Formats numbers with the C printf conversion %W.Plf (width W, P decimals) inside String.Format,
    ''' e.g. String.Format(New CAnsiCFormatProvider(), "{0:%5.1lf}", 3.14159) gives "  3.1"; decimal
    ''' marks follow the current culture. Other formats are .NET formats.
    ''' </summary>
    Public Class CAnsiCFormatProvider
        Implements IFormatProvider, ICustomFormatter

        Private Shared ReadOnly s_Spec As New Regex("%(\d+)\.(\d+)lf")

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
            Dim v As Double = System.Convert.ToDouble(a_arg, CultureInfo.CurrentCulture)
            Dim negative As Boolean = v < 0 OrElse (v = 0 AndAlso Double.IsNegativeInfinity(1 / v))
            Dim body As String = Math.Abs(v).ToString("F" & a_spec.Groups(2).Value, CultureInfo.CurrentCulture)
            Return (If(negative, "-", "") & body).PadLeft(Integer.Parse(a_spec.Groups(1).Value))
        End Function

    End Class

End Namespace
