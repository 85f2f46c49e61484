' Stand-in (see CHartDevice.vb): the simulated device's access level and password. Command 171
' (DEVICE_ACCESS_LEVEL, then DEVICE_PASSWORD) logs out (level 0), or grants level 1 with the device's
' own password or with any code while none is active; a wrong code and every higher level it answers
' with 0x1F (it holds no maker's codes). Command 137 (PASSWORD_NEW_HIGH, then PASSWORD_NEW_LOW) sets
' the password (bit 15 = active) from access level 1 up. The device starts with no active password.
Namespace Global.HartDevice

    Partial Public Class CHartDevice

#Region "Members"

        Private Const RC_ACCESS_RESTRICTED As Byte = 16
        Private Const RC_WRONG_PASSWORD As Byte = &H1F
        Private Const PASSWORD_ACTIVE As Integer = &H8000

        Private m_Password As Integer
        Private m_RequestedLevel As Integer
        ''' <summary>The level item was just written: the command's answer is known once its code arrives.</summary>
        Private m_LevelWritten As Boolean

#End Region

        Private Sub RegisterAccess()
            Value("DEVICE_ACCESS_LEVEL") = "0"
            Value("DEVICE_PASSWORD") = "0"
            Value("PASSWORD_NEW_HIGH") = "0"
            Value("PASSWORD_NEW_LOW") = "0"
            Register("DEVICE_ACCESS_LEVEL", AddressOf AccessLevelItem)
            Register("DEVICE_PASSWORD", AddressOf PasswordItem)
            Register("PASSWORD_NEW_LOW", AddressOf NewPasswordItem)
        End Sub

        ''' <summary>Whether a password is active (its code stays inside the device).</summary>
        Public ReadOnly Property PasswordActive() As Boolean
            Get
                Return (m_Password And PASSWORD_ACTIVE) <> 0
            End Get
        End Property

        Private Function AccessLevelItem(ByVal a_WriteValue As String, ByRef a_Value As String) As Byte
            If a_WriteValue IsNot Nothing Then m_RequestedLevel = CInt(a_WriteValue)
            a_Value = Value("DEVICE_ACCESS_LEVEL")
            m_LevelWritten = a_WriteValue IsNot Nothing
            Return RC_SUCCESS
        End Function

        Private Function PasswordItem(ByVal a_WriteValue As String, ByRef a_Value As String) As Byte
            a_Value = "0"
            If a_WriteValue Is Nothing Then Return RC_SUCCESS
            Dim code As Byte = RC_SUCCESS
            If m_RequestedLevel > 1 OrElse (m_RequestedLevel = 1 AndAlso PasswordActive AndAlso CInt(a_WriteValue) <> (m_Password And Not PASSWORD_ACTIVE)) Then
                code = RC_WRONG_PASSWORD
            Else
                Value("DEVICE_ACCESS_LEVEL") = m_RequestedLevel.ToString()
            End If
            ' the level item before it shares the command's answer
            If m_LevelWritten AndAlso LastAnswer IsNot Nothing Then LastAnswer(0) = code
            m_LevelWritten = False
            Return code
        End Function

        Private Function NewPasswordItem(ByVal a_WriteValue As String, ByRef a_Value As String) As Byte
            a_Value = "0"
            If a_WriteValue Is Nothing Then Return RC_SUCCESS
            If CInt(Value("DEVICE_ACCESS_LEVEL")) < 1 Then Return RC_ACCESS_RESTRICTED
            m_Password = CInt(Value("PASSWORD_NEW_HIGH")) * 256 + CInt(a_WriteValue)
            Return RC_SUCCESS
        End Function

    End Class

End Namespace
