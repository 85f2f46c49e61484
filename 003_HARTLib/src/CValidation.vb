' Validates a date argument supplied as an RFC1123-formatted string and records the result on that
' argument. A year outside 1900 to 2155 sets the invalid flag and a translated error message, and
' returns False. An accepted date clears both. Any exception, such as a parse failure, sets the
' invalid flag and returns False.
Imports MIDETRA.DTM.PrivateFunctions
Imports HARTLib.CGlobals

''' -----------------------------------------------------------------------------
''' <summary>
'''   A c validation.
''' </summary>
''' <remarks>
''' Multiply Instances: Yes.
''' </remarks>
''' -----------------------------------------------------------------------------
Public Class CValidation

    Private Const NAME_INVALID_DATE_VALUE As String = "HARTLib.InvalidDateValue"

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''   Checks the hart date range.
    ''' </summary>
    ''' <param name="a_args">	The args.      </param>
    ''' <param name="a_env">	The env.      </param>
    ''' <returns>	A Boolean. </returns>
    ''' -----------------------------------------------------------------------------
    Public Shared Function CheckHARTDateRange( _
 ByVal a_args() As IFunctionArgument, _
 ByVal a_env As IAppEnvironment) As Boolean
        Try
            Dim theDate As Date = Date.ParseExact( _
            Convert.ToString(a_args(0).Value), _
            Globalization.DateTimeFormatInfo.CurrentInfo.RFC1123Pattern, _
            Globalization.CultureInfo.InvariantCulture)

            ' Both bounds are inclusive: a year of 1900 or 2155 passes, while 1899 or 2156 fails.
            If theDate.Year < 1900 Or theDate.Year > 2155 Then
                a_args(0).ParameterFlags = a_args(0).ParameterFlags Or TParameterFlags.PFLAGS_INVALID
                a_args(0).ErrorMessage = GetTranslator(a_env).GetEntry(NAME_INVALID_DATE_VALUE)
                Return False
            End If

            ' Only the invalid bit is cleared, so any other flags already on the argument are
            ' kept.
            a_args(0).ParameterFlags = a_args(0).ParameterFlags And (Not TParameterFlags.PFLAGS_INVALID)
            a_args(0).ErrorMessage = String.Empty

            Return True

        Catch ex As Exception
            ' No error message is written on this path, so ErrorMessage keeps whatever text it
            ' already held.
            a_args(0).ParameterFlags = a_args(0).ParameterFlags Or TParameterFlags.PFLAGS_INVALID
            Return False
        End Try
    End Function

End Class
