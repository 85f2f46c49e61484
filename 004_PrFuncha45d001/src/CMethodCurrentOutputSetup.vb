' A multi-page wizard that edits current-output settings held in the function argument array: an
' output function, a pair of range values picked by that function, an output range and an error
' behaviour, followed by a summary page. Each page owns a list of CParameter controls built once
' by InitStatesInfo. StateChanged moves between pages, UpdateGUI hides everything and shows only
' the current page's controls, and ValueChangedByUser writes edits back into the arguments and
' raises the base update event. On Finish the summary decides whether to write to the device,
' which disables the form until one of the communication-finished handlers runs. Argument 0
' carries the setup mode in and the termination kind out, and argument 29 receives a text summary.
Imports JALDETO.GUI
Imports JALDETO.GUI.Controls
Imports JALDETO.GUI.CustomerGUIControl

Imports MIDETRA.DTM.PrivateFunctions
Imports MIDETRA.DTM
Imports PrFunc_ha45d001.LibTypesPublic
Imports PrFunc_ha45d001.Functions

Friend Class CMethodCurrentOutputSetup
    Inherits CJaldetoAuxGUIMethod


#Region "--------> Declarations <--------"
    ''' <summary>
    ''' Holds the parameter controls of one wizard page; Prm stays Nothing for the start and summary
    ''' pages, which get no controls, so every loop over it checks for Nothing first.
    ''' </summary>
    Private Structure T_StateInfo
        Public Prm() As CParameter
    End Structure

#Region "---> Constants <---"
    ' States
    ' --------
    Private Const STATE_INITIAL As Integer = 0
    ''' <summary>
    ''' Page numbers double as indices into m_ActualStateInfo and as the values compared with
    ''' a_NewState and Me.State in StateChanged.
    ''' </summary>
    Private Const STATE_OUTPUT_FUNCTION As Integer = 1
    Private Const STATE_RANGE As Integer = 2
    Private Const STATE_OUTPUT_RANGE As Integer = 3
    Private Const STATE_OUTPUT_ERROR As Integer = 4
    Private Const STATE_SUMMARY_INFO As Integer = 5
#End Region

#Region "---> Members <---"
    ''' <summary>
    ''' Read from argument 0 at construction; a nonzero value enables Cancel on the start page and
    ''' makes UpdateDB report termination kinds through argument 0.
    ''' </summary>
    Private m_SetupMode As Integer

    ''' <summary>
    ''' Declared with upper bound STATE_SUMMARY_INFO, so it has one entry per state, indices 0 to 5.
    ''' </summary>
    Private m_ActualStateInfo(STATE_SUMMARY_INFO) As T_StateInfo
    Private m_ActualState As Integer

    ''' <summary>
    ''' The control whose edit raised the last update; UpdateGUI refreshes it with False instead of
    ''' a_UseValueDB and gives it focus again, and StateChanged clears it so page changes refresh
    ''' every control alike.
    ''' </summary>
    Private m_SrcRaiseUpdate As CParameter
    Private m_DoNotExecuteSetupAnyMore As Boolean

    ''' <summary>
    ''' Set by AddToSummaryInfo when any summarized parameter reports PrmModified; on Finish it
    ''' decides whether storing is offered at all or the wizard finishes directly.
    ''' </summary>
    Private m_ParameterFromSummaryChanged As Boolean
#End Region

#End Region

    ''' <summary>
    ''' Top positions of the two rows on the range page; other pages stack their controls downwards
    ''' from the first value by control height.
    ''' </summary>
    Private Const TOP_FOR_FIRST_PARAMETER As Integer = 53
    Private Const TOP_FOR_SECOND_PARAMETER As Integer = 83

#Region "--------> Constructor/Destructor <--------"
    Public Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        MyBase.New(a_args, a_env)

        'This call is required by the Windows Form-Designer
        InitializeComponent()

        'empty page should use the whole space
        Me.SepPanel.BackColor = CStyleGuideColors.COLOR_NAVIGATION
        Me.ctlInfoPage.TextOnly = True

        'Initialize the strings to be translated
        Me.Translator.AddDictionaryFile("PrFunc_ha45d001")
        ' SetLanguage runs before InitStatesInfo, so at this point no page has controls yet and
        ' only the translator and the start text are set.
        Me.SetLanguage(a_env.Language)


        'init GUI-members
        '-----------------
        Me.InitStatesInfo(a_args, a_env)
        ' Argument 0 is read as the setup mode and then overwritten with STATE_INITIAL, so the
        ' same slot can later carry the update kind written by UpdateDB.
        m_SetupMode = a_args(0).IntValue
        a_args(0).IntValue = STATE_INITIAL
        m_DoNotExecuteSetupAnyMore = False
        Me.UpdateGUI(True)
    End Sub

    ''' <summary>
    ''' Builds only the designer layout; no pages, dictionary or setup mode are set up here.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
#End Region

    ''' <summary>
    ''' Closing succeeds only on the start page: it detaches ValueChangedByUser from every page
    ''' control, disposes the form and returns the base result; on any other page it warns and
    ''' returns False.
    ''' </summary>
    Public Overrides Function Close() As Boolean
        'we can close the method only in initial state
        If (m_ActualState = STATE_INITIAL) Then
            Dim StateInfo As T_StateInfo
            Dim Prm As CParameter

            Try
                For Each StateInfo In m_ActualStateInfo
                    If Not StateInfo.Prm Is Nothing Then
                        For Each Prm In StateInfo.Prm
                            RemoveHandler Prm.ValueChanged, AddressOf ValueChangedByUser
                        Next
                    End If
                Next

            Catch ex As Exception

            End Try

            Me.Dispose(True)
            Close = MyBase.Close()
        Else
            '-> another method is already in progress
            With Translator
                AppEnvironment.ShowMessage(.GetEntry("msg_MethodInProgress"), .GetEntry("Ctrl_CurrentOutputSetup"), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            End With
            Close = False
        End If
    End Function
    ''' <summary>
    ''' Passes the new language to the base and to every existing page control, then redraws the
    ''' current page; an exception ends the update without a message.
    ''' </summary>
    Public Overrides Sub SetLanguage(ByVal a_lng As String)
        Dim StateInfo As T_StateInfo
        Dim prm As CParameter

        Try
            'Set current language for the Translator object
            MyBase.SetLanguage(a_lng)

            If Not m_ActualStateInfo Is Nothing Then
                'translate all dialog items shown in Summary page
                For Each StateInfo In m_ActualStateInfo
                    If Not StateInfo.Prm Is Nothing Then
                        For Each prm In StateInfo.Prm
                            prm.SetLanguage(FunctionArguments, a_lng)
                        Next
                    End If
                Next
            End If


            Me.UpdateGUI(True)
        Catch ex As Exception
        End Try
    End Sub


#Region "--------> Methods <--------"

    ''' <summary>
    ''' Appends one CParameter to a page's control list, adds it to the form and wires it to
    ''' ValueChangedByUser.
    ''' </summary>
    Private Sub AddParameterToStateInfo(ByVal a_StateIndex As Integer, ByVal a_PrmType As PrFunc_ha45d001.LibTypesPublic.eParameterType, _
                                ByVal a_argIdx As Integer, ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment, _
                                ByVal a_DisplayFormat As String)
        Try
            Dim CountOfPrms As Integer
            If m_ActualStateInfo(a_StateIndex).Prm Is Nothing Then
                CountOfPrms = 0
            Else
                CountOfPrms = m_ActualStateInfo(a_StateIndex).Prm.Length
            End If

            ' ReDim takes an upper bound, so bounding at CountOfPrms grows the array to
            ' CountOfPrms + 1 entries and the new control goes at index CountOfPrms; a Nothing
            ' list counts as empty.
            ReDim Preserve m_ActualStateInfo(a_StateIndex).Prm(CountOfPrms)

            With m_ActualStateInfo(a_StateIndex)
                .Prm(CountOfPrms) = New CParameter(a_PrmType, a_argIdx, a_args, a_env, Translator, a_DisplayFormat)
                Me.Controls.Add(.Prm(CountOfPrms))
                .Prm(CountOfPrms).Left = 0

                ' Stacks the control under the earlier ones: with a height of 30 the control at
                ' index 2 gets Top 53 + 60 = 113. Width SepPanel.Left keeps it left of the
                ' separator panel.
                .Prm(CountOfPrms).Top = TOP_FOR_FIRST_PARAMETER + (.Prm(CountOfPrms).Height * CountOfPrms)
                .Prm(CountOfPrms).Width = SepPanel.Left

                AddHandler .Prm(CountOfPrms).ValueChanged, AddressOf ValueChangedByUser
            End With
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Each single-choice page gets one combo box, bound to arguments 3, 5 and 7. The range page
    ''' gets ten value controls in two rows of five, and the order they are added defines the index
    ''' UpdateGUI and InitSummaryInfo pick from the range selection.
    ''' </summary>
    Private Sub InitStatesInfo(ByVal a_args() As MIDETRA.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As MIDETRA.DTM.PrivateFunctions.IAppEnvironment)

        AddParameterToStateInfo(STATE_OUTPUT_FUNCTION, eParameterType.ComboBox, 3, a_args, a_env, "")

        AddParameterToStateInfo(STATE_OUTPUT_RANGE, eParameterType.ComboBox, 5, a_args, a_env, "")

        AddParameterToStateInfo(STATE_OUTPUT_ERROR, eParameterType.ComboBox, 7, a_args, a_env, "")

        ' Argument 30 gives the display format for the controls on arguments 9, 13, 11 and 15;
        ' argument 31 gives it for 21, 25, 17, 23, 27 and 19.
        Dim DisplayFormat As String = a_args(30).Value
        AddParameterToStateInfo(STATE_RANGE, eParameterType.Value, 9, a_args, a_env, DisplayFormat)
        AddParameterToStateInfo(STATE_RANGE, eParameterType.Value, 13, a_args, a_env, DisplayFormat)

        DisplayFormat = a_args(31).Value
        AddParameterToStateInfo(STATE_RANGE, eParameterType.Value, 21, a_args, a_env, DisplayFormat)
        AddParameterToStateInfo(STATE_RANGE, eParameterType.Value, 25, a_args, a_env, DisplayFormat)
        AddParameterToStateInfo(STATE_RANGE, eParameterType.Value, 17, a_args, a_env, DisplayFormat)

        Dim Prm As CParameter
        ' The first five controls, indices 0 to 4, all share the first row; only one of them is
        ' shown at a time, so overlapping is harmless.
        For Each Prm In m_ActualStateInfo(STATE_RANGE).Prm
            Prm.Top = TOP_FOR_FIRST_PARAMETER
        Next

        DisplayFormat = a_args(30).Value
        ' The second row repeats the first row's order, so index k pairs with k + 5: arguments
        ' 9/11, 13/15, 21/23, 25/27 and 17/19.
        AddParameterToStateInfo(STATE_RANGE, eParameterType.Value, 11, a_args, a_env, DisplayFormat)
        AddParameterToStateInfo(STATE_RANGE, eParameterType.Value, 15, a_args, a_env, DisplayFormat)

        DisplayFormat = a_args(31).Value
        AddParameterToStateInfo(STATE_RANGE, eParameterType.Value, 23, a_args, a_env, DisplayFormat)
        AddParameterToStateInfo(STATE_RANGE, eParameterType.Value, 27, a_args, a_env, DisplayFormat)
        AddParameterToStateInfo(STATE_RANGE, eParameterType.Value, 19, a_args, a_env, DisplayFormat)


        ' The controls added after the reset still have tops computed from indices 5 to 9, which
        ' differ from TOP_FOR_FIRST_PARAMETER for any nonzero height, so only the second row moves
        ' to TOP_FOR_SECOND_PARAMETER.
        For Each Prm In m_ActualStateInfo(STATE_RANGE).Prm
            If Prm.Top <> TOP_FOR_FIRST_PARAMETER Then
                Prm.Top = TOP_FOR_SECOND_PARAMETER
            End If
        Next

    End Sub
    ''' <summary>
    ''' Shows an image from the Resources\PrivateImages folder under the application path,
    ''' converting backslashes to the platform's separator. The old image is disposed only after the
    ''' new one is assigned; if loading fails the picture box is hidden and the old image stays
    ''' assigned.
    ''' </summary>
    Private Sub LoadImage(ByVal a_FileName As String)
        Try
            Dim ImagePath As String = AppEnvironment.AppPath & "\Resources\PrivateImages\"
            Dim oldImage As System.Drawing.Image = PictureBox1.Image
            PictureBox1.Image = Image.FromFile((ImagePath & a_FileName).Replace("\", IO.Path.DirectorySeparatorChar))
            If oldImage IsNot Nothing Then oldImage.Dispose()
            PictureBox1.Visible = True
        Catch ex As Exception
            PictureBox1.Visible = False
        End Try
    End Sub
    ''' <summary>
    ''' Adds one parameter both to the summary list view and to the text summary in argument 29.
    ''' Combo boxes appear with their display text and an empty unit; value parameters show the
    ''' formatted value in the list but the raw value in the text. Example: a value parameter named
    ''' Lower with value 4 and unit mA appends "Lower:4:mA;", while a combo entry appends
    ''' "Name:Text: ;" with a blank unit field.
    ''' </summary>
    Private Sub AddToSummaryInfo(ByVal a_Prm As CParameter, ByVal a_SetupSummary As IFunctionArgument)
        Dim Text As String
        Dim ValueFormatted As String

        ' Only ever sets the flag; InitSummaryInfo clears it before summarizing.
        If (a_Prm.PrmModified = True) Then
            m_ParameterFromSummaryChanged = True
        End If

        If a_Prm.ParameterType = eParameterType.ComboBox Then
            Text = CExtraction.GetNameTextFromValueList(a_Prm.ValueList, a_Prm.Value)
            ctlInfoPage.AddParameter(a_Prm.PrmName, Text, "")
            a_SetupSummary.Value = a_SetupSummary.Value & a_Prm.PrmName & ":" & Text & ": ;"
        Else
            ValueFormatted = CUtils.GetFormattedValue(a_Prm.Value, a_Prm.DisplayFormat)
            ctlInfoPage.AddParameter(a_Prm.PrmName, ValueFormatted, a_Prm.UnitName)
            a_SetupSummary.Value = a_SetupSummary.Value & a_Prm.PrmName & ":" & _
                                    a_Prm.Value & ":" & a_Prm.UnitName & ";"
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the summary each time the page is shown: intro text, three list columns, then the
    ''' five parameters the user actually passed through, in page order.
    ''' </summary>
    Private Sub InitSummaryInfo()
        Dim ListStrings() As String
        Try
            With Translator
                ctlInfoPage.SetText( _
                    vbCrLf & vbCrLf & _
                    "    " & .GetEntry("MethodCurrentOutputSetup_SummaryInfo") & vbCrLf & _
                    vbCrLf & vbCrLf & _
                    vbCrLf & vbCrLf & _
                    vbCrLf & vbCrLf & _
                    vbCrLf & vbCrLf & _
                    vbCrLf & vbCrLf & _
                    vbCrLf & vbCrLf & _
                    vbCrLf & vbCrLf & _
                    vbCrLf & vbCrLf & _
                    "    " & .GetEntry("MethodsSetup_PressFinish") _
                    )
                ListStrings = New String() {.GetEntry("txt_Parameter"), .GetEntry("txt_Value"), .GetEntry("txt_Unit")}
                ctlInfoPage.InitListView(ListStrings)
            End With
            ' Both the flag and argument 29 are reset so they reflect only this pass over the
            ' summary.
            m_ParameterFromSummaryChanged = False

            Dim SetupSummary As IFunctionArgument = FunctionArguments(29)
            SetupSummary.Value = ""

            'first page (function)
            '---------------------------
            AddToSummaryInfo(m_ActualStateInfo(STATE_OUTPUT_FUNCTION).Prm(0), SetupSummary)

            'second page
            Dim Idx As Integer
            ' Argument 3 is the output function chosen on the first page; its value picks which of
            ' the five range pairs is summarized, with the same mapping as UpdateGUI. A value not
            ' listed leaves Idx at 0.
            Select Case FunctionArguments(3).IntValue
                Case eCurrentOutputRangeSelection.x4to20mA : Idx = 0
                Case eCurrentOutputRangeSelection.x0to20mA : Idx = 1
                Case eCurrentOutputRangeSelection.x20to4mA : Idx = 2
                Case eCurrentOutputRangeSelection.x20to0mA : Idx = 3
                Case eCurrentOutputRangeSelection.xFlow : Idx = 4
            End Select
            AddToSummaryInfo(m_ActualStateInfo(STATE_RANGE).Prm(Idx), SetupSummary)
            ' 2 * 2 + 1 is 5, the offset from a first-row control to its second-row partner.
            AddToSummaryInfo(m_ActualStateInfo(STATE_RANGE).Prm(Idx + (2 * 2) + 1), SetupSummary)

            'third page
            AddToSummaryInfo(m_ActualStateInfo(STATE_OUTPUT_RANGE).Prm(0), SetupSummary)

            'fourth page
            AddToSummaryInfo(m_ActualStateInfo(STATE_OUTPUT_ERROR).Prm(0), SetupSummary)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Refreshes the form for m_ActualState. It hides every page control plus the picture, info
    ''' page and separator, reloads the current page's controls from FunctionArguments, then shows
    ''' only what that page needs. a_UseValueDB goes to UpdateParameter for every control except the
    ''' one that raised the update, which gets False.
    ''' </summary>
    Private Sub UpdateGUI(ByVal a_UseValueDB As Boolean)
        Dim i As Integer
        Dim j As Integer
        Dim StateInfo As T_StateInfo

        'hide all controls in intermediate states
        Try
            ' Runs over entries 1 to Length - 2, that is the four pages that own controls; the
            ' start and summary pages have none.
            For i = STATE_OUTPUT_FUNCTION To m_ActualStateInfo.Length - 2
                For j = 0 To m_ActualStateInfo(i).Prm.Length - 1
                    m_ActualStateInfo(i).Prm(j).Visible = False
                Next
            Next
        Catch ex As Exception
        End Try

        PictureBox1.Visible = False
        ctlInfoPage.Visible = False
        SepPanel.Visible = False

        ' T_StateInfo is a structure, so this is a copy, but its Prm still refers to the same
        ' array of controls.
        StateInfo = m_ActualStateInfo(m_ActualState)
        If Not (StateInfo.Prm Is Nothing) Then
            For i = 0 To StateInfo.Prm.Length - 1
                If Not (m_SrcRaiseUpdate Is Nothing) Then
                    If m_SrcRaiseUpdate.ArgIndex = StateInfo.Prm(i).ArgIndex Then
                        StateInfo.Prm(i).UpdateParameter(FunctionArguments, AppEnvironment, False)
                    Else
                        StateInfo.Prm(i).UpdateParameter(FunctionArguments, AppEnvironment, a_UseValueDB)
                    End If
                Else
                    StateInfo.Prm(i).UpdateParameter(FunctionArguments, AppEnvironment, a_UseValueDB)
                End If
            Next i
        End If

        Select Case m_ActualState
            Case STATE_INITIAL
                ctlInfoPage.SetText(vbCrLf & Translator.GetEntry("MethodCurrentOutputSetup_StartText"))
                ctlInfoPage.Visible = True
                ctlInfoPage.TextOnly = True

                CJaldetoProgressBar1.NextButtonEnabled = True
                If (m_SetupMode <> 0) Then
                    CJaldetoProgressBar1.CancelButtonEnabled = True
                End If
                ' Once Finish has been pressed on the summary, the initial page disables every
                ' button. WriteOperationFinishedWithError, or staying on the summary, clears the
                ' flag again.
                If (Me.m_DoNotExecuteSetupAnyMore = True) Then
                    CJaldetoProgressBar1.CancelButtonEnabled = False
                    CJaldetoProgressBar1.BackButtonEnabled = False
                    CJaldetoProgressBar1.NextButtonEnabled = False
                End If
            Case STATE_OUTPUT_FUNCTION
                StateInfo.Prm(0).Visible = True
            Case STATE_RANGE
                SepPanel.Visible = True

                ' find out to which parameter we had based the update (from the FunctionArgument)
                Dim ParameterOffset As Integer = 0
                ' Same mapping from argument 3 to a range pair as in InitSummaryInfo; an unlisted
                ' value falls back to the first pair.
                Select Case FunctionArguments(3).IntValue
                    Case eCurrentOutputRangeSelection.x4to20mA : ParameterOffset = 0
                    Case eCurrentOutputRangeSelection.x0to20mA : ParameterOffset = 1
                    Case eCurrentOutputRangeSelection.x20to4mA : ParameterOffset = 2
                    Case eCurrentOutputRangeSelection.x20to0mA : ParameterOffset = 3
                    Case eCurrentOutputRangeSelection.xFlow : ParameterOffset = 4
                End Select

                StateInfo.Prm(ParameterOffset).Visible = True
                ' The first five range parameters sit at indices 0-4 and the second five at 5-9,
                ' so +5 picks the matching second row.
                StateInfo.Prm(ParameterOffset + 5).Visible = True

                ' The picture comes from the first-row control of the selected pair.
                LoadImage(StateInfo.Prm(ParameterOffset).ImageFile)
            Case STATE_OUTPUT_RANGE, STATE_OUTPUT_ERROR
                StateInfo.Prm(0).Visible = True
            Case STATE_SUMMARY_INFO
                InitSummaryInfo()
                ctlInfoPage.Visible = True
                ctlInfoPage.TextOnly = False
        End Select

        ' Returns focus to the control the user was editing, which the refresh above hid and
        ' showed again.
        If Not (m_SrcRaiseUpdate Is Nothing) Then
            m_SrcRaiseUpdate.Focus()
        End If
    End Sub

    ''' <summary>
    ''' In setup mode the update kind is written to argument 0 before the event is raised, and any
    ''' kind other than StandardUpdate also sends the wizard back to the start page. Outside setup
    ''' mode argument 0 is left alone and only the event is raised.
    ''' </summary>
    Private Sub UpdateDB(ByVal a_WithUploadFromDB As Boolean, ByVal a_UpdateInfo As CLibTypes.eMethodUpdateInfo)
        If (m_SetupMode <> 0) Then
            Me.FunctionArguments(0).IntValue = a_UpdateInfo

            If (a_UpdateInfo <> CLibTypes.eMethodUpdateInfo.StandardUpdate) Then
                ' In setup mode: return with current state to the original one (ok or cancel)
                m_ActualState = 0
                MyBase.RaiseUpdateDataEvent()
                Exit Sub
            End If
        End If
        MyBase.RaiseUpdateDataEvent()

    End Sub

    ''' <summary>
    ''' Runs when the write started from the summary completes; re-enables the form that was
    ''' disabled before WriteToDevice and ends the wizard as finished.
    ''' </summary>
    Private Sub WriteOperationFinished() Handles MyBase.CommTransactionsFinished
        Me.Enabled = True
        UpdateDB(False, CLibTypes.eMethodUpdateInfo.TerminateFinish)
    End Sub
    ''' <summary>
    ''' On a failed write the form is re-enabled and redrawn on the current page instead of being
    ''' terminated, so Finish can be pressed again.
    ''' </summary>
    Private Sub WriteOperationFinishedWithError(ByVal a_args As MIDETRA.DTM.PrivateFunctions.ICommunicationItemEventArgs) Handles MyBase.CommTransactionsFinishedWithError
        Me.Enabled = True
        m_DoNotExecuteSetupAnyMore = False ' write operation failed -> stay in the set up (summary) state and try once more
        UpdateGUI(True)
    End Sub

#End Region

#Region "--------> EventHAndlers <--------"
    ''' <summary>
    ''' Handles edits from every page control: the value goes into that control's argument, one
    ''' cross-field rule is applied, and a standard update is raised with the sender kept for
    ''' UpdateGUI.
    ''' </summary>
    Public Sub ValueChangedByUser(ByVal Sender As CParameter, ByVal Val As String)
        Try
            'set the Source of registering update (we will not repopulate this later)
            m_SrcRaiseUpdate = Sender

            With Me.FunctionArguments(Sender.ArgIndex)
                .Value = Val
            End With
            ' When the output range (argument 5) is set to 1 while argument 7 is 2, argument 7 is
            ' reset to 0. And does not short-circuit, so arguments 5 and 7 are read on every edit.
            If Sender.ArgIndex = 5 And FunctionArguments(5).IntValue = 1 And FunctionArguments(7).IntValue = 2 Then
                FunctionArguments(7).IntValue = 0
            End If
            UpdateDB(True, CLibTypes.eMethodUpdateInfo.StandardUpdate)

        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "---> Class internal parameters <---"
    Public Overrides Sub UpdateDataFromExternalControl(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        MyBase.UpdateDataFromExternalControl(a_args, a_env)
    End Sub
    ''' <summary>
    ''' After the base call the current page is redrawn from FunctionArguments, so its controls show
    ''' the latest values.
    ''' </summary>
    Public Overrides Sub UpdateDataToExternalControl(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        MyBase.UpdateDataToExternalControl(a_args, a_env)
        UpdateGUI(True)
    End Sub
#End Region

    ''' <summary>
    ''' Reacts to a progress-bar button: Cancel restores initial values and ends, Next first
    ''' validates the current page, and Next on the summary decides between writing to the device,
    ''' staying, or finishing.
    ''' </summary>
    Protected Overrides Sub StateChanged(ByVal Sender As JALDETO.GUI.Controls.CJaldetoButton, ByVal a_NewState As Integer)
        Try
            'State must be changed . . . 
            If Sender Is Nothing Then Exit Sub

            ' Clearing the edit source makes the next UpdateGUI treat every control alike and skip
            ' the focus call.
            m_SrcRaiseUpdate = Nothing
            Dim StateInfo As T_StateInfo
            Dim ButtonTag As String = CStr(Sender.Tag)
            Select Case ButtonTag
                Case "Cancel"
                    'Reset to the original values
                    For i As Integer = STATE_OUTPUT_FUNCTION To m_ActualStateInfo.Length - 2
                        For j As Integer = 0 To m_ActualStateInfo(i).Prm.Length - 1
                            ' Restores each control's argument to the InitialValue its CParameter
                            ' holds, across the four pages that own controls.
                            Me.FunctionArguments(m_ActualStateInfo(i).Prm(j).ArgIndex).Value = m_ActualStateInfo(i).Prm(j).InitialValue
                        Next
                    Next

                    m_ActualState = 0
                    UpdateDB(False, CLibTypes.eMethodUpdateInfo.TerminateCancel)
                    UpdateGUI(False)
                    Exit Sub
            End Select

            StateInfo = m_ActualStateInfo(m_ActualState)
            If (ButtonTag = "Next") Then
                ' Only Next is validated, so Back can leave a page while a value is still invalid.
                If Not (StateInfo.Prm Is Nothing) Then
                    For Each Prm As CParameter In StateInfo.Prm
                        If Prm.PrmInvalid = True Then
                            AppEnvironment.ShowMessage(Translator.GetEntry("msg_InvalidParameter"), Translator.GetEntry("Ctrl_CurrentOutputSetup"), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                            ' Setting Me.State back to m_ActualState keeps the wizard on the page
                            ' with the invalid value.
                            Me.State = m_ActualState
                            Exit Sub
                        End If
                    Next
                End If
            End If

            'ok, everything was either non-required, or changed
            Select Case m_ActualState
                Case STATE_INITIAL

                Case STATE_OUTPUT_FUNCTION

                Case STATE_RANGE

                Case STATE_OUTPUT_RANGE

                Case STATE_SUMMARY_INFO
                    Select Case ButtonTag
                        Case "Back", "Cancel"
                            'do nothing
                        Case "Next"
                            ' Set before the prompts, so the flag is already in place when the
                            ' user finishes. Staying on the summary clears it again.
                            m_DoNotExecuteSetupAnyMore = True
                            If m_ParameterFromSummaryChanged = True Then ' parameters from the summary page were changed

                                ' A non-empty CommunicationItem on argument 3 decides whether a
                                ' device write is offered; otherwise the user is told the data
                                ' goes to the database only.
                                If Me.FunctionArguments(3).CommunicationItem <> "" Then ' there is a possibility to write to device
                                    If (Me.AppEnvironment.ShowMessage(Me.Translator.GetEntry("msg_WouldYouLikeStore"), _
                                        Me.Translator.GetEntry("Ctrl_InstallationSetup"), _
                                        System.Windows.Forms.MessageBoxButtons.YesNo, _
                                        System.Windows.Forms.MessageBoxIcon.Question, _
                                        System.Windows.Forms.MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes) Then
                                        ' The form stays disabled until WriteOperationFinished or
                                        ' WriteOperationFinishedWithError runs; the wizard ends
                                        ' from those handlers, not here.
                                        Me.WriteToDevice(FunctionArguments)
                                        Me.Enabled = False
                                    Else
                                        UpdateDB(False, CLibTypes.eMethodUpdateInfo.TerminateFinish)
                                    End If
                                Else
                                    If (Me.AppEnvironment.ShowMessage(Me.Translator.GetEntry("msg_DataStoredInDBOnly"), _
                                        Me.Translator.GetEntry("Ctrl_InstallationSetup"), _
                                        System.Windows.Forms.MessageBoxButtons.YesNo, _
                                        System.Windows.Forms.MessageBoxIcon.Question, _
                                        System.Windows.Forms.MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes) Then
                                        ' Yes here means staying on the summary: a_NewState is
                                        ' forced back so the assignment below keeps the current
                                        ' page.
                                        a_NewState = STATE_SUMMARY_INFO 'do not finish
                                        Me.State = a_NewState
                                        m_DoNotExecuteSetupAnyMore = False
                                    Else
                                        UpdateDB(False, CLibTypes.eMethodUpdateInfo.TerminateFinish)
                                    End If
                                End If
                            Else
                                UpdateDB(False, CLibTypes.eMethodUpdateInfo.TerminateFinish)
                            End If
                    End Select
            End Select

            ' Every path except Cancel and a failed validation ends here, setting the page to
            ' a_NewState and redrawing it.
            m_ActualState = a_NewState
            UpdateGUI(True)
        Catch ex As Exception
        End Try
    End Sub

End Class
