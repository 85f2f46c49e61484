' Shows a device's error protocol in a grid, fetches a fresh copy over a block transfer, and asks
' the device to clear its errors. The raw protocol string is parsed into fixed-size entries by
' CreateProtocolData. T_EventInfo.Init turns the timer values into groups and clock times, and
' UpdateTable renders them with translated texts. The function arguments hold the last protocol
' and its timestamp, so the constructor can rebuild the table without talking to the device. The
' Update, Clear and Cancel buttons start asynchronous work, and the JobFinished and communication
' event handlers finish it and re-enable the controls.
Imports System.Globalization
Imports MIDETRA.DTM.PrivateFunctions
Imports JALDETO.GUI

Friend Class CErrorRecords
    Inherits CJaldetoAuxPrivateGUIComm

    Private Const C_PORT_131_OFFSET = 11

    ''' <summary>
    ''' Indexes into the function argument array; C_ActualAccesslevel's value of 16 also serves as
    ''' the header length and entry stride in CreateProtocolData.
    ''' </summary>
    Private Const C_DeleteErrorSelector = 15
    Private Const C_ActualAccesslevel = 16
    Private Const C_LastProtocol = 17
    Private Const C_LastTimeStamp = 18
    Private Const C_MaxTelDataLength = 19

    ''' <summary>
    ''' Used both to write the stored timestamp in JobFinished and to parse it back in
    ''' CreateProtocolData, so the two stay in step only while this format and the current culture
    ''' are unchanged.
    ''' </summary>
    Private Const C_DEFAULT_DATE_FORMAT As String = "MM/dd/yyyy HH:mm:ss"

    Private m_RC As New CRawConv
    ''' <summary>
    ''' The parsed protocol, kept so SetLanguage can redraw the grid with new translations without
    ''' reparsing.
    ''' </summary>
    Private m_EventsInfo As T_EventInfo
    ''' <summary>
    ''' The moment the upload was started; JobFinished stores it as the protocol's reference time,
    ''' not the moment it finished.
    ''' </summary>
    Private m_TimeStamp As DateTime
    Private m_TelDataLen As Byte
    ''' <summary>
    ''' Grid visibility before an upload hid it, restored when the upload does not succeed.
    ''' </summary>
    Private m_GridWasVisible As Boolean

    Private Structure T_EventInfo
        Dim PowerOnTime As DateTime
        Dim RevisionCode As Integer
        Dim EventData() As T_EventData

        ''' <summary>
        ''' Device timer values are scaled by 21 to get milliseconds. The power-on time is the
        ''' reference time minus the scaled global timer, and each entry's time counts from that
        ''' point.
        ''' </summary>
        Friend Sub Init(ByVal a_ep As T_ErrorProtocol, ByVal a_time As DateTime)
            Dim idx, rc As Integer
            Dim Last As Integer
            rc = 0

            ' No entries means EventData stays Nothing, which UpdateTable treats as nothing to
            ' show.
            If a_ep.Entries Is Nothing Then
                Return
            End If

            PowerOnTime = a_time.AddMilliseconds((-a_ep.GloTimer) * 21)
            Last = a_ep.Entries.Length - 1
            ReDim EventData(Last)
            EventData(Last).Init(PowerOnTime, a_ep.Entries(Last), Last, rc)
            ' Walks from the newest entry back. Whenever an entry's timer is larger than the one
            ' after it, the group number rises. Example: times 500, 900, 100, 300 give groups 1,
            ' 1, 0, 0. Only group 0 shares the current power-on reference.
            For idx = Last - 1 To 0 Step -1
                If a_ep.Entries(idx).EventTime > a_ep.Entries(idx + 1).EventTime Then
                    rc += 1
                End If
                EventData(idx).Init(PowerOnTime, a_ep.Entries(idx), idx, rc)
            Next
        End Sub
    End Structure

    Private Structure T_EventData
        Dim TimeGroup As Integer
        Dim Index As Integer
        Dim Type As String
        Dim Name As String
        Dim State As String

        Dim TimeMark As String

        Dim PC_Time As String
        Dim Temperature As String
        Dim TypeUndefinedCode As String
        Dim NameUndefinedCode As String

        ''' <summary>
        ''' Decodes the code texts, the relative time mark, the clock time (only for group 0, since
        ''' older groups have no known reference) and the temperature.
        ''' </summary>
        Friend Sub Init(ByVal a_time As DateTime, ByVal a_pe As T_ProtocolEntry, ByVal a_idx As Integer, ByVal a_GroupIdx As Integer)
            TimeGroup = a_GroupIdx
            Index = a_idx
            Call SetEventTexts(a_pe.EventCode)
            Dim t As Long = a_pe.EventTime * 21
            If TimeGroup = 0 Then
                PC_Time = a_time.AddMilliseconds(CDbl(t)).ToString(C_DEFAULT_DATE_FORMAT)
            Else
                PC_Time = ""
            End If


            TimeMark = GetTimeMark(t)
            ' Temperature arrives in hundredths of a degree, e.g. 2350 becomes "23.5 °C"; the
            ' decimal separator follows the current culture.
            Temperature = a_pe.Temperature / 100.0F & " °C"

        End Sub

        ''' <summary>
        ''' Formats as days/HH:mm:ss with the day count unpadded, e.g. 90061000 ms gives
        ''' "1/01:01:01".
        ''' </summary>
        Private Function GetTimeMark(ByVal a_interval As Long) As String
            Dim d As TimeSpan = TimeSpan.FromMilliseconds(a_interval)
            Dim TM_Str As String
            Dim Hours As String = d.Hours.ToString
            Dim Min As String = d.Minutes.ToString
            Dim Sec As String = d.Seconds.ToString

            If Hours.Length < 2 Then Hours = "0" & Hours
            If Min.Length < 2 Then Min = "0" & Min
            If Sec.Length < 2 Then Sec = "0" & Sec

            TM_Str = d.Days.ToString + "/" + Hours + ":" + Min + ":" + Sec
            Return (TM_Str)
        End Function

        Private Sub SetEventTexts(ByVal a_code As Integer)
            Dim event_name As String
            Dim group_name As String
            Dim code As Integer
            Dim group As Integer
            Dim stateOn As Boolean

            ' Bits 0-3 are the event code, bits 4-14 the group and bit 15 the on/off state.
            ' Example: 32787 gives code 3, group 1, state on, which maps to txt_ER_VoltageLow and
            ' txt_ON.
            code = a_code And 15
            group = (a_code And 32752) >> 4
            stateOn = (a_code And 32768) <> 0

            ' The results are translator keys, not display text; UpdateTable translates them at
            ' draw time so a language switch needs no re-decode.
            Select Case group
                Case 0
                    group_name = "txt_ER_Group_0_Name"
                    Select Case code
                        Case 0
                            event_name = "txt_ER_NVRamErr"
                        Case Else
                            event_name = "txt_ER_CodeNotDefined"
                    End Select

                Case 1
                    group_name = "txt_ER_Group_1_Name"
                    Select Case code
                        Case 0
                            event_name = "txt_ER_NoSignal"
                        Case 1
                            event_name = "txt_ER_NoMeasuring"
                        Case 2
                            event_name = "txt_ER_MicrowaveErr"
                        Case 3
                            event_name = "txt_ER_VoltageLow"
                        Case Else
                            event_name = "txt_ER_CodeNotDefined"
                    End Select
                Case 2
                    group_name = "txt_ER_Group_2_Name"
                    Select Case code
                        Case 5
                            event_name = "txt_ER_ESInvalid"
                        Case 10
                            event_name = "txt_ER_ScanErr"
                        Case 13
                            event_name = "txt_ER_TempHigh"
                        Case Else
                            event_name = "txt_ER_CodeNotDefined"
                    End Select

                Case 3
                    group_name = "txt_ER_Group_3_Name"
                    Select Case code
                        Case 0
                            event_name = "txt_ER_MeasDetected"
                        Case 1
                            event_name = "txt_ER_TankBottomDetected"
                        Case 2
                            event_name = "txt_ER_CurrTestMode"
                        Case 3
                            event_name = "txt_ER_MeasFrozen"
                        Case 6
                            event_name = "txt_ER_OverfillDetected"
                        Case 10
                            event_name = "txt_ER_ESRecording"
                        Case Else
                            event_name = "txt_ER_CodeNotDefined"
                    End Select

                Case 4
                    group_name = "txt_ER_Group_4_Name"
                    Select Case code
                        Case 2
                            event_name = "txt_ER_SweepLow"
                        Case 12
                            event_name = "txt_ER_MicrowaveScanErr"
                        Case 14
                            event_name = "txt_ER_Err"
                        Case 15
                            event_name = "txt_ER_Ready"

                        Case Else
                            event_name = "txt_ER_CodeNotDefined"
                    End Select


                Case Else
                    group_name = "txt_ER_CodeNotDefined"
                    event_name = "txt_ER_CodeNotDefined"
            End Select

            If stateOn Then
                State = "txt_ON"
            Else
                State = "txt_OFF"
            End If

            Type = group_name
            Name = event_name
            TypeUndefinedCode = ""
            ' Unknown groups or codes keep their raw number as a suffix, e.g. group 7 shows the
            ' "not defined" text followed by " - 7".
            If group_name = "txt_ER_CodeNotDefined" Then
                TypeUndefinedCode = " - " + group.ToString
            End If
            NameUndefinedCode = ""
            If event_name = "txt_ER_CodeNotDefined" Then
                NameUndefinedCode = " - " + code.ToString
            End If

        End Sub
    End Structure

    ''' <summary>
    ''' Raw protocol as parsed from the device string; Entries are in string order, oldest index
    ''' first.
    ''' </summary>
    Public Structure T_ErrorProtocol
        Dim Size As Integer
        Dim GloTimer As Long
        Dim RevisionCode As Integer
        Dim Entries() As T_ProtocolEntry
    End Structure
    Public Structure T_ProtocolEntry
        Dim EventTime As Long
        Dim EventCode As Integer
        Dim Temperature As Integer
    End Structure

    ''' <summary>
    ''' Creates the progress control in code before SetLanguage, because SetLanguage writes
    ''' HBT_1.TransferText; without it that call would throw and the whole translation would be
    ''' silently skipped.
    ''' </summary>
    Public Sub New(ByVal a_args() As IFunctionArgument, _
                        ByVal a_env As IAppEnvironment)
        MyBase.New(a_args, a_env)

        InitializeComponent()

        HBT_1 = New CHartBlockTransfer(a_args, a_env)
        HBT_1.BackColor = System.Drawing.Color.White
        HBT_1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        HBT_1.ForeColor = System.Drawing.Color.Black
        HBT_1.Location = New System.Drawing.Point(64, 88)
        HBT_1.Name = "HBT_1"
        HBT_1.Size = New System.Drawing.Size(472, 56)
        HBT_1.TabIndex = 18
        HBT_1.TransferText = "Something in progress"
        HBT_1.Visible = False

        Me.Controls.Add(HBT_1)


        Me.Translator.AddDictionaryFile("PrFunc_ha45d001")
        SetLanguage(a_env.Language)
        ' Selects defaults after SetLanguage, because that method rebuilds cbMaxNumber's items and
        ' restores the earlier index.
        cbxSelector.SelectedIndex = 0
        cbMaxNumber.SelectedIndex = 0

        m_TelDataLen = Byte.Parse(a_args(C_MaxTelDataLength).IntValue.ToString)
        ' Rebuilds the grid from the protocol and timestamp saved by an earlier upload, with no
        ' message if nothing usable is stored.
        Call Me.CreateProtocolData(a_args(C_LastTimeStamp).Value, a_args(C_LastProtocol).Value, True)

        ' An empty communication item means no device; SetButtonsState then keeps every control
        ' disabled.
        If a_args(0).CommunicationItem = "" Then
            Me.AppEnvironment.ShowMessage(Me.Translator.GetEntry("msg_DeviceIsNotConnected"), lblHeader.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        End If
        SetButtonsState(True)


    End Sub

    Public Sub New()
        MyBase.New()

        InitializeComponent()

    End Sub


    ''' <summary>
    ''' Closes the transfer control before disposing the form that owns it.
    ''' </summary>
    Public Overrides Function Close() As Boolean
        HBT_1.Close()
        Me.Dispose(True)
        Return MyBase.Close()

    End Function

    ''' <summary>
    ''' Any exception here is swallowed, so a missing control or item leaves the rest of the texts
    ''' untranslated.
    ''' </summary>
    Public Overrides Sub SetLanguage(ByVal a_lng As String)
        Try
            MyBase.SetLanguage(a_lng)

            With Me.Translator
                Me.lblHeader.Text = "  " + .GetEntry("ErrRec_Header")
                Me.btnUpdate.Text = .GetEntry("btn_Update")
                Me.btnClearErrors.Text = .GetEntry("btn_ClearErrors")
                Me.btnCancel.Text = .GetEntry("btn_Cancel")

                Me.cbxSelector.Items(0) = .GetEntry("txt_AllRecords")
                Me.cbxSelector.Items(1) = .GetEntry("txt_OldRecords")

                ' The item list is cleared and refilled, which would lose the selection, so the
                ' index is saved and put back.
                Dim idx As Integer = cbMaxNumber.SelectedIndex

                Me.cbMaxNumber.Items.Clear()
                Me.cbMaxNumber.Items.Add(.GetEntry("txt_ReadAllRecords"))
                Me.cbMaxNumber.Items.Add(.GetEntry("txt_Last") + " " + CStr(10) + " " + .GetEntry("txt_Records"))
                Me.cbMaxNumber.Items.Add(.GetEntry("txt_Last") + " " + CStr(20) + " " + .GetEntry("txt_Records"))
                Me.cbMaxNumber.Items.Add(.GetEntry("txt_Last") + " " + CStr(50) + " " + .GetEntry("txt_Records"))

                cbMaxNumber.SelectedIndex = idx

                Me.FG.Item(0, 0) = .GetEntry("ErrRec_SNum")
                Me.FG.Item(0, 1) = .GetEntry("ErrRec_Type")
                Me.FG.Item(0, 2) = .GetEntry("ErrRec_Event")
                Me.FG.Item(0, 3) = .GetEntry("ErrRec_State")
                Me.FG.Item(0, 4) = .GetEntry("ErrRec_TimeMark")
                Me.FG.Item(0, 5) = .GetEntry("ErrRec_PCTime")
                Me.FG.Item(0, 6) = .GetEntry("ErrRec_Temperature")

                Me.HBT_1.TransferText = .GetEntry("txt_UploadErrProtocol")

                ' Redraws existing rows so the translated type, event and state texts change
                ' language too.
                Me.UpdateTable(1, m_EventsInfo.EventData)
            End With

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Fills rows from a_TabRowIdx on, one per event, plus a separator row whenever the group
    ''' number drops. Example: groups 1, 1, 0, 0 starting at row 1 give five rows, then six once the
    ''' separator lands at row 3, with event 2 at row 4. The first column keeps the unshifted event
    ''' number, so separators don't change the numbering.
    ''' </summary>
    Private Sub UpdateTable(ByVal a_TabRowIdx As Integer, ByVal a_EventData() As T_EventData)
        Dim i As Integer
        Dim LastGroup As Integer
        Dim Last As Integer
        Dim RowIdxOffset As Integer
        Dim EmptyLine As String = "==============================="
        Dim Translator As CJaldetoPrivateGUITranslator

        If a_EventData Is Nothing Then Return

        If a_TabRowIdx < 1 Then a_TabRowIdx = 1
        Last = a_EventData.Length
        FG.Rows.Count = a_TabRowIdx + Last

        RowIdxOffset = a_TabRowIdx
        Translator = Me.Translator
        LastGroup = a_EventData(0).TimeGroup

        For i = 0 To Last - 1
            ' Groups fall as the index rises, so a smaller value marks the start of a newer power
            ' cycle.
            If LastGroup > a_EventData(i).TimeGroup Then

                LastGroup = a_EventData(i).TimeGroup
                Me.FG.Rows.Count += 1
                Me.FG.Rows(i + a_TabRowIdx).Item(0) = ""
                Me.FG.Rows(i + a_TabRowIdx).Item(1) = EmptyLine
                Me.FG.Rows(i + a_TabRowIdx).Item(2) = EmptyLine
                Me.FG.Rows(i + a_TabRowIdx).Item(3) = EmptyLine
                Me.FG.Rows(i + a_TabRowIdx).Item(4) = EmptyLine
                Me.FG.Rows(i + a_TabRowIdx).Item(5) = EmptyLine
                Me.FG.Rows(i + a_TabRowIdx).Item(6) = EmptyLine
                ' Shifts every later event down one row to make room for the separator just
                ' written.
                a_TabRowIdx += 1
            End If
            Me.FG.Rows(i + a_TabRowIdx).Item(0) = i + RowIdxOffset
            Me.FG.Rows(i + a_TabRowIdx).Item(1) = Translator.GetEntry(a_EventData(i).Type) + a_EventData(i).TypeUndefinedCode
            Me.FG.Rows(i + a_TabRowIdx).Item(2) = Translator.GetEntry(a_EventData(i).Name) + a_EventData(i).NameUndefinedCode
            Me.FG.Rows(i + a_TabRowIdx).Item(3) = Translator.GetEntry(a_EventData(i).State)
            Me.FG.Rows(i + a_TabRowIdx).Item(4) = a_EventData(i).TimeMark
            Me.FG.Rows(i + a_TabRowIdx).Item(5) = a_EventData(i).PC_Time
            Me.FG.Rows(i + a_TabRowIdx).Item(6) = a_EventData(i).Temperature
        Next

    End Sub

    ''' <summary>
    ''' The string needs a 16-character header plus at least one 16-character entry, so anything
    ''' shorter counts as having no records. The message is suppressed for the silent rebuild at
    ''' startup.
    ''' </summary>
    Private Sub CreateProtocolData(ByVal a_time As String, ByVal a_str As String, ByVal a_SuppressMessage As Boolean)
        If a_str.Length < 32 Then
            If Not a_SuppressMessage Then
                Me.AppEnvironment.ShowMessage(Me.Translator.GetEntry("msg_NoErrorRecords"), _
                                   Me.Translator.GetEntry("ErrRec_Header"), _
                                   MessageBoxButtons.OK, _
                                   MessageBoxIcon.Information, _
                                   MessageBoxDefaultButton.Button1)
            End If
            Return
        End If


        Dim i As Integer
        Dim eps As Integer
        Dim PTime As DateTime
        Dim Prot As T_ErrorProtocol

        Prot.Size = m_RC.GetIntegerFromUint16(a_str, 0)
        Prot.GloTimer = m_RC.GetLongFromUint32(a_str, 4)
        Prot.RevisionCode = m_RC.GetIntegerFromUint16(a_str, 12)
        ' After the header is stripped, every 16 characters is one entry, and a partial tail is
        ' ignored. Example: 64 characters leave 48, giving 3 entries.
        a_str = a_str.Remove(0, C_ActualAccesslevel)
        eps = a_str.Length \ C_ActualAccesslevel
        ReDim Prot.Entries(eps - 1)
        For i = 0 To eps - 1
            Prot.Entries(i).EventTime = m_RC.GetLongFromUint32(a_str, i * C_ActualAccesslevel)
            Prot.Entries(i).EventCode = m_RC.GetIntegerFromUint16(a_str, i * C_ActualAccesslevel + 8)
            Prot.Entries(i).Temperature = m_RC.GetIntegerFromInt16(a_str, i * C_ActualAccesslevel + 12)
        Next

        ' Throws if a_time doesn't match the date format in the current culture.
        PTime = DateTime.ParseExact(a_time, C_DEFAULT_DATE_FORMAT, CultureInfo.CurrentCulture)

        Me.m_EventsInfo.Init(Prot, PTime)
        Me.UpdateTable(1, Me.m_EventsInfo.EventData)
        FG.Visible = True
    End Sub

    ''' <summary>
    ''' Cancel is enabled only while the other controls are disabled, i.e. during a job; with no
    ''' device, everything stays off.
    ''' </summary>
    Private Sub SetButtonsState(ByVal a_Enabled As Boolean)
        Dim CanEnable As Boolean = Not Me.FunctionArguments(0).CommunicationItem = ""
        If CanEnable Then
            btnUpdate.Enabled = a_Enabled
            cbxSelector.Enabled = a_Enabled
            cbMaxNumber.Enabled = a_Enabled
            btnClearErrors.Enabled = a_Enabled
            btnCancel.Enabled = Not a_Enabled
        Else
            btnUpdate.Enabled = False
            cbxSelector.Enabled = False
            cbMaxNumber.Enabled = False
            btnClearErrors.Enabled = False
            btnCancel.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Hides the grid during the upload and remembers whether it was shown, so a failed start or a
    ''' failed job can restore it.
    ''' </summary>
    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        Dim MaxNumber As Byte
        m_GridWasVisible = Me.FG.Visible
        Me.FG.Visible = False
        HBT_1.Init(Me.FunctionArguments, Me.AppEnvironment, 0)

        ' Index 0 (read all) maps to 0; indexes 1-3 match the 10/20/50 entries built in
        ' SetLanguage.
        Select Case cbMaxNumber.SelectedIndex
            Case 1
                MaxNumber = 10
            Case 2
                MaxNumber = 20
            Case 3
                MaxNumber = 50
            Case Else
                MaxNumber = 0
        End Select

        ' The controls are locked only if the read actually started; otherwise the grid is
        ' restored right away.
        If HBT_1.ReadPort131(C_PORT_131_OFFSET, 0, 968, MaxNumber, m_TelDataLen) Then
            m_TimeStamp = DateTime.Now
            HBT_1.Visible = True
            btnCancel.Visible = True
            SetButtonsState(False)
        Else
            Me.FG.Visible = m_GridWasVisible
        End If
    End Sub


    Private Sub btnClearErrors_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearErrors.Click
        ' Clearing needs an access level of at least 2. The selector index (all records or old
        ' records) is written to the device, and the result comes back through WriteAsyncEvent or
        ' ErrorAsyncEvent.
        If FunctionArguments(C_ActualAccesslevel).IntValue < 2 Then
            Dim Ttl As String = Me.Translator.GetEntry("ErrRec_Header")
            Dim Msg As String = Me.Translator.GetEntry("msg_EnterServicePassword")
            Me.AppEnvironment.ShowMessage(Msg, Ttl, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return
        End If
        SetButtonsState(False)
        Me.FunctionArguments(C_DeleteErrorSelector).IntValue = cbxSelector.SelectedIndex
        Me.WriteToDevice(Me.FunctionArguments(C_DeleteErrorSelector))
    End Sub

    ''' <summary>
    ''' Ends in JobFinished with UserRequest, which restores the controls without an error message.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        HBT_1.CancelJob(CHartBlockTransfer.eJobFinishedReason.UserRequest)
    End Sub

    ''' <summary>
    ''' Runs for every outcome: it hides the progress, unlocks the controls and closes the transfer.
    ''' </summary>
    Private Sub JobFinished(ByVal a_Reason As CHartBlockTransfer.eJobFinishedReason) Handles HBT_1.JobFinished
        Dim Ttl As String
        Dim Msg As String

        HBT_1.Visible = False
        btnCancel.Visible = False
        SetButtonsState(True)
        If a_Reason <> CHartBlockTransfer.eJobFinishedReason.Success Then Me.FG.Visible = m_GridWasVisible

        ' The new data and timestamp are saved in the function arguments before parsing, so a
        ' later constructor call can rebuild this table.
        If a_Reason = CHartBlockTransfer.eJobFinishedReason.Success Then
            Dim Dt As String = m_TimeStamp.ToString(C_DEFAULT_DATE_FORMAT, CultureInfo.CurrentCulture)
            Me.FunctionArguments(C_LastProtocol).Value = HBT_1.ExtractedData
            Me.FunctionArguments(C_LastTimeStamp).Value = Dt
            Me.RaiseUpdateDataEvent()
            CreateProtocolData(Dt, HBT_1.ExtractedData, False)
        ElseIf a_Reason <> CHartBlockTransfer.eJobFinishedReason.UserRequest Then
            Ttl = Me.Translator.GetEntry("ErrRec_Header")
            Msg = Me.Translator.GetEntry("msg_ER_UploadFailed")
            Me.AppEnvironment.ShowMessage(Msg, Ttl, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Me.AppEnvironment.Communication.abortAllAsync()
        End If
        HBT_1.Close()
    End Sub


    ''' <summary>
    ''' Tells a failed delete apart from a failed read by comparing the failing item with the delete
    ''' selector argument.
    ''' </summary>
    Protected Overloads Overrides Sub ICommunication_ErrorAsyncEvent(ByVal a_args As ICommunicationItemEventArgs)
        HBT_1.Visible = False
        btnCancel.Visible = False
        SetButtonsState(True)

        If a_args.Item = Me.FunctionArguments(C_DeleteErrorSelector).CommunicationItem Then
            Me.AppEnvironment.ShowMessage(Me.Translator.GetEntry("msg_ErrorDeletingFailed") & vbNewLine & "Response code - " & a_args.ResponseCode(0).ToString, _
                               lblHeader.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        Else
            Me.AppEnvironment.ShowMessage(Me.Translator.GetEntry("msg_ReadErrRecordsFailed"), _
                                lblHeader.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        End If
    End Sub

    ''' <summary>
    ''' Only the delete selector is written by this class, so a completed write is reported as a
    ''' successful deletion.
    ''' </summary>
    Protected Overloads Overrides Sub ICommunication_WriteAsyncEvent(ByVal a_args As ICommunicationItemEventArgs)
        SetButtonsState(True)
        Me.AppEnvironment.ShowMessage(Me.Translator.GetEntry("msg_ErrorDeletingSuccess"), _
                           lblHeader.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)

    End Sub

    ''' <summary>
    ''' Re-enables the controls once the base class finishes pushing data to the external control.
    ''' </summary>
    Private Sub DataToExternalControlUpdated() Handles MyBase.UpdateDataToExternalControlFinished
        SetButtonsState(True)
    End Sub

    ''' <summary>
    ''' Declared WithEvents so JobFinished can handle its completion event.
    ''' </summary>
    Friend WithEvents HBT_1 As CHartBlockTransfer
End Class
