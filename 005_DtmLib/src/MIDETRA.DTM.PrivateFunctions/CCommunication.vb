Namespace Global.MIDETRA.DTM.PrivateFunctions

    ''' <summary>Sends one item over the HART channel (a_WriteValue Nothing = read); returns {response code, device status}, Nothing when no answer came.</summary>
    Public Delegate Function HartItemTransfer(ByVal a_Item As String, ByVal a_WriteValue As String, ByRef a_Value As String) As Byte()

    ''' <summary>The answer to one communication item.</summary>
    Public Class CItemEventArgs
        Implements IReadItemEventArgs

        Private m_Item As String
        Private m_Value As String
        Private m_ResponseCode As Byte()

        ''' <summary>The dictionary keys (HART_Comm_DB) of the response texts, by response code.</summary>
        Private Shared ReadOnly s_ResponseKeys As New Dictionary(Of Byte, String) From {
            {0, "RESP_Success"}, {2, "RESP_InvalidSelection"}, {3, "RESP_ParamTooLarge"}, {4, "RESP_ParamTooSmall"},
            {5, "RESP_TooFewDataBytes"}, {6, "RESP_DevSpecCmdErr"}, {7, "RESP_WriteProtected"}, {8, "RESP_UpdateInProgress"},
            {10, "RESP_PortMustBeReset"}, {16, "RESP_AccessRestricted"}, {23, "RESP_NoCmdSpecErr"}, {31, "RESP_WrongPassword"},
            {32, "RESP_DeviceBusy"}, {64, "RESP_CmdNotImplemented"}}

        ''' <summary>The codes of a local error, which has no device status: no answer (taken as a broken connection), a write the DTM refused.</summary>
        Public Const RC_NO_ANSWER As Byte = 0
        Public Const RC_REFUSED As Byte = 1

        Public Sub New(ByVal a_Item As String, ByVal a_Value As String, ByVal a_ResponseCode As Byte())
            m_Item = a_Item
            m_Value = If(a_Value, "")
            m_ResponseCode = If(a_ResponseCode, New Byte() {RC_NO_ANSWER})
        End Sub

        Public ReadOnly Property Item() As String Implements ICommunicationItemEventArgs.Item
            Get
                Return m_Item
            End Get
        End Property

        Public ReadOnly Property ResponseCode() As Byte() Implements ICommunicationItemEventArgs.ResponseCode
            Get
                Return m_ResponseCode
            End Get
        End Property

        Public ReadOnly Property ResponseCodeClass() As TResponseCodeClass Implements ICommunicationItemEventArgs.ResponseCodeClass
            Get
                If m_ResponseCode.Length = 1 Then Return TResponseCodeClass.tiLocalError
                Select Case m_ResponseCode(0)
                    Case 0 : Return TResponseCodeClass.tiSuccess
                    ' a wrong password (31) answers the write, as the password panel expects, not an error
                    Case 8, 31 : Return TResponseCodeClass.tiWarning
                    Case Else : Return TResponseCodeClass.tiDeviceError
                End Select
            End Get
        End Property

        Public ReadOnly Property ResponseCodeText() As String Implements ICommunicationItemEventArgs.ResponseCodeText
            Get
                Dim translator As New JALDETO.GUI.CJaldetoPrivateGUITranslator()
                translator.AddDictionaryFile("HART_Comm_DB")
                If m_ResponseCode.Length = 1 Then Return translator.GetEntry(If(m_ResponseCode(0) = RC_REFUSED, "RESP_Refused", "RESP_NoAnswer"))
                Dim key As String = Nothing
                If s_ResponseKeys.TryGetValue(m_ResponseCode(0), key) Then Return translator.GetEntry(key)
                Return m_ResponseCode(0).ToString() & " - " & translator.GetEntry("RESP_DeviceError")
            End Get
        End Property

        Public ReadOnly Property Value() As String Implements IReadItemEventArgs.Value
            Get
                Return m_Value
            End Get
        End Property

        Public ReadOnly Property IntValue() As Integer Implements IReadItemEventArgs.IntValue
            Get
                Dim d As Double
                If Double.TryParse(m_Value, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d) Then Return CInt(Math.Truncate(d))
                Return 0
            End Get
        End Property

    End Class

    ''' <summary>
    ''' The DTM's communication over its HART channel. Each call sends its items at once and
    ''' raises one event per answered item later, on the UI thread; abortAllAsync drops the events
    ''' still pending.
    ''' </summary>
    Public Class CCommunication
        Implements ICommunication

#Region "Members"

        Public Delegate Function WriteCheck(ByVal a_Items() As String) As Boolean

        Private m_Transfer As HartItemTransfer
        Private m_WriteCheck As WriteCheck
        Private m_DeviceItems As Func(Of String())
        Private m_Marshal As New Control()
        Private m_InvokeControl As Control
        Private m_Generation As Integer
        ''' <summary>Answers come in turn from a timer, so the frame's input and paint are handled between them.</summary>
        Private m_Answers As New Queue(Of MethodInvoker)
        Private WithEvents m_AnswerTimer As New Timer() With {.Interval = 1}

        Public Event ReadAsyncEvent(ByVal a_args As IReadItemEventArgs) Implements ICommunication.ReadAsyncEvent
        Public Event WriteAsyncEvent(ByVal a_args As ICommunicationItemEventArgs) Implements ICommunication.WriteAsyncEvent
        Public Event ErrorAsyncEvent(ByVal a_args As ICommunicationItemEventArgs) Implements ICommunication.ErrorAsyncEvent

#End Region

        ''' <summary>Made on the UI thread. a_WriteCheck runs the DTM's write checks before every write; a_DeviceItems lists every item of a complete upload.</summary>
        Public Sub New(ByVal a_Transfer As HartItemTransfer, ByVal a_WriteCheck As WriteCheck, ByVal a_DeviceItems As Func(Of String()))
            m_Transfer = a_Transfer
            m_WriteCheck = a_WriteCheck
            m_DeviceItems = a_DeviceItems
            ' the handle lets the events reach the UI thread through BeginInvoke
            Dim handle As IntPtr = m_Marshal.Handle
        End Sub

#Region "ICommunication"

        Public Property invokeControl() As Control Implements ICommunication.invokeControl
            Get
                Return m_InvokeControl
            End Get
            Set(ByVal value As Control)
                m_InvokeControl = value
            End Set
        End Property

        Public Sub openConnection(Optional ByVal a_Validate As TValidateType = TValidateType.VALIDATE_TYPE_ONLY_ONE) Implements ICommunication.openConnection
        End Sub

        Public Sub closeConnection() Implements ICommunication.closeConnection
        End Sub

        Public Sub abortAllAsync() Implements ICommunication.abortAllAsync
            m_Generation += 1
        End Sub

        Public Sub readAsyncGroup(ByVal a_Items() As String) Implements ICommunication.readAsyncGroup
            For Each item As String In a_Items
                Dim value As String = Nothing
                Dim code As Byte() = m_Transfer(item, Nothing, value)
                Post(item, value, code, False)
            Next
        End Sub

        Public Sub readAsyncGroup(ByVal a_ReqItems() As String, ByVal a_ReqValues() As String, ByVal a_ResItems() As String) Implements ICommunication.readAsyncGroup
            Dim code As Byte() = Nothing
            For i As Integer = 0 To a_ReqItems.Length - 1
                code = m_Transfer(a_ReqItems(i), a_ReqValues(i), Nothing)
            Next
            For Each item As String In a_ResItems
                Dim value As String = Nothing
                If code IsNot Nothing AndAlso code.Length > 0 Then code = m_Transfer(item, Nothing, value)
                Post(item, value, code, False)
            Next
        End Sub

        Public Sub writeAsyncGroup(ByVal a_Items() As String, ByVal a_Values() As String) Implements ICommunication.writeAsyncGroup
            If Not m_WriteCheck(a_Items) Then
                ' refused by the DTM's write checks: nothing is sent
                For Each item As String In a_Items
                    Post(item, Nothing, New Byte() {CItemEventArgs.RC_REFUSED}, True)
                Next
                Return
            End If
            For i As Integer = 0 To a_Items.Length - 1
                Dim value As String = Nothing
                Dim code As Byte() = m_Transfer(a_Items(i), a_Values(i), value)
                Post(a_Items(i), a_Values(i), code, True)
            Next
        End Sub

        Public Sub readCompleteDeviceAsync(ByVal a_Callback As ReadCompleteDeviceCallback) Implements ICommunication.readCompleteDeviceAsync
            Dim items() As String = m_DeviceItems()
            For i As Integer = 0 To items.Length - 1
                Dim value As String = Nothing
                Dim code As Byte() = m_Transfer(items(i), Nothing, value)
                Post(items(i), value, code, False)
                Dim percent As Integer = CInt((i + 1) * 100 / items.Length)
                Dim errorText As String = If(code Is Nothing, New CItemEventArgs(items(i), Nothing, Nothing).ResponseCodeText, "")
                ' progress goes on after an abort, as the upload itself does
                Answer(m_Marshal, Sub() a_Callback(percent, errorText))
                If code Is Nothing Then Exit For
            Next
        End Sub

#End Region

#Region "Events"

        ''' <summary>Raises the item's event on the UI thread once the caller has returned, unless aborted by then; a write the device answered with an error comes as an error.</summary>
        Private Sub Post(ByVal a_Item As String, ByVal a_Value As String, ByVal a_Code As Byte(), ByVal a_Write As Boolean)
            Dim generation As Integer = m_Generation
            Dim args As New CItemEventArgs(a_Item, a_Value, a_Code)
            Dim target As Control = If(m_InvokeControl IsNot Nothing AndAlso m_InvokeControl.IsHandleCreated, m_InvokeControl, m_Marshal)
            Answer(target, Sub()
                                                     If generation <> m_Generation Then Return
                                                     If args.ResponseCodeClass = TResponseCodeClass.tiLocalError OrElse (a_Write AndAlso args.ResponseCodeClass = TResponseCodeClass.tiDeviceError) Then
                                                         RaiseEvent ErrorAsyncEvent(args)
                                                     ElseIf a_Write Then
                                                         RaiseEvent WriteAsyncEvent(args)
                                                     Else
                                                         RaiseEvent ReadAsyncEvent(args)
                                                     End If
                                                 End Sub)
        End Sub

        ''' <summary>Queues an answer on the UI thread; the timer raises the queued answers in their order.</summary>
        Private Sub Answer(ByVal a_Target As Control, ByVal a_Answer As MethodInvoker)
            a_Target.BeginInvoke(New MethodInvoker(Sub()
                                                       m_Answers.Enqueue(a_Answer)
                                                       m_AnswerTimer.Start()
                                                   End Sub))
        End Sub

        Private Sub AnswerTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_AnswerTimer.Tick
            m_AnswerTimer.Stop()
            While m_Answers.Count > 0
                Try
                    m_Answers.Dequeue()()
                Catch ex As Exception
                    Application.OnThreadException(ex)
                End Try
            End While
        End Sub

#End Region

    End Class

End Namespace
