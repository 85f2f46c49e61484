Imports HartDevice
Imports Frame

''' <summary>The setup wizards.</summary>
Public Class CSetupWizardTests

    ''' <summary>
    ''' A fresh simulated device for each test, prepared by StartOnline or set directly before a
    ''' step reads it.
    ''' </summary>
    Private m_Device As New CHartDevice()

    Private Function StartOnline() As CFrame
        ' The scale minima and error output are fixed at 0 and the scale maxima at 10 before
        ' starting online, so the wizards start from known values. A refused write later leaves
        ' SCALE_MAX_FLOW at "10", and Cancel brings SCALE_MIN back to "0".
        For Each item As String In New String() {"SCALE_MIN", "SCALE_MIN_DIST", "SCALE_MIN_VOL", "SCALE_MIN_MASS", "SCALE_MIN_FLOW", "ERROR_OUTPUT"}
            m_Device.Value(item) = "0"
        Next
        For Each item As String In New String() {"SCALE_MAX", "SCALE_MAX_DIST", "SCALE_MAX_VOL", "SCALE_MAX_MASS", "SCALE_MAX_FLOW"}
            m_Device.Value(item) = "10"
        Next
        Return CDtmStartTests.StartOnline(m_Device)
    End Function

    ''' <summary>Presses Next, Back or Cancel of the wizard's progress bar.</summary>
    Private Shared Sub Press(ByVal a_Panel As Control, ByVal a_Button As String)
        CUserDriver.WizardButton(a_Panel, a_Button).PerformClick()
        ' A short pump after each press lets the page change and its handlers finish before the
        ' test looks at the page.
        CUserDriver.Pump(50)
    End Sub

    Private Shared Sub Type(ByVal a_Prm As PrFunc_ha45d001.CParameter, ByVal a_Text As String)
        Dim box As TextBox = CUserDriver.Find(Of TextBox)(a_Prm, "TextBox1")
        ' SelectAll makes the typed characters replace the old text.
        box.SelectAll()
        ' WndProc is protected, so it is reached through reflection. Each character goes in as a
        ' WM_CHAR message carrying its character code, so the box's own key handling accepts or
        ' refuses it just as it would for typing.
        Dim wndProc As Reflection.MethodInfo = GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        For Each c As Char In a_Text
            wndProc.Invoke(box, New Object() {Message.Create(box.Handle, &H102, New IntPtr(AscW(c)), IntPtr.Zero)})
        Next
        CUserDriver.Pump(20)
    End Sub

    Private Shared Sub Choose(ByVal a_Prm As PrFunc_ha45d001.CParameter, ByVal a_Text As String)
        Dim combo As ComboBox = CUserDriver.Find(Of ComboBox)(a_Prm, "ComboBox1")
        ' IndexOf returns -1 for a text that is not in the list, and setting SelectedIndex to -1
        ' clears the choice instead of failing.
        combo.SelectedIndex = combo.Items.IndexOf(a_Text)
        CUserDriver.Pump(20)
    End Sub

    ''' <summary>The rows of the summary page of a wizard.</summary>
    Private Shared Function Summary(ByVal a_Panel As Control) As List(Of String)
        Dim rows As New List(Of String)
        ' The search covers all nested controls, so a page showing two summaries returns the rows
        ' of both; hidden lists are skipped.
        For Each list As ListView In a_Panel.Controls.Find("ListView1", True)
            If list.Visible Then
                For i As Integer = 0 To list.Items.Count - 1
                    ' Columns 1 to 3 are joined and the row number in column 0 is left out. For
                    ' example, {"1", "Tank height", "12.500", "m"} gives "Tank height|12.500|m",
                    ' and an empty unit leaves a trailing "|".
                    rows.Add(String.Join("|", CPanelTests.Row(list, i), 1, 3))
                Next
            End If
        Next
        Return rows
    End Function

    <Fact>
    Public Sub InstallationSetupStepsToTheSummaryAndWritesTheDevice()
        Using frame As CFrame = StartOnline(), driver As New CUserDriver()
            Dim panel As Control = CUserDriver.Open(frame, "InstallationSetup")
            ' The first Next leaves the start page for the tank height page.
            Press(panel, "Next")
            Dim height As PrFunc_ha45d001.CParameter = CUserDriver.Prm(panel, "Tank height")
            Assert.True(height.Visible)
            ' While the wizard runs, its panel will not close, and the refusal is reported in a
            ' message.
            Assert.False(frame.Dtm.ClosePanel())
            Assert.Equal(CUserDriver.Translated(frame, "msg_MethodInProgress"), driver.Messages(0))
            ' 50 is refused with a message and the page stays where it is; 14 is then accepted.
            Type(height, "50")
            Press(panel, "Next")
            Assert.Equal(CUserDriver.Translated(frame, "msg_InvalidParameter"), driver.Messages(1))
            Assert.True(height.Visible)
            Type(height, "14")
            Press(panel, "Next")
            Choose(CUserDriver.Prm(panel, "Output function"), "Distance")
            Press(panel, "Next")
            ' Leaving the output function page leads to the output range page.
            Assert.True(CUserDriver.Prm(panel, "Output range").Visible)
            Press(panel, "Next")
            Type(CUserDriver.Prm(panel, "Level at 4 mA"), "1")
            Type(CUserDriver.Prm(panel, "Level at 20 mA"), "9")
            Press(panel, "Next")
            Choose(CUserDriver.Prm(panel, "Error output"), "22 mA")
            Press(panel, "Next")
            Type(CUserDriver.Prm(panel, "Tag"), "tank-new-1")
            Press(panel, "Next")
            Dim rows As List(Of String) = Summary(panel)
            ' The summary has seven rows, and six of them are checked. The typed tag appears
            ' upper-cased and cut to "TANK-NEW".
            Assert.Equal(7, rows.Count)
            For Each row As String In New String() {"Tank height|14|m", "Output function|Distance|", "Level at 4 mA|1|m", "Level at 20 mA|9|m", "Error output|22 mA|", "Tag|TANK-NEW|"}
                Assert.Contains(row, rows)
            Next
            ' The answer is queued before the press, because the store question comes during it.
            driver.Answer(DialogResult.Yes)
            Press(panel, "Next")
            Assert.Equal(CUserDriver.Translated(frame, "msg_WouldYouLikeStore"), driver.Messages(2))
            ' Once the tag has arrived, the rest of the write is checked. Distance is written as
            ' 2, the 20 mA level as a SCALE_MAX of 9, and 22 mA as 1, its position in the error
            ' output list.
            CUserDriver.PumpUntil(Function() m_Device.Value("TAG") = "TANK-NEW")
            Assert.Equal("14", m_Device.Value("TANK_HEIGHT"))
            Assert.Equal("2", m_Device.Value("OUTPUT_FUNCTION"))
            Assert.Equal("9", m_Device.Value("SCALE_MAX"))
            Assert.Equal("1", m_Device.Value("ERROR_OUTPUT"))
            ' After the write the wizard has ended, and its panel closes.
            Assert.True(frame.Dtm.ClosePanel())
        End Using
    End Sub

    <Fact>
    Public Sub CancelRestoresTheStartValues()
        Using frame As CFrame = StartOnline()
            Dim panel As Control = CUserDriver.Open(frame, "InstallationSetup")
            Press(panel, "Next")
            ' the frame's start size shows the picture and the wizard buttons without scrolling
            Dim area As Control = frame.DtmGUI.ApplicationArea
            For Each shown As Control In New Control() {CUserDriver.Find(Of PictureBox)(panel, "PictureBox1"), CUserDriver.WizardButton(panel, "Cancel")}
                ' Each control's rectangle is taken to screen coordinates and then to the
                ' application area's, so the check holds for controls nested at any depth.
                Assert.True(area.ClientRectangle.Contains(area.RectangleToClient(shown.RectangleToScreen(shown.ClientRectangle))))
            Next
            ' A typed value goes into the data model at once, before any Next.
            Type(CUserDriver.Prm(panel, "Tank height"), "20")
            Assert.Equal("20", frame.Dtm.Parameter("TANK_HEIGHT").Value)
            ' Cancel puts back the value from when the wizard started and clears its Modified
            ' flag, so nothing is left to write.
            Press(panel, "Cancel")
            Assert.Equal("12.5", frame.Dtm.Parameter("TANK_HEIGHT").Value)
            Assert.False(frame.Dtm.Parameter("TANK_HEIGHT").ParameterFlags.HasFlag(MIDETRA.DTM.PrivateFunctions.TParameterFlags.Modified))
            ' a value left invalid through Back is checked again when the device is read
            Press(panel, "Next")
            Type(CUserDriver.Prm(panel, "Tank height"), "41")
            ' Back returns to the start page with 41 still typed, and the panel may close from
            ' there.
            Press(panel, "Back")
            Assert.True(frame.Dtm.ClosePanel())
            frame.Dtm.ReadFromDevice()
            ' The read clears every flag of TANK_HEIGHT, including those left behind by the
            ' invalid value.
            CUserDriver.PumpUntil(Function() frame.Dtm.Parameter("TANK_HEIGHT").ParameterFlags = MIDETRA.DTM.PrivateFunctions.TParameterFlags.None)
        End Using
    End Sub

    ''' <summary>Steps a current output setup from its output function page to its summary, with a_Function from 5 to 50.</summary>
    Private Shared Sub StepThroughOutputSetup(ByVal a_Panel As Control, ByVal a_Function As String)
        Choose(CUserDriver.Prm(a_Panel, "Output function"), a_Function)
        Press(a_Panel, "Next")
        ' Only the chosen function's range fields are shown, and the level fields stay hidden.
        Assert.True(CUserDriver.Prm(a_Panel, a_Function & " at 20 mA").Visible)
        Assert.False(CUserDriver.Prm(a_Panel, "Level at 20 mA").Visible)
        Type(CUserDriver.Prm(a_Panel, a_Function & " at 4 mA"), "5")
        Type(CUserDriver.Prm(a_Panel, a_Function & " at 20 mA"), "50")
        Press(a_Panel, "Next")
        Assert.True(CUserDriver.Prm(a_Panel, "Output range").Visible)
        Press(a_Panel, "Next")
        ' The error output is chosen on the page after the output range.
        Choose(CUserDriver.Prm(a_Panel, "Error output"), "Hold last value")
        Assert.True(CUserDriver.Prm(a_Panel, "Error output").Visible)
        Press(a_Panel, "Next")
    End Sub

    <Fact>
    Public Sub CurrentOutputSetupWritesTheChosenRangePair()
        Using frame As CFrame = StartOnline(), driver As New CUserDriver()
            Dim panel As Control = CUserDriver.Open(frame, "CurrentOutputSetup")
            Press(panel, "Next")
            StepThroughOutputSetup(panel, "Flow")
            Assert.Contains("Output function|Flow|", Summary(panel))
            Assert.Contains("Error output|Hold last value|", Summary(panel))
            ' The output summary text is built before the store question, in the same
            ' "name:value:unit;" form as the installation summary. The 4 mA value shows with two
            ' decimals, while 50 shows as typed.
            Assert.StartsWith("Output function:Flow: ;Flow at 4 mA:5.00:m3/h;Flow at 20 mA:50:m3/h;", frame.Dtm.Parameter("OUTPUT_SUMMARY").Value)
            driver.Answer(DialogResult.Yes)
            Press(panel, "Next")
            ' The wait is on SCALE_MAX_FLOW. The test then expects Flow as 5, 5 as SCALE_MIN_FLOW,
            ' and Hold last value as 2, its position in the error output list.
            CUserDriver.PumpUntil(Function() m_Device.Value("SCALE_MAX_FLOW") = "50")
            Assert.Equal("5", m_Device.Value("OUTPUT_FUNCTION"))
            Assert.Equal("5", m_Device.Value("SCALE_MIN_FLOW"))
            Assert.Equal("2", m_Device.Value("ERROR_OUTPUT"))
        End Using
    End Sub

    <Fact>
    Public Sub OfflineStayingOnTheSummaryLeavesTheWizardGoingOn()
        ' StartFrame without a device leaves the frame offline, so no write can reach a device.
        Using frame As CFrame = CDtmStartTests.StartFrame(), driver As New CUserDriver()
            For Each id As String In New String() {"InstallationSetup", "CurrentOutputSetup"}
                Dim panel As Control = CUserDriver.Open(frame, id)
                Press(panel, "Next")
                If id = "InstallationSetup" Then
                    Type(CUserDriver.Prm(panel, "Tank height"), "14")
                    ' After the tank height, six presses reach the summary page, as they do in the
                    ' complete setup.
                    For i As Integer = 1 To 6
                        Press(panel, "Next")
                    Next
                Else
                    StepThroughOutputSetup(panel, "Volume")
                End If
                ' offline the values can only stay in the database: Yes stays on the summary
                driver.Answer(DialogResult.Yes)
                ' Here Yes only stores the values in the database, which the last message says,
                ' and the wizard stays on its summary.
                Press(panel, "Next")
                Assert.Equal(CUserDriver.Translated(frame, "msg_DataStoredInDBOnly"), driver.Messages(driver.Messages.Count - 1))
                Assert.NotEmpty(Summary(panel))
                ' Back is pressed until the start page disables it. Next is still enabled there,
                ' so the wizard can go on, and the panel may close.
                While CUserDriver.WizardButton(panel, "Back").Enabled
                    Press(panel, "Back")
                End While
                Assert.True(CUserDriver.WizardButton(panel, "Next").Enabled)
                Assert.True(frame.Dtm.ClosePanel())
            Next
        End Using
    End Sub

    <Fact>
    Public Sub UploadThenTheSameStepsAndAWriteProtectedDeviceRefuses()
        Using frame As CFrame = StartOnline(), driver As New CUserDriver()
            Dim panel As Control = CUserDriver.Open(frame, "CurrentOutputSetup2")
            ' The device values change after the panel opens but before Next, so only the upload
            ' can bring them into the data model.
            m_Device.Value("TANK_HEIGHT") = "13"
            m_Device.Value("SCALE_MAX_MASS") = "77"
            Press(panel, "Next")
            Dim upload As PrFunc_ha45d001.CProgressBar = CUserDriver.Find(Of PrFunc_ha45d001.CProgressBar)(panel, "UploadProgressBar")
            Assert.True(upload.Visible)
            ' The upload has finished when its progress bar reaches 100.
            CUserDriver.PumpUntil(Function() upload.Value = 100)
            Assert.Equal("13", frame.Dtm.Parameter("TANK_HEIGHT").Value)
            Press(panel, "Next")
            ' the upload reads every value the pages show
            Choose(CUserDriver.Prm(panel, "Output function"), "Mass")
            Press(panel, "Next")
            ' The uploaded 77 shows on the mass page with two decimals.
            Assert.Equal("77.00", CUserDriver.Find(Of TextBox)(CUserDriver.Prm(panel, "Mass at 20 mA"), "TextBox1").Text)
            Press(panel, "Back")
            StepThroughOutputSetup(panel, "Flow")
            Assert.Contains("Flow at 4 mA|5.00|m3/h", Summary(panel))
            ' Write protection is turned on in the device only after the steps. The store answer
            ' then leads to a refusal message, and SCALE_MAX_FLOW keeps the "10" set by
            ' StartOnline.
            m_Device.Value("WRITE_PROTECTION") = "1"
            driver.Answer(DialogResult.Yes)
            Press(panel, "Next")
            CUserDriver.PumpUntil(Function() driver.Messages.Count = 2)
            Assert.Equal(CUserDriver.Translated(frame, "msg_WriteProtectModeSupervisor"), driver.Messages(1))
            Assert.Equal("10", m_Device.Value("SCALE_MAX_FLOW"))
            ' again, and Cancel after the upload: the values the upload read are back and the wizard closes
            Assert.True(frame.Dtm.ClosePanel())
            panel = CUserDriver.Open(frame, "CurrentOutputSetup2")
            m_Device.Value("OUTPUT_FUNCTION") = "2"
            m_Device.Value("SCALE_MAX_DIST") = "11"
            ' This second upload reads OUTPUT_FUNCTION 2 and SCALE_MAX_DIST 11.
            Press(panel, "Next")
            upload = CUserDriver.Find(Of PrFunc_ha45d001.CProgressBar)(panel, "UploadProgressBar")
            CUserDriver.PumpUntil(Function() upload.Value = 100)
            ' back on the start page, the wizard goes on
            Press(panel, "Back")
            Assert.True(CUserDriver.WizardButton(panel, "Next").Enabled)
            Press(panel, "Next")
            CUserDriver.PumpUntil(Function() upload.Value = 100)
            Press(panel, "Next")
            Press(panel, "Next")
            ' With the uploaded function 2, the range page shows the level fields, and typing 3
            ' sets SCALE_MIN at once.
            Type(CUserDriver.Prm(panel, "Level at 4 mA"), "3")
            Assert.Equal("3", frame.Dtm.Parameter("SCALE_MIN").Value)
            ' Cancel after an upload goes back to the uploaded values. SCALE_MIN returns to 0,
            ' while OUTPUT_FUNCTION and SCALE_MAX_DIST stay at 2 and 11 without the Modified flag.
            Press(panel, "Cancel")
            Assert.Equal("0", frame.Dtm.Parameter("SCALE_MIN").Value)
            Assert.Equal(New String() {"2", "11"}, New String() {frame.Dtm.Parameter("OUTPUT_FUNCTION").Value, frame.Dtm.Parameter("SCALE_MAX_DIST").Value})
            Assert.False(frame.Dtm.Parameter("OUTPUT_FUNCTION").ParameterFlags.HasFlag(MIDETRA.DTM.PrivateFunctions.TParameterFlags.Modified))
            Assert.True(frame.Dtm.ClosePanel())
        End Using
    End Sub

    <Fact>
    Public Sub CompleteSetupRunsBothWizardsAndEndsWithBothSummaries()
        Using frame As CFrame = StartOnline(), driver As New CUserDriver()
            Dim panel As Control = CUserDriver.Open(frame, "CompleteSetup")
            Press(panel, "Next")
            ' 15 is typed on the tank height page, and six presses then reach the installation
            ' summary.
            Type(CUserDriver.Prm(panel, "Tank height"), "15")
            For i As Integer = 1 To 6
                Press(panel, "Next")
            Next
            Assert.Contains("Tank height|15|m", Summary(panel))
            driver.Answer(DialogResult.Yes)
            Press(panel, "Next")
            ' The wait ends once the tank height has been written and the output wizard's page
            ' holds an Output function parameter.
            CUserDriver.PumpUntil(Function() m_Device.Value("TANK_HEIGHT") = "15" AndAlso CUserDriver.Prm(panel, "Output function") IsNot Nothing)
            ' Next leaves the output wizard's start page.
            Press(panel, "Next")
            StepThroughOutputSetup(panel, "Volume")
            driver.Answer(DialogResult.Yes)
            Press(panel, "Next")
            ' After the second write, both summaries stand on the page, each with its own header
            ' label; the wait ends when there are two headers.
            CUserDriver.PumpUntil(Function() m_Device.Value("SCALE_MAX_VOL") = "50" AndAlso panel.Controls.Find("lblHeader", True).Length = 2)
            Dim headers As New List(Of String)
            For Each header As Control In panel.Controls.Find("lblHeader", True)
                headers.Add(header.Text.Trim())
            Next
            Assert.Contains(CUserDriver.Translated(frame, "InstallationSetupSummary"), headers)
            Assert.Contains(CUserDriver.Translated(frame, "OutputSetupSummary"), headers)
            ' The visible lists of the two summaries hold twelve rows together.
            Assert.Equal(12, Summary(panel).Count)
            Assert.True(frame.Dtm.ClosePanel())
            ' Cancel in a wizard ends the complete setup
            panel = CUserDriver.Open(frame, "CompleteSetup")
            Press(panel, "Next")
            ' Cancel in the first wizard ends the complete setup, and the page is still waited on
            ' for both summary headers before it closes.
            Press(panel, "Cancel")
            CUserDriver.PumpUntil(Function() panel.Controls.Find("lblHeader", True).Length = 2)
            Assert.True(frame.Dtm.ClosePanel())
        End Using
    End Sub

End Class
