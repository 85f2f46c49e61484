' Drives a device's fixed-current output simulation from a form, using a four-state machine held
' in m_CurrentState. The trackbar stores the current in tenths of a mA through SimulationValue,
' and the chart control mirrors it. Starting, changing and leaving the simulation all write
' function argument 0 to the device. Entering and leaving are only finished when the
' communication-finished events arrive; any error event resets the form to not running and closes
' the connection. Close asks for confirmation while the state is anything other than
' SimulationNotRunning.
Imports MIDETRA.DTM.PrivateFunctions

Namespace Methods
Public Class CHARTCurrentOutputSimulation2

    ''' <summary>
    ''' MyInitialize must run after InitializeComponent because it reads and sets the
    ''' designer-created controls.
    ''' </summary>
    Public Sub New(ByVal a_args As IFunctionArgument(), ByVal a_env As IAppEnvironment)
        MyBase.New(a_args, a_env)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        MyInitialize()

    End Sub

    ''' <summary>
    ''' EnterSimulationMode and LeaveSimulationMode are transient states that last only while a
    ''' device write is pending. CCurrentOutputSimulation_CommTransactionsFinished moves them on to
    ''' SimulationRunning or SimulationNotRunning.
    ''' </summary>
    Private Enum eSimulationState
        SimulationNotRunning = 0
        EnterSimulationMode = 1
        SimulationRunning = 2
        LeaveSimulationMode = 3
    End Enum

    'Arguments
    Private Const PARAM_ENTER_EXIT_FIXED_CURRENT_MODE As Integer = 0
    Private Const PARAM_MIN_CURRENT As Integer = 1
    Private Const PARAM_MAX_CURRENT As Integer = 2
    Private Const PARAM_ERROR_CURRENT As Integer = 3

    ''' <summary>
    ''' Keys for Translator.GetEntry in the HARTLibDictionary loaded by MyInitialize.
    ''' </summary>
    Private Const NAME_LABEL_CURRENT_OUTPUT_SIMULATION As String = "HARTLib.LBL_CurrentOutputSimulation"
    Private Const NAME_BUTTON_START_SIMULATION As String = "HARTLib.BTN_StartSimulation"
    Private Const NAME_BUTTON_STOP_SIMULATION As String = "HARTLib.BTN_StopSimulation"
    Private Const NAME_SIMULATION_INACTIVE As String = "HARTLib.SIM_Inactive"
    Private Const NAME_SIMULATION_ACTIVE As String = "HARTLib.SIM_Active"
    Private Const NAME_LABEL_CURRENT_IN_MA As String = "HARTLib.LBL_CurrentInMA"
    Private Const NAME_LABEL_VALUE_IN_UNIT As String = "HARTLib.LBL_ValueInUnit"
    Private Const NAME_CHECKBOX_SIMULATE_ERROR_CURRENT As String = "HARTLib.CBX_SimulateErrorCurrent"
    Private Const NAME_MESSAGE_SIMULATION_STILL_RUNNING As String = "HARTLib.MSG_SimulationStillRunning"
    Private Const NAME_CAPTION_SIMULATION As String = "HARTLib.CAP_Simulation"
    Private Const NAME_MESSAGE_SIMULATE_VALUE As String = "HARTLib.MSG_SimulateValue"
    Private Const NAME_UNABLE_TO_ENTER_SIMULATION_MODE As String = "HARTLib.MSG_UnableToEnterSimulationMode"
    Private Const NAME_UNABLE_TO_SET_SIMULATION_VALUE As String = "HARTLib.MSG_UnableToSetSimulationValue"
    Private Const NAME_UNABLE_TO_LEAVE_SIMULATION_MODE As String = "HARTLib.MSG_UnableToLeaveSimulationMode"

    ''' <summary>
    ''' SetLanguage replaces this token in the x-axis label with "[%]", because the chart's range
    ''' and scale are fixed to 0..100.
    ''' </summary>
    Private Const PLACEHOLDER_UNIT As String = "[UNIT]"

    Private m_CurrentState As eSimulationState
    ''' <summary>
    ''' Last current actually written to the device. The slider snaps back to it when the user
    ''' declines a new value.
    ''' </summary>
    Private m_PreviousCurrentValue As Double

    Private Sub MyInitialize()
        Translator.AddDictionaryFile("HARTLibDictionary")
        SetLanguage(AppEnvironment.Language)

        btn_StartStopSimulation.Text = Translator.GetEntry(NAME_BUTTON_START_SIMULATION)

        ' Trackbar steps are tenths of a mA, and CInt rounds to the nearest integer. For example,
        ' a minimum of 4.0 gives 40 and a maximum of 20.0 gives 200.
        tbr_CurrentValue.Minimum = CInt(FunctionArguments(PARAM_MIN_CURRENT).DoubleValue * 10.0)
        tbr_CurrentValue.Maximum = CInt(FunctionArguments(PARAM_MAX_CURRENT).DoubleValue * 10.0)
        ' Set after Minimum and Maximum so the value lies inside the new trackbar range. A
        ' TrackBar throws if Value is outside its range.
        SimulationValue = FunctionArguments(PARAM_MIN_CURRENT).DoubleValue
        m_PreviousCurrentValue = SimulationValue
        ' The labels show each argument's Value text as given, not the scaled trackbar figure.
        lbl_CurrentMin.Text = FunctionArguments(PARAM_MIN_CURRENT).Value & " mA"
        lbl_CurrentMax.Text = FunctionArguments(PARAM_MAX_CURRENT).Value & " mA"

        ctl_CurrentOutputSettings.RangeMin = 0.0
        ctl_CurrentOutputSettings.RangeMax = 100.0
        ctl_CurrentOutputSettings.ScaleMin = 0.0
        ctl_CurrentOutputSettings.ScaleMax = 100.0
        ctl_CurrentOutputSettings.CurrentMin = FunctionArguments(PARAM_MIN_CURRENT).DoubleValue
        ctl_CurrentOutputSettings.CurrentMax = FunctionArguments(PARAM_MAX_CURRENT).DoubleValue
        ctl_CurrentOutputSettings.ActualCurrent = SimulationValue
        ctl_CurrentOutputSettings.ScaleLabelsVisible = False
        ctl_CurrentOutputSettings.ErrorCurrent = FunctionArguments(PARAM_ERROR_CURRENT).DoubleValue
        ctl_CurrentOutputSettings.ErrorCurrentVisible = False
        ' The chart asks this delegate where to place the actual-current label.
        ctl_CurrentOutputSettings.ActualCurrentLabelCompassMethod = AddressOf MyGetActualCurrentLabelCompass

        ' Besides the state fields, this also resets the slider and chart marker to the minimum
        ' current.
        SetNewState(eSimulationState.SimulationNotRunning)

        ' The error-current option is only offered when the error-current argument is non-zero.
        If FunctionArguments(PARAM_ERROR_CURRENT).DoubleValue <> 0.0 Then
            cbx_SimulateErrorCurrent.Visible = True
        Else
            cbx_SimulateErrorCurrent.Visible = False
        End If

        ' Without a communication object the whole form is disabled.
        ' CCurrentOutputSimulation_UpdateDataToExternalControlFinished re-checks this later.
        If AppEnvironment.Communication Is Nothing Then
            Me.Enabled = False
        Else
            Me.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' The state is set first so the button is disabled until the write completes. Only this path
    ''' opens the connection. The exit path reuses it, and it is closed once leaving succeeds or any
    ''' error arrives.
    ''' </summary>
    Private Sub EnterSimulationMode(ByVal a_Value As Double)
        SetNewState(eSimulationState.EnterSimulationMode)
        m_PreviousCurrentValue = a_Value
        FunctionArguments(PARAM_ENTER_EXIT_FIXED_CURRENT_MODE).DoubleValue = a_Value
        ICommunication.openConnection(TValidateType.VALIDATE_TYPE_ONLY_ONE)
        WriteToDevice(FunctionArguments(PARAM_ENTER_EXIT_FIXED_CURRENT_MODE))
    End Sub

    ''' <summary>
    ''' No connection is opened here. This relies on the one opened by EnterSimulationMode.
    ''' </summary>
    Private Sub ExitSimulationMode()
        SetNewState(eSimulationState.LeaveSimulationMode)
        'to leave the simulation mode the argument "current" is to set to 0 in any case
        FunctionArguments(PARAM_ENTER_EXIT_FIXED_CURRENT_MODE).DoubleValue = 0.0
        WriteToDevice(FunctionArguments(PARAM_ENTER_EXIT_FIXED_CURRENT_MODE))
    End Sub

    ''' <summary>
    ''' Outside SimulationRunning nothing is written, and m_PreviousCurrentValue is left unchanged.
    ''' Slider or checkbox changes during transitions or while idle are therefore never sent.
    ''' </summary>
    Private Sub SetSimulationValue(ByVal a_Value As Double)
        If m_CurrentState = eSimulationState.SimulationRunning Then
            m_PreviousCurrentValue = a_Value
            FunctionArguments(PARAM_ENTER_EXIT_FIXED_CURRENT_MODE).DoubleValue = a_Value
            WriteToDevice(FunctionArguments(PARAM_ENTER_EXIT_FIXED_CURRENT_MODE))
        End If
    End Sub

    ''' <summary>
    ''' Only changes UI and state; it performs no device I/O. m_CurrentState is assigned before the
    ''' controls change. So when Checked = False raises CheckedChanged, that handler's
    ''' SetSimulationValue call sees a non-running state and writes nothing.
    ''' </summary>
    Private Sub SetNewState(ByVal a_State As eSimulationState)
        m_CurrentState = a_State

        Select Case a_State
            Case eSimulationState.SimulationNotRunning
                btn_StartStopSimulation.Text = Translator.GetEntry(NAME_BUTTON_START_SIMULATION)
                btn_StartStopSimulation.Enabled = True
                cbx_SimulateErrorCurrent.Enabled = False
                lbl_State.Text = Translator.GetEntry(NAME_SIMULATION_INACTIVE)
                lbl_State.BackColor = Color.Transparent
                cbx_SimulateErrorCurrent.Checked = False
                SimulationValue = FunctionArguments(PARAM_MIN_CURRENT).DoubleValue
                m_PreviousCurrentValue = SimulationValue
                ctl_CurrentOutputSettings.ActualCurrent = SimulationValue
            Case eSimulationState.EnterSimulationMode
                btn_StartStopSimulation.Text = Translator.GetEntry(NAME_BUTTON_STOP_SIMULATION)
                btn_StartStopSimulation.Enabled = False
                cbx_SimulateErrorCurrent.Enabled = False
                lbl_State.Text = Translator.GetEntry(NAME_SIMULATION_INACTIVE)
                lbl_State.BackColor = Color.Transparent
            Case eSimulationState.SimulationRunning
                btn_StartStopSimulation.Text = Translator.GetEntry(NAME_BUTTON_STOP_SIMULATION)
                btn_StartStopSimulation.Enabled = True
                cbx_SimulateErrorCurrent.Enabled = True
                lbl_State.Text = Translator.GetEntry(NAME_SIMULATION_ACTIVE)
                lbl_State.BackColor = Color.LightGreen
            Case eSimulationState.LeaveSimulationMode
                btn_StartStopSimulation.Text = Translator.GetEntry(NAME_BUTTON_START_SIMULATION)
                btn_StartStopSimulation.Enabled = False
                cbx_SimulateErrorCurrent.Enabled = False
                lbl_State.Text = Translator.GetEntry(NAME_SIMULATION_INACTIVE)
                lbl_State.BackColor = Color.Transparent
        End Select
    End Sub

    ''' <summary>
    ''' Resets both the slider and the chart marker, so neither keeps showing a value the device
    ''' never received.
    ''' </summary>
    Private Sub SetPreviousCurrentValue()
        'Current value is set with the spin control buttons to another value than the one which was applied at HART. 
        'To avoid problems the current value is set to the value which was applied to HART
        SimulationValue = m_PreviousCurrentValue
        ctl_CurrentOutputSettings.ActualCurrent = m_PreviousCurrentValue
    End Sub

    ''' <summary>
    ''' Returns the same fixed position whatever current is passed in.
    ''' </summary>
    Public Function MyGetActualCurrentLabelCompass(ByVal a_ActualCurrent As Object) As C1.Win.C1Chart.LabelCompassEnum
        Return CType(6, C1.Win.C1Chart.LabelCompassEnum)
    End Function

    ''' <summary>
    ''' The transient states take the label of the stable state they lead to: entering shows Stop
    ''' and leaving shows Start.
    ''' </summary>
    Public Overrides Sub SetLanguage(ByVal a_strLanguage As String)
        MyBase.SetLanguage(a_strLanguage)

        Select Case m_CurrentState
            Case eSimulationState.SimulationNotRunning, eSimulationState.LeaveSimulationMode
                btn_StartStopSimulation.Text = Translator.GetEntry(NAME_BUTTON_START_SIMULATION)
            Case eSimulationState.EnterSimulationMode, eSimulationState.SimulationRunning
                btn_StartStopSimulation.Text = Translator.GetEntry(NAME_BUTTON_STOP_SIMULATION)
        End Select

        lbl_Headline.Text = Translator.GetEntry(NAME_LABEL_CURRENT_OUTPUT_SIMULATION)
        If m_CurrentState = eSimulationState.SimulationRunning Then
            lbl_State.Text = Translator.GetEntry(NAME_SIMULATION_ACTIVE)
        Else
            lbl_State.Text = Translator.GetEntry(NAME_SIMULATION_INACTIVE)
        End If

        ctl_CurrentOutputSettings.TextYAxis = Translator.GetEntry(NAME_LABEL_CURRENT_IN_MA)
        ctl_CurrentOutputSettings.TextXAxis = Translator.GetEntry(NAME_LABEL_VALUE_IN_UNIT).Replace(PLACEHOLDER_UNIT, "[%]")
        cbx_SimulateErrorCurrent.Text = Translator.GetEntry(NAME_CHECKBOX_SIMULATE_ERROR_CURRENT)
    End Sub

    ''' <summary>
    ''' Only the idle state closes the connection and calls the base Close. In every other state,
    ''' including the two transient ones, the user is asked first. Yes starts leaving the mode and
    ''' returns True without calling MyBase.Close; No returns False.
    ''' </summary>
    Public Overrides Function Close() As Boolean
        If m_CurrentState = eSimulationState.SimulationNotRunning Then
            If ICommunication IsNot Nothing Then
                ICommunication.closeConnection()
            End If
            Return MyBase.Close()
        End If

        If AppEnvironment.ShowMessage(Translator.GetEntry(NAME_MESSAGE_SIMULATION_STILL_RUNNING), _
                                      Translator.GetEntry(NAME_CAPTION_SIMULATION), _
                                      MessageBoxButtons.YesNo, _
                                      MessageBoxIcon.Question, _
                                      MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then

            ExitSimulationMode()
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Converts between trackbar steps and mA. For example, a step of 123 reads as 12.3, and
    ''' setting 12.34 gives CInt(123.4) = 123, so precision below 0.1 is lost.
    ''' </summary>
    Private Property SimulationValue() As Double
        Get
            Return tbr_CurrentValue.Value * 0.1
        End Get
        Set(ByVal a_Value As Double)
            tbr_CurrentValue.Value = CInt(a_Value * 10.0)
        End Set
    End Property

    ''' <summary>
    ''' The device is written here, on release, after confirmation; the Scroll handler only moves
    ''' the chart marker. Yes sends the slider value. No restores the last value written.
    ''' </summary>
    Private Sub tbr_CurrentValue_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tbr_CurrentValue.MouseUp
        If m_CurrentState = eSimulationState.SimulationRunning Then
            If AppEnvironment.ShowMessage(Translator.GetEntry(NAME_MESSAGE_SIMULATE_VALUE), _
                                          Translator.GetEntry(NAME_CAPTION_SIMULATION), _
                                          MessageBoxButtons.YesNo, _
                                          MessageBoxIcon.None, _
                                          MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                SetSimulationValue(SimulationValue)
            Else
                SetPreviousCurrentValue()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Updates the chart on every scroll step without touching the device.
    ''' </summary>
    Private Sub TrackBar1_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbr_CurrentValue.Scroll
        ctl_CurrentOutputSettings.ActualCurrent = SimulationValue
    End Sub

    ''' <summary>
    ''' Acts only in the two stable states. In the transient states the button is disabled by
    ''' SetNewState.
    ''' </summary>
    Private Sub btn_StartStopSimulation_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_StartStopSimulation.Click
        Select Case m_CurrentState
            Case eSimulationState.SimulationNotRunning
                EnterSimulationMode(SimulationValue)
            Case eSimulationState.SimulationRunning
                ExitSimulationMode()
        End Select
    End Sub

    ''' <summary>
    ''' When checked, the error current is written only while running. Because SetSimulationValue
    ''' also stores it in m_PreviousCurrentValue, the slider is disabled so it cannot be used
    ''' meanwhile. When unchecked, the unchanged slider value is written again, but only if running.
    ''' </summary>
    Private Sub cbx_SimulateErrorCurrent_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbx_SimulateErrorCurrent.CheckedChanged
        If cbx_SimulateErrorCurrent.Checked Then
            If m_CurrentState = eSimulationState.SimulationRunning Then
                tbr_CurrentValue.Enabled = False
                SetSimulationValue(FunctionArguments(PARAM_ERROR_CURRENT).DoubleValue)
                ctl_CurrentOutputSettings.ActualCurrentVisible = False
                ctl_CurrentOutputSettings.ErrorCurrentVisible = True
                ctl_CurrentOutputSettings.ErrorCurrentActive = True
            End If
        Else
            tbr_CurrentValue.Enabled = True
            SetSimulationValue(SimulationValue)
            ctl_CurrentOutputSettings.ActualCurrentVisible = True
            ctl_CurrentOutputSettings.ErrorCurrentVisible = False
            ctl_CurrentOutputSettings.ErrorCurrentActive = False
        End If
    End Sub

    ''' <summary>
    ''' Re-evaluates whether communication exists each time data has been pushed to the external
    ''' control.
    ''' </summary>
    Private Sub CCurrentOutputSimulation_UpdateDataToExternalControlFinished() Handles Me.UpdateDataToExternalControlFinished
        If AppEnvironment.Communication Is Nothing Then
            Me.Enabled = False
        Else
            Me.Enabled = True
        End If
    End Sub

#Region " Comm events "

    ''' <summary>
    ''' Successful completion finishes a transient state. In SimulationRunning, completed value
    ''' writes need no state change. After leaving, the state is reset before the connection is
    ''' closed.
    ''' </summary>
    Private Sub CCurrentOutputSimulation_CommTransactionsFinished() Handles Me.CommTransactionsFinished
        Select Case m_CurrentState
            Case eSimulationState.EnterSimulationMode
                SetNewState(eSimulationState.SimulationRunning)
            Case eSimulationState.SimulationRunning
                'nop
            Case eSimulationState.LeaveSimulationMode
                SetNewState(eSimulationState.SimulationNotRunning)
                ICommunication.closeConnection()
        End Select
    End Sub

    ''' <summary>
    ''' Any failure, including a failed value write while running, picks a message by state, returns
    ''' to SimulationNotRunning and closes the connection. That reset also puts the slider back to
    ''' the minimum.
    ''' </summary>
    Private Sub CCurrentOutputSimulation_CommTransactionsFinishedWithError(ByVal a_args As ICommunicationItemEventArgs) Handles Me.CommTransactionsFinishedWithError

        Dim strCaption As String = Translator.GetEntry(NAME_CAPTION_SIMULATION)
        Dim strText As String = ""

        Select Case m_CurrentState
            Case eSimulationState.EnterSimulationMode
                strText = Translator.GetEntry(NAME_UNABLE_TO_ENTER_SIMULATION_MODE)
            Case eSimulationState.SimulationRunning
                strText = Translator.GetEntry(NAME_UNABLE_TO_SET_SIMULATION_VALUE)
            Case eSimulationState.LeaveSimulationMode
                strText = Translator.GetEntry(NAME_UNABLE_TO_LEAVE_SIMULATION_MODE)
        End Select

        AppEnvironment.ShowMessage(strText, strCaption, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

        SetNewState(eSimulationState.SimulationNotRunning)
        ICommunication.closeConnection()
    End Sub

#End Region

End Class
End Namespace
