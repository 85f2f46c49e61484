' Runs block transfers with a device port and converts received hex strings into typed data, shown
' in a user control with a progress bar and an info label. A caller first runs Init to bind the
' argument list, the communication object and the base index of the transfer items. It then starts
' one job through ReadPort128, WritePort129, ReadPort130 or ReadPort131, each of which fills
' m_JobDef and calls InitJob. The job then moves forward only inside the ReadAsyncEvent and
' ErrorAsyncEvent handlers, through the states OpenPort, an optional ResetPort, Transfer, an
' optional ClosePort, RaiseJobFinishEvent and finally NoAction. JobFinished reports the end of
' every job, and GetAD and GetES decode the hex string that ExtractedData returns.
Imports IKS.DTM.PrivateFunctions
Imports IKS.DTM.PrivateFunctions.FunctionArgumentTypeConstants
Imports IKS.DTM.PrivateFunctions.FunctionArgumentFlagContants
Imports JALDETO.GUI


''' <summary>
''' One instance runs at most one job at a time, because every send and every handler shares
''' m_JobDef, m_JobCtrl and the single-slot request arrays below.
''' </summary>
Friend Class CHartBlockTransfer
    Inherits Windows.Forms.UserControl
    Implements IExternGUIControl2


#Region " design code "

    ''' <summary>
    ''' Hex string conversion helper used by every send method and decoder in this class.
    ''' </summary>
    Private m_RC As New CRawConv
    ''' <summary>
    ''' Set each time the first command 112 of a job is sent, and exposed through ActionStartTime.
    ''' </summary>
    Private m_TimeStamp As DateTime

    ''' <summary>
    ''' Single-slot arrays, because readAsyncGroup takes arrays; NextTransfer compares m_Req_Item(0)
    ''' with Cmd112_Req1_Item to tell which request the current reply belongs to.
    ''' </summary>
    Private m_Req_Item(0) As String                   ' nesting command count = 1
    Private m_Req_Val(0) As String                    ' nesting command count = 1
    Private m_Res_Item(0) As String                   ' nesting command count = 1
    ''' <summary>
    ''' Filled by the ReadPort/WritePort method that starts the job, and read by the send methods
    ''' and NextTransfer until the job ends.
    ''' </summary>
    Private m_JobDef As T_TASK_DEFINITION
    ''' <summary>
    ''' Mutable progress of the running job; its State field drives both async event handlers.
    ''' </summary>
    Private m_JobCtrl As T_TASK_CONTROL
    ''' <summary>
    ''' Base index into m_FunArgs for the transfer items: command 111 request and response at +0 and
    ''' +1, read request items at +2 to +6 and read response items at +7 to +11.
    ''' </summary>
    Private m_BT_StartIdx As Integer

    ''' <summary>
    ''' Set by Init and cleared by Close; every job method indexes this array, so Init must run
    ''' before a job starts.
    ''' </summary>
    Private m_FunArgs() As IFunctionArgument = Nothing
    Private m_AppEnv As IAppEnvironment = Nothing
    ''' <summary>
    ''' Declared WithEvents, so assigning it in Init attaches ReadAsyncEvent and ErrorAsyncEvent,
    ''' and setting it to Nothing in Close detaches them.
    ''' </summary>
    Private WithEvents m_Comm As ICommunication
    ''' <summary>
    ''' Each send resets this counter and registers only its own response item, so both handlers
    ''' drop any reply that does not belong to the latest request.
    ''' </summary>
    Private m_TransactionCounter As New JALDETO.GUI.CTransactionCounter

    ''' <summary>
    ''' Passed with JobFinished; CancelJob sets it for aborted jobs, and the ClosePort and Transfer
    ''' branches of ReadAsyncEvent set it for jobs that close the port normally.
    ''' </summary>
    Friend Enum eJobFinishedReason
        Success
        OpenPortFailed
        BlockDataMissing
        BlockDataSmall
        TranfserError
        UserRequest
        ConnectionBroken
    End Enum

    ''' <summary>
    ''' GetES fills this header from the first 24 bytes of the hex string, where the byte offset of
    ''' each field is half the character offset used there.
    ''' </summary>
    Friend Structure T_EmptySpectrumHeader 'header declared as Structure only

        Dim TotalSize As Integer 'total message length, length of string is twice as high, number of bytes =  total message length
        Dim Source As Byte  'current selected sensor: 0x00 : not issued 0x01 : Tx – Output 0x02 : Rx – Output
        Dim Type As Byte  '0x00 : Absolute 0x01 : Compensated
        Dim Recording As Byte '0x00 : AmplitudeSpectrum 0x01 : PhaseSpectrum
        Dim Gain As Byte '0x00 : x1 0x01 : x2 0x02 : x5

        Dim SpectraOptions As Integer 'Bit 4…0 Sin Vol-Factor 0 - 1000
        'Bit 5 Norm_Factor 0 - 1000
        'Bit 6 PointsAveraged 0x00 : 4 NONE 0x01 : 4 ABSOLUTE 0x00 : 4 MIN
        'Bit 7 CutPerToleratedDeviation 10 - 20%
        'Bit 8…9 ClutterType 0x00 : No Clutter 0x01 : Uniform Clutter 0x02 : Burst Clutter
        ' BaseLine 0x00 : FFT
        'Bit 10 BaseLine 0x01 : Regression Line
        'Bit 11 BaseLine 0x02 : Regression Curve
        'Bit 12 LineFilter limited 5 - 10 x 0x00: Bandpass 0x01: Bandpass inverted

        Dim Range As Single '0.500  – 2.000 (50-200% of FULL_SCALE_OUTPUT) the size of the amplitude axis. ‘ 0.1m

        Dim DistanceMin As Single '± 2.0m Displayed Distance at second Cursor postion,   'f 999.9 means invalid
        Dim DistanceMax As Single '± 2.0m Displayed Distance at second Cursor postion,   'f 999.9 means invalid
        Dim PointsNum As Integer  ' Number of Points  512 pts
        Dim SpectrumSize As Integer  '1024 Size of the Spectrum = 512*2 bytes

    End Structure

    ''' <summary>
    ''' ES_Data gets SpectrumSize \ 2 entries, one 16-bit value per two bytes, so a Compensated
    ''' spectrum holds twice as many entries as PointsNum.
    ''' </summary>
    Friend Structure T_EmptySpectrum
        Dim Header As T_EmptySpectrumHeader
        Dim ES_Data() As Integer
    End Structure

    ''' <summary>
    ''' Result of the structure overload of GetES; only ES_Correct comes with a filled output
    ''' structure.
    ''' </summary>
    Friend Enum eESDataTest

        ES_Correct
        ES_NotExist
        ES_WrongPointsNum
        ES_WrongSpectrumSize
        ES_WrongDataSize
        ES_WrongLengthOfString
        ES_WrongSpectrumType
    End Enum

    ''' <summary>
    ''' The numeric values 0 to 4 are sent as the function byte of commands 111 and 112, so
    ''' reordering the members changes what the device receives.
    ''' </summary>
    Private Enum eFct
        TransferData
        OpenPort
        ResetPort
        ReadyToClose
        PortClosed
    End Enum
    ''' <summary>
    ''' Job state machine read by both async handlers; NoAction means idle and is the only state in
    ''' which IsInProgress is False.
    ''' </summary>
    Private Enum eStates
        NoAction
        OpenPort
        ResetPort
        Transfer
        ClosePort
        CompleteUpload
        RaiseJobFinishEvent
    End Enum
    ''' <summary>
    ''' Reset in part by InitJob at the start of each job; WaitPortHeader, PortHeader and
    ''' PortTotalSize only change in NextTransfer.
    ''' </summary>
    Private Structure T_TASK_CONTROL
        '------------------------------------------------------------------------------------------------------
        Dim CancelJobFlag As Boolean
        Dim TaskFailed As Boolean
        Dim FinishReason As eJobFinishedReason
        Dim State As eStates
        ''' <summary>
        ''' True between the first command 112 reply and the first data reply, which NextTransfer
        ''' treats as the port header.
        ''' </summary>
        Dim WaitPortHeader As Boolean
        Dim PortOpened As Boolean
        ''' <summary>
        ''' Taken from the first UInt16 of the port header and used only to rescale the progress
        ''' bar.
        ''' </summary>
        Dim PortTotalSize As Integer
        Dim BlockStartOffset As Integer
        Dim BlockSize As Integer
        ''' <summary>
        ''' Byte offset of the next chunk: incremented by TelDataLen per write, and by the reply's
        ''' data size per read.
        ''' </summary>
        Dim ActualDataOffset As Integer
        ''' <summary>
        ''' Hex characters, two per byte: for writes the data to send, for reads the received data
        ''' including the header chunk.
        ''' </summary>
        Dim DataString As String
        Dim PortHeader As String
    End Structure

    ''' <summary>
    ''' Job parameters set by one public port method; Cmd112_Req1_* serve the first command 112 and
    ''' Cmd112_ReqItem/Cmd112_ResItem serve every later one.
    ''' </summary>
    Private Structure T_TASK_DEFINITION
        '------------------------------------------------------------------------------------------------------
        Dim PortNo As Byte
        ''' <summary>
        ''' InitJob requires DataStartOffset + DataLength to stay at or below &amp;HFFFF, since
        ''' offsets go out as 16-bit values.
        ''' </summary>
        Dim DataStartOffset As Integer
        Dim DataLength As Integer
        ''' <summary>
        ''' Always TelDataLen + 9, sent in command 111 when the port is opened, reset or closed.
        ''' </summary>
        Dim SegLen As Byte
        ''' <summary>
        ''' Payload bytes per telegram; only 8, 16, 32, 64 and 128 are accepted, and port 131
        ''' accepts 8 to 64.
        ''' </summary>
        Dim TelDataLen As Byte
        Dim OutputData As String
        ''' <summary>
        ''' Set for port 130 jobs but not read by the shown methods; the source byte goes out
        ''' through Cmd112_Req1_ExtraVal.
        ''' </summary>
        Dim Port130_Src As Byte
        Dim Cmd112_Req1_Item As String
        Dim Cmd112_Req1_ExtraVal As String
        Dim Cmd112_Res1_Item As String
        ''' <summary>
        ''' For port 129 these equal the Req1/Res1 items, so every write reply goes through the
        ''' first branch of NextTransfer.
        ''' </summary>
        Dim Cmd112_ReqItem As String
        Dim Cmd112_ResItem As String

    End Structure

    ''' <summary>
    ''' Only builds the control; a job still needs a separate call to Init.
    ''' </summary>
    Public Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        MyBase.New()

        InitializeComponent()

        ' Must run before the progress bar styling, which reads m_ManufacturerInfo created here.
        MyInitialize(a_args, a_env)

        Me.BackColor = JALDETO.GUI.CStyleGuideColors.COLOR_BACK_APP_AREA
        With ProgBar
            .PB_BackColor = JALDETO.GUI.CStyleGuideColors.COLOR_BACK_APP_AREA
            .PB_ForeColor = m_ManufacturerInfo.IdentificationAreaBackColor
            .lblPercent.ForeColor = System.Drawing.Color.Black
            .Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        End With
    End Sub

    ''' <summary>
    ''' Fills the interface-side fields (m_AppEnvironment, translator, manufacturer info), not
    ''' m_AppEnv or m_FunArgs, which Init sets.
    ''' </summary>
    Private Sub MyInitialize(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        m_AppEnvironment = a_env
        m_Translator = New JALDETO.GUI.CJaldetoPrivateGUITranslator(a_env)
        m_ManufacturerInfo = New JALDETO.GUI.CManufacturerInfo(a_env)
    End Sub

#End Region

    '==================================================================================================================================
    '==================================================================================================================================
    '==================================================================================================================================
    '==================================================================================================================================
    'implementation
    '==================================================================================================================================
    '==================================================================================================================================
    '==================================================================================================================================
    '==================================================================================================================================

#Region " Transfer interface"


    ''' <summary>
    ''' Hex string of the last job: for reads it starts with the port header chunk and can be
    ''' decoded with GetAD or GetES; for writes it is the data that was sent.
    ''' </summary>
    Public ReadOnly Property ExtractedData() As String
        Get
            Return m_JobCtrl.DataString
        End Get
    End Property

    ''' <summary>
    ''' Becomes True when InitJob sets OpenPort and returns to False in CancelJob or after the
    ''' PortClosed reply.
    ''' </summary>
    Public ReadOnly Property IsInProgress As Boolean
        Get
            Return m_JobCtrl.State <> eStates.NoAction
        End Get
    End Property
    ''' <summary>
    ''' Time the first command 112 of the current or last job was sent; it keeps its default value
    ''' until one has been sent.
    ''' </summary>
    Public ReadOnly Property ActionStartTime() As DateTime
        Get
            Return m_TimeStamp
        End Get
    End Property

    Public ReadOnly Property IFA() As IFunctionArgument()
        Get
            Return m_FunArgs
        End Get
    End Property


    Public Property TransferText() As String
        Set(ByVal value As String)
            lblInfo.Text = value
        End Set
        Get
            Return lblInfo.Text
        End Get
    End Property



    ''' <summary>
    ''' A running job is cancelled first, so JobFinished is raised with UserRequest before the
    ''' connection closes.
    ''' </summary>
    Friend Function Close() As Boolean

        ' CancelJob aborts the pending async calls while m_Comm is still set.
        If m_JobCtrl.State <> eStates.NoAction Then
            CancelJob(eJobFinishedReason.UserRequest)
        End If
        If m_Comm Is Nothing Then
        Else
            m_Comm.closeConnection()
        End If
        ' After this, Init must be called again before any port method, since they all index
        ' m_FunArgs.
        m_FunArgs = Nothing
        m_AppEnv = Nothing
        m_Comm = Nothing
        Close = True

    End Function
#End Region

#Region "Initialization"

    ''' <summary>
    ''' Initialization of the Block transfer class
    ''' </summary>
    ''' <param name="a_args"></param>
    ''' <param name="a_env"></param>
    ''' <param name="a_StartIdx"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function Init(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment, ByVal a_StartIdx As Integer) As Boolean
        ' Any exception, including a Nothing a_env or a failed openConnection, gives False and
        ' leaves the fields set so far as they are.
        Try
            m_FunArgs = a_args
            m_AppEnv = a_env
            ' Assigning the WithEvents field attaches this control's handlers to the communication
            ' events.
            m_Comm = a_env.Communication
            m_BT_StartIdx = a_StartIdx
            ' Each send method opens the connection again before it sends.
            m_Comm.openConnection()
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

#End Region

#Region "Block transfer command execution"


    '##############################################################################################################################
    ' Commands executed by external Transfer component
    '##############################################################################################################################
    Public Function ReadPort128(ByVal a_PrmStartIdx As Integer _
                                , ByVal a_DataStartAddr As Integer _
                                , ByVal a_DataLen As Integer _
                                , ByVal a_SrcES As Byte _
                                , ByVal a_TypeES As Byte _
                                , ByVal a_TelDataLen As Byte) As Boolean

        ' Telegram items and segment length go into m_JobDef; the job only starts when InitJob
        ' accepts the range and sends command 111.
        m_JobDef.PortNo = 128
        m_JobDef.TelDataLen = a_TelDataLen
        ' Segment length is payload plus 9, e.g. 32 payload bytes give SegLen 41.
        m_JobDef.SegLen = a_TelDataLen + 9
        m_JobDef.DataStartOffset = a_DataStartAddr
        m_JobDef.DataLength = a_DataLen

        'Port 128, Active empty spectrum, suitable for RawData variables
        m_JobDef.Cmd112_Req1_Item = m_FunArgs(a_PrmStartIdx + 0).CommunicationItem
        ' The first command 112 carries the source and type bytes as its extra data.
        m_JobDef.Cmd112_Req1_ExtraVal = m_RC.ToHex(a_SrcES) & m_RC.ToHex(a_TypeES)

        Dim idxItemReq2 As Integer
        Dim idxItemRes1 As Integer
        Dim idxItemRes2 As Integer

        ' Each doubling of the telegram length moves all three item indexes up by one: 8 bytes
        ' uses base+2, parameter+1 and base+7, while 128 bytes uses base+6, parameter+5 and
        ' base+11.
        Select Case a_TelDataLen
            Case 8
                idxItemReq2 = 2
                idxItemRes1 = 1
                idxItemRes2 = 7
            Case 16
                idxItemReq2 = 3
                idxItemRes1 = 2
                idxItemRes2 = 8
            Case 32
                idxItemReq2 = 4
                idxItemRes1 = 3
                idxItemRes2 = 9
            Case 64
                idxItemReq2 = 5
                idxItemRes1 = 4
                idxItemRes2 = 10
            Case 128
                idxItemReq2 = 6
                idxItemRes1 = 5
                idxItemRes2 = 11
            Case Else
                Return False
        End Select

        ' Later read requests and responses come from the shared transfer items at m_BT_StartIdx,
        ' while the first response item comes from the caller's own parameter block.
        m_JobDef.Cmd112_ReqItem = m_FunArgs(m_BT_StartIdx + idxItemReq2).CommunicationItem

        m_JobDef.Cmd112_Res1_Item = m_FunArgs(a_PrmStartIdx + idxItemRes1).CommunicationItem
        m_JobDef.Cmd112_ResItem = m_FunArgs(m_BT_StartIdx + idxItemRes2).CommunicationItem
        Return InitJob()

    End Function

    ''' <summary>
    ''' Reads 1280 bytes from offset 0, so completion needs 2560 hex characters in DataString.
    ''' </summary>
    Public Function ReadPort128(ByVal a_PrmStartIdx As Integer _
                               , ByVal a_SrcES As Byte _
                               , ByVal a_TypeES As Byte _
                               , ByVal a_TelDataLen As Byte) As Boolean

        ' InitJob accepts this range because 0 + 1280 stays under &HFFFF.
        Return ReadPort128(a_PrmStartIdx _
                        , 0 _
                        , 1280 _
                        , a_SrcES _
                        , a_TypeES _
                        , a_TelDataLen)


    End Function

    ''' <summary>
    ''' a_src is a hex string, so DataLength is half its length: 80 characters are a 40-byte job.
    ''' </summary>
    Public Function WritePort129(ByVal a_PrmStartIdx As Integer _
                                                    , ByVal a_src As String _
                                                    , ByVal a_TelDataLen As Byte) As Boolean

        m_JobDef.PortNo = 129
        m_JobDef.TelDataLen = a_TelDataLen
        m_JobDef.SegLen = a_TelDataLen + 9
        m_JobDef.DataStartOffset = 0
        ' An odd-length a_src loses its last character in the byte count.
        m_JobDef.DataLength = a_src.Length \ 2
        m_JobDef.OutputData = a_src
        ' Request items sit at parameter +6 to +10 and response items at +11 to +15; the shared
        ' transfer items at m_BT_StartIdx are not used by writes.
        Select Case a_TelDataLen
            Case 8
                m_JobDef.Cmd112_Req1_Item = m_FunArgs(a_PrmStartIdx + 6).CommunicationItem
                m_JobDef.Cmd112_Res1_Item = m_FunArgs(a_PrmStartIdx + 11).CommunicationItem
            Case 16
                m_JobDef.Cmd112_Req1_Item = m_FunArgs(a_PrmStartIdx + 7).CommunicationItem
                m_JobDef.Cmd112_Res1_Item = m_FunArgs(a_PrmStartIdx + 12).CommunicationItem
            Case 32
                m_JobDef.Cmd112_Req1_Item = m_FunArgs(a_PrmStartIdx + 8).CommunicationItem
                m_JobDef.Cmd112_Res1_Item = m_FunArgs(a_PrmStartIdx + 13).CommunicationItem
            Case 64
                m_JobDef.Cmd112_Req1_Item = m_FunArgs(a_PrmStartIdx + 9).CommunicationItem
                m_JobDef.Cmd112_Res1_Item = m_FunArgs(a_PrmStartIdx + 14).CommunicationItem
            Case 128
                m_JobDef.Cmd112_Req1_Item = m_FunArgs(a_PrmStartIdx + 10).CommunicationItem
                m_JobDef.Cmd112_Res1_Item = m_FunArgs(a_PrmStartIdx + 15).CommunicationItem
            Case Else
                Return False
        End Select
        ' The first telegram carries the first TelDataLen bytes, so a_src must hold at least
        ' TelDataLen * 2 characters, otherwise Substring throws ArgumentOutOfRangeException.
        m_JobDef.Cmd112_Req1_ExtraVal = a_src.Substring(0, (a_TelDataLen * 2))
        ' Using the same items for every later command makes each write reply match
        ' Cmd112_Req1_Item in NextTransfer.
        m_JobDef.Cmd112_ReqItem = m_JobDef.Cmd112_Req1_Item
        m_JobDef.Cmd112_ResItem = m_JobDef.Cmd112_Res1_Item
        Return InitJob()

    End Function

    ''' <summary>
    ''' Same item selection as ReadPort128, but the first command 112 carries the source, two line
    ''' counts and a 16-bit amplitude.
    ''' </summary>
    Public Function ReadPort130(ByVal a_PrmStartIdx As Integer _
                                                    , ByVal a_DataSrc As Byte _
                                                    , ByVal a_DataStartAddr As Integer _
                                                    , ByVal a_DataLen As Integer _
                                                    , ByVal a_MaxLines As Byte _
                                                    , ByVal a_TransLines As Byte _
                                                    , ByVal a_MaxAmpl As Int32 _
                                                    , ByVal a_TelDataLen As Byte) As Boolean

        ' SendCommand_112_1 waits 4000 ms before sending for this port number.
        m_JobDef.PortNo = 130
        m_JobDef.TelDataLen = a_TelDataLen
        m_JobDef.SegLen = a_TelDataLen + 9
        m_JobDef.DataStartOffset = a_DataStartAddr
        m_JobDef.DataLength = a_DataLen

        'Port 130, Send Actual RawData Variables (Temp or Spec), suitable for RawData variables
        m_JobDef.Port130_Src = a_DataSrc
        m_JobDef.Cmd112_Req1_Item = m_FunArgs(a_PrmStartIdx + 0).CommunicationItem
        ' a_MaxAmpl passes through IntToUInt16 before it is turned into hex, so it must fit the
        ' 16-bit range that helper accepts.
        m_JobDef.Cmd112_Req1_ExtraVal = m_RC.ToHex(a_DataSrc) & m_RC.ToHex(a_MaxLines) & m_RC.ToHex(a_TransLines) & m_RC.ToHex(m_RC.IntToUInt16(a_MaxAmpl), 1)

        Dim idxItemReq2 As Integer
        Dim idxItemRes1 As Integer
        Dim idxItemRes2 As Integer

        ' Same index table as ReadPort128, so both ports share the transfer items at
        ' m_BT_StartIdx.
        Select Case a_TelDataLen
            Case 8
                idxItemReq2 = 2
                idxItemRes1 = 1
                idxItemRes2 = 7
            Case 16
                idxItemReq2 = 3
                idxItemRes1 = 2
                idxItemRes2 = 8
            Case 32
                idxItemReq2 = 4
                idxItemRes1 = 3
                idxItemRes2 = 9
            Case 64
                idxItemReq2 = 5
                idxItemRes1 = 4
                idxItemRes2 = 10
            Case 128
                idxItemReq2 = 6
                idxItemRes1 = 5
                idxItemRes2 = 11
            Case Else
                Return False
        End Select

        m_JobDef.Cmd112_ReqItem = m_FunArgs(m_BT_StartIdx + idxItemReq2).CommunicationItem

        m_JobDef.Cmd112_Res1_Item = m_FunArgs(a_PrmStartIdx + idxItemRes1).CommunicationItem
        m_JobDef.Cmd112_ResItem = m_FunArgs(m_BT_StartIdx + idxItemRes2).CommunicationItem
        Return InitJob()

    End Function

    ''' <summary>
    ''' Like ReadPort128, but the only extra data is one byte, and a 128-byte telegram gives False
    ''' here.
    ''' </summary>
    Public Function ReadPort131(ByVal a_PrmStartIdx As Integer _
                                                    , ByVal a_DataStartAddr As Integer _
                                                    , ByVal a_DataLen As Integer _
                                                    , ByVal a_MaxNum As Byte _
                                                    , ByVal a_TelDataLen As Byte) As Boolean

        m_JobDef.PortNo = 131
        m_JobDef.TelDataLen = a_TelDataLen
        m_JobDef.SegLen = a_TelDataLen + 9
        m_JobDef.DataStartOffset = a_DataStartAddr
        m_JobDef.DataLength = a_DataLen

        m_JobDef.Cmd112_Req1_Item = m_FunArgs(a_PrmStartIdx + 0).CommunicationItem
        ' A single byte of extra data makes the length byte of the first command 112 equal to 1.
        m_JobDef.Cmd112_Req1_ExtraVal = m_RC.ToHex(a_MaxNum)

        Dim idxItemReq2 As Integer
        Dim idxItemRes1 As Integer
        Dim idxItemRes2 As Integer

        ' A telegram length of 128 falls to Case Else and returns False before any item is
        ' selected.
        Select Case a_TelDataLen
            Case 8
                idxItemReq2 = 2
                idxItemRes1 = 1
                idxItemRes2 = 7
            Case 16
                idxItemReq2 = 3
                idxItemRes1 = 2
                idxItemRes2 = 8
            Case 32
                idxItemReq2 = 4
                idxItemRes1 = 3
                idxItemRes2 = 9
            Case 64
                idxItemReq2 = 5
                idxItemRes1 = 4
                idxItemRes2 = 10
            Case Else
                Return False
        End Select

        m_JobDef.Cmd112_ReqItem = m_FunArgs(m_BT_StartIdx + idxItemReq2).CommunicationItem

        m_JobDef.Cmd112_Res1_Item = m_FunArgs(a_PrmStartIdx + idxItemRes1).CommunicationItem
        m_JobDef.Cmd112_ResItem = m_FunArgs(m_BT_StartIdx + idxItemRes2).CommunicationItem
        Return InitJob()

    End Function

    '##############################################################################################################################
    ' Support functions for extracting data from P.130 Active Data
    '##############################################################################################################################

    Public Function GetAD(ByRef a_ArrB() As Byte, ByVal a_Src As String) As Boolean

        ' a_ArrB is reallocated only after both checks pass, so on False it may still hold the
        ' caller's array or a partly filled one.
        If a_Src Is Nothing Then
            Return False
        End If
        ' The fixed swaps below reach byte 225, so at least 226 bytes (452 hex characters) are
        ' needed.
        If a_Src.Length < 226 * 2 Then
            Return False
        End If

        ' A trailing odd character is ignored by the integer division.
        Dim tmpLen As Integer = a_Src.Length \ 2
        ' Alloccation of members
        ReDim a_ArrB(tmpLen - 1)
        Dim l_AdLn As Integer

        ' Conversion of string into array of byte
        For l_AdLn = 0 To tmpLen - 1
            If Not m_RC.FromHex(a_ArrB(l_AdLn), a_Src, l_AdLn * 2) Then
                Return False
            End If
        Next

        ' Conversion of BY_ARRAY bytes to Intel standard
        For l_AdLn = 0 To 5 'bytes 0-11
            ' Each Array.Reverse turns one big-endian field into little-endian, using 2- or 4-byte
            ' widths that follow a fixed field layout; bytes 30 and 31 are never swapped.
            Array.Reverse(a_ArrB, 2 * l_AdLn, 2)
        Next l_AdLn
        ' Bytes 12 to 15 form one 4-byte field.
        Array.Reverse(a_ArrB, 12, 4)
        For l_AdLn = 0 To 6 'bytes 16-29
            Array.Reverse(a_ArrB, 16 + 2 * l_AdLn, 2)
        Next l_AdLn
        For l_AdLn = 0 To 27 'bytes 32-87
            Array.Reverse(a_ArrB, 32 + 2 * l_AdLn, 2)
        Next l_AdLn
        For l_AdLn = 0 To 18 'bytes 88-163
            Array.Reverse(a_ArrB, 88 + 4 * l_AdLn, 4)
        Next l_AdLn
        For l_AdLn = 0 To 9 'bytes 164-183
            Array.Reverse(a_ArrB, 164 + 2 * l_AdLn, 2)
        Next l_AdLn
        For l_AdLn = 0 To 2 'bytes 184-195
            Array.Reverse(a_ArrB, 184 + 4 * l_AdLn, 4)
        Next l_AdLn
        Array.Reverse(a_ArrB, 196, 2)
        Array.Reverse(a_ArrB, 198, 4)
        For l_AdLn = 0 To 3 'bytes 202-209
            Array.Reverse(a_ArrB, 202 + 2 * l_AdLn, 2)
        Next l_AdLn
        For l_AdLn = 0 To 3 'bytes 210-225
            Array.Reverse(a_ArrB, 210 + 4 * l_AdLn, 4)
        Next

        ' Conversion of spectrum offset to Intel standard (a_SOp)
        Dim SpOp As String = Nothing
        ' BitConverter reads in the machine's byte order; on a little-endian machine it gives the
        ' value of the field at bytes 2 and 3 that was swapped above.
        SpOp = System.BitConverter.ToUInt16(a_ArrB, 2).ToString
        Dim a_SOp As Integer = Int32.Parse(SpOp)
        ' 65535 marks a missing offset, so no swap is done.
        If a_SOp <> 65535 Then
            ' Four 2-byte words at the offset are swapped only if they fit in the array; e.g. with
            ' offset 300 and 400 bytes, bytes 300 to 307 are swapped.
            If tmpLen > a_SOp + 8 Then
                For l_AdLn = 0 To 3 'bytes at a_SOp
                    Array.Reverse(a_ArrB, (a_SOp + (2 * l_AdLn)), 2)
                Next l_AdLn
            End If
        End If
        ' Return succes
        Return True

    End Function

    ''' <summary>
    ''' Drops the first 4 bytes and returns the rest as raw bytes, with no header checks and no byte
    ''' swapping.
    ''' </summary>
    Public Function GetES(ByRef a_ArrB() As Byte, ByVal a_Src As String) As Boolean

        If a_Src Is Nothing Then
            Return False
        End If
        ' 24 bytes are required even though only the first 4 are skipped; e.g. 60 characters give
        ' 30 bytes, of which 26 are returned.
        If a_Src.Length < (0 + 24) * 2 Then
            Return False
        End If

        Dim tmpLen As Integer = (a_Src.Length \ 2) - 4
        ' Alloccation of members
        ReDim a_ArrB(tmpLen - 1)
        Dim i As Integer

        ' Conversion of string into array of byte
        For i = 0 To tmpLen - 1
            ' Byte i of the output is read from character (i + 4) * 2, which skips 8 characters.
            If Not m_RC.FromHex(a_ArrB(i), a_Src, (i + 4) * 2) Then
                Return False
            End If
        Next
        Return True

    End Function

    ''' <summary>
    ''' Checks the header against the data in a fixed order and fills a_ES_Out only when every check
    ''' passes; a_Src must not be Nothing, since its Length is read first.
    ''' </summary>
    Public Function GetES(ByRef a_ES_Out As T_EmptySpectrum, ByVal a_Src As String) As eESDataTest

        Dim tmpES As T_EmptySpectrum
        ' The 24-byte header must be present before any field is read.
        If a_Src.Length < (0 + 24) * 2 Then
            Return eESDataTest.ES_WrongLengthOfString
        End If

        'header tests ----------------------------------------------------------------------------------
        tmpES.Header.TotalSize = m_RC.GetIntegerFromUint16(a_Src, 0)      'total message length,   EmptySpectrum change

        ' Character offsets are twice the byte offsets: Type is byte 3, PointsNum bytes 20-21,
        ' SpectrumSize bytes 22-23.
        m_RC.FromHex(tmpES.Header.Type, a_Src, 6)
        tmpES.Header.PointsNum = m_RC.GetIntegerFromUint16(a_Src, 40)
        tmpES.Header.SpectrumSize = m_RC.GetIntegerFromUint16(a_Src, 44)

        ' The total size must be the spectrum size plus the 24-byte header, e.g. 1024 + 24 = 1048.
        If tmpES.Header.TotalSize <> tmpES.Header.SpectrumSize + 24 Then
            Return eESDataTest.ES_WrongLengthOfString
        End If
        ' 
        If ((tmpES.Header.PointsNum <> 0) And _
            (tmpES.Header.PointsNum <> 64) And _
            (tmpES.Header.PointsNum <> 128) And _
            (tmpES.Header.PointsNum <> 256) And _
            (tmpES.Header.PointsNum <> 512) And _
            (tmpES.Header.PointsNum <> 1024)) Then
            ' Zero points passes this test, so an empty spectrum (0 points, size 0, total 24)
            ' reaches ES_NotExist below instead of failing here.
            Return eESDataTest.ES_WrongPointsNum
        End If

        ' Absolute samples take 2 bytes per point and Compensated 4, e.g. 256 compensated points
        ' need SpectrumSize 1024.
        Dim tmp As Integer
        Select Case tmpES.Header.Type
            Case ES_Command.eSpecType.Absolute
                tmp = tmpES.Header.PointsNum * 2
            Case ES_Command.eSpecType.Compensated
                tmp = tmpES.Header.PointsNum * 4
            Case Else
                Return eESDataTest.ES_WrongSpectrumType
        End Select
        If tmp <> tmpES.Header.SpectrumSize Then
            Return eESDataTest.ES_WrongSpectrumSize
        End If

        'data tests -------------------------------------------------------------------------------------------
        tmp = (a_Src.Length \ 2) - 24
        ' The string must hold at least SpectrumSize bytes after the header; extra characters are
        ' allowed.
        If tmp < tmpES.Header.SpectrumSize Then
            Return eESDataTest.ES_WrongDataSize
        End If
        ' Checked after the size tests, so a header with 0 points only counts as missing if it is
        ' also self-consistent.
        If tmpES.Header.PointsNum = 0 Then
            Return eESDataTest.ES_NotExist
        End If

        'get another information -------------------------------------------------------------------------------
        m_RC.FromHex(tmpES.Header.Source, a_Src, 4)
        ' The remaining header fields are only read once the spectrum is known to exist.
        m_RC.FromHex(tmpES.Header.Recording, a_Src, 8)
        m_RC.FromHex(tmpES.Header.Gain, a_Src, 10)
        tmpES.Header.SpectraOptions = m_RC.GetIntegerFromUint16(a_Src, 12)
        ' The 16-bit value is converted to Single without scaling.
        tmpES.Header.Range = m_RC.GetIntegerFromUint16(a_Src, 16)
        ' DistanceMin and DistanceMax are read at bytes 12 and 16 through the overload with the
        ' extra 0 argument, which GetAD also does not use.
        m_RC.FromHex(tmpES.Header.DistanceMin, a_Src, 24, 0)
        m_RC.FromHex(tmpES.Header.DistanceMax, a_Src, 32, 0)

        ' One entry per two bytes: 512 absolute points with SpectrumSize 1024 give 512 entries,
        ' and 128 compensated points with SpectrumSize 512 give 256 entries.
        ReDim tmpES.ES_Data(tmpES.Header.SpectrumSize \ 2 - 1)
        For tmp = 0 To tmpES.ES_Data.Length - 1
            Select Case tmpES.Header.Type
                Case ES_Command.eSpecType.Absolute
                    ' Entry n starts at character 48 + 4n, i.e. byte 24 + 2n, read as unsigned for
                    ' Absolute and as signed for Compensated.
                    tmpES.ES_Data(tmp) = m_RC.GetIntegerFromUint16(a_Src, 48 + tmp * 4)
                Case ES_Command.eSpecType.Compensated
                    tmpES.ES_Data(tmp) = m_RC.GetIntegerFromInt16(a_Src, 48 + tmp * 4)
            End Select

        Next

        ' The output is written only here, so a failed check leaves the caller's structure as it
        ' was.
        a_ES_Out = tmpES
        Return eESDataTest.ES_Correct
    End Function

#End Region


#Region "Command execution with strict sequencing"

    ''' <summary>
    ''' Command 111 opens, resets or closes the port, depending on a_Fct; its reply arrives through
    ''' ReadAsyncEvent or ErrorAsyncEvent.
    ''' </summary>
    Private Sub SendCommand_111(ByVal a_PortNum As Byte, ByVal a_Fct As eFct, ByVal a_SegLen As Byte, ByVal a_StartCnt As Int16)

        Try
            ' If a cancel was requested, nothing is sent; the handlers check the same flag first
            ' and end the job through CancelJob.
            If m_JobCtrl.CancelJobFlag = True Then
                Exit Sub
            End If
            ' Command 111 always uses the first two transfer items, whatever port the job targets.
            m_Req_Item(0) = m_FunArgs(m_BT_StartIdx + 0).CommunicationItem
            m_Res_Item(0) = m_FunArgs(m_BT_StartIdx + 1).CommunicationItem
            With m_RC
                ' Request layout: port, function byte, segment length and the 16-bit start count.
                m_Req_Val(0) = .ToHex(a_PortNum) & .ToHex(CType(a_Fct, Byte)) & .ToHex(a_SegLen) & .ToHex(a_StartCnt, 0)
            End With

            m_Comm.openConnection()
            ' Resetting before registering means a late reply to an earlier request no longer
            ' matches and is ignored by the handlers.
            m_TransactionCounter.Reset()
            m_TransactionCounter.Add(m_Res_Item(0), CTransactionCounter.eTransactionType.LastCommand)
            ' The call only queues the request; the state set by the caller before this call
            ' decides how the reply is handled.
            m_Comm.readAsyncGroup(m_Req_Item, m_Req_Val, m_Res_Item)
        Catch ex As Exception
            ' Any exception shows a message and ends the job with TranfserError through CancelJob,
            ' which raises JobFinished.
            m_AppEnv.ShowMessage("Error execution of Cmd 111 " & vbCrLf & ex.Message, "HART Block Transfer", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            CancelJob(eJobFinishedReason.TranfserError)
        End Try

    End Sub

    ''' <summary>
    ''' Sends the first command 112 of a job with the port-specific extra data; its reply leads to
    ''' NextTransfer's first branch.
    ''' </summary>
    Private Sub SendCommand_112_1()
        Try
            If m_JobCtrl.CancelJobFlag = True Then
                Exit Sub
            End If
            m_Req_Item(0) = m_JobDef.Cmd112_Req1_Item
            m_Res_Item(0) = m_JobDef.Cmd112_Res1_Item
            With m_RC
                ' The third byte is the extra data length in bytes (hex characters halved, e.g. 10
                ' characters give 5), followed by two zero 16-bit fields and the extra data.
                m_Req_Val(0) = .ToHex(m_JobDef.PortNo) & .ToHex(CType(0, Byte)) & .ToHex(CType(m_JobDef.Cmd112_Req1_ExtraVal.Length \ 2, Byte)) & .ToHex(CType(0, Int16), 1) & .ToHex(CType(0, Int16), 1) & m_JobDef.Cmd112_Req1_ExtraVal
            End With
            ' Thread.Sleep blocks the calling thread for 4 seconds before a port 130 request.
            If m_JobDef.PortNo = 130 Then
                System.Threading.Thread.Sleep(4000)
            End If
            m_Comm.openConnection()
            m_TransactionCounter.Reset()
            m_TransactionCounter.Add(m_Res_Item(0), CTransactionCounter.eTransactionType.LastCommand)
            m_Comm.readAsyncGroup(m_Req_Item, m_Req_Val, m_Res_Item)
            ' Set only after the send was queued, so a failed send leaves the previous time.
            m_TimeStamp = Now
        Catch ex As Exception
            m_AppEnv.ShowMessage("Error execution of Cmd 112_1 " & vbCrLf & ex.Message, "HART Block Transfer", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            CancelJob(eJobFinishedReason.TranfserError)
        End Try

    End Sub

    ''' <summary>
    ''' Requests one chunk from the port at a_Offset, or with ReadyToClose asks the port to finish;
    ''' the length byte is 0 because no data goes out.
    ''' </summary>
    Private Sub SendCommand_112_Read(ByVal a_fct As eFct, ByVal a_Offset As Integer)

        Try
            If m_JobCtrl.CancelJobFlag = True Then
                Exit Sub
            End If
            m_Req_Item(0) = m_JobDef.Cmd112_ReqItem
            m_Res_Item(0) = m_JobDef.Cmd112_ResItem
            With m_RC
                ' The offset goes through IntToUInt16, which InitJob's &HFFFF range check keeps in
                ' range.
                m_Req_Val(0) = .ToHex(m_JobDef.PortNo) & .ToHex(CType(a_fct, Byte)) & .ToHex(CType(0, Byte)) & .ToHex(CType(0, Int16), 1) & .ToHex(.IntToUInt16(a_Offset), 1)
            End With
            m_Comm.openConnection()
            m_TransactionCounter.Reset()
            m_TransactionCounter.Add(m_Res_Item(0), CTransactionCounter.eTransactionType.LastCommand)
            m_Comm.readAsyncGroup(m_Req_Item, m_Req_Val, m_Res_Item)
        Catch ex As Exception
            m_AppEnv.ShowMessage("Error execution of Cmd 112 " & vbCrLf & ex.Message, "HART Block Transfer", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            CancelJob(eJobFinishedReason.TranfserError)
        End Try

    End Sub

    ''' <summary>
    ''' Execution of command 112 block the update of final value into null span
    ''' </summary>
    ''' <param name="a_fct"></param>
    ''' <param name="a_Offset">data offset of hex characters e.g. value <16,...> means 16 bytes and 32 hex chars at the begining of 
    ''' a_HexExtraData</param>
    ''' <param name="a_HexExtraData"></param>
    ''' <remarks></remarks>
    Private Sub SendCommand_112_Write(ByVal a_fct As eFct, ByVal a_Offset As Integer, ByVal a_HexExtraData As String)

        Try
            Dim l_ExtraData As String
            If m_JobCtrl.CancelJobFlag = True Then
                Exit Sub
            End If
            m_Req_Item(0) = m_JobDef.Cmd112_ReqItem
            m_Res_Item(0) = m_JobDef.Cmd112_ResItem

            ' If fewer than TelDataLen bytes remain after a_Offset, the offset is moved back so
            ' the last telegram is still full and overlaps earlier data: with 40 bytes and
            ' TelDataLen 16, offset 32 becomes (80 - 32) \ 2 = 24.
            If a_HexExtraData.Length - (2 * a_Offset) < m_JobDef.TelDataLen * 2 Then
                a_Offset = ((a_HexExtraData.Length - (m_JobDef.TelDataLen * 2)) \ 2)
            End If

            ' a_HexExtraData must hold at least TelDataLen bytes, or Substring throws and the job
            ' ends with TranfserError.
            l_ExtraData = a_HexExtraData.Substring(a_Offset * 2, m_JobDef.TelDataLen * 2)

            With m_RC
                ' The adjusted offset is written twice as 16-bit fields, and the telegram length
                ' is the real payload size.
                m_Req_Val(0) = .ToHex(m_JobDef.PortNo) _
                            & .ToHex(CType(a_fct, Byte)) _
                            & .ToHex(m_JobDef.TelDataLen) _
                            & .ToHex(.IntToUInt16(a_Offset), 1) _
                            & .ToHex(.IntToUInt16(a_Offset), 1) _
                            & l_ExtraData
            End With
            m_Comm.openConnection()
            m_TransactionCounter.Reset()
            m_TransactionCounter.Add(m_Res_Item(0), CTransactionCounter.eTransactionType.LastCommand)
            m_Comm.readAsyncGroup(m_Req_Item, m_Req_Val, m_Res_Item)
        Catch ex As Exception
            m_AppEnv.ShowMessage("Error execution of Cmd 112 " & vbCrLf & ex.Message, "HART Block Transfer", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            CancelJob(eJobFinishedReason.TranfserError)
        End Try

    End Sub

#End Region

#Region "Exceptions for port transfer"

    ''' <summary>
    ''' Checks the job range, resets the job state and sends command 111 to open the port; the rest
    ''' of the job runs in the event handlers.
    ''' </summary>
    Private Function InitJob() As Boolean

        ' An empty command 111 request item counts as no connected device.
        If m_FunArgs(m_BT_StartIdx + 0).CommunicationItem = "" Then
            m_AppEnv.ShowMessage("Device is not connected", "HART Block Transfer", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Return False
        End If

        ' Offsets and lengths are sent as 16-bit values, so e.g. start &HFF00 with length &H200
        ' (sum &H10100) is rejected.
        If (m_JobDef.DataStartOffset < 0) Or (m_JobDef.DataLength > &HFFFF) Or (m_JobDef.DataLength < 0) Then
            Return False
        End If
        If (m_JobDef.DataStartOffset + m_JobDef.DataLength) > &HFFFF Then
            Return False
        End If

        With m_JobCtrl

            ' The flag is cleared so a TerminateJob left over from an earlier job does not stop
            ' this one.
            .CancelJobFlag = False
            .TaskFailed = False
            .PortOpened = False
            .State = eStates.OpenPort
            .ActualDataOffset = m_JobDef.DataStartOffset
            ' For writes this is the data to send; for reads it is replaced once the port header
            ' arrives.
            .DataString = m_JobDef.OutputData

        End With

        ' The progress range is in hex characters, two per byte, to match DataString.Length.
        ProgBar.SetValue(0, 0, m_JobDef.DataLength * 2)
        SendCommand_111(m_JobDef.PortNo, eFct.OpenPort, m_JobDef.SegLen, 0)
        ' A failed send has already ended the job through CancelJob.
        Return m_JobCtrl.State <> eStates.NoAction

    End Function

    ''' <summary>
    ''' Handles one reply during Transfer and returns True only if another request was sent; False
    ''' makes ReadAsyncEvent close the port, and TaskFailed tells whether that was an error.
    ''' </summary>
    Private Function NextTransfer(ByVal a_args As IReadItemEventArgs) As Boolean

        Dim l_UseCaseResult As String = a_args.Value
        Dim l_Fct As Byte
        Dim l_Res As Byte
        Dim l_Data As String
        Dim l_DataSize As Byte

        Try
            ' Reply layout: function byte at character 0, result byte at 2, data size at 4, and
            ' data from character 14.
            m_RC.FromHex(l_Fct, l_UseCaseResult, 0)
            m_RC.FromHex(l_Res, l_UseCaseResult, 2)
            m_RC.FromHex(l_DataSize, l_UseCaseResult, 4)

            ' True for the reply to the first command 112 of a read, and for every reply of a
            ' write job, since port 129 uses the same items throughout.
            If m_Req_Item(0) = m_JobDef.Cmd112_Req1_Item Then
                Select Case l_Fct
                    ' A first byte of 129 writes the next chunk and advances the offset by
                    ' TelDataLen; once the offset reaches DataLength, False starts the close.
                    Case 129
                        ProgBar.Value = m_JobCtrl.ActualDataOffset * 2
                        ' In the 40-byte, 16-byte telegram example, writes go at 0, 16 and then 24
                        ' (moved back), and the next reply sees offset 48 and stops.
                        If m_JobCtrl.ActualDataOffset < m_JobDef.DataLength Then
                            SendCommand_112_Write(eFct.TransferData, m_JobCtrl.ActualDataOffset, m_JobCtrl.DataString)
                            m_JobCtrl.ActualDataOffset += m_JobDef.TelDataLen
                        Else
                            Return False
                        End If
                    Case Else
                        ' Any other first byte starts the read phase: the next reply is taken as
                        ' the port header, and reading begins at offset 0.
                        m_JobCtrl.WaitPortHeader = True
                        SendCommand_112_Read(eFct.TransferData, 0)
                End Select
                Return True
            End If

            ' Removes the 7-byte prefix and cuts the rest to l_DataSize bytes; a reply shorter
            ' than that throws and ends in the Catch with TaskFailed.
            l_Data = l_UseCaseResult.Remove(0, 14)
            l_Data = l_Data.Remove(l_DataSize * 2, l_Data.Length - l_DataSize * 2)
            ' The first data reply holds the port header; DataString is cleared here, so the
            ' header chunk becomes the start of the extracted data.
            If m_JobCtrl.WaitPortHeader Then
                'first response
                m_JobCtrl.WaitPortHeader = False
                m_JobCtrl.PortHeader = l_Data
                m_JobCtrl.DataString = ""
                Dim l_PortHeaderSize As UInt16
                ' The first UInt16 of the header gives the port's total size, used only to rescale
                ' the progress bar.
                m_RC.FromHex(l_PortHeaderSize, m_JobCtrl.PortHeader, 0, 0)
                m_JobCtrl.PortTotalSize = m_RC.UInt16ToInt(l_PortHeaderSize)
                ProgBar.SetValue(0, 0, m_JobCtrl.PortTotalSize * 2)
            End If
            ' ActualDataOffset started at DataStartOffset, but the first read went to offset 0, so
            ' later reads go to DataStartOffset plus the bytes received.
            m_JobCtrl.DataString += l_Data
            m_JobCtrl.ActualDataOffset += l_DataSize

            ProgBar.Value = m_JobCtrl.DataString.Length

            'if in progress 
            If m_JobDef.DataLength * 2 > m_JobCtrl.DataString.Length Then
                ' Reading continues until DataString holds DataLength bytes; a result byte of 3
                ' stops earlier, e.g. 1280 bytes in 64-byte replies take 20 replies.
                Select Case l_Res
                    Case 3
                        Return False
                    Case Else
                        SendCommand_112_Read(eFct.TransferData, m_JobCtrl.ActualDataOffset)

                End Select
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            ' A parse or string error marks the job failed, so ReadAsyncEvent closes the port and
            ' reports TranfserError.
            m_JobCtrl.TaskFailed = True
            Return False
        End Try

    End Function

#End Region

#Region "Communication events for command execution"

    ''' <summary>
    ''' Only sets a flag; the job ends with UserRequest when the next reply or error for the current
    ''' request arrives.
    ''' </summary>
    Public Sub TerminateJob()
        m_JobCtrl.CancelJobFlag = True
    End Sub

    ''' <summary>
    ''' Ends a job at once: marks it failed, sets the state to NoAction, aborts pending async calls
    ''' and raises JobFinished, without closing the port.
    ''' </summary>
    Public Sub CancelJob(ByVal a_reason As eJobFinishedReason)

        m_JobCtrl.TaskFailed = True
        m_JobCtrl.FinishReason = a_reason
        m_JobCtrl.State = eStates.NoAction
        ' The flag is cleared so the next InitJob and its sends are not blocked.
        m_JobCtrl.CancelJobFlag = False
        If m_Comm Is Nothing = False Then
            m_Comm.abortAllAsync()
        End If

        ' Raised on the thread that called CancelJob, which may be a communication event thread or
        ' the caller of Close.
        RaiseEvent JobFinished(m_JobCtrl.FinishReason)

    End Sub

    ''' <summary>
    ''' Raised once per job, from CancelJob or from the reply to PortClosed in ReadAsyncEvent.
    ''' </summary>
    Friend Event JobFinished(ByVal a_Reason As eJobFinishedReason)

    ''' <summary>
    ''' Handles failures of the pending request; only the item registered by the latest send is
    ''' accepted.
    ''' </summary>
    Private Sub ErrorAsyncEvent(ByVal a_args As ICommunicationItemEventArgs) Handles m_Comm.ErrorAsyncEvent

        If m_TransactionCounter.Remove(a_args.Item, CTransactionCounter.eTransactionType.LastCommand) Then

            ' A pending cancel wins over the error, so the reason is UserRequest.
            If m_JobCtrl.CancelJobFlag Then
                CancelJob(eJobFinishedReason.UserRequest)
                Return
            End If

            Try
                ' A local error with an empty, missing or zero response code ends the job as
                ' ConnectionBroken before the state is looked at.
                If a_args.ResponseCodeClass = TResponseCodeClass.tiLocalError Then
                    If a_args.ResponseCode Is Nothing Then
                        CancelJob(eJobFinishedReason.ConnectionBroken)
                        Return
                    ElseIf a_args.ResponseCode.Length = 0 Then
                        CancelJob(eJobFinishedReason.ConnectionBroken)
                        Return
                    ElseIf a_args.ResponseCode(0) = 0 Then
                        CancelJob(eJobFinishedReason.ConnectionBroken)
                        Return
                    End If
                End If

                ' The action depends on which step failed; any exception thrown inside this block
                ' is caught and not reported.
                Select Case m_JobCtrl.State

                    Case eStates.CompleteUpload

                    Case eStates.RaiseJobFinishEvent
                        CancelJob(eJobFinishedReason.TranfserError)

                    ' Open error code 10 leads to a port reset and a retry through ResetPort; any
                    ' other code ends the job as OpenPortFailed.
                    Case eStates.OpenPort
                        If a_args.Item = m_Res_Item(0) Then
                            If a_args.ResponseCode(0) = 10 Then
                                'Pokud by nedal otevrit a mel byl aktivni, musi zrusit opevrsi.
                                m_JobCtrl.State = eStates.ResetPort
                                SendCommand_111(m_JobDef.PortNo, eFct.ResetPort, m_JobDef.SegLen, 0)
                            Else
                                CancelJob(eJobFinishedReason.OpenPortFailed)
                            End If
                        End If

                    ' A failed reset ends the job, so the reset is tried only once.
                    Case eStates.ResetPort
                        CancelJob(eJobFinishedReason.OpenPortFailed)

                    Case eStates.ClosePort
                        CancelJob(eJobFinishedReason.TranfserError)

                    ' For read ports an error during transfer still closes the port, and the close
                    ' path reports TranfserError because TaskFailed is set.
                    Case eStates.Transfer
                        m_JobCtrl.State = eStates.ClosePort
                        m_JobCtrl.TaskFailed = True
                        ' Port 129 gets no ReadyToClose, which would hand the partly written data over:
                        ' the job ends as after a cancel, and the next open resets the port.
                        If m_JobDef.PortNo = 129 Then
                            CancelJob(eJobFinishedReason.TranfserError)
                            Exit Sub
                        End If
                        SendCommand_112_Read(eFct.ReadyToClose, 0)

                    Case Else

                End Select

            Catch ex As Exception

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Drives the job forward on each accepted reply: every branch either sends the next command
    ''' with a new state or ends the job.
    ''' </summary>
    Private Sub ReadAsyncEvent(ByVal a_args As IReadItemEventArgs) Handles m_Comm.ReadAsyncEvent

        ' Replies to items that the latest send did not register are ignored.
        If m_TransactionCounter.Remove(a_args.Item, CTransactionCounter.eTransactionType.LastCommand) = False Then
            Return
        End If
        If m_JobCtrl.CancelJobFlag Then
            CancelJob(eJobFinishedReason.UserRequest)
            Return
        End If

        Select Case m_JobCtrl.State

            ' This is the reply to PortClosed; the reason was stored before that command was sent.
            Case eStates.RaiseJobFinishEvent
                m_JobCtrl.State = eStates.NoAction
                RaiseEvent JobFinished(m_JobCtrl.FinishReason)
                Exit Sub

            ' A reply with response code 10 to the open command also goes through ResetPort before
            ' the transfer starts.
            Case eStates.OpenPort
                If a_args.ResponseCode(0) = 10 Then
                    m_JobCtrl.State = eStates.ResetPort
                    SendCommand_111(m_JobDef.PortNo, eFct.ResetPort, m_JobDef.SegLen, 0)
                Else
                    m_JobCtrl.State = eStates.Transfer
                    SendCommand_112_1()
                End If

            ' After a reset reply the transfer starts without opening again.
            Case eStates.ResetPort
                m_JobCtrl.State = eStates.Transfer
                SendCommand_112_1()
            ' Reached after the port-129 ReadyToClose reply or after an error during transfer.
            ' Success, or TranfserError after a failed transfer, is recorded before PortClosed is sent.
            Case eStates.ClosePort
                m_JobCtrl.State = eStates.RaiseJobFinishEvent
                m_JobCtrl.FinishReason = If(m_JobCtrl.TaskFailed, eJobFinishedReason.TranfserError, eJobFinishedReason.Success)
                SendCommand_111(m_JobDef.PortNo, eFct.PortClosed, m_JobDef.SegLen, 0)

            ' Cancel is checked again here before the reply is parsed.
            Case eStates.Transfer
                ' Gather Read Item data into JobCtrl

                If m_JobCtrl.CancelJobFlag = True Then
                    CancelJob(eJobFinishedReason.UserRequest)
                    Exit Sub
                End If
                ' False means either the data is complete, the port reported the end, or parsing
                ' failed, which TaskFailed marks.
                If Not NextTransfer(a_args) Then
                    Select Case m_JobDef.PortNo
                        ' Write jobs send ReadyToClose with the final chunk first; the PortClosed
                        ' command follows from the ClosePort branch.
                        Case 129
                            m_JobCtrl.State = eStates.ClosePort
                            ' The offset DataString.Length \ 2 is past the data, so
                            ' SendCommand_112_Write moves it back to the last full telegram.
                            SendCommand_112_Write(eFct.ReadyToClose, m_JobCtrl.DataString.Length \ 2, m_JobCtrl.DataString)
                        ' Read jobs close the port at once and report Success or TranfserError in
                        ' the final reply.
                        Case Else
                            m_JobCtrl.State = eStates.RaiseJobFinishEvent
                            m_JobCtrl.FinishReason = If(m_JobCtrl.TaskFailed, eJobFinishedReason.TranfserError, eJobFinishedReason.Success)
                            SendCommand_111(m_JobDef.PortNo, eFct.PortClosed, m_JobDef.SegLen, 0)
                    End Select

                End If
            Case Else

        End Select


    End Sub
#End Region

#Region "Communicator specific communication"
#End Region

#Region "Comand execution from external control"


    '##############################################################################################################################
    ' Commands executed by external Transfer component
    '##############################################################################################################################


#End Region

    '##############################################################################################################################
    ' implementation of the NewKSB part
    '##############################################################################################################################
#Region "IExternGUIControl2 Members"

    ''' <summary>
    ''' Declared for the host interface; none of the shown methods raise them.
    ''' </summary>
    Public Event UpdateDataFromExternalControlFinished()
    Public Event UpdateDataToExternalControlFinished()
    ''' <summary>
    ''' Part of the host interface contract; not raised by the shown code.
    ''' </summary>
    Public Event OpenDTMFunctionNodeRequestedEvent As OpenDTMFunctionNodeRequestedEventHandler Implements IExternGUIControl2.OpenDTMFunctionNodeRequestedEvent
    Private m_FunctionArguments() As IFunctionArgument
    Private m_AppEnvironment As IAppEnvironment
    Private m_Translator As JALDETO.GUI.CJaldetoPrivateGUITranslator
    Private m_ManufacturerInfo As JALDETO.GUI.CManufacturerInfo

#Region "Begin JALDETO-Code"
    '[Begin NewKSB]
    Public Sub SetLanguage(ByVal a_strLanguage As String) Implements IKS.DTM.PrivateFunctions.IExternGUIControl2.SetLanguage

    End Sub
    '[End NewKSB]
#End Region

#Region "End JALDETO-Code"

    Public Sub UpdateDataFromExternalControl(ByVal a_parameters() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IAppEnvironment) Implements IExternGUIControl2.UpdateDataFromExternalControl

    End Sub

    Public Sub UpdateDataToExternalControl(ByVal a_parameters() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IAppEnvironment) Implements IExternGUIControl2.UpdateDataToExternalControl

    End Sub

    ''' <summary>
    ''' The control hands itself to the host as the control to display.
    ''' </summary>
    Public ReadOnly Property ExternControl() As System.Windows.Forms.Control Implements IExternGUIControl2.ExternControl
        Get
            Return Me
        End Get
    End Property


    ''' <summary>
    ''' Locked is the inverse of Enabled, so Locked True disables the control.
    ''' </summary>
    Public Property Locked() As Boolean Implements IExternGUIControl2.Locked
        Get
            Return Not Me.Enabled
        End Get
        Set(ByVal Value As Boolean)
            Me.Enabled = Not Value
        End Set
    End Property
    ''' <summary>
    ''' Returns the instance created in MyInitialize during construction.
    ''' </summary>
    Protected ReadOnly Property ManufacturerInfo() As JALDETO.GUI.CManufacturerInfo
        Get
            Return m_ManufacturerInfo
        End Get
    End Property
    Protected m_Closed As Boolean = False
    Private m_Locked As Boolean = False
    Public Event updateDataEvent(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) Implements IKS.DTM.PrivateFunctions.IExternGUIControl2.updateDataEvent
    Public Event ReadWriteRequestedEvent(ByVal a_Context As Int32, ByVal a_functionName As String, ByVal a_setStart As Integer, ByVal a_setCount As Integer, ByVal a_parameterList() As String) Implements IKS.DTM.PrivateFunctions.IExternGUIControl2.ReadWriteRequestedEvent
#End Region
#End Region


#Region " Communicator specific parameters, sequencing  calls and response handling, read write request "
#End Region

End Class
