Imports HartDevice
Imports Frame

''' <summary>The HART block transfer, the empty spectrum upload/download and its setup, on the simulated device.</summary>
Public Class CEmptySpectrumTests

    ''' <summary>
    ''' Each test gets its own simulated device through this instance field, because xUnit creates a
    ''' new class instance for every test. Values, the connection state and stored spectra changed
    ''' by one test therefore never reach another.
    ''' </summary>
    Private m_Device As New CHartDevice()

    ''' <summary>
    ''' The panel is opened online so that the device has already been read, which the DTM's writes
    ''' need. TI_SERVICE_LEVEL is granted before OpenFunction runs, so the panel opens with that
    ''' item in place.
    ''' </summary>
    Private Function StartPanel(ByVal a_Function As String) As CFrame
        Dim frame As CFrame = CDtmStartTests.StartOnline(m_Device)
        CUserDriver.Grant(frame, "TI_SERVICE_LEVEL")
        frame.Dtm.OpenFunction(a_Function)
        Return frame
    End Function

    ''' <summary>Clicks a button and pumps until the panel is idle again (its first button enabled) with a_Count messages shown.</summary>
    Private Shared Sub ClickAndWait(ByVal a_Frame As CFrame, ByVal a_Button As String, ByVal a_Driver As CUserDriver, ByVal a_Count As Integer, Optional ByVal a_Idle As String = "btnUpload")
        ' PerformClick only starts the action. The transfer then runs while the message loop is
        ' pumped.
        CUserDriver.Find(Of Button)(a_Frame, a_Button).PerformClick()
        ' Both conditions are needed because a message can appear before the panel re-enables its
        ' idle control. a_Count counts all of the driver's messages so far, not just this click's,
        ' so callers pass running totals such as 1 and then 2. The limit is 20000.
        CUserDriver.PumpUntil(Function() a_Driver.Messages.Count >= a_Count AndAlso CUserDriver.Find(Of Control)(a_Frame, a_Idle).Enabled, 20000)
        CUserDriver.Pump(100)
    End Sub

    <Fact>
    Public Sub BadHeaderOrBrokenConnectionEndTheTransferWithTheirReason()
        ' Two uploads run one after the other. The first gets an invalid header and the second a
        ' dropped connection, and each should add exactly one message.
        Using frame As CFrame = StartPanel("EmptySpectrum"), driver As New CUserDriver()
            ' 500 points: not a valid point count
            Dim es As String = m_Device.Value("EMPTY_SPECTRUM")
            ' The four characters at offsets 40 to 43 are replaced, so the string keeps its
            ' length. Only the value that the existing comment describes becomes invalid.
            m_Device.Value("EMPTY_SPECTRUM") = es.Substring(0, 40) & "F401" & es.Substring(44)
            ClickAndWait(frame, "btnUpload", driver, 1)
            ' The second upload fails at the connection, so the running message count passed for
            ' it is 2.
            m_Device.Connected = False
            ClickAndWait(frame, "btnUpload", driver, 2)
            Assert.Equal(New String() {"The uploaded empty spectrum is not valid.", "The empty spectrum transfer failed."}, driver.Messages.ToArray())
            ' Neither the invalid upload nor the failed one stores anything, so ES_DATA stays at
            ' its initial empty value.
            Assert.Equal("", frame.Dtm.Parameter("ES_DATA").Value)
        End Using
    End Sub

    <Fact>
    Public Sub CloseAndCancelDuringATransferThenUploadAndDownload()
        Using frame As CFrame = StartPanel("EmptySpectrum"), driver As New CUserDriver()
            ' Download stays disabled while no spectrum has been uploaded.
            Assert.False(CUserDriver.Find(Of Control)(frame, "btnDownload").Enabled)
            Assert.All({"btnUpload", "btnDownload", "btnCancel"}, Sub(name) Assert.True(CUserDriver.ShowsText(CUserDriver.Find(Of Control)(frame, name))))
            ' closing during a transfer asks (Cancel keeps the panel); Cancel ends the transfer without a
            ' message and leaves the device's port open, so the next upload must reset it (code 10)
            CUserDriver.Find(Of Button)(frame, "btnUpload").PerformClick()
            ' Cancel is clicked straight after the upload starts, while the transfer is still
            ' running.
            CUserDriver.Find(Of Button)(frame, "btnCancel").PerformClick()
            ' The queued answer goes to the close question that ClosePanel asks. Cancel makes
            ' ClosePanel return False and keeps the panel open.
            driver.Answer(DialogResult.Cancel)
            Assert.False(frame.Dtm.ClosePanel())
            ' The next step waits for the cancelled transfer to end, shown by Upload being enabled
            ' again.
            CUserDriver.PumpUntil(Function() CUserDriver.Find(Of Control)(frame, "btnUpload").Enabled)
            Assert.Equal(New String() {"An action is in progress. Terminate it?"}, driver.Messages.ToArray())
            ' Clearing the messages lets the following ClickAndWait count from 1 again.
            driver.Messages.Clear()
            driver.Answer(DialogResult.Yes)
            ClickAndWait(frame, "btnUpload", driver, 1)
            ' The reset of the port left open by the cancel does not show. This upload after the
            ' cancel succeeds with only its success message.
            Assert.Equal("The empty spectrum was uploaded from the device.", driver.Messages(0))
            Dim es As String = m_Device.Value("EMPTY_SPECTRUM")
            Assert.Equal(es, frame.Dtm.Parameter("ES_DATA").Value)
            Assert.True(CUserDriver.Find(Of Control)(frame, "ctlSpectrumDisplay").Visible)
            ' a changed last point in the DTM's data goes to the device and is stored there
            Dim changed As String = es.Substring(0, es.Length - 4) & "0102"
            ' The panel is closed before ES_DATA is changed and then reopened, so the reopened
            ' panel starts from the changed data.
            Assert.True(frame.Dtm.ClosePanel())
            frame.Dtm.Parameter("ES_DATA").Value = changed
            frame.Dtm.OpenFunction("EmptySpectrum")
            ' Yes answers the "Are you sure?" confirmation that the download asks for.
            driver.Answer(DialogResult.Yes)
            ' The count is 3 because the upload message at index 0 was not cleared. That is why
            ' the check below takes two messages starting at index 1.
            ClickAndWait(frame, "btnDownload", driver, 3)
            Assert.Equal(New String() {"Are you sure?", "The empty spectrum was downloaded to the device."}, driver.Messages.GetRange(1, 2).ToArray())
            ' The device's stored copy can change after the success message, so the test pumps
            ' until it matches.
            CUserDriver.PumpUntil(Function() m_Device.Value("EMPTY_SPECTRUM") = changed)
            ' No transfer is running now, so ClosePanel returns True without asking.
            Assert.True(frame.Dtm.ClosePanel())
        End Using
    End Sub

    <Fact>
    Public Sub DeclinedOrFailedUploadKeepsTheStoredSpectrumShown()
        Using frame As CFrame = CDtmStartTests.StartOnline(m_Device), driver As New CUserDriver()
            CUserDriver.Grant(frame, "TI_SERVICE_LEVEL")
            ' This is StartPanel's sequence done by hand, except that ES_DATA gets the device's
            ' spectrum before the panel opens. The panel therefore already has a stored spectrum
            ' to show.
            frame.Dtm.Parameter("ES_DATA").Value = m_Device.Value("EMPTY_SPECTRUM")
            frame.Dtm.OpenFunction("EmptySpectrum")
            ' A No answer is queued before the upload. The upload still reports success and the
            ' display stays visible.
            driver.Answer(DialogResult.No)
            ClickAndWait(frame, "btnUpload", driver, 1)
            Assert.Equal("The empty spectrum was uploaded from the device.", driver.Messages(0))
            Assert.True(CUserDriver.Find(Of Control)(frame, "ctlSpectrumDisplay").Visible)
            ' With the connection dropped, the second upload fails as message index 1. The stored
            ' spectrum stays on display after the failure.
            m_Device.Connected = False
            ClickAndWait(frame, "btnUpload", driver, 2)
            Assert.Equal("The empty spectrum transfer failed.", driver.Messages(1))
            Assert.True(CUserDriver.Find(Of Control)(frame, "ctlSpectrumDisplay").Visible)
        End Using
    End Sub

    <Fact>
    Public Sub SetupRecordsTheSpectrumOfTheEmptyVessel()
        Using frame As CFrame = StartPanel("EmptySpectrumSetup"), driver As New CUserDriver()
            ' the store command is not read with the device's values
            Assert.Equal("1", frame.Dtm.Parameter("ES_STORE").Value)
            ' ShowsText checks that the Record button's caption is visible.
            Assert.True(CUserDriver.ShowsText(CUserDriver.Find(Of Control)(frame, "btnRecord")))
            Dim old As String = m_Device.Value("EMPTY_SPECTRUM")
            ' The confirmation below prints this level with three decimals, as 0.400 m.
            m_Device.Value("LEVEL") = "0.4"
            ' Yes answers the record question that includes the present level.
            driver.Answer(DialogResult.Yes)
            ' The setup panel waits on btnRecord instead of btnUpload. The count of 2 is the
            ' question plus the result.
            ClickAndWait(frame, "btnRecord", driver, 2, "btnRecord")
            Assert.Equal(New String() {"Present level: 0.400 m" & vbCrLf & "The vessel must be empty. Record the empty spectrum now?", "The empty spectrum was recorded and stored."}, driver.Messages.ToArray())
            ' Recording changes the device's spectrum, and the DTM copies the new one into
            ' ES_DATA.
            Assert.NotEqual(old, m_Device.Value("EMPTY_SPECTRUM"))
            Assert.Equal(m_Device.Value("EMPTY_SPECTRUM"), frame.Dtm.Parameter("ES_DATA").Value)
            Assert.True(CUserDriver.Find(Of Control)(frame, "ctlSpectrumDisplay").Visible)
        End Using
    End Sub

End Class
