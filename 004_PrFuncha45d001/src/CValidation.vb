Imports IKS.DTM.PrivateFunctions
Imports System.Windows.Forms

''''''''''''''''''''''''''''''''''''''''''''''''
#Region "*** CValidation definitions ***"
''''''''''''''''''''''''''''''''''''''''''''''''
<System.CLSCompliant(false)> Public Class CValidation

    ''' <summary>
    ''' Always True. Neither argument is read.
    ''' </summary>
    Public Shared Function GlobalValidate(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
        GlobalValidate = True
    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' ModulFunktion="SetResetGlobalReadWrite"
    '
    ' DIRECT_TREE_ACCESS_LEVEL(A3100)=global_Readwrite(A3122)
    '
    '   file "devica.cc", "dct_user.cc"
    '
    '           ". . .\dct_mid\ExportTableDescription.sab"
    '           ". . .\dct_mid\Devices\sca_m\scam_ste.sab"
    '           ". . .\dct_mid\devices\dct_lc\d20_dtm\Lhart.sab"
    '           ". . .\dct_mid\devices\dct_lc\dlc_dtm\Lhart.sab"
    '           "..\dct_mid\Devices\dct_tcs\dtc_dtm\Tscale.sab"
    '           "..\dct_mid\Devices\dct_tcs\dtc_lea4\Leader4.sab"
    '
    '
    ' mapping:
    '   args[0] = current device write protection = Direct_Param_item->Param.flags.write_protected
    '   args[1] = tmp storage for values of Direct-tree = DIRECT_TREE_ACCESS_LEVEL
    '             could be saved from an outer tree or is changed using the env.SetFunctionToUserLevel()
    '   args[2] = set or reset global Read/write does mean overlay usage
    '
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Shared Function SetResetGlobalReadWrite(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
        ' Set and reset must alternate. A zero in args(2) first saves all current flags of args(0)
        ' into args(1), then clears only the write-protected bit. Any other value writes args(1)
        ' back whole. The save must come before the clear, or a later restore would bring back the
        ' cleared bit. Two sets in a row overwrite the saved flags with already-cleared ones. A
        ' reset with no prior set writes whatever args(1) holds.
        If a_args(2).IntValue = 0 Then
            a_args(1).IntValue = a_args(0).TreeItemFlags
            ' set device write protection to allow read/write
            a_args(0).TreeItemFlags = a_args(0).TreeItemFlags And Not TTreeItemFlags.Param_flags_write_protected
        Else
            ' reset device write protection
            a_args(0).TreeItemFlags = a_args(1).IntValue
        End If
        SetResetGlobalReadWrite = True
    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' ModulFunktion="IsDirWriteAllowed"
    ' check if env.UserLevel is high enough to write parameter
    ' 
    ' mapping: 
    '   args[0] = tree item flag with parameter access
    '   args[1] = global_Readwrite(A3122)
    '   args[2] = global read/write not activated
    '   args[3] = maintenance_caption(M0528)
    '   args[4] = res_WriteErr(A3102)
    '   args[5] = parameter_wr_caption(A3002)
    '   result is FALSE if denied
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Shared Function IsDirWriteAllowed(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
        '' extract parameter write access right
        Dim ParamWriteRight As Integer = a_args(0).IntValue And TTreeItemFlags.Param_flags_write_access_mask
        '' set write protection mode for DTM Manager
        Dim AccessLevel As Integer = a_args(1).IntValue

        '' alternatively use UserLevels from DTM
        If AccessLevel = TInstallTreeLevel.major_user_level Then
            ' major_user_level in args(1) means the level comes from the environment instead of a
            ' fixed value.
            AccessLevel = a_env.UserLevel
        End If
        ' Any level above maintenance_level, including a user level taken from the environment, is
        ' treated as maintenance_level. So the ">=" further down is only true for an exact match.
        If AccessLevel > TInstallTreeLevel.maintenance_level Then
            AccessLevel = TInstallTreeLevel.maintenance_level
        End If
        ' Only while global read/write is not active (args(2) = 0) does a parameter with no
        ' write-right bits get the in-maintenance right. With it active, such a parameter keeps
        ' zero and passes only when AccessLevel is zero or below.
        If a_args(2).IntValue = 0 Then
            If ParamWriteRight = 0 Then
                ParamWriteRight = TTreeItemFlags.Param_flags_in_maintenance
            End If
        End If
        '' write access granted ?
        If ParamWriteRight >= AccessLevel Then
            IsDirWriteAllowed = True    ' write access granted because user level is high enough
        Else
            ' The maintenance message (args(3)) appears when the level is already
            ' maintenance_level and writing is still refused. Lower levels get the general write
            ' error (args(4)). Both use args(5) as caption.
            If AccessLevel >= TInstallTreeLevel.maintenance_level Then
                a_env.ShowMessage(a_args(3).Value, a_args(5).Value, MessageBoxButtons.OK, _
                                  MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Else
                a_env.ShowMessage(a_args(4).Value, a_args(5).Value, MessageBoxButtons.OK, _
                                  MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            End If
            IsDirWriteAllowed = False   ' denied !!!
        End If
    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' ModulFunktion="IsResetAllowed"
    ' 
    ' mapping:
    '   args[0] = tree item flag with parameter access
    '   args[1] = global_Readwrite(A3122)
    '   args[2] = global read/write not activated
    '   args[3] = maintenance_caption(M0528)
    '   args[4] = res_WriteErr(A3102)
    '   args[5] = parameter_wr_caption(A3002)
    '	args[6] = resetJaldeto_Caption
    '   args[7] = resetJaldeto_Msg
    '   result is FALSE if denied
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Shared Function IsResetAllowed(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
        ' Reset reuses IsDirWriteAllowed with the same array, so args(0) to args(5) must follow
        ' that layout. A denial there has already shown its message, so none is shown here.
        If IsDirWriteAllowed(a_args, a_env) Then
            '' ask for reset value ?
            If a_env.ShowMessage(a_args(7).Value, a_args(6).Value, MessageBoxButtons.YesNo, _
                              MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                ' The question defaults to No (Button2), so pressing Enter does not reset.
                IsResetAllowed = True    ' write access granted because user level is high enough
            Else
                IsResetAllowed = False   ' denied !!!
            End If
        Else
            IsResetAllowed = False   ' denied !!!
        End If
    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Modulfunktion="Cmd131_WriteProtection_PostRead"
    '
    '   direct_tree_parameter::write_protected = direct_tree_parameter::global_readwrite;
    '   args[0] = write_protected
    '   args[1] = global_readwrite
    '   args[2] = exceptions_not_allowed
    ' 
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Shared Function Cmd131_WriteProtection_PostRead(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
        Dim myGUITranslator As New JALDETO.GUI.CJaldetoPrivateGUITranslator(a_env)
        '-- add the libraries
        myGUITranslator.AddDictionaryFile("PrFunc_ha45d001")
        ''''''''''''''''''
        '-- run the translation
        myGUITranslator.RunTranslation(a_env.Language)

        '-- Cmd131 is executed automatically at DTM initialisation
        '-- To avoid any protection error at this time (before synchronize)
        '-- the write_protected is forced to Write_Access
        If a_args(1).IntValue = 0 And a_args(0).IntValue < 1 Then
            ' Example: args(1) = 0 and args(0) = 0 gives args(0) = 1, while args(0) = 2 is left
            ' alone. This runs before the action check, so it also applies during Write_Device.
            a_args(0).IntValue = 1
        End If


        Dim current_action As TCurrentAction = a_env.CurrentAction
        ' The write is blocked only during Write_Device, only when global_readwrite is exactly 1
        ' and exceptions_not_allowed is 0. Every other case returns True.
        If current_action = TCurrentAction.Write_Device Then
            If (a_args(1).IntValue = 1) Then
                If (a_args(2).IntValue = 0) Then
                    'TEXT_WriteProtectErr$, TEXT_ErrorCaption$
                    a_env.ShowMessage(myGUITranslator.GetEntry("msg_DeviceIsWriteProtected"), myGUITranslator.GetEntry("cap_DeviceIsWriteProtected"), _
                        MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                    Cmd131_WriteProtection_PostRead = False
                    Exit Function
                End If
            End If
        End If

        Cmd131_WriteProtection_PostRead = True
    End Function


    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' ModulFunktion="IsApplicationModeAccessible"
    '
    ' mapping: 
    '   args[0] = variable override flag
    '   args[1] = tree item flag with application mode access    
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Shared Function IsApplicationModeAccessible(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
        ' Any nonzero override enables the item. The result is True in both branches, so the
        ' outcome shows only in the changed flag.
        If a_args(0).IntValue = 0 Then
            a_args(1).TreeItemFlags = a_args(1).TreeItemFlags And Not TTreeItemFlags.flag_enabled
        Else
            a_args(1).TreeItemFlags = a_args(1).TreeItemFlags Or TTreeItemFlags.flag_enabled
        End If
        IsApplicationModeAccessible = True    ' write access granted
    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' ModulFunktion="IsInterfaceDataAccessible"
    '
    ' mapping: 
    '   args[0] = common interface software override flag
    '   args[1] = tree item1 flag with parameter access    
    '   args[2] = tree item2 flag with parameter access    
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Shared Function IsInterfaceDataAccessible(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
        ' Both items always change together. Any nonzero override enables them.
        If a_args(0).IntValue = 0 Then
            a_args(1).TreeItemFlags = a_args(1).TreeItemFlags And Not TTreeItemFlags.flag_enabled
            a_args(2).TreeItemFlags = a_args(2).TreeItemFlags And Not TTreeItemFlags.flag_enabled
        Else
            a_args(1).TreeItemFlags = a_args(1).TreeItemFlags Or TTreeItemFlags.flag_enabled
            a_args(2).TreeItemFlags = a_args(2).TreeItemFlags Or TTreeItemFlags.flag_enabled
        End If
        IsInterfaceDataAccessible = True    ' write access granted
    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' ModulFunktion="IsConversionDataAccessible"
    '
    ' mapping: 
    '   args[0] = Application Mode
    '   args[1] = tree item flag with parameter access    
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Shared Function IsConversionDataAccessible(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
        ' The item is enabled only for a mode strictly above basic_level. basic_level itself
        ' disables it.
        If a_args(0).IntValue > TInstallTreeLevel.basic_level Then
            a_args(1).TreeItemFlags = a_args(1).TreeItemFlags Or TTreeItemFlags.flag_enabled
        Else
            a_args(1).TreeItemFlags = a_args(1).TreeItemFlags And Not TTreeItemFlags.flag_enabled
        End If
        IsConversionDataAccessible = True    ' write access granted
    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' ModulFunktion="IsDielectricCalculAccessible"
    '
    ' mapping: 
	'   args[0] = vp_dielectric_measurement
    '   args[1] = tree item flag with product dielectric access    
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Shared Function IsDielectricCalculAccessible(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
		' This is inverted compared with IsProductDielectricAccessible. Here a value of 1 disables
		' the item, and any other value, including 0, enables it.
		If a_args(0).IntValue = 1 Then
            a_args(1).TreeItemFlags = a_args(1).TreeItemFlags And Not TTreeItemFlags.flag_enabled
        Else
            a_args(1).TreeItemFlags = a_args(1).TreeItemFlags Or TTreeItemFlags.flag_enabled
        End If
        IsDielectricCalculAccessible = True
    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' ModulFunktion="IsCorrectDeviceType"
    ' returning false if device type is wrong
    '
    ' mapping:
    '   args[0] = device_type
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Shared Function IsCorrectDeviceType(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
        ' Any difference between DefaultValue and the current Value fails the check and shows an
        ' error message.
        If a_args(0).DefaultValue <> a_args(0).Value Then
            Dim myGUITranslator As New JALDETO.GUI.CJaldetoPrivateGUITranslator(a_env)
            myGUITranslator.AddDictionaryFile("PrFunc_ha45d001")
            myGUITranslator.RunTranslation(a_env.Language)
            a_env.ShowMessage(myGUITranslator.GetEntry("msg_InvalidDeviceType"), myGUITranslator.GetEntry("cap_InvalidDeviceType"), _
                                     MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            IsCorrectDeviceType = False
        Else
            IsCorrectDeviceType = True
        End If
    End Function

    Public Shared Function IsDeviceUnderLocalControl_2(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
        ' source from HART_DMC_DTM\LOC_DEV\Class_GDC4000Info.cpp
        Dim myGUITranslator As New JALDETO.GUI.CJaldetoPrivateGUITranslator(a_env)
        ''-- add the libraries
        myGUITranslator.AddDictionaryFile("PrFunc_ha45d001")
        ''''''''''''''''''
        '-- run the translation
        myGUITranslator.RunTranslation(a_env.Language)

        Dim current_action As TCurrentAction = a_env.CurrentAction
        If current_action = TCurrentAction.Write_Device Then
            ' Only the value 1 blocks the write. Any other value, and every action other than
            ' Write_Device, returns True.
            If (a_args(0).IntValue = 1) Then
                'TEXT_DevLocalErr$, TEXT_LocHRTCaption$
                a_env.ShowMessage(myGUITranslator.GetEntry("msg_DeviceUnderLocalControl"), myGUITranslator.GetEntry("cap_DeviceUnderLocalControl"), _
                    MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                IsDeviceUnderLocalControl_2 = False
            Else
                IsDeviceUnderLocalControl_2 = True
            End If
        Else
            IsDeviceUnderLocalControl_2 = True
        End If
    End Function


    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' ModulFunktion="IsDeviceParamAlreadyRead"
    '
    ' mapping:
    '   args[0] device_configure_read_done
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Shared Function IsDeviceParamAlreadyRead(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
        ' input of device identification is necessary before writing parameters
        ' quote from source file am/am_i_wr.cc
        ' Set device_configure_read_done desired value before Write Device is executed
        ' if not done, DTM asks user to send device_configure_supported parameter to device
        Dim myGUITranslator As New JALDETO.GUI.CJaldetoPrivateGUITranslator(a_env)
        ''-- add the libraries
        myGUITranslator.AddDictionaryFile("PrFunc_ha45d001")
        ''''''''''''''''''
        '-- run the translation
        myGUITranslator.RunTranslation(a_env.Language)

        Dim current_action As TCurrentAction = a_env.CurrentAction
        If current_action = TCurrentAction.Write_Device Then
            ' Only an empty value counts as not read, so any other text passes, not just
            ' "DATA_READ". The question defaults to Yes (Button1), and Yes lets the write go on.
            If (a_args(0).Value = "") Then
                'TEXT_DeviceConfigNotRead$, TEXT_LocHRTCaption$
                If (a_env.ShowMessage(myGUITranslator.GetEntry("msg_DeviceConfigNotRead"), myGUITranslator.GetEntry("cap_DeviceConfigNotRead"), _
                    MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes) Then
                    IsDeviceParamAlreadyRead = True
                Else
                    IsDeviceParamAlreadyRead = False
                End If
            Else
                IsDeviceParamAlreadyRead = True
            End If
        Else
            IsDeviceParamAlreadyRead = True
        End If
    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' ModulFunktion="SetDeviceParamAlreadyRead"
    '
    ' mapping:
    '   args[0] device_configure_read_done
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Shared Function SetDeviceParamAlreadyRead(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
        ' identification of device is necessary before writing parameters
        ' quote from source file am/am_i_wr.cc
        ' Set device_configure_read_done desired value before Write Device is executed
        ' if not done, DTM asks user to send device_configure_supported parameter to device
        a_args(0).Value = Convert.ToString("DATA_READ")
        ' IsDeviceParamAlreadyRead tests only for an empty value, so the marker text set above
        ' matters only in being non-empty.
        SetDeviceParamAlreadyRead = True
    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' ModulFunktion="SetIgnoreWriteProtectionModeFlag"
    '
    ' mapping:
    '   args[0] = ignore write protection mode
    '   args[1] = reset pressure value on technology change
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Shared Function SetIgnoreWriteProtectionModeFlag(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
        ' Copies args(1) into args(0) as text, without checking its value.
        a_args(0).Value = CStr(a_args(1).Value)
        SetIgnoreWriteProtectionModeFlag = True
    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' ModulFunktion="MessagePerformCompleteUpload"
    '
    ' mapping:
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Shared Function MessagePerformCompleteUpload(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean


        ' HART_Comm_DB is loaded so that RESP_NoCmdSpecErr resolves. The error text is compared
        ' with that entry translated into a_env.Language, so it matches only when both texts are
        ' equal in that language. The message only informs, and the result is always True.
        Dim myGUITranslator As New JALDETO.GUI.CJaldetoPrivateGUITranslator(a_env)
        '-- add the libraries
        myGUITranslator.AddDictionaryFile("PrFunc_ha45d001")
        '' add more external dictionaries
        myGUITranslator.AddDictionaryFile("HART_Comm_DB")
        '-- run the translation
        myGUITranslator.RunTranslation(a_env.Language)

        'IDS_HART_COMMON ResponseCodeText23 "23 - No command specific error"
        If a_args(0).ErrorMessage = myGUITranslator.GetEntry("RESP_NoCmdSpecErr") Then
            'TEXT_SynchronizeDev$, TEXT_Synchronize$
            a_env.ShowMessage(myGUITranslator.GetEntry("msg_PerformCompleteUploadAfterReset"), myGUITranslator.GetEntry("cap_PerformCompleteUploadAfterReset"), _
                MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
        End If

        MessagePerformCompleteUpload = True
    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' ModulFunktion="IsPipeParametersAccessible"
    '
    '   args[0] = application mode
    '   args[1] = tree item1 flag with pipe parameters access
    '   args[2] = tree item2 flag with pipe parameters access    
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Shared Function IsPipeParametersAccessible(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
        ' Any nonzero mode enables both items and only 0 disables them, unlike the basic_level
        ' test in IsConversionDataAccessible.
        If a_args(0).IntValue = 0 Then
            a_args(1).TreeItemFlags = a_args(1).TreeItemFlags And Not TTreeItemFlags.flag_enabled
            a_args(2).TreeItemFlags = a_args(2).TreeItemFlags And Not TTreeItemFlags.flag_enabled
        Else
            a_args(1).TreeItemFlags = a_args(1).TreeItemFlags Or TTreeItemFlags.flag_enabled
            a_args(2).TreeItemFlags = a_args(2).TreeItemFlags Or TTreeItemFlags.flag_enabled
        End If
        IsPipeParametersAccessible = True
    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' ModulFunktion="IsProductDielectricAccessible"
    '
    '   args[0] = Fixed/ Calculated configuration bit value
    '   args[1] = tree item  with product dielectric access  
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Shared Function IsProductDielectricAccessible(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
        ' Any nonzero configuration value enables the item, and only 0 disables it.
        If a_args(0).IntValue = 0 Then
            a_args(1).TreeItemFlags = a_args(1).TreeItemFlags And Not TTreeItemFlags.flag_enabled
        Else
            a_args(1).TreeItemFlags = a_args(1).TreeItemFlags Or TTreeItemFlags.flag_enabled
        End If
        IsProductDielectricAccessible = True
    End Function


    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' ModulFunktion="CheckAccessAccordingToWHG" 
    ' 1. sets most of parameters and variables to ReadOnly if WHG is detected 
    ' 2. sets the measured value trend parameters to 2 (2 for ReadOnly, 4 for WriteOnly)
    ' mapping: 
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Shared Function CheckAccessAccordingToWHG(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
        Dim myGUITranslator As JALDETO.GUI.CJaldetoPrivateGUITranslator
        ' Set True only when the WHG tag is found, whether connected or not.
        Dim Is_online As Boolean = False

        'If we are connected to the device
        If (Not (a_env.Communication Is Nothing)) Then
            'check if at least WHG tag is set in the device id (12th in third " and according to IsWHG modulefunction)
            If (a_args(0).Value.Length >= 12) Then
                ' Characters 10 to 12 (zero-based index 9, length 3) must read "WHG". The length
                ' check before it keeps Substring from throwing on shorter text. When connected,
                ' the tag comes from the device id in args(0). Offline, it comes from the model
                ' name in args(1).
                If (a_args(0).Value.Substring(9, 3) = "WHG") Then
                    Is_online = True
                End If
            End If
        Else
            'check if at least WHG tag is in model name
            If (a_args(1).Value.Length >= 12) Then
                If (a_args(1).Value.Substring(9, 3) = "WHG") Then
                    Is_online = True
                End If
            End If
        End If

        'Is_online is true in WHG device case
        If (Is_online = True) Then
            ' These items change as soon as WHG is detected, before the question below and
            ' whatever its answer.
            a_args(2).TreeItemFlags = a_args(2).TreeItemFlags And Not TTreeItemFlags.flag_enabled 'Product Configuration
            a_args(3).TreeItemFlags = a_args(3).TreeItemFlags And Not TTreeItemFlags.flag_enabled 'Conversion
            a_args(4).TreeItemFlags = a_args(4).TreeItemFlags And Not TTreeItemFlags.flag_enabled 'User alarm limit
            a_args(5).TreeItemFlags = a_args(5).TreeItemFlags Or TTreeItemFlags.flag_enabled 'Local Operator Interface
            ' The value 2 is ORed in, and this function never clears it, so the read-only mark
            ' stays on these items after the call.
            a_args(6).TreeItemFlags = a_args(6).TreeItemFlags Or CType(2, TTreeItemFlags) 'Configuration (ReadOnly)
			a_args(7).TreeItemFlags = a_args(7).TreeItemFlags Or CType(2, TTreeItemFlags) 'Diagnostic (ReadOnly)
			a_args(8).TreeItemFlags = a_args(8).TreeItemFlags Or CType(2, TTreeItemFlags) 'Service execution (ReadOnly)
			a_args(9).TreeItemFlags = a_args(9).TreeItemFlags Or CType(2, TTreeItemFlags) 'Local service options (ReadOnly)
            a_args(10).TreeItemFlags = a_args(10).TreeItemFlags And Not TTreeItemFlags.flag_enabled 'sensor type switch (Disabled)
            a_args(11).TreeItemFlags = a_args(11).TreeItemFlags And Not TTreeItemFlags.flag_enabled 'Monitor Diagnostic (Disabled)
            ' Only during Write_Device is the user asked. The default is No (Button2), and No
            ' returns False. Exit Function skips the final True.
            If (a_env.CurrentAction = TCurrentAction.Write_Device) Then
                myGUITranslator = New JALDETO.GUI.CJaldetoPrivateGUITranslator(a_env)
                myGUITranslator.AddDictionaryFile("PrFunc_ha45d001")
                '''''''''''''''''''
                myGUITranslator.RunTranslation(a_env.Language)
                'Ask to the customer if ok with WHG (the first that want to work online become write and others are in read only)
                If a_env.ShowMessage(myGUITranslator.GetEntry("msg_WhgDevice"), myGUITranslator.GetEntry("cap_WhgDevice"), _
                                 MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                    CheckAccessAccordingToWHG = True
                Else
                    CheckAccessAccordingToWHG = False
                End If
                Exit Function
            End If
        Else
            ' A non-WHG device only disables the local operator interface. The other items keep
            ' whatever flags they had, including marks set by an earlier WHG pass.
            a_args(5).TreeItemFlags = a_args(5).TreeItemFlags And Not TTreeItemFlags.flag_enabled
            'Write/Read access to the front panel (DTM Manager) is set by TreeStyle (it does not come from my dll but from the DTM Manager)(V1.30.017.aml)
            'Write access to the hardware is set with ReadOnWrites
            'Note that ReadOnly fields are always disabled in write protection cases
            'Write protection is during Device full compliance (whether DevVar full compliance option is checked or not)
            'it is removed when we are offline (disconnected)
        End If

        CheckAccessAccordingToWHG = True
    End Function


End Class

#End Region
'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
