Imports HartDevice
Imports Frame
Imports PrFunc_ha45d001

''' <summary>Error records (port 131), error history (counters) and the error trend area, on the simulated device.</summary>
Public Class CErrorTests

    ''' <summary>
    ''' Each test gets a fresh simulated device, which starts with five error records.
    ''' </summary>
    Private m_Device As New CHartDevice()

    ''' <summary>
    ''' Unlike the empty spectrum tests, no service level is granted here. Clearing the errors
    ''' therefore first asks for the service password.
    ''' </summary>
    Private Function StartPanel(ByVal a_Function As String) As CFrame
        Dim frame As CFrame = CDtmStartTests.StartOnline(m_Device)
        frame.Dtm.OpenFunction(a_Function)
        Return frame
    End Function

    Private Shared Sub Click(ByVal a_Frame As CFrame, ByVal a_Button As String, ByVal a_Driver As CUserDriver, ByVal a_Messages As Integer)
        CUserDriver.Find(Of Button)(a_Frame, a_Button).PerformClick()
        ' The count is the driver's running total, and 0 means waiting only until btnUpdate is
        ' enabled again.
        CUserDriver.PumpUntil(Function() a_Driver.Messages.Count >= a_Messages AndAlso CUserDriver.Find(Of Control)(a_Frame, "btnUpdate").Enabled)
        CUserDriver.Pump(100)
    End Sub

    ''' <summary>The grid's rows below the header: type, event, state and temperature of each record.</summary>
    Private Shared Function Rows(ByVal a_Frame As CFrame) As String()
        ' Row 0 is the header, so reading starts at row 1. Columns 1, 2, 3 and 6 are joined with
        ' ";", and columns 4 and 5 are not compared.
        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid = CUserDriver.Find(Of C1.Win.C1FlexGrid.C1FlexGrid)(a_Frame, "FG")
        Dim result As New List(Of String)
        For r As Integer = 1 To grid.Rows.Count - 1
            result.Add(String.Join(";", grid(r, 1), grid(r, 2), grid(r, 3), grid(r, 6)))
        Next
        Return result.ToArray()
    End Function

    <Fact>
    Public Sub ErrorRecordsAreReadShownAgainAndClearedWithServiceAccess()
        ' Three equals-sign cells are joined and a fourth is appended, giving one separator cell
        ' for each of the four compared columns.
        Dim separator As String = String.Join(";", Enumerable.Repeat("===============================", 3)) & ";==============================="
        ' There are six rows: five records and the separator. The device's record count of 5 is
        ' checked further down.
        Dim all() As String = {"Measurement error;Supply voltage low;On;21.5 °C", "Measurement error;Supply voltage low;Off;22 °C", separator,
                               "Information;Measurement detected;On;23.1 °C", "Warning;Temperature high;On;81.2 °C", "Warning;Temperature high;Off;79.9 °C"}
        Using frame As CFrame = StartPanel("ErrorRecords"), driver As New CUserDriver()
            Click(frame, "btnUpdate", driver, 0)
            Assert.Equal(all, Rows(frame))
            ' The second maximum-number choice shows the same rows, so all five records fit under
            ' both choices.
            CUserDriver.Find(Of ComboBox)(frame, "cbMaxNumber").SelectedIndex = 1
            Click(frame, "btnUpdate", driver, 0)
            Assert.Equal(all, Rows(frame))
            ' the last read shows again on reopening, without a read
            Assert.True(frame.Dtm.ClosePanel())
            ' The device is disconnected before reopening, which proves the rows come from the
            ' last read and not from a new one.
            m_Device.Connected = False
            frame.Dtm.OpenFunction("ErrorRecords")
            Assert.Equal(all, Rows(frame))
            ' the transfer and the panel each report the failed read
            Click(frame, "btnUpdate", driver, 2)
            Assert.Equal(New String() {"Reading the error records failed.", "Reading the error records failed."}, driver.Messages.ToArray())
            ' the last read stays shown after the failed one
            Assert.True(CUserDriver.Find(Of Control)(frame, "FG").Visible)
            driver.Messages.Clear()
            m_Device.Connected = True
            ' below the service access level the DTM asks for the service password
            Click(frame, "btnClearErrors", driver, 1)
            Assert.Equal("Please enter the service password first.", driver.Messages(0))
            Assert.Equal(5, m_Device.ErrorRecordCount)
            ' at service level (the device's own state) the old records are cleared
            m_Device.Value("DEVICE_ACCESS_LEVEL") = "2"
            ' The DTM checks its own DEVICE_ACCESS_LEVEL, so the device is read again. Pumping
            ' continues until the parameter shows 2.
            frame.Dtm.ReadFromDevice()
            CUserDriver.PumpUntil(Function() frame.Dtm.Parameter("DEVICE_ACCESS_LEVEL").Value = "2")
            CUserDriver.Find(Of ComboBox)(frame, "cbxSelector").SelectedIndex = 1
            ' a clear the device refuses (its level dropped since the read) is told once, as failed
            m_Device.Value("DEVICE_ACCESS_LEVEL") = "0"
            Click(frame, "btnClearErrors", driver, 2)
            Assert.Equal(2, driver.Messages.Count)
            Assert.StartsWith("Clearing the errors failed.", driver.Messages(1))
            Assert.Equal(5, m_Device.ErrorRecordCount)
            m_Device.Value("DEVICE_ACCESS_LEVEL") = "2"
            Click(frame, "btnClearErrors", driver, 3)
            Assert.Equal("The errors were cleared.", driver.Messages(2))
            ' Clearing with selector 1 leaves three of the five records on the device.
            Assert.Equal(3, m_Device.ErrorRecordCount)
            ' write-protected, clearing all is refused: by the device, and once read by the DTM, each with its code
            CUserDriver.Find(Of ComboBox)(frame, "cbxSelector").SelectedIndex = 0
            m_Device.Value("WRITE_PROTECTION") = "1"
            ' Selector 0 clears all records. The device refuses because of write protection and
            ' reports code 7 as the fourth message.
            Click(frame, "btnClearErrors", driver, 4)
            Assert.EndsWith("Response code - 7", driver.Messages(3))
            frame.Dtm.ReadFromDevice()
            CUserDriver.PumpUntil(Function() frame.Dtm.Parameter("GLOBAL_READWRITE").Value = "1")
            ' Once GLOBAL_READWRITE has been read as 1, the DTM refuses the clear itself. That
            ' click adds two messages, with index 5 ending in RC_REFUSED.
            Click(frame, "btnClearErrors", driver, 6)
            Assert.EndsWith("Response code - " & MIDETRA.DTM.PrivateFunctions.CItemEventArgs.RC_REFUSED, driver.Messages(5))
            Assert.Equal(3, m_Device.ErrorRecordCount)
        End Using
    End Sub

    <Fact>
    Public Sub ErrorHistoryShowsTheTimeOfCountersAboveZero()
        Using frame As CFrame = StartPanel("ErrorHistory"), driver As New CUserDriver()
            ' Counter 3 is zero and counter 5 is 4. Its time of 3725 seconds shows as 0D 1H 2'
            ' 5'', since 3600 + 120 + 5 = 3725.
            m_Device.Value("ERROR_COUNT_3") = "0"
            m_Device.Value("ERROR_COUNT_5") = "4"
            m_Device.Value("ERROR_TIME_5") = "3725"
            Click(frame, "btnUpdate", driver, 0)
            ' The panel's parameters come in pairs: counter k's count at index 2k − 2 and its time
            ' at 2k − 1. Index 5 is therefore counter 3's time, hidden because its count is zero,
            ' and index 9 is counter 5's time.
            Dim prms() As CParameter = frame.Dtm.OpenPanel.ExternControl.Controls.OfType(Of CParameter)().ToArray()
            Assert.Equal("2", prms(0).Value)
            Assert.True(prms(1).Visible)
            Assert.Equal("1D  1H  1'  1'' ", prms(1).Value)
            Assert.False(prms(5).Visible)
            Assert.True(prms(9).Visible)
            Assert.Equal("0D  1H  2'  5'' ", prms(9).Value)
            Assert.Equal("4", frame.Dtm.Parameter("ERROR_COUNT_5").Value)
            Assert.Empty(driver.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub ErrorTrendAreaCountsAndDrawsItsFlags()
        ' The area sits in a shown form so that its chart is created and laid out before the tests
        ' read it.
        Using form As New Form(), area As New CErrorTrendArea() With {.Dock = DockStyle.Fill}
            form.Controls.Add(area)
            form.Show()
            Dim trend As IErrorTrend = area
            ' The names and flag types pair up by index, and startNewRecord begins a record before
            ' samples are added.
            trend.setTrends(New String() {"Error", "Warning"}, New MConst.eFlagType() {MConst.eFlagType.eft_Error, MConst.eFlagType.eft_Warning_OOR})
            trend.startNewRecord()
            ' The bracket counts runs of True, not true samples. Error's T, T, F, T has two runs
            ' and Warning's F, T, T, F has one.
            trend.add(#1/1/2024 10:00:00 AM#, New Boolean() {True, False})
            trend.add(#1/1/2024 10:00:01 AM#, New Boolean() {True, True})
            trend.add(#1/1/2024 10:00:02 AM#, New Boolean() {False, True})
            trend.add(#1/1/2024 10:00:03 AM#, New Boolean() {True, False})
            CUserDriver.Pump(200)
            Dim chart As C1.Win.C1Chart.C1Chart = CType(area.Controls.Find("C1Chart1", True)(0), C1.Win.C1Chart.C1Chart)
            Assert.Equal("Error [2]", chart.ChartArea.AxisX.ValueLabels(0).Text)
            Assert.Equal("Warning [1]", chart.ChartArea.AxisX.ValueLabels(1).Text)
            ' a collection redraws from the start
            Dim collection As IErrorTrend.st_ErrorTrendCollection
            collection.TimeStamps = New Date() {#1/1/2024 11:00:00 AM#, #1/1/2024 11:00:01 AM#}
            collection.ErrorTrends = New IErrorTrend.st_ErrorTrend() {New IErrorTrend.st_ErrorTrend With {.Name = "Flag", .Type = MConst.eFlagType.eft_Status_Info, .Values = New Boolean() {True, True}}}
            trend.DrawErrorTrends(collection)
            CUserDriver.Pump(200)
            ' DrawErrorTrends replaces the earlier trends, leaving one label. Its two True values
            ' form a single run, shown as [1].
            Assert.Equal(1, chart.ChartArea.AxisX.ValueLabels.Count)
            Assert.Equal("Flag [1]", chart.ChartArea.AxisX.ValueLabels(0).Text)
        End Using
    End Sub

End Class
