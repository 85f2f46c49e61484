' Shared helper functions that the host calls with positional IFunctionArgument arrays and an
' IAppEnvironment. One group picks a subset of the arguments, keeping "From", "To" and version at
' positions 0 to 2, and passes it to CUnitConversion.DoUnitConversion. Other helpers set bits, ask
' the user through a_env.ShowMessage, normalise decimal separators for formatting, turn second
' counts into day and time text, and rank flags into one status code. The Friend helpers work as a
' pair: GetFormattedValue relies on SetDecimalSeparator to make a string parseable first. The
' argument positions are the only contract between caller and helper.
Imports System.Math
Imports Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System
Imports JALDETO.Conversion
Imports MIDETRA.DTM.PrivateFunctions
Imports IXRIRIO.CommonTools2


Namespace Functions

    <CLSCompliant(False)> Public Class CUtils

        ''' <summary>
        ''' ORs in the bit numbered by a_args(1). For example, bit 3 adds 8. VB masks Integer shift
        ''' counts to 0 to 31.
        ''' </summary>
        Public Shared Function SetBitToPrm(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
            'a_args(0) :le paramètre à modifier 
            'a_args(1) : le N° de bit
            a_args(0).IntValue = a_args(0).IntValue Or (1 << a_args(1).IntValue)
            Return True
        End Function

        ''' <summary>
        ''' Bits of the mask in a_args(3) exclude, one by one, the trailing arguments from a_args(4)
        ''' on. The mask is then reset to 0, so a later call converts everything unless a new mask
        ''' is set. An exception returns False before any conversion runs.
        ''' </summary>
        Public Shared Function SynchronizeUnits(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
            Dim l_fcArg() As IFunctionArgument
            Try
                '--- Init list of prameters for conversion calculations
                ReDim l_fcArg(2)
                l_fcArg(0) = a_args(0) 'From
                l_fcArg(1) = a_args(1) 'To
                l_fcArg(2) = a_args(2) 'Current
                '--- Add the list of parameters to convert
                Dim l_exclusionList As Integer = a_args(3).IntValue()
                Dim l_IdOfParamsToConvert As Integer = 0
                ' For example, with seven arguments and mask 2, a_args(4) and a_args(6) are kept
                ' and a_args(5) is skipped, so five entries go to the conversion. The array grows
                ' by one slot per kept argument.
                For i As Integer = 0 To a_args.Length - 5
                    If (l_exclusionList And (1 << i)) = 0 Then
                        ReDim Preserve l_fcArg(l_IdOfParamsToConvert + 3)
                        l_fcArg(l_IdOfParamsToConvert + 3) = a_args(i + 4)
                        l_IdOfParamsToConvert += 1
                    End If
                Next

                ' set the exclusion list to 0 
                a_args(3).IntValue = 0
            Catch ex As Exception
                Return False
            End Try
            '--- DO the unit conversion
            Return CUnitConversion.DoUnitConversion(l_fcArg, a_env)
        End Function

        Public Shared Function DoUnitConversionIfFunctionConv(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
            Dim l_fcArg() As IFunctionArgument
            Try
                ' Codes 3, 4, 8, 9 and 10 also pass a_args(3) and a_args(4). a_args(5) only picks
                ' the case and is never passed on. At least 36 arguments are needed, otherwise
                ' indexing throws and False is returned.
                If a_args(5).DoubleValue = 3 Or a_args(5).DoubleValue = 4 Or a_args(5).DoubleValue = 8 Or a_args(5).DoubleValue = 9 Or a_args(5).DoubleValue = 10 Then 'SKF or VEF Xt or V xt
                    '--- Init list of prameters for conversion calculations
                    ReDim l_fcArg(34)
                    l_fcArg(0) = a_args(0) 'From
                    l_fcArg(1) = a_args(1) 'To
                    l_fcArg(2) = a_args(2) 'Current version
                    l_fcArg(3) = a_args(3)
                    l_fcArg(4) = a_args(4)
                    l_fcArg(5) = a_args(6)
                    l_fcArg(6) = a_args(7)
                    l_fcArg(7) = a_args(8)
                    l_fcArg(8) = a_args(9)
                    l_fcArg(9) = a_args(10)
                    l_fcArg(10) = a_args(11)
                    l_fcArg(11) = a_args(12)
                    l_fcArg(12) = a_args(13)
                    l_fcArg(13) = a_args(14)
                    l_fcArg(14) = a_args(15)
                    l_fcArg(15) = a_args(16)
                    l_fcArg(16) = a_args(17)
                    l_fcArg(17) = a_args(18)
                    l_fcArg(18) = a_args(19)
                    l_fcArg(19) = a_args(20)
                    l_fcArg(20) = a_args(21)
                    l_fcArg(21) = a_args(22)
                    l_fcArg(22) = a_args(23)
                    l_fcArg(23) = a_args(24)
                    l_fcArg(24) = a_args(25)
                    l_fcArg(25) = a_args(26)
                    l_fcArg(26) = a_args(27)
                    l_fcArg(27) = a_args(28)
                    l_fcArg(28) = a_args(29)
                    l_fcArg(29) = a_args(30)
                    l_fcArg(30) = a_args(31)
                    l_fcArg(31) = a_args(32)
                    l_fcArg(32) = a_args(33)
                    l_fcArg(33) = a_args(34)
                    l_fcArg(34) = a_args(35)
                Else
                    '--- Init list of prameters for conversion calculations
                    ReDim l_fcArg(32)
                    ' This branch keeps only positions 0 to 2 and 6 to 35, which gives 33 entries.
                    l_fcArg(0) = a_args(0) 'From
                    l_fcArg(1) = a_args(1) 'To
                    l_fcArg(2) = a_args(2) 'Current version
                    l_fcArg(3) = a_args(6)
                    l_fcArg(4) = a_args(7)
                    l_fcArg(5) = a_args(8)
                    l_fcArg(6) = a_args(9)
                    l_fcArg(7) = a_args(10)
                    l_fcArg(8) = a_args(11)
                    l_fcArg(9) = a_args(12)
                    l_fcArg(10) = a_args(13)
                    l_fcArg(11) = a_args(14)
                    l_fcArg(12) = a_args(15)
                    l_fcArg(13) = a_args(16)
                    l_fcArg(14) = a_args(17)
                    l_fcArg(15) = a_args(18)
                    l_fcArg(16) = a_args(19)
                    l_fcArg(17) = a_args(20)
                    l_fcArg(18) = a_args(21)
                    l_fcArg(19) = a_args(22)
                    l_fcArg(20) = a_args(23)
                    l_fcArg(21) = a_args(24)
                    l_fcArg(22) = a_args(25)
                    l_fcArg(23) = a_args(26)
                    l_fcArg(24) = a_args(27)
                    l_fcArg(25) = a_args(28)
                    l_fcArg(26) = a_args(29)
                    l_fcArg(27) = a_args(30)
                    l_fcArg(28) = a_args(31)
                    l_fcArg(29) = a_args(32)
                    l_fcArg(30) = a_args(33)
                    l_fcArg(31) = a_args(34)
                    l_fcArg(32) = a_args(35)

                End If

            Catch ex As Exception
                Return False
            End Try
            '--- DO the unit conversion
            Return CUnitConversion.DoUnitConversion(l_fcArg, a_env)
        End Function


        ''' <summary>
        ''' a_args(63) chooses the subset and is never converted itself, so 64 arguments are
        ''' required. Codes 3, 4 and 5 drop a_args(3) and a_args(4) and send 61 entries. Any other
        ''' code sends positions 0 to 62 unchanged.
        ''' </summary>
        Public Shared Function DoLengthUnitConversion(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
            Dim l_fcArg() As IFunctionArgument
            Try
                If a_args(63).DoubleValue = 3 Or a_args(63).DoubleValue = 4 Or a_args(63).DoubleValue = 5 Then
                    '--- Init list of prameters for conversion calculations
                    ReDim l_fcArg(60)
                    l_fcArg(0) = a_args(0) 'From
                    l_fcArg(1) = a_args(1) 'To
                    l_fcArg(2) = a_args(2) 'Current version
                    l_fcArg(3) = a_args(5)
                    l_fcArg(4) = a_args(6)
                    l_fcArg(5) = a_args(7)
                    l_fcArg(6) = a_args(8)
                    l_fcArg(7) = a_args(9)
                    l_fcArg(8) = a_args(10)
                    l_fcArg(9) = a_args(11)
                    l_fcArg(10) = a_args(12)
                    l_fcArg(11) = a_args(13)
                    l_fcArg(12) = a_args(14)
                    l_fcArg(13) = a_args(15)
                    l_fcArg(14) = a_args(16)
                    l_fcArg(15) = a_args(17)
                    l_fcArg(16) = a_args(18)
                    l_fcArg(17) = a_args(19)
                    l_fcArg(18) = a_args(20)
                    l_fcArg(19) = a_args(21)
                    l_fcArg(20) = a_args(22)
                    l_fcArg(21) = a_args(23)
                    l_fcArg(22) = a_args(24)
                    l_fcArg(23) = a_args(25)
                    l_fcArg(24) = a_args(26)
                    l_fcArg(25) = a_args(27)
                    l_fcArg(26) = a_args(28)
                    l_fcArg(27) = a_args(29)
                    l_fcArg(28) = a_args(30)
                    l_fcArg(29) = a_args(31)
                    l_fcArg(30) = a_args(32)
                    l_fcArg(31) = a_args(33)
                    l_fcArg(32) = a_args(34)
                    l_fcArg(33) = a_args(35)
                    l_fcArg(34) = a_args(36)
                    l_fcArg(35) = a_args(37)
                    l_fcArg(36) = a_args(38)
                    l_fcArg(37) = a_args(39)
                    l_fcArg(38) = a_args(40)
                    l_fcArg(39) = a_args(41)
                    l_fcArg(40) = a_args(42)
                    l_fcArg(41) = a_args(43)
                    l_fcArg(42) = a_args(44)
                    l_fcArg(43) = a_args(45)
                    l_fcArg(44) = a_args(46)
                    l_fcArg(45) = a_args(47)
                    l_fcArg(46) = a_args(48)
                    l_fcArg(47) = a_args(49)
                    l_fcArg(48) = a_args(50)
                    l_fcArg(49) = a_args(51)
                    l_fcArg(50) = a_args(52)
                    l_fcArg(51) = a_args(53)
                    l_fcArg(52) = a_args(54)
                    l_fcArg(53) = a_args(55)
                    l_fcArg(54) = a_args(56)
                    l_fcArg(55) = a_args(57)
                    l_fcArg(56) = a_args(58)
                    l_fcArg(57) = a_args(59)
                    l_fcArg(58) = a_args(60)
                    l_fcArg(59) = a_args(61)
                    l_fcArg(60) = a_args(62)
                Else
                    '--- Init list of prameters for conversion calculations
                    ReDim l_fcArg(62)
                    ' All 63 leading arguments are passed in the same order.
                    l_fcArg(0) = a_args(0) 'From
                    l_fcArg(1) = a_args(1) 'To
                    l_fcArg(2) = a_args(2) 'Current version
                    l_fcArg(3) = a_args(3)
                    l_fcArg(4) = a_args(4)
                    l_fcArg(5) = a_args(5)
                    l_fcArg(6) = a_args(6)
                    l_fcArg(7) = a_args(7)
                    l_fcArg(8) = a_args(8)
                    l_fcArg(9) = a_args(9)
                    l_fcArg(10) = a_args(10)
                    l_fcArg(11) = a_args(11)
                    l_fcArg(12) = a_args(12)
                    l_fcArg(13) = a_args(13)
                    l_fcArg(14) = a_args(14)
                    l_fcArg(15) = a_args(15)
                    l_fcArg(16) = a_args(16)
                    l_fcArg(17) = a_args(17)
                    l_fcArg(18) = a_args(18)
                    l_fcArg(19) = a_args(19)
                    l_fcArg(20) = a_args(20)
                    l_fcArg(21) = a_args(21)
                    l_fcArg(22) = a_args(22)
                    l_fcArg(23) = a_args(23)
                    l_fcArg(24) = a_args(24)
                    l_fcArg(25) = a_args(25)
                    l_fcArg(26) = a_args(26)
                    l_fcArg(27) = a_args(27)
                    l_fcArg(28) = a_args(28)
                    l_fcArg(29) = a_args(29)
                    l_fcArg(30) = a_args(30)
                    l_fcArg(31) = a_args(31)
                    l_fcArg(32) = a_args(32)
                    l_fcArg(33) = a_args(33)
                    l_fcArg(34) = a_args(34)
                    l_fcArg(35) = a_args(35)
                    l_fcArg(36) = a_args(36)
                    l_fcArg(37) = a_args(37)
                    l_fcArg(38) = a_args(38)
                    l_fcArg(39) = a_args(39)
                    l_fcArg(40) = a_args(40)
                    l_fcArg(41) = a_args(41)
                    l_fcArg(42) = a_args(42)
                    l_fcArg(43) = a_args(43)
                    l_fcArg(44) = a_args(44)
                    l_fcArg(45) = a_args(45)
                    l_fcArg(46) = a_args(46)
                    l_fcArg(47) = a_args(47)
                    l_fcArg(48) = a_args(48)
                    l_fcArg(49) = a_args(49)
                    l_fcArg(50) = a_args(50)
                    l_fcArg(51) = a_args(51)
                    l_fcArg(52) = a_args(52)
                    l_fcArg(53) = a_args(53)
                    l_fcArg(54) = a_args(54)
                    l_fcArg(55) = a_args(55)
                    l_fcArg(56) = a_args(56)
                    l_fcArg(57) = a_args(57)
                    l_fcArg(58) = a_args(58)
                    l_fcArg(59) = a_args(59)
                    l_fcArg(60) = a_args(60)
                    l_fcArg(61) = a_args(61)
                    l_fcArg(62) = a_args(62)
                End If

            Catch ex As Exception
                Return False
            End Try
            '--- DO the unit conversion
            Return CUnitConversion.DoUnitConversion(l_fcArg, a_env)
        End Function

        ''' <summary>
        ''' A missing a_env.Communication shows a_args(1) as the warning and returns False.
        ''' </summary>
        Public Shared Function IsDeviceConnected(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
            With a_env
                If .Communication Is Nothing Then
                    .ShowMessage(a_args(1).Value, " ", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    Return False
                End If
                Return True
            End With
        End Function

        ''' <summary>
        ''' a_args(0) is the caption and a_args(1) the question. Button2 makes "No" the default.
        ''' Only an explicit Yes returns True, and errors count as No.
        ''' </summary>
        Public Shared Function Show_AreYouSure(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean

            Dim l_result As DialogResult
            Try
                l_result = a_env.ShowMessage(a_args(1).Value, a_args(0).Value, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                If l_result = DialogResult.Yes Then
                    Return True
                End If

            Catch exc As Exception
                Return False
            End Try
            Return False
        End Function

        ''' <summary>
        ''' Dots are first turned into the culture separator. For example, on a culture using ",",
        ''' "2.50" becomes "2,50", and the CDbl and CStr round trip then gives "2,5". ByRef means
        ''' the caller's string is rewritten.
        ''' </summary>
        Friend Shared Function SetDecimalSeparator(ByRef a_str As String) As Boolean
            Dim l_sep As String
            Dim l_returnVal As Boolean = True
            l_sep = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

            a_str = a_str.Replace(".", l_sep)

            ' A string that is already numeric is kept. Otherwise commas are swapped for the
            ' separator and tested again. If nothing parses, False is returned and a_str keeps its
            ' dot-replaced text without the round trip.
            If IsNumeric(a_str) Then
            ElseIf IsNumeric(a_str.Replace(",", l_sep)) Then
                a_str = a_str.Replace(",", l_sep)
            ElseIf IsNumeric(a_str.Replace(".", l_sep)) Then
                a_str = a_str.Replace(".", l_sep)
            Else
                l_returnVal = False
            End If

            'Convert to double for not replacing a '0' with ','
            If l_returnVal Then
                Dim l_doubleVal As Double = CDbl(a_str)
                a_str = CStr(l_doubleVal)
            End If

            Return l_returnVal
        End Function

        Friend Shared Function GetFormattedValue(ByVal a_str As String, ByVal a_format As String) As String
            Dim l_formatLong As String

            ' a_str is ByVal, so the separator rewrite only affects this local copy.
            If SetDecimalSeparator(a_str) Then
                Dim l_double As Double
                l_double = CDbl(a_str)

                If a_format <> "" Then
                    ' A non-empty format is wrapped as "{0:format}" and applied through
                    ' CAnsiCFormatProvider. An empty format falls back to CStr.
                    l_formatLong = String.Format(New CAnsiCFormatProvider(), "{0:" + a_format + "}", l_double)
                Else
                    l_formatLong = CStr(l_double)
                End If

            Else
                l_formatLong = a_str
            End If

            ' Spaces are stripped from every result, including a non-numeric input passed through
            ' as is.
            Return l_formatLong.Replace(" ", "")

        End Function

        Public Shared Function ConvertSecondToDate(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As String

            '----- Trap when version = 0 (pas de date) -----
            If a_args(0).IntValue = 0 Then
                ' A version of 0 returns the raw value text without conversion.
                Return a_args(1).Value
            Else

                '---- Version > 0, date OK ----

                Dim l_function_return As String
                Dim l_int_day As Integer
                Dim l_int_hour As Integer
                Dim l_int_minute As Integer
                Dim l_int_second As Integer
                Dim l_string As String
                Dim l_variable As Double
                Dim l_calcul As Double
                Try
                    l_variable = a_args(1).DoubleValue
                    l_calcul = l_variable
                    ' Each step takes the whole part of the quotient with Int and carries the
                    ' remainder down. For example, 90061 gives 1 day, then 3661, giving 1 hour,
                    ' then 61, giving 1 minute and 1 second. Int floors, so -1 gives -1 day, 23
                    ' hours, 59 minutes and 59 seconds.
                    l_variable = l_variable / 86400
                    l_int_day = Int(l_variable)
                    l_variable = l_calcul - (l_int_day * 86400)
                    l_calcul = l_variable
                    l_variable = l_variable / 3600
                    l_int_hour = Int(l_variable)
                    l_variable = l_calcul - l_int_hour * 3600
                    l_calcul = l_variable
                    l_variable = l_variable / 60
                    l_int_minute = Int(l_variable)
                    l_variable = l_calcul - (l_int_minute * 60)
                    l_int_second = Int(l_variable)
                    ' The format is days "D", hours "H", minutes with one quote and seconds with
                    ' two, each separated by two spaces.
                    l_string = l_int_day.ToString & "D  " & l_int_hour.ToString & "H  " & l_int_minute.ToString & "'  " & l_int_second.ToString & "'' "

                    l_function_return = l_string
                    Return l_function_return
                Catch ex As Exception
                    l_string = " "
                    ' Parse errors and Integer overflow end here: a message box is shown and a
                    ' single space is returned.
                    System.Windows.Forms.MessageBox.Show("erreur dans fct convert ", "second to date")
                    l_function_return = l_string
                    Return l_function_return
                End Try
            End If

        End Function

        Friend Shared Function GetValueAsDate(ByVal a_str As String) As String
            Dim l_int_day As Integer
            Dim l_int_hour As Integer
            Dim l_int_minute As Integer
            Dim l_int_second As Integer
            Dim l_variable As Double
            Dim l_calcul As Double
            Dim l_function_return As String
            Dim l_string As String = " "
            Try
                l_variable = Convert.ToDouble(a_str)
                l_calcul = l_variable
                l_variable = l_variable / 86400
                l_int_day = Int(l_variable)
                l_variable = l_calcul - (l_int_day * 86400)
                l_calcul = l_variable
                l_variable = l_variable / 3600
                l_int_hour = Int(l_variable)
                l_variable = l_calcul - l_int_hour * 3600
                l_calcul = l_variable
                l_variable = l_variable / 60
                l_int_minute = Int(l_variable)
                l_variable = l_calcul - (l_int_minute * 60)
                l_int_second = Int(l_variable)
                l_string = l_int_day.ToString & "D  " & l_int_hour.ToString & "H  " & l_int_minute.ToString & "'  " & l_int_second.ToString & "'' "
            Catch ex As Exception

            End Try
            l_function_return = l_string

            Return l_function_return

        End Function

        ''' <summary>
        ''' Flags are tested from a_args(6) down to a_args(0), and each later hit overwrites the
        ''' earlier one. The result follows this priority: a_args(0), (1) or (2) give "3", then (3)
        ''' gives "1", then (4) gives "4", then (5) or (6) give "7", else "0". For example, with (3)
        ''' and (5) set the result is "1".
        ''' </summary>
        Public Shared Function CalculateDeviceNamurStatus(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As String
            Try
                Dim result As String = "0"

                If a_args(5).IntValue <> 0 Then
                    result = "7"
                End If

                If a_args(6).IntValue <> 0 Then
                    result = "7"
                End If
                If a_args(4).IntValue <> 0 Then
                    result = "4"
                End If
                If a_args(3).IntValue <> 0 Then
                    result = "1"
                End If
                If a_args(2).IntValue <> 0 Then
                    result = "3"
                End If
                If a_args(1).IntValue <> 0 Then
                    result = "3"
                End If
                If a_args(0).IntValue <> 0 Then
                    result = "3"
                End If

                Return result

            Catch ex As Exception
                ' A failed read, such as too few arguments, yields "255".
                Return "255"
            End Try
        End Function
    End Class

End Namespace
