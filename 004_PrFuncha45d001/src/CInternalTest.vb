' Runs a device self-test panel as a small state machine. The start button writes the activation
' argument. Each finished communication transaction then moves m_ActualState on: it polls the test
' status and counter, reads the error status, and finally shows error flags in two checkboxes.
' Device calls are asynchronous. SetState issues a request and disables the form, and the
' CommTransactionsFinished handlers pick the next step from the stored state. Closing is refused
' while a test is under way.
Option Strict Off
Option Explicit On 

Imports JALDETO.GUI
Imports JALDETO.GUI.Controls
Imports MIDETRA.DTM.PrivateFunctions
Imports System.ComponentModel


Friend Class CInternalTest

    ''' <summary>
    ''' These are positions in FunctionArguments, so the arguments given to the constructor must
    ''' come in this order.
    ''' </summary>
    Const ActivateTest_PrmIdx As Integer = 0
    Const TestStatus_PrmIdx As Integer = 1
    Const TestCnt_PrmIdx As Integer = 2
    Const ErrorStatus_PrmIdx As Integer = 3

    Private Enum eState As Integer
        NoAction = 0
        StartTest
        ReadTestStatus
        ReadTestResult
        ShowResult
    End Enum
    ''' <summary>
    ''' Holds the step whose device transaction is pending; both completion handlers read it to
    ''' decide what comes next.
    ''' </summary>
    Private m_ActualState As eState = eState.NoAction

    Public Sub New(ByVal a_args() As MIDETRA.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As MIDETRA.DTM.PrivateFunctions.IAppEnvironment)
        MyBase.New(a_args, a_env)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call

        'Load dictionary
        Translator.AddDictionaryFile("PrFunc_ha45d001")

        'Set language texts
        SetLanguage(a_env.Language)
    End Sub


    Public Sub New()

        'This is needed for Framework designtime support.

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        With ProgBar
            .PB_BackColor = Me.BackColor
            .PB_ForeColor = Color.Blue
            .lblPercent.ForeColor = Color.Black
            .Panel1.BorderStyle = BorderStyle.Fixed3D
        End With

    End Sub

    ''' <summary>
    ''' Only the idle and finished states may close. Mid-test the user gets a message and False is
    ''' returned, so the panel stays open.
    ''' </summary>
    Public Overrides Function Close() As Boolean
        If m_ActualState = eState.NoAction Or m_ActualState = eState.ShowResult Then
            MyBase.Dispose(True)
            Return MyBase.Close()
        End If
        With Me.Translator
            AppEnvironment.ShowMessage(.GetEntry("msg_MethodInProgress"), .GetEntry("Ctrl_InternalTest"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End With
        Return (False)
    End Function

#Region " Method for Transaltion"

    ''' <summary>
    ''' Exceptions are swallowed, so a failing translation leaves the panel usable with whatever
    ''' texts were already set.
    ''' </summary>
    Public Overrides Sub SetLanguage(ByVal a_lng As String)
        Try
            MyBase.SetLanguage(a_lng)
            With Me.Translator
                lblHeader.Text = .GetEntry("Ctrl_InternalTest")
                Me.btnStartTest.Text = .GetEntry("btnStartTest")
                cbxRomErr.Text = .GetEntry("txt_RomErr")
                cbxRamErr.Text = .GetEntry("txt_RamErr")
            End With
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region " Method for Device Communication "


    ''' <summary>
    ''' Runs the action for a state and then records it, so the completion handlers see the state
    ''' whose request is outstanding.
    ''' </summary>
    Private Sub SetState(ByVal a_state As eState)
        Select Case a_state
            Case eState.NoAction
                Me.Enabled = True
                ProgBar.Visible = False
            Case eState.StartTest
                ProgBar.SetValue(0, 0, 16)
                ProgBar.Visible = True
                ActivateTest()
            Case eState.ReadTestStatus
                ReadTestStatus()
            Case eState.ReadTestResult
                ReadTestResult()
            Case eState.ShowResult
                Me.Enabled = True
                Try
                    ' For example, an error status of 6 has bits &H2 and &H4 set, so both
                    ' checkboxes get checked. A value above 255 makes CByte throw, and the
                    ' checkboxes and progress bar are left as they were.
                    Dim ErrBits As Byte = CByte(FunctionArguments(ErrorStatus_PrmIdx).IntValue)
                    cbxRomErr.Checked = ((ErrBits And &H2) <> 0)
                    cbxRamErr.Checked = ((ErrBits And &H4) <> 0)
                    ProgBar.Visible = False
                Catch ex As Exception

                End Try
        End Select
        m_ActualState = a_state
    End Sub

    Private Sub ReadTestResult()
        Me.Enabled = False
        ReadFromDevice(FunctionArguments(ErrorStatus_PrmIdx))
    End Sub

    Private Sub ReadTestStatus()
        Me.Enabled = False
        ' Status and counter are read in one transaction, so the progress value and the running
        ' check come from the same poll.
        Dim Items(1) As IFunctionArgument
        Items(0) = FunctionArguments(TestStatus_PrmIdx)
        Items(1) = FunctionArguments(TestCnt_PrmIdx)
        ReadFromDevice(Items)
    End Sub

    Private Sub ActivateTest()
        Me.Enabled = False
        WriteToDevice(FunctionArguments(ActivateTest_PrmIdx))
    End Sub

    Private Sub btnStartTest_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStartTest.Click
        ' An empty communication item is taken to mean no device is connected, so no write is
        ' attempted.
        If FunctionArguments(ActivateTest_PrmIdx).CommunicationItem <> "" Then
            SetState(eState.StartTest)
        Else
            With Me.Translator
                AppEnvironment.ShowMessage(.GetEntry("msg_DeviceIsNotConnected"), .GetEntry("Ctrl_InternalTest"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            End With
        End If
    End Sub

    ''' <summary>
    ''' Re-enables the form before choosing the next step; each step that sends a request disables
    ''' it again.
    ''' </summary>
    Private Sub DeviceOperationFinished() Handles MyBase.CommTransactionsFinished
        Me.Enabled = True
        Select Case m_ActualState
            Case eState.NoAction
                SetState(eState.NoAction)
            Case eState.StartTest
                ProgBar.Value = 1
                SetState(eState.ReadTestStatus)
            Case eState.ReadTestStatus
                ' A status of -1 means the test is still running. The progress bar follows the
                ' counter (a counter of 3 gives 4), and the status is polled again without
                ' changing state.
                If FunctionArguments(TestStatus_PrmIdx).IntValue = -1 Then
                    ProgBar.Value = 1 + FunctionArguments(TestCnt_PrmIdx).IntValue
                    ReadTestStatus()
                Else
                    SetState(eState.ReadTestResult)
                End If
            Case eState.ReadTestResult
                SetState(eState.ShowResult)
            Case eState.ShowResult
        End Select
    End Sub

    Private Sub DeviceOperationFinishedWithError(ByVal a_args As MIDETRA.DTM.PrivateFunctions.ICommunicationItemEventArgs) Handles MyBase.CommTransactionsFinishedWithError
        Me.Enabled = True
        Select Case m_ActualState
            Case eState.ReadTestStatus
                ' Response code 8 while polling is handled like completion and moves on to reading
                ' the test result.
                If a_args.ResponseCode(0) = 8 Then
                    SetState(eState.ReadTestResult)
                Else
                    ' any other failure ends the test, so the panel can close
                    SetState(eState.NoAction)
                End If
            Case Else
                SetState(eState.NoAction)
        End Select
    End Sub

#End Region

End Class
