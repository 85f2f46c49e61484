Option Explicit On

Imports MIDETRA.DTM.PrivateFunctions
Imports JALDETO.GUI

Partial Friend Class CPassWord
    Inherits CJaldetoAuxPrivateGUIComm


    ''' <summary>
    ''' The mode value sits in argument 0, so OFFSET_1 + n addresses the n-th argument after it. For
    ''' example, OFFSET_1 + 5 reads a_args(6).
    ''' </summary>
    Private OFFSET_1 As Integer = 1

    ''' <summary>
    ''' Set once in the constructor, when the access-level argument has no communication item. While
    ''' it is True, a six-digit entry goes to local state 10 and no device write is sent.
    ''' </summary>
    Private bIsOffline As Boolean
    ''' <summary>
    ''' A value of 0 selects the login/logout layout and routes states to SetLogInState. Any other
    ''' value selects the change-password layout and SetChangePasswordState.
    ''' </summary>
    Private m_MethodMode As Integer
    Private m_Req_Item(1) As String                 'request item for write command
    Private m_Req_Val(1) As String                  'request value for write command
    Private m_Res_Item(1) As String                 'response item


    ''' <summary>
    ''' Step of the entry sequence. In change-password mode it runs 0 (current password), 1 (new
    ''' password or deactivate), 2 (confirm), 3 (compare and write). SetLogInState resets it to 0
    ''' after every call.
    ''' </summary>
    Private m_State As Integer
    Private m_InputIsDoneByKeyBoard As Boolean = True
    ''' <summary>
    ''' Caret position after the last panel or number-key insert. A value of 6 means the sixth digit
    ''' went in at the end, and DataToExternalControlUpdated reads it in offline login mode.
    ''' </summary>
    Private m_InputSelectionStart As Integer
    Private m_SetLanguageInProgress As Boolean = False

    Public Sub New(ByVal a_args() As MIDETRA.DTM.PrivateFunctions.IFunctionArgument, _
                   ByVal a_env As MIDETRA.DTM.PrivateFunctions.IAppEnvironment)
        ' Base construction comes first because SetLanguage below reads FunctionArguments and
        ' Translator.
        MyBase.New(a_args, a_env)

        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        MyBase.BackColor = CStyleGuideColors.COLOR_BACK_APP_AREA
        lblHeader.BackColor = CStyleGuideColors.COLOR_BACK_ORIENTATION
        SepPanel.BackColor = CStyleGuideColors.COLOR_BACK_ORIENTATION
        PanelButtons.BackColor = CStyleGuideColors.COLOR_BACK_APP_AREA
        ' Must be read before SetLanguage, which fills the combo box differently per mode.
        m_MethodMode = a_args(0).IntValue
        Me.Translator.AddDictionaryFile("PrFunc_ha45d001")
        ' Fills labels and combo box items for the current language. It also picks the default
        ' combo selection from whether the device item is present.
        SetLanguage(a_env.Language)

        ' Mode 0 shows the login/logout controls. Other modes show the access combo and password
        ' box, then enter change-password state 0, which hides the new/confirm fields.
        If m_MethodMode = 0 Then
            lblLogIn.Visible = True
            SepPanel.Visible = True
            lblLogOut.Visible = True
            KrButtonOK.Visible = True
            txtEnterPassword.Focus()
        Else
            lblAccessLevel.Visible = True
            ComboBox1.Visible = True
            txtEnterPassword.Visible = True
            lblEnterPassword.Visible = True
            SetChangePasswordState(0)
        End If

        ' An empty communication item for the access-level argument means there is no device
        ' connection. The form then works offline and KrButtonOK sends nothing.
        If a_args(OFFSET_1 + 5).CommunicationItem = "" Then
            Me.AppEnvironment.ShowMessage(Translator.GetEntry("msg_DeviceIsNotConnected"), _
                                          lblHeader.Text, _
                                          MessageBoxButtons.OK, _
                                          MessageBoxIcon.Exclamation, _
                                          MessageBoxDefaultButton.Button1)
            bIsOffline = True
            ' Offline, the form is enabled here. DataToExternalControlUpdated may later turn it
            ' off or on again.
            Me.Enabled = True
        Else
            bIsOffline = False

        End If

    End Sub
    ' Needed for VS2005 designer
    Public Sub New()
        ' Leaves m_MethodMode at 0 and FunctionArguments unset, so methods that index arguments
        ' only work after the other constructor.
        MyBase.New()

        InitializeComponent()
    End Sub

    Public Overrides Function Close() As Boolean
        ' Releases the form's resources before the base class finishes closing.
        Dispose(True)
        Return MyBase.Close()
    End Function

    Public Overrides Sub SetLanguage(ByVal a_lng As String)
        ' True only while the texts and combo items are rebuilt below.
        m_SetLanguageInProgress = True

        Try
            MyBase.SetLanguage(a_lng)

            With Me.Translator
                lblEnterPassword.Text = .GetEntry("MethodPasswords_EnterPassword")
                lblShortcuts.Text = .GetEntry("MethodPasswords_Shortcuts")
                lblKeys.Text = .GetEntry("MethodPasswords_EnterKey")

                ' The selection is saved before Items.Clear so a language switch keeps the chosen
                ' entry.
                Dim SelectedIndex As Integer = ComboBox1.SelectedIndex

                ' With nothing selected yet, the default is index 1 when a device item exists and
                ' index 2 offline. In mode 0, index 2 only exists when UserLevel > 1, and in other
                ' modes the list has two items. An out-of-range index makes the setter throw, and
                ' the Catch only clears the flag.
                If Me.FunctionArguments(OFFSET_1 + 5).CommunicationItem <> "" Then
                    If SelectedIndex < 0 Then
                        SelectedIndex = 1
                    End If
                Else
                    If SelectedIndex < 0 Then
                        SelectedIndex = 2
                    End If

                End If



                ComboBox1.Items.Clear()
                ' Mode 0 lists access levels with combo index equal to the access value written to
                ' the device (0 to 3). The upper two appear only for UserLevel above 1. Other
                ' modes list YES (index 0) and NO (index 1) for keeping a password active.
                If m_MethodMode = 0 Then
                    lblLogIn.Text = .GetEntry("MethodPasswords_Login")
                    lblLogOut.Text = .GetEntry("MethodPasswords_Logout")
                    SetHeaderText()
                    lblAccessLevel.Text = .GetEntry("MethodPasswords_AccessLevel")
                    ComboBox1.Items.Add(.GetEntry("MethodPasswords_AccessReadOnly"))
                    ComboBox1.Items.Add(.GetEntry("MethodPasswords_AccessSupervisor"))
                    If Me.AppEnvironment.UserLevel > 1 Then
                        ComboBox1.Items.Add(.GetEntry("MethodPasswords_AccessService"))
                        ComboBox1.Items.Add(.GetEntry("MethodPasswords_AccessMaster"))
                    End If
                Else
                    lblAccessLevel.Text = .GetEntry("MethodPasswords_PasswordMode")
                    lblHeader.Text = "  " & CStr(.GetEntry("Ctrl_ChangePassword"))
                    ComboBox1.Items.Add(.GetEntry("txt_YES"))
                    ComboBox1.Items.Add(.GetEntry("txt_NO"))
                    lblNewPassword.Text = .GetEntry("MethodPasswords_NewPassword")
                    lblConfirmPassword.Text = .GetEntry("MethodPasswords_ConfirmPassword")
                End If
                ' Restoring the index also raises SelectedIndexChanged, which in mode 0 refocuses
                ' the password box.
                ComboBox1.SelectedIndex = SelectedIndex


            End With
            m_SetLanguageInProgress = False
        Catch ex As Exception
            m_SetLanguageInProgress = False
        End Try
    End Sub
    ''' <summary>
    ''' The header starts with the title and appends a text for the current access level held in
    ''' argument OFFSET_1 + 0. Level 0 or any value outside 1–3 adds nothing. The write-complete
    ''' handler updates that argument before calling this again.
    ''' </summary>
    Private Sub SetHeaderText()
        With Me.Translator
            lblHeader.Text = "  " & CStr(.GetEntry("Ctrl_LogInLogOut"))
            Select Case Me.FunctionArguments(OFFSET_1 + 0).IntValue
                Case 0
                Case 1
                    lblHeader.Text = CStr(lblHeader.Text) & "         " & CStr(.GetEntry("MethodPasswords_ActualAccessSupervisor"))
                Case 2
                    lblHeader.Text = CStr(lblHeader.Text) & "         " & CStr(.GetEntry("MethodPasswords_ActualAccessService"))
                Case 3
                    lblHeader.Text = CStr(lblHeader.Text) & "         " & CStr(.GetEntry("MethodPasswords_ActualAccessMaster"))
            End Select

        End With
    End Sub

    ''' <summary>
    ''' Writes access level and password as one asynchronous group to the items of arguments
    ''' OFFSET_1 + 5 and + 6. Both values are stored as strings in m_Req_Val, which the
    ''' write-complete handler reads back. The form stays disabled until the write or error callback
    ''' re-enables it.
    ''' </summary>
    Private Sub SendCommand_171_Write(ByVal a_ReqAcc As Byte, ByVal a_ReqPsw As Integer)
        m_Req_Item(0) = Me.FunctionArguments(OFFSET_1 + 5).CommunicationItem
        m_Req_Item(1) = Me.FunctionArguments(OFFSET_1 + 6).CommunicationItem


        m_Req_Val(0) = a_ReqAcc
        m_Req_Val(1) = a_ReqPsw

        ICommunication.writeAsyncGroup(m_Req_Item, m_Req_Val)
        Me.Enabled = False
    End Sub
    ''' <summary>
    ''' Second write of the change-password sequence. It sends the high and low bytes of the new
    ''' value to the items of arguments OFFSET_1 + 2 and + 18. The write-complete handler starts it
    ''' only after the first write succeeds, and recognises its completion by the item of OFFSET_1 +
    ''' 2.
    ''' </summary>
    Private Sub SendCommand_137_Write(ByVal a_ReqPswdHigh As Byte, ByVal a_ReqPswdLow As Integer)
        m_Req_Item(0) = Me.FunctionArguments(OFFSET_1 + 2).CommunicationItem
        m_Req_Item(1) = Me.FunctionArguments(OFFSET_1 + 18).CommunicationItem


        m_Req_Val(0) = a_ReqPswdHigh
        m_Req_Val(1) = a_ReqPswdLow

        ICommunication.writeAsyncGroup(m_Req_Item, m_Req_Val)
        Me.Enabled = False
    End Sub

    ''' <summary>
    ''' Only states 1 (online) and 10 (offline) do anything. The password box reaching six
    ''' characters calls this with m_State + 1, which is always 1 because m_State is reset to 0 at
    ''' the end.
    ''' </summary>
    Private Sub SetLogInState(ByVal NewState As Integer)
        Dim Access As Byte
        Dim pasw As Short

        Select Case NewState
            Case 0

            Case 1
                ' The combo index is passed through unchanged as the access level. With no
                ' selection (-1), Access stays 0, which requests logout.
                Select Case ComboBox1.SelectedIndex
                    Case 0
                        Access = 0
                    Case 1
                        Access = 1
                    Case 2
                        Access = 2
                    Case 3
                        Access = 3
                End Select
                ' A text that is not exactly six digits converts to 0 or a partial value; see
                ' PasswordToDecimal.
                pasw = PasswordToDecimal(txtEnterPassword.Text)
                SendCommand_171_Write(Access, pasw)
            Case 2

            ' Offline path, with no device write. Read-only and supervisor (indexes 0 and 1)
            ' change nothing. For the two upper levels, the converted entry is compared with a
            ' fixed value per level, and on a match the tree-item flags are set locally.
            Case 10
                Select Case ComboBox1.SelectedIndex
                    Case 0, 1
                    Case 2
                        pasw = PasswordToDecimal(txtEnterPassword.Text)
                        If pasw = 291 Then
                            '=======for logical tree item supervisor ==== begin                                
                            Me.FunctionArguments(OFFSET_1 + 8).TreeItemFlags = Me.FunctionArguments(OFFSET_1 + 8).TreeItemFlags Or TTreeItemFlags.TIF_ENABLED
                            ' Or-ing adds a flag bit and keeps the others, so repeating a login
                            ' does not alter unrelated flags.
                            Me.FunctionArguments(OFFSET_1 + 8).TreeItemFlags = Me.FunctionArguments(OFFSET_1 + 8).TreeItemFlags Or TTreeItemFlags.TIF_EDITABLE
                            Me.FunctionArguments(OFFSET_1 + 9).TreeItemFlags = Me.FunctionArguments(OFFSET_1 + 9).TreeItemFlags Or TTreeItemFlags.TIF_ENABLED
                            Me.FunctionArguments(OFFSET_1 + 10).TreeItemFlags = Me.FunctionArguments(OFFSET_1 + 10).TreeItemFlags Or TTreeItemFlags.TIF_ENABLED
                            '=======for logical tree item supervisor ==== end

                            Me.RaiseUpdateDataEvent()

                        End If
                    Case 3
                        pasw = PasswordToDecimal(txtEnterPassword.Text)
                        ' The master level enables everything the supervisor branch does, plus
                        ' arguments OFFSET_1 + 11 to + 17.
                        If pasw = 3804 Then
                            '=======for logical tree item master ==== begin
                            'set defined controls supervisor, service, master enabled
                            Me.FunctionArguments(OFFSET_1 + 8).TreeItemFlags = Me.FunctionArguments(OFFSET_1 + 8).TreeItemFlags Or TTreeItemFlags.TIF_ENABLED
                            Me.FunctionArguments(OFFSET_1 + 8).TreeItemFlags = Me.FunctionArguments(OFFSET_1 + 8).TreeItemFlags Or TTreeItemFlags.TIF_EDITABLE

                            Me.FunctionArguments(OFFSET_1 + 9).TreeItemFlags = Me.FunctionArguments(OFFSET_1 + 9).TreeItemFlags Or TTreeItemFlags.TIF_ENABLED
                            Me.FunctionArguments(OFFSET_1 + 10).TreeItemFlags = Me.FunctionArguments(OFFSET_1 + 10).TreeItemFlags Or TTreeItemFlags.TIF_ENABLED
                            'set extended control states enabled
                            Me.FunctionArguments(OFFSET_1 + 16).TreeItemFlags = Me.FunctionArguments(OFFSET_1 + 16).TreeItemFlags Or TTreeItemFlags.TIF_ENABLED
                            Me.FunctionArguments(OFFSET_1 + 17).TreeItemFlags = Me.FunctionArguments(OFFSET_1 + 17).TreeItemFlags Or TTreeItemFlags.TIF_ENABLED
                            'set defined controls notsupervisor, notmanunderv, notsevnotmaster enabled?

                            Me.FunctionArguments(OFFSET_1 + 11).TreeItemFlags = Me.FunctionArguments(OFFSET_1 + 11).TreeItemFlags Or TTreeItemFlags.TIF_ENABLED
                            Me.FunctionArguments(OFFSET_1 + 15).TreeItemFlags = Me.FunctionArguments(OFFSET_1 + 15).TreeItemFlags Or TTreeItemFlags.TIF_ENABLED

                            'This only applies for a trend function block on a 1400, set defined HART controls enabled,editable
                            Me.FunctionArguments(OFFSET_1 + 12).TreeItemFlags = Me.FunctionArguments(OFFSET_1 + 12).TreeItemFlags Or TTreeItemFlags.TIF_ENABLED
                            Me.FunctionArguments(OFFSET_1 + 12).TreeItemFlags = Me.FunctionArguments(OFFSET_1 + 12).TreeItemFlags Or TTreeItemFlags.TIF_EDITABLE

                            Me.FunctionArguments(OFFSET_1 + 13).TreeItemFlags = Me.FunctionArguments(OFFSET_1 + 13).TreeItemFlags Or TTreeItemFlags.TIF_ENABLED
                            Me.FunctionArguments(OFFSET_1 + 14).TreeItemFlags = Me.FunctionArguments(OFFSET_1 + 14).TreeItemFlags Or TTreeItemFlags.TIF_ENABLED
                            '=======for logical tree item master ==== end


                            Me.RaiseUpdateDataEvent()

                        End If

                End Select

        End Select
        ' Login always finishes in one step, so the next six-character entry starts again at state
        ' 1.
        m_State = 0
    End Sub
    ''' <summary>
    ''' Advances the change-password sequence. Each time the focused box reaches six characters,
    ''' PanelButtons_Click calls this with m_State + 1. Values above 3 wrap to 0, so the offline
    ''' state 10 just restarts at 0.
    ''' </summary>
    Private Sub SetChangePasswordState(ByVal NewState As Integer)
        Dim pasw As Integer
        m_State = NewState
        If m_State > 3 Then m_State = 0


        Select Case m_State
            Case 0
                ' Clears the current password and hides the new/confirm fields so entry starts
                ' over.
                txtEnterPassword.Text = ""
                txtEnterPassword.Focus()
                lblNewPassword.Visible = False
                txtNewPassword.Visible = False
                lblConfirmPassword.Visible = False
                txtConfirmPassword.Visible = False
            Case 1
                lblConfirmPassword.Visible = False
                txtConfirmPassword.Visible = False

                txtNewPassword.Text = ""
                lblNewPassword.Visible = True
                txtNewPassword.Visible = True
                txtNewPassword.Focus()

                ' Combo index 0 (YES) waits for a new password. Any other index deactivates the
                ' password at once.
                If ComboBox1.SelectedIndex = 0 Then

                    lblNewPassword.Visible = True
                    txtNewPassword.Visible = True
                    txtNewPassword.Focus()

                Else
                    lblNewPassword.Visible = False
                    txtNewPassword.Visible = False
                    '==== write command for deactivating password======================
                    pasw = PasswordToDecimal(txtEnterPassword.Text)
                    ' The current password is split into high and low bytes kept in two arguments
                    ' for the second write. For example, "111111" converts to 1365 = &H555, giving
                    ' high byte 5 and low byte &H55 = 85.
                    Me.FunctionArguments(OFFSET_1 + 2).IntValue = pasw >> 8
                    Me.FunctionArguments(OFFSET_1 + 18).IntValue = pasw And &HFF
                    pasw = PasswordToDecimal(txtEnterPassword.Text)

                    ' The first write logs in at level 1 with the current password. When it
                    ' succeeds, the write handler sends the two stored bytes with
                    ' SendCommand_137_Write.
                    SendCommand_171_Write(1, pasw)
                    Me.RaiseUpdateDataEvent()
                    ' Returns to state 0 immediately; the device result is reported later by the
                    ' write handler.
                    SetChangePasswordState(0)
                End If


            Case 2
                lblConfirmPassword.Visible = True
                txtConfirmPassword.Text = ""
                txtConfirmPassword.Visible = True
                txtConfirmPassword.Focus()
            Case 3
                ' On a mismatch, the sequence restarts from the current password without writing.
                If txtNewPassword.Text <> txtConfirmPassword.Text Then
                    Me.AppEnvironment.ShowMessage(Translator.GetEntry("msg_PasswordsAreNotSame"), _
                                    lblHeader.Text, _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Exclamation, _
                                    MessageBoxDefaultButton.Button1)

                    SetChangePasswordState(0)
                Else
                    Me.AppEnvironment.ShowMessage(Translator.GetEntry("msg_PasswordsAreSame"), _
                                    lblHeader.Text, _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Asterisk, _
                                    MessageBoxDefaultButton.Button1)

                    '==== write command for enter new password ====================
                    pasw = PasswordToDecimal(txtNewPassword.Text)
                    If ComboBox1.SelectedIndex = 0 Then
                        ' Bit 15 marks the new password as active, and only the YES choice sets
                        ' it. For example, "111111" gives 1365 + &H8000 = &H8555, stored as high
                        ' byte &H85 = 133 and low byte &H55 = 85.
                        pasw = pasw + &H8000

                    End If
                    Me.FunctionArguments(OFFSET_1 + 2).IntValue = pasw >> 8
                    Me.FunctionArguments(OFFSET_1 + 18).IntValue = pasw And &HFF
                    ' The first write still logs in with the current password, not the new one.
                    pasw = PasswordToDecimal(txtEnterPassword.Text)

                    SendCommand_171_Write(1, pasw)
                    Me.RaiseUpdateDataEvent()

                    SetChangePasswordState(0)

                End If

        End Select

    End Sub
    Private Sub SetMethodState(ByVal NewState As Integer)
        'resetting all command buttons
        PanelButtons.UnPressAllButtons()

        If m_MethodMode = 0 Then
            SetLogInState(NewState)
        Else
            SetChangePasswordState(NewState)
        End If


    End Sub
    ''' <summary>
    ''' Reads a six-character string as a base-4 number, with the leftmost character weighted 1024
    ''' and the rightmost 1. For example, "111111" gives 1024 + 256 + 64 + 16 + 4 + 1 = 1365. Any
    ''' other length returns 0. A non-numeric character throws inside the Try, and the sum reached
    ''' so far is returned. Digits up to 9 stay within Short (at most 9 × 1365 = 12285).
    ''' </summary>
    Private Function PasswordToDecimal(ByVal a_Str As String) As Short
        Dim i As Short = 0, w As Short
        Dim WorkString As String


        Try
            If a_Str.Length = 6 Then
                WorkString = a_Str.Substring(5, 1)
                '===read character array ===first byte ===lsb
                i = CShort(WorkString)
                '===read character array ===second byte ===
                WorkString = a_Str.Substring(4, 1)
                ' Each step multiplies by the next power of 4 and adds to the running total.
                w = CShort(WorkString) * 4
                i = i + w
                '===read character array ===third byte ===
                WorkString = a_Str.Substring(3, 1)
                w = CShort(WorkString) * 16
                i = i + w
                '===read character array ===fourth byte ===
                WorkString = a_Str.Substring(2, 1)
                w = CShort(WorkString) * 64
                i = i + w
                '===read character array ===fivth byte ===
                WorkString = a_Str.Substring(1, 1)
                w = CShort(WorkString) * 256
                i = i + w
                '===read character array ===sixth byte ===
                WorkString = a_Str.Substring(0, 1)
                w = CShort(WorkString) * 1024
                i = i + w
            End If
        Catch ex As Exception

        End Try
        Return i

    End Function

    ''' <summary>
    ''' Runs after the host has applied updated data to the form, and only in login mode. It enables
    ''' the form when a device item exists. Offline with an upper level selected, it disables the
    ''' form once the last input put the caret at position 6, and re-enables it for other positions.
    ''' </summary>
    Private Sub DataToExternalControlUpdated() Handles MyBase.UpdateDataToExternalControlFinished
        If m_MethodMode = 0 Then
            If Me.FunctionArguments(OFFSET_1 + 5).CommunicationItem = "" Then
                Me.Enabled = False
            Else
                Me.Enabled = True
            End If
            If bIsOffline Then
                If ComboBox1.SelectedIndex >= 2 Then
                    If m_InputSelectionStart > 0 Then
                        If m_InputSelectionStart = 6 Then
                            Me.Enabled = False
                        Else
                            Me.Enabled = True
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Any failed write re-enables the form, clears the password, cancels all pending requests and
    ''' returns to state 0. The failure message is skipped when argument OFFSET_1 + 1 holds 1.
    ''' Exceptions here are swallowed so a bad response cannot stop the reset.
    ''' </summary>
    Protected Overrides Sub ICommunication_ErrorAsyncEvent(ByVal a_args As MIDETRA.DTM.PrivateFunctions.ICommunicationItemEventArgs)

        Dim message As String

        Me.Enabled = True
        PanelButtons.UnPressAllButtons()

        Try
            Me.txtEnterPassword.Text = ""

            ICommunication.abortAllAsync()

            If Me.FunctionArguments(OFFSET_1 + 1).IntValue <> 1 Then
                ' The message is the translated prefix followed by the first response code and the
                ' device's response text.
                message = Translator.GetEntry("msg_ActionFailed") & _
                                CType(a_args.ResponseCode(0), String) & _
                                "   " & _
                                a_args.ResponseCodeText
                Me.AppEnvironment.ShowMessage(message, _
                                                  lblHeader.Text, _
                                                  MessageBoxButtons.OK, _
                                                  MessageBoxIcon.Exclamation, _
                                                  MessageBoxDefaultButton.Button1)
            End If
            SetMethodState(0)

        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Handles every completed write. Login mode applies the result of the access-level write.
    ''' Change-password mode chains the two writes and reports the final result.
    ''' </summary>
    Protected Overrides Sub ICommunication_WriteAsyncEvent(ByVal a_args As MIDETRA.DTM.PrivateFunctions.ICommunicationItemEventArgs)


        Me.Enabled = True


        If m_MethodMode = 0 Then


            ' Only the access-level item of the last SendCommand_171_Write is acted on.
            ' Completions of other items in the group only re-enable the form and clear the box.
            If a_args.Item = m_Req_Item(0) Then
                ' Response 0 means accepted and &H1F means a wrong password. Other codes only
                ' reset the entry below.
                Select Case a_args.ResponseCode(0)
                    Case 0
                        ' The accepted level becomes the current level shown in the header, and
                        ' level and password are mirrored into their arguments. m_Req_Val(0) is
                        ' "0" only for logout, which KrButtonOK sends as (0, 0).
                        Me.FunctionArguments(OFFSET_1 + 0).Value = m_Req_Val(0)
                        Me.FunctionArguments(OFFSET_1 + 5).Value = m_Req_Val(0)
                        Me.FunctionArguments(OFFSET_1 + 6).Value = m_Req_Val(1)
                        If m_Req_Val(0) = "0" Then
                            Me.AppEnvironment.ShowMessage(Translator.GetEntry("msg_LogOutAccepted"), _
                                                          lblHeader.Text, _
                                                          MessageBoxButtons.OK, _
                                                          MessageBoxIcon.Asterisk, _
                                                          MessageBoxDefaultButton.Button1)
                        Else
                            Me.AppEnvironment.ShowMessage(Translator.GetEntry("msg_PasswordAccepted"), _
                                                          lblHeader.Text, _
                                                          MessageBoxButtons.OK, _
                                                          MessageBoxIcon.Asterisk, _
                                                          MessageBoxDefaultButton.Button1)
                        End If

                        ' Levels 2 and 3 clear the firmware-disabled flag on argument OFFSET_1 +
                        ' 19 and enable arguments + 8 to + 11 and + 15 to + 17. Arguments + 12 to
                        ' + 14 are enabled only at level 3 and cleared at level 2.
                        If CInt(m_Req_Val(0)) >= 2 Then
                            '=======for logical tree item supervisor ==== begin
                            'actually only for 1400======================================================
                            'clear HAO/RAND/IHNA firmware_disabled,hidden supervisor ======
                            Me.FunctionArguments(OFFSET_1 + 19).TreeItemFlags = Me.FunctionArguments(OFFSET_1 + 19).TreeItemFlags And Not TTreeItemFlags.TIF_FIRMWARE_DISABLED
                            '============================================================================

                            'set defined controls supervisor, service, master enabled
                            Me.FunctionArguments(OFFSET_1 + 8).TreeItemFlags = Me.FunctionArguments(OFFSET_1 + 8).TreeItemFlags Or TTreeItemFlags.TIF_ENABLED
                            Me.FunctionArguments(OFFSET_1 + 8).TreeItemFlags = Me.FunctionArguments(OFFSET_1 + 8).TreeItemFlags Or TTreeItemFlags.TIF_EDITABLE

                            Me.FunctionArguments(OFFSET_1 + 9).TreeItemFlags = Me.FunctionArguments(OFFSET_1 + 9).TreeItemFlags Or TTreeItemFlags.TIF_ENABLED
                            Me.FunctionArguments(OFFSET_1 + 10).TreeItemFlags = Me.FunctionArguments(OFFSET_1 + 10).TreeItemFlags Or TTreeItemFlags.TIF_ENABLED
                            'set extended control states enabled
                            Me.FunctionArguments(OFFSET_1 + 16).TreeItemFlags = Me.FunctionArguments(OFFSET_1 + 16).TreeItemFlags Or TTreeItemFlags.TIF_ENABLED
                            Me.FunctionArguments(OFFSET_1 + 17).TreeItemFlags = Me.FunctionArguments(OFFSET_1 + 17).TreeItemFlags Or TTreeItemFlags.TIF_ENABLED
                            'set defined controls notsupervisor, notmanunderv, notsevnotmaster enabled?

                            Me.FunctionArguments(OFFSET_1 + 11).TreeItemFlags = Me.FunctionArguments(OFFSET_1 + 11).TreeItemFlags Or TTreeItemFlags.TIF_ENABLED
                            Me.FunctionArguments(OFFSET_1 + 15).TreeItemFlags = Me.FunctionArguments(OFFSET_1 + 15).TreeItemFlags Or TTreeItemFlags.TIF_ENABLED
                            'This only applies for a trend function block on a 1400, set defined HART controls enabled,editable
                            If CInt(m_Req_Val(0)) = 3 Then
                                Me.FunctionArguments(OFFSET_1 + 12).TreeItemFlags = Me.FunctionArguments(OFFSET_1 + 12).TreeItemFlags Or TTreeItemFlags.TIF_ENABLED
                                Me.FunctionArguments(OFFSET_1 + 12).TreeItemFlags = Me.FunctionArguments(OFFSET_1 + 12).TreeItemFlags Or TTreeItemFlags.TIF_EDITABLE
                                Me.FunctionArguments(OFFSET_1 + 13).TreeItemFlags = Me.FunctionArguments(OFFSET_1 + 13).TreeItemFlags Or TTreeItemFlags.TIF_ENABLED
                                Me.FunctionArguments(OFFSET_1 + 14).TreeItemFlags = Me.FunctionArguments(OFFSET_1 + 14).TreeItemFlags Or TTreeItemFlags.TIF_ENABLED
                            Else
                                Me.FunctionArguments(OFFSET_1 + 12).TreeItemFlags = Me.FunctionArguments(OFFSET_1 + 12).TreeItemFlags And Not TTreeItemFlags.TIF_ENABLED
                                Me.FunctionArguments(OFFSET_1 + 12).TreeItemFlags = Me.FunctionArguments(OFFSET_1 + 12).TreeItemFlags And Not TTreeItemFlags.TIF_EDITABLE
                                Me.FunctionArguments(OFFSET_1 + 13).TreeItemFlags = Me.FunctionArguments(OFFSET_1 + 13).TreeItemFlags And Not TTreeItemFlags.TIF_ENABLED
                                Me.FunctionArguments(OFFSET_1 + 14).TreeItemFlags = Me.FunctionArguments(OFFSET_1 + 14).TreeItemFlags And Not TTreeItemFlags.TIF_ENABLED

                            End If

                            '=======for logical tree item supervisor ==== end
                        Else
                            'no supervisor quit state
                            '=======for logical tree item supervisor ==== begin
                            Me.FunctionArguments(OFFSET_1 + 8).TreeItemFlags = Me.FunctionArguments(OFFSET_1 + 8).TreeItemFlags And Not TTreeItemFlags.TIF_ENABLED
                            Me.FunctionArguments(OFFSET_1 + 8).TreeItemFlags = Me.FunctionArguments(OFFSET_1 + 8).TreeItemFlags And Not TTreeItemFlags.TIF_EDITABLE

                            Me.FunctionArguments(OFFSET_1 + 9).TreeItemFlags = Me.FunctionArguments(OFFSET_1 + 9).TreeItemFlags And Not TTreeItemFlags.TIF_ENABLED
                            Me.FunctionArguments(OFFSET_1 + 10).TreeItemFlags = Me.FunctionArguments(OFFSET_1 + 10).TreeItemFlags And Not TTreeItemFlags.TIF_ENABLED
                            'set extended control states disabled
                            Me.FunctionArguments(OFFSET_1 + 16).TreeItemFlags = Me.FunctionArguments(OFFSET_1 + 16).TreeItemFlags And Not TTreeItemFlags.TIF_ENABLED
                            Me.FunctionArguments(OFFSET_1 + 17).TreeItemFlags = Me.FunctionArguments(OFFSET_1 + 17).TreeItemFlags And Not TTreeItemFlags.TIF_ENABLED


                            'set defined controls notserv,notmaster disabled?
                            Me.FunctionArguments(OFFSET_1 + 11).TreeItemFlags = Me.FunctionArguments(OFFSET_1 + 11).TreeItemFlags And Not TTreeItemFlags.TIF_ENABLED
                            Me.FunctionArguments(OFFSET_1 + 15).TreeItemFlags = Me.FunctionArguments(OFFSET_1 + 15).TreeItemFlags And Not TTreeItemFlags.TIF_ENABLED
                            'This only applies for hart extended table on 1400, set defined HART controls disabled,editable

                            Me.FunctionArguments(OFFSET_1 + 12).TreeItemFlags = Me.FunctionArguments(OFFSET_1 + 12).TreeItemFlags And Not TTreeItemFlags.TIF_ENABLED
                            Me.FunctionArguments(OFFSET_1 + 12).TreeItemFlags = Me.FunctionArguments(OFFSET_1 + 12).TreeItemFlags And Not TTreeItemFlags.TIF_EDITABLE

                            Me.FunctionArguments(OFFSET_1 + 13).TreeItemFlags = Me.FunctionArguments(OFFSET_1 + 13).TreeItemFlags And Not TTreeItemFlags.TIF_ENABLED
                            Me.FunctionArguments(OFFSET_1 + 14).TreeItemFlags = Me.FunctionArguments(OFFSET_1 + 14).TreeItemFlags And Not TTreeItemFlags.TIF_ENABLED


                            '=======for logical tree item supervisor ==== end
                            '=======logout firmware_disabled, hidden = logged in firmware_enabled
                            If CInt(m_Req_Val(0)) = 1 Then
                                Me.FunctionArguments(OFFSET_1 + 19).TreeItemFlags = Me.FunctionArguments(OFFSET_1 + 19).TreeItemFlags And Not TTreeItemFlags.TIF_FIRMWARE_DISABLED
                            Else
                                Me.FunctionArguments(OFFSET_1 + 19).TreeItemFlags = Me.FunctionArguments(OFFSET_1 + 19).TreeItemFlags Or TTreeItemFlags.TIF_FIRMWARE_DISABLED
                            End If

                        End If

                        ' Pushes the changed flags and values to the host.
                        Me.RaiseUpdateDataEvent()


                    Case &H1F
                        Me.AppEnvironment.ShowMessage(Translator.GetEntry("msg_IncorrectPassword"), _
                                                      lblHeader.Text, _
                                                      MessageBoxButtons.OK, _
                                                      MessageBoxIcon.Error, _
                                                      MessageBoxDefaultButton.Button1)

                End Select

            End If
            ' Runs for any completion in login mode, accepted or not, and redraws the header from
            ' the possibly new level.
            Me.txtEnterPassword.Text = ""
            SetHeaderText()

        Else
            ' Success of the login write starts the second write with the bytes stored by
            ' SetChangePasswordState. A wrong password stops the sequence there.
            If a_args.Item = Me.FunctionArguments(OFFSET_1 + 5).CommunicationItem Then
                Select Case a_args.ResponseCode(0)
                    Case 0
                        ' Convert.ToByte throws if the stored high value exceeds 255. The values
                        ' stored by SetChangePasswordState are at most &H8FFF >> 8 = 143.
                        SendCommand_137_Write(Convert.ToByte(Me.FunctionArguments(OFFSET_1 + 2).IntValue), Me.FunctionArguments(OFFSET_1 + 18).IntValue)
                    Case &H1F
                        Me.AppEnvironment.ShowMessage(Translator.GetEntry("msg_IncorrectPassword"), _
                                                      lblHeader.Text, _
                                                      MessageBoxButtons.OK, _
                                                      MessageBoxIcon.Error, _
                                                      MessageBoxDefaultButton.Button1)

                End Select

            ElseIf a_args.Item = Me.FunctionArguments(OFFSET_1 + 2).CommunicationItem Then

                ' Completion of the second write reports activation for YES and deactivation for
                ' NO, then restarts the sequence.
                If ComboBox1.SelectedIndex = 0 Then
                    Me.AppEnvironment.ShowMessage(Translator.GetEntry("msg_NewPasswordAccepted"), _
                                                  lblHeader.Text, _
                                                  MessageBoxButtons.OK, _
                                                  MessageBoxIcon.Exclamation, _
                                                  MessageBoxDefaultButton.Button1)

                Else
                    Me.AppEnvironment.ShowMessage(Translator.GetEntry("msg_PasswordDisactivated"), _
                                                  lblHeader.Text, _
                                                  MessageBoxButtons.OK, _
                                                  MessageBoxIcon.Exclamation, _
                                                  MessageBoxDefaultButton.Button1)
                End If
                SetMethodState(0)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Inserts the pressed button's value at the caret of whichever password box has focus, so a
    ''' box must be focused for panel input. For example, text "12" with the caret at 1 and value 3
    ''' becomes "132" with the caret at 2. When the text reaches six characters, the sequence
    ''' advances, or goes to state 10 offline.
    ''' </summary>
    Private Sub PanelButtons_Click(ByVal sender As Integer) Handles PanelButtons.ButtonClick
        Dim p As TextBox = Nothing
        Dim CurrentPosition As Integer
        Dim CurrentText As String = ""
        Dim ResultText As String = ""
        Try
            '=== focus work only with the latest focused textbox ======
            If txtNewPassword.Focused Then
                p = txtNewPassword
            ElseIf txtEnterPassword.Focused Then
                p = txtEnterPassword
            ElseIf txtConfirmPassword.Focused Then
                p = txtConfirmPassword
            End If

            If Not p Is Nothing Then
                Dim plength As Integer = p.Text.Length
                ' Inserts only while the text has at most six characters.
                If plength < 7 Then
                    CurrentText = p.Text
                    CurrentPosition = p.SelectionStart
                    CurrentText = CType(CurrentText.Substring(0, CurrentPosition), String)
                    ResultText = CType(p.Text.Substring(CurrentPosition, plength - CurrentPosition), String)
                    ' False only while Text is assigned here, which separates this assignment from
                    ' typed input.
                    m_InputIsDoneByKeyBoard = False
                    m_InputSelectionStart = CurrentPosition + 1
                    p.Text = CurrentText & (CType(sender, String)) & (ResultText)
                    m_InputIsDoneByKeyBoard = True
                    p.SelectionStart = CurrentPosition + 1

                    If p.Text.Length = 6 Then
                        If bIsOffline Then
                            SetMethodState(10)
                        Else
                            SetMethodState(m_State + 1)
                        End If

                    End If
                End If
            End If
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Reverts the last edit of the box and returns the caret one position back, not below 0.
    ''' ClearUndo stops a later Undo from reverting an older edit. Without an undoable edit, the
    ''' caret position is returned unchanged.
    ''' </summary>
    Private Function DeleteEnteredChar(ByVal a_tb As TextBox) As Integer
        Dim SaveEnteredChar As Integer
        SaveEnteredChar = a_tb.SelectionStart
        If a_tb.CanUndo = True Then
            a_tb.Undo()
            a_tb.ClearUndo()
            SaveEnteredChar -= 1
            If SaveEnteredChar < 0 Then
                SaveEnteredChar = 0
            End If
        End If

        Return SaveEnteredChar

    End Function
    ''' <summary>
    ''' On KeyUp, the typed character is already in the box. It is undone, and for digits 1–4 the
    ''' panel handler inserts a value instead. For example, D1 (&amp;H31) gives 0 and D4 gives 3,
    ''' and NumPad1 (&amp;H61) gives 0. Any other key is undone and inserts nothing.
    ''' </summary>
    Private Sub KeyBoard_1_4(ByVal sender As Object, ByVal kea As System.Windows.Forms.KeyEventArgs) Handles txtEnterPassword.KeyUp, txtConfirmPassword.KeyUp, txtNewPassword.KeyUp
        Dim p As TextBox
        Dim selStart As Integer
        p = CType(sender, TextBox)
        selStart = p.SelectionStart

        Select Case kea.KeyCode
            Case Keys.Delete, Keys.Back
                ' Deletions are kept, and clearing the undo buffer stops the next key from
                ' restoring the removed character.
                If p.CanUndo Then
                    p.ClearUndo()
                End If
            Case Keys.D1, Keys.D2, Keys.D3, Keys.D4
                p.SelectionStart = DeleteEnteredChar(p)
                PanelButtons_Click(CInt(kea.KeyCode) - &H31)
            Case Keys.NumPad1, Keys.NumPad2, Keys.NumPad3, Keys.NumPad4
                p.SelectionStart = DeleteEnteredChar(p)
                PanelButtons_Click(CInt(kea.KeyCode) - &H61)
            Case Else
                p.SelectionStart = DeleteEnteredChar(p)
        End Select

    End Sub
    ''' <summary>
    ''' Entering the new-password box after the confirm stage has begun restarts the whole sequence
    ''' from the current password.
    ''' </summary>
    Private Sub TextBoxEntered(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEnterPassword.Enter, txtConfirmPassword.Enter, txtNewPassword.Enter
        Dim p As TextBox
        Dim Name As String

        Try
            p = CType(sender, TextBox)
            Name = p.Name
            Select Case Name
                Case "txtNewPassword"
                    If m_State > 1 Then SetChangePasswordState(0)

            End Select

        Catch ex As Exception

        End Try
    End Sub

    Private Sub KrButtonOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles KrButtonOK.Click

        ' Writing level 0 with password 0 logs out. Offline, the button does nothing.
        If Not bIsOffline Then
            SendCommand_171_Write(0, 0)
        End If

    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        If m_MethodMode = 0 Then
            ' Keeps focus on the password box so panel buttons, which act only on a focused box,
            ' insert into it.
            txtEnterPassword.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Read completions need no handling because the form only sends writes.
    ''' </summary>
    Protected Overrides Sub ICommunication_ReadAsyncEvent(ByVal a_args As MIDETRA.DTM.PrivateFunctions.IReadItemEventArgs)
    End Sub
End Class
