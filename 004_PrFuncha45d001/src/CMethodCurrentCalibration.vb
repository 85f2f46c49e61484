' Runs a step-by-step calibration of a device's current output. Pressing Next first reads the
' stored low and high calibration points (arguments 3 and 4) and drives the output (argument 0) at
' the low point. The user then enters a measured value in the range 4..8, which is written to
' argument 1. The output is then driven at the high point, and the user enters a value in the
' range 16..20, which is written to argument 2. Finally the output is set to 0 and the method
' returns to the initial state. StateChanged starts each device transaction, and
' DeviceOperationFinished advances m_ActualState and m_ActualSubState when it completes.
Imports JALDETO.GUI
Imports JALDETO.GUI.Controls
Imports IKS.DTM.PrivateFunctions
Imports JALDETO.GUI.CJaldetoAuxPrivateGUIComm


<CLSCompliant(False)> _
Partial Public Class CMethodCurrentCalibration
    Inherits CJaldetoAuxGUIMethod

#Region "Class Fields"

    Private Structure T_StateInfo
        Public Prm() As CParameter
    End Structure

    Const STATE_INITIAL As Integer = 0
    Const STATE_ENTER_LOW_VALUE As Integer = 1
    Const STATE_ENTER_HIGH_VALUE As Integer = 2

    Private m_ActualState As Integer
    ''' <summary>
    ''' Tracks progress within a step: 0 means the step's first transaction is pending, 1 means the
    ''' follow-up write is pending, and 2 (set by Cancel) makes DeviceOperationFinished skip both
    ''' branches so it only refreshes the GUI.
    ''' </summary>
    Private m_ActualSubState As Integer
    ''' <summary>
    ''' Holds arguments 3 and 4 so that both calibration points are read in a single ReadFromDevice
    ''' call.
    ''' </summary>
    Private m_FunArg() As IFunctionArgument
    Private m_LowCalPoint As Double
    Private m_HighCalPoint As Double

    Dim m_DictionaryAdded As Boolean

#End Region

    Public Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        MyBase.New(a_args, a_env)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

        Translator.AddDictionaryFile("PrFunc_ha45d001")
        ' The flag is set before SetLanguage runs, because SetLanguage skips its label update
        ' while the flag is False.
        m_DictionaryAdded = True

        SetLanguage(a_env.Language)

        UpdateGUI()
    End Sub


    ''' <summary>
    ''' Builds only the designer controls; no dictionary is added, so m_DictionaryAdded stays False.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    Public Overrides Function Close() As Boolean
        ' Closing is refused outside the initial state, so the sequence cannot be left midway
        ' while argument 0 may still hold a calibration current.
        If m_ActualState = STATE_INITIAL Then
            Try

            Catch ex As Exception
            End Try
            Me.Dispose(True)
            Return MyBase.Close()
        Else
            Dim tra As CJaldetoPrivateGUITranslator
            tra = Translator
            AppEnvironment.ShowMessage(tra.GetEntry("msg_MethodInProgress"), tra.GetEntry("Ctrl_CurrentOutputSetup"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            tra = Nothing
            Return False
        End If
    End Function

    Public Overrides Sub SetLanguage(ByVal a_lng As String)
        Try
            MyBase.SetLanguage(a_lng)

            ' Label text is only looked up once this method's dictionary file has been added.
            If Not m_DictionaryAdded Then Exit Sub

            Select Case m_ActualState
                Case STATE_INITIAL
                    Label2.Text = Translator.GetEntry("MethodCurrentCalibration_StartText")
                Case STATE_ENTER_LOW_VALUE
                    Label2.Text = Translator.GetEntry("MethodCurrentCalibration_LowPoint")
                Case STATE_ENTER_HIGH_VALUE
                    Label2.Text = Translator.GetEntry("MethodCurrentCalibration_HighPoint")
            End Select

        Catch ex As Exception

        End Try
    End Sub

    Private Function SetValueFromTextBox(ByVal a_arg As IFunctionArgument, ByVal a_low As Single, ByVal a_high As Single) As Boolean
        Dim sValue As String = TextBox1.Text
        Dim Value As Single
        Dim bSuccess As Boolean = True

        ' Both commas and dots are turned into the culture's separator, so either one is accepted:
        ' with a "." culture, "5,2" becomes "5.2".
        sValue = sValue.Replace(",", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
        sValue = sValue.Replace(".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
        If IsNumeric(sValue) Then
            Value = CType(sValue, System.Single)
        Else
            bSuccess = False
        End If

        If bSuccess Then
            ' Bounds are inclusive: with 4..8, an entry of 8 is accepted and 8.1 is rejected with
            ' a message showing the range.
            If Value >= a_low And Value <= a_high Then
                a_arg.DoubleValue = Value
                Return True
            Else
                AppEnvironment.ShowMessage(Translator.GetEntry("MethodCurrentCalibration_ValueOutOfRange") + CStr(a_low) + ".." + CStr(a_high), Translator.GetEntry("Ctrl_MethodCurrentCalibration"), MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                Return False
            End If
        Else
            AppEnvironment.ShowMessage(Translator.GetEntry("msg_IncorrectInput"), Translator.GetEntry("Ctrl_MethodCurrentCalibration"), MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return False
        End If
    End Function

    Private Sub UpdateGUI()
        ' The back button stays disabled in every state; StateChanged also ignores "Back".
        CJaldetoProgressBar1.BackButtonEnabled = False

        Select Case m_ActualState
            Case STATE_INITIAL
                Label2.Text = Translator.GetEntry("MethodCurrentCalibration_StartText")

                TextBox1.Visible = False
                Label3.Visible = False
            Case STATE_ENTER_LOW_VALUE

                Label2.Text = Translator.GetEntry("MethodCurrentCalibration_CurrentFixedAt") + "   " + CStr(m_LowCalPoint) + ControlChars.NewLine + ControlChars.NewLine + Translator.GetEntry("MethodCurrentCalibration_LowPoint")

                TextBox1.Visible = True
                Label3.Visible = True
            ' TextBox1 and Label3 are not changed here, so they stay visible from the low-value
            ' step.
            Case STATE_ENTER_HIGH_VALUE
                Label2.Text = Translator.GetEntry("MethodCurrentCalibration_CurrentFixedAt") + "" + CStr(m_HighCalPoint) + ControlChars.NewLine + ControlChars.NewLine + Translator.GetEntry("MethodCurrentCalibration_HighPoint")

        End Select

    End Sub

    Private Sub StartReadingCalibrationValues()
        ReDim m_FunArg(1)
        m_FunArg(0) = FunctionArguments(3)
        m_FunArg(1) = FunctionArguments(4)

        ' Sub-state 0 tells DeviceOperationFinished that this read finished, not the write that
        ' follows it.
        m_ActualSubState = 0
        Me.Enabled = False
        ReadFromDevice(m_FunArg)
    End Sub

    Private Sub WriteToDeviceWithBtnDisable(ByVal a_arg As IFunctionArgument)
        Me.Enabled = False
        WriteToDevice(a_arg)
    End Sub

    ''' <summary>
    ''' Each step has two transactions. At sub-state 0 it issues the next write and moves to
    ''' sub-state 1. At sub-state 1 it moves to the next state, with TextBox1 prefilled with that
    ''' calibration point.
    ''' </summary>
    Private Sub DeviceOperationFinished() Handles MyBase.CommTransactionsFinished
        Me.Enabled = True

        Select Case m_ActualState
            Case STATE_INITIAL
                If m_ActualSubState = 0 Then
                    m_ActualSubState = 1

                    'get current calibration points
                    m_LowCalPoint = FunctionArguments(3).DoubleValue
                    m_HighCalPoint = FunctionArguments(4).DoubleValue

                    'set the low current value
                    FunctionArguments.Item(0).DoubleValue = FunctionArguments(3).DoubleValue
                    ' The output is driven at the low calibration point so the user can measure it
                    ' before entering a value.
                    WriteToDeviceWithBtnDisable(FunctionArguments.Item(0))
                ElseIf m_ActualSubState = 1 Then
                    ' Reached after the low-point write, so the state only changes once the device
                    ' is outputting that current.
                    TextBox1.Text = CStr(m_LowCalPoint)
                    m_ActualState = STATE_ENTER_LOW_VALUE
                End If
            Case STATE_ENTER_LOW_VALUE
                If m_ActualSubState = 0 Then
                    m_ActualSubState = 1
                    'set the high current value
                    FunctionArguments.Item(0).DoubleValue = FunctionArguments(4).DoubleValue
                    WriteToDeviceWithBtnDisable(FunctionArguments.Item(0))
                Else
                    TextBox1.Text = CStr(m_HighCalPoint)
                    m_ActualState = STATE_ENTER_HIGH_VALUE
                End If

            Case STATE_ENTER_HIGH_VALUE
                If m_ActualSubState = 0 Then
                    m_ActualSubState = 1
                    'set the current to 0 mA
                    FunctionArguments.Item(0).DoubleValue = 0.0
                    WriteToDeviceWithBtnDisable(FunctionArguments.Item(0))
                Else
                    ' Reached after the 0 mA write, which completes the sequence.
                    m_ActualState = STATE_INITIAL
                End If
        End Select

        UpdateGUI()
    End Sub

    ''' <summary>
    ''' m_ActualState is left unchanged, so the user can retry the step that failed.
    ''' </summary>
    Private Sub DeviceOperationFinishedWithError(ByVal a_args As ICommunicationItemEventArgs) Handles MyBase.CommTransactionsFinishedWithError
        Me.Enabled = True
        ' the step bar goes back to the kept step
        State = m_ActualState
    End Sub

    Protected Overrides Sub StateChanged(ByVal Sender As CJaldetoButton, ByVal a_NewState As Integer)
        Try
            If Sender Is Nothing Then Exit Sub

            Dim sTag As String

            ' Without a communication item no transaction can run, so the sequence is reset to the
            ' initial state.
            If FunctionArguments(0).CommunicationItem = "" Then
                'device not connected
                Dim header As String = Translator.GetEntry("Ctrl_MethodCurrentCalibration")
                Dim msg As String = Translator.GetEntry("msg_DeviceIsNotConnected")
                AppEnvironment.ShowMessage(msg, header, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                If a_NewState <> 0 Then State = 0
                m_ActualState = STATE_INITIAL
                UpdateGUI()
                Exit Sub
            End If

            sTag = CStr(Sender.Tag)
            Select Case sTag
                Case "Cancel"
                    m_ActualState = STATE_INITIAL
                    ' Sub-state 2 matches neither branch in DeviceOperationFinished, so the write
                    ' that resets the output to 0 finishes with only a GUI refresh.
                    m_ActualSubState = 2

                    FunctionArguments.Item(0).DoubleValue = 0.0
                    WriteToDeviceWithBtnDisable(FunctionArguments.Item(0))
                    Exit Sub

                Case "Back"
                    ' Reverting the step bar makes backward navigation a no-op.
                    State = m_ActualState
                    Exit Sub

                Case "Next"

            End Select

            Select Case m_ActualState
                Case STATE_INITIAL
                    If sTag = "Next" Then
                        StartReadingCalibrationValues()
                    End If

                Case STATE_ENTER_LOW_VALUE
                    If sTag = "Next" Then
                        If SetValueFromTextBox(FunctionArguments.Item(1), 4, 8) = True Then
                            ' Resetting to 0 makes the completion of this write trigger the
                            ' high-point write in DeviceOperationFinished.
                            m_ActualSubState = 0
                            WriteToDeviceWithBtnDisable(FunctionArguments.Item(1))
                        Else
                            ' Invalid input keeps the step bar on the current step, and no
                            ' transaction is started.
                            State = m_ActualState
                        End If
                    End If
                Case STATE_ENTER_HIGH_VALUE
                    If sTag = "Next" Then
                        ' The high step takes values in the range 16..20. For example, 20 is
                        ' accepted and is written to argument 2.
                        If SetValueFromTextBox(FunctionArguments.Item(2), 16, 20) = True Then
                            m_ActualSubState = 0
                            WriteToDeviceWithBtnDisable(FunctionArguments.Item(2))
                        Else
                            State = m_ActualState
                        End If
                    End If

            End Select
        Catch ex As Exception
        End Try

    End Sub
End Class
