Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports HartDevice
Imports Frame

''' <summary>The device trend (recording, playback, views), its frame-message flag and export/import, on the simulated device.</summary>
Public Class CTrendTests
    Implements IDisposable

    ''' <summary>
    ''' The simulated device that every frame in these tests talks to; a test sets its values, such
    ''' as REFLECTION, before starting the frame so the recorded blocks carry them.
    ''' </summary>
    Private m_Device As New CHartDevice()
    ''' <summary>
    ''' A folder of its own under the temp path, unique through a GUID in "N" form (32 hex digits,
    ''' no hyphens), so recorded .dat files never meet those of another run; the constructor creates
    ''' it and Dispose removes it.
    ''' </summary>
    Private m_Dir As String = Path.Combine(Path.GetTempPath(), "trend" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(m_Dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Deletes recursively, which also removes the .dat files and the folder that one test
        ' creates under a file name.
        Directory.Delete(m_Dir, True)
    End Sub

    Private Function StartTrend() As CFrame
        ' Brings the frame online before opening DeviceTrend; a test that must set a parameter
        ' between these two steps calls them itself instead.
        Dim frame As CFrame = CDtmStartTests.StartOnline(m_Device)
        frame.Dtm.OpenFunction("DeviceTrend")
        Return frame
    End Function

    Private Shared Function Blocks(ByVal a_Frame As CFrame) As Integer
        ' Parses the block count the panel shows, so it reads what a user would see rather than
        ' the file.
        Return CInt(CUserDriver.Find(Of TextBox)(a_Frame, "tbx_NoOfBlocks").Text)
    End Function

    ''' <summary>
    ''' Records until the file holds a_Blocks analysis blocks and stops then, as a user watching the
    ''' block count would: the click comes from a timer, which the window handles only between the device's answers.
    ''' </summary>
    Private Shared Sub Record(ByVal a_Frame As CFrame, ByVal a_Blocks As Integer)
        ' Found once, before recording starts, so each timer tick only reads its text.
        Dim count As TextBox = CUserDriver.Find(Of TextBox)(a_Frame, "tbx_NoOfBlocks")
        ' A Tick event means a Windows Forms timer: its ticks run on the message loop, here during
        ' the PumpUntil below, not on a thread of their own.
        Using hand As New Timer() With {.Interval = 50}
            AddHandler hand.Tick, Sub(sender, e)
                                      ' The check uses >= so a count that jumps past the target
                                      ' still stops; e.g. with a_Blocks = 2, ticks seeing 0 or 1
                                      ' do nothing and the first seeing 2 or more clicks Stop, and
                                      ' later ticks click again until the timer is disposed.
                                      If CInt(count.Text) >= a_Blocks Then CUserDriver.Find(Of Button)(a_Frame, "btn_Stop").PerformClick()
                                  End Sub
            hand.Start()
            ' Starting the recording shows the file dialog, which takes the name the caller queued
            ' with AnswerFile.
            CUserDriver.Find(Of CheckBox)(a_Frame, "chk_Record").Checked = True
            ' The panel unchecking chk_Record is the sign that the stop took effect; 30 s allows
            ' for the device's answers, and a timeout fails the test.
            CUserDriver.PumpUntil(Function() Not CUserDriver.Find(Of CheckBox)(a_Frame, "chk_Record").Checked, 30000)
        End Using
        ' Gives the window 100 ms of message handling after the stop before the caller reads the
        ' panel.
        CUserDriver.Pump(100)
    End Sub

    <Fact>
    Public Sub FrameMessagesAreSuppressedWhileTheTrendIsOpen()
        ' Both resources are disposed at End Using, the driver before the frame, as with nested
        ' Using blocks.
        Using frame As CFrame = StartTrend(), driver As New CUserDriver()
            ' The flag is "1" while the trend is open; with the device disconnected, a read then
            ' must show no box, and once ClosePanel succeeds the same read must show exactly one.
            Assert.Equal("1", frame.Dtm.Parameter("SUPPRESS_FRAME_MESSAGES").Value)
            m_Device.Connected = False
            frame.Dtm.ReadFromDevice()
            CUserDriver.Pump(500)
            ' 500 ms of pumping gives a box time to appear; Messages also collects the window's
            ' unhandled exceptions.
            Assert.Empty(driver.Messages)
            Assert.True(frame.Dtm.ClosePanel())
            Assert.Equal("0", frame.Dtm.Parameter("SUPPRESS_FRAME_MESSAGES").Value)
            frame.Dtm.ReadFromDevice()
            CUserDriver.PumpUntil(Function() driver.Messages.Count = 1)
        End Using
    End Sub

    <Fact>
    Public Sub RecordsThenLoadsAndStepsThroughTheBlocks()
        Using frame As CFrame = StartTrend(), driver As New CUserDriver()
            driver.AnswerFile(Path.Combine(m_Dir, "run.dat"))
            Record(frame, 2)
            Dim n As Integer = Blocks(frame)
            Dim block As TextBox = CUserDriver.Find(Of TextBox)(frame, "tbx_ActualBlock")
            ' Once Record returns, the DTM parameter shows the recording stopped.
            Assert.Equal("0", frame.Dtm.Parameter("TREND_RECORDING").Value)
            ' a second recording asks whether to append to the file
            driver.Answer(DialogResult.Yes)
            ' Asking for n + 1 forces at least one more block into the file; the Yes queued above
            ' answers the append question, the one box counted next.
            Record(frame, n + 1)
            Assert.Equal(1, driver.Messages.Count)
            ' Read again because the stop may land after more than n + 1 blocks.
            n = Blocks(frame)
            driver.AnswerFile(Path.Combine(m_Dir, "run.dat"))
            CUserDriver.Find(Of Button)(frame, "btn_LoadFile").PerformClick()
            ' Loading leaves the cursor on the last block.
            Assert.Equal(n.ToString(), block.Text)
            CUserDriver.Find(Of Button)(frame, "btn_First").PerformClick()
            Assert.Equal("1", block.Text)
            ' On the first block there is nothing before it, so Previous is disabled.
            Assert.False(CUserDriver.Find(Of Button)(frame, "btn_Previous").Enabled)
            CUserDriver.Find(Of Button)(frame, "btn_Next").PerformClick()
            Assert.Equal("2", block.Text)
            CUserDriver.Find(Of Button)(frame, "btn_Previous").PerformClick()
            Assert.Equal("1", block.Text)
            CUserDriver.Find(Of Button)(frame, "btn_Last").PerformClick()
            Assert.Equal(n.ToString(), block.Text)
            ' playback runs from the first block to the last and releases its button there
            CUserDriver.Find(Of Button)(frame, "btn_First").PerformClick()
            ' A small interval keeps playback within PumpUntil's default 10 s timeout.
            CUserDriver.Find(Of NumericUpDown)(frame, "nud_PlaybackInterval").Value = 0.1D
            CUserDriver.Find(Of CheckBox)(frame, "chk_Play").Checked = True
            ' Playback ending shows as the panel unchecking chk_Play.
            CUserDriver.PumpUntil(Function() Not CUserDriver.Find(Of CheckBox)(frame, "chk_Play").Checked)
            Assert.Equal(n.ToString(), block.Text)
            ' closing with data asks: No keeps the trend
            driver.Answer(DialogResult.No)
            ' With No, ClosePanel returns False and the panel stays open.
            Assert.False(frame.Dtm.ClosePanel())
            ' while it records, Yes stops the recording and leaves for the node chosen in the tree
            driver.Answer(DialogResult.Yes)
            ' Starting again raises the append question, which takes the Yes queued just before;
            ' the next Yes is left for the closing question.
            CUserDriver.Find(Of CheckBox)(frame, "chk_Record").Checked = True
            ' Waits until at least one new block exists, so the panel is left while a recording
            ' really runs.
            CUserDriver.PumpUntil(Function() Blocks(frame) > n, 30000)
            driver.Answer(DialogResult.Yes)
            Dim tree As TreeView = frame.DtmGUI.NavigationArea.TreeView
            Dim node As TreeNode = tree.Nodes.Find("ServicePassword", True)(0)
            node.EnsureVisible()
            ' The point lies 4 px inside the node's bounds, read after EnsureVisible has scrolled
            ' it into view; left button, one click, no wheel delta.
            Dim click As New MouseEventArgs(MouseButtons.Left, 1, node.Bounds.X + 4, node.Bounds.Y + 4, 0)
            ' Raise calls the tree's protected OnMouseDown and OnMouseUp through reflection, so
            ' the tree handles them as a user's click.
            CUserDriver.Raise(tree, "MouseDown", click)
            CUserDriver.Raise(tree, "MouseUp", click)
            CUserDriver.Pump(100)
            ' Comparing both values as one array shows both on a failure: the node is selected and
            ' the panel opened for it.
            Assert.Equal(New Object() {"ServicePassword", "CServicePassword"}, New Object() {tree.SelectedNode.Name, TypeName(frame.Dtm.OpenPanel)})
            ' Four boxes: two append questions and two closing questions.
            Assert.Equal(4, driver.Messages.Count)
        End Using
    End Sub

    <Fact>
    Public Sub AFileThatCannotBeWrittenIsToldAndCountsNoBlock()
        ' a name that a folder already holds
        Dim file As String = Path.Combine(m_Dir, "taken.dat")
        ' A folder under the .dat name makes writing the file fail.
        Directory.CreateDirectory(file)
        Using frame As CFrame = StartTrend(), driver As New CUserDriver()
            driver.AnswerFile(file)
            CUserDriver.Find(Of CheckBox)(frame, "chk_Record").Checked = True
            ' Waits for the single box telling of the failed write.
            CUserDriver.PumpUntil(Function() driver.Messages.Count = 1)
            ' Five more seconds of recording must still add no block.
            CUserDriver.Pump(5000)
            Assert.Equal(0, Blocks(frame))
            ' Stops the recording before the frame is disposed.
            CUserDriver.Find(Of Button)(frame, "btn_Stop").PerformClick()
        End Using
    End Sub

    <Fact>
    Public Sub LoadingASecondFileShowsItsOwnTimeStamps()
        Using frame As CFrame = StartTrend(), driver As New CUserDriver()
            driver.AnswerFile(Path.Combine(m_Dir, "a.dat"))
            Record(frame, 2)
            Dim n As Integer = Blocks(frame)
            ' after clearing, the second recording goes to a new file
            CUserDriver.Find(Of Button)(frame, "btn_ClearAllData").PerformClick()
            driver.AnswerFile(Path.Combine(m_Dir, "b.dat"))
            ' The same target as the first recording; the check below also proves the stop came
            ' before a further block.
            Record(frame, n)
            Assert.Equal(n, Blocks(frame))
            ' The open panel cast to the container interface gives the loaded blocks and time
            ' stamps directly.
            Dim trend As PrFunc_ha45d001.IDeviceTrendContainer = CType(frame.Dtm.OpenPanel, PrFunc_ha45d001.IDeviceTrendContainer)
            driver.AnswerFile(Path.Combine(m_Dir, "a.dat"))
            CUserDriver.Find(Of Button)(frame, "btn_LoadFile").PerformClick()
            ' The time stamp of a.dat's last block, index n - 1 since indexes start at 0.
            Dim lastA As Date = trend.GetTimeStamp(n - 1)
            driver.AnswerFile(Path.Combine(m_Dir, "b.dat"))
            CUserDriver.Find(Of Button)(frame, "btn_LoadFile").PerformClick()
            Assert.Equal(n, trend.Count)
            ' b.dat was recorded after a.dat, so its first stamp is later than a's last only if
            ' the second load replaced the stamps.
            Assert.True(trend.GetTimeStamp(0) > lastA)
        End Using
    End Sub

    <Fact>
    Public Sub LevelTrendOpenedAfterRecordingShowsMetres()
        Using frame As CFrame = CDtmStartTests.StartOnline(m_Device), driver As New CUserDriver()
            ' Set before the function opens, which is why StartTrend is not used here.
            frame.Dtm.Parameter("TREND_LENGTH_DISPLAY").Value = "0"
            frame.Dtm.OpenFunction("DeviceTrend")
            driver.AnswerFile(Path.Combine(m_Dir, "m.dat"))
            Record(frame, 2)
            Dim container As Object = frame.Dtm.OpenPanel
            ' ctm_TrendSelection is a nonpublic instance property, read through reflection; its
            ' items open the trend views.
            Dim menu As ContextMenu = CType(container.GetType().GetProperty("ctm_TrendSelection", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(container), ContextMenu)
            For Each entry As MenuItem In menu.MenuItems
                ' Items with a submenu are not clicked themselves; their children are, while a
                ' top-level item without children is clicked as it is.
                For Each item As MenuItem In If(entry.IsParent, entry.MenuItems.Cast(Of MenuItem)().ToArray(), {entry})
                    item.PerformClick()
                Next
            Next
            CUserDriver.Pump(300)
            ' The first recorded block, against which the chart is checked.
            Dim first As PrFunc_ha45d001.CDeviceTrendStructures.SNumericalData = CType(container, PrFunc_ha45d001.IDeviceTrendContainer).GetNumericalData(0)
            ' Picks the view whose trend control's first child is a CLvlDistTrend.
            Dim view As Form = CUserDriver.Find(Of Panel)(frame, "pnl_TrendArea").Controls.OfType(Of Form)().First(Function(f) f.Controls.Find("pnl_TrendControl", True)(0).Controls(0).GetType().Name = "CLvlDistTrend")
            ' valLevel is in mm (the mm check in the views test compares it unscaled), so dividing
            ' by 1000 gives metres: 3200 mm becomes 3.2.
            Dim chart As C1.Win.C1Chart.C1Chart = CType(view.Controls.Find("C1Chart1", True)(0), C1.Win.C1Chart.C1Chart)
            ' level 3.2 m in a 12.5 m tank, shown in metres
            Assert.Equal(Of Object)({"[m]", CDbl(first.valLevel) / 1000, 12.5}, {chart.ChartArea.AxisY.Text.Substring(chart.ChartArea.AxisY.Text.IndexOf("["c)), chart.ChartGroups(0).ChartData.SeriesList(0).Y(0), chart.ChartArea.AxisY.ScrollBar.Max})
        End Using
    End Sub

    <Fact>
    Public Sub EachViewOpensFromTheTrendMenuAndShowsAValueOfTheRecordedBlocks()
        m_Device.Value("REFLECTION") = "65"
        Using frame As CFrame = StartTrend(), driver As New CUserDriver()
            ' the views open before any block, take the blocks in as they come and as the cursor goes to the last
            Dim container As Object = frame.Dtm.OpenPanel
            Dim menu As ContextMenu = CType(container.GetType().GetProperty("ctm_TrendSelection", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(container), ContextMenu)
            For Each entry As MenuItem In menu.MenuItems
                For Each item As MenuItem In If(entry.IsParent, entry.MenuItems.Cast(Of MenuItem)().ToArray(), {entry})
                    item.PerformClick()
                    ' A view's item is disabled once clicked, so each view opens only once.
                    Assert.False(item.Enabled)
                Next
            Next
            CUserDriver.Pump(100)
            driver.AnswerFile(Path.Combine(m_Dir, "views.dat"))
            Record(frame, 3)
            driver.AnswerFile(Path.Combine(m_Dir, "views.dat"))
            ' Loading the file, then stepping to the first and the last block, makes every view
            ' follow the cursor to the last block.
            CUserDriver.Find(Of Button)(frame, "btn_LoadFile").PerformClick()
            CUserDriver.Find(Of Button)(frame, "btn_First").PerformClick()
            CUserDriver.Find(Of Button)(frame, "btn_Last").PerformClick()
            CUserDriver.Pump(300)
            Dim trend As PrFunc_ha45d001.IDeviceTrendContainer = CType(container, PrFunc_ha45d001.IDeviceTrendContainer)
            ' The last block, at index Count - 1.
            Dim last As PrFunc_ha45d001.CDeviceTrendStructures.SNumericalData = trend.GetNumericalData(trend.Count - 1)
            ' the device measures from its own state: 3.2 m of 12.5 m at 10 m³ per m (32 m³, ullage 93 m³, in l), its reflection and loop current
            Assert.Equal(New Double() {32000, 93000, 65, 12}, New Double() {last.valVolume, last.valUllage, last.valReflection, last.valCurrent})
            Dim signal() As Byte = trend.GetAnalogSignal(trend.Count - 1).sigField
            Dim es() As Byte = trend.EmptySpectrum.EmptySpectrumData
            ' Reads an array as two-byte UInt16 values in BitConverter's byte order and returns
            ' the largest; integer division drops an odd last byte, so 6 bytes give offsets 0, 2
            ' and 4.
            Dim peak As Func(Of Byte(), Double) = Function(a) Enumerable.Range(0, a.Length \ 2).Max(Function(i) BitConverter.ToUInt16(a, i * 2))
            ' Every form inside the trend area, each holding one view.
            Dim views = CUserDriver.Find(Of Panel)(frame, "pnl_TrendArea").Controls.OfType(Of Form)().ToList()
            Dim checkedViews As New List(Of String)
            For Each view As Form In views
                Dim chart As C1.Win.C1Chart.C1Chart = CType(view.Controls.Find("C1Chart1", True)(0), C1.Win.C1Chart.C1Chart)
                Dim y As C1.Win.C1Chart.ChartDataArray = chart.ChartGroups(0).ChartData.SeriesList(0).Y
                Dim name As String = view.Controls.Find("pnl_TrendControl", True)(0).Controls(0).GetType().Name
                Select Case name
                    ' valVolume is in litres, so times 0.001 gives m3 with at most three decimals:
                    ' 32000 becomes "32".
                    Case "CMeasurementValues" : Assert.Equal("Volume [" & (CDbl(last.valVolume) * 0.001).ToString("0.###") & " m3]", chart.ChartLabels.LabelsCollection(2).Text)
                    Case "CLvlDistTrend" : Assert.Equal(Of Object)({CDbl(last.valLevel), "[mm]"}, {y(y.Length - 1), chart.ChartArea.AxisY.Text.Substring(chart.ChartArea.AxisY.Text.IndexOf("["c))})
                    ' The conversion view shows volume in m3: 32000 l / 1000 = 32.
                    Case "CConversionTrend" : Assert.Equal(Of Object)({CDbl(last.valVolume) / 1000, "[m3]"}, {y(y.Length - 1), chart.ChartArea.AxisY.Text.Substring(chart.ChartArea.AxisY.Text.IndexOf("["c))})
                    Case "CReflectionTrend" : Assert.Equal(last.valReflection, y(y.Length - 1))
                    Case "CCurrentOutputTrend" : Assert.Equal(last.valCurrent, y(y.Length - 1))
                    ' These charts plot the last block's signal, so their maximum equals the
                    ' signal's peak.
                    Case "CTankOverview", "CTimeSignal" : Assert.Equal(peak(signal), y.Cast(Of Double)().Max())
                        ' the tank beside the spectrum shows the measured distance
                        If name = "CTankOverview" Then Assert.EndsWith(last.valDistance & " mm", CType(view.Controls.Find("TankDiagram1", True)(0), PrFunc_ha45d001.ExternalControls.TankDiagram).TankPix.ToolTipText)
                    Case "CEmptySpectrum" : Assert.Equal(peak(es), y.Cast(Of Double)().Max())
                    ' A view not named here fails the test with its name.
                    Case Else : Assert.Fail(name)
                End Select
                checkedViews.Add(name)
            Next
            ' With eight names in the Case list and Case Else failing, eight distinct names mean
            ' each view was found.
            Assert.Equal(8, checkedViews.Distinct().Count())
            Assert.Empty(driver.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub ExportImport_WritesTheDtmDataToAFileAndReadsItBack()
        Using frame As CFrame = CDtmStartTests.StartFrame(m_Device), driver As New CUserDriver()
            frame.SetOnline(False)
            Dim file As String = Path.Combine(m_Dir, "export.dat")
            ' The device's empty spectrum is copied into the DTM so the export writes it.
            Dim es As String = m_Device.Value("EMPTY_SPECTRUM")
            frame.Dtm.Parameter("TANK_HEIGHT").Value = "7.5"
            frame.Dtm.Parameter("ES_DATA").Value = es
            ' Grant sets SERVICE_UNLOCKED to "1" and runs the tree rules again, so ExportImport
            ' can open.
            CUserDriver.Grant(frame, "SERVICE_UNLOCKED")
            frame.Dtm.OpenFunction("ExportImport")
            driver.AnswerFile(file)
            CUserDriver.Find(Of Button)(frame, "btn_Export").PerformClick()
            ' a file from elsewhere: a correction factor of 1.02 in its configuration (78 bytes after the tag)
            Dim bytes() As Byte = IO.File.ReadAllBytes(file)
            ' ASCII decoding maps each byte to one character, so the tag's index is also its byte
            ' offset; the single 1.02 overwrites four bytes at tag + 78.
            BitConverter.GetBytes(1.02F).CopyTo(bytes, Text.Encoding.ASCII.GetString(bytes).IndexOf("LT-101") + 78)
            IO.File.WriteAllBytes(file, bytes)
            ' into a DTM in feet: the file's lengths in metres come as they are, the others are converted once
            Assert.True(frame.Dtm.ClosePanel())
            Assert.Equal("0", frame.Dtm.Parameter("UNIT_EXCLUSION").Value)
            frame.Dtm.Parameter("LENGTH_UNIT").Value = "44"
            frame.Dtm.Parameter("LENGTH_UNIT_OLD").Value = "44"
            frame.Dtm.Parameter("LENGTH_SCALE_UNIT").Value = "44"
            frame.Dtm.Parameter("ANTENNA_EXTENSION").Value = "1"
            frame.Dtm.Parameter("SCALE_MAX_DIST").Value = "1"
            frame.Dtm.Parameter("TANK_HEIGHT").Value = "3"
            ' Changes the last four characters so the check below shows that importing brings back
            ' the DTM's own tail of the spectrum.
            frame.Dtm.Parameter("ES_DATA").Value = es.Substring(0, es.Length - 4) & "0102"
            frame.Dtm.OpenFunction("ExportImport")
            driver.AnswerFile(file)
            CUserDriver.Find(Of Button)(frame, "btn_Import").PerformClick()
            ' The exported tank height of 7.5 comes back in metres as it was written.
            Assert.Equal(New String() {"45", "7.5", "m"}, New String() {frame.Dtm.Parameter("LENGTH_UNIT").Value, frame.Dtm.Parameter("TANK_HEIGHT").Value, frame.Dtm.Parameter("TANK_HEIGHT").Unit})
            ' Values set to 1 in feet become 1 × 0.3048 = 0.3048 m, converted once, not twice.
            Assert.Equal(New Double() {10, 0.3048, 0.3048}, New Double() {frame.Dtm.Parameter("SCALE_MAX").DoubleValue, frame.Dtm.Parameter("ANTENNA_EXTENSION").DoubleValue, frame.Dtm.Parameter("SCALE_MAX_DIST").DoubleValue})
            ' The conversion marks the parameter as modified.
            Assert.Equal(MIDETRA.DTM.PrivateFunctions.TParameterFlags.Modified, frame.Dtm.Parameter("ANTENNA_EXTENSION").ParameterFlags)
            ' the file keeps the spectrum from its 5th byte on: the DTM's spectrum keeps its source and type
            Assert.Equal(es, frame.Dtm.Parameter("ES_DATA").Value)
            ' the DTM's constants stay
            Assert.Equal(New String() {"0", "1"}, New String() {frame.Dtm.Parameter("CONST_0").Value, frame.Dtm.Parameter("CONST_1").Value})
            ' No answer was queued, so both boxes got their first button.
            Assert.Equal(2, driver.Messages.Count)
        End Using
    End Sub

    <Fact>
    Public Sub AFileWithBadBlocksAsksWhetherToGoOn()
        Using frame As CFrame = StartTrend(), driver As New CUserDriver()
            driver.AnswerFile(Path.Combine(m_Dir, "bad.dat"))
            Record(frame, 1)
            Dim bytes() As Byte = File.ReadAllBytes(Path.Combine(m_Dir, "bad.dat"))
            ' Cutting the last 100 bytes leaves the recorded block incomplete.
            File.WriteAllBytes(Path.Combine(m_Dir, "bad.dat"), bytes.Take(bytes.Length - 100).ToArray())
            ' No answers the question whether to go on.
            driver.Answer(DialogResult.No)
            driver.AnswerFile(Path.Combine(m_Dir, "bad.dat"))
            CUserDriver.Find(Of Button)(frame, "btn_LoadFile").PerformClick()
            Assert.Equal(1, driver.Messages.Count)
            ' After No, nothing is loaded, so the panel counts no block.
            Assert.Equal("0", Blocks(frame).ToString())
        End Using
    End Sub

End Class
