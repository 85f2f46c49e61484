' Builds text ranges of the form "min..max" and value lists for device parameters from positional
' IFunctionArgument arrays, and parses such a range back into two numbers. The range builders
' write numbers with any comma turned into a dot, so the text uses "." whatever the culture.
' SplitRange reverses that by turning "." back into the culture's decimal separator before CDbl.
' The block-distance and output helpers share one type test: characters 9 to 11 of a type string
' equal to "WHG". No state is kept between calls.
Imports MIDETRA.DTM.PrivateFunctions

Namespace Functions


    <CLSCompliant(False)> Public Class CRanges

        ''' <summary>
        ''' Delegates to the Double overload and returns its result. Both numbers are then written
        ''' back through ToString in the current culture, so "1.5..3" can come back as "1,5" and
        ''' "3". After a failed parse both strings hold the culture's NaN text.
        ''' </summary>
        Public Shared Function SplitRange(ByVal a_Range As String, ByRef a_Range_0 As String, ByRef a_Range_100 As String) As Boolean
            Dim v_Range_0 As Double
            Dim v_Range_100 As Double
            SplitRange = SplitRange(a_Range, v_Range_0, v_Range_100)
            a_Range_0 = v_Range_0.ToString
            a_Range_100 = v_Range_100.ToString

        End Function

        ''' <summary>
        ''' Splits at the first "..": for "0.5..10" the index is 3, giving 0.5 and 10. With no ".."
        ''' IndexOf gives -1, Substring throws, and the catch sets both outputs to NaN and returns
        ''' False. A part that CDbl rejects ends the same way.
        ''' </summary>
        Public Shared Function SplitRange(ByVal a_Range As String, ByRef a_Range_0 As Double, ByRef a_Range_100 As Double) As Boolean
            Dim l_sepDec As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

            Dim l_index As Integer
            Try
                l_index = a_Range.IndexOf("..")
                a_Range_0 = CDbl(a_Range.Substring(0, l_index).Replace(".", l_sepDec))
                a_Range_100 = CDbl(a_Range.Remove(0, l_index + 2).Replace(".", l_sepDec))
            Catch Ex As Exception
                a_Range_0 = Double.NaN
                a_Range_100 = Double.NaN
                Return False
            End Try
            Return True

        End Function

        ''' <summary>
        ''' Returns "0.." followed by the smaller of the two limits. For 120 and 80 it gives
        ''' "0..80". Any exception, such as a missing argument, yields "".
        ''' </summary>
        Public Shared Function GetRange_AE(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As String
            Dim Result As String = ""
            Try
                'a_args(0) : Sensor Limit min
                'a_args(1) : Sensor Limit max
                Dim l_max As Double = a_args(0).DoubleValue
                If (l_max > (a_args(1).DoubleValue)) Then
                    l_max = a_args(1).DoubleValue
                End If
                Result = "0.." + l_max.ToString.Replace(",", ".")
            Catch ex As Exception
                'Do nothing
            End Try
            Return Result
        End Function

        Public Shared Function GetRange_Frequency(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As String

            'a_args(0) : Freq Rang min
            'a_args(1) : Freq Limit min
            'a_args(2) : Freq Limit max
            Dim l_min As Double
            Dim l_max As Double
            ' Only selector values 0 and 1 are handled. Any other value leaves both bounds at 0
            ' and returns "0..0". With no Try, a missing argument throws to the caller. Example
            ' for case 0 with a_args(2) = 10: "8.525..9.5".
            Select Case a_args(0).IntValue
                Case 0
                    l_min = 8.525
                    l_max = a_args(2).DoubleValue - 0.5
                Case 1
                    l_min = a_args(1).DoubleValue + 0.5
                    l_max = 10.475
            End Select
            Return l_min.ToString.Replace(",", ".") + ".." + l_max.ToString.Replace(",", ".")
        End Function

        Public Shared Function GetRange_BD(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As String
            Dim Result As String = ""
            Dim lmin_BD As Double = 0
            Try

                Dim IsWHG As Boolean = False
                ' The length test guards Substring(9, 3), which needs at least 12 characters.
                ' Shorter strings count as not WHG.
                If a_args(3).Value.Length >= 12 Then
                    If (a_args(3).Value.Substring(9, 3) = "WHG") Then
                        IsWHG = True
                    End If
                End If
                ' a_args(4) is read as millimetres and converted into the unit of a_args(1). For
                ' example, 300 becomes 30 for "cm". An unlisted unit leaves the offset at 0.
                Select Case a_args(1).Unit
                    Case "mm"
                        lmin_BD = a_args(4).DoubleValue
                    Case "m"
                        lmin_BD = (a_args(4).DoubleValue / 1000)
                    Case "cm"
                        lmin_BD = (a_args(4).DoubleValue / 10)
                    Case "in"
                        lmin_BD = (a_args(4).DoubleValue / 25.4)
                    Case "ft"
                        lmin_BD = (a_args(4).DoubleValue / 304.8)
                End Select

                Dim l_min As Double
                Dim l_max As Double
                ' For WHG the lower bound is a_args(2) plus the converted offset. Otherwise the
                ' offset is raised to at least a_args(0). For example, an offset of 30 with
                ' a_args(0) = 50 gives "50..", followed by a_args(1) as the upper bound.
                If IsWHG Then
                    l_min = a_args(2).DoubleValue + lmin_BD
                    l_max = (a_args(1).DoubleValue)

                Else
                    l_min = lmin_BD
                    If (l_min < (a_args(0).DoubleValue)) Then
                        l_min = a_args(0).DoubleValue
                    End If
                    l_max = (a_args(1).DoubleValue)
                End If
                Result = l_min.ToString.Replace(",", ".") + ".." + l_max.ToString.Replace(",", ".")

            Catch ex As Exception
                'Do nothing
            End Try
            Return Result
        End Function

        ''' <summary>
        ''' Clamps the default up to a_args(2) only when a_args(1) is 0. For example, 20 with
        ''' a_args(2) = 50 gives "50". Failures return "".
        ''' </summary>
        Public Shared Function GetDefault_BD(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As String
            Dim Result As String = ""
            Try

                Dim l_min As Double = a_args(0).DoubleValue
                If (a_args(1).IntValue = 0) Then
                    If (l_min < (a_args(2).DoubleValue)) Then
                        l_min = a_args(2).DoubleValue
                    End If
                End If
                Result = l_min.ToString.Replace(",", ".")
            Catch ex As Exception
                'Do nothing
            End Try
            Return Result
        End Function

        ''' <summary>
        ''' Uses the same rule as GetDefault_BD, but writes the clamped value back into a_args(0)
        ''' after showing a translated warning. It returns True even when an exception is swallowed.
        ''' </summary>
        Public Shared Function SetValue_BD(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
            Dim lmin_BD As Double = 0
            Try

                If (a_args(1).IntValue = 0) Then
                    If (a_args(0).DoubleValue < (a_args(2).DoubleValue)) Then
                        a_env.ShowMessage(CExtraction.GetTranslatedString(a_env, "PrFunc_ha45d001", "msg_BD_SetToNearestValue"), "Block Distance", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation, System.Windows.Forms.MessageBoxDefaultButton.Button1)
                        a_args(0).DoubleValue = a_args(2).DoubleValue
                    End If
                End If
            Catch ex As Exception
                'Do nothing
            End Try
            Return True
        End Function

        Public Shared Function GetOutputFunctions(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As String
            'a_args(0) : Freq Extended
            'a_args(1) : IODM Type
            Try
                Dim IsWHG As Boolean = False
                ' The list strings use the same "," and ".." syntax as the ranges. WHG is tested
                ' first and wins over the frequency argument. The catch returns its own fallback
                ' list.
                If a_args(1).Value.Length >= 12 Then
                    If (a_args(1).Value.Substring(9, 3) = "WHG") Then
                        IsWHG = True
                    End If
                End If
                If (IsWHG) Then
                    Return "1,2"
                End If
                If a_args(0).IntValue >= 2 Then
                    Return "1..5"
                End If
                Return "1,2,5"
            Catch ex As Exception
                Return "1..2,5"
            End Try
        End Function
        Public Shared Function GetOutputRange(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As String
            Try
                'a_args(0) : IODM Type
                Dim IsWHG As Boolean = False
                ' WHG only drops 1 from the list. Errors fall back to the full list.
                If a_args(0).Value.Length >= 12 Then
                    If (a_args(0).Value.Substring(9, 3) = "WHG") Then
                        IsWHG = True
                    End If
                End If
                If (IsWHG) Then
                    Return "2,4,8,16"
                End If
                Return "1,2,4,8,16"

            Catch ex As Exception
                Return "1,2,4,8,16"
            End Try

        End Function

        Public Shared Function JoinSpectrumType(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
            Dim l_function_return As Boolean
            ' Stores the sum of the two integer arguments in a_args(0) and always reports success.
            a_args(0).IntValue = a_args(1).IntValue + a_args(2).IntValue
            l_function_return = True
            Return l_function_return
        End Function

        Public Shared Function CheckIsInsideTable(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
            Try
                ' The name of a_args(0) is read from its third character on as an integer. For
                ' example, a number part of 3 with a_args(1) = 5 gives True, and 5 or more gives
                ' False. A non-numeric name returns False.
                If CInt(a_args(0).Name.Remove(0, 2)) >= a_args(1).IntValue Then
                    Return False
                End If
                Return True
            Catch
                Return False
            End Try

        End Function

        Public Shared Function ConvertToUpperCase(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
            a_args(0).Value = a_args(0).Value.ToUpper()
            Return True
        End Function
    End Class

End Namespace
