Imports System.Reflection
Imports HartDevice
Imports Frame

''' <summary>Current output simulation and calibration, driven as a user would.</summary>
Public Class CCurrentOutputTests

    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so each test gets its own simulated
    ''' device; it is handed to StartOnline or StartFrame and later read back through Value and
    ''' Status to see what the panels wrote.
    ''' </summary>
    Private m_Device As New CHartDevice()

    ''' <summary>
    ''' True while the device's status has the STATUS_CURRENT_FIXED bit set, which the tests take as
    ''' the loop current being held by a simulation or calibration mode; the And masks out every
    ''' other status bit.
    ''' </summary>
    Private Function Fixed() As Boolean
        Return (m_Device.Status And CHartDevice.STATUS_CURRENT_FIXED) <> 0
    End Function

    ''' <summary>
    ''' Simulation on a falling range, the fixed state, the close question answered No and then Yes,
    ''' the stop-after warning, and the disabled panel offline.
    ''' </summary>
    <Fact>
    Public Sub CurrentSimulationFixesTheCurrentAndLeavesIt()
        ' output function distance: its range falls, 10 m at 4 mA and 0 m at 20 mA
        m_Device.Value("OUTPUT_FUNCTION") = "2"
        Using frame As CFrame = CDtmStartTests.StartOnline(m_Device), driver As New CUserDriver()
            CUserDriver.Grant(frame, "SERVICE_UNLOCKED")
            Dim panel As Control = CUserDriver.Open(frame, "CurrentSimulation")
            Dim slider As TrackBar = CUserDriver.Find(Of TrackBar)(panel, "TrackBar1")
            Dim current As TextBox = CUserDriver.Find(Of TextBox)(panel, "tbxCurrentVal")
            Dim process As TextBox = CUserDriver.Find(Of TextBox)(panel, "tbxProcessVal")
            ' Integer division picks the middle of the slider; midway on 4..20 mA is 12 mA, which
            ' on the falling range gives 10 − 10·(12 − 4)/16 = 5 m. Setting Value from code does
            ' not raise the TrackBar's Scroll event, so it is raised by hand as a drag would.
            slider.Value = (slider.Minimum + slider.Maximum) \ 2
            CUserDriver.Raise(slider, "Scroll", EventArgs.Empty)
            Assert.Equal("12.000", current.Text)
            Assert.Equal("5.000", CUserDriver.Find(Of TextBox)(panel, "tbxProcessVal").Text)
            ' Typing a distance works the other way: 2.5 m gives 4 + 16·(10 − 2.5)/10 = 16 mA, and
            ' a value in range keeps black text.
            process.Focus()
            process.Text = "2.5"
            Assert.Equal("16.000", current.Text)
            Assert.Equal(Color.Black, process.ForeColor)
            ' typed: a current outside 4..20 mA turns red and changes nothing else
            current.Focus()
            current.Text = "25"
            Assert.Equal(Color.Red, current.ForeColor)
            ' 16 mA typed back gives 10 − 10·(16 − 4)/16 = 2.5 m, so the process value follows the
            ' current once it is in range again.
            current.Text = "16"
            Assert.Equal("2.500", CUserDriver.Find(Of TextBox)(panel, "tbxProcessVal").Text)
            ' The write to the device is asynchronous; PumpUntil processes window messages until
            ' the state panel appears, and only then are the device's status and current checked.
            CUserDriver.Find(Of Button)(panel, "btnStart").PerformClick()
            CUserDriver.PumpUntil(Function() CUserDriver.Find(Of Panel)(panel, "pnl_CurrentState").Visible)
            Assert.True(Fixed())
            Assert.Equal("16", m_Device.Value("LOOP_CURRENT"))
            Assert.Equal("16.000  mA", CUserDriver.Find(Of Label)(panel, "lbl_FixedValue").Text)
            Assert.NotEqual("22:37", CUserDriver.Find(Of Label)(panel, "lbl_TimeStampValue").Text)
            ' closing while fixed asks; No keeps the panel
            driver.Answer(DialogResult.No)
            ' Answer gives the reply for the next message box the driver catches, so the close
            ' question gets No and ClosePanel reports False with the panel still open.
            Assert.False(frame.Dtm.ClosePanel())
            Assert.Contains("still fixed", driver.Messages.Last())
            ' stop after 00:00 warns of 24 hours
            CUserDriver.Find(Of DateTimePicker)(panel, "DateTimePicker1").Value = Date.Today
            CUserDriver.Find(Of CheckBox)(panel, "cbx_StopAfter").Checked = True
            CUserDriver.PumpUntil(Function() driver.Messages.Count = 2)
            Assert.Contains("24 hours", driver.Messages(1))
            ' Stopping is asynchronous too: the wait ends only when the state panel is hidden and
            ' Start is enabled again, after which the device no longer holds 16 mA but reports 12.
            CUserDriver.Find(Of Button)(panel, "btnStop").PerformClick()
            CUserDriver.PumpUntil(Function() Not CUserDriver.Find(Of Panel)(panel, "pnl_CurrentState").Visible AndAlso CUserDriver.Find(Of Button)(panel, "btnStart").Enabled)
            Assert.False(Fixed())
            Assert.Equal("12", m_Device.Value("LOOP_CURRENT"))
            ' fixed again, closing with Yes releases the current
            CUserDriver.Find(Of Button)(panel, "btnStart").PerformClick()
            CUserDriver.PumpUntil(Function() CUserDriver.Find(Of Panel)(panel, "pnl_CurrentState").Visible)
            ' With the current fixed again, Yes to the close question closes the panel and the
            ' device's fixed bit is cleared on the way out.
            driver.Answer(DialogResult.Yes)
            Assert.True(frame.Dtm.ClosePanel())
            Assert.False(Fixed())
        End Using
        ' offline: the device is not connected, the panel is disabled and closes
        Using frame As CFrame = CDtmStartTests.StartFrame(), driver As New CUserDriver()
            CUserDriver.Grant(frame, "SERVICE_UNLOCKED")
            Dim panel As Control = CUserDriver.Open(frame, "CurrentSimulation")
            ' Single fails on no message and on several, so opening the panel offline shows
            ' exactly one; the panel is disabled yet still closes.
            Assert.Equal("The device is not connected.", driver.Messages.Single())
            Assert.False(panel.Enabled)
            Assert.True(frame.Dtm.ClosePanel())
        End Using
    End Sub

    ''' <summary>
    ''' The HART simulation from 4 mA: the slider's question answered No and Yes, the error current,
    ''' stopping, and a refusal by the write-protected device.
    ''' </summary>
    <Fact>
    Public Sub HartCurrentSimulationWithErrorCurrentAndRefusal()
        Using frame As CFrame = CDtmStartTests.StartOnline(m_Device), driver As New CUserDriver()
            CUserDriver.Grant(frame, "SERVICE_UNLOCKED")
            Dim panel As Control = CUserDriver.Open(frame, "HartCurrentSimulation")
            Dim start As Button = CUserDriver.Find(Of Button)(panel, "btn_StartStopSimulation")
            Dim slider As TrackBar = CUserDriver.Find(Of TrackBar)(panel, "tbr_CurrentValue")
            Dim errorCurrent As CheckBox = CUserDriver.Find(Of CheckBox)(panel, "cbx_SimulateErrorCurrent")
            ' Starting fixes the current at 4 mA; lbl_State reading active is what the wait looks
            ' for before the device is checked.
            start.PerformClick()
            CUserDriver.PumpUntil(Function() CUserDriver.Find(Of Label)(panel, "lbl_State").Text = "active")
            Assert.True(Fixed())
            Assert.Equal("4", m_Device.Value("LOOP_CURRENT"))
            ' moving the slider asks; No puts it back, Yes sets the value
            slider.Value = 120
            driver.Answer(DialogResult.No)
            CUserDriver.Raise(slider, "MouseUp", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
            Assert.Equal(40, slider.Value)
            slider.Value = 120
            driver.Answer(DialogResult.Yes)
            CUserDriver.Raise(slider, "MouseUp", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
            CUserDriver.PumpUntil(Function() m_Device.Value("LOOP_CURRENT") = "12")
            ' Checking the error current drives the device to 3.6 mA and disables the slider while
            ' it is on.
            errorCurrent.Checked = True
            CUserDriver.PumpUntil(Function() m_Device.Value("LOOP_CURRENT") = "3.6")
            Assert.False(slider.Enabled)
            start.PerformClick()
            CUserDriver.PumpUntil(Function() start.Text = "Start simulation" AndAlso start.Enabled)
            Assert.False(Fixed())
            Assert.Equal(2, driver.Messages.Count)
            ' the device refuses: the panel's one message, and back to not running
            m_Device.Value("WRITE_PROTECTION") = "1"
            start.PerformClick()
            CUserDriver.PumpUntil(Function() driver.Messages.Contains("Unable to enter the simulation mode.") AndAlso start.Enabled)
            ' The extra 200 ms pump gives any late message time to show, so the count of three
            ' proves the refusal was told once.
            CUserDriver.Pump(200)
            Assert.Equal(3, driver.Messages.Count)
            Assert.Equal("inactive", CUserDriver.Find(Of Label)(panel, "lbl_State").Text)
            Assert.True(frame.Dtm.ClosePanel())
        End Using
    End Sub

    ''' <summary>
    ''' Calibration at the 4 mA point: a value not accepted, a value the device refuses, a stored
    ''' value, and leaving the mode by button and by closing.
    ''' </summary>
    <Fact>
    Public Sub CalibrationPointStoresAValidMeasuredValue()
        Using frame As CFrame = CDtmStartTests.StartOnline(m_Device), driver As New CUserDriver()
            CUserDriver.Grant(frame, "TI_SERVICE_LEVEL")
            Dim panel As Control = CUserDriver.Open(frame, "CalibrationPoint4")
            ' Entering calibration mode is asynchronous; the wait ends once Store is enabled, and
            ' by then the device holds the current at 4 mA.
            CUserDriver.Find(Of Button)(panel, "btnSetCalMode").PerformClick()
            CUserDriver.PumpUntil(Function() CUserDriver.Find(Of Button)(panel, "btnStoreValue").Enabled)
            Assert.True(Fixed())
            Assert.Equal("4", m_Device.Value("LOOP_CURRENT"))
            Dim measured As TextBox = CUserDriver.Find(Of TextBox)(panel, "TextBox1")
            Assert.True(measured.Visible)
            ' 9 mA is not accepted as the measured low value and gives exactly one message.
            measured.Text = "9"
            CUserDriver.Find(Of Button)(panel, "btnStoreValue").PerformClick()
            CUserDriver.PumpUntil(Function() driver.Messages.Count = 1)
            Assert.Equal("The parameter is invalid.", driver.Messages(0))
            ' write-protected, not yet known to the DTM: the device refuses the value
            m_Device.Value("WRITE_PROTECTION") = "1"
            ' CAL_MEASURED_LOW staying at 4 shows that 4.2 never got stored, while the panel told
            ' of the failure.
            measured.Text = "4.2"
            CUserDriver.Find(Of Button)(panel, "btnStoreValue").PerformClick()
            CUserDriver.PumpUntil(Function() driver.Messages.Count = 2)
            Assert.Equal("Saving the calibration value failed.", driver.Messages(1))
            Assert.Equal("4", m_Device.Value("CAL_MEASURED_LOW"))
            m_Device.Value("WRITE_PROTECTION") = "0"
            measured.Text = "4.02"
            CUserDriver.Find(Of Button)(panel, "btnStoreValue").PerformClick()
            ' Two waits: first the stored value reaching the device, then Exit becoming enabled
            ' before it is clicked.
            CUserDriver.PumpUntil(Function() m_Device.Value("CAL_MEASURED_LOW") = "4.02")
            CUserDriver.PumpUntil(Function() CUserDriver.Find(Of Button)(panel, "btnExitCal").Enabled)
            CUserDriver.Find(Of Button)(panel, "btnExitCal").PerformClick()
            CUserDriver.PumpUntil(Function() driver.Messages.Count = 3)
            Assert.Equal("The calibration mode is off.", driver.Messages(2))
            Assert.False(Fixed())
            ' in calibration mode again, closing with Yes leaves it
            CUserDriver.Find(Of Button)(panel, "btnSetCalMode").PerformClick()
            CUserDriver.PumpUntil(Function() Fixed() AndAlso CUserDriver.Find(Of Button)(panel, "btnStoreValue").Enabled)
            ' Yes to the close question ends calibration mode: the fixed bit is cleared once
            ' ClosePanel returns.
            driver.Answer(DialogResult.Yes)
            Assert.True(frame.Dtm.ClosePanel())
            Assert.False(Fixed())
        End Using
    End Sub

    ''' <summary>
    ''' The two-point wizard: refusal while write-protected, input checks, the DTM's own protection
    ''' check, then both points, with the device moving from 4 to 20 mA.
    ''' </summary>
    <Fact>
    Public Sub CurrentCalibrationWizardTakesBothPoints()
        Using frame As CFrame = CDtmStartTests.StartOnline(m_Device), driver As New CUserDriver()
            CUserDriver.Grant(frame, "TI_SERVICE_LEVEL")
            Dim panel As Control = CUserDriver.Open(frame, "CurrentCalibration")
            Dim nextButton As Button = CUserDriver.WizardButton(panel, "Next")
            Dim entry As TextBox = CUserDriver.Find(Of TextBox)(panel, "TextBox1")
            ' write-protected: the device's refusal is told, and the step bar stays on the first step
            m_Device.Value("WRITE_PROTECTION") = "1"
            nextButton.PerformClick()
            CUserDriver.PumpUntil(Function() driver.Messages.Count = 1 AndAlso panel.Enabled)
            Assert.EndsWith("In write protect mode", driver.Messages(0))
            ' State is the wizard's step; 0 means it did not advance past the first step.
            Assert.Equal(0, CType(panel, JALDETO.GUI.CJaldetoAuxGUIMethod).State)
            m_Device.Value("WRITE_PROTECTION") = "0"
            driver.Messages.Clear()
            nextButton.PerformClick()
            CUserDriver.PumpUntil(Function() entry.Visible AndAlso panel.Enabled)
            Assert.Equal("4", m_Device.Value("LOOP_CURRENT"))
            ' abc and 9 are both refused and the wizard stays at step 1; the second message ends
            ' with the allowed range 4..8.
            entry.Text = "abc"
            nextButton.PerformClick()
            entry.Text = "9"
            nextButton.PerformClick()
            CUserDriver.PumpUntil(Function() driver.Messages.Count = 2)
            Assert.Equal("The input is not a valid number.", driver.Messages(0))
            Assert.EndsWith("4..8", driver.Messages(1))
            Assert.Equal(1, CType(panel, JALDETO.GUI.CJaldetoAuxGUIMethod).State)
            ' write-protected, once read by the DTM: the value is refused and told once, by the check
            m_Device.Value("WRITE_PROTECTION") = "1"
            ' ReadFromDevice makes the DTM learn the protection; waiting for GLOBAL_READWRITE to
            ' read 1 makes sure the check below sees it.
            frame.Dtm.ReadFromDevice()
            CUserDriver.PumpUntil(Function() frame.Dtm.Parameter("GLOBAL_READWRITE").Value = "1")
            entry.Text = "4.48"
            nextButton.PerformClick()
            ' The extra 200 ms pump gives a late message time to show before the count is taken.
            CUserDriver.PumpUntil(Function() driver.Messages.Count >= 3 AndAlso panel.Enabled)
            CUserDriver.Pump(200)
            Assert.Equal(3, driver.Messages.Count)
            Assert.Equal("The device is write protected.", driver.Messages(2))
            m_Device.Value("WRITE_PROTECTION") = "0"
            frame.Dtm.ReadFromDevice()
            CUserDriver.PumpUntil(Function() frame.Dtm.Parameter("GLOBAL_READWRITE").Value = "0")
            entry.Text = "4.1"
            nextButton.PerformClick()
            ' Storing 4.1 as the low point moves the device on to 20 mA for the high point; the
            ' panel enabled again means the step has finished.
            CUserDriver.PumpUntil(Function() m_Device.Value("LOOP_CURRENT") = "20" AndAlso panel.Enabled)
            Assert.Equal(4.1, Double.Parse(m_Device.Value("CAL_MEASURED_LOW"), Globalization.CultureInfo.InvariantCulture), 5)
            entry.Text = "19.9"
            nextButton.PerformClick()
            ' Storing 19.9 ends the wizard: the current is released and the high value is stored.
            CUserDriver.PumpUntil(Function() Not Fixed() AndAlso panel.Enabled)
            Assert.Equal(19.9, Double.Parse(m_Device.Value("CAL_MEASURED_HIGH"), Globalization.CultureInfo.InvariantCulture), 5)
            Assert.True(frame.Dtm.ClosePanel())
        End Using
        ' offline: the device is not connected
        Using frame As CFrame = CDtmStartTests.StartFrame(m_Device), driver As New CUserDriver()
            ' A device is passed here but the frame is set offline at once; Next then reports no
            ' connection and the entry box never shows.
            frame.SetOnline(False)
            CUserDriver.Grant(frame, "TI_SERVICE_LEVEL")
            Dim panel As Control = CUserDriver.Open(frame, "CurrentCalibration")
            CUserDriver.WizardButton(panel, "Next").PerformClick()
            CUserDriver.PumpUntil(Function() driver.Messages.Count = 1)
            Assert.Equal("The device is not connected.", driver.Messages(0))
            Assert.False(CUserDriver.Find(Of TextBox)(panel, "TextBox1").Visible)
        End Using
    End Sub

    ''' <summary>
    ''' Where the chart of the HART simulation puts its line and marker as the current moves, with
    ''' and without the error current.
    ''' </summary>
    <Fact>
    Public Sub HartCurrentSimulationChartFollowsTheSimulatedCurrent()
        Using frame As CFrame = CDtmStartTests.StartOnline(m_Device), driver As New CUserDriver()
            CUserDriver.Grant(frame, "SERVICE_UNLOCKED")
            Dim panel As Control = CUserDriver.Open(frame, "HartCurrentSimulation")
            ' series 1 is the error-current line, series 2 the marker of the present current (x in % of 4..20 mA)
            Dim series As C1.Win.C1Chart.ChartDataSeriesCollection = CUserDriver.Find(Of C1.Win.C1Chart.C1Chart)(panel, "Chart1").ChartGroups(0).ChartData.SeriesList
            Dim loopCurrent As Func(Of Double) = Function() Double.Parse(m_Device.Value("LOOP_CURRENT"), Globalization.CultureInfo.InvariantCulture)
            Dim start As Button = CUserDriver.Find(Of Button)(panel, "btn_StartStopSimulation")
            start.PerformClick()
            CUserDriver.PumpUntil(Function() Fixed() AndAlso start.Enabled)
            ' At 4 mA the marker sits at x = 0 %, with y the device's current read back.
            Assert.Equal(New Double() {0, loopCurrent()}, New Double() {series(2).X(0), series(2).Y(0)})
            Dim slider As TrackBar = CUserDriver.Find(Of TrackBar)(panel, "tbr_CurrentValue")
            ' 160 tenths is 16 mA, which is (16 − 4)/16·100 = 75 % of the range; Scroll then
            ' MouseUp are raised as a drag and release would, with Yes queued for the question.
            slider.Value = 160
            CUserDriver.Raise(slider, "Scroll", EventArgs.Empty)
            driver.Answer(DialogResult.Yes)
            CUserDriver.Raise(slider, "MouseUp", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
            CUserDriver.PumpUntil(Function() loopCurrent() = 16)
            Assert.Equal(New Double() {75, 16}, New Double() {series(2).X(0), series(2).Y(0)})
            ' The error-current line has a negative y while no error current is simulated.
            Assert.True(series(1).Y(0) < 0)
            ' the error current: the line shows it and the marker goes
            CUserDriver.Find(Of CheckBox)(panel, "cbx_SimulateErrorCurrent").Checked = True
            CUserDriver.PumpUntil(Function() loopCurrent() = 3.6)
            Assert.Equal(New Double() {3.6, 3.6}, New Double() {series(1).Y(0), series(1).Y(1)})
            ' The roles swap: both points of the line sit at 3.6 and the marker's y is negative,
            ' until the check is cleared and both go back.
            Assert.True(series(2).Y(0) < 0)
            CUserDriver.Find(Of CheckBox)(panel, "cbx_SimulateErrorCurrent").Checked = False
            CUserDriver.PumpUntil(Function() loopCurrent() = 16)
            Assert.Equal(16.0, series(2).Y(0))
            Assert.True(series(1).Y(0) < 0)
            start.PerformClick()
            CUserDriver.PumpUntil(Function() Not Fixed() AndAlso start.Enabled)
            Assert.True(frame.Dtm.ClosePanel())
        End Using
    End Sub

End Class
