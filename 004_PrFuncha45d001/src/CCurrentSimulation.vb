' Lets the user hold a device's current output at a chosen value and watch what the device reports
' back. The constructor picks which process-value argument pair corresponds to the current range.
' The trackbar and the two text boxes are then kept in step by linear mapping through
' GetCorrelatedValue, and all of them feed m_DesiredCurrentValue. Start copies that value and arms
' Timer1; each tick writes the captured value through the FIXED_VALUE argument.
' TransactionFinished then chains a read of value and status, sets the output state and re-enables
' the buttons. Ticks repeat every minute, optionally counting down DateTimePicker1, and a stop or
' the end of the countdown writes 0.
Imports IKS.DTM.PrivateFunctions
Imports JALDETO.GUI
Imports PrFunc_ha45d001.Functions

<CLSCompliant(False)> _
Partial Public Class CCurrentSimulation
    Inherits CJaldetoAuxPrivateGUIComm

#Region " Private Variables "

    ' Function Arguments
    Private Const FIXED_VALUE As Integer = 0
    ''' <summary>
    ''' Indices into the function argument array; FIXED_VALUE is the slot written to set the output,
    ''' and CMD_002_VALUE with DEVICE_STATUS are the slots read back after each write.
    ''' </summary>
    Private Const CURRENT_OUTPUT_RANGE As Integer = 1
    Private Const CURRENT_OUTPUT_FUNCTION As Integer = 2
    Private Const OUTPUT_FUNCTION_TABLE As Integer = 3

    ''' <summary>
    ''' Each _0_per/_100_per pair holds the process values at the low and high end of the current
    ''' range; the constructor uses only the pair chosen by the output function.
    ''' </summary>
    Private Const LEVEL_0_per As Integer = 4
    Private Const LEVEL_100_per As Integer = 5

    Private Const DISTANCE_0_per As Integer = 6
    Private Const DISTANCE_100_per As Integer = 7

    Private Const REFLECTION_0_per As Integer = 8
    Private Const REFLECTION_100_per As Integer = 9

    Private Const CONVERSION_0_per As Integer = 10
    Private Const CONVERSION_100_per As Integer = 11

    Private Const ULLAGE_0_per As Integer = 12
    Private Const ULLAGE_100_per As Integer = 13

    Private Const DISPLAY_FORMAT_LENGTH As Integer = 14
    Private Const DISPLAY_FORMAT_VOLUME As Integer = 15

    Private Const CMD_002_VALUE As Integer = 16
    Private Const DEVICE_STATUS As Integer = 17

    ''' <summary>
    ''' Current range in mA, either 4..20 or 3.8..20.5, depending on the CURRENT_OUTPUT_RANGE
    ''' argument.
    ''' </summary>
    Dim m_C_0_per, m_C_100_per As Single
    ''' <summary>
    ''' Argument indices picked in the constructor; m_P_0_per and m_P_100_per are read from them and
    ''' may be descending, which is why range checks use Math.Min and Math.Max.
    ''' </summary>
    Dim m_P_Index_4mA, m_P_Index_20mA As Integer
    Dim m_P_0_per, m_P_100_per As Single
    Dim m_ProcessDisplayFormat As String
    Dim m_CurrentDisplayFormat As String

    ''' <summary>
    ''' Last accepted current from the trackbar or the text boxes; it only changes on valid input,
    ''' so out-of-range typing leaves the previous value in place.
    ''' </summary>
    Dim m_DesiredCurrentValue As Single
    ''' <summary>
    ''' Value each tick writes: a copy of m_DesiredCurrentValue taken at Start, or 0 once a stop is
    ''' requested.
    ''' </summary>
    Dim m_CapturedCurrentValue As Single
    Dim m_CurrentOutputState As E_OUTPUT_STATE
    ''' <summary>
    ''' Set before each write and cleared only after the readback or an error; while set, ticks send
    ''' nothing and the buttons stay disabled.
    ''' </summary>
    Dim m_CommunicationInProgress As Boolean
    Private Const C_DEFAULT_DATE_FORMAT As String = "HH:mm:ss"
    ''' <summary>
    ''' Tells TransactionFinished whether the finished transaction was the write (True) or the
    ''' readback that follows it (False).
    ''' </summary>
    Dim m_Cmd40_InProgress As Boolean
    Dim m_TimeStamp As DateTime
    ''' <summary>
    ''' Starts True so the first write records a time stamp; afterwards it is set only when the
    ''' value sent differs from the last one written.
    ''' </summary>
    Dim m_UpdateTimeStamp As Boolean = True
    ''' <summary>
    ''' Guards that make a button handler and the tick handler skip each other, so only one of them
    ''' reconfigures Timer1 at a time.
    ''' </summary>
    Dim m_Button_ClickEvent As Boolean
    Dim m_Timer_TickEvent As Boolean
    Dim m_StopSimulation As Boolean = False

    ''' <summary>
    ''' Output state derived from the device status after each readback; Close and the Stop button
    ''' depend on it.
    ''' </summary>
    Private Enum E_OUTPUT_STATE As Integer
        INITIAL = 0     'before the first reading
        FIXED = 1       'current is constant
        UNFIXED = 2     'current follows process value 
        UNDEFINED = 3   'Error
    End Enum

#End Region

    '****************************************************************************************************************
    ' Name: New()
    ' Description: Constructor.
    '****************************************************************************************************************
    Public Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)

        ' The base class keeps the arguments that FunctionArguments, Translator and AppEnvironment
        ' later expose.
        MyBase.New(a_args, a_env)

        InitializeComponent()

        Me.Translator.AddDictionaryFile("PrFunc_ha45d001")
        Me.SetLanguage(a_env.Language)

        ' Initialisation
        m_CurrentDisplayFormat = "%2.3lf"

        ' Output function codes 2, 3, 4 and 8 select their own argument pair and format; any other
        ' code falls back to the level pair.
        Select Case a_args(CURRENT_OUTPUT_FUNCTION).IntValue

            Case 2 'DISTANCE    
                m_P_Index_4mA = DISTANCE_0_per
                m_P_Index_20mA = DISTANCE_100_per
                m_ProcessDisplayFormat = a_args(DISPLAY_FORMAT_LENGTH).Value

            Case 3  'VOLUME
                m_P_Index_4mA = CONVERSION_0_per
                m_P_Index_20mA = CONVERSION_100_per
                m_ProcessDisplayFormat = a_args(DISPLAY_FORMAT_VOLUME).Value

            Case 4  'REFLECTION
                m_P_Index_4mA = REFLECTION_0_per
                m_P_Index_20mA = REFLECTION_100_per
                m_ProcessDisplayFormat = "%3.0lf"

            Case 8  'ULLAGE
                m_P_Index_4mA = ULLAGE_0_per
                m_P_Index_20mA = ULLAGE_100_per
                m_ProcessDisplayFormat = a_args(DISPLAY_FORMAT_VOLUME).Value

            Case Else   'LEVEL
                m_P_Index_4mA = LEVEL_0_per
                m_P_Index_20mA = LEVEL_100_per
                m_ProcessDisplayFormat = a_args(DISPLAY_FORMAT_LENGTH).Value
        End Select

        ' Process values at both ends of the current range, converted to Single for use with
        ' GetCorrelatedValue.
        m_P_0_per = CType(a_args(m_P_Index_4mA).DoubleValue, Single)
        m_P_100_per = CType(a_args(m_P_Index_20mA).DoubleValue, Single)

        lbl_ProcessRange.Text = CUtils.GetFormattedValue(m_P_0_per.ToString, m_ProcessDisplayFormat) & " ... " & CUtils.GetFormattedValue(m_P_100_per.ToString, m_ProcessDisplayFormat) & " " & a_args(m_P_Index_20mA).Unit
        tbxProcessVal.Text = CUtils.GetFormattedValue(m_P_0_per.ToString, m_ProcessDisplayFormat)
        lbl_ProcessUnit.Text = a_args(m_P_Index_20mA).Unit

        ' Range code 0 gives 4..20 mA; any other code gives 3.8..20.5 mA.
        If a_args(CURRENT_OUTPUT_RANGE).IntValue = 0 Then
            m_C_0_per = 4
            m_C_100_per = 20
        Else
            m_C_0_per = 3.8F
            m_C_100_per = 20.5F
        End If
        lbl_CurrentRange.Text = m_C_0_per & " ... " & m_C_100_per & " mA"
        tbxCurrentVal.Text = CUtils.GetFormattedValue(m_C_0_per.ToString, m_CurrentDisplayFormat)

        ' Starting at the low end means Start without touching any control sends the lower
        ' current.
        m_DesiredCurrentValue = m_C_0_per

        m_CurrentOutputState = E_OUTPUT_STATE.INITIAL

        ' Default auto-stop time of ten minutes; only the hour and minute of the parsed value are
        ' checked later.
        DateTimePicker1.Value = DateTime.Parse("00:10:00")

        btnStop.Enabled = False

        ' Without a communication item the form is disabled; UpdateData_To re-enables it once an
        ' item is assigned.
        If a_args(0).CommunicationItem = "" Then
            a_env.ShowMessage(Translator.GetEntry("msg_DeviceIsNotConnected"), lblHeader.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            Me.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Parameterless constructor that only builds the controls; no range or format field is set.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

#Region "Methodes"

    '****************************************************************************************************************
    ' Name: Close()
    ' Description: If process of device is running the User is asked, whether to close.
    ' Params: --
    ' Return: TRUE - If window is allowed to be closed
    '****************************************************************************************************************
    Public Overrides Function Close() As Boolean

        ' Only FIXED and UNDEFINED ask for confirmation; answering yes writes 0 before the form
        ' closes.
        If m_CurrentOutputState <> E_OUTPUT_STATE.INITIAL And _
                    m_CurrentOutputState <> E_OUTPUT_STATE.UNFIXED Then
            Dim res As DialogResult = MyBase.AppEnvironment.ShowMessage(MyBase.Translator.GetEntry("SetCurr_OutputStillFixed"), Me.lblHeader.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
            If res <> DialogResult.Yes Then Return False
            SetCurrentOutput(0)
        End If

        ' The timer is stopped before pending requests are aborted so that no new write starts
        ' during disposal.
        Timer1.Enabled = False
        If ICommunication IsNot Nothing Then ICommunication.abortAllAsync()
        Me.Dispose(True)
        Return MyBase.Close()

    End Function


    Public Overrides Sub SetLanguage(ByVal a_lng As String)
        Try
            MyBase.SetLanguage(a_lng)
            ' Returns when the controls are not yet created.
            If IsNothing(lblHeader) Then Return


            ' The process name is looked up in the table argument by the output function code.
            Dim valueList As String = CExtraction.GetValueList(FunctionArguments(OUTPUT_FUNCTION_TABLE).Value, Me.AppEnvironment)
            lbl_ProcessName.Text = CExtraction.GetNameTextFromValueList(valueList, FunctionArguments(CURRENT_OUTPUT_FUNCTION).Value)

            With Translator
                lblHeader.Text = "  " & .GetEntry("SetCurr_Header")
                lbl_Current.Text = .GetEntry("SetCurr_Current")
                lbl_ActualCurrent.Text = .GetEntry("SetCurr_ActualCurrent")
                lbl_TimeStamp.Text = .GetEntry("SetCurr_TimeStamp")
                btnStart.Text = .GetEntry("SetCurr_Start")
                btnStop.Text = .GetEntry("SetCurr_Stop")
                cbx_StopAfter.Text = .GetEntry("SetCurr_StopAfter")
            End With

        Catch exc As Exception
        End Try
    End Sub

    Private Sub UpdateGUI()

        ' The fixed-current panel is shown only while the device reports a fixed output.
        If m_CurrentOutputState = E_OUTPUT_STATE.FIXED Then
            pnl_CurrentState.Visible = True
        Else
            pnl_CurrentState.Visible = False
        End If

    End Sub

    Private Function GetCorrelatedValue(ByRef a_OutVal As Single, ByVal a_Out_0 As Single, ByVal a_Out_100 As Single, _
                         ByVal a_InVal As Single, ByVal a_In_0 As Single, ByVal a_In_100 As Single) As Boolean

        ' Linear map from the input range onto the output range. For example, 12 mA in 4..20
        ' mA with a process range of 3000..5600 gives 3000 + 2600 / 16 * 8 = 4300. a_OutVal is
        ' set even when False is returned.
        a_OutVal = a_Out_0 + (a_Out_100 - a_Out_0) / (a_In_100 - a_In_0) * (a_InVal - a_In_0)

        ' False means the mapped value lies outside the output range, for example when the input
        ' lies outside its own range; every caller ignores the result and uses a_OutVal as is.
        If a_OutVal < Math.Min(a_Out_0, a_Out_100) Or a_OutVal > Math.Max(a_Out_0, a_Out_100) Then
            Return False
        End If
        Return True

    End Function

    Private Sub ReadCurrentOutput()

        ' Value and status are read in one ReadFromDevice call; their completion reaches
        ' TransactionFinished with m_Cmd40_InProgress already False.
        Dim args(1) As IFunctionArgument
        args(0) = Me.FunctionArguments(CMD_002_VALUE)
        args(1) = Me.FunctionArguments(DEVICE_STATUS)
        ReadFromDevice(args)

    End Sub

    Private Sub SetCurrentOutput(ByVal a_Val As Double)

        ' Both flags are set before writing so that the next finished transaction is handled as
        ' the write and the buttons stay locked until the readback ends.
        Me.FunctionArguments(FIXED_VALUE).DoubleValue = a_Val
        Me.m_CommunicationInProgress = True
        Me.m_Cmd40_InProgress = True
        WriteToDevice(Me.FunctionArguments(FIXED_VALUE))

    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        ' A click handler is reconfiguring the timer, so this tick is dropped.
        If m_Button_ClickEvent = True Then
            Return
        End If

        m_Timer_TickEvent = True

        ' Disabled on entry; only the busy path and the running path re-enable it, so the stop
        ' path ends the ticks.
        Timer1.Enabled = False
        ' An interval of 1000 marks the first tick after Start or Stop, or the tick after the
        ' countdown ended; only minute ticks count down.
        If Timer1.Interval <> 1000 Then

            If cbx_StopAfter.Checked = True Then
                ' Timer2 (Simulation must be stopped automatically after a time):

                Dim spn As New TimeSpan(0, 1, 0)

                With DateTimePicker1
                    ' Example: 00:10 reaches 00:00 after ten minute ticks. A start value of 00:00
                    ' wraps to 23:59 on the first subtraction, giving a 24-hour run.
                    .Value = .Value.Subtract(spn)
                    If .Value.Hour = 0 And .Value.Minute = 0 Then
                        ' Time up:
                        m_StopSimulation = True
                        ' Change the tick-time from 1 min to 1 sec, then stop output next time.
                        Timer1.Interval = 1000
                    End If
                End With

            End If

        End If

        ' Timer1 (Sends the Command):
        ' Do not send command if communication is still in progress.

        If m_CommunicationInProgress = False Then
            ' While running, each send rearms the timer for one minute; on the stop path it stays
            ' off.
            If m_StopSimulation = False Then

                Timer1.Interval = 60000 ' Command will be sent every minute.
                Timer1.Enabled = True   ' Start timer again

            Else

                ' Stop Simulation: Set current to 0mA
                m_CapturedCurrentValue = 0

            End If

            ' The time stamp is refreshed only when the value to send differs from the last value
            ' written.
            If Me.FunctionArguments(0).DoubleValue <> m_CapturedCurrentValue Then
                m_UpdateTimeStamp = True
            End If
            ' When the countdown ends and no transaction is busy, 0 is sent in this same tick.
            SetCurrentOutput(m_CapturedCurrentValue)

        Else
            ' Busy, so the same tick is retried after the current interval without sending.
            Timer1.Enabled = True    ' Start Timer1 if Command was not sent, otherweise start it when response arrives
        End If

        m_Timer_TickEvent = False

    End Sub

    Private Sub btnStart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStart.Click

        ' The tick handler is running; the click is ignored.
        If m_Timer_TickEvent = True Then
            Return
        End If

        ' Button "Set Current": Start simulation  

        m_Button_ClickEvent = True

        ' Disabled before the interval changes so that no tick runs on a half-set configuration.
        Timer1.Enabled = False

        ' Both buttons are re-enabled by TransactionFinished once the write and readback are done.
        btnStart.Enabled = False    ' User can not click Start twice
        btnStop.Enabled = False     ' User can not Cancel while Start always copes too many problems managing the user

        ' Capture the value
        m_CapturedCurrentValue = m_DesiredCurrentValue

        ' The first write goes out one second after the click; later ticks switch to one minute.
        Timer1.Interval = 1000
        m_StopSimulation = False
        Timer1.Enabled = True

        m_Button_ClickEvent = False

    End Sub

    Private Sub btnStop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStop.Click

        If m_Timer_TickEvent = True Then
            Return
        End If

        ' Button "Stop Simulation": Stop Short 

        m_Button_ClickEvent = True

        Timer1.Enabled = False

        btnStart.Enabled = False    ' User can not start while the Cancel hasn't been deactivated
        btnStop.Enabled = False     ' User can not click Start while the Cancel hasn't been deactivated

        ' 0 is written on the next tick, and that tick leaves the timer off.
        m_CapturedCurrentValue = 0
        Timer1.Interval = 1000
        m_StopSimulation = True

        Timer1.Enabled = True
        m_Button_ClickEvent = False

    End Sub

    ''' <summary>
    ''' The picker is locked while auto-stop is checked, so the countdown time can't be edited
    ''' during a run.
    ''' </summary>
    Private Sub AutoStop_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbx_StopAfter.CheckedChanged

        With DateTimePicker1

            ' Enable:
            .Enabled = Not (cbx_StopAfter.Checked)

            ' Disable:
            If .Enabled = False Then
                With .Value
                    ' 00:00 triggers a notice because the first countdown step wraps to 23:59.
                    If .Hour = 0 And .Minute = 0 Then
                        AppEnvironment.ShowMessage(Translator.GetEntry("SetCurr_YouSelect24"), Me.lblHeader.Text, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    End If
                End With
            End If

        End With


    End Sub

    ''' <summary>
    ''' The trackbar position drives both the current and the process box; because the position is
    ''' always between Minimum and Maximum, the mapped values stay in range.
    ''' </summary>
    Private Sub TrackBar1_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrackBar1.Scroll

        With TrackBar1

            Dim val As Single

            ' Current:

            GetCorrelatedValue(val, m_C_0_per, m_C_100_per, .Value, .Minimum, .Maximum)
            tbxCurrentVal.Text = CUtils.GetFormattedValue(val.ToString, m_CurrentDisplayFormat)
            m_DesiredCurrentValue = val

            ' Process:

            GetCorrelatedValue(val, m_P_0_per, m_P_100_per, .Value, .Minimum, .Maximum)
            tbxProcessVal.Text = CUtils.GetFormattedValue(val.ToString, m_ProcessDisplayFormat)
            ' Any red or blue warning color left from typed input is cleared.
            tbxProcessVal.ForeColor = Color.Black

        End With

    End Sub

    Private Sub TextBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxCurrentVal.LostFocus, tbxProcessVal.LostFocus

        ' This routine should be the last one changing the texts.

        Dim numberDecimalSeparator As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        Dim val As Single
        Dim newVal As String
        Dim Tb As System.Windows.Forms.TextBox = CType(sender, System.Windows.Forms.TextBox)

        With Tb

            ' The current box is rewritten from m_DesiredCurrentValue, discarding any out-of-range
            ' text, which never changed that field.
            If .Name = tbxCurrentVal.Name Then

                ' Format the current value in the Current TextBox:
                .Text = CUtils.GetFormattedValue(m_DesiredCurrentValue.ToString, m_CurrentDisplayFormat)
                .ForeColor = Color.Black

            Else

                ' Format the process value in the Process TextBox:
                ' (tbxProcess)

                newVal = .Text.Replace(".", numberDecimalSeparator)
                newVal = newVal.Replace(",", numberDecimalSeparator)

                ' Text that is not numeric, including empty text, is rebuilt from the desired
                ' current.
                If IsNumeric(newVal) = False Then

                    GetCorrelatedValue(val, m_P_0_per, m_P_100_per, m_DesiredCurrentValue, m_C_0_per, m_C_100_per)
                    .Text = CUtils.GetFormattedValue(val.ToString, m_ProcessDisplayFormat)
                    .ForeColor = Color.Black

                Else

                    .Text = CUtils.GetFormattedValue(newVal, m_ProcessDisplayFormat)

                    ' Change the color if focuse is lost but the value was not accepted

                    val = Single.Parse(.Text)

                    ' Out-of-range text keeps its warning color; only in-range text turns black.
                    If (val >= Math.Min(m_P_0_per, m_P_100_per)) And (val <= Math.Max(m_P_0_per, m_P_100_per)) Then
                        .ForeColor = Color.Black
                    End If

                End If

            End If

        End With


    End Sub

    ''' <summary>
    ''' Reacts to user typing only; each accepted value updates the other box, the trackbar and
    ''' m_DesiredCurrentValue.
    ''' </summary>
    Private Sub TextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxCurrentVal.TextChanged, tbxProcessVal.TextChanged

        ' This routine should have always one and only one paramterer containing the
        ' corrected value and the rest take that value to correct themselves.

        Dim numberDecimalSeparator As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        Dim Tb As System.Windows.Forms.TextBox = CType(sender, System.Windows.Forms.TextBox)
        Dim newVal As String
        Dim i As Integer
        Dim valueOK As Boolean

        ' Programmatic updates happen while the other box has focus, so returning here stops the
        ' two boxes updating each other in a loop.
        If Tb.Focused = False Then
            '--------------------------------------
            ' New value is set programatically (prevents circular dependency):
            Return
        End If

        ' New value is set by the user:

        With Tb

            newVal = Tb.Text.Replace(".", numberDecimalSeparator)
            newVal = newVal.Replace(",", numberDecimalSeparator)

            ' Undo goes back to the last accepted text because the accept branch clears the undo
            ' buffer each time.
            If (IsNumeric(newVal) = False) And (newVal <> "") Then
                ' Reject the recently entered and invalide character:
                If .CanUndo Then
                    ' The caret is placed one position back, where the rejected character was
                    ' typed.
                    i = .SelectionStart - 1
                    If i < 0 Then i = 0
                    .Undo()
                    .SelectionStart = i
                End If
            Else
                ' Accept the value:
                ' (clear the Undo-buffer):
                '--------------------------------------
                .ClearUndo()

                ' Empty text is accepted but changes nothing else.
                If newVal <> "" Then

                    Dim value As Single = Single.Parse(newVal)
                    valueOK = True

                    If .Name = tbxCurrentVal.Name Then

                        ' Current has been changed:

                        Dim val As Single

                        ' An out-of-range current turns red and leaves the other controls and
                        ' m_DesiredCurrentValue unchanged.
                        If (value >= m_C_0_per) And (value <= m_C_100_per) Then
                            'value OK

                            GetCorrelatedValue(val, m_P_0_per, m_P_100_per, value, m_C_0_per, m_C_100_per)
                            tbxProcessVal.Text = CUtils.GetFormattedValue(val.ToString, m_ProcessDisplayFormat)

                            ' The trackbar position is mapped from the current and rounded by
                            ' CInt.
                            GetCorrelatedValue(val, TrackBar1.Minimum, TrackBar1.Maximum, value, m_C_0_per, m_C_100_per)
                            TrackBar1.Value = CInt(val)

                            m_DesiredCurrentValue = value

                        Else
                            valueOK = False
                        End If

                        If valueOK Then
                            .ForeColor = Color.Black
                        Else
                            .ForeColor = Color.Red
                        End If

                    Else

                        ' Process value has been changed:

                        Dim val As Single

                        ' Correct value:

                        If value < Math.Min(m_P_0_per, m_P_100_per) Then
                            value = Math.Min(m_P_0_per, m_P_100_per)
                            valueOK = False
                        ElseIf value > Math.Max(m_P_0_per, m_P_100_per) Then
                            value = Math.Max(m_P_0_per, m_P_100_per)
                            valueOK = False
                        End If

                        GetCorrelatedValue(val, m_C_0_per, m_C_100_per, value, m_P_0_per, m_P_100_per)
                        tbxCurrentVal.Text = CUtils.GetFormattedValue(val.ToString, m_CurrentDisplayFormat)
                        m_DesiredCurrentValue = val

                        GetCorrelatedValue(val, TrackBar1.Minimum, TrackBar1.Maximum, value, m_P_0_per, m_P_100_per)
                        TrackBar1.Value = CInt(val)

                        If valueOK Then
                            .ForeColor = Color.Black
                        Else
                            .ForeColor = Color.Blue
                        End If

                    End If
                End If
            End If
        End With

    End Sub

    '****************************************************************************************************************
    '================================================================================================================
    '   COMM_TRANSACTIONS
    '================================================================================================================
    '****************************************************************************************************************

    Private Sub TransactionFinished() Handles MyBase.CommTransactionsFinished

        ' One transaction is finished.
        ' Only when cmd40 is not anymore in progress, 

        If m_Cmd40_InProgress = True Then
            ' cmd 40 is finished
            m_Cmd40_InProgress = False
            ' The time stamp is taken when the write completes, and only if the value changed.
            If m_UpdateTimeStamp Then
                m_TimeStamp = DateTime.Now
                m_UpdateTimeStamp = False
            End If
            ' Each completed write is followed by a readback, whose completion takes the Else
            ' branch.
            ReadCurrentOutput()
        Else
            ' cmd 2 is finished
            ' Read current status and current output value from the FunctionArguments
            ' The cmd 2 using fine buffer is intended to acquire them all at once.

            If (Me.FunctionArguments(DEVICE_STATUS).IntValue And 8) <> 0 Then

                m_CurrentOutputState = E_OUTPUT_STATE.FIXED
                ' Display the new value:
                lbl_FixedValue.Text = CUtils.GetFormattedValue(FunctionArguments(CMD_002_VALUE).Value, m_CurrentDisplayFormat) & "  mA"
                lbl_TimeStampValue.Text = m_TimeStamp.ToString(C_DEFAULT_DATE_FORMAT, System.Globalization.CultureInfo.CurrentCulture)
            Else
                m_CurrentOutputState = E_OUTPUT_STATE.UNFIXED
            End If

            ' Cleared only here, after the readback, so a tick during the write-read pair retries
            ' instead of sending.
            m_CommunicationInProgress = False


        End If

        ' Activate the buttons only if communication is finished:
        If (m_CommunicationInProgress = False) Then
            ' Start comes back after every exchange; Stop comes back only while the output is
            ' fixed.
            btnStart.Enabled = True
            If m_CurrentOutputState = E_OUTPUT_STATE.FIXED Then
                btnStop.Enabled = True
            End If
        End If

        UpdateGUI()

    End Sub

    ''' <summary>
    ''' Ends the run: further ticks stop, requests are aborted and the state becomes UNDEFINED,
    ''' which makes Close ask before closing.
    ''' </summary>
    Private Sub TransactionFinishedWithError(ByVal a_args As ICommunicationItemEventArgs) Handles MyBase.CommTransactionsFinishedWithError

        m_StopSimulation = True
        Timer1.Enabled = False

        ICommunication.abortAllAsync()

        AppEnvironment.ShowMessage(Translator.GetEntry("SetCurr_CommunicationError") & ControlChars.CrLf & a_args.ResponseCodeText, Me.lblHeader.Text, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

        ' Probably unfixed
        m_CurrentOutputState = E_OUTPUT_STATE.UNDEFINED
        m_CommunicationInProgress = False
        btnStart.Enabled = True
        ' Both buttons are enabled so the user can start again or send 0.
        btnStop.Enabled = True

        UpdateGUI()


    End Sub

    Private Sub UpdateData_To() Handles MyBase.UpdateDataToExternalControlFinished

        ' The form is usable only while the first argument has a communication item, matching the
        ' check in the constructor.
        Me.Enabled = FunctionArguments(0).CommunicationItem <> ""

    End Sub


#End Region

End Class
