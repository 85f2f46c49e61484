Imports MIDETRA.DTM.PrivateFunctions
Imports HartDevice
Imports Frame

''' <summary>The function engine, the data model's module functions and the communication.</summary>
Public Class CEngineTests

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test starts from the simulated device's
    ''' own initial values.
    ''' </summary>
    Private m_Device As New CHartDevice()

    ''' <summary>
    ''' Finds a navigation node by its Tag string and returns Nothing when no node matches.
    ''' </summary>
    Private Shared Function TreeNode(ByVal a_Frame As CFrame, ByVal a_Id As String) As TreeNode
        Dim found As TreeNode = Nothing
        ' The lambda calls itself through the captured variable search, which holds the lambda
        ' before the first call runs.
        Dim search As Action(Of TreeNodeCollection) = Sub(nodes)
                                                          For Each node As TreeNode In nodes
                                                              ' There is no early exit, so when several nodes
                                                              ' share a Tag, the last one reached depth-first
                                                              ' wins.
                                                              If CStr(node.Tag) = a_Id Then found = node
                                                              search(node.Nodes)
                                                          Next
                                                      End Sub
        search(a_Frame.DtmGUI.NavigationArea.TreeView.Nodes)
        Return found
    End Function

    <Fact>
    Public Sub ReadsTheDeviceAndWritesAChangedParameterBackOnline()
        ' This value is set before the read so the DTM holds it. It is then checked unchanged
        ' after the write.
        m_Device.Value("DIAG_2") = "-10.26"
        Using frame As CFrame = CDtmStartTests.StartOnline(m_Device), driver As New CUserDriver()
            Assert.Equal("TANK-7", frame.Dtm.Parameter("TAG").Value)
            ' The path follows the identification area's control nesting by index, so a layout
            ' change there breaks this lookup.
            Assert.Equal("TANK-7", frame.DtmGUI.IdentificationArea.Controls(0).Controls(0).Controls(0).Controls(2).Controls(1).Text)
            ' neither a value only the device sets, nor a command, nor a command item is sent
            For Each change As String() In New String()() {New String() {"TANK_HEIGHT", "14"}, New String() {"DIAG_2", "-10.3"}, New String() {"FIXED_CURRENT", "16"}, New String() {"ERROR_DELETE", "0"}}
                ' Each parameter gets a new value and is flagged Modified, which makes it a
                ' candidate for WriteToDevice.
                frame.Dtm.Parameter(change(0)).Value = change(1)
                frame.Dtm.Parameter(change(0)).ParameterFlags = TParameterFlags.Modified
            Next
            frame.Dtm.WriteToDevice()
            ' TANK_HEIGHT is the only value expected to arrive. The extra 200 ms of pumping gives
            ' any other write time to land before the checks below.
            CUserDriver.PumpUntil(Function() m_Device.Value("TANK_HEIGHT") = "14")
            CUserDriver.Pump(200)
            Assert.Equal("-10.26", m_Device.Value("DIAG_2"))
            ' The fixed-current status bit stays clear, which shows that FIXED_CURRENT was not
            ' sent.
            Assert.Equal(0, m_Device.Status And CHartDevice.STATUS_CURRENT_FIXED)
            Assert.Empty(driver.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub OfflineValuesStayInTheParameterSet()
        Using frame As CFrame = CDtmStartTests.StartFrame(m_Device)
            ' The DTM goes offline before anything is read. The parameter then has no
            ' communication item.
            frame.SetOnline(False)
            Assert.Equal("", frame.Dtm.Parameter("TAG").CommunicationItem)
            frame.Dtm.Parameter("TAG").Value = "OFFLINE"
            ' Offline, reading and writing leave both sides alone. The DTM keeps "OFFLINE" and the
            ' device keeps its own TAG.
            frame.Dtm.ReadFromDevice()
            frame.Dtm.WriteToDevice()
            CUserDriver.Pump(200)
            Assert.Equal("OFFLINE", frame.Dtm.Parameter("TAG").Value)
            Assert.Equal("TANK-7", m_Device.Value("TAG"))
        End Using
    End Sub

    <Fact>
    Public Sub HartDateOutsideItsRangeIsRefused()
        ' A date before the allowed range is put on the device, so the read value should come in
        ' flagged Invalid.
        m_Device.Value("DATE") = "Tue, 01 Jan 1850 00:00:00 GMT"
        Using frame As CFrame = CDtmStartTests.StartOnline(m_Device)
            Dim dateArg As CFunctionArgument = frame.Dtm.Parameter("DEVICE_DATE")
            ' a date read from the device is checked
            Assert.Equal(TParameterFlags.Invalid, dateArg.ParameterFlags And TParameterFlags.Invalid)
            ' Setting Value alone does not check anything. The Change calls run by RunCalls do the
            ' check and set or clear both Invalid and ErrorMessage.
            dateArg.Value = "Thu, 01 Jan 2156 00:00:00 GMT"
            frame.Dtm.RunCalls("Change", "DEVICE_DATE")
            Assert.Equal(TParameterFlags.Invalid, dateArg.ParameterFlags And TParameterFlags.Invalid)
            Assert.NotEqual("", dateArg.ErrorMessage)
            ' An in-range date clears both the Invalid flag and the error message.
            dateArg.Value = "Tue, 01 Jan 2030 00:00:00 GMT"
            frame.Dtm.RunCalls("Change", "DEVICE_DATE")
            Assert.Equal(TParameterFlags.None, dateArg.ParameterFlags And TParameterFlags.Invalid)
            Assert.Equal("", dateArg.ErrorMessage)
        End Using
    End Sub

    <Theory>
    <InlineData("WRITE_PROTECTION", "", "write protect")>
    <InlineData("LOCAL_CONTROL", "", "local")>
    <InlineData("", "GLOBAL_RW_ACTIVE", "access level")>
    Public Sub RefusedWriteShowsItsMessageAndDoesNotWrite(ByVal a_DeviceItem As String, ByVal a_Parameter As String, ByVal a_Message As String)
        ' An empty a_DeviceItem means the refusal comes from the DTM parameter a_Parameter instead
        ' of a device item.
        If a_DeviceItem <> "" Then m_Device.Value(a_DeviceItem) = "1"
        ' a WHG device would ask its question after each refusal
        m_Device.Value("DEVICE_ID") = "RLT-45D00WHG-4711"
        Using frame As CFrame = CDtmStartTests.StartOnline(m_Device), driver As New CUserDriver()
            If a_Parameter <> "" Then frame.Dtm.Parameter(a_Parameter).Value = "1"
            ' The parameter is marked Modified so WriteToDevice tries to send it. The device keeps
            ' its starting value of 12.5.
            frame.Dtm.Parameter("TANK_HEIGHT").Value = "3"
            frame.Dtm.Parameter("TANK_HEIGHT").ParameterFlags = TParameterFlags.Modified
            frame.Dtm.WriteToDevice()
            CUserDriver.PumpUntil(Function() driver.Messages.Count > 0)
            CUserDriver.Pump(200)
            ' Assert.Single makes sure exactly one message appears, with no WHG question after the
            ' refusal. ToLower makes the text match ignore case.
            Assert.Contains(a_Message, Assert.Single(driver.Messages).ToLower())
            Assert.Equal("12.5", m_Device.Value("TANK_HEIGHT"))
        End Using
    End Sub

    <Fact>
    Public Sub TreeItemsFollowTheAccessRules()
        ' Mode 0 disables Conversion and LocalOperator but not Dielectric. Disabled nodes are
        ' drawn in GrayText.
        m_Device.Value("APPLICATION_MODE") = "0"
        Using frame As CFrame = CDtmStartTests.StartOnline(m_Device)
            Assert.Equal(SystemColors.GrayText, TreeNode(frame, "Conversion").ForeColor)
            Assert.NotEqual(SystemColors.GrayText, TreeNode(frame, "Dielectric").ForeColor)
            Assert.Equal(SystemColors.GrayText, TreeNode(frame, "LocalOperator").ForeColor)
            ' a node under a disabled node is disabled too, and does not open
            Assert.Equal(SystemColors.GrayText, TreeNode(frame, "Thresholds").ForeColor)
            Assert.Equal(SystemColors.GrayText, TreeNode(frame, "ConversionSetup").ForeColor)
            frame.Dtm.OpenFunction("Thresholds")
            ' OpenFunction on a disabled node opens no panel, so OpenPanel stays Nothing.
            Assert.Null(frame.Dtm.OpenPanel)
        End Using
        ' a WHG device: product configuration, conversion and user alarms off, local operator on
        m_Device.Value("APPLICATION_MODE") = "1"
        m_Device.Value("DEVICE_ID") = "RLT-45D00WHG-4711"
        Using frame As CFrame = CDtmStartTests.StartOnline(m_Device)
            Assert.Equal(SystemColors.GrayText, TreeNode(frame, "Conversion").ForeColor)
            Assert.NotEqual(SystemColors.GrayText, TreeNode(frame, "LocalOperator").ForeColor)
            ' The flags must be exactly TIF_ENABLED with the ReadOnly bit, which is cast from
            ' FTreeItemFlags into TTreeItemFlags.
            Assert.Equal(TTreeItemFlags.TIF_ENABLED Or CType(FTreeItemFlags.ReadOnly, TTreeItemFlags), frame.Dtm.Parameter("TI_CONFIGURATION").TreeItemFlags)
            ' a panel under a read-only node opens locked
            CUserDriver.Open(frame, "InstallationSetup")
            ' A panel opened under the read-only configuration node is locked.
            Assert.True(frame.Dtm.OpenPanel.Locked)
        End Using
    End Sub

    <Fact>
    Public Sub RangesDefaultsAndOptionLists()
        Using frame As CFrame = CDtmStartTests.StartOnline(m_Device)
            ' Ranges come as "min..max" text. The default is the lower bound of 0.3.
            Assert.Equal("0.3..12.5", frame.Dtm.Parameter("BLOCK_DISTANCE").Range)
            Assert.Equal("0.3", frame.Dtm.Parameter("BLOCK_DISTANCE").DefaultValue)
            Assert.Equal("1..5", frame.Dtm.Parameter("OUTPUT_FUNCTION").Range)
            ' below the antenna extension the block distance is set to it, with a warning
            Using driver As New CUserDriver()
                frame.Dtm.Parameter("BLOCK_DISTANCE").Value = "0.05"
                ' Through the Change calls, 0.05 is raised to 0.1 with a single warning message.
                frame.Dtm.RunCalls("Change", "BLOCK_DISTANCE")
                Assert.Equal(0.1, frame.Dtm.Parameter("BLOCK_DISTANCE").DoubleValue)
                Assert.Contains("antenna extension", driver.Messages.Single())
            End Using
        End Using
        m_Device.Value("DEVICE_ID") = "RLT-45D00WHG-4711"
        Using frame As CFrame = CDtmStartTests.StartOnline(m_Device)
            ' With the WHG id, the range becomes a comma-separated list of allowed values instead
            ' of "1..5".
            Assert.Equal("1,2", frame.Dtm.Parameter("OUTPUT_FUNCTION").Range)
        End Using
    End Sub

    <Fact>
    Public Sub UnitSynchronisationAndUtilities()
        ' Unit code "44" makes the lengths read as "ft", so the device's tank height of 41 is in
        ' feet.
        m_Device.Value("LENGTH_UNIT") = "44"
        m_Device.Value("TANK_HEIGHT") = "41"
        Using frame As CFrame = CDtmStartTests.StartOnline(m_Device)
            ' The operating time is shown as days, hours, minutes and seconds, each followed by
            ' two spaces.
            Assert.Equal("1D  1H  1'  1'' ", frame.Dtm.Parameter("OPERATING_TIME_TEXT").Value)
            Assert.Equal("7", frame.Dtm.Parameter("NAMUR_STATUS").Value)
            ' the window shows them beside the device's identification
            Dim lines As Control = frame.DtmGUI.IdentificationArea.Controls(0).Controls(0).Controls(0)
            Assert.Equal("HART, NAMUR status 7", lines.Controls(1).Controls(0).Text)
            Assert.Equal("Operating time 1D  1H  1'  1'' ", lines.Controls(0).Controls(0).Text)
            ' the device's lengths are in feet, and a change converts from feet
            Assert.Equal("ft", frame.Dtm.Parameter("TANK_HEIGHT").Unit)
            ' The metre limits are divided by 0.3048. For example, 0.2 / 0.3048 = 0.656167979003
            ' and 40 / 0.3048 = 131.233595801.
            Assert.Equal("0.656167979003..131.233595801", frame.Dtm.Parameter("TANK_HEIGHT").Range)
            Assert.Equal(New String() {"ft", "ft"}, New String() {frame.Dtm.Parameter("SCALE_MAX").Unit, frame.Dtm.Parameter("THRESHOLD_1").Unit})
            ' The defaults of 0.3 and 10 are converted the same way and compared to 9 decimals.
            Assert.Equal(0.3 / 0.3048, Double.Parse(frame.Dtm.Parameter("BLOCK_DISTANCE").DefaultValue, Globalization.CultureInfo.InvariantCulture), 9)
            Assert.Equal(10 / 0.3048, Double.Parse(frame.Dtm.Parameter("TANK_HEIGHT").DefaultValue, Globalization.CultureInfo.InvariantCulture), 9)
            frame.Dtm.Parameter("LENGTH_UNIT").Value = "49"
            frame.Dtm.RunCalls("Change", "LENGTH_UNIT")
            ' After the unit change, 41 ft becomes 41 × 0.3048 × 1000 = 12496.8.
            Assert.Equal(12496.8, frame.Dtm.Parameter("TANK_HEIGHT").DoubleValue, 3)
        End Using
    End Sub

End Class
