' Drives a multi-step wizard for a device's current output: the user uploads the device
' configuration, picks an output function, enters the range pair for that function, makes choices
' on further combo-box pages, checks a summary and then stores the result to the device or to the
' database. Each page state owns a list of CParameter controls in m_ActualStateInfo. These are
' created once in the constructor and afterwards only shown or hidden by UpdateGUI. Button presses
' arrive in StateChanged, which validates the page, picks the next state and redraws. User edits
' flow through ValueChangedByUser into FunctionArguments and an update-event round trip. A
' snapshot taken when the upload reaches 100 percent lets Cancel put every argument back.
Imports System
Imports MIDETRA.DTM.PrivateFunctions
Imports JALDETO.GUI
Imports JALDETO.GUI.Controls
Imports PrFunc_ha45d001.CLibTypes

''' <summary>
''' Page states are plain integers held in m_ActualState. The code here sets the base class's State
''' only to undo or redirect a step.
''' </summary>
Friend Class CMethodCurrentOutputSetup_2
    Inherits CJaldetoAuxGUIMethod

#Region " Members "

    ''' <summary>
    ''' Page states in wizard order. States 0, 1 and 6 get no parameter controls, so their Prm stays
    ''' Nothing.
    ''' </summary>
    Private Const STATE_INITIAL As Integer = 0
    Private Const STATE_COMPLETE_UPLOAD As Integer = 1
    Private Const STATE_OUTPUT_FUNCTION As Integer = 2
    Private Const STATE_RANGE As Integer = 3
    Private Const STATE_OUTPUT_RANGE As Integer = 4
    Private Const STATE_OUTPUT_ERROR As Integer = 5
    Private Const STATE_SUMMARY_INFO As Integer = 6

    ''' <summary>
    ''' Holds the controls shown on one page, in the order they were added.
    ''' </summary>
    Private Structure T_StateInfo
        Dim Prm() As CParameter
    End Structure

    ''' <summary>
    ''' Copied from argument 0 at construction. When nonzero, Cancel is offered on the start page
    ''' and UpdateDB reports finish or cancel through argument 0.
    ''' </summary>
    Private m_SetupMode As Integer
    ''' <summary>
    ''' One entry per state, indexed 0 to STATE_SUMMARY_INFO, so Length is 7 and Length - 2 is
    ''' STATE_OUTPUT_ERROR, the last state with controls.
    ''' </summary>
    Private m_ActualStateInfo(STATE_SUMMARY_INFO) As T_StateInfo
    Private m_ActualState As Integer
    ''' <summary>
    ''' The control whose edit started the current update. UpdateGUI gives it focus back after
    ''' redrawing, and StateChanged clears it on every button press.
    ''' </summary>
    Private m_SrcRaiseUpdate As CParameter
    ''' <summary>
    ''' Cleared before each update event, so the next UpdateDataFromExternalControl call reads from
    ''' the external control and the call after it writes back.
    ''' </summary>
    Private m_DataFromExternalControlUpdated As Boolean
    ''' <summary>
    ''' Set by Cancel. From then on the start page disables Cancel, Back and Next.
    ''' </summary>
    Private m_DoNotExecuteSetupAnyMore As Boolean
    ''' <summary>The arguments' values as the upload read them, which Cancel restores; Nothing before the upload.</summary>
    Private m_UploadedValues() As String

    ''' <summary>
    ''' Top of the first row of parameters; the range page puts its five first-row values here.
    ''' </summary>
    Private Const TOP_FOR_FIRST_PARAMETER As Integer = 53
    ''' <summary>
    ''' Top of the second row, used on the range page for the five values paired with the first row.
    ''' </summary>
    Private Const TOP_FOR_SECOND_PARAMETER As Integer = 83

#End Region

#Region " Constructor "

    Public Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        MyBase.New(a_args, a_env)

        InitializeComponent()

        ' Kept for the asynchronous full-device read started by UploadConfigData.
        m_Comm = a_env.Communication
        SepPanel.BackColor = CStyleGuideColors.COLOR_NAVIGATION
        ctlInfoPage.TextOnly = True

        Me.Translator.AddDictionaryFile("PrFunc_ha45d001")

        ' Runs before InitStatesInfo, so every Prm is still Nothing here and only the base texts
        ' and the start page are updated.
        SetLanguage(a_env.Language)

        InitStatesInfo(a_args, a_env)

        ' Argument 0 is read as the setup mode and then zeroed, because UpdateDB later uses the
        ' same argument to report how the wizard ended.
        m_SetupMode = a_args(0).IntValue
        a_args(0).IntValue = 0
        m_DoNotExecuteSetupAnyMore = False
        UpdateGUI(True)
        Dim timeStamp As String = DateTime.Now.ToString(Globalization.DateTimeFormatInfo.CurrentInfo.RFC1123Pattern, System.Globalization.CultureInfo.InvariantCulture)
    End Sub

    'TEST-3 constructor to avoid error message when calling from components
    Public Sub New()
        ' Designer constructor: no parameter controls are created and m_Comm stays unset, so only
        ' the layout exists.
        MyBase.New()

        InitializeComponent()

    End Sub

#End Region

#Region " Initialization of Language and GUI States "

    ''' <summary>
    ''' Lets the window close only from the start page. On any other page it warns that the method
    ''' is in progress and returns False.
    ''' </summary>
    Public Overrides Function Close() As Boolean

        If m_ActualState = STATE_INITIAL Then
            Try
                ' unhook all the event handlers
                For s As Integer = STATE_COMPLETE_UPLOAD To (m_ActualStateInfo.Length - 2) ' CAUTION: In this code, does not happen anything, because, m_ActualStateInfo.Length is 7 ... because the STATE_SUMMARY_INFO is 6 and the lenght of the array is 6+1=7, so... "7 - 2" = 5 = STATE_OUTPUT_ERROR ... DO NOT CHANGE!
                    For i As Integer = 0 To (m_ActualStateInfo(s).Prm.Length - 1)
                        RemoveHandler m_ActualStateInfo(s).Prm(i).ValueChanged, AddressOf ValueChangedByUser
                    Next i
                Next s
            Catch ex As Exception
            End Try
            Dispose(True)
            Return MyBase.Close()
        End If

        With Translator
            AppEnvironment.ShowMessage(.GetEntry("msg_MethodInProgress"), _
                                       .GetEntry("Ctrl_CurrentOutputSetup"), _
                                       MessageBoxButtons.OK, _
                                       MessageBoxIcon.Exclamation, _
                                       MessageBoxDefaultButton.Button1)
        End With

        Return False
    End Function

    ''' <summary>
    ''' Passes the language to the base form and to each parameter control, then redraws the current
    ''' page so its texts change too. Any error is swallowed.
    ''' </summary>
    Public Overrides Sub SetLanguage(ByVal a_lng As String)
        Try
            MyBase.SetLanguage(a_lng)

            If Not m_ActualStateInfo Is Nothing Then
                Dim stcInfo As T_StateInfo
                For Each stcInfo In m_ActualStateInfo
                    If Not stcInfo.Prm Is Nothing Then
                        Dim prm As CParameter
                        For Each prm In stcInfo.Prm
                            prm.SetLanguage(FunctionArguments, a_lng)
                        Next prm
                    End If
                Next stcInfo
            End If

            UpdateGUI(True)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Appends one control to a state's list. The array grows by one, and the new control joins the
    ''' form, spans from the left edge up to SepPanel and is stacked by its index; e.g. index 2 sits
    ''' at 53 + 2 * Height. Its ValueChanged event is routed to ValueChangedByUser. Errors are
    ''' swallowed.
    ''' </summary>
    Private Sub AddParameterToStateInfo(ByVal a_StateIndex As Integer, _
                                        ByVal a_PrmType As LibTypesPublic.eParameterType, _
                                        ByVal a_argIdx As Integer, _
                                        ByVal a_args() As IFunctionArgument, _
                                        ByVal a_env As IAppEnvironment, _
                                        ByVal a_DisplayFormat As String)
        Try
            Dim len As Integer
            If m_ActualStateInfo(a_StateIndex).Prm Is Nothing Then
                len = 0
            Else
                len = m_ActualStateInfo(a_StateIndex).Prm.Length
            End If
            ' ReDim Preserve on index len grows an empty list to one slot and a list of n slots to
            ' n + 1.
            ReDim Preserve m_ActualStateInfo(a_StateIndex).Prm(len)
            With m_ActualStateInfo(a_StateIndex)
                .Prm(len) = New CParameter(a_PrmType, a_argIdx, a_args, a_env, Translator, a_DisplayFormat)

                Controls.Add(.Prm(len))
                .Prm(len).Left = 0
                .Prm(len).Top = TOP_FOR_FIRST_PARAMETER + (.Prm(len).Height * len)
                .Prm(len).Width = SepPanel.Left
                AddHandler .Prm(len).ValueChanged, AddressOf ValueChangedByUser
            End With
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Builds every page's controls once. The combo-box pages use arguments 3, 5 and 7. The range
    ''' page gets ten value fields: Prm(0) to Prm(4) hold arguments 9, 13, 21, 25 and 17, and Prm(5)
    ''' to Prm(9) hold 11, 15, 23, 27 and 19. So Prm(k) and Prm(k + 5) form the pair for output
    ''' function k + 1.
    ''' </summary>
    Private Sub InitStatesInfo(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        '1st step state
        AddParameterToStateInfo(STATE_OUTPUT_FUNCTION, LibTypesPublic.eParameterType.ComboBox, _
                                3, a_args, a_env, "")

        '2nd step state
        AddParameterToStateInfo(STATE_OUTPUT_RANGE, LibTypesPublic.eParameterType.ComboBox, _
                                5, a_args, a_env, "")

        '3rd step state
        AddParameterToStateInfo(STATE_OUTPUT_ERROR, LibTypesPublic.eParameterType.ComboBox, _
                                7, a_args, a_env, "")

        ' Arguments 30 and 31 supply the display formats: 30 for arguments 9, 11, 13 and 15, and
        ' 31 for 17, 19, 21, 23, 25 and 27.
        Dim formatUnit As String

        '4rd step state
        formatUnit = a_args(30).Value
        AddParameterToStateInfo(STATE_RANGE, LibTypesPublic.eParameterType.Value, _
                                 9, a_args, a_env, formatUnit)

        AddParameterToStateInfo(STATE_RANGE, LibTypesPublic.eParameterType.Value, _
                                 13, a_args, a_env, formatUnit)

        formatUnit = a_args(31).Value
        AddParameterToStateInfo(STATE_RANGE, LibTypesPublic.eParameterType.Value, _
                                 21, a_args, a_env, formatUnit)

        AddParameterToStateInfo(STATE_RANGE, LibTypesPublic.eParameterType.Value, _
                                 25, a_args, a_env, formatUnit)

        AddParameterToStateInfo(STATE_RANGE, LibTypesPublic.eParameterType.Value, _
                                 17, a_args, a_env, formatUnit)

        ' All five first-row fields are moved onto one row, because UpdateGUI shows only one of
        ' them at a time.
        For Each prm As CParameter In m_ActualStateInfo(STATE_RANGE).Prm
            prm.Top = TOP_FOR_FIRST_PARAMETER
        Next prm

        formatUnit = a_args(30).Value
        AddParameterToStateInfo(STATE_RANGE, LibTypesPublic.eParameterType.Value, _
                                 11, a_args, a_env, formatUnit)
        AddParameterToStateInfo(STATE_RANGE, LibTypesPublic.eParameterType.Value, _
                                 15, a_args, a_env, formatUnit)

        formatUnit = a_args(31).Value
        AddParameterToStateInfo(STATE_RANGE, LibTypesPublic.eParameterType.Value, _
                                 23, a_args, a_env, formatUnit)
        AddParameterToStateInfo(STATE_RANGE, LibTypesPublic.eParameterType.Value, _
                                 27, a_args, a_env, formatUnit)

        AddParameterToStateInfo(STATE_RANGE, LibTypesPublic.eParameterType.Value, _
                                 19, a_args, a_env, formatUnit)

        ' The five fields added after that were stacked at 53 + Height * 5 and lower, so any top
        ' other than 53 marks a second-row field. This relies on the controls having a nonzero
        ' height.
        For Each prm As CParameter In m_ActualStateInfo(STATE_RANGE).Prm
            If prm.Top <> TOP_FOR_FIRST_PARAMETER Then
                prm.Top = TOP_FOR_SECOND_PARAMETER
            End If
        Next prm
    End Sub

#End Region

#Region " Update GUI "

    ''' <summary>
    ''' Shows an image from the application's Resources\PrivateImages folder, turning backslashes
    ''' into the platform's separator. The old image is disposed only after the new one is assigned.
    ''' If loading fails, the picture box is hidden and keeps its old image.
    ''' </summary>
    Private Sub LoadImage(ByVal a_FileName As String)
        Try
            Dim imagePath As String = AppEnvironment.AppPath & "\Resources\PrivateImages\"
            Dim oldImage As System.Drawing.Image = PictureBox1.Image
            PictureBox1.Image = System.Drawing.Image.FromFile((imagePath & a_FileName).Replace("\", IO.Path.DirectorySeparatorChar))
            If oldImage IsNot Nothing Then oldImage.Dispose()
            PictureBox1.Visible = True
        Catch ex As Exception
            PictureBox1.Visible = False
        End Try
    End Sub

    ''' <summary>
    ''' Adds one row to the summary list and appends the same data to the summary argument. A combo
    ''' value shows its name text and is stored as "name:text: ;". Any other value is shown
    ''' formatted with its unit but stored raw; e.g. name P, value 4 and unit U give "P:4:U;".
    ''' </summary>
    Private Sub AddToSummaryInfo(ByVal a_Prm As CParameter, ByVal a_SetupSummary As IFunctionArgument)
        If a_Prm.ParameterType = LibTypesPublic.eParameterType.ComboBox Then
            Dim formatedValue As String = CExtraction.GetNameTextFromValueList(a_Prm.ValueList, a_Prm.Value)
            ctlInfoPage.AddParameter(a_Prm.PrmName, _
                                     formatedValue, _
                                     "")
            a_SetupSummary.Value &= a_Prm.PrmName & ":" & formatedValue & ": ;"
        Else
            Dim formatedValue As String = Functions.CUtils.GetFormattedValue(a_Prm.Value, a_Prm.DisplayFormat)
            ctlInfoPage.AddParameter(a_Prm.PrmName, _
                                     formatedValue, _
                                     a_Prm.UnitName)
            a_SetupSummary.Value &= a_Prm.PrmName & ":" & a_Prm.Value & ":" & a_Prm.UnitName & ";"
        End If
    End Sub

    ''' <summary>
    ''' Fills the summary page with a text block whose blank lines push the finish hint down, three
    ''' column headers and the rows. Argument 29 is emptied first. It then collects the output
    ''' function, the range pair chosen by argument 3 and the output range, in that order.
    ''' </summary>
    Private Sub InitSummaryInfo()
        Try
            With Translator
                Dim totalMessage As String = vbCrLf
                totalMessage &= vbCrLf
                totalMessage &= "    " & .GetEntry("MethodCurrentOutputSetup_SummaryInfo") & vbCrLf
                totalMessage &= vbCrLf & vbCrLf & vbCrLf & vbCrLf & vbCrLf & vbCrLf
                totalMessage &= vbCrLf & vbCrLf & vbCrLf & vbCrLf & vbCrLf & vbCrLf & vbCrLf
                totalMessage &= vbCrLf & vbCrLf & vbCrLf
                totalMessage &= "    " & .GetEntry("MethodsSetup_PressFinish")
                ctlInfoPage.SetText(totalMessage)


                ' These are the standard column headers for the setup methods
                '------------------------------------------------------------
                '   Parameter   | value  
                '   (Setup 1)   | ...
                '   (Setup 2)   | ...
                '   (Setup 3)   | ...
                '------------------------------------------------------------

                Dim lvCol(-1) As String
                ReDim Preserve lvCol(2)
                lvCol(0) = .GetEntry("txt_Parameter")
                lvCol(1) = .GetEntry("txt_Value")
                lvCol(2) = .GetEntry("txt_Unit")
                ctlInfoPage.InitListView(lvCol)
            End With

            Dim summary As IFunctionArgument = FunctionArguments(29)
            summary.Value = ""
            Dim lowerIdx As Integer

            AddToSummaryInfo(m_ActualStateInfo(STATE_OUTPUT_FUNCTION).Prm(0), summary)

            Dim currentOutputFuncIdx As Integer = FunctionArguments(3).IntValue
            ' Output function 1 to 5 selects range pair 0 to 4. Any other value leaves pair 0.
            Select Case currentOutputFuncIdx
                Case 1
                    lowerIdx = 0
                Case 2
                    lowerIdx = 1
                Case 3
                    lowerIdx = 2
                Case 4
                    lowerIdx = 3
                Case 5
                    lowerIdx = 4
            End Select

            ' Prm(lowerIdx) comes from the first row and Prm(5 + lowerIdx) from the second. With
            ' output function 3, lowerIdx is 2, so arguments 21 and 23 are listed.
            AddToSummaryInfo(m_ActualStateInfo(STATE_RANGE).Prm(lowerIdx), summary)
            AddToSummaryInfo(m_ActualStateInfo(STATE_RANGE).Prm(5 + lowerIdx), summary)

            AddToSummaryInfo(m_ActualStateInfo(STATE_OUTPUT_RANGE).Prm(0), summary)

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Source of the full-device read started by UploadConfigData.
    ''' </summary>
    Private WithEvents m_Comm As ICommunication

    ''' <summary>
    ''' Redraws the current page. It hides every parameter control and panel, refreshes the current
    ''' state's controls from FunctionArguments (passing a_UseValueDB on to each), then shows only
    ''' what that state needs. A failure while hiding is swallowed so the page is still drawn.
    ''' </summary>
    Private Sub UpdateGUI(ByVal a_UseValueDB As Boolean)
        Dim stcInfo As T_StateInfo
        Dim i As Integer
        Try
            'first hide all form parameters
            For count As Integer = STATE_OUTPUT_FUNCTION To m_ActualStateInfo.Length - 2
                For i = 0 To m_ActualStateInfo(count).Prm.Length - 1
                    m_ActualStateInfo(count).Prm(i).Visible = False
                Next i
            Next count
        Catch ex As Exception
        End Try

        PictureBox1.Visible = False
        ctlInfoPage.Visible = False
        SepPanel.Visible = False
        UploadProgressBar.Visible = False

        ' The structure is copied, but its Prm still refers to the same array of controls, so
        ' changes to them show on the form.
        stcInfo = m_ActualStateInfo(m_ActualState)
        If Not stcInfo.Prm Is Nothing Then
            For i = 0 To stcInfo.Prm.Length - 1
                stcInfo.Prm(i).UpdateParameter(FunctionArguments, AppEnvironment, a_UseValueDB)
            Next i
        End If

        Select Case m_ActualState
            Case STATE_INITIAL
                ctlInfoPage.SetText(vbCrLf & Translator.GetEntry("MethodCurrentOutputSetup_StartText"))
                ctlInfoPage.Visible = True
                ctlInfoPage.TextOnly = True
                ' Cancel on the start page is offered only when the wizard was opened in a setup
                ' mode.
                If m_SetupMode <> 0 Then CJaldetoProgressBar1.CancelButtonEnabled = True
                'INFO:::
                'TO SET FALSE THE CAPABILITY TO RE-SET-UP THE DEVICE. IF 'SetDotNotExecuteSetupAnyMore' SET TO 'TRUE' WHEN PRESSED THE CANCEL BUTTON, THE DEVICE SET-UP CAN NOT BE CONFIGURED MORE... UNLESS RE-OPEN THE 'PROCESS CHANGING WIZARD AGAIN'.
                If m_DoNotExecuteSetupAnyMore = True Then
                    CJaldetoProgressBar1.CancelButtonEnabled = False
                    CJaldetoProgressBar1.BackButtonEnabled = False
                    CJaldetoProgressBar1.NextButtonEnabled = False
                End If
            Case STATE_COMPLETE_UPLOAD
                UploadProgressBar.Visible = True
            Case STATE_OUTPUT_FUNCTION
                stcInfo.Prm(0).Visible = True
            Case STATE_RANGE
                SepPanel.Visible = True

                ' Uses the same mapping as InitSummaryInfo, so both pages show the same pair. E.g.
                ' output function 5 shows Prm(4) and Prm(9), and 0 or 6 keeps Prm(0) and Prm(5).
                Dim rowToUpdate As Integer = 0

                Dim currentOutputFuncIdx As Integer = FunctionArguments(3).IntValue
                Select Case currentOutputFuncIdx
                    Case 1
                        rowToUpdate = 0
                    Case 2
                        rowToUpdate = 1
                    Case 3
                        rowToUpdate = 2
                    Case 4
                        rowToUpdate = 3
                    Case 5
                        rowToUpdate = 4
                End Select

                stcInfo.Prm(rowToUpdate).Visible = True
                stcInfo.Prm(rowToUpdate + 5).Visible = True

                ' The picture follows the first-row field of the visible pair.
                LoadImage(stcInfo.Prm(rowToUpdate).ImageFile)
            Case STATE_OUTPUT_RANGE, STATE_OUTPUT_ERROR
                stcInfo.Prm(0).Visible = True
            Case STATE_SUMMARY_INFO
                InitSummaryInfo()
                ctlInfoPage.Visible = True
                ctlInfoPage.TextOnly = False
        End Select

        ' Focus returns to the control whose edit triggered this redraw.
        If Not m_SrcRaiseUpdate Is Nothing Then
            m_SrcRaiseUpdate.Focus()
        End If
    End Sub

#End Region

#Region " Update DataBase and handle external control data update "

    ''' <summary>
    ''' Clears m_DataFromExternalControlUpdated and raises the update event. With a_WithUploadFromDB
    ''' it raises the event a second time; otherwise it redraws at once from the database values.
    ''' </summary>
    Private Sub UpdateDB_2(ByVal a_WithUploadFromDB As Boolean)

        m_DataFromExternalControlUpdated = False
        RaiseUpdateDataEvent()
        If a_WithUploadFromDB Then
            RaiseUpdateDataEvent()
        Else
            UpdateGUI(True)
        End If
    End Sub

    ''' <summary>
    ''' In setup mode, argument 0 carries the update kind. A finish or cancel resets the wizard to
    ''' its start page, raises one update event and skips UpdateDB_2. A standard update, or any
    ''' update outside setup mode, goes on to UpdateDB_2.
    ''' </summary>
    Private Sub UpdateDB(ByVal a_WithUploadFromDB As Boolean, ByVal a_UpdateInfo As eMethodUpdateInfo)
        If m_SetupMode <> 0 Then
            FunctionArguments(0).IntValue = CInt(a_UpdateInfo)
            If a_UpdateInfo <> eMethodUpdateInfo.StandardUpdate Then
                m_ActualState = STATE_INITIAL
                RaiseUpdateDataEvent()
                Exit Sub
            End If
        End If
        UpdateDB_2(a_WithUploadFromDB)
    End Sub

    ''' <summary>
    ''' Runs when the device write ends. It re-enables the form that StateChanged disabled for the
    ''' write and ends the wizard as finished.
    ''' </summary>
    Private Sub WriteOperationFinished() Handles MyBase.CommTransactionsFinished
        Enabled = True

        UpdateDB(False, eMethodUpdateInfo.TerminateFinish)
    End Sub

    ''' <summary>
    ''' Re-enables the form and reports the failure, but stays on the page. Response code 7 gets the
    ''' write-protect message; any other code and its text are put into the standard response
    ''' message.
    ''' </summary>
    Private Sub WriteOperationFinishedWithError(ByVal a_args As ICommunicationItemEventArgs) Handles MyBase.CommTransactionsFinishedWithError
        Enabled = True
        If Not a_args Is Nothing Then
            If a_args.ResponseCode(0) = 7 Then
                AppEnvironment.ShowMessage(Translator.GetEntry("msg_WriteProtectModeSupervisor"), _
                                           Translator.GetEntry("cpt_ErrorWritingDataToDevice"), _
                                           MessageBoxButtons.OK, _
                                           MessageBoxIcon.Error, _
                                           MessageBoxDefaultButton.Button1)
            Else
                AppEnvironment.ShowMessage(Translator.GetEntry("msg_StandardResponse").Replace("{$RESP_CODE}", a_args.ResponseCode(0).ToString()).Replace("{RESP_CODE_TEXT}", a_args.ResponseCodeText), _
                                           Translator.GetEntry("cpt_ErrorWritingDataToDevice"), _
                                           MessageBoxButtons.OK, _
                                           MessageBoxIcon.Error, _
                                           MessageBoxDefaultButton.Button1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Entry point for every parameter control's edit. It remembers the control for refocusing,
    ''' writes the value to its argument by ArgIndex and runs a standard update with a second update
    ''' event.
    ''' </summary>
    Public Sub ValueChangedByUser(ByVal Sender As CParameter, ByVal Val As String)
        Try
            m_SrcRaiseUpdate = Sender
            FunctionArguments(Sender.ArgIndex).Value = Val
            UpdateDB(True, eMethodUpdateInfo.StandardUpdate)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Alternates on m_DataFromExternalControlUpdated. The first call after UpdateDB_2 reads from
    ''' the external control and sets the flag. Later calls write back to it and redraw without
    ''' database values.
    ''' </summary>
    Public Overrides Sub UpdateDataFromExternalControl(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        If Not m_DataFromExternalControlUpdated Then
            MyBase.UpdateDataFromExternalControl(a_args, a_env)
            m_DataFromExternalControlUpdated = True
        Else
            MyBase.UpdateDataToExternalControl(a_args, a_env)
            UpdateGUI(False)
        End If
    End Sub

    ''' <summary>
    ''' Redraws without database values once the base class reports that the write to the external
    ''' control has finished.
    ''' </summary>
    Private Sub DataToExternalControlUpdated() Handles MyBase.UpdateDataToExternalControlFinished
        UpdateGUI(False)
    End Sub

    ''' <summary>
    ''' Handles the Back, Next and Cancel buttons, told apart by the button's Tag. Cancel restores
    ''' the values and ends the wizard. Next first checks the current page. The current state may
    ''' then redirect a_NewState before it becomes m_ActualState and the page is redrawn.
    ''' </summary>
    Protected Overrides Sub StateChanged(ByVal Sender As CJaldetoButton, ByVal a_NewState As Integer)

        Try
            If Sender Is Nothing Then Exit Sub

            m_SrcRaiseUpdate = Nothing

            Dim strTag As String = CStr(Sender.Tag)

            'INFO:::
            'IT SETS 'TRUE' THE CAPABILITY TO RE-SET-UP THE DEVICE. SO, WHEN PRESSED THE CANCEL BUTTON, THE DEVICE SET-UP CAN NOT BE CONFIGURED MORE... UNLESS RE-OPEN THE 'PROCESS CHANGING WIZARD AGAIN'.
            If strTag = "Cancel" Then
                m_DoNotExecuteSetupAnyMore = True
                ' restore all values to the start value
                Dim stateIdx As Integer
                For stateIdx = STATE_OUTPUT_FUNCTION To (m_ActualStateInfo.Length - 2)
                    ' Every argument is set back to what the upload read (before it, the value its
                    ' control held when created), before the cancel is reported.
                    For Each param As CParameter In m_ActualStateInfo(stateIdx).Prm
                        ' The snapshot is indexed like FunctionArguments, so ArgIndex picks the
                        ' same argument in both.
                        FunctionArguments(param.ArgIndex).Value = If(m_UploadedValues Is Nothing, param.InitialValue, m_UploadedValues(param.ArgIndex))
                    Next param
                Next stateIdx
                ' The state is reset before UpdateDB, and the Exit Sub below keeps the final
                ' assignment from overwriting it with a_NewState.
                m_ActualState = STATE_INITIAL

                UpdateDB(False, eMethodUpdateInfo.TerminateCancel)

                Exit Sub
            End If

            Dim stcInfo As T_StateInfo
            stcInfo = m_ActualStateInfo(m_ActualState)
            If strTag = "Next" AndAlso Not stcInfo.Prm Is Nothing Then
                ' check if all parameters are valid
                For Each prm As CParameter In stcInfo.Prm
                    ' One invalid control is enough: State is set back to the current page and
                    ' nothing else runs.
                    If prm.PrmInvalid = True Then
                        With Translator
                            AppEnvironment.ShowMessage(.GetEntry("msg_InvalidParameter"), _
                                                       .GetEntry("Ctrl_CurrentOutputSetup"), _
                                                       MessageBoxButtons.OK, _
                                                       MessageBoxIcon.Exclamation, _
                                                       MessageBoxDefaultButton.Button1)
                            State = m_ActualState
                            Exit Sub
                        End With
                    End If
                Next prm
            End If

            Select Case m_ActualState
                Case STATE_INITIAL
                    ' Any button on the start page starts the full device upload.
                    UploadConfigData()
                Case STATE_COMPLETE_UPLOAD
                    'only for substates
                Case STATE_OUTPUT_FUNCTION
                    ' When argument 3 is 0, Next jumps past the range page straight to the output
                    ' range page.
                    If FunctionArguments(3).IntValue = 0 Then
                        Select Case strTag
                            Case "Back"
                                ' do nothing
                            Case "Next"
                                a_NewState = STATE_OUTPUT_RANGE
                                State = a_NewState
                            Case "Cancel"
                                ' nothing to do
                        End Select
                    End If
                Case STATE_RANGE
                    'only for substates
                Case STATE_OUTPUT_RANGE
                    ' Also when argument 3 is 0, Back from here returns to the output function
                    ' page, past the range page.
                    If FunctionArguments(3).IntValue = 0 Then
                        Select Case strTag
                            Case "Back"
                                a_NewState = STATE_OUTPUT_FUNCTION
                                State = a_NewState
                            Case "Next"
                                'go on with the new state
                            Case "Cancel"
                                ' nothing to do
                        End Select
                    End If
                Case STATE_SUMMARY_INFO
                    Select Case strTag
                        Case "Back", "Cancel"
                            'Do nothing. Button Cancel handled by CJaldetoProgressBar
                            'Do nothing for Back
                        Case "Next"
                            ' With a communication item on argument 3, the user may write to the
                            ' device, and the form stays disabled until one of the write handlers
                            ' runs. Without one, Yes keeps the summary page and No ends the wizard
                            ' as finished.
                            If FunctionArguments(3).CommunicationItem <> "" Then
                                If AppEnvironment.ShowMessage(Translator.GetEntry("msg_WouldYouLikeStore"), Translator.GetEntry("Ctrl_InstallationSetup"), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then

                                    'Write data to device
                                    WriteToDevice(FunctionArguments)
                                    Enabled = False
                                Else
                                    UpdateDB(False, eMethodUpdateInfo.TerminateFinish)
                                End If
                            Else
                                If AppEnvironment.ShowMessage(Translator.GetEntry("msg_DataStoredInDBOnly"), Translator.GetEntry("Ctrl_InstallationSetup"), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                                    a_NewState = STATE_SUMMARY_INFO
                                    State = a_NewState
                                Else
                                    UpdateDB(False, eMethodUpdateInfo.TerminateFinish)
                                End If
                            End If
                    End Select
            End Select

            ' update the actual state and the GUI
            m_ActualState = a_NewState
            UpdateGUI(True)
        Catch ex As Exception
        End Try

    End Sub

#End Region

#Region " Full Device Upload "

    ''' <summary>
    ''' Progress callback of the full device read. At 100 percent, every argument value is copied in
    ''' argument order for Cancel to restore. Before that, Cancel uses each control's InitialValue.
    ''' </summary>
    Public Sub FullDeviceUpload(ByVal a_nProgressPercent As Integer, ByVal a_strErrorMsg As String)
        UploadProgressBar.Value = a_nProgressPercent
        If a_nProgressPercent = 100 Then m_UploadedValues = Array.ConvertAll(Of IFunctionArgument, String)(FunctionArguments, Function(a) a.Value)
    End Sub

    ''' <summary>
    ''' Resets the upload bar and starts reading the whole device in the background, with progress
    ''' reported through FullDeviceUpload.
    ''' </summary>
    Public Sub UploadConfigData()
        UploadProgressBar.SetValue(0, 0, 100)
        m_Comm.readCompleteDeviceAsync(AddressOf FullDeviceUpload)
    End Sub

#End Region

End Class
