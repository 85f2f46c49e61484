' A step-by-step installation setup wizard. It collects tank height, output function, output
' range, two scale values, output error handling and a tag name on separate pages, then shows a
' summary and can write those values to the device. The constructor builds one CParameter control
' per device argument and groups them by page index in m_ActualStateInfo. Button presses arrive in
' StateChanged, which validates the current page, sets m_ActualState and calls UpdateGUI to show
' that page. User edits go through ValueChangedByUser into the shared FunctionArguments array and
' UpdateDB. Argument 0 carries the setup mode, and argument 15 receives the text summary.
Imports JALDETO.GUI
Imports JALDETO.GUI.Controls
Imports MIDETRA.DTM.PrivateFunctions
Friend Class CMethodInstallationSetup
    Inherits CJaldetoAuxGUIMethod

    Public Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        MyBase.New(a_args, a_env)

        InitializeComponent()
        Me.AutoScroll = True
        Me.AutoScrollMinSize = New Size(650, 470)
        SepPanel.BackColor = CStyleGuideColors.COLOR_NAVIGATION

        ctlInfoPage.TextOnly = True

        ' Add dictionary
        Me.Translator.AddDictionaryFile("PrFunc_ha45d001")
        ' SetLanguage runs before InitStatesInfo, so every Prm is still Nothing: its per-parameter
        ' loop does nothing, and the UpdateGUI call inside it only draws the initial page.
        SetLanguage(a_env.Language)

        ' Parameter controls must exist before the first UpdateGUI below, because every page
        ' except the initial and summary pages reads its Prm entries directly.
        InitStatesInfo(a_args, a_env)

        ' Get actual method setup mode
        m_SetupMode = a_args(0).IntValue

        ' Awake setup mode
        a_args(0).IntValue = 0

        ' Initialy disable exit Next step werification
        m_DoNotExecuteSetupAnyMore = False

        ' m_ActualState still has its default 0, which is STATE_INITIAL, so this draws the start
        ' page.
        UpdateGUI(True)
    End Sub

    ''' <summary>
    ''' Builds only the designer controls: no translator dictionary, parameter controls or setup
    ''' mode are set up here.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Holds the parameter controls shown on one wizard page; Prm stays Nothing for pages that get
    ''' no parameter, namely the initial and summary pages.
    ''' </summary>
    Structure T_StateInfo
        Dim Prm() As CParameter
    End Structure

    ' Define state 
    Private Const STATE_INITIAL As Integer = 0
    ''' <summary>
    ''' These values are the page numbers and also the indices into m_ActualStateInfo. StateChanged
    ''' assigns a_NewState straight to m_ActualState, so they must match the state numbers it
    ''' receives.
    ''' </summary>
    Private Const STATE_TANK_HEIGHT As Integer = 1
    Private Const STATE_OUTPUT_FUNCTION As Integer = 2
    Private Const STATE_OUTPUT_RANGE As Integer = 3
    Private Const STATE_OUTPUT_SCALE As Integer = 4
    Private Const STATE_OUTPUT_ERROR As Integer = 5
    Private Const STATE_TAG_NAME As Integer = 6
    Private Const STATE_SUMMARY_INFO As Integer = 7

    ''' <summary>
    ''' Used as the upper bound, so m_ActualStateInfo has 8 entries (0 to 7), one per state. Loops
    ''' running from 1 to Length - 2 therefore visit only pages 1 to 6, the parameter pages.
    ''' </summary>
    Private Const NUMBER_OF_STEP As Integer = 7
    ''' <summary>
    ''' Extra pixels added to each parameter's name column in AddParameterToStateInfo.
    ''' </summary>
    Private Const INCREASE_PRM_NAME_LEN As Integer = 60

    ' Define actual setup method mode
    Private m_SetupMode As Integer

    ' Information about setup
    Private m_ActualStateInfo(NUMBER_OF_STEP) As T_StateInfo

    ' Define actual state id
    Private m_ActualState As Integer

    ' This parameter is responsible on actual GUI update
    Private m_SrcRaiseUpdate As CParameter
    ' This parameter sets, if the user is allowed to step to next state
    Private m_DoNotExecuteSetupAnyMore As Boolean

    ''' <summary>
    ''' Set by AddToSummaryInfo when any summarised parameter reports PrmModified and cleared each
    ''' time the summary is rebuilt. On the summary page's Next it decides whether a store question
    ''' is asked or the wizard finishes at once.
    ''' </summary>
    Private m_ParameterFromSummaryChanged As Boolean

#Region " Protected methods "

    ''' <summary>
    ''' Closing is allowed only on the initial page. There it unsubscribes every parameter's
    ''' ValueChanged handler, disposes the form and defers to the base class. On any other page it
    ''' shows a message and returns False, so the close is refused.
    ''' </summary>
    Public Overrides Function Close() As Boolean
        If m_ActualState = STATE_INITIAL Then
            Try
                'pro State die Parameter durchgehen
                Dim state As T_StateInfo
                ' Any exception while unsubscribing is swallowed, so the form is still disposed
                ' and closed.
                For Each state In m_ActualStateInfo
                    If Not state.Prm Is Nothing Then

                        Dim onePrm As CParameter
                        'event deabonnieren
                        For Each onePrm In state.Prm
                            RemoveHandler onePrm.ValueChanged, AddressOf ValueChangedByUser
                        Next
                    End If
                Next
            Catch ex As Exception
            End Try

            Me.Dispose(True)

            Return MyBase.Close()
        Else
            With Me.Translator
                Me.AppEnvironment.ShowMessage(.GetEntry("msg_MethodInProgress"), .GetEntry("Ctrl_InstallationSetup"), MessageBoxButtons.OK, _
                        MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            End With

            Return False
        End If
    End Function

    ''' <summary>
    ''' Passes the language to the base class and to each parameter control, then redraws the
    ''' current page from database values. Any exception is swallowed, so a failure in one parameter
    ''' skips the remaining parameters and the redraw.
    ''' </summary>
    Public Overrides Sub SetLanguage(ByVal a_lng As String)
        Try
            MyBase.SetLanguage(a_lng)

            If Not m_ActualStateInfo Is Nothing Then
                Dim state As T_StateInfo
                For Each state In m_ActualStateInfo
                    If Not state.Prm Is Nothing Then
                        Dim onePrm As CParameter
                        For Each onePrm In state.Prm
                            onePrm.SetLanguage(Me.FunctionArguments, a_lng)
                        Next
                    End If
                Next
            End If

            UpdateGUI(True)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Appends one CParameter to a page's Prm array, adds it to the form and subscribes to its
    ''' edits. Controls on a page stack downward from y = 53. For example, the second scale
    ''' parameter (iCnt = 1) with a height of 30 gets Top = 53 + 30 * 1 = 83.
    ''' </summary>
    Private Sub AddParameterToStateInfo(ByVal a_StateIndex As Integer, ByVal a_PrmType As LibTypesPublic.eParameterType, _
                                        ByVal a_argIdx As Integer, ByVal a_args() As IFunctionArgument, _
                                        ByVal a_env As IAppEnvironment, ByVal a_DisplayFormat As String)
        Dim iCnt As Integer
        Try
            If m_ActualStateInfo(a_StateIndex).Prm Is Nothing Then
                iCnt = 0
            Else
                iCnt = m_ActualStateInfo(a_StateIndex).Prm.Length
            End If

            ' ReDim Preserve with upper bound iCnt grows the array by one slot and keeps the
            ' earlier controls; on the first call it creates a one-element array.
            ReDim Preserve m_ActualStateInfo(a_StateIndex).Prm(iCnt)

            With m_ActualStateInfo(a_StateIndex)
                .Prm(iCnt) = New CParameter(a_PrmType, a_argIdx, a_args, a_env, Me.Translator, a_DisplayFormat)
                .Prm(iCnt).BackColor = System.Drawing.Color.Transparent

                Me.Controls.Add(.Prm(iCnt))
                .Prm(iCnt).Left = 0
                .Prm(iCnt).Top = 53 + .Prm(iCnt).Height * iCnt

                .Prm(iCnt).NameWidth = .Prm(iCnt).NameWidth + INCREASE_PRM_NAME_LEN

                ' Each call moves the separator to the newest parameter's width, so the last
                ' parameter added decides where the separator and the image (30 pixels further
                ' right) sit.
                SepPanel.Left = .Prm(iCnt).Width
                PictureBox1.Left = SepPanel.Left + 30

                AddHandler .Prm(iCnt).ValueChanged, AddressOf Me.ValueChangedByUser
            End With

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Maps device argument indices to pages. Arguments 7 and 9 share the scale page as Prm(0) and
    ''' Prm(1). InitSummaryInfo and WriteToDeviceBasicPrms use the same indices, so all three must
    ''' change together.
    ''' </summary>
    Private Sub InitStatesInfo(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        AddParameterToStateInfo(STATE_TANK_HEIGHT, LibTypesPublic.eParameterType.Value, 1, a_args, a_env, "")
        AddParameterToStateInfo(STATE_OUTPUT_FUNCTION, LibTypesPublic.eParameterType.ComboBox, 3, a_args, a_env, "")
        AddParameterToStateInfo(STATE_OUTPUT_RANGE, LibTypesPublic.eParameterType.ComboBox, 5, a_args, a_env, "")
        AddParameterToStateInfo(STATE_OUTPUT_SCALE, LibTypesPublic.eParameterType.Value, 7, a_args, a_env, "")
        AddParameterToStateInfo(STATE_OUTPUT_SCALE, LibTypesPublic.eParameterType.Value, 9, a_args, a_env, "")
        AddParameterToStateInfo(STATE_OUTPUT_ERROR, LibTypesPublic.eParameterType.ComboBox, 11, a_args, a_env, "")
        AddParameterToStateInfo(STATE_TAG_NAME, LibTypesPublic.eParameterType.Text, 13, a_args, a_env, "8")
    End Sub

    ''' <summary>
    ''' Loads an image from AppPath\Resources\PrivateImages, with backslashes replaced by the
    ''' platform separator. The previous image is disposed only after the new one is assigned. If
    ''' loading fails, the picture box is hidden and keeps its old image.
    ''' </summary>
    Private Sub LoadImage(ByVal a_FileName As String)
        Try
            Dim strImagePath As String
            strImagePath = Me.AppEnvironment.AppPath + "\Resources\PrivateImages\"
            Dim oldImage As System.Drawing.Image = PictureBox1.Image
            PictureBox1.Image = System.Drawing.Image.FromFile((strImagePath + a_FileName).Replace("\", IO.Path.DirectorySeparatorChar))
            If oldImage IsNot Nothing Then oldImage.Dispose()
            PictureBox1.Visible = True
        Catch ex As Exception
            PictureBox1.Visible = False
        End Try
    End Sub

    ''' <summary>
    ''' Adds one row to the info page list and appends "name:value:unit;" to the summary argument.
    ''' For example, value text "5" with unit "m" appends "Height:5:m;". ComboBox values are shown
    ''' as their display names from the value list, with a blank unit column and ": ;" in the
    ''' summary string.
    ''' </summary>
    Private Sub AddToSummaryInfo(ByVal a_Prm As CParameter, ByVal a_SetupSummary As MIDETRA.DTM.PrivateFunctions.IFunctionArgument)
        If a_Prm.PrmModified Then
            m_ParameterFromSummaryChanged = True
        End If

        If a_Prm.ParameterType = LibTypesPublic.eParameterType.ComboBox Then
            Dim strValueAsText As String = CExtraction.GetNameTextFromValueList(a_Prm.ValueList, a_Prm.Value)

            ctlInfoPage.AddParameter(a_Prm.PrmName, strValueAsText, "")
            a_SetupSummary.Value = a_SetupSummary.Value & a_Prm.PrmName & ":" & strValueAsText & ": ;"
        Else
            Dim strValueAsText As String = Functions.CUtils.GetFormattedValue(a_Prm.Value, a_Prm.DisplayFormat)
            ctlInfoPage.AddParameter(a_Prm.PrmName, strValueAsText, a_Prm.UnitName)
            a_SetupSummary.Value = a_SetupSummary.Value & a_Prm.PrmName & ":" & strValueAsText & ":" & a_Prm.UnitName & ";"
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the summary page each time it is entered. It writes the header and finish prompt,
    ''' sets up Parameter/Value/Unit columns, clears argument 15 and then appends the seven
    ''' parameters in page order. The modified flag is reset first, so it reflects only this pass.
    ''' </summary>
    Private Sub InitSummaryInfo()
        Try
            Dim aOperation() As String

            With Me.Translator
                ctlInfoPage.SetText(vbCrLf + vbCrLf + "    " + .GetEntry("MethodInstallationSetup_SummaryInfo") + vbCrLf + vbCrLf + vbCrLf + vbCrLf + vbCrLf + vbCrLf + vbCrLf + vbCrLf + vbCrLf + vbCrLf + vbCrLf + vbCrLf + vbCrLf + vbCrLf + vbCrLf + vbCrLf + _
                                    vbCrLf + "    " + .GetEntry("MethodsSetup_PressFinish"))
                ReDim aOperation(2)
                aOperation(0) = .GetEntry("txt_Parameter")
                aOperation(1) = .GetEntry("txt_Value")
                aOperation(2) = .GetEntry("txt_Unit")
                ctlInfoPage.InitListView(aOperation)
            End With

            m_ParameterFromSummaryChanged = False
            Dim aSetupSummary As MIDETRA.DTM.PrivateFunctions.IFunctionArgument = FunctionArguments(15)
            aSetupSummary.Value = ""

            AddToSummaryInfo(m_ActualStateInfo(STATE_TANK_HEIGHT).Prm(0), aSetupSummary)
            AddToSummaryInfo(m_ActualStateInfo(STATE_OUTPUT_FUNCTION).Prm(0), aSetupSummary)
            AddToSummaryInfo(m_ActualStateInfo(STATE_OUTPUT_RANGE).Prm(0), aSetupSummary)
            AddToSummaryInfo(m_ActualStateInfo(STATE_OUTPUT_SCALE).Prm(0), aSetupSummary)
            AddToSummaryInfo(m_ActualStateInfo(STATE_OUTPUT_SCALE).Prm(1), aSetupSummary)
            AddToSummaryInfo(m_ActualStateInfo(STATE_OUTPUT_ERROR).Prm(0), aSetupSummary)
            AddToSummaryInfo(m_ActualStateInfo(STATE_TAG_NAME).Prm(0), aSetupSummary)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Hides every parameter control, refreshes the current page's parameters from the arguments,
    ''' then makes visible what that page needs. The parameter that raised an edit is always
    ''' refreshed with False, whatever a_UseValueDB is; the others get a_UseValueDB. Focus then
    ''' returns to that parameter.
    ''' </summary>
    Private Sub UpdateGUI(ByVal a_UseValueDB As Boolean)
        Try
            ' If any page's Prm is Nothing, as during the constructor's SetLanguage call, the
            ' resulting exception ends the hiding loop early and is swallowed.
            For st As Integer = 1 To m_ActualStateInfo.Length - 2
                For prm As Integer = 0 To m_ActualStateInfo(st).Prm.Length - 1
                    m_ActualStateInfo(st).Prm(prm).Visible = False
                Next
            Next
        Catch ex As Exception
        End Try

        ' Hidden by default; each case below shows again only what its page uses.
        PictureBox1.Visible = False
        ctlInfoPage.Visible = False
        SepPanel.Visible = False
        With m_ActualStateInfo(m_ActualState)
            If Not .Prm Is Nothing Then
                For idx As Integer = 0 To .Prm.Length - 1
                    ' If event source is from change update behavior of control 
                    If Not m_SrcRaiseUpdate Is Nothing Then
                        If (m_SrcRaiseUpdate.ArgIndex = .Prm(idx).ArgIndex) Then
                            .Prm(idx).UpdateParameter(Me.FunctionArguments, Me.AppEnvironment, False)
                        Else
                            .Prm(idx).UpdateParameter(Me.FunctionArguments, Me.AppEnvironment, a_UseValueDB)
                        End If
                    Else
                        .Prm(idx).UpdateParameter(Me.FunctionArguments, Me.AppEnvironment, a_UseValueDB)
                    End If
                Next
            End If
        End With

        Select Case m_ActualState
            Case STATE_INITIAL
                With ctlInfoPage
                    .SetText(vbCrLf + Translator.GetEntry("MethodInstallationSetup_StartText"))
                    .Visible = True

                    .TextOnly = True
                End With

                ' On the start page Next is always enabled. Cancel is enabled only when the setup
                ' mode is nonzero. After a finished run, all three buttons are disabled.
                Me.CJaldetoProgressBar1.NextButtonEnabled = True

                If m_SetupMode <> 0 Then
                    Me.CJaldetoProgressBar1.CancelButtonEnabled = True
                End If

                If m_DoNotExecuteSetupAnyMore Then
                    Me.CJaldetoProgressBar1.CancelButtonEnabled = False
                    Me.CJaldetoProgressBar1.BackButtonEnabled = False
                    Me.CJaldetoProgressBar1.NextButtonEnabled = False
                End If

            Case STATE_TANK_HEIGHT
                With m_ActualStateInfo(m_ActualState)
                    .Prm(0).Visible = True
                    SepPanel.Visible = True
                    LoadImage(.Prm(0).ImageFile)
                End With

            Case STATE_OUTPUT_FUNCTION
                m_ActualStateInfo(m_ActualState).Prm(0).Visible = True

            Case STATE_OUTPUT_RANGE
                m_ActualStateInfo(m_ActualState).Prm(0).Visible = True

            Case STATE_OUTPUT_SCALE
                With m_ActualStateInfo(m_ActualState)
                    .Prm(0).Visible = True
                    .Prm(1).Visible = True
                    SepPanel.Visible = True

                    Dim idx As Integer = 0
                    ' When argument 3 (the output function) has the integer value 2, the image of
                    ' the second scale parameter (argument 9) is shown; otherwise the first one's
                    ' (argument 7) is shown.
                    If Me.FunctionArguments(3).IntValue = 2 Then
                        idx = 1
                    End If
                    LoadImage(.Prm(idx).ImageFile)
                End With

            Case STATE_OUTPUT_ERROR
                m_ActualStateInfo(m_ActualState).Prm(0).Visible = True

            Case STATE_TAG_NAME
                m_ActualStateInfo(m_ActualState).Prm(0).Visible = True

            Case STATE_SUMMARY_INFO
                InitSummaryInfo()
                ctlInfoPage.Visible = True
                ctlInfoPage.TextOnly = False

        End Select

        ' Refresh focus to last active control
        If Not m_SrcRaiseUpdate Is Nothing Then
            m_SrcRaiseUpdate.Focus()
        End If
    End Sub

    ''' <summary>
    ''' With a nonzero setup mode, writes the update info into argument 0 before raising the update
    ''' event. Any info other than StandardUpdate also returns the wizard to the initial page. With
    ''' mode 0 the event is raised and argument 0 is left as it is.
    ''' </summary>
    Private Sub UpdateDB(ByVal a_WithUploadFromDB As Boolean, ByVal a_UpdateInfo As CLibTypes.eMethodUpdateInfo)
        If m_SetupMode <> 0 Then
            Me.FunctionArguments(0).IntValue = a_UpdateInfo

            If Not a_UpdateInfo = CLibTypes.eMethodUpdateInfo.StandardUpdate Then
                m_ActualState = STATE_INITIAL
                Me.RaiseUpdateDataEvent()
            Else
                Me.RaiseUpdateDataEvent()
            End If
        Else
            Me.RaiseUpdateDataEvent()
        End If
    End Sub

    ''' <summary>
    ''' A finished device write re-enables the form, which was disabled when the write started, and
    ''' reports TerminateFinish.
    ''' </summary>
    Private Sub WriteOperationFinished() Handles MyBase.CommTransactionsFinished
        Me.Enabled = True
        UpdateDB(False, CLibTypes.eMethodUpdateInfo.TerminateFinish)
    End Sub

    ''' <summary>
    ''' A failed write re-enables the form and clears the finished flag, so the start page's buttons
    ''' work again.
    ''' </summary>
    Private Sub WriteOperationFinishedWithError(ByVal args As MIDETRA.DTM.PrivateFunctions.ICommunicationItemEventArgs) Handles MyBase.CommTransactionsFinishedWithError
        Me.Enabled = True
        m_DoNotExecuteSetupAnyMore = False
        UpdateGUI(True)
    End Sub

#End Region

#Region " Events from user "

    ''' <summary>
    ''' Remembers the sender so UpdateGUI refreshes it with False and refocuses it, then stores the
    ''' value in its argument. Argument 13 (the tag name) is compared by identity and uppercased, so
    ''' "tank1" is stored as "TANK1". A standard update follows.
    ''' </summary>
    Public Sub ValueChangedByUser(ByVal Sender As CParameter, ByVal Val As String)
        Try
            m_SrcRaiseUpdate = Sender
            If Me.FunctionArguments(Sender.ArgIndex) Is Me.FunctionArguments(13) Then
                Val = Val.ToUpper()
            End If
            Dim fa As MIDETRA.DTM.PrivateFunctions.IFunctionArgument
            fa = Me.FunctionArguments(Sender.ArgIndex)
            fa.Value = Val
            fa = Nothing

            UpdateDB(True, CLibTypes.eMethodUpdateInfo.StandardUpdate)
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region " Write changes to device "

    ''' <summary>
    ''' Collects the seven parameter arguments, using the same indices as InitStatesInfo, and hands
    ''' them to the base class. The result arrives through the CommTransactionsFinished handlers.
    ''' </summary>
    Private Sub WriteToDeviceBasicPrms()
        Dim argsToWrite(6) As MIDETRA.DTM.PrivateFunctions.IFunctionArgument
        argsToWrite(0) = Me.FunctionArguments(1)
        argsToWrite(1) = Me.FunctionArguments(3)
        argsToWrite(2) = Me.FunctionArguments(5)
        argsToWrite(3) = Me.FunctionArguments(7)
        argsToWrite(4) = Me.FunctionArguments(9)
        argsToWrite(5) = Me.FunctionArguments(11)
        argsToWrite(6) = Me.FunctionArguments(13)

        Me.WriteToDevice(argsToWrite)
    End Sub

#End Region

#Region " Overrides form "

    Public Overrides Sub UpdateDataFromExternalControl(ByVal a_args() As MIDETRA.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As MIDETRA.DTM.PrivateFunctions.IAppEnvironment)
        MyBase.UpdateDataFromExternalControl(a_args, a_env)
    End Sub

    ''' <summary>
    ''' After the base class copies the data out, the current page is redrawn from database values.
    ''' </summary>
    Public Overrides Sub UpdateDataToExternalControl(ByVal a_args() As MIDETRA.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As MIDETRA.DTM.PrivateFunctions.IAppEnvironment)
        MyBase.UpdateDataToExternalControl(a_args, a_env)
        UpdateGUI(True)
    End Sub

    ''' <summary>
    ''' Handles the progress bar buttons by their Tag: "Next", "Back" or "Cancel". Cancel restores
    ''' every parameter argument to its InitialValue and returns to the start. Next is blocked while
    ''' any parameter on the current page is invalid. On the summary page, Next runs the finish
    ''' logic. Otherwise a_NewState becomes the current page.
    ''' </summary>
    Protected Overrides Sub StateChanged(ByVal Sender As CJaldetoButton, ByVal a_NewState As Integer)
        Try
            If Sender Is Nothing Then Exit Sub

            ' Clearing the source makes UpdateGUI refresh every parameter with a_UseValueDB and
            ' move no focus.
            m_SrcRaiseUpdate = Nothing
            Dim moveState As String = CStr(Sender.Tag)
            If moveState = "Cancel" Then
                Dim i, j As Integer

                ' Covers pages 1 to 6, the only pages with parameters, matching the loop in
                ' UpdateGUI.
                For i = 1 To m_ActualStateInfo.Length - 2
                    For j = 0 To m_ActualStateInfo(i).Prm.Length - 1
                        Dim fa As MIDETRA.DTM.PrivateFunctions.IFunctionArgument = Me.FunctionArguments(m_ActualStateInfo(i).Prm(j).ArgIndex)
                        fa.Value = m_ActualStateInfo(i).Prm(j).InitialValue
                        fa = Nothing
                    Next
                Next
                m_ActualState = STATE_INITIAL
                UpdateDB(False, CLibTypes.eMethodUpdateInfo.TerminateCancel)
                UpdateGUI(False)
                Exit Sub
            End If

            With m_ActualStateInfo(m_ActualState)
                If moveState = "Next" Then
                    If Not .Prm Is Nothing Then
                        For Each prm As CParameter In .Prm
                            If prm.PrmInvalid Then
                                Me.AppEnvironment.ShowMessage(Me.Translator.GetEntry("msg_InvalidParameter"), Me.Translator.GetEntry("Ctrl_InstallationSetup"), MessageBoxButtons.OK, _
                                        MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                ' Resets the progress bar to the current page; Exit Sub skips the
                                ' page change at the end.
                                Me.State = m_ActualState
                                Exit Sub
                            End If
                        Next
                    End If
                End If
                Select Case m_ActualState
                    Case STATE_INITIAL

                    Case STATE_SUMMARY_INFO
                        Select Case moveState
                            Case "Back", "Cancel"

                            Case "Next"
                                ' Once set, the initial page disables Next, Back and Cancel. Only
                                ' a failed device write, or staying on the summary, clears it
                                ' again.
                                m_DoNotExecuteSetupAnyMore = True

                                ' If a parameter changed and argument 1 has a communication item,
                                ' Yes writes to the device and disables the form until the write
                                ' ends. If there is no communication item, Yes stays on the
                                ' summary and clears the finished flag. Any No, or no change at
                                ' all, finishes at once.
                                If m_ParameterFromSummaryChanged Then
                                    If Me.FunctionArguments(1).CommunicationItem <> "" Then
                                        If Me.AppEnvironment.ShowMessage(Me.Translator.GetEntry("msg_WouldYouLikeStore"), Me.Translator.GetEntry("Ctrl_InstallationSetup"), MessageBoxButtons.YesNo, _
                                                MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                                            WriteToDeviceBasicPrms()
                                            Me.Enabled = False
                                        Else
                                            UpdateDB(False, CLibTypes.eMethodUpdateInfo.TerminateFinish)
                                        End If
                                    Else
                                        ' Internal argument communication item is coresspond of read from device. Set no elevation to device.
                                        If Me.AppEnvironment.ShowMessage(Me.Translator.GetEntry("msg_DataStoredInDBOnly"), Me.Translator.GetEntry("Ctrl_InstallationSetup"), MessageBoxButtons.YesNo, _
                                               MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                                            ' Overwriting a_NewState makes the assignment at the
                                            ' end keep the summary page.
                                            a_NewState = STATE_SUMMARY_INFO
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

            End With

            ' Commits the page change and redraws it from database values.
            m_ActualState = a_NewState
            UpdateGUI(True)
        Catch ex As Exception
        End Try
    End Sub

#End Region

End Class
