' Stand-in (see CHartDevice.vb): the device's 15 error counters (ERROR_COUNT_n) with the seconds since
' each error's last occurrence (ERROR_TIME_n), and its error protocol read over block transfer port
' 131: a header (size, global timer, revision) and event records (time in 21 ms ticks since power-on,
' event code = on/off bit 15, group bits 4-14, event bits 0-3, temperature in 1/100 degC), oldest
' first; a record's time below the one before marks a new power-on. The extra byte of the port's
' first request gives the number of newest records (0 = all). Writing the delete selector
' (ERROR_DELETE, from service access level 2, not while write-protected) clears the protocol and
' the counters (0) or only the records of earlier power-ons (1).
Namespace Global.HartDevice

    Partial Public Class CHartDevice

#Region "Members"

        Private Const ERROR_COUNTERS As Integer = 15

        ''' <summary>Event records: time (ticks), code, temperature (1/100 degC); two power-ons.</summary>
        Private m_ErrorRecords As New List(Of Integer()) From {
            New Integer() {1000, &H8013, 2150}, New Integer() {5000, &H13, 2200},
            New Integer() {100, &H8030, 2310}, New Integer() {2000, &H802D, 8120}, New Integer() {2600, &H2D, 7990}}
        Private m_GloTimer As Long = 100000

#End Region

        Private Sub RegisterErrorProtocol()
            For n As Integer = 1 To ERROR_COUNTERS
                Value("ERROR_COUNT_" & n) = "0"
                Value("ERROR_TIME_" & n) = "0"
            Next
            Value("ERROR_COUNT_1") = "2"
            Value("ERROR_TIME_1") = "90061"
            Value("ERROR_COUNT_3") = "1"
            Value("ERROR_TIME_3") = "3725"
            Register("ERROR_DELETE", AddressOf DeleteErrors)
            m_PortReaders(131) = AddressOf ErrorProtocol
        End Sub

        ''' <summary>The event records as the device keeps them, for a test to compare.</summary>
        Public ReadOnly Property ErrorRecordCount() As Integer
            Get
                Return m_ErrorRecords.Count
            End Get
        End Property

        Private Function ErrorProtocol(ByVal a_Extra As String) As Byte()
            Dim maxNum As Integer = Convert.ToInt32(a_Extra.Substring(0, 2), 16)
            Dim first As Integer = If(maxNum = 0, 0, Math.Max(0, m_ErrorRecords.Count - maxNum))
            Dim data As New List(Of Byte)
            data.AddRange(BitConverter.GetBytes(CUShort(8 + 8 * (m_ErrorRecords.Count - first))))
            data.AddRange(BitConverter.GetBytes(CUInt(m_GloTimer)))
            data.AddRange(BitConverter.GetBytes(CUShort(1)))
            For i As Integer = first To m_ErrorRecords.Count - 1
                data.AddRange(BitConverter.GetBytes(CUInt(m_ErrorRecords(i)(0))))
                data.AddRange(BitConverter.GetBytes(CUShort(m_ErrorRecords(i)(1))))
                data.AddRange(BitConverter.GetBytes(CShort(m_ErrorRecords(i)(2))))
            Next
            Return data.ToArray()
        End Function

        Private Function DeleteErrors(ByVal a_WriteValue As String, ByRef a_Value As String) As Byte
            a_Value = If(a_WriteValue, "0")
            If a_WriteValue Is Nothing Then Return RC_SUCCESS
            If Value("WRITE_PROTECTION") = "1" Then Return RC_WRITE_PROTECTED
            If CInt(Value("DEVICE_ACCESS_LEVEL")) < 2 Then Return RC_ACCESS_RESTRICTED
            If a_WriteValue = "0" Then
                m_ErrorRecords.Clear()
                For n As Integer = 1 To ERROR_COUNTERS
                    Value("ERROR_COUNT_" & n) = "0"
                    Value("ERROR_TIME_" & n) = "0"
                Next
            Else
                ' the records after the last drop of the time belong to the present power-on
                Dim last As Integer = m_ErrorRecords.Count - 1
                While last > 0 AndAlso m_ErrorRecords(last - 1)(0) < m_ErrorRecords(last)(0)
                    last -= 1
                End While
                m_ErrorRecords.RemoveRange(0, last)
            End If
            Return RC_SUCCESS
        End Function

    End Class

End Namespace
