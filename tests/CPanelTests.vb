Imports MIDETRA.DTM.PrivateFunctions
Imports HartDevice
Imports Frame

''' <summary>The parameter and status panels.</summary>
Public Class CPanelTests

    ''' <summary>
    ''' A fresh simulated device for each test. Values are set on it before the frame starts or
    ''' before an update reads them.
    ''' </summary>
    Private m_Device As New CHartDevice()

    Private Shared Function Shown(ByVal a_Prm As PrFunc_ha45d001.CParameter) As String
        ' Returns what a parameter control shows in its text box, which can differ from the
        ' parameter's value in the data model by rounding.
        Return CUserDriver.Find(Of TextBox)(a_Prm, "TextBox1").Text
    End Function

    <Fact>
    Public Sub UpdateReadsBothThresholdsAndHidesOffline()
        ' The first threshold gets status 1 and the second gets status 0, so the two fields can be
        ' told apart after the read.
        m_Device.Value("THRESHOLD_1") = "2.5" : m_Device.Value("THRESHOLD_1_STATUS") = "1"
        m_Device.Value("THRESHOLD_2") = "7.25" : m_Device.Value("THRESHOLD_2_STATUS") = "0"
        Using frame As CFrame = CDtmStartTests.StartFrame(m_Device)
            Dim panel As Control = CUserDriver.Open(frame, "Thresholds")
            ' Update reads the thresholds from the device. The test waits on the second one's text
            ' and then checks the first, which the same read filled in.
            CUserDriver.Find(Of Button)(panel, "btnUpdate").PerformClick()
            CUserDriver.PumpUntil(Function() Shown(CUserDriver.Prm(panel, "2nd threshold")) = "7.25")
            Assert.Equal("2.5", Shown(CUserDriver.Prm(panel, "1st threshold")))
            Assert.Equal("1", frame.Dtm.Parameter("THRESHOLD_1_STATUS").Value)
            ' With status 1, the first threshold field is disabled.
            Assert.False(CUserDriver.Prm(panel, "1st threshold").Enabled)
            frame.Dtm.ClosePanel()
            ' Offline, the Thresholds panel still opens but stays hidden.
            frame.SetOnline(False)
            Assert.False(CUserDriver.Open(frame, "Thresholds").Visible)
        End Using
    End Sub

    <Fact>
    Public Sub DiagnosticValuesAreReadAndShownRounded()
        For i As Integer = 1 To 10
            ' Each DIAG_i gets the value i.12345, written with the invariant culture so the
            ' decimal point does not depend on the machine's settings.
            m_Device.Value("DIAG_" & i) = (i + 0.12345).ToString(Globalization.CultureInfo.InvariantCulture)
        Next
        ' a negative low limit is rounded like any other
        m_Device.Value("DIAG_5") = "-0.25"
        Using frame As CFrame = CDtmStartTests.StartFrame(m_Device), driver As New CUserDriver()
            Dim panel As Control = CUserDriver.Open(frame, "DiagnosticValues")
            CUserDriver.Find(Of Button)(panel, "btnUpdate").PerformClick()
            ' The data model keeps the full "10.12345" that was read; rounding happens only in
            ' what the panel shows.
            CUserDriver.PumpUntil(Function() frame.Dtm.Parameter("DIAG_10").Value = "10.12345")
            Assert.Empty(driver.Messages)
            ' "-0.25" has no more than three decimals, so it shows unchanged.
            Assert.Equal("-0.25", Shown(CUserDriver.Prm(panel, "Low limit")))
            ' a later read shows the new low limit, rounded
            m_Device.Value("DIAG_5") = "5.12345"
            CUserDriver.Find(Of Button)(panel, "btnUpdate").PerformClick()
            ' The new low limit 5.12345 is shown as 5.123.
            CUserDriver.PumpUntil(Function() Shown(CUserDriver.Prm(panel, "Low limit")) = "5.123")
            frame.Dtm.ClosePanel()
            ' The reopened panel is filled from the values already read, with no Update pressed.
            ' 2.12345, 3.12345 and 9.12345 show as 2.1, 3.123 and 9.12, each field with its own
            ' number of decimals, while 4.12345 shows in full.
            panel = CUserDriver.Open(frame, "DiagnosticValues")
            Assert.Equal("2.1", Shown(CUserDriver.Prm(panel, "Damping")))
            Assert.Equal("3.123", Shown(CUserDriver.Prm(panel, "Target flow")))
            Assert.Equal("9.12", Shown(CUserDriver.Prm(panel, "K-factor")))
            Assert.Equal("4.12345", Shown(CUserDriver.Prm(panel, "Diagnostic value 4")))
        End Using
    End Sub

    <Fact>
    Public Sub DielectricShowsTheTextOfItsClass()
        m_Device.Value("DIELECTRIC_MEASUREMENT") = "1" : m_Device.Value("DIELECTRIC_VALUE") = "2.4"
        m_Device.Value("DIELECTRIC_STATUS") = "0" : m_Device.Value("DIELECTRIC_CLASS") = "1"
        Using frame As CFrame = CDtmStartTests.StartFrame(m_Device)
            Dim panel As Control = CUserDriver.Open(frame, "DielectricDisplay")
            CUserDriver.Find(Of Button)(panel, "btnUpdate").PerformClick()
            Dim cls As ComboBox = CUserDriver.Find(Of ComboBox)(CUserDriver.Prm(panel, "Dielectric class"), "ComboBox1")
            ' The combo shows the text for class 1, not the number; the wait ends once the read
            ' has filled it in.
            CUserDriver.PumpUntil(Function() cls.Text = "Medium (εr 1.9 to 4)")
            Assert.Equal("2.4", Shown(CUserDriver.Prm(panel, "Dielectric constant εr")))
        End Using
    End Sub

    <Fact>
    Public Sub StatusBytesAreReadOnOpeningAndOnUpdate()
        m_Device.Value("STATUS_BYTE_0") = "4" : m_Device.Value("STATUS_BYTE_5") = "9"
        For i As Integer = 1 To 4
            m_Device.Value("STATUS_BYTE_" & i) = "0"
        Next
        Using frame As CFrame = CDtmStartTests.StartFrame(m_Device)
            ' Opening the status panel reads the bytes by itself, with no Update pressed.
            Dim panel As Control = CUserDriver.Open(frame, "DeviceStatus")
            CUserDriver.PumpUntil(Function() frame.Dtm.Parameter("STATUS_BYTE_5").Value = "9")
            ' A device change during 100 ms of pumping is not picked up, so the panel does not
            ' poll; only Update reads the byte again.
            m_Device.Value("STATUS_BYTE_0") = "6"
            CUserDriver.Pump(100)
            Assert.Equal("4", frame.Dtm.Parameter("STATUS_BYTE_0").Value)
            CUserDriver.Find(Of Button)(panel, "btnUpdate").PerformClick()
            CUserDriver.PumpUntil(Function() frame.Dtm.Parameter("STATUS_BYTE_0").Value = "6")
        End Using
    End Sub

    <Fact>
    Public Sub ThePictureOfTheArgumentShowsAndAMissingOneHidesThePanel()
        Using frame As CFrame = CDtmStartTests.StartFrame(m_Device)
            ' With the default picture argument, both panels show an image, and DevicePictureText
            ' also shows its label text.
            Dim panel As Control = CUserDriver.Open(frame, "DevicePicture")
            Assert.True(panel.Visible)
            Assert.NotNull(CUserDriver.Find(Of PictureBox)(panel, "PictureBox1").Image)
            frame.Dtm.ClosePanel()
            panel = CUserDriver.Open(frame, "DevicePictureText")
            Assert.True(CUserDriver.Find(Of PictureBox)(panel, "PictureBox1").Visible)
            Assert.Equal("Radar level transmitter", CUserDriver.Find(Of Label)(panel, "Label1").Text)
            frame.Dtm.ClosePanel()
            ' A picture path that does not exist hides the whole DevicePicture panel.
            ' DevicePictureText stays visible and hides only its picture box.
            frame.Dtm.Parameter("IMG_DEVICE").Value = "Device\Missing.bmp"
            Assert.False(CUserDriver.Open(frame, "DevicePicture").Visible)
            frame.Dtm.ClosePanel()
            Assert.False(CUserDriver.Find(Of PictureBox)(CUserDriver.Open(frame, "DevicePictureText"), "PictureBox1").Visible)
        End Using
    End Sub

    <Fact>
    Public Sub AWrongServicePasswordIsRefused()
        Using frame As CFrame = CDtmStartTests.StartFrame(m_Device), driver As New CUserDriver()
            ' The unlock is granted first, so the refused password has to set SERVICE_UNLOCKED
            ' back to "0".
            CUserDriver.Grant(frame, "SERVICE_UNLOCKED")
            Dim panel As Control = CUserDriver.Open(frame, "ServicePassword")
            Dim entry As TextBox = CUserDriver.Find(Of TextBox)(panel, "tbx_ServicePassword")
            ' The text is set directly. Apply sends it for checking, and the refusal comes back as
            ' exactly one translated message.
            entry.Text = "WRONG"
            CUserDriver.Find(Of Button)(panel, "btn_ApplyPasswd").PerformClick()
            CUserDriver.PumpUntil(Function() driver.Messages.Count = 1)
            Assert.Equal(CUserDriver.Translated(frame, "msg_InvServicePwd"), driver.Messages(0))
            Assert.Equal("0", frame.Dtm.Parameter("SERVICE_UNLOCKED").Value)
            ' the functions behind it close, an earlier unlock withdrawn
            CUserDriver.AssertClosed(frame, "CurrentSimulation", "HartCurrentSimulation", "ExportImport")
        End Using
    End Sub

    <Fact>
    Public Sub TheSummaryRowsAreListedUnderTheHeaderOfItsName()
        Using frame As CFrame = CDtmStartTests.StartFrame(m_Device)
            ' Rows are "name:value:unit" entries separated by ";". Neither "bad", which has no
            ' colons, nor the empty text after the last ";" yields a row, so two rows remain, each
            ' numbered from 1 in its first column.
            frame.Dtm.Parameter("INSTALLATION_SUMMARY").Value = "Tank height:12.500:m;Output function:Level: ;bad;"
            Dim panel As Control = CUserDriver.Open(frame, "InstallationSummary")
            ' The header is the translated name of the summary, indented by two spaces.
            Assert.Equal("  " & CUserDriver.Translated(frame, "InstallationSetupSummary"), CUserDriver.Find(Of Label)(panel, "lblHeader").Text)
            Dim list As ListView = CUserDriver.Find(Of ListView)(panel, "ListView1")
            Assert.Equal(2, list.Items.Count)
            Assert.Equal(New String() {"1", "Tank height", "12.500", "m"}, Row(list, 0))
            frame.Dtm.ClosePanel()
            panel = CUserDriver.Open(frame, "OutputSummary")
            ' The output summary shows its own translated header in a label of the same name.
            Assert.Equal("  " & CUserDriver.Translated(frame, "OutputSetupSummary"), CUserDriver.Find(Of Label)(panel, "lblHeader").Text)
        End Using
    End Sub

    Friend Shared Function Row(ByVal a_List As ListView, ByVal a_Index As Integer) As String()
        ' Returns the texts of one list row in column order. A ListView's first subitem is the
        ' item's own text, so in the summary lists index 0 holds the row number.
        Dim cells As New List(Of String)
        For Each cell As ListViewItem.ListViewSubItem In a_List.Items(a_Index).SubItems
            cells.Add(cell.Text)
        Next
        Return cells.ToArray()
    End Function

    <Fact>
    Public Sub AValueFieldRefusesLettersAndOffersItsRangeValues()
        Using frame As CFrame = CDtmStartTests.StartFrame(m_Device)
            Dim panel As Control = CUserDriver.Open(frame, "InstallationSetup")
            Dim height As PrFunc_ha45d001.CParameter = CUserDriver.Prm(panel, "Tank height")
            Dim box As TextBox = CUserDriver.Find(Of TextBox)(height, "TextBox1")
            box.Text = "12"
            box.SelectionStart = 2
            ' Setting SelectedText inserts "x" at position 2 the way typing would; the field
            ' refuses it and keeps "12".
            box.SelectedText = "x"
            Assert.Equal("12", box.Text)
            ' The name label's context menu offers the field's range values, three entries in the
            ' order asserted.
            Dim menu As ContextMenu = CUserDriver.Find(Of Label)(height, "lblPrmName").ContextMenu
            Assert.Equal(3, menu.MenuItems.Count)
            Assert.EndsWith("= 10", menu.MenuItems(0).Text)
            Assert.EndsWith("= 0.2", menu.MenuItems(1).Text)
            Assert.EndsWith("= 40", menu.MenuItems(2).Text)
        End Using
    End Sub

    <Fact>
    Public Sub AComboListsItsValueListWithTranslatedNames()
        Using frame As CFrame = CDtmStartTests.StartFrame(m_Device)
            frame.Dtm.Parameter("SETUP_MODE").Value = "0"
            Dim panel As Control = CUserDriver.Open(frame, "CurrentOutputSetup")
            Dim combo As ComboBox = CUserDriver.Find(Of ComboBox)(CUserDriver.Prm(panel, "Error output"), "ComboBox1")
            ' The items are the translated texts of the value list, exactly three of them, in list
            ' order.
            Assert.Equal(New Object() {"3.6 mA", "22 mA", "Hold last value"}, combo.Items.Cast(Of Object)().ToArray())

        End Using
    End Sub

End Class
