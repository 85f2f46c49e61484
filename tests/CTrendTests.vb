Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports HartDevice
Imports Frame

''' <summary>The device trend (recording, playback, views), its frame-message flag and export/import, on the simulated device.</summary>
Public Class CTrendTests
    Implements IDisposable

    Private m_Device As New CHartDevice()
    Private m_Dir As String = Path.Combine(Path.GetTempPath(), "trend" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(m_Dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(m_Dir, True)
    End Sub

    Private Function StartTrend() As CFrame
        Dim frame As CFrame = CDtmStartTests.StartOnline(m_Device)
        frame.Dtm.OpenFunction("DeviceTrend")
        Return frame
    End Function

    Private Shared Function Blocks(ByVal a_Frame As CFrame) As Integer
        Return CInt(CUserDriver.Find(Of TextBox)(a_Frame, "tbx_NoOfBlocks").Text)
    End Function

    ''' <summary>
    ''' Records until the file holds a_Blocks analysis blocks and stops then, as a user watching the
    ''' block count would (the device answers at once, so the reads follow one another without a pause).
    ''' </summary>
    Private Shared Sub Record(ByVal a_Frame As CFrame, ByVal a_Blocks As Integer)
        Dim count As TextBox = CUserDriver.Find(Of TextBox)(a_Frame, "tbx_NoOfBlocks")
        Dim stopAt As EventHandler = Sub(sender, e)
                                         If CInt(count.Text) >= a_Blocks Then CUserDriver.Find(Of Button)(a_Frame, "btn_Stop").PerformClick()
                                     End Sub
        AddHandler count.TextChanged, stopAt
        CUserDriver.Find(Of CheckBox)(a_Frame, "chk_Record").Checked = True
        CUserDriver.PumpUntil(Function() Not CUserDriver.Find(Of CheckBox)(a_Frame, "chk_Record").Checked, 30000)
        RemoveHandler count.TextChanged, stopAt
        CUserDriver.Pump(100)
    End Sub

    <Fact>
    Public Sub FrameMessagesAreSuppressedWhileTheTrendIsOpen()
        Using frame As CFrame = StartTrend(), driver As New CUserDriver()
            Assert.Equal("1", frame.Dtm.Parameter("SUPPRESS_FRAME_MESSAGES").Value)
            m_Device.Connected = False
            frame.Dtm.ReadFromDevice()
            CUserDriver.Pump(500)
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
            Assert.Equal("0", frame.Dtm.Parameter("TREND_RECORDING").Value)
            ' a second recording asks whether to append to the file
            driver.Answer(DialogResult.Yes)
            Record(frame, n + 1)
            Assert.Equal(1, driver.Messages.Count)
            n = Blocks(frame)
            driver.AnswerFile(Path.Combine(m_Dir, "run.dat"))
            CUserDriver.Find(Of Button)(frame, "btn_LoadFile").PerformClick()
            Assert.Equal(n.ToString(), block.Text)
            CUserDriver.Find(Of Button)(frame, "btn_First").PerformClick()
            Assert.Equal("1", block.Text)
            Assert.False(CUserDriver.Find(Of Button)(frame, "btn_Previous").Enabled)
            CUserDriver.Find(Of Button)(frame, "btn_Next").PerformClick()
            Assert.Equal("2", block.Text)
            CUserDriver.Find(Of Button)(frame, "btn_Previous").PerformClick()
            Assert.Equal("1", block.Text)
            CUserDriver.Find(Of Button)(frame, "btn_Last").PerformClick()
            Assert.Equal(n.ToString(), block.Text)
            ' playback runs from the first block to the last and releases its button there
            CUserDriver.Find(Of Button)(frame, "btn_First").PerformClick()
            CUserDriver.Find(Of NumericUpDown)(frame, "nud_PlaybackInterval").Value = 0.1D
            CUserDriver.Find(Of CheckBox)(frame, "chk_Play").Checked = True
            CUserDriver.PumpUntil(Function() Not CUserDriver.Find(Of CheckBox)(frame, "chk_Play").Checked)
            Assert.Equal(n.ToString(), block.Text)
            ' closing with data asks: No keeps the trend
            driver.Answer(DialogResult.No)
            Assert.False(frame.Dtm.ClosePanel())
            driver.Answer(DialogResult.Yes)
            Assert.True(frame.Dtm.ClosePanel())
            Assert.Equal(3, driver.Messages.Count)
        End Using
    End Sub

    <Fact>
    Public Sub EachViewOpensFromTheTrendMenuAndShowsTheCurrentBlock()
        Using frame As CFrame = StartTrend(), driver As New CUserDriver()
            driver.AnswerFile(Path.Combine(m_Dir, "views.dat"))
            Record(frame, 2)
            driver.AnswerFile(Path.Combine(m_Dir, "views.dat"))
            CUserDriver.Find(Of Button)(frame, "btn_LoadFile").PerformClick()
            Dim container As Object = frame.Dtm.OpenPanel
            Dim menu As ContextMenu = CType(container.GetType().GetProperty("ctm_TrendSelection", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(container), ContextMenu)
            For Each entry As MenuItem In menu.MenuItems
                For Each item As MenuItem In If(entry.IsParent, entry.MenuItems.Cast(Of MenuItem)().ToArray(), {entry})
                    item.PerformClick()
                    Assert.False(item.Enabled)
                Next
            Next
            CUserDriver.Find(Of Button)(frame, "btn_First").PerformClick()
            CUserDriver.Pump(300)
            Dim views = CUserDriver.Find(Of Panel)(frame, "pnl_TrendArea").Controls.OfType(Of Form)().ToList()
            Assert.Equal(8, views.Count)
            ' each shows block 1 (the measured values its time in the chart header)
            Assert.Equal("1", CUserDriver.Find(Of TextBox)(frame, "tbx_ActualBlock").Text)
            Dim stamp As String = Convert.ToString(CType(container, PrFunc_ha45d001.IDeviceTrendContainer).GetTimeStamp(0))
            Assert.Equal(stamp, CType(views.First(Function(v) v.Text = "Measured values").Controls.Find("C1Chart1", True)(0), C1.Win.C1Chart.C1Chart).Header.Text)
            Assert.Empty(driver.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub ExportImport_WritesTheDtmDataToAFileAndReadsItBack()
        Using frame As CFrame = CDtmStartTests.StartFrame(m_Device), driver As New CUserDriver()
            frame.SetOnline(False)
            frame.Dtm.Parameter("TANK_HEIGHT").Value = "7.5"
            frame.Dtm.Parameter("ES_DATA").Value = m_Device.Value("EMPTY_SPECTRUM")
            CUserDriver.Grant(frame, "SERVICE_UNLOCKED")
            frame.Dtm.OpenFunction("ExportImport")
            driver.AnswerFile(Path.Combine(m_Dir, "export.dat"))
            CUserDriver.Find(Of Button)(frame, "btn_Export").PerformClick()
            frame.Dtm.Parameter("TANK_HEIGHT").Value = "3"
            frame.Dtm.Parameter("ES_DATA").Value = ""
            driver.AnswerFile(Path.Combine(m_Dir, "export.dat"))
            CUserDriver.Find(Of Button)(frame, "btn_Import").PerformClick()
            Assert.Equal("7.5", frame.Dtm.Parameter("TANK_HEIGHT").Value)
            ' the file keeps the spectrum from its 5th byte on: size and data come back, source and type as 0
            Dim es As String = m_Device.Value("EMPTY_SPECTRUM")
            Assert.Equal(es.Substring(0, 4) & "0000" & es.Substring(8), frame.Dtm.Parameter("ES_DATA").Value)
            Assert.Equal(2, driver.Messages.Count)
        End Using
    End Sub

    <Fact>
    Public Sub AFileWithBadBlocksAsksWhetherToGoOn()
        Using frame As CFrame = StartTrend(), driver As New CUserDriver()
            driver.AnswerFile(Path.Combine(m_Dir, "bad.dat"))
            Record(frame, 1)
            Dim bytes() As Byte = File.ReadAllBytes(Path.Combine(m_Dir, "bad.dat"))
            File.WriteAllBytes(Path.Combine(m_Dir, "bad.dat"), bytes.Take(bytes.Length - 100).ToArray())
            driver.Answer(DialogResult.No)
            driver.AnswerFile(Path.Combine(m_Dir, "bad.dat"))
            CUserDriver.Find(Of Button)(frame, "btn_LoadFile").PerformClick()
            Assert.Equal(1, driver.Messages.Count)
            Assert.Equal("0", Blocks(frame).ToString())
        End Using
    End Sub

End Class
