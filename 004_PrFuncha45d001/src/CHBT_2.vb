' Runs a block-transfer read from a device port through the communication interface, then decodes
' the hex strings it collects. A ReadPort call fills the job definition, and InitJob sends command
' 111 to open the port. From then on, each reply or error event from m_Comm advances
' m_JobCtrl.State and sends the next telegram: a reset and reopen when the device answers code 10,
' a 112.1 setup telegram, repeated 112 reads that append payload to DataString, and a port-close
' telegram before JobFinished is raised. Each send clears the transaction counter and registers
' only the expected response item, so events for other items are dropped. Init must run before any
' command.
Imports MIDETRA.DTM.PrivateFunctions
Imports JALDETO.GUI



Friend Class CHBT_2

#Region "Datatypes"

  ''' <summary>
  ''' Reported once per job through JobFinished, either by CancelJob or by the state machine when
  ''' the transfer completes.
  ''' </summary>
  Friend Enum eJobFinishedReason As Integer
    Success = 0
    OpenPortFailed = 1
    BlockDataMissing = 2
    BlockDataSmall = 3
    TranfserError = 4
    UserRequest = 5
    ConnectionBroken = 6
  End Enum

  ''' <summary>
  ''' Result of the structured GetES decode; members without a value continue the count, so
  ''' ES_WrongSpectrumSize is 3 and ES_WrongSpectrumType is 6.
  ''' </summary>
  Friend Enum eESDataTest As Integer
    ES_Correct = 0
    ES_NotExist = 1
    ES_WrongPointsNum = 2
    ES_WrongSpectrumSize
    ES_WrongDataSize
    ES_WrongLengthOfString
    ES_WrongSpectrumType
  End Enum

  ''' <summary>
  ''' Function codes sent as a single hex byte in commands 111 and 112; the same code read back from
  ''' a 112 reply (ReadyToClose) tells NextTransfer that the device has no more data.
  ''' </summary>
  Private Enum eFct As Integer
    TransferData = &H0
    OpenPort = &H1
    ResetPort = &H2
    ReadyToClose = &H3
    PortClosed = &H4
  End Enum

  ''' <summary>
  ''' States of the telegram sequence; every state except NoAction makes IsInProgress true.
  ''' </summary>
  Private Enum eStates As Integer
    NoAction = 0
    OpenPort = 1
    ResetPort = 2
    Transfer = 3
    ClosePort = 4
    CompleteUpload = 5
    RaiseJobFinishEvent = 6
    ReOpenPort = 7
  End Enum

  ''' <summary>
  ''' Filled by ReadPort128 or ReadPort130 and read by the Send routines; the item strings pick
  ''' which communication items carry each telegram.
  ''' </summary>
  Private Structure T_TASK_DEFINITION
    Dim PortNo As Byte
    Dim DataStartOffset As Integer
    Dim DataLength As Integer
    Dim SegLen As Byte
    Dim TelDataLen As Byte
    Dim OutputData As String
    Dim Port130_Src As Byte
    Dim Cmd112_Req1_Item As String
    Dim Cmd112_Req1_ExtraVal As String
    Dim Cmd112_Res1_Item As String
    Dim Cmd112_ReqItem As String
    Dim Cmd112_ResItem As String
  End Structure

  ''' <summary>
  ''' Runtime state of the current job, reset in InitJob and changed by the async event handlers and
  ''' CancelJob.
  ''' </summary>
  Private Structure T_TASK_CONTROL
    Dim CancelJob As Boolean
    Dim TaskFailed As Boolean
    Dim FinishReason As eJobFinishedReason
    Dim State As eStates
    Dim WaitPortHeader As Boolean
    Dim WaitPort130_BlockDataStart As Boolean
    Dim PortOpened As Boolean
    Dim PortTotalSize As Integer
    Dim BlockStartOffset As Integer
    Dim BlockSize As Integer
    Dim ActualDataOffset As Integer
    Dim DataString As String
    Dim PortHeader As String
  End Structure

  ''' <summary>
  ''' Header fields of an empty-spectrum record; sizes are in bytes and are decoded from fixed
  ''' offsets of the hex string by GetES.
  ''' </summary>
  Friend Structure T_EmptySpectrumHeader
    Dim TotalSize As Integer
    Dim Source As Byte
    Dim Type As Byte
    Dim Recording As Byte
    Dim Gain As Byte
    Dim SpectraOptions As Integer
    Dim Range As Single
    Dim DistanceMin As Single
    Dim DistanceMax As Single
    Dim PointsNum As Integer
    Dim SpectrumSize As Integer
  End Structure

  Friend Structure T_EmptySpectrum
    Dim Header As T_EmptySpectrumHeader
    Dim ES_Data() As Integer
  End Structure


  Friend Delegate Sub JobFinishedEventHandler(ByVal a_Reason As eJobFinishedReason)

#End Region

#Region "Constants"
  ''' <summary>
  ''' UploadConfigData scans indices 0 to 100 inclusive, so m_FunArgs needs at least 101 entries.
  ''' </summary>
  Private Const C_PARAMETERS_FOR_UPLOAD As Integer = 100
  ''' <summary>
  ''' Byte count of one analysis data block; GetAD needs twice this many hex characters, 2336.
  ''' </summary>
  Private Const C_ANALYSIS_DATA_BLOCK_SIZE As Integer = 1168
#End Region

  Private m_RC As New CRawConv
  Private m_TimeStamp As DateTime
  ''' <summary>
  ''' Single-element arrays reused by every telegram. m_Req_Item(0) also keeps the item of the last
  ''' request, which NextTransfer uses to tell a 112.1 reply from a data reply.
  ''' </summary>
  Private m_Req_Item(0) As String
  Private m_Req_Val(0) As String
  Private m_Res_Item(0) As String
  ''' <summary>
  ''' Replies still outstanding in an upload; JobFinished(Success) is raised when it reaches zero.
  ''' </summary>
  Private m_ParameterCounter As Integer
  Private m_JobDef As T_TASK_DEFINITION
  Private m_JobCtrl As T_TASK_CONTROL
  ''' <summary>
  ''' Base index in m_FunArgs of the transfer items: +0 and +1 are the command 111 request and
  ''' response, +2 to +6 the 112 requests, and +7 to +11 the 112 responses, chosen by telegram data
  ''' length.
  ''' </summary>
  Private m_BT_StartIdx As Integer
  Private m_FunArgs() As MIDETRA.DTM.PrivateFunctions.IFunctionArgument
  Private m_AppEnv As MIDETRA.DTM.PrivateFunctions.IAppEnvironment
  Private WithEvents m_Comm As MIDETRA.DTM.PrivateFunctions.ICommunication
  ''' <summary>
  ''' Holds only the response items expected for the last send; the event handlers drop any event
  ''' whose item it cannot remove.
  ''' </summary>
  Private m_TransactionCounter As New CTransactionCounter

#Region "Properties"
  ''' <summary>
  ''' Hex text of the bytes received so far, two characters per byte, cleared by the first data
  ''' reply of a job.
  ''' </summary>
  Public ReadOnly Property ExtractedData() As String
    Get
      Return m_JobCtrl.DataString
    End Get
  End Property
  Public ReadOnly Property IsInProgress() As Boolean
    Get
      Return (m_JobCtrl.State <> eStates.NoAction)
    End Get
  End Property
  ''' <summary>
  ''' Set when the 112.1 telegram is sent, not when the job starts.
  ''' </summary>
  Public ReadOnly Property ActionStartTime() As DateTime
    Get
      Return m_TimeStamp
    End Get
  End Property
  Public ReadOnly Property IFA() As MIDETRA.DTM.PrivateFunctions.IFunctionArgument()
    Get
      Return m_FunArgs
    End Get
  End Property
#End Region


#Region "Init/Close"
  ''' <summary>
  ''' Cancels a running job with UserRequest first, so subscribers get JobFinished before the
  ''' connection is closed.
  ''' </summary>
  Friend Function Close() As Boolean
    If (m_JobCtrl.State <> eStates.NoAction) Then CancelJob(eJobFinishedReason.UserRequest)
    If (m_Comm Is Nothing) = False Then m_Comm.closeConnection()
    m_FunArgs = Nothing
    m_AppEnv = Nothing
    m_Comm = Nothing
    Return True
  End Function

  ''' <summary>
  ''' Returns False instead of throwing if anything fails, for example a null environment or an
  ''' error while opening the connection.
  ''' </summary>
  Friend Function Init(ByVal a_args() As MIDETRA.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As MIDETRA.DTM.PrivateFunctions.IAppEnvironment, _
                       ByVal a_StartIdx As Integer) As Boolean

    Try

      m_FunArgs = a_args
      m_AppEnv = a_env
      m_Comm = a_env.Communication

      m_Comm.openConnection()

      m_BT_StartIdx = a_StartIdx
      Return True
    Catch ex As Exception
      Return False
    End Try
  End Function
#End Region

#Region "Commands"


  ''' <summary>
  ''' Prepares a port 128 read of a_DataLen bytes from a_DataStartAddr and starts it; returns False
  ''' for an unsupported telegram length or a range that InitJob rejects.
  ''' </summary>
  Public Function ReadPort128(ByVal a_PrmStartIdx As Integer, ByVal a_DataStartAddr As Integer, _
                              ByVal a_DataLen As Integer, _
                              ByVal a_SrcES As Byte, ByVal a_TypeES As Byte, ByVal a_TelDataLen As Byte) As Boolean
    m_JobDef.PortNo = 128
    m_JobDef.TelDataLen = a_TelDataLen
    ' Segment length is the data length plus 9, for example 32 gives 41.
    m_JobDef.SegLen = a_TelDataLen + 9

    m_JobDef.DataStartOffset = a_DataStartAddr
    m_JobDef.DataLength = a_DataLen


    m_JobDef.Cmd112_Req1_Item = m_FunArgs(a_PrmStartIdx + 0).CommunicationItem
    ' Two extra bytes, source then type, carried by the 112.1 telegram; its length field becomes
    ' 2.
    m_JobDef.Cmd112_Req1_ExtraVal = m_RC.ToHex(a_SrcES) + m_RC.ToHex(a_TypeES)

    Dim iReqIdx As Integer
    Dim iRes1Idx As Integer
    Dim iResIdx As Integer

    ' Maps the telegram length to item offsets. For 32, the 112 request is m_BT_StartIdx+4, the
    ' 112.1 response is a_PrmStartIdx+3 and the 112 response is m_BT_StartIdx+9.
    Select Case a_TelDataLen
      Case 8
        iReqIdx = 2
        iRes1Idx = 1
        iResIdx = 7
      Case 16
        iReqIdx = 3
        iRes1Idx = 2
        iResIdx = 8
      Case 32
        iReqIdx = 4
        iRes1Idx = 3
        iResIdx = 9
      Case 64
        iReqIdx = 5
        iRes1Idx = 4
        iResIdx = 10
      Case 128
        iReqIdx = 6
        iRes1Idx = 5
        iResIdx = 11
      Case Else
        Return False
    End Select


    m_JobDef.Cmd112_ReqItem = m_FunArgs(m_BT_StartIdx + iReqIdx).CommunicationItem
    m_JobDef.Cmd112_Res1_Item = m_FunArgs(a_PrmStartIdx + iRes1Idx).CommunicationItem
    m_JobDef.Cmd112_ResItem = m_FunArgs(m_BT_StartIdx + iResIdx).CommunicationItem


    Return InitJob()
  End Function

  Public Function ReadPort128(ByVal a_PrmStartIdx As Integer, _
                             ByVal a_SrcES As Byte, ByVal a_TypeES As Byte, ByVal a_TelDataLen As Byte) As Boolean
    ' Reads 1280 bytes from offset 0, so the finished ExtractedData is expected to hold 2560 hex
    ' characters.
    Return ReadPort128(a_PrmStartIdx, 0, 1280, a_SrcES, a_TypeES, a_TelDataLen)
  End Function

  ''' <summary>
  ''' Port 130 variant; only a_DataSrc, the data range and the telegram length are stored, and the
  ''' 112.1 telegram carries no extra bytes.
  ''' </summary>
  Public Function ReadPort130(ByVal a_PrmStartIdx As Integer, _
                              ByVal a_DataSrc As Byte, ByVal a_DataStartAddr As Integer, _
                              ByVal a_DataLen As Integer, ByVal a_MaxLines As Byte, _
                              ByVal a_TransLines As Byte, ByVal a_MaxAmpl As Integer, _
                              ByVal a_TelDataLen As Byte) As Boolean
    m_JobDef.PortNo = 130
    m_JobDef.TelDataLen = a_TelDataLen
    m_JobDef.SegLen = a_TelDataLen + 9

    m_JobDef.DataStartOffset = a_DataStartAddr
    m_JobDef.DataLength = a_DataLen

    m_JobDef.Port130_Src = a_DataSrc

    Dim iReqIdx As Integer
    Dim iRes1Idx As Integer
    Dim iResIdx As Integer

    With m_JobDef


      ' Whatever the source byte, the 112.1 request uses item a_PrmStartIdx+0 with an empty extra
      ' value.
      Select Case m_JobDef.Port130_Src
        Case Else
          m_JobDef.Cmd112_Req1_Item = m_FunArgs(a_PrmStartIdx + 0).CommunicationItem
          m_JobDef.Cmd112_Req1_ExtraVal = ""
      End Select

      'set index for extra fields items in command 112 in dependency on tel data length
      Select Case a_TelDataLen
        Case 8
          iReqIdx = 2
          iRes1Idx = 1
          iResIdx = 7
        Case 16
          iReqIdx = 3
          iRes1Idx = 2
          iResIdx = 8
        Case 32
          iReqIdx = 4
          iRes1Idx = 3
          iResIdx = 9
        Case 64
          iReqIdx = 5
          iRes1Idx = 4
          iResIdx = 10
        Case 128
          iReqIdx = 6
          iRes1Idx = 5
          iResIdx = 11
        Case Else
          Return False
      End Select

      m_JobDef.Cmd112_ReqItem = m_FunArgs(m_BT_StartIdx + iReqIdx).CommunicationItem
      m_JobDef.Cmd112_Res1_Item = m_FunArgs(a_PrmStartIdx + iRes1Idx).CommunicationItem
      m_JobDef.Cmd112_ResItem = m_FunArgs(m_BT_StartIdx + iResIdx).CommunicationItem

    End With

    Return InitJob()
  End Function

#End Region


#Region "Data extraction functions"

  ''' <summary>
  ''' Decodes the first 1168 bytes of a hex string into a_ArrB; any characters after them are
  ''' ignored, and it fails on a null or shorter string or on a bad hex pair.
  ''' </summary>
  Public Function GetAD(ByRef a_ArrB() As Byte, ByVal a_Src As String) As Boolean
    Dim iBlockByteSizes As Integer = C_ANALYSIS_DATA_BLOCK_SIZE

    If a_Src Is Nothing Then Return False
    If a_Src.Length < (C_ANALYSIS_DATA_BLOCK_SIZE * 2) Then
      Return False
    End If

    ReDim a_ArrB(0 To iBlockByteSizes - 1)
    For idx As Integer = 0 To iBlockByteSizes - 1
      If m_RC.FromHex(a_ArrB(idx), a_Src, idx * 2) = False Then Return False
    Next

    Return True
  End Function

  ''' <summary>
  ''' Converts everything after the first 4 bytes into a_ArrB, for example 56 characters give 28
  ''' bytes and 24 output bytes; an odd last character is dropped by the integer division.
  ''' </summary>
  Public Function GetES(ByRef a_ArrB() As Byte, ByVal a_Src As String) As Boolean
    Dim iBlockByteSizes As Integer

    If a_Src Is Nothing Then Return False
    If a_Src.Length < (24 * 2) Then
      Return False
    End If

    iBlockByteSizes = (a_Src.Length \ 2) - 4
    ReDim a_ArrB(0 To iBlockByteSizes - 1)
    For idx As Integer = 0 To iBlockByteSizes - 1
      If m_RC.FromHex(a_ArrB(idx), a_Src, (idx + 4) * 2) = False Then Return False
    Next

    Return True
  End Function

  ''' <summary>
  ''' Validates and decodes an empty-spectrum record. a_ES_Out is assigned only at the end, so it
  ''' stays unchanged for every result other than ES_Correct.
  ''' </summary>
  Public Function GetES(ByRef a_ES_Out As T_EmptySpectrum, ByVal a_Src As String) As eESDataTest
    Dim l_ES As T_EmptySpectrum = Nothing

    ' The 24-byte header needs 48 hex characters; a null a_Src throws here because there is no
    ' null check.
    If a_Src.Length < 48 Then Return eESDataTest.ES_WrongLengthOfString

    ' Header layout by byte: total size at 0, source at 2, type at 3, recording at 4, gain at 5,
    ' options at 6, range at 8, distance min and max at 12 and 16, points at 20, spectrum size at
    ' 22, data from 24.
    l_ES.Header.TotalSize = m_RC.GetIntegerFromUint16(a_Src, 0)

    m_RC.FromHex(l_ES.Header.Type, a_Src, 6)

    l_ES.Header.PointsNum = m_RC.GetIntegerFromUint16(a_Src, 40)
    l_ES.Header.SpectrumSize = m_RC.GetIntegerFromUint16(a_Src, 44)

    ' The total size must be the header plus the spectrum, for example 128 + 24 = 152.
    If (l_ES.Header.TotalSize <> (l_ES.Header.SpectrumSize + 24)) Then Return eESDataTest.ES_WrongLengthOfString

    If (l_ES.Header.PointsNum <> 0 And _
        l_ES.Header.PointsNum <> 64 And _
        l_ES.Header.PointsNum <> 128 And _
        l_ES.Header.PointsNum <> 256 And _
        l_ES.Header.PointsNum <> 512 And _
        l_ES.Header.PointsNum <> 1024) Then Return eESDataTest.ES_WrongPointsNum

    Dim l_CalcSpSize As Integer
    ' Type 0 uses 2 bytes per point and type 1 uses 4. For example, 64 points of type 0 give 128
    ' bytes, so the whole string must be 304 characters.
    Select Case l_ES.Header.Type
      Case 0
        l_CalcSpSize = l_ES.Header.PointsNum * 2
      Case 1
        l_CalcSpSize = l_ES.Header.PointsNum * 4
      Case Else
        Return eESDataTest.ES_WrongSpectrumType
    End Select

    If l_CalcSpSize <> l_ES.Header.SpectrumSize Then Return eESDataTest.ES_WrongSpectrumSize


    Dim l_CalcDataSize As Integer = (a_Src.Length \ 2) - 24
    If l_CalcDataSize <> l_ES.Header.SpectrumSize Then Return eESDataTest.ES_WrongDataSize

    ' A zero point count passes all size checks only with an empty spectrum, and it is reported as
    ' not existing after those checks.
    If (l_ES.Header.PointsNum = 0) Then Return eESDataTest.ES_NotExist

    m_RC.FromHex(l_ES.Header.Source, a_Src, 4)
    m_RC.FromHex(l_ES.Header.Recording, a_Src, 8)
    m_RC.FromHex(l_ES.Header.Gain, a_Src, 10)

    l_ES.Header.SpectraOptions = m_RC.GetIntegerFromUint16(a_Src, 12)
    l_ES.Header.Range = m_RC.GetIntegerFromUint16(a_Src, 16)

    m_RC.FromHex(l_ES.Header.DistanceMin, a_Src, 24, 0)
    m_RC.FromHex(l_ES.Header.DistanceMax, a_Src, 32, 0)

    ' One entry per 16-bit word, read 4 characters apart from character 48. Type 1 with 64 points
    ' gives 128 signed entries; type 0 gives 64 unsigned ones.
    ReDim l_ES.ES_Data(0 To (l_ES.Header.SpectrumSize \ 2) - 1)
    For idx As Integer = 0 To l_ES.ES_Data.Length - 1
      Select Case l_ES.Header.Type
        Case 0
          l_ES.ES_Data(idx) = m_RC.GetIntegerFromUint16(a_Src, 48 + (idx * 4))
        Case 1
          l_ES.ES_Data(idx) = m_RC.GetIntegerFromInt16(a_Src, 48 + (idx * 4))
      End Select
    Next

    a_ES_Out = l_ES

    Return eESDataTest.ES_Correct
  End Function

#End Region

#Region "Send Commands"

  ''' <summary>
  ''' Command 111 request: port byte, function byte, segment length byte and start count, sent on
  ''' items m_BT_StartIdx+0 and +1.
  ''' </summary>
  Private Sub SendCommand_111(ByVal a_PortNum As Byte, ByVal a_Fct As eFct, ByVal a_SegLen As Byte, _
                              ByVal a_StartCnt As Int16)
    Dim Str_Fct As String
    Dim Str_SegLen As String
    Dim Str_StartCnt As String

    Try

      ' After CancelJob sets TaskFailed, every Send routine returns without sending, so no
      ' telegram follows a cancelled job.
      If (m_JobCtrl.TaskFailed = True) Then Exit Sub

      m_Req_Item(0) = m_FunArgs(m_BT_StartIdx + 0).CommunicationItem
      m_Res_Item(0) = m_FunArgs(m_BT_StartIdx + 1).CommunicationItem


      With m_RC
        Str_Fct = .ToHex(CByte(a_Fct))
        Str_SegLen = .ToHex(a_SegLen)
        Str_StartCnt = .ToHex(a_StartCnt, 0)
        m_Req_Val(0) = .ToHex(a_PortNum) + Str_Fct + Str_SegLen + Str_StartCnt
      End With

      ' Reset then Add makes the 111 response the only event the handlers accept until the next
      ' send.
      m_Comm.openConnection()
      m_TransactionCounter.Reset()
      m_TransactionCounter.Add(m_Res_Item(0), CTransactionCounter.eTransactionType.ActualTransaction)
      m_Comm.readAsyncGroup(m_Req_Item, m_Req_Val, m_Res_Item)

    Catch ex As Exception
      m_AppEnv.ShowMessage("Error execution of Cmd 111 " & vbCrLf & ex.Message, "HART Block Transfer", _
                                                  MessageBoxButtons.OK, _
                                                  MessageBoxIcon.Exclamation, _
                                                  MessageBoxDefaultButton.Button1)
      ' A failure while opening is reported as OpenPortFailed; in any other state it is a transfer
      ' error.
      CancelJob(If(m_JobCtrl.State = eStates.OpenPort, eJobFinishedReason.OpenPortFailed, eJobFinishedReason.TranfserError))


    End Try
  End Sub

  ''' <summary>
  ''' Setup telegram sent once after the port opens: port number, zero byte, extra length, zero
  ''' requested length, zero offset, then the extra bytes. Its reply starts the data reads in
  ''' NextTransfer.
  ''' </summary>
  Private Sub SendCommand_112_1()
    Dim Str_Fct As String
    Dim Str_ExtraDataLen As String
    Dim str_RequestedDataLen As String
    Dim Str_Offset As String


    Try

      If (m_JobCtrl.TaskFailed = True) Then Exit Sub

      m_Req_Item(0) = m_JobDef.Cmd112_Req1_Item
      m_Res_Item(0) = m_JobDef.Cmd112_Res1_Item


      With m_RC
        Str_Fct = .ToHex(m_JobDef.PortNo)
        Str_ExtraDataLen = .ToHex(CByte(m_JobDef.Cmd112_Req1_ExtraVal.Length \ 2))
        str_RequestedDataLen = .ToHex(CShort(0), 1)
        Str_Offset = .ToHex(0S, 1)
        m_Req_Val(0) = Str_Fct & .ToHex(CByte(0)) & Str_ExtraDataLen & _
                       str_RequestedDataLen & Str_Offset & m_JobDef.Cmd112_Req1_ExtraVal
      End With

      ' For port 130, the calling thread blocks for 4 seconds before the request goes out.
      If m_JobDef.PortNo = 130 Then
        System.Threading.Thread.Sleep(4000)
      End If

      m_Comm.openConnection()
      m_TransactionCounter.Reset()
      m_TransactionCounter.Add(m_Res_Item(0), CTransactionCounter.eTransactionType.ActualTransaction)
      m_Comm.readAsyncGroup(m_Req_Item, m_Req_Val, m_Res_Item)

      m_TimeStamp = DateTime.Now

    Catch ex As Exception
      m_AppEnv.ShowMessage("Error execution of Cmd 112_1 " & vbCrLf & ex.Message, "HART Block Transfer", _
                                                  MessageBoxButtons.OK, _
                                                  MessageBoxIcon.Exclamation, _
                                                  MessageBoxDefaultButton.Button1)
      CancelJob(eJobFinishedReason.TranfserError)
    End Try
  End Sub

  ''' <summary>
  ''' Data or close request: port number, function code, zero byte, zero requested length, then the
  ''' 16-bit offset to read from.
  ''' </summary>
  Private Sub SendCommand_112_Read(ByVal a_fct As eFct, ByVal a_Offset As Integer)
    Dim Str_Fct As String
    Dim Str_ExtraDataLen As String
    Dim str_RequestedDataLen As String
    Dim Str_Offset As String


    Try

      If (m_JobCtrl.TaskFailed = True) Then Exit Sub

      m_Req_Item(0) = m_JobDef.Cmd112_ReqItem
      m_Res_Item(0) = m_JobDef.Cmd112_ResItem

      With m_RC
        Str_Fct = .ToHex(m_JobDef.PortNo)
        Str_ExtraDataLen = .ToHex(CByte(a_fct))
        str_RequestedDataLen = .ToHex(CShort(0), 1)
        Str_Offset = .ToHex(.IntToUInt16(a_Offset), 1)
        m_Req_Val(0) = Str_Fct & Str_ExtraDataLen & .ToHex(CByte(0)) & _
                       str_RequestedDataLen & Str_Offset

      End With

      m_Comm.openConnection()
      m_TransactionCounter.Reset()
      m_TransactionCounter.Add(m_Res_Item(0), CTransactionCounter.eTransactionType.ActualTransaction)
      m_Comm.readAsyncGroup(m_Req_Item, m_Req_Val, m_Res_Item)


    Catch ex As Exception
      m_AppEnv.ShowMessage("Error execution of Cmd 112 " & vbCrLf & ex.Message, "HART Block Transfer", _
                                                  MessageBoxButtons.OK, _
                                                  MessageBoxIcon.Exclamation, _
                                                  MessageBoxDefaultButton.Button1)
      CancelJob(eJobFinishedReason.TranfserError)
    End Try
  End Sub


  ''' <summary>
  ''' Write request: port number, function code, telegram length, the offset twice, then TelDataLen
  ''' bytes of a_HexExtraData as hex.
  ''' </summary>
  Private Sub SendCommand_112_Write(ByVal a_fct As eFct, ByVal a_Offset As Integer, ByVal a_HexExtraData As String)
    Dim Str_Fct As String
    Dim Str_ExtraDataLen As String
    Dim str_RequestedDataLen As String
    Dim Str_Offset As String
    Dim Str_ExtraData As String

    Try

      If (m_JobCtrl.TaskFailed = True) Then Exit Sub

      m_Req_Item(0) = m_JobDef.Cmd112_ReqItem
      m_Res_Item(0) = m_JobDef.Cmd112_ResItem

      If a_HexExtraData.Length - (2 * a_Offset) < m_JobDef.TelDataLen Then a_Offset = (a_HexExtraData.Length - m_JobDef.TelDataLen) \ 2

      Str_ExtraData = a_HexExtraData.Substring(a_Offset, m_JobDef.TelDataLen * 2)
      With m_RC
        Str_Fct = .ToHex(m_JobDef.PortNo)
        Str_ExtraDataLen = .ToHex(CByte(a_fct))
        str_RequestedDataLen = .ToHex(m_JobDef.TelDataLen)
        Str_Offset = .ToHex(.IntToUInt16(a_Offset), 1)
        m_Req_Val(0) = Str_Fct & Str_ExtraDataLen & _
                       str_RequestedDataLen & Str_Offset & Str_Offset & Str_ExtraData

      End With

      m_Comm.openConnection()
      m_TransactionCounter.Reset()
      m_TransactionCounter.Add(m_Res_Item(0), CTransactionCounter.eTransactionType.ActualTransaction)
      m_Comm.readAsyncGroup(m_Req_Item, m_Req_Val, m_Res_Item)


    Catch ex As Exception
      m_AppEnv.ShowMessage("Error execution of Cmd 112 " & vbCrLf & ex.Message, "HART Block Transfer", _
                                                  MessageBoxButtons.OK, _
                                                  MessageBoxIcon.Exclamation, _
                                                  MessageBoxDefaultButton.Button1)
      CancelJob(eJobFinishedReason.TranfserError)
    End Try
  End Sub

#End Region

#Region "Job determination"

  ''' <summary>
  ''' Validates the job range, resets the control flags, sets state OpenPort and sends the first 111
  ''' telegram; the rest of the job runs in the event handlers.
  ''' </summary>
  Private Function InitJob() As Boolean

    ' An empty first transfer item is treated as no device connected.
    If (m_FunArgs(m_BT_StartIdx + 0).CommunicationItem = "") Then
      m_AppEnv.ShowMessage("Device is not connected", "HART Block Transfer", _
                                                  MessageBoxButtons.OK, _
                                                  MessageBoxIcon.Exclamation, _
                                                  MessageBoxDefaultButton.Button1)
      Return False
    End If

    With m_JobDef

      ' The range must fit in 16 bits. For example, start 0 with length 1280 passes, while start
      ' 65000 with length 1000 fails because the sum exceeds 65535.
      If ((.DataStartOffset < 0) Or (.DataLength > 65535) Or (.DataLength < 0)) Then Return False
      If ((.DataStartOffset + .DataLength) > 65535) Then Return False
    End With

    With m_JobCtrl
      .CancelJob = False
      .TaskFailed = False
      .PortOpened = False
      .State = eStates.OpenPort
      .ActualDataOffset = m_JobDef.DataStartOffset
      .DataString = m_JobDef.OutputData
    End With

    SendCommand_111(m_JobDef.PortNo, eFct.OpenPort, m_JobDef.SegLen, 0)

    Return True
  End Function
  ''' <summary>
  ''' Handles one 112 reply in Transfer state. It returns False when the data is complete or the
  ''' device answers ReadyToClose, so the caller moves on to closing; it returns True when another
  ''' read was sent or the job was cancelled.
  ''' </summary>
  Private Function NextTransfer(ByVal a_args As MIDETRA.DTM.PrivateFunctions.IReadItemEventArgs) As Boolean
    Dim l_Fct As Byte
    Dim l_len As Byte
    Dim l_StrBuf1 As String
    Dim l_WorkStr As String


    l_WorkStr = a_args.Value

    Try

      '1. Small test if received answer is for telegram 112.1 o 112.x
      m_RC.FromHex(l_Fct, l_WorkStr, 2)
      m_RC.FromHex(l_len, l_WorkStr, 4)

      ' m_Req_Item(0) still holds the item of the last request sent, so a match here means this is
      ' the reply to the 112.1 telegram and carries no data. Reading then starts at the data start
      ' offset, and the first data reply replaces DataString.
      If m_Req_Item(0) = m_JobDef.Cmd112_Req1_Item Then
        m_JobCtrl.WaitPortHeader = True
        SendCommand_112_Read(eFct.TransferData, m_JobCtrl.ActualDataOffset)
        Return True
      End If


      ' Payload starts at character 14 (byte 7) and exactly l_len bytes of it are kept; trailing
      ' characters are discarded.
      l_StrBuf1 = l_WorkStr.Remove(0, 14)
      l_StrBuf1 = l_StrBuf1.Remove(l_len * 2, l_StrBuf1.Length - (l_len * 2))

      If m_JobCtrl.WaitPortHeader Then
        m_JobCtrl.WaitPortHeader = False
        m_JobCtrl.DataString = ""
      End If

      m_JobCtrl.DataString = m_JobCtrl.DataString + l_StrBuf1
      ' The next read offset advances by the bytes just received, for example from 0 to 32 after a
      ' 32-byte reply.
      m_JobCtrl.ActualDataOffset = m_JobCtrl.ActualDataOffset + l_len

      '2. Test if all data received
      If (m_JobDef.DataLength * 2) > m_JobCtrl.DataString.Length Then
        If l_Fct <> CInt(eFct.ReadyToClose) Then
          SendCommand_112_Read(eFct.TransferData, m_JobCtrl.ActualDataOffset)
        Else
          Return False
        End If
      Else
        Return False
      End If
    Catch ex As Exception
      ' CancelJob has already set NoAction and raised JobFinished; returning True keeps the caller
      ' from sending a close telegram.
      CancelJob(eJobFinishedReason.TranfserError)
      Return True
    End Try

    Return True
  End Function

  ''' <summary>
  ''' Marks the job failed so that pending Send calls do nothing, aborts outstanding async requests,
  ''' returns to NoAction and raises JobFinished with a_reason.
  ''' </summary>
  Public Sub CancelJob(ByVal a_reason As eJobFinishedReason)
    m_JobCtrl.TaskFailed = True
    m_JobCtrl.FinishReason = a_reason
    If (m_Comm Is Nothing) = False Then m_Comm.abortAllAsync()
    m_JobCtrl.State = eStates.NoAction
    RaiseEvent JobFinished(m_JobCtrl.FinishReason)
  End Sub

  Friend Event JobFinished As JobFinishedEventHandler

  ''' <summary>
  ''' Handles a failed reply for the current transaction. A communication error with a missing,
  ''' empty or zero response code ends the job as ConnectionBroken; otherwise the state decides the
  ''' outcome.
  ''' </summary>
  Private Sub ErrorAsyncEvent(ByVal a_args As MIDETRA.DTM.PrivateFunctions.ICommunicationItemEventArgs) Handles m_Comm.ErrorAsyncEvent
    If m_TransactionCounter.Remove(a_args.Item, CTransactionCounter.eTransactionType.ActualTransaction) = False Then Exit Sub

    Try
      With a_args

        'If received response code class (3byte) is an error then the error handling is finished
        If .ResponseCodeClass = TResponseCodeClass.CommError Then
          If .ResponseCode Is Nothing Then
            CancelJob(eJobFinishedReason.ConnectionBroken)
            Exit Sub
          End If
          If .ResponseCode.Length = 0 Then
            CancelJob(eJobFinishedReason.ConnectionBroken)
            Exit Sub
          End If
          If .ResponseCode(0) = &H0 Then
            CancelJob(eJobFinishedReason.ConnectionBroken)
            Exit Sub
          End If
        End If

        'If no error occured received response is checked
        Select Case m_JobCtrl.State
          Case eStates.CompleteUpload
            ' An error for one upload item is ignored, so m_ParameterCounter stays above zero and
            ' the upload never reports Success.
            Exit Sub

          Case eStates.RaiseJobFinishEvent
            ' An error on the final port-close telegram ends the job as a transfer error even
            ' though the data was collected.
            CancelJob(eJobFinishedReason.TranfserError)

          Case eStates.OpenPort
            If (.Item = m_Res_Item(0)) Then
              ' Code 10 is handled as in ReadAsyncEvent, by resetting the port and retrying the
              ' open.
              If .ResponseCode(0) = 10 Then
                m_JobCtrl.State = eStates.ResetPort
                SendCommand_111(m_JobDef.PortNo, eFct.ResetPort, m_JobDef.SegLen, 0S)
              Else
                CancelJob(eJobFinishedReason.OpenPortFailed)
              End If
            End If

          Case eStates.ResetPort
              CancelJob(eJobFinishedReason.OpenPortFailed)

          Case eStates.ClosePort
              CancelJob(eJobFinishedReason.TranfserError)

          ' An error during the reads moves to closing the port; port 129 closes with a write
          ' request and other ports with a read request.
          Case eStates.Transfer
            m_JobCtrl.State = eStates.ClosePort
            If m_JobDef.PortNo = 129 Then
              SendCommand_112_Write(eFct.ReadyToClose, 0, "")
            Else
              SendCommand_112_Read(eFct.ReadyToClose, 0)
            End If
        End Select
      End With
    Catch ex As Exception
    End Try


  End Sub

  ''' <summary>
  ''' Main state machine. Each accepted reply moves the job to its next state and sends the matching
  ''' telegram.
  ''' </summary>
  Private Sub ReadAsyncEvent(ByVal a_args As MIDETRA.DTM.PrivateFunctions.IReadItemEventArgs) Handles m_Comm.ReadAsyncEvent
    If m_TransactionCounter.Remove(a_args.Item, CTransactionCounter.eTransactionType.ActualTransaction) = False Then Exit Sub

    Select Case m_JobCtrl.State
      Case eStates.CompleteUpload
        ' Each argument whose item matches gets the value and lowers the counter, so two arguments
        ' on one item count twice for one reply.
        For Each l_FctArg As MIDETRA.DTM.PrivateFunctions.IFunctionArgument In m_FunArgs
          If l_FctArg.CommunicationItem = a_args.Item Then
            l_FctArg.Value = a_args.Value
            m_ParameterCounter -= 1
          End If
        Next

        If m_ParameterCounter = 0 Then
          m_JobCtrl.State = eStates.NoAction
          RaiseEvent JobFinished(eJobFinishedReason.Success)
        End If

      Case eStates.RaiseJobFinishEvent
        m_JobCtrl.State = eStates.NoAction
        RaiseEvent JobFinished(m_JobCtrl.FinishReason)

      Case eStates.OpenPort

        ' Code 10 on open goes through reset, close and a new open; any other code starts the
        ' transfer with the 112.1 telegram.
        If m_FunArgs(m_BT_StartIdx + 1).CommunicationItem = a_args.Item Then
          If 10 = a_args.ResponseCode(0) Then
            m_JobCtrl.State = eStates.ResetPort
            SendCommand_111(m_JobDef.PortNo, eFct.ResetPort, m_JobDef.SegLen, 0S)
          Else
            m_JobCtrl.State = eStates.Transfer
            SendCommand_112_1()
          End If
        End If

      ' After a reset the port is closed, and the close reply reopens it through the ReOpenPort
      ' state.
      Case eStates.ResetPort
        m_JobCtrl.State = eStates.ReOpenPort
        SendCommand_111(m_JobDef.PortNo, eFct.PortClosed, m_JobDef.SegLen, 0S)

      Case eStates.ReOpenPort
        m_JobCtrl.State = eStates.OpenPort
        SendCommand_111(m_JobDef.PortNo, eFct.OpenPort, m_JobDef.SegLen, 0S)

      ' The close-request reply is followed by a 111 PortClosed telegram; its reply raises
      ' JobFinished(Success).
      Case eStates.ClosePort
        m_JobCtrl.State = eStates.RaiseJobFinishEvent
        m_JobCtrl.FinishReason = eJobFinishedReason.Success
        SendCommand_111(m_JobDef.PortNo, eFct.PortClosed, m_JobDef.SegLen, 0S)


      Case eStates.Transfer

        If m_JobCtrl.CancelJob = True Then
          CancelJob(eJobFinishedReason.UserRequest)
          Exit Sub
        End If

        ' For ports other than 129, a finished transfer skips the close request and sends
        ' PortClosed directly.
        If NextTransfer(a_args) = False Then
          Select Case m_JobDef.PortNo
            Case 129
              m_JobCtrl.State = eStates.ClosePort
              SendCommand_112_Write(eFct.ReadyToClose, m_JobCtrl.DataString.Length \ 2, m_JobCtrl.DataString)
            Case Else
              m_JobCtrl.State = eStates.RaiseJobFinishEvent
              m_JobCtrl.FinishReason = eJobFinishedReason.Success
              SendCommand_111(m_JobDef.PortNo, eFct.PortClosed, m_JobDef.SegLen, 0S)
          End Select
        End If

    End Select

  End Sub
#End Region

#Region "Upload"
  ''' <summary>
  ''' Reads the values of all non-empty items among m_FunArgs 0 to 100 as one group; replies fill
  ''' each matching argument's Value.
  ''' </summary>
  Public Sub UploadConfigData()
    Dim l_ReqItems() As String = Nothing
    Dim idx As Integer = 0
    Dim idx1 As Integer = 0


    Do
      If m_FunArgs(idx1).CommunicationItem <> "" Then
        ReDim Preserve l_ReqItems(idx)
        l_ReqItems(idx) = m_FunArgs(idx1).CommunicationItem
        idx = idx + 1
      End If
      idx1 = idx1 + 1
    Loop Until idx1 > C_PARAMETERS_FOR_UPLOAD

    ' At least one scanned item must be non-empty, because l_ReqItems otherwise stays Nothing and
    ' reading its Length throws.
    m_ParameterCounter = l_ReqItems.Length
    m_Comm.openConnection()
    m_TransactionCounter.Reset()
    m_TransactionCounter.Add(l_ReqItems, CTransactionCounter.eTransactionType.ActualTransaction)
    m_Comm.readAsyncGroup(l_ReqItems)
    m_JobCtrl.State = eStates.CompleteUpload
  End Sub
#End Region

End Class
