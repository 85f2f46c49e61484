Imports System.Globalization
Imports MIDETRA.DTM.PrivateFunctions

Namespace Global.JALDETO.Conversion

    ''' <summary>Converts values between HART unit codes of one kind (length, volume, mass, flow).</summary>
    Public NotInheritable Class CUnitConversion

#Region "Members"

        ''' <summary>HART unit code: kind and factor to the kind's base unit (m, m³, kg, m³/s).</summary>
        Private Shared ReadOnly s_Units As Dictionary(Of Integer, KeyValuePair(Of Char, Double)) = MakeUnits( _
            "L44=0.3048 L45=1 L47=0.0254 L48=0.01 L49=0.001 " & _
            "V40=0.003785411784 V41=0.001 V42=0.00454609 V43=1 V46=0.158987294928 V110=0.03523907016688 " & _
            "V111=0.764554857984 V112=0.028316846592 V113=0.000016387064 V124=0.119240471196 " & _
            "M60=0.001 M61=1 M62=1000 M63=0.45359237 M64=907.18474 M65=1016.0469088 M125=0.028349523125 " & _
            "F15=0.0004719474432 F16=0.0000630901964 F17=0.0000166666666666667 F18=0.0000757681666666667 " & _
            "F19=0.000277777777777778 F22=0.003785411784 F24=0.001 F26=0.028316846592 F28=1 " & _
            "F29=0.0000115740740740741 F130=0.00000786579072 F131=0.0166666666666667 F134=0.0000441631374800 " & _
            "F136=0.00000105150327333333 F138=0.000000277777777777778")

#End Region

        ''' <summary>
        ''' a_args(0) "From": unit used when a_args(2) holds none; a_args(1) "To": the new unit;
        ''' a_args(2) "Current": the unit the values are in, set to the new unit afterwards;
        ''' a_args(3..): values, converted in place (DoubleValue). False when the units cannot be
        ''' converted into each other; the values are then left as they are.
        ''' </summary>
        Public Shared Function DoUnitConversion(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
            If a_args Is Nothing OrElse a_args.Length < 3 Then Return False
            Dim dst As Integer = UnitCode(a_args(1))
            Dim src As Integer = UnitCode(a_args(2))
            If Not s_Units.ContainsKey(src) Then src = UnitCode(a_args(0))
            If Not s_Units.ContainsKey(dst) Then Return False
            a_args(2).IntValue = dst
            If Not s_Units.ContainsKey(src) OrElse s_Units(src).Key <> s_Units(dst).Key Then Return False
            If src = dst Then Return True
            Dim factor As Double = s_Units(src).Value / s_Units(dst).Value
            For i As Integer = 3 To a_args.Length - 1
                If a_args(i) Is Nothing Then Continue For
                Dim v As Double = a_args(i).DoubleValue
                If Double.IsNaN(v) Then Continue For
                ' 12 significant digits drop the noise of the factors (10 ft is 3.048 m and back 10 ft)
                a_args(i).DoubleValue = Double.Parse((v * factor).ToString("G12", CultureInfo.InvariantCulture), CultureInfo.InvariantCulture)
            Next
            Return True
        End Function

#Region "Private functions"

        ''' <summary>The argument's unit code, -1 when it holds none.</summary>
        Private Shared Function UnitCode(ByVal a_arg As IFunctionArgument) As Integer
            Dim d As Double
            If a_arg IsNot Nothing AndAlso Double.TryParse(a_arg.Value, NumberStyles.Float, CultureInfo.InvariantCulture, d) Then Return CInt(d)
            Return -1
        End Function

        Private Shared Function MakeUnits(ByVal a_table As String) As Dictionary(Of Integer, KeyValuePair(Of Char, Double))
            Dim units As New Dictionary(Of Integer, KeyValuePair(Of Char, Double))
            For Each unit As String In a_table.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                Dim parts() As String = unit.Substring(1).Split("="c)
                units(Integer.Parse(parts(0))) = New KeyValuePair(Of Char, Double)(unit(0), Double.Parse(parts(1), CultureInfo.InvariantCulture))
            Next
            Return units
        End Function

#End Region

    End Class

End Namespace
