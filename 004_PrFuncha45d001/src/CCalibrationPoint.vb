' Runs a calibration dialog that steps a connected device through a small state machine: enter
' calibration mode by writing a set value, let the user type and store a measured value, then
' leave calibration mode. Each button click sets m_ActualState first and then writes one function
' argument to the device with the form disabled. The base class then raises
' CommTransactionsFinished or CommTransactionsFinishedWithError. Their handlers advance or roll
' back the state, re-enable the form and call UpdateGUI, which refreshes the parameter control,
' the button states and the help text. The single parameter control copies user edits into
' FunctionArguments through ValueChangedByUser.
Imports System
Imports DTMPrivateLib = MIDETRA.DTM.PrivateFunctions
Imports DTM = MIDETRA.DTM

<CLSCompliant(False)> _
Public Class CCalibrationPoint
    Inherits JALDETO.GUI.CJaldetoAuxPrivateGUIComm

#Region "Private members of CCalibrationPoint"

    Private m_RC As New CRawConv
    Private m_Caption As String = System.Reflection.MethodBase.GetCurrentMethod.ReflectedType.ToString & "." & _
                                  System.Reflection.MethodBase.GetCurrentMethod.Name
    Private m_Message As String

    ''' <summary>
    ''' Vertical offset of the parameter control at location 0; AddParameter stacks further
    ''' locations below it by one control height each.
    ''' </summary>
    Private Const TOP_FOR_FIRST_PARAMETER As Integer = 120

    ''' <summary>
    ''' Indexes into FunctionArguments: argument 0 gets the set value written when entering and
    ''' leaving calibration, argument 2 receives the stored calibration value and its DefaultValue
    ''' picks the set value.
    ''' </summary>
    Private Const IDX_CMD_40_SET_VALUE As Integer = 0
    Private Const IDX_CMD_SAVE_CAL_VALUE As Integer = 2

    ''' <summary>
    ''' Transitions: INITIAL to SET_CAL_STATE on entering; on success ENTER_NEW_VALUE, on error
    ''' INITIAL. From ENTER_NEW_VALUE, storing goes to WRITE_NEW_VALUE and back to ENTER_NEW_VALUE
    ''' either way. Exiting goes to LEAVE_CAL_STATE, then INITIAL on success or ENTER_NEW_VALUE on
    ''' error.
    ''' </summary>
    Private Const STATE_INITIAL As Integer = 0
    Private Const STATE_SET_CAL_STATE As Integer = 2
    Private Const STATE_ENTER_NEW_VALUE As Integer = 3
    Private Const STATE_WRITE_NEW_VALUE As Integer = 4
    Private Const STATE_LEAVE_CAL_STATE As Integer = 5

    ''' <summary>
    ''' Holds exactly one control, so only location index 0 is valid; a larger index in AddParameter
    ''' throws inside its Try and is swallowed.
    ''' </summary>
    Private m_Prms(0) As CParameter
    ''' <summary>
    ''' Parameter whose value the user last edited; UpdateGUI does not overwrite its text and gives
    ''' it focus again.
    ''' </summary>
    Private m_SrcRaiseUpdate As CParameter
    Private m_ActualState As Integer

#End Region

#Region "Singleton methods of CCalibrationPoint"
    ''' <summary>
    ''' The dictionary is registered before SetLanguage so that the captions set there can be looked
    ''' up.
    ''' </summary>
    Public Sub New(ByVal a_args() As DTMPrivateLib.IFunctionArgument, _
                   ByVal a_env As DTMPrivateLib.IAppEnvironment)
        MyBase.New(a_args, a_env)

        InitializeComponent()

        Me.Translator.AddDictionaryFile("PrFunc_ha45d001")
        SetLanguage(a_env.Language)

        ' Creates the one parameter control at location 0, bound to argument 2, the value that is
        ' later stored to the device.
        AddParameter(0, IDX_CMD_SAVE_CAL_VALUE, LibTypesPublic.eParameterType.Value)

        ' Hidden until the device confirms calibration mode and the state becomes ENTER_NEW_VALUE.
        m_Prms(0).Visible = False
        lblHelp.SendToBack()

        ' assign default colors to gui
        BackColor = JALDETO.GUI.CStyleGuideColors.COLOR_BACK_APP_AREA
        Label1.BackColor = JALDETO.GUI.CStyleGuideColors.COLOR_BACK_ORIENTATION
        lblHeader.BackColor = JALDETO.GUI.CStyleGuideColors.COLOR_BACK_ORIENTATION
        lblHelp.BackColor = Color.Transparent

        '' neu !!! nur zum Test
        Me.Translator.RegisterCtrl(btnSetCalMode)
        Me.Translator.RegisterCtrl(btnStoreValue)
        Me.Translator.RegisterCtrl(btnExitCal)

        ' An empty communication item means no device link; the form is still built but disabled,
        ' and DataToExternalControlUpdated re-enables it once the item is set.
        If a_args(0).CommunicationItem = "" Then
            'Meldung ! Abbruch
            a_env.ShowMessage(Translator.GetEntry("msg_DeviceIsNotConnected"), _
                              lblHeader.Text, _
                              MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Me.Enabled = False

        End If

        m_ActualState = STATE_INITIAL
        UpdateGUI()

    End Sub

    ''' <summary>
    ''' This constructor does not call AddParameter itself, so the default value is copied only if a
    ''' parameter control already exists.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        InitializeComponent()
        If Not m_Prms(0) Is Nothing Then
            m_Prms(0).TextBox1.Text = FunctionArguments(IDX_CMD_SAVE_CAL_VALUE).DefaultValue
        End If

    End Sub
#End Region

#Region "Operating methods of CCalibrationPoint"
    ''' <summary>
    ''' Close GUI
    ''' </summary>
    ''' <returns>true if closing was successfully otherwise false</returns>
    ''' <remarks></remarks>
    Public Overrides Function Close() As Boolean

        ' Any state other than INITIAL counts as calibration in progress; the Yes/No prompt
        ' defaults to No, and No cancels the close by returning False.
        If m_ActualState <> STATE_INITIAL Then
            m_Message = Me.Translator.GetEntry("msg_CurrentCalibrationInProgress")

            Dim result As DialogResult = Me.AppEnvironment.ShowMessage( _
                Translator.GetEntry("msg_CurrentCalibrationInProgress"), _
                lblHeader.Text, _
                MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)

            If result = DialogResult.No Then
                Return False

            End If
            ' Yes starts the exit-calibration write (set value 0) before the form is disposed.
            btnExitCal_Click(btnExitCal, EventArgs.Empty)


        End If

        ' Detaches the value-changed handlers so the disposed form gets no more callbacks from its
        ' parameter controls.
        For Each prm As CParameter In m_Prms
            RemoveHandler prm.ValueChanged, AddressOf Me.ValueChangedByUser
        Next prm

        Me.Dispose(True)

        Return MyBase.Close()

    End Function


    ''' <summary>
    ''' Set the language for the GUI
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub SetLanguage(ByVal a_lng As String)
        ' Failures are swallowed; this also runs on every UpdateGUI, so button captions are
        ' current before the help text quotes them.
        Try
            MyBase.SetLanguage(a_lng)

            With Me.Translator

                Me.lblHeader.Text = "  " & .GetEntry("Ctrl_MethodCurrentCalibration")
                Me.btnSetCalMode.Text = .GetEntry("btn_SetCalMode")
                Me.btnStoreValue.Text = .GetEntry("btn_StoreCalibValue")
                Me.btnExitCal.Text = .GetEntry("btn_ExitCalibration")

            End With

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Add a parameter depending on the parameter type on a certain location. The 
    ''' location depends on the order set by the caller of this function.
    ''' </summary>
    ''' <param name="a_LocIdx">Index of location from 0 to the total count of 
    ''' parameters added</param>
    ''' <param name="a_argIdx">Index of argument to be used for parameter</param>
    ''' <param name="a_PrmType">Type of parameter</param>
    ''' <remarks>The function adds the parameter to the array "m_Prms", adds the 
    ''' component to the controls list and sets the parameter controls to the 
    ''' correct position.</remarks>
    Private Sub AddParameter(ByVal a_LocIdx As Integer, _
                             ByVal a_argIdx As Integer, _
                             ByVal a_PrmType As LibTypesPublic.eParameterType)
        ' The control is built with the full argument list, the argument index and the "%2.3lf"
        ' display format; any exception leaves that slot unset.
        Try
            ' Call the constructor and create handle
            m_Prms(a_LocIdx) = _
                New CParameter(a_PrmType, a_argIdx, Me.FunctionArguments, _
                Me.AppEnvironment, Me.Translator, "%2.3lf")

            m_Prms(a_LocIdx).BackColor = Color.Transparent

            ' Add to the control list
            Me.Controls.Add(m_Prms(a_LocIdx))

            ' Set gui properties for parameters and add to controls
            With m_Prms(a_LocIdx)
                .Left = 0
                ' Example: location 0 sits at top 120, location 1 at 120 plus one control height.
                .Top = TOP_FOR_FIRST_PARAMETER + .Height * a_LocIdx
                .Width = Me.Width

                ' Get events when parameter value changed 
                AddHandler .ValueChanged, AddressOf Me.ValueChangedByUser

            End With

        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Update gui if a value has changed. The changed source will not be updated in
    ''' gui.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateGUI()

        ' The edited parameter gets False so the text the user is typing is kept, and every other
        ' one is refreshed. Before any edit m_SrcRaiseUpdate is Nothing, so all are refreshed.
        For Each prm As CParameter In m_Prms
            If Not m_SrcRaiseUpdate Is Nothing Then

                ' Update all parameters whose value did not change by user
                If m_SrcRaiseUpdate.ArgIndex = prm.ArgIndex Then
                    prm.UpdateParameter(Me.FunctionArguments, Me.AppEnvironment, False)

                Else
                    prm.UpdateParameter(Me.FunctionArguments, Me.AppEnvironment, True)

                End If

            Else
                prm.UpdateParameter(Me.FunctionArguments, Me.AppEnvironment, True)

            End If

        Next

        SetButtonState()

        ' The control is shown only in ENTER_NEW_VALUE and hidden in INITIAL and SET_CAL_STATE;
        ' WRITE_NEW_VALUE and LEAVE_CAL_STATE keep the previous visibility.
        Select Case m_ActualState
            Case STATE_INITIAL, STATE_SET_CAL_STATE
                m_Prms(0).Visible = False

            Case STATE_ENTER_NEW_VALUE
                m_Prms(0).Visible = True

        End Select

        ' Reapplies captions so the button names quoted in the help text below are in the current
        ' language.
        SetLanguage(Me.AppEnvironment.Language)

        With Me.Translator

            Select Case m_ActualState

                Case STATE_INITIAL
                    ' The help text is the dictionary entry followed by the set-mode button
                    ' caption in double quotes.
                    Me.lblHelp.Text = .GetEntry("txtCalibrationPoint_Initial") & " """ & Me.btnSetCalMode.Text & """"

                Case STATE_SET_CAL_STATE

                Case STATE_ENTER_NEW_VALUE
                    ' Concatenates the enter-value entry, argument 2's Range followed by " mA)",
                    ' the press-button entry with the store button caption, a CR LF line break,
                    ' and the exit entry with the exit button caption. States without a branch
                    ' leave lblHelp unchanged.
                    Me.lblHelp.Text = .GetEntry("txtCalibrationPoint_EnterValue") & _
                    FunctionArguments(IDX_CMD_SAVE_CAL_VALUE).Range & " mA)" & _
                    .GetEntry("txtCalibrationPoint_PressButton") & " """ & Me.btnStoreValue.Text & """" & Chr(13) & Chr(10) & _
                    .GetEntry("txtCalibrationPoint_ExitCalibration") & " """ & Me.btnExitCal.Text & """"

                Case STATE_WRITE_NEW_VALUE

                Case STATE_LEAVE_CAL_STATE

            End Select

        End With

        If Not Me.m_SrcRaiseUpdate Is Nothing Then
            m_SrcRaiseUpdate.Focus()

        End If

    End Sub

    ''' <summary>
    ''' Set the value of the argument to the device
    ''' </summary>
    ''' <param name="a_arg">single argument to write value to device</param>
    ''' <remarks></remarks>
    Private Sub WritePrmsToDevice(ByVal a_arg As DTMPrivateLib.IFunctionArgument)
        ' The form stays disabled until one of the communication-finished handlers re-enables it,
        ' which blocks further clicks while the write runs.
        Me.Enabled = False
        WriteToDevice(a_arg)

    End Sub

    ''' <summary>
    ''' Set the value of the arguments to the device
    ''' </summary>
    ''' <param name="a_arg">array of arguments to write value to device</param>
    ''' <remarks></remarks>
    Private Sub WritePrmsToDevice(ByVal a_arg() As DTMPrivateLib.IFunctionArgument)
        Me.Enabled = False
        WriteToDevice(a_arg)

    End Sub

    ''' <summary>
    ''' Maps the state to buttons: only set-mode in INITIAL, store and exit in ENTER_NEW_VALUE, none
    ''' in every transitional state.
    ''' </summary>
    Private Sub SetButtonState()

        Select Case m_ActualState
            Case STATE_INITIAL
                SetButtonState(True, False, False)

            Case STATE_ENTER_NEW_VALUE
                SetButtonState(False, True, True)

            Case Else
                SetButtonState(False, False, False)

        End Select

    End Sub

    ''' <summary>
    ''' Arguments in order enable the set-mode, store and exit buttons.
    ''' </summary>
    Private Sub SetButtonState(ByVal b1 As Boolean, _
                               ByVal b2 As Boolean, _
                               ByVal b3 As Boolean)
        Me.btnSetCalMode.Enabled = b1
        Me.btnStoreValue.Enabled = b2
        Me.btnExitCal.Enabled = b3

    End Sub

#End Region

#Region "Event Handler of CCalibrationPoint"

    ''' <summary>
    ''' Re-evaluates the device link after each update from external control and then refreshes the
    ''' whole view.
    ''' </summary>
    Private Sub DataToExternalControlUpdated() Handles MyBase.UpdateDataToExternalControlFinished

        If Me.FunctionArguments(0).CommunicationItem = "" Then
            Me.Enabled = False

        Else
            Me.Enabled = True

        End If

        UpdateGUI()

    End Sub

    ''' <summary>
    ''' Sender is recorded first so UpdateGUI can skip it. Exceptions are swallowed, so a failed
    ''' assignment still leaves m_SrcRaiseUpdate set and raises no update event.
    ''' </summary>
    Public Sub ValueChangedByUser(ByVal Sender As CParameter, ByVal Val As String)
        Try
            m_SrcRaiseUpdate = Sender

            'Übernehmen des Wertes in die FunctionArguments der Funktion
            Dim arg As DTMPrivateLib.IFunctionArgument = Me.FunctionArguments(Sender.ArgIndex)
            arg.Value = Val

            ' Inform external control about the value change
            Call RaiseUpdateDataEvent()

        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnSetCalMode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetCalMode.Click

        ' The exact DefaultValue string of argument 2 selects the set value: "4" gives 4.0, "20"
        ' gives 20.0, and anything else, such as "4.0", gives 0.0.
        If FunctionArguments(IDX_CMD_SAVE_CAL_VALUE).DefaultValue = "4" Then
            FunctionArguments(IDX_CMD_40_SET_VALUE).DoubleValue = 4.0#

        Else
            If FunctionArguments(IDX_CMD_SAVE_CAL_VALUE).DefaultValue = "20" Then
                FunctionArguments(IDX_CMD_40_SET_VALUE).DoubleValue = 20.0#

            Else
                FunctionArguments(IDX_CMD_40_SET_VALUE).DoubleValue = 0.0#
            End If

        End If

        ' The state must be set before the write so the completion handler knows which transaction
        ' finished.
        m_ActualState = STATE_SET_CAL_STATE

        WritePrmsToDevice(FunctionArguments(IDX_CMD_40_SET_VALUE))
        ' SET_CAL_STATE falls into Case Else, so all three buttons are disabled until the write
        ' completes.
        SetButtonState()

    End Sub

    Private Sub btnStoreValue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStoreValue.Click

        ' An invalid entry only shows an error; the state and device stay unchanged.
        If m_Prms(0).PrmInvalid = False Then

            ' The control's value is copied into argument 2, and then only that argument is
            ' written.
            FunctionArguments(IDX_CMD_SAVE_CAL_VALUE).Value = m_Prms(0).Value

            m_ActualState = STATE_WRITE_NEW_VALUE

            WritePrmsToDevice(FunctionArguments(IDX_CMD_SAVE_CAL_VALUE))
            SetButtonState()

        Else
            Me.AppEnvironment.ShowMessage(Translator.GetEntry("msg_ParameterIsInvalid"), _
                            lblHeader.Text, _
                            MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End If

    End Sub

    Private Sub btnExitCal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExitCal.Click

        ' Leaving calibration writes a set value of 0.0 to argument 0, whatever value was used to
        ' enter.
        FunctionArguments(IDX_CMD_40_SET_VALUE).DoubleValue = 0.0#
        m_ActualState = STATE_LEAVE_CAL_STATE

        WritePrmsToDevice(FunctionArguments(IDX_CMD_40_SET_VALUE))
        SetButtonState()

    End Sub

    ''' <summary>
    ''' The GUI informs the user if the reading of parameters or alarms was 
    ''' successfully.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DeviceOperationFinished() Handles MyBase.CommTransactionsFinished

        ' On success, SET_CAL_STATE and WRITE_NEW_VALUE both lead to ENTER_NEW_VALUE.
        ' LEAVE_CAL_STATE reports that calibration is off and returns to INITIAL.
        Me.Enabled = True

        Select Case m_ActualState

            Case STATE_INITIAL

            Case STATE_SET_CAL_STATE
                m_ActualState = STATE_ENTER_NEW_VALUE

            Case STATE_ENTER_NEW_VALUE

            Case STATE_WRITE_NEW_VALUE
                m_ActualState = STATE_ENTER_NEW_VALUE

            Case STATE_LEAVE_CAL_STATE
                Me.AppEnvironment.ShowMessage(Translator.GetEntry("msg_CalibrationModeIsOff"), _
                                              lblHeader.Text, _
                                              MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

                m_ActualState = STATE_INITIAL

            Case Else

        End Select

        UpdateGUI()

    End Sub


    ''' <summary>
    ''' The gui informs the user if the reading of parameters or alarms was not 
    ''' successfully.
    ''' </summary>
    ''' <param name="a_args">contains the message and the object</param>
    ''' <remarks></remarks>
    Private Sub DeviceOperationFinishedWithError(ByVal a_args As DTMPrivateLib.ICommunicationItemEventArgs) Handles MyBase.CommTransactionsFinishedWithError

        ' On error, a failed entry returns to INITIAL. A failed store or exit returns to
        ' ENTER_NEW_VALUE so the user can retry; each case first shows its own error message.
        Me.Enabled = True

        Select Case m_ActualState

            Case STATE_INITIAL

            Case STATE_SET_CAL_STATE
                Me.AppEnvironment.ShowMessage(Translator.GetEntry("msg_CalibrationModeSetFailed"), _
                                                             lblHeader.Text, _
                                                             MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

                m_ActualState = STATE_INITIAL

            Case STATE_ENTER_NEW_VALUE

            Case STATE_WRITE_NEW_VALUE
                Me.AppEnvironment.ShowMessage(Translator.GetEntry("msg_CalibrationValueSaveFailed"), _
                             lblHeader.Text, _
                             MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

                m_ActualState = STATE_ENTER_NEW_VALUE

            Case STATE_LEAVE_CAL_STATE
                Me.AppEnvironment.ShowMessage(Translator.GetEntry("msg_CalibrationModeExitFailed"), _
                                                            lblHeader.Text, _
                                                            MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

                m_ActualState = STATE_ENTER_NEW_VALUE


            Case Else

        End Select

        ' Refreshes visibility, buttons and help text for the state that was rolled back to.
        UpdateGUI()

    End Sub

#End Region

End Class
