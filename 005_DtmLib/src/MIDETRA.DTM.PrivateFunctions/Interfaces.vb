Namespace Global.MIDETRA.DTM.PrivateFunctions

    ''' <summary>One argument of a function call: a DTM parameter bound to the function.</summary>
    Public Interface IFunctionArgument
        ''' <summary>
        ''' In CFunctionArgument this text is the single datum that IntValue and DoubleValue read
        ''' and write, so setting any one of the three changes what the other two return.
        ''' </summary>
        Property Value() As String
        Property IntValue() As Integer
        Property DoubleValue() As Double
        Property TreeItemFlags() As TTreeItemFlags
        Property ParameterFlags() As TParameterFlags
        Property ErrorMessage() As String
        ''' <summary>
        ''' Read-only for functions. CFunctionArgument returns "" here while it is not connected.
        ''' </summary>
        ReadOnly Property CommunicationItem() As String
        ReadOnly Property DefaultValue() As String
        ReadOnly Property Unit() As String
        ReadOnly Property Name() As String
        ReadOnly Property Range() As String
        ReadOnly Property Comment() As String
    End Interface

    ''' <summary>What the DTM gives a function: paths, language, user, and the device communication (Nothing offline).</summary>
    Public Interface IAppEnvironment
        ReadOnly Property Communication() As ICommunication
        ReadOnly Property Language() As String
        ReadOnly Property AppPath() As String
        ReadOnly Property PrivateDialogEnabled() As Boolean
        ReadOnly Property CurrentAction() As TCurrentAction
        ReadOnly Property UserLevel() As Integer
        Function ShowMessage(ByVal a_Text As String, ByVal a_Caption As String, ByVal a_Buttons As MessageBoxButtons, ByVal a_Icon As MessageBoxIcon, ByVal a_DefaultButton As MessageBoxDefaultButton) As DialogResult
    End Interface

    Public Interface ICommunicationItemEventArgs
        ReadOnly Property Item() As String
        ''' <summary>HART response code (0) and device status (1); a local error (no answer, or refused by the DTM) has its code only.</summary>
        ReadOnly Property ResponseCode() As Byte()
        ReadOnly Property ResponseCodeText() As String
        ''' <summary>
        ''' CommError is another name for tiLocalError (value 3), so a communication error and a
        ''' local error compare equal.
        ''' </summary>
        ReadOnly Property ResponseCodeClass() As TResponseCodeClass
    End Interface

    Public Interface IReadItemEventArgs
        Inherits ICommunicationItemEventArgs
        ReadOnly Property Value() As String
        ReadOnly Property IntValue() As Integer
    End Interface

    Public Delegate Sub ReadCompleteDeviceCallback(ByVal a_ProgressPercent As Integer, ByVal a_ErrorMsg As String)

    ''' <summary>Asynchronous device communication: one event per answered item, on the UI thread.</summary>
    Public Interface ICommunication
        Event ReadAsyncEvent(ByVal a_args As IReadItemEventArgs)
        Event WriteAsyncEvent(ByVal a_args As ICommunicationItemEventArgs)
        Event ErrorAsyncEvent(ByVal a_args As ICommunicationItemEventArgs)
        Property invokeControl() As Control
        ''' <summary>
        ''' The optional validation type has one named member, so a call that omits it validates
        ''' with VALIDATE_TYPE_ONLY_ONE (0).
        ''' </summary>
        Sub openConnection(Optional ByVal a_Validate As TValidateType = TValidateType.VALIDATE_TYPE_ONLY_ONE)
        Sub closeConnection()
        Sub abortAllAsync()
        Sub readAsyncGroup(ByVal a_Items() As String)
        ''' <summary>
        ''' Unlike the overload above, this one takes the request items, the request values and the
        ''' response items as three separate arrays.
        ''' </summary>
        Sub readAsyncGroup(ByVal a_ReqItems() As String, ByVal a_ReqValues() As String, ByVal a_ResItems() As String)
        Sub writeAsyncGroup(ByVal a_Items() As String, ByVal a_Values() As String)
        Sub readCompleteDeviceAsync(ByVal a_Callback As ReadCompleteDeviceCallback)
    End Interface

    ''' <summary>
    ''' The sender and EventArgs form used by IExternGUIControl. IExternGUIControl2 declares its
    ''' update event with the argument array and the environment instead.
    ''' </summary>
    Public Delegate Sub UpdateDataEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    Public Delegate Sub OpenDTMFunctionNodeRequestedEventHandler(ByVal a_FunctionName As String)

    ''' <summary>A function's panel, shown by the DTM in its application area.</summary>
    Public Interface IExternGUIControl
        ReadOnly Property ExternControl() As Control
        Property Locked() As Boolean
        Event updateDataEvent As UpdateDataEventHandler
        Sub UpdateDataFromExternalControl(ByVal a_parameters() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        Sub UpdateDataToExternalControl(ByVal a_parameters() As IFunctionArgument, ByVal a_env As IAppEnvironment)
    End Interface

    ''' <summary>
    ''' Plays the same panel role as IExternGUIControl and has the same two update methods. It adds
    ''' language switching, read/write requests that carry a context and a parameter range, and a
    ''' request to open another function's node.
    ''' </summary>
    Public Interface IExternGUIControl2
        ReadOnly Property ExternControl() As Control
        Property Locked() As Boolean
        Event updateDataEvent(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        Event ReadWriteRequestedEvent(ByVal a_Context As Int32, ByVal a_functionName As String, ByVal a_setStart As Integer, ByVal a_setCount As Integer, ByVal a_parameterList() As String)
        Event OpenDTMFunctionNodeRequestedEvent As OpenDTMFunctionNodeRequestedEventHandler
        Sub SetLanguage(ByVal a_strLanguage As String)
        Sub UpdateDataFromExternalControl(ByVal a_parameters() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        Sub UpdateDataToExternalControl(ByVal a_parameters() As IFunctionArgument, ByVal a_env As IAppEnvironment)
    End Interface

    ''' <summary>
    ''' The flags combine with Or; for example, Locked Or Modified = 5. Invalid and PFLAGS_INVALID
    ''' are two names for bit 2, so either one sets and tests the same bit.
    ''' </summary>
    <Flags()> Public Enum TParameterFlags
        None = 0
        Locked = 1
        Invalid = 2
        PFLAGS_INVALID = 2
        Modified = 4
    End Enum

    ''' <summary>
    ''' Flags of a tree item: 2 = read-only, 4 = write-only; the write access mask holds the access
    ''' level needed to write (the values of TInstallTreeLevel).
    ''' </summary>
    <Flags()> Public Enum TTreeItemFlags
        None = 0
        TIF_ENABLED = 1
        ''' <summary>
        ''' Another name for TIF_ENABLED; both are bit 1.
        ''' </summary>
        flag_enabled = 1
        TIF_EDITABLE = 8
        TIF_FIRMWARE_DISABLED = &H10
        Param_flags_write_protected = &H20
        Param_flags_in_maintenance = &H200
        ''' <summary>
        ''' The mask covers bits &amp;H100 and &amp;H200, so flags And mask gives the write level.
        ''' For example, &amp;H221 And &amp;H300 = &amp;H200, which equals
        ''' Param_flags_in_maintenance and TInstallTreeLevel.maintenance_level.
        ''' </summary>
        Param_flags_write_access_mask = &H300
    End Enum

    ''' <summary>
    ''' Kept apart from TTreeItemFlags. Its values 2 and 4 are bits that no TTreeItemFlags member
    ''' uses.
    ''' </summary>
    <Flags()> Public Enum FTreeItemFlags
        [ReadOnly] = 2
        [WriteOnly] = 4
    End Enum

    Public Enum TInstallTreeLevel
        basic_level = 0
        ''' <summary>
        ''' Has the same value as TTreeItemFlags.Param_flags_in_maintenance, so a masked tree flag
        ''' converted to this type compares equal to it.
        ''' </summary>
        maintenance_level = &H200
        major_user_level = &HFFFF
    End Enum

    Public Enum TCurrentAction
        ''' <summary>
        ''' None is 0, so a TCurrentAction that was never set reads as None.
        ''' </summary>
        None
        Read_Device
        Write_Device
    End Enum

    Public Enum TResponseCodeClass
        tiSuccess
        tiWarning
        tiDeviceError
        tiLocalError
        CommError = tiLocalError
    End Enum

    Public Enum TValidateType
        VALIDATE_TYPE_ONLY_ONE
    End Enum

    ''' <summary>Imported by name only.</summary>
    Public NotInheritable Class FunctionArgumentTypeConstants
    End Class

    Public NotInheritable Class FunctionArgumentFlagContants
    End Class

    Public NotInheritable Class Serialize
    End Class

End Namespace
