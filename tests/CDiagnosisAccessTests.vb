Imports System.Reflection
Imports MIDETRA.DTM.PrivateFunctions
Imports HartDevice
Imports Frame

''' <summary>HART diagnosis, internal self-test and device passwords.</summary>
Public Class CDiagnosisAccessTests

    ''' <summary>
    ''' A new simulated device for each test, as xUnit makes a new instance of the class per test;
    ''' values set on it before StartOnline are there when the frame starts.
    ''' </summary>
    Private m_Device As New CHartDevice()

    ''' <summary>Enters a code of digits 0-3 into a password field: on the keypad, or with the keys 1-4.</summary>
    Private Shared Sub EnterCode(ByVal a_Frame As CFrame, ByVal a_Field As String, ByVal a_Code As String, Optional ByVal a_Keys As Boolean = False)
        Dim field As TextBox = CUserDriver.Find(Of TextBox)(a_Frame, a_Field)
        Dim keypad As Control = CUserDriver.Find(Of Control)(a_Frame, "PanelButtons")
        field.Focus()
        ' Digit d maps to keypad key Label(d+1) or to the key d+1, so 231102 is pressed as keys 3,
        ' 4, 2, 2, 1, 3.
        For Each digit As Char In a_Code
            Dim i As Integer = AscW(digit) - AscW("0"c)
            If a_Keys Then
                ' Keys.D1 to Keys.D4 follow one another in the enum, so adding i gives the digit's
                ' key; only KeyUp is raised.
                CUserDriver.Raise(field, "KeyUp", New KeyEventArgs(Keys.D1 + i))
            Else
                Dim key As Control = keypad.Controls("Label" & (i + 1))
                CUserDriver.Raise(key, "MouseDown", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
                ' a key the press has disabled gets no mouse-up, as on screen
                If key.Enabled Then CUserDriver.Raise(key, "MouseUp", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
            End If
        Next
        ' A short pump lets the panel act on the last press before the caller goes on; callers
        ' still wait for the device's reply themselves.
        CUserDriver.Pump(100)
    End Sub

    ''' <summary>Changing the password as a user does it: old code, Yes, the new code twice.</summary>
    Private Shared Sub ChangePassword(ByVal a_Frame As CFrame, ByVal a_Old As String, ByVal a_New As String, ByVal a_Confirm As String)
        ' Each call grants supervisor access and opens the function anew; index 0 of the combo is
        ' the change, index 1 the deactivation. Nothing here waits for the device.
        CUserDriver.Grant(a_Frame, "TI_SUPERVISOR")
        a_Frame.Dtm.OpenFunction("ChangePassword")
        CUserDriver.Find(Of ComboBox)(a_Frame, "ComboBox1").SelectedIndex = 0
        EnterCode(a_Frame, "txtEnterPassword", a_Old)
        EnterCode(a_Frame, "txtNewPassword", a_New)
        EnterCode(a_Frame, "txtConfirmPassword", a_Confirm)
    End Sub

    <Fact>
    Public Sub DiagnosisTreeOfActiveStatusesWithDetails()
        ' Set before the frame starts, so the first read already finds a failure; the tree then
        ' has the Failure and Maintenance required groups.
        m_Device.Value("STATUS_FAILURE") = "4"
        Using frame As CFrame = CDtmStartTests.StartOnline(m_Device)
            frame.Dtm.OpenFunction("HartDiagnosis")
            Dim tree As TreeView = CUserDriver.Find(Of TreeView)(frame, "tvw_ActiveDiagnosisValues")
            CUserDriver.PumpUntil(Function() tree.Nodes.Count = 2)
            Assert.Equal(New String() {"Failure", "Maintenance required"}, {tree.Nodes(0).Text, tree.Nodes(1).Text})
            Assert.Equal("Status read from the device. Active statuses: 2", CUserDriver.Find(Of Label)(frame, "lbl_StatusUpdated").Text)
            ' Image indexes differ by group: 2 on the failure node and its child, 0 on the
            ' maintenance child, out of a list of three images.
            Assert.Equal(New Integer() {2, 2, 0}, {tree.Nodes(0).ImageIndex, tree.Nodes(0).Nodes(0).ImageIndex, tree.Nodes(1).Nodes(0).ImageIndex})
            Assert.Equal(3, tree.ImageList.Images.Count)
            ' Selecting a child node fills the detail labels from that status.
            tree.SelectedNode = tree.Nodes(0).Nodes(0)
            Assert.Equal("Echo lost", CUserDriver.Find(Of Label)(frame, "lbl_ErrorCategoryDetails").Text)
            Assert.Equal("The device receives no level echo.", CUserDriver.Find(Of Label)(frame, "lbl_DetailedStatusDescription").Text)
            Assert.True(CUserDriver.ShowsText(CUserDriver.Find(Of Label)(frame, "lbl_StatusDescription")))
            Assert.Equal("Check the antenna, the tank height and the installation.", CUserDriver.Find(Of Label)(frame, "lbl_DetailedMeasuresToSolve").Text)
            ' read again: the new status shows
            m_Device.Value("STATUS_CHECK") = "1"
            CUserDriver.Find(Of Button)(frame, "btn_ReadFromDevice").PerformClick()
            ' The tree is rebuilt from each read, now with three groups.
            CUserDriver.PumpUntil(Function() tree.Nodes.Count = 3)
            Assert.Equal("Fixed current", tree.Nodes(1).Nodes(0).Text)
            ' a failed read: red text, no tree
            m_Device.Connected = False
            CUserDriver.Find(Of Button)(frame, "btn_ReadFromDevice").PerformClick()
            Dim status As Label = CUserDriver.Find(Of Label)(frame, "lbl_StatusUpdated")
            ' A failed read turns the status text red and clears the tree instead of keeping the
            ' last result.
            CUserDriver.PumpUntil(Function() status.ForeColor = Color.Red)
            Assert.Empty(tree.Nodes)
            ' offline the panel is disabled
            frame.SetOnline(False)
            ' Going offline disables the panel already open, reached through the frame's
            ' OpenPanel.
            Assert.False(frame.Dtm.OpenPanel.ExternControl.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub SelfTestRunsWithProgressAndShowsTheMemoryResult()
        ' The fault value is set before the frame starts; the run is expected to report it as a
        ' RAM error alone and to leave STATUS_FAILURE at 2.
        m_Device.MemoryFaults = &H4
        Using frame As CFrame = CDtmStartTests.StartOnline(m_Device), driver As New CUserDriver()
            frame.Dtm.OpenFunction("InternalTest")
            CUserDriver.Find(Of Button)(frame, "btnStartTest").PerformClick()
            Dim ram As CheckBox = CUserDriver.Find(Of CheckBox)(frame, "cbxRamErr")
            CUserDriver.PumpUntil(Function() ram.Checked)
            Assert.False(CUserDriver.Find(Of CheckBox)(frame, "cbxRomErr").Checked)
            ' At the end the device's counter stands at TEST_STEPS − 1 while the progress bar
            ' reaches TEST_STEPS; the bar is read late-bound through Object, and Find(...)(0)
            ' fails if no ProgBar exists.
            Assert.Equal(CStr(CHartDevice.TEST_STEPS - 1), frame.Dtm.Parameter("SELF_TEST_COUNTER").Value)
            Assert.Equal(CDbl(CHartDevice.TEST_STEPS), CType(frame.Dtm.OpenPanel.ExternControl.Controls.Find("ProgBar", True)(0), Object).Value)
            Assert.Equal("2", m_Device.Value("STATUS_FAILURE"))
            ' the device stops answering once the test runs: the panel says so and can be closed
            CUserDriver.Find(Of Button)(frame, "btnStartTest").PerformClick()
            m_Device.Connected = False
            CUserDriver.PumpUntil(Function() driver.Messages.Count = 1)
            Assert.EndsWith("No answer from the device", driver.Messages(0))
            Assert.True(frame.Dtm.ClosePanel())
            ' The function is opened again so the offline case has a panel; the message count
            ' taken before the click tells the new message from older ones.
            frame.Dtm.OpenFunction("InternalTest")
            ' offline it says so
            frame.SetOnline(False)
            Dim shown As Integer = driver.Messages.Count
            CUserDriver.Find(Of Button)(frame, "btnStartTest").PerformClick()
            CUserDriver.PumpUntil(Function() driver.Messages.Count > shown)
            Assert.Equal(CUserDriver.Translated(frame, "msg_DeviceIsNotConnected"), driver.Messages.Last())
        End Using
    End Sub

    <Fact>
    Public Sub ChangeAndDeactivateThePassword()
        Using frame As CFrame = CDtmStartTests.StartOnline(m_Device), driver As New CUserDriver()
            ' two different new codes are refused
            ChangePassword(frame, "000000", "231102", "231103")
            Assert.Contains(CUserDriver.Translated(frame, "msg_PasswordsAreNotSame"), driver.Messages)
            Assert.False(m_Device.PasswordActive)
            ' With matching codes the panel tells of the match and sends the code; the device's
            ' acceptance is awaited before its password state is checked.
            ChangePassword(frame, "000000", "231102", "231102")
            CUserDriver.PumpUntil(Function() driver.Messages.Contains(CUserDriver.Translated(frame, "msg_NewPasswordAccepted")))
            Assert.Contains("The new passwords match. The new password is sent to the device.", driver.Messages)
            Assert.True(m_Device.PasswordActive)
            ' a wrong old code is refused by the device
            ChangePassword(frame, "333333", "120033", "120033")
            CUserDriver.PumpUntil(Function() driver.Messages.Contains(CUserDriver.Translated(frame, "msg_IncorrectPassword")))
            Assert.True(m_Device.PasswordActive)
            ' deactivate with the right code
            frame.Dtm.OpenFunction("ChangePassword")
            ' Index 1 of the combo deactivates; it asks only for the present code, entered once.
            CUserDriver.Find(Of ComboBox)(frame, "ComboBox1").SelectedIndex = 1
            EnterCode(frame, "txtEnterPassword", "231102")
            CUserDriver.PumpUntil(Function() driver.Messages.Contains(CUserDriver.Translated(frame, "msg_PasswordDisactivated")))
            Assert.False(m_Device.PasswordActive)
        End Using
    End Sub

    <Fact>
    Public Sub LoginRefusedByTheDeviceLeavesTheGatedFunctionsClosed()
        Using frame As CFrame = CDtmStartTests.StartOnline(m_Device), driver As New CUserDriver()
            ' the frame's user may ask for the service level; the device grants none above 1
            frame.Dtm.Environment.SetUserLevel(2)
            frame.Dtm.OpenFunction("LogInOut")
            CUserDriver.Find(Of ComboBox)(frame, "ComboBox1").SelectedIndex = 2
            EnterCode(frame, "txtEnterPassword", "333333")
            CUserDriver.PumpUntil(Function() driver.Messages.Contains(CUserDriver.Translated(frame, "msg_IncorrectPassword")))
            Assert.Equal("0", m_Device.Value("DEVICE_ACCESS_LEVEL"))
            CUserDriver.AssertClosed(frame, "EmptySpectrum", "EmptySpectrumSetup", "CurrentCalibration", "CalibrationPoint4", "CalibrationPoint20")
            Assert.Empty(frame.DtmGUI.NavigationArea.TreeView.Nodes.Find("ChangePassword", True))
        End Using
    End Sub

    <Fact>
    Public Sub LogInAndOutWithTheDeviceCode()
        Using frame As CFrame = CDtmStartTests.StartOnline(m_Device), driver As New CUserDriver()
            ' A password is set first so there is a code to log in with; its acceptance is awaited
            ' before LogInOut opens.
            ChangePassword(frame, "000000", "231102", "231102")
            CUserDriver.PumpUntil(Function() driver.Messages.Contains(CUserDriver.Translated(frame, "msg_NewPasswordAccepted")))
            frame.Dtm.OpenFunction("LogInOut")
            ' a wrong code, with the keys 1-4
            EnterCode(frame, "txtEnterPassword", "333333", True)
            CUserDriver.PumpUntil(Function() driver.Messages.Contains(CUserDriver.Translated(frame, "msg_IncorrectPassword")))
            Assert.Equal("0", frame.Dtm.Parameter("DEVICE_ACCESS_LEVEL").Value)
            ' the right code on the keypad: supervisor, the supervisor's tree items show
            EnterCode(frame, "txtEnterPassword", "231102")
            CUserDriver.PumpUntil(Function() driver.Messages.Contains(CUserDriver.Translated(frame, "msg_PasswordAccepted")))
            Assert.Equal("1", frame.Dtm.Parameter("DEVICE_ACCESS_LEVEL").Value)
            Assert.Equal("1", m_Device.Value("DEVICE_ACCESS_LEVEL"))
            ' Login sets access level 1 in both the DTM and the device, and the supervisor tree
            ' item carries TIF_ENABLED alone.
            Assert.Equal(TTreeItemFlags.TIF_ENABLED, frame.Dtm.Parameter("TI_SUPERVISOR").TreeItemFlags)
            ' log out
            CUserDriver.Find(Of Button)(frame, "KrButtonOK").PerformClick()
            CUserDriver.PumpUntil(Function() driver.Messages.Contains(CUserDriver.Translated(frame, "msg_LogOutAccepted")))
            Assert.Equal("0", frame.Dtm.Parameter("DEVICE_ACCESS_LEVEL").Value)
            Assert.Equal(TTreeItemFlags.TIF_ENABLED Or TTreeItemFlags.TIF_FIRMWARE_DISABLED, frame.Dtm.Parameter("TI_SUPERVISOR").TreeItemFlags)
            Dim tree As TreeView = frame.DtmGUI.NavigationArea.TreeView
            Assert.Empty(tree.Nodes.Find("ChangePassword", True))
            ' logged in again, change password shows; the code begins with the key the last code ended on
            EnterCode(frame, "txtEnterPassword", "231102")
            ' The first acceptance message is still in the list, so the wait counts two of them.
            CUserDriver.PumpUntil(Function() driver.Messages.FindAll(Function(m) m = CUserDriver.Translated(frame, "msg_PasswordAccepted")).Count = 2)
            Assert.NotEmpty(tree.Nodes.Find("ChangePassword", True))
        End Using
    End Sub

End Class
