' Stand-in for the device's current output: fixed current mode (command 40; the loop current of
' command 2 follows, status bit 0x08 is set while fixed and 0 mA leaves the mode), the measured
' values of the 4 mA and 20 mA calibration points (stored only while the current is fixed) and the
' error current.
Imports System.Globalization

Namespace Global.HartDevice

    Partial Public Class CHartDevice

#Region "Members"

        Public Const STATUS_CURRENT_FIXED As Byte = &H8
        Private Const RC_TOO_LARGE As Byte = 3
        Private Const RC_TOO_SMALL As Byte = 4
        Private Const RC_WRONG_MODE As Byte = 6

        ''' <summary>The loop current that follows the process while the current is not fixed.</summary>
        Private m_ProcessCurrent As String = "12"

#End Region

        Private Sub RegisterCurrentOutput()
            Value("LOOP_CURRENT") = m_ProcessCurrent
            Value("ERROR_CURRENT") = "3.6"
            Value("CAL_POINT_LOW") = "4"
            Value("CAL_POINT_HIGH") = "20"
            Value("CAL_MEASURED_LOW") = "4"
            Value("CAL_MEASURED_HIGH") = "20"
            Register("FIXED_CURRENT", AddressOf FixedCurrent)
            Register("DEVICE_STATUS", AddressOf DeviceStatus)
            Register("CAL_MEASURED_LOW", AddressOf MeasuredLow)
            Register("CAL_MEASURED_HIGH", AddressOf MeasuredHigh)
        End Sub

        ''' <summary>Command 40: a current in 3.6..22 mA fixes the loop current, 0 leaves fixed current mode.</summary>
        Private Function FixedCurrent(ByVal a_WriteValue As String, ByRef a_Value As String) As Byte
            If a_WriteValue Is Nothing Then
                a_Value = If((Status And STATUS_CURRENT_FIXED) <> 0, Value("LOOP_CURRENT"), "0")
                Return RC_SUCCESS
            End If
            If Value("WRITE_PROTECTION") = "1" Then Return RC_WRITE_PROTECTED
            Dim current As Double = Double.Parse(a_WriteValue, CultureInfo.InvariantCulture)
            If current = 0 Then
                If (Status And STATUS_CURRENT_FIXED) <> 0 Then Value("LOOP_CURRENT") = m_ProcessCurrent
                Status = Status And Not STATUS_CURRENT_FIXED
            ElseIf current > 22 Then
                Return RC_TOO_LARGE
            ElseIf current < 3.6 Then
                Return RC_TOO_SMALL
            Else
                If (Status And STATUS_CURRENT_FIXED) = 0 Then m_ProcessCurrent = Value("LOOP_CURRENT")
                Value("LOOP_CURRENT") = a_WriteValue
                Status = Status Or STATUS_CURRENT_FIXED
            End If
            a_Value = a_WriteValue
            Return RC_SUCCESS
        End Function

        Private Function DeviceStatus(ByVal a_WriteValue As String, ByRef a_Value As String) As Byte
            a_Value = Status.ToString(CultureInfo.InvariantCulture)
            Return RC_SUCCESS
        End Function

        Private Function MeasuredLow(ByVal a_WriteValue As String, ByRef a_Value As String) As Byte
            Return StoreMeasured("CAL_MEASURED_LOW", a_WriteValue, a_Value)
        End Function

        Private Function MeasuredHigh(ByVal a_WriteValue As String, ByRef a_Value As String) As Byte
            Return StoreMeasured("CAL_MEASURED_HIGH", a_WriteValue, a_Value)
        End Function

        ''' <summary>The measured value of a calibration point is taken only while the current is fixed and the device is not write-protected.</summary>
        Private Function StoreMeasured(ByVal a_Item As String, ByVal a_WriteValue As String, ByRef a_Value As String) As Byte
            If a_WriteValue IsNot Nothing Then
                If Value("WRITE_PROTECTION") = "1" Then Return RC_WRITE_PROTECTED
                If (Status And STATUS_CURRENT_FIXED) = 0 Then Return RC_WRONG_MODE
                Value(a_Item) = a_WriteValue
            End If
            a_Value = Value(a_Item)
            Return RC_SUCCESS
        End Function

    End Class

End Namespace
