Imports MIDETRA.DTM.PrivateFunctions
Imports HartDevice
Imports Frame

''' <summary>The data model's module functions at their moments: write checks, tree rules, ranges and value changes, utilities.</summary>
Public Class CModuleFunctionTests

    ''' <summary>
    ''' Each test gets a fresh simulated device, because xUnit makes a new instance of the class for
    ''' each test. Tests set its values before the frame starts or before a read, so that the data
    ''' model picks them up.
    ''' </summary>
    Private m_Device As New CHartDevice()

    ''' <summary>Sets a parameter as a panel would have changed it, and writes the changes to the device.</summary>
    Private Shared Sub Write(ByVal a_Frame As CFrame, ByVal a_Id As String, ByVal a_Value As String)
        ' The Modified flag is assigned rather than Or-ed in, so any other flags the parameter had
        ' are dropped before WriteToDevice runs.
        a_Frame.Dtm.Parameter(a_Id).Value = a_Value
        a_Frame.Dtm.Parameter(a_Id).ParameterFlags = TParameterFlags.Modified
        a_Frame.Dtm.WriteToDevice()
    End Sub

    Private Shared Sub Change(ByVal a_Frame As CFrame, ByVal a_Id As String, ByVal a_Value As String)
        ' Sets the value and then runs the data model's Change calls for that parameter. Nothing
        ' is flagged or written to the device, so the effects show in the data model alone.
        a_Frame.Dtm.Parameter(a_Id).Value = a_Value
        a_Frame.Dtm.RunCalls("Change", a_Id)
    End Sub

    <Fact>
    Public Sub ResetIsAskedForAndAsksForACompleteReadAndLogInLiftsTheWriteProtection()
        Using frame As CFrame = CDtmStartTests.StartOnline(m_Device), driver As New CUserDriver()
            ' TAG is changed first, so its return to "TANK-7" shows that the reset really ran on
            ' the device.
            m_Device.Value("TAG") = "CHANGED"
            Write(frame, "DEVICE_RESET", "1")
            ' The device functions ask and report through message boxes, which the driver records.
            ' The wait covers four messages, and only the first three are checked.
            CUserDriver.PumpUntil(Function() driver.Messages.Count >= 4)
            Assert.Equal("Reset the device to its factory settings?", driver.Messages(0))
            Assert.Equal("Are you sure?", driver.Messages(1))
            Assert.Equal("The device was reset. Please read the complete device.", driver.Messages(2))
            Assert.Equal("TANK-7", m_Device.Value("TAG"))
            ' the log-in writes past the write protection and the parameter tree's protection while it is open
            Dim tree As CFunctionArgument = frame.Dtm.Parameter("TI_PARAMETERS")
            ' The write-protected flag is set on the tree by hand so the log-in has something to
            ' lift. Opening LogInOut sets WP_EXCEPTIONS to "1" and leaves only TIF_ENABLED.
            ' Closing its panel puts back "0" and exactly the flags set here.
            Dim protectedTree As TTreeItemFlags = TTreeItemFlags.TIF_ENABLED Or TTreeItemFlags.Param_flags_write_protected
            tree.TreeItemFlags = protectedTree
            frame.Dtm.OpenFunction("LogInOut")
            Assert.Equal("1", frame.Dtm.Parameter("WP_EXCEPTIONS").Value)
            Assert.Equal(TTreeItemFlags.TIF_ENABLED, tree.TreeItemFlags)
            ' ClosePanel returns True once the open function lets its panel close.
            Assert.True(frame.Dtm.ClosePanel())
            Assert.Equal("0", frame.Dtm.Parameter("WP_EXCEPTIONS").Value)
            Assert.Equal(protectedTree, tree.TreeItemFlags)
        End Using
    End Sub

    <Fact>
    Public Sub InterfacePipeAndProductDielectricItemsFollowTheDevice()
        ' All three switches are off at start, so both tree items start disabled and the
        ' dielectric node starts grey.
        m_Device.Value("LOCAL_INTERFACE") = "0"
        m_Device.Value("APPLICATION_MODE") = "0"
        m_Device.Value("DIELECTRIC_CALCULATED") = "0"
        Using frame As CFrame = CDtmStartTests.StartOnline(m_Device)
            ' An item counts as enabled when the TIF_ENABLED bit is set in its tree flags,
            ' whatever other bits it carries.
            Dim enabled As Func(Of String, Boolean) = Function(id) (frame.Dtm.Parameter(id).TreeItemFlags And TTreeItemFlags.TIF_ENABLED) <> 0
            ' A node counts as shown when its text is not grey. Find searches the whole tree and
            ' the first match is taken, so the node must exist.
            Dim shown As Func(Of String, Boolean) = Function(id) frame.DtmGUI.NavigationArea.TreeView.Nodes.Find(id, True)(0).ForeColor <> SystemColors.GrayText
            Assert.False(enabled("TI_LOCAL_SERVICE"))
            Assert.False(enabled("TI_PRODUCT_CONFIG"))
            Assert.False(shown("DielectricDisplay"))
            m_Device.Value("LOCAL_INTERFACE") = "1"
            m_Device.Value("APPLICATION_MODE") = "2"
            m_Device.Value("DIELECTRIC_CALCULATED") = "1"
            ' The read completes while the test pumps messages, so the enabled checks come only
            ' after the dielectric node has lost its grey.
            frame.Dtm.ReadFromDevice()
            CUserDriver.PumpUntil(Function() shown("DielectricDisplay"))
            Assert.True(enabled("TI_LOCAL_SERVICE"))
            Assert.True(enabled("TI_PRODUCT_CONFIG"))
        End Using
    End Sub

    <Fact>
    Public Sub AntennaAndFrequencyRangesSpectrumTypeAndTableSize()
        Using frame As CFrame = CDtmStartTests.StartOnline(m_Device)
            ' Ranges are read as text in the form "low..high".
            Assert.Equal("0..0.5", frame.Dtm.Parameter("ANTENNA_EXTENSION").Range)
            Assert.Equal("8.525..9.9", frame.Dtm.Parameter("FREQUENCY_MIN").Range)
            Assert.Equal("9.1..10.475", frame.Dtm.Parameter("FREQUENCY_MAX").Range)
            ' With base 1 the spectrum type is 1, and adding option 2 makes it 3.
            Change(frame, "SPECTRUM_TYPE_BASE", "1")
            Assert.Equal("1", frame.Dtm.Parameter("SPECTRUM_TYPE").Value)
            Change(frame, "SPECTRUM_TYPE_OPTION", "2")
            Assert.Equal("3", frame.Dtm.Parameter("SPECTRUM_TYPE").Value)
            ' a conversion table is written with two points at least
            frame.Dtm.Parameter("CONV_TABLE_SIZE").Value = "1"
            ' RunCalls reports whether the write may go on: a table size of 1 is refused and a
            ' size of 3 is allowed.
            Assert.False(frame.Dtm.RunCalls("BeforeWrite", "CONV_TABLE_SIZE"))
            frame.Dtm.Parameter("CONV_TABLE_SIZE").Value = "3"
            Assert.True(frame.Dtm.RunCalls("BeforeWrite", "CONV_TABLE_SIZE"))
        End Using
    End Sub

    <Fact>
    Public Sub ConfirmationConnectionCheckAndUnitConversions()
        Using frame As CFrame = CDtmStartTests.StartOnline(m_Device), driver As New CUserDriver()
            ' "No" to the second question: no reset
            m_Device.Value("TAG") = "CHANGED"
            ' Answers are queued in the order the questions come: Yes to the first and No to the
            ' second.
            driver.Answer(DialogResult.Yes)
            driver.Answer(DialogResult.No)
            Write(frame, "DEVICE_RESET", "1")
            CUserDriver.PumpUntil(Function() driver.Messages.Count >= 2)
            ' The extra pump gives a reset that might still run time to reach the device. That way
            ' the unchanged TAG proves there was no reset, not merely a late one.
            CUserDriver.Pump(200)
            Assert.Equal("Are you sure?", driver.Messages(1))
            Assert.Equal("CHANGED", m_Device.Value("TAG"))
            ' offline the empty spectrum setup says why it does not open
            frame.SetOnline(False)
            driver.Messages.Clear()
            ' Rights are granted after going offline, so the missing connection is the only thing
            ' left to stop the function. The exact one-element array shows that no other message
            ' came.
            CUserDriver.Grant(frame, "SERVICE_UNLOCKED")
            CUserDriver.Grant(frame, "TI_SERVICE_LEVEL")
            frame.Dtm.OpenFunction("EmptySpectrumSetup")
            Assert.Equal(New String() {"The device is not connected."}, driver.Messages.ToArray())
            Assert.Null(frame.Dtm.OpenPanel)
            ' the length unit of an import leaves its tank height and block distance as they came, and converts the rest
            frame.Dtm.OpenFunction("ExportImport")
            ' Inside the import, a new length unit converts every length except tank height and
            ' block distance. Those two stay at 12.5 and 0.5, while the others are asserted in the
            ' new unit and compared to six decimals.
            Change(frame, "LENGTH_UNIT", "49")
            Assert.Equal(12.5, frame.Dtm.Parameter("TANK_HEIGHT").DoubleValue)
            Assert.Equal(0.5, frame.Dtm.Parameter("BLOCK_DISTANCE").DoubleValue)
            Assert.Equal(100, frame.Dtm.Parameter("ANTENNA_EXTENSION").DoubleValue, 6)
            Assert.Equal(12500, frame.Dtm.Parameter("SCALE_MAX").DoubleValue, 6)
            Assert.Equal(8000, frame.Dtm.Parameter("THRESHOLD_2").DoubleValue, 6)
            Assert.Equal("0", frame.Dtm.Parameter("UNIT_EXCLUSION").Value)
            ' the conversion unit converts the table and the volume scale, whatever the output function
            frame.Dtm.Parameter("CONV_VOLUME_1").Value = "2"
            ' A change of conversion unit scales the table entry from 2 to 2000, a factor of 1000,
            ' and scales the volume scale with it.
            Change(frame, "CONV_VOLUME_UNIT", "41")
            Assert.Equal(2000, frame.Dtm.Parameter("CONV_VOLUME_1").DoubleValue, 6)
            Assert.Equal(100000, frame.Dtm.Parameter("SCALE_MAX_VOL").DoubleValue, 6)
            ' a read while the import is open converts every length, and leaves the import's exclusions
            Assert.True(frame.Dtm.ClosePanel())
            frame.Dtm.OpenFunction("ExportImport")
            m_Device.Value("LENGTH_UNIT") = "44"
            ' The frame has been offline since the spectrum check, so it is set back online for
            ' the read to reach the device.
            frame.SetOnline(True)
            frame.Dtm.ReadFromDevice()
            ' The read has finished once BD_MIN carries the unit "ft". Its value is then 0.3
            ' divided by 0.3048, checked to nine decimals.
            CUserDriver.PumpUntil(Function() frame.Dtm.Parameter("BD_MIN").Unit = "ft")
            Assert.Equal(0.3 / 0.3048, frame.Dtm.Parameter("BD_MIN").DoubleValue, 9)
            Assert.Equal("3", frame.Dtm.Parameter("UNIT_EXCLUSION").Value)
        End Using
    End Sub

End Class
