' Stand-in (see CHartDevice.vb): the simulated device's diagnosis status bytes (STATUS_* items of
' Device.xml, read as they are) and its internal self-test.
Namespace Global.HartDevice

    Partial Public Class CHartDevice

#Region "Members"

        Private Const RC_TEST_FINISHED As Byte = 8
        ''' <summary>Status reads a self-test takes; the counter runs 0..TEST_STEPS - 1 meanwhile.</summary>
        Public Const TEST_STEPS As Integer = 16

        Private m_TestStep As Integer = -1
        Private m_MemoryFaults As Byte

#End Region

        ''' <summary>Faults of the device's memory that the next self-test finds: &amp;H2 ROM, &amp;H4 RAM.</summary>
        Public Property MemoryFaults() As Byte
            Get
                Return m_MemoryFaults
            End Get
            Set(ByVal value As Byte)
                m_MemoryFaults = value
            End Set
        End Property

        ''' <summary>
        ''' Writing SELF_TEST_START starts the test. Each read of SELF_TEST_STATUS while it runs answers -1
        ''' and advances SELF_TEST_COUNTER; the read that ends it answers response code 8 and leaves
        ''' the found faults in SELF_TEST_RESULT and as bits 0 (ROM) and 1 (RAM) of STATUS_FAILURE.
        ''' </summary>
        Private Sub RegisterDiagnosis()
            Value("SELF_TEST_START") = "0"
            Value("SELF_TEST_STATUS") = "0"
            Value("SELF_TEST_COUNTER") = "0"
            Value("SELF_TEST_RESULT") = "0"
            Register("SELF_TEST_START", AddressOf StartSelfTest)
            Register("SELF_TEST_STATUS", AddressOf SelfTestStatus)
        End Sub

        Private Function StartSelfTest(ByVal a_WriteValue As String, ByRef a_Value As String) As Byte
            If a_WriteValue IsNot Nothing Then
                m_TestStep = 0
                Value("SELF_TEST_STATUS") = "-1"
                Value("SELF_TEST_COUNTER") = "0"
                Value("SELF_TEST_RESULT") = "0"
            End If
            a_Value = Value("SELF_TEST_START")
            Return RC_SUCCESS
        End Function

        Private Function SelfTestStatus(ByVal a_WriteValue As String, ByRef a_Value As String) As Byte
            If m_TestStep >= 0 Then
                m_TestStep += 1
                If m_TestStep >= TEST_STEPS Then
                    m_TestStep = -1
                    Value("SELF_TEST_STATUS") = "0"
                    Value("SELF_TEST_RESULT") = m_MemoryFaults.ToString()
                    Value("STATUS_FAILURE") = (CInt(Value("STATUS_FAILURE")) And Not 3 Or (m_MemoryFaults >> 1 And 3)).ToString()
                    a_Value = "0"
                    Return RC_TEST_FINISHED
                End If
                Value("SELF_TEST_COUNTER") = m_TestStep.ToString()
            End If
            a_Value = Value("SELF_TEST_STATUS")
            Return RC_SUCCESS
        End Function

    End Class

End Namespace
