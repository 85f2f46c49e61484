Imports System.IO
Imports System.Reflection
Imports HartDevice
Imports Frame

''' <summary>J34-J43: the device trend (recording, playback, views), its frame-message flag (J04) and export/import, on the simulated device.</summary>
Public Class CTrendTests
    Implements IDisposable

    Private m_Device As New CHartDevice()
    Private m_Dir As String = Path.Combine(Path.GetTempPath(), "trend" & Guid.NewGuid().ToString("N"))
    Private WithEvents m_FileTimer As New Windows.Forms.Timer() With {.Interval = 30}
    Private m_Files As New Queue(Of String)

    Public Sub New()
        Directory.CreateDirectory(m_Dir)
        m_FileTimer.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_FileTimer.Dispose()
        Directory.Delete(m_Dir, True)
    End Sub

    ''' <summary>The file name typed into the next file dialog ("" cancels it).</summary>
    Private Sub AnswerFile(ByVal a_Name As String)
        m_Files.Enqueue(If(a_Name = "", "", Path.Combine(m_Dir, a_Name)))
    End Sub

    ''' <summary>Answers Mono's file dialog as a user would: types the name and presses Open/Save (or Cancel).</summary>
    Private Sub m_FileTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_FileTimer.Tick
        For Each f As Form In Application.OpenForms
            If f.GetType().Name <> "DialogForm" OrElse Not f.Visible OrElse m_Files.Count = 0 Then Continue For
            Dim dlg As Object = f.GetType().GetField("owner", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f)
            Dim name As String = m_Files.Dequeue()
            Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic
            CType(GetType(FileDialog).GetField("fileNameComboBox", flags).GetValue(dlg), ComboBox).Text = name
            GetType(FileDialog).GetMethod(If(name = "", "OnClickCancelButton", "OnClickOpenSaveButton"), flags).Invoke(dlg, New Object() {Nothing, EventArgs.Empty})
            Exit For
        Next
    End Sub

    Private Function StartTrend() As CFrame
        Dim frame As CFrame = CDtmStartTests.StartFrame(m_Device)
        frame.Dtm.ReadFromDevice()
        CUserDriver.PumpUntil(Function() frame.Dtm.Parameter("DEVICE_READ_DONE").Value <> "")
        frame.Dtm.OpenFunction("DeviceTrend")
        Return frame
    End Function

    Private Shared Function Ctrl(Of T As Control)(ByVal a_Frame As CFrame, ByVal a_Name As String) As T
        Return CType(a_Frame.Dtm.OpenPanel.ExternControl.Controls.Find(a_Name, True)(0), T)
    End Function

    Private Shared Function Blocks(ByVal a_Frame As CFrame) As Integer
        Return CInt(Ctrl(Of TextBox)(a_Frame, "tbx_NoOfBlocks").Text)
    End Function

    ''' <summary>Records until the file holds at least a_Blocks analysis blocks, then stops.</summary>
    Private Shared Sub Record(ByVal a_Frame As CFrame, ByVal a_Blocks As Integer)
        Ctrl(Of CheckBox)(a_Frame, "chk_Record").Checked = True
        CUserDriver.PumpUntil(Function() Blocks(a_Frame) >= a_Blocks, 20000)
        Ctrl(Of Button)(a_Frame, "btn_Stop").PerformClick()
        CUserDriver.Pump(100)
    End Sub

    <Fact>
    Public Sub J04_FrameMessagesAreSuppressedWhileTheTrendIsOpen()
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

End Class
