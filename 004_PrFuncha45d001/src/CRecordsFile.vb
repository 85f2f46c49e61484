' Records device data into a chain of linked binary files and plays such chains back. While
' recording, CHBT_2 job events and a one-shot retry timer drive a small state machine. It uploads
' configuration and conversion data, then the empty spectrum, then reads analysis blocks one after
' another, appending each to the current file. Each file is a 186-byte header (info, device ID,
' counters) followed by data blocks. When a file reaches MaxBlocks analysis blocks, a forward link
' block is appended and a follow-on file starts with a back link and copies of the last setup
' blocks. For playback or append, the chain is first rebuilt by following link blocks both ways,
' and the query methods then reread the files and filter blocks by type.
Imports System.IO
Imports System.Timers

Imports MIDETRA.DTM.PrivateFunctions

Imports JALDETO.GUI

Friend Class CRecordsFile
    Inherits System.Windows.Forms.UserControl

    ' _________________________________________________________________
    '               constants / variables declaration part 
    Private Const CFG_PRMS_OFFSET As Int32 = 4
    ''' <summary>
    ''' Argument index ranges into a_args: configuration uses 4..45 (4+42 = 46), which is where the
    ''' conversion range starts; conversion uses 46..108 (46+63 = 109), where the HBT range starts;
    ''' HBT uses 109..120, ending at 121, the start of both port ranges. Indexes 0..3 lie below all
    ''' of these and feed the device-ID header section.
    ''' </summary>
    Private Const CFG_PRMS_NUM As Int32 = 42

    Private Const CONVERSION_PRMS_OFFSET As Int32 = 46
    Private Const CONVERSION_PRMS_NUM As Int32 = 63

    Private Const HBT_PRMS_OFFSET As Int32 = 109
    Private Const HBT_PRMS_NUM As Int32 = 12

    Private Const PORT_128_OFFSET As Int32 = 121
    Private Const PORT_128_NUM As Int32 = 17
    ''' <summary>
    ''' Last index of the port-128 range (121+17-1 = 137); its Value string is the empty-spectrum
    ''' payload used by AddBlockToFile and ExportData.
    ''' </summary>
    Private Const PORT_128_ESDATA As Int32 = 137

    Private Const EXPORT_ES_STRING As Int32 = 137


    Private Const PORT_130_OFFSET As Int32 = 121
    Private Const PORT_130_NUM As Int32 = 6

    ''' <summary>
    ''' Used as an index into a_args, not as a length: StartRecording reads the telegram data length
    ''' from a_args(128).
    ''' </summary>
    Private Const MAX_TEL_DATA_LEN As Int32 = 128

    '-----------------------------------------------------------------------------
    'structure of the file header
    '-----------------------------------------------------------------------------

    Private Const HEADER_INFO_SECTION_SIZE As Int32 = 64
    ''' <summary>
    ''' Holds four 24-byte strings (4*24 = 96): converter, sensor and HMI firmware versions and the
    ''' serial number.
    ''' </summary>
    Private Const HEADER_DEVICE_ID_SECTION_SIZE As Int32 = 96
    ''' <summary>
    ''' Counter values followed by an 18-character end marker written at offset 8 (8+18 = 26).
    ''' </summary>
    Private Const HEADER_RECORDING_DATA_SECTION_SIZE As Int32 = 26
    Private Const SIZE_ANALYSIS_BLOCK As Int32 = 1168
    ''' <summary>
    ''' Info at bytes 0..63, device ID at 64..159, counters at 160..185; hence the literal 160 used
    ''' for counter writes (64+96) and this total of 186 (160+26), where the first data block
    ''' starts.
    ''' </summary>
    Private Const FILE_HEADER_LENGTH As Int32 = 186
    ''' <summary>
    ''' Size of the per-block header whose field offsets eHeader_BLOCK lists.
    ''' </summary>
    Private Const BLOCK_HEADER_LENGTH As Int32 = 16

    ''' <summary>
    ''' One-shot timer (AutoReset is False) that retries the outstanding HBT request after a broken
    ''' connection; System.Timers.Timer raises Elapsed on a worker thread.
    ''' </summary>
    Private WithEvents m_Timer As System.Timers.Timer

    ''' <summary>
    ''' True only while a recording runs; TimeElapsed does nothing when False, so Close and
    ''' StopRecording clear it before cancelling the HBT job.
    ''' </summary>
    Private m_RestoreTransactions As Boolean = False


    ''' <summary>
    ''' Device communication engine; its JobFinished event advances the recording state machine.
    ''' </summary>
    Private WithEvents m_HBT As New CHBT_2


    ''' <summary>
    ''' Telegram data length passed to every ReadPort128 and ReadPort130 request.
    ''' </summary>
    Private m_TelDataLen As Byte

    ''' <summary>
    ''' Player after OpenRecords, Recorder between StartRecording and StopRecording or Close; it
    ''' blocks a second start and keeps OpenRecords from replacing a session that is being written.
    ''' </summary>
    Private m_RecMode As eRecorderMode = eRecorderMode.NotActive
    ''' <summary>
    ''' Names the outstanding HBT request, so JobFinished knows how to store its result and
    ''' TimeElapsed knows which request to reissue.
    ''' </summary>
    Private m_RecState As eRecorderState = eRecorderState.Initial

    ''' <summary>
    ''' One entry per file of the session, oldest first; while recording, the last entry is the file
    ''' being written.
    ''' </summary>
    Private m_FileInfo() As T_FILE_INFO
    ''' <summary>
    ''' Set by BuildSessionInfo when a file of the chain is unreadable or the links between files
    ''' disagree.
    ''' </summary>
    Private m_SessionInvalid As Boolean
    ''' <summary>
    ''' Analysis blocks per file before WriteToFile rolls over to a new file.
    ''' </summary>
    Private m_MaxDataBlocks As Integer
    ''' <summary>
    ''' Directory part of the given file name, trailing separator included, prefixed to every file
    ''' name held in m_FileInfo.
    ''' </summary>
    Private m_FileDir As String
    ''' <summary>
    ''' File name without directory of the first file; GetNextFileName derives follow-on names from
    ''' it.
    ''' </summary>
    Private m_BasicFileName As String
    Private m_RecordedDataBlocks As Int32
    Private m_WritePosition As Int32
    Private m_ReadPosition As Int32

    ''' <summary>
    ''' Per-file state: the open stream while writing, the neighbour names read from or written as
    ''' link blocks, and record counts per block type.
    ''' </summary>
    Private Structure T_FILE_INFO

        Dim Stream As FileStream
        Dim Length As Int64
        Dim Invalid As Boolean
        Dim FileName As String
        Dim PreviousFileName As String
        Dim NextFileName As String
        Dim ConfigurationData As T_RECORD_INFO
        Dim ConversionData As T_RECORD_INFO
        Dim AnalysisData As T_RECORD_INFO
        Dim CommentData As T_RECORD_INFO
        Dim EmptySpectrumData As T_RECORD_INFO

        ''' <summary>
        ''' Resets every field; Invalid becomes True here, whereas a New structure starts with
        ''' Invalid False.
        ''' </summary>
        Public Sub Clear()

            Stream = Nothing

            Length = 0
            Invalid = True
            FileName = ""
            PreviousFileName = ""
            NextFileName = ""

            ResetRecord(ConfigurationData)
            ResetRecord(ConversionData)
            ResetRecord(AnalysisData)
            ResetRecord(CommentData)
            ResetRecord(EmptySpectrumData)

        End Sub

        ''' <summary>
        ''' Zero counts, and both timestamps collapse to the current time, so an empty range still
        ''' has a defined span.
        ''' </summary>
        Private Sub ResetRecord(ByRef a_rec As T_RECORD_INFO)

            a_rec.RecordsNum = 0
            a_rec.FirstIndex = 0
            a_rec.FirstTimeStamp = Date.Now
            a_rec.LastTimeStamp = a_rec.FirstTimeStamp

        End Sub

        ''' <summary>
        ''' Counts one more record; only the first record of an empty range sets FirstTimeStamp.
        ''' Example: records at 10:00 and 10:05 give RecordsNum 2, First 10:00, Last 10:05.
        ''' </summary>
        Public Overloads Sub UpdateRecordsInfo(ByRef a_RecInfo As T_RECORD_INFO, ByVal a_TimeStamp As Date)

            If a_RecInfo.RecordsNum = 0 Then a_RecInfo.FirstTimeStamp = a_TimeStamp
            a_RecInfo.RecordsNum += 1
            a_RecInfo.LastTimeStamp = a_TimeStamp

        End Sub
        ''' <summary>
        ''' Routes a parsed block to the counter for its type; link blocks and unknown ids are not
        ''' counted, so RecordsNum covers payload blocks only.
        ''' </summary>
        Public Overloads Sub UpdateRecordsInfo(ByVal a_DataBlock As CRecordsDataBlock)
            With a_DataBlock
                Select Case a_DataBlock.BlockId
                    Case CRecordsDataBlock.eBlockID.ConfigurationData
                        UpdateRecordsInfo(ConfigurationData, .TimeStamp)
                    Case CRecordsDataBlock.eBlockID.ConversionData
                        UpdateRecordsInfo(ConversionData, .TimeStamp)
                    Case CRecordsDataBlock.eBlockID.EmptySpectrumData
                        UpdateRecordsInfo(EmptySpectrumData, .TimeStamp)
                    Case CRecordsDataBlock.eBlockID.AnalisisData
                        UpdateRecordsInfo(AnalysisData, .TimeStamp)
                    Case CRecordsDataBlock.eBlockID.CommentData
                        UpdateRecordsInfo(CommentData, .TimeStamp)
                    Case CRecordsDataBlock.eBlockID.LinkData
                    Case Else
                End Select
            End With
        End Sub

    End Structure
    ''' <summary>
    ''' FirstIndex is the session-wide index of the file's first record of this type, the sum of
    ''' RecordsNum over all earlier files.
    ''' </summary>
    Private Structure T_RECORD_INFO
        Dim FirstIndex As Int32
        Dim RecordsNum As Int32
        Dim FirstTimeStamp As DateTime
        Dim LastTimeStamp As DateTime
    End Structure


    ''' <summary>
    ''' Decoded header values; Counters hold running totals for the whole session, not for one file.
    ''' </summary>
    Private m_HeaderSection As T_HEADER_SECTION


    ''' <summary>
    ''' Encoded header sections exactly as written to bytes 0..63, 64..159 and 160..185 of a file.
    ''' </summary>
    Private m_HeaderInfo(HEADER_INFO_SECTION_SIZE - 1) As Byte
    Private m_HeaderDeviceID(HEADER_DEVICE_ID_SECTION_SIZE - 1) As Byte
    Private m_HeaderCounters(HEADER_RECORDING_DATA_SECTION_SIZE - 1) As Byte

    ''' <summary>
    ''' Last encoded configuration, conversion and empty-spectrum blocks; OpenRecordingFile replays
    ''' them at the start of every follow-on file.
    ''' </summary>
    Private m_ConfigDataBlock() As Byte
    Private m_ConversionDataBlock() As Byte
    Private m_EmptySpectrumDataBlock() As Byte

    ''' <summary>
    ''' Caches for NumericalData(idx) and TimeStamps(idx), rebuilt whenever their length no longer
    ''' equals Count().
    ''' </summary>
    Private m_NumericalData() As CDeviceTrendStructures.SNumericalData
    Private m_TimeStamps() As DateTime

    ''' <summary>
    ''' One entry per connection outage while recording; ReStartTimer opens an entry and JobFinished
    ''' sets its ConnectedTime on the next success.
    ''' </summary>
    Private m_DisConnectionInfo() As T_DISCONNECT_INFO
    ''' <summary>
    ''' True while jobs succeed; False from the first broken connection until the next successful
    ''' job.
    ''' </summary>
    Private m_DeviceConnected As Boolean = False

    ''' <summary>
    ''' Byte offsets inside the 16-byte block header: id at 0, milliseconds at 2, date at 6, data
    ''' length at 10, bytes 12..15 unused.
    ''' </summary>
    Private Enum eHeader_BLOCK
        BlockIdentification = 0
        TimeStamp_ms = 2
        TimeStamp_Date = 6
        DataLength = 10
        Unused = 12
    End Enum

    Private Enum eRecorderMode
        NotActive
        Recorder
        Player
    End Enum

    ''' <summary>
    ''' With upload the order is UploadingDataSet, UploadingEmptySpectrum, then ReadingAnalysisData
    ''' for the rest of the session; Initial means there is no request to restore.
    ''' </summary>
    Private Enum eRecorderState
        Initial
        UploadingDataSet
        UploadingEmptySpectrum
        ReadingAnalysisData
    End Enum


    ''' <summary>
    ''' Stored in the info section with widths of 16, 32 and 16 bytes at offsets 0, 16 and 48.
    ''' </summary>
    Public Structure T_HEADER_InfoSection

        Dim FileIdentification As String
        Dim FileComment As String
        Dim DeviceDecription As String

    End Structure
    Public Structure T_HEADER_DeviceId

        Dim FirmwareVersionConverter As String
        Dim FirmwareVersionSensor As String
        Dim FirmwareVersionHMI As String
        Dim ConvertSerNum As String

    End Structure
    ''' <summary>
    ''' Session block counts kept as Short; in append mode StartRecording sums them with CShort,
    ''' which throws OverflowException above 32767, and its Try turns that into a False result.
    ''' </summary>
    Public Structure T_HEADER_RecDataSection

        Dim ConfigDataBlockNum As Short
        Dim ConversionDataBlockNum As Short
        Dim EmptySpectrumDataBlockNum As Short
        Dim AnalysisDataBlockNum As Short
        Dim CommentDataBlockNum As Short
        Dim Reserved() As Byte

    End Structure
    Public Structure T_HEADER_SECTION

        Dim Info As T_HEADER_InfoSection
        Dim DeviceId As T_HEADER_DeviceId
        Dim Counters As T_HEADER_RecDataSection

    End Structure

    ''' <summary>
    ''' Wall-clock span of one outage; ReStartTimer sets both times to the moment of the break.
    ''' </summary>
    Public Structure T_DISCONNECT_INFO

        Dim ConnectedTime As DateTime
        Dim DisConnectedTime As DateTime

    End Structure

    ''' <summary>
    ''' Sets default header texts and a 3000-block file limit. m_FileInfo gets one blank entry so
    ''' FileName and Count work before any file is opened, and the timer is one-shot so each broken
    ''' connection schedules a single retry.
    ''' </summary>
    Public Sub New()

        ReDim m_FileInfo(0)
        With m_FileInfo(0)
            .FileName = ""
            .PreviousFileName = ""
            .NextFileName = ""
        End With


        With m_HeaderSection.Info

            .FileIdentification = "RADAR  DATA 1.00"
            .FileComment = "Recording file"
            .DeviceDecription = "RADAR DEVICE"

        End With
        With m_HeaderSection.Counters

            .ConfigDataBlockNum = 0
            .ConversionDataBlockNum = 0
            .EmptySpectrumDataBlockNum = 0
            .AnalysisDataBlockNum = 0
            .CommentDataBlockNum = 0

        End With

        m_MaxDataBlocks = 3000

        m_Timer = New System.Timers.Timer
        m_Timer.AutoReset = False

    End Sub

    ' _________________________________________________________________
    Public ReadOnly Property FileName() As String
        Get
            ' Name without directory of the first file of the session.
            Return m_FileInfo(0).FileName
        End Get
    End Property


    ' _________________________________________________________________
    Public ReadOnly Property ReadFirmwareVersionConverter() As String
        Get
            ' In VB a string compares equal to Nothing when it is Nothing or empty, so both cases
            ' return a single space.
            If (Not m_HeaderSection.DeviceId.FirmwareVersionConverter = Nothing) Then
                Return (m_HeaderSection.DeviceId.FirmwareVersionConverter)
            Else
                Return " "
            End If
        End Get
    End Property

    Public ReadOnly Property ReadFirmwareVersionSensor() As String
        Get
            Return (m_HeaderSection.DeviceId.FirmwareVersionSensor)
        End Get
    End Property
    ' _________________________________________________________________
    Public ReadOnly Property ReadFirmwareVersionHMI() As String
        Get
            Return (m_HeaderSection.DeviceId.FirmwareVersionHMI)
        End Get
    End Property
    ' _________________________________________________________________
    Public ReadOnly Property ReadDeviceSerialNumber() As String
        Get
            Return (m_HeaderSection.DeviceId.ConvertSerNum)
        End Get
    End Property


    ''' <summary>
    ''' Truncated to 16 characters, the width FileHeader_UpdateFileInfo gives this field.
    ''' </summary>
    Public Property FileId() As String
        Get
            Return m_HeaderSection.Info.FileIdentification
        End Get
        Set(ByVal Value As String)
            If Value.Length > 16 Then
                Value = Value.Substring(0, 16)
            End If
            m_HeaderSection.Info.FileIdentification = Value
        End Set
    End Property
    ''' <summary>
    ''' Truncated to 32 characters to fit bytes 16..47 of the info section.
    ''' </summary>
    Public Property FileComment() As String
        Get
            Return m_HeaderSection.Info.FileComment
        End Get
        Set(ByVal Value As String)
            If Value.Length > 32 Then
                Value = Value.Substring(0, 32)
            End If
            m_HeaderSection.Info.FileComment = Value
        End Set
    End Property
    ''' <summary>
    ''' Truncated to 16 characters to fit bytes 48..63 of the info section.
    ''' </summary>
    Public Property DeviceDescription() As String
        Get
            Return m_HeaderSection.Info.DeviceDecription
        End Get
        Set(ByVal Value As String)
            If Value.Length > 16 Then
                Value = Value.Substring(0, 16)
            End If
            m_HeaderSection.Info.DeviceDecription = Value
        End Set
    End Property

    ''' <summary>
    ''' Rollover limit read by WriteToFile after each write, so a change takes effect on the next
    ''' write.
    ''' </summary>
    Public Property MaxBlocks() As Integer
        Get
            Return m_MaxDataBlocks
        End Get

        Set(ByVal Value As Integer)
            m_MaxDataBlocks = Value
        End Set
    End Property

    ' _________________________________________________________________
    Public Function Close() As Boolean

        ' Cleared first so a pending timer retry cannot reissue a request after the HBT job is
        ' cancelled and closed.
        m_RestoreTransactions = False
        m_HBT.CancelJob(CHBT_2.eJobFinishedReason.UserRequest)
        m_HBT.Close()

        Select Case m_RecMode

            Case eRecorderMode.Player

            Case eRecorderMode.Recorder

            Case eRecorderMode.NotActive


        End Select

        ' Closes every stream still held, ignoring errors; entries whose Stream is Nothing are
        ' skipped. The method returns True in all cases.
        Try
            If (Not m_FileInfo Is Nothing) Then
                For Each fi As T_FILE_INFO In m_FileInfo
                    If (Not fi.Stream Is Nothing) Then
                        fi.Stream.Close()
                    End If
                Next
            End If
        Catch ex As Exception
        End Try

        m_RecMode = eRecorderMode.NotActive
        Return True
    End Function

    ' _________________________________________________________________
    Public Function StartRecording(ByVal a_AppendToFile As Boolean, ByVal a_WithUploading As Boolean, ByVal a_FileName As String,
                                   ByVal a_FileHeaderInfo() As String, ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
        ' Only Recorder mode is refused here; a recording may start while records are open in
        ' Player mode.
        If m_RecMode = eRecorderMode.Recorder Then Return False
        ' Marked connected so the first successful job does not try to complete a disconnection
        ' entry that does not exist yet.
        m_DeviceConnected = True
        ' The value must fit a Byte; this parse sits outside the Try, so a value above 255 throws
        ' to the caller.
        m_TelDataLen = Byte.Parse(a_args(MAX_TEL_DATA_LEN).IntValue.ToString)
        ' Guarantees three entries; missing ones are Nothing and become empty strings below. The
        ' resize creates a new array held only by the local parameter.
        ReDim Preserve a_FileHeaderInfo(2)
        FileId = If(a_FileHeaderInfo(0), "")
        FileComment = If(a_FileHeaderInfo(1), "")
        DeviceDescription = If(a_FileHeaderInfo(2), "")
        Try
            ' Example: C:\rec\run.dat gives basic name run.dat and directory C:\rec\.
            m_BasicFileName = Path.GetFileName(a_FileName)
            m_FileDir = a_FileName.Replace(m_BasicFileName, "")
        Catch ex As Exception
            Return False
        End Try

        ' Counters restart at zero; in append mode they are rebuilt from the existing files below.
        With m_HeaderSection.Counters

            .ConfigDataBlockNum = 0
            .ConversionDataBlockNum = 0
            .EmptySpectrumDataBlockNum = 0
            .AnalysisDataBlockNum = 0
            .CommentDataBlockNum = 0

        End With


        Try
            ' New session: one fresh entry and a new file named after m_BasicFileName, truncated
            ' if it already exists.
            If a_AppendToFile = False Then
                ReDim m_FileInfo(0)
                m_FileInfo(0).Clear()

                OpenRecordingFile(0)

            Else
                ' Append: rebuilds the whole chain from the given file by following link blocks in
                ' both directions.
                m_FileInfo = BuildSessionInfo(a_FileName)

                ' A broken chain is reported and recording is refused; passing Nothing makes the
                ' dialog a plain error message without a choice.
                If m_SessionInvalid = True Then
                    ShowInfoAboutCorruptedFilesAndContinue(Nothing, a_env)
                    Return False
                End If

                ' Totals over all files become the session counters; e.g. two files with 3000 and
                ' 250 analysis blocks give AnalysisDataBlockNum 3250.
                For Each fi As T_FILE_INFO In m_FileInfo
                    m_HeaderSection.Counters.ConfigDataBlockNum += CShort(fi.ConfigurationData.RecordsNum)
                    m_HeaderSection.Counters.ConversionDataBlockNum += CShort(fi.ConversionData.RecordsNum)
                    m_HeaderSection.Counters.EmptySpectrumDataBlockNum += CShort(fi.EmptySpectrumData.RecordsNum)
                    m_HeaderSection.Counters.AnalysisDataBlockNum += CShort(fi.AnalysisData.RecordsNum)
                    m_HeaderSection.Counters.CommentDataBlockNum += CShort(fi.CommentData.RecordsNum)
                Next
                ' Only the newest file is reopened, positioned at its end so new blocks follow the
                ' existing ones.
                With m_FileInfo(m_FileInfo.Length - 1)
                    Dim fn As String = m_FileDir + .FileName
                    .Stream = New FileStream(fn, FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite)
                    .Stream.Position = .Stream.Length
                End With
            End If

            ' Encodes the header texts into m_HeaderInfo; they reach disk through
            ' LoadInitialBlocks, at rollover or in StopRecording.
            FileHeader_UpdateFileInfo()

            '.-------------------------------------------------------------------------------------------------
            'initialize the HBT module
            '.-------------------------------------------------------------------------------------------------
            m_HBT.Init(a_args, a_env, HBT_PRMS_OFFSET)

            ' With upload, the device parameters are read first and JobFinished writes the initial
            ' blocks when they arrive; without upload, a_args already holds them and they are
            ' written at once.
            If a_WithUploading = True Then
                '.-------------------------------------------------------------------------------------------------
                'initial scenario with the uploading of the device parameters
                '
                '   1. upload of the device configuration
                '   2. upload of the device conversion parameters
                '   3. upload of the emptyspectrum
                '   4. start of the timer and the transaction interaction state machine
                '.-------------------------------------------------------------------------------------------------

                m_HBT.UploadConfigData()

                ' JobFinished continues from this state when the configuration upload completes.
                m_RecState = eRecorderState.UploadingDataSet

            Else

                Dim dt As DateTime = DateTime.Now

                ' Writes header, device ID and the configuration, conversion and empty-spectrum
                ' blocks from a_args, all stamped with the same time.
                LoadInitialBlocks(True, True, True, dt, a_args)

                '.-------------------------------------------------------------------------------------------------
                'initiate the input state machine
                '
                '.-------------------------------------------------------------------------------------------------

                m_HBT.ReadPort130(PORT_130_OFFSET, CByte(&H0), 0, SIZE_ANALYSIS_BLOCK, 0, 0, 0, m_TelDataLen)

                ' From here every successful job appends one analysis block and requests the next.
                m_RecState = eRecorderState.ReadingAnalysisData

            End If

            ' Mode and restore flag are set only after all steps above succeeded.
            m_RecMode = eRecorderMode.Recorder
            m_RestoreTransactions = True
            Return True

        Catch ex As Exception
            ' On failure the newest stream is closed; mode returns to NotActive, while m_FileInfo
            ' keeps whatever entries were built.
            m_RecMode = eRecorderMode.NotActive
            If (Not m_FileInfo Is Nothing) AndAlso (Not m_FileInfo(m_FileInfo.Length - 1).Stream Is Nothing) Then m_FileInfo(m_FileInfo.Length - 1).Stream.Close()
            Return False
        End Try
    End Function

    ' _________________________________________________________________
    Public Function StopRecording() As Boolean

        ' Outside Recorder mode nothing is touched and False is returned.
        If m_RecMode <> eRecorderMode.Recorder Then Return False

        Try
            m_RestoreTransactions = False
            '.-------------------------------------------------------------------------------------------------
            'stopping the device configuration
            '.-------------------------------------------------------------------------------------------------
            m_HBT.CancelJob(CHBT_2.eJobFinishedReason.UserRequest)
            m_HBT.Close()

            ' update the file headers for the last file
            With m_FileInfo(m_FileInfo.Length - 1)

                ' Final header of the current file: texts at offset 0 and session totals at 160
                ' (64+96). The device-ID section is not rewritten; it was written when the file
                ' was started.
                FileHeader_UpdateFileInfo()
                .Stream.Position = 0
                .Stream.Write(m_HeaderInfo, 0, m_HeaderInfo.Length)

                FileHeader_UpdateHeaderCounters()
                .Stream.Position = 160
                .Stream.Write(m_HeaderCounters, 0, m_HeaderCounters.Length)

                ' Stream is set to Nothing so Close does not close it a second time.
                .Stream.Close()
                .Stream = Nothing

            End With
            m_RecMode = eRecorderMode.NotActive
            Return True

        Catch ex As Exception
            ' Even on failure the recorder leaves Recorder mode; the stream is closed with errors
            ' suppressed.
            m_RecMode = eRecorderMode.NotActive
            Try
                If (Not m_FileInfo(m_FileInfo.Length - 1).Stream Is Nothing) Then m_FileInfo(m_FileInfo.Length - 1).Stream.Close()
            Catch
            End Try
            Return False
        End Try

    End Function

    ' _________________________________________________________________
    Public Function OpenRecords(ByVal a_FileName As String, ByVal a_env As IAppEnvironment) As Boolean

        ' While recording, returns True without replacing m_FileInfo, which the recorder still
        ' writes through.
        If m_RecMode = eRecorderMode.Recorder Then Return True

        ' BuildSessionInfo also sets m_FileDir from a_FileName, which the stream below relies on.
        m_FileInfo = BuildSessionInfo(a_FileName)

        ' With an invalid chain the user may still continue. When the links disagree
        ' BuildSessionInfo returns Nothing, the dialog only reports the error, and False is
        ' returned.
        If m_SessionInvalid = True Then
            If ShowInfoAboutCorruptedFilesAndContinue(m_FileInfo, a_env) = False Then Return False
        End If

        ' Drops the timestamp cache of any earlier session; m_NumericalData is refilled below.
        m_TimeStamps = Nothing

        With m_FileInfo(0)

            Try
                ' Only the first file's header is read; header texts and device IDs of later files
                ' are not used.
                .Stream = New FileStream(m_FileDir + .FileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                .Stream.Position = 0

                ' Reads 64 and then 96 bytes back to back from offset 0, so the device ID comes
                ' from bytes 64..159.
                .Stream.Read(m_HeaderInfo, 0, m_HeaderInfo.Length)
                .Stream.Read(m_HeaderDeviceID, 0, m_HeaderDeviceID.Length)

                Dim rdb As New CRecordsDataBlock
                With rdb

                    ' Offsets and widths mirror FileHeader_UpdateFileInfo and
                    ' FileHeader_UpdateDeviceID, so recorded texts decode to the same fields.
                    .GetDataFromArr(Me.m_HeaderSection.Info.FileIdentification, m_HeaderInfo, 0, 16)
                    .GetDataFromArr(Me.m_HeaderSection.Info.FileComment, m_HeaderInfo, 16, 32)
                    .GetDataFromArr(Me.m_HeaderSection.Info.DeviceDecription, m_HeaderInfo, 48, 16)

                End With

                With rdb

                    .GetDataFromArr(Me.m_HeaderSection.DeviceId.FirmwareVersionConverter, m_HeaderDeviceID, 0, 24)
                    .GetDataFromArr(Me.m_HeaderSection.DeviceId.FirmwareVersionSensor, m_HeaderDeviceID, 24, 24)
                    .GetDataFromArr(Me.m_HeaderSection.DeviceId.FirmwareVersionHMI, m_HeaderDeviceID, 48, 24)
                    .GetDataFromArr(Me.m_HeaderSection.DeviceId.ConvertSerNum, m_HeaderDeviceID, 72, 24)

                End With

                .Stream.Close()

                ' Parses all analysis blocks of the session now, so later NumericalData(idx) calls
                ' are served from the cache.
                m_NumericalData = NumericalData()

            Catch ex As Exception
                ' The error is shown, yet the method still switches to Player and returns True.
                a_env.ShowMessage(ex.Message, " ", MessageBoxButtons.OK, MessageBoxIcon.Stop, MessageBoxDefaultButton.Button1)
                If (Not .Stream Is Nothing) Then .Stream.Close()
            End Try
        End With

        m_RecMode = eRecorderMode.Player

        Return True
    End Function

    ' _________________________________________________________________
    Public Function Count() As Integer
        ' Total analysis blocks over all files, from the per-file counts; during recording only
        ' the newest file's count grows, through AddBlockToFile.
        Dim NumOfRecs As Integer = 0
        If Not m_FileInfo Is Nothing Then
            For Each fi As T_FILE_INFO In m_FileInfo
                NumOfRecs += fi.AnalysisData.RecordsNum
            Next
        End If
        Return NumOfRecs
    End Function

    ' _________________________________________________________________
    Public Function TimeStamps() As DateTime()

        ' Nothing only when m_FileInfo is Nothing; with no analysis blocks GetDataBlocks yields an
        ' empty array, and so does this method.
        Dim TmStmArr() As DateTime = Nothing

        If Not m_FileInfo Is Nothing Then
            Dim dba() As CRecordsDataBlock
            ' Rereads every file of the session from disk on each call.
            dba = GetDataBlocks(CRecordsDataBlock.eBlockID.AnalisisData)
            If (dba Is Nothing) = False Then
                ReDim TmStmArr(dba.Length - 1)
                For i As Integer = 0 To TmStmArr.Length - 1
                    TmStmArr(i) = dba(i).TimeStamp
                Next
            End If
        End If

        Return TmStmArr

    End Function

    ' _________________________________________________________________
    Public Function TimeStamps(ByVal a_idx As Integer) As DateTime

        ' Refreshed when missing or when Count() changed, e.g. after a new analysis block was
        ' recorded.
        If m_TimeStamps Is Nothing Then
            m_TimeStamps = TimeStamps()
        ElseIf m_TimeStamps.Length <> Count() Then
            m_TimeStamps = TimeStamps()
        End If

        If (m_TimeStamps Is Nothing) = False Then
            ' Indexes at or past the end yield DateTime.MinValue instead of throwing.
            If m_TimeStamps.Length > a_idx Then
                Return m_TimeStamps(a_idx)
            Else
                Return DateTime.MinValue
            End If
        Else
            Return DateTime.MinValue
        End If


    End Function


    ' _________________________________________________________________
    Public Function CommentData() As String

        Dim cd As CRecordsDataBlock.T_COMMENT_DATA
        cd.TextString = ""

        If Not m_FileInfo Is Nothing Then
            Dim dba() As CRecordsDataBlock
            dba = GetDataBlocks(CRecordsDataBlock.eBlockID.CommentData)
            If (dba Is Nothing) = False Then
                For i As Integer = 0 To dba.Length - 1
                    ' The text of the first comment block that decodes is returned; without one
                    ' the result stays empty.
                    If dba(i).GetBlockData(cd) = True Then Exit For
                Next
            End If
        End If

        Return cd.TextString

    End Function

    ' _________________________________________________________________
    Public Function Configuration() As CDeviceTrendStructures.SConfiguration

        Dim cfg_new As New CDeviceTrendStructures.SConfiguration

        If (m_FileInfo Is Nothing) = False Then
            Dim dba() As CRecordsDataBlock
            dba = GetDataBlocks(CRecordsDataBlock.eBlockID.ConfigurationData)
            If (dba Is Nothing) = False Then
                For i As Integer = 0 To dba.Length - 1
                    If dba(i).GetBlockData(cfg_new) = True Then
                        Exit For
                    Else
                        ' A block that fails to decode resets cfg_new to its default before the
                        ' next block is tried, so with no decodable block the default structure is
                        ' returned.
                        cfg_new = Nothing
                    End If
                Next
            End If
        End If

        Return (cfg_new)

    End Function
    ' _________________________________________________________________
    Public Function Configuration(ByVal a_idx As Integer) As CDeviceTrendStructures.SConfiguration

        Dim cfg_new As New CDeviceTrendStructures.SConfiguration

        If (m_FileInfo Is Nothing) = False Then
            Dim dba() As CRecordsDataBlock
            dba = GetDataBlocks(CRecordsDataBlock.eBlockID.ConfigurationData)
            If (dba Is Nothing) = False Then
                ' a_idx counts configuration blocks across the whole session in file order; if it
                ' is out of range or the block does not decode, the function ends without Return
                ' and VB yields the default structure.
                If (dba.Length > a_idx) Then
                    If dba(a_idx).GetBlockData(cfg_new) = True Then
                        Return (cfg_new)
                    End If
                End If
            End If
        End If
    End Function

    Public Function Configuration(ByRef a_ConfigArr() As CDeviceTrendStructures.SConfiguration) As Boolean

        Dim cfg_new As New CDeviceTrendStructures.SConfiguration

        ' Collects every decodable configuration block, growing the array by one per hit and
        ' skipping blocks that fail; True when at least one was found, otherwise a_ConfigArr is
        ' Nothing.
        a_ConfigArr = Nothing
        If (m_FileInfo Is Nothing) = False Then
            Dim dba() As CRecordsDataBlock
            dba = GetDataBlocks(CRecordsDataBlock.eBlockID.ConfigurationData)
            If (dba Is Nothing) = False Then
                For i As Integer = 0 To dba.Length - 1
                    If dba(i).GetBlockData(cfg_new) = True Then
                        If (Not (a_ConfigArr Is Nothing)) Then
                            ReDim Preserve a_ConfigArr(a_ConfigArr.Length)
                        Else
                            ReDim a_ConfigArr(0)
                        End If
                        a_ConfigArr(a_ConfigArr.Length - 1) = cfg_new
                    End If
                Next
            End If
        End If
        If (Not (a_ConfigArr Is Nothing)) Then
            Return True
        Else
            Return False
        End If

    End Function

    Public Function ConfigurationAllBlocks() As CDeviceTrendStructures.SConfiguration()

        Dim cfg_new As New CDeviceTrendStructures.SConfiguration

        Dim a_ConfigArr() As CDeviceTrendStructures.SConfiguration = Nothing
        If (m_FileInfo Is Nothing) = False Then
            Dim dba() As CRecordsDataBlock
            dba = GetDataBlocks(CRecordsDataBlock.eBlockID.ConfigurationData)
            If (dba Is Nothing) = False Then
                For i As Integer = 0 To dba.Length - 1
                    If dba(i).GetBlockData(cfg_new) = True Then
                        If (Not (a_ConfigArr Is Nothing)) Then
                            ReDim Preserve a_ConfigArr(a_ConfigArr.Length)
                        Else
                            ReDim a_ConfigArr(0)
                        End If
                        a_ConfigArr(a_ConfigArr.Length - 1) = cfg_new
                    End If
                Next
            End If
        End If
        ' Same collection as the ByRef overload, returned directly; Nothing when no block decodes.
        ConfigurationAllBlocks = a_ConfigArr

    End Function
    ' _________________________________________________________________
    Public Function Conversion() As CDeviceTrendStructures.SConversion
        ' Mirrors Configuration(): the first decodable conversion block, or the default structure
        ' when none decodes.
        Dim cnv_new As New CDeviceTrendStructures.SConversion
        If (m_FileInfo Is Nothing) = False Then
            Dim dba() As CRecordsDataBlock
            dba = GetDataBlocks(CRecordsDataBlock.eBlockID.ConversionData)
            If (dba Is Nothing) = False Then
                For i As Integer = 0 To dba.Length - 1
                    If dba(i).GetBlockData(cnv_new) = True Then
                        Exit For
                    Else
                        cnv_new = Nothing
                    End If
                Next
            End If
        End If

        Return (cnv_new)

    End Function
    ' _________________________________________________________________
    Public Function Conversion(ByVal a_idx As Integer) As CDeviceTrendStructures.SConversion

        ' Same session-wide indexing and fall-through to the default structure as
        ' Configuration(a_idx).
        Dim cnv_new As New CDeviceTrendStructures.SConversion
        If (m_FileInfo Is Nothing) = False Then
            Dim dba() As CRecordsDataBlock
            dba = GetDataBlocks(CRecordsDataBlock.eBlockID.ConversionData)
            If (dba Is Nothing) = False Then
                If (dba.Length > a_idx) Then
                    If dba(a_idx).GetBlockData(cnv_new) = True Then
                        Return (cnv_new)
                    End If
                End If
            End If
        End If

    End Function
    ' _________________________________________________________________
    Public Overloads Function EmptySpectrum(ByRef a_arr() As Byte) As Boolean

        ' a_arr receives the raw payload of the first empty-spectrum block that decodes; the
        ' result tells whether any block did.
        Dim retval As Boolean = False

        If Not m_FileInfo Is Nothing Then
            Dim dba() As CRecordsDataBlock
            dba = GetDataBlocks(CRecordsDataBlock.eBlockID.EmptySpectrumData)
            If (dba Is Nothing) = False Then
                For i As Integer = 0 To dba.Length - 1
                    retval = dba(i).GetBlockData(a_arr)
                    If retval = True Then Exit For
                Next
            End If
        End If

        Return (retval)

    End Function
    ' _________________________________________________________________
    Public Overloads Function EmptySpectrum() As CDeviceTrendStructures.SEmptySpectrum

        ' Structured variant of the method above, with the same reset-to-default rule as
        ' Configuration().
        Dim cnv_new As New CDeviceTrendStructures.SEmptySpectrum

        If Not m_FileInfo Is Nothing Then
            Dim dba() As CRecordsDataBlock
            dba = GetDataBlocks(CRecordsDataBlock.eBlockID.EmptySpectrumData)
            If (dba Is Nothing) = False Then
                For i As Integer = 0 To dba.Length - 1
                    If dba(i).GetBlockData(cnv_new) = True Then
                        Exit For
                    Else
                        cnv_new = Nothing
                    End If
                Next
            End If
        End If

        Return (cnv_new)

    End Function
    ' _________________________________________________________________
    Public Function NumericalData() As CDeviceTrendStructures.SNumericalData()
        ' All or nothing: one analysis block that fails to decode makes the whole result Nothing,
        ' so a returned array has one entry per analysis block in the same order as TimeStamps().
        Dim numdata() As CDeviceTrendStructures.SNumericalData = Nothing
        If Not m_FileInfo Is Nothing Then
            Dim dba() As CRecordsDataBlock
            dba = GetDataBlocks(CRecordsDataBlock.eBlockID.AnalisisData)
            If (dba Is Nothing) = False Then
                ReDim numdata(dba.Length - 1)
                For i As Integer = 0 To numdata.Length - 1
                    If dba(i).GetBlockData(numdata(i)) = False Then
                        numdata = Nothing
                        Exit For
                    End If
                Next
            End If
        End If
        Return numdata
    End Function

    Public Function NumericalData(ByVal a_idx As Integer) As CDeviceTrendStructures.SNumericalData
        ' Cached like TimeStamps(idx); an index past the end, or a cache still Nothing after
        ' rebuilding, yields the default structure.
        If m_NumericalData Is Nothing Then
            m_NumericalData = NumericalData()
        ElseIf m_NumericalData.Length <> Count() Then
            m_NumericalData = NumericalData()
        End If
        If (m_NumericalData Is Nothing) = False Then
            If m_NumericalData.Length > a_idx Then Return m_NumericalData(a_idx)
        Else
            Return Nothing
        End If
    End Function

    Public Function AnalogSignal() As CDeviceTrendStructures.SAnalogSignal()

        Dim AnlgSgn() As CDeviceTrendStructures.SAnalogSignal = Nothing

        If Not m_FileInfo Is Nothing Then
            Dim dba() As CRecordsDataBlock
            dba = GetDataBlocks(CRecordsDataBlock.eBlockID.AnalisisData)
            If (dba Is Nothing) = False Then
                ReDim AnlgSgn(dba.Length - 1)
                For i As Integer = 0 To AnlgSgn.Length - 1
                    ' Unlike NumericalData, a failing block only leaves its own entry at the
                    ' default value, so the array length still equals the block count.
                    If dba(i).GetBlockData(AnlgSgn(i)) = False Then AnlgSgn(i) = Nothing
                Next
            End If
        End If

        Return (AnlgSgn)

    End Function

    ' _________________________________________________________________
    Public Function AnalogSignal(ByVal a_idx As Integer) As CDeviceTrendStructures.SAnalogSignal
        Dim allSignals() As CDeviceTrendStructures.SAnalogSignal
        Dim an_sgnl As CDeviceTrendStructures.SAnalogSignal

        ' Rebuilds the full array from disk on each call, so looping over indexes rereads the
        ' files once per index.
        allSignals = AnalogSignal()
        If ((allSignals Is Nothing) = False) AndAlso allSignals.Length >= (a_idx + 1) Then
            an_sgnl = allSignals(a_idx)
        Else
            an_sgnl = Nothing
        End If

        Return (an_sgnl)
    End Function

    ''' <summary>
    ''' Tells the user about a broken session. With Nothing it reports the base file name and
    ''' returns False; otherwise it lists every file marked Invalid in quotes in place of
    ''' $FILES_NAMES$ and asks Yes or No, defaulting to No. Only Yes returns True, and any error
    ''' returns False. Texts come from the translator dictionary in the application's language.
    ''' </summary>
    Private Function ShowInfoAboutCorruptedFilesAndContinue(ByVal a_FileInfo() As T_FILE_INFO, ByVal a_env As IAppEnvironment) As Boolean

        Dim IncorrectFiles As String = ""
        Dim myAppTranslate As New CJaldetoPrivateGUITranslator(a_env)
        myAppTranslate.AddDictionaryFile("PrFunc_ha45d001")
        myAppTranslate.RunTranslation(a_env.Language)

        Try

            With myAppTranslate
                If IsNothing(a_FileInfo) Then
                    a_env.ShowMessage(.GetEntry("RecFile_FileIsIncorrect") + "" + vbCrLf + m_BasicFileName, .GetEntry("RecFile_Caption"), MessageBoxButtons.OK, MessageBoxIcon.Stop, MessageBoxDefaultButton.Button1)
                    Return (False)
                End If
            End With
            For Each file_info As CRecordsFile.T_FILE_INFO In a_FileInfo
                If file_info.Invalid Then
                    IncorrectFiles = IncorrectFiles & ControlChars.Quote & file_info.FileName & ControlChars.Quote & vbCrLf
                End If
            Next
            With myAppTranslate
                Dim res As System.Windows.Forms.DialogResult = a_env.ShowMessage(.GetEntry("RecFile_ContinueWithIncorrectFiles").Replace("$FILES_NAMES$", IncorrectFiles), .GetEntry("RecFile_Caption"), MessageBoxButtons.YesNo, MessageBoxIcon.Stop, MessageBoxDefaultButton.Button2)
                If (res = System.Windows.Forms.DialogResult.Yes) Then
                    Return (True)
                Else
                    Return (False)
                End If
            End With

        Catch ex As Exception
            Return (False)
        End Try


    End Function
    ' _________________________________________________________________
    Private Function BuildFileInfo(ByVal a_FileName As String) As T_FILE_INFO
        ' Parses one file for its counts and link names. The file is valid only when the block
        ' walk from offset 186 ends exactly at the file length and found at least three valid
        ' blocks.
        Dim fi As New T_FILE_INFO
        Dim dba() As CRecordsDataBlock
        Dim fs As FileStream = Nothing
        Try

            With fi

                .Invalid = False
                .ConfigurationData.RecordsNum = 0
                .ConversionData.RecordsNum = 0
                .EmptySpectrumData.RecordsNum = 0
                .CommentData.RecordsNum = 0
                .AnalysisData.RecordsNum = 0

                ' A file that does not exist is marked Invalid.
                If File.Exists(a_FileName) Then

                    .FileName = Path.GetFileName(a_FileName)
                    fs = New FileStream(a_FileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                    .Length = fs.Length

                    Dim blockCount As Int32 = 0
                    ' Blocks follow the 186-byte header back to back; each valid block advances
                    ' the offset by its own length and adds to the per-type counts.
                    Dim blockOffset As Int32 = FILE_HEADER_LENGTH
                    Do
                        ReDim Preserve dba(blockCount)
                        dba(blockCount) = New CRecordsDataBlock

                        dba(blockCount).Init(fs, blockOffset)

                        ' The walk stops at the first block Init marks invalid; whether that point
                        ' is the end of the file is checked after the loop.
                        If dba(blockCount).IsBlockInvalid = False Then
                            .UpdateRecordsInfo(dba(blockCount))
                            dba(blockCount).OffsetInFile = blockOffset
                            blockOffset += dba(blockCount).BlockLength
                            blockCount += 1
                        Else
                            Exit Do
                        End If
                    Loop

                    ' Example: blocks of 100, 200 and 300 bytes sit at 186, 286 and 486, ending at
                    ' 786, which must equal fs.Length; trailing bytes that do not form a valid
                    ' block make the file Invalid.
                    If (blockOffset = fs.Length) Then
                        ' A first file starts with configuration, conversion and empty-spectrum
                        ' blocks and a follow-on file adds a link block before them, so fewer than
                        ' three valid blocks marks the file Invalid.
                        If (blockCount >= 3) Then
                            ' Drops the invalid entry that ended the walk, leaving the blockCount valid
                            ' blocks. When the first of them is a link block, it names the
                            ' previous file; when the last one is, it names the next file.
                            ReDim Preserve dba(dba.Length - 2)
                            Dim link_db As New CRecordsDataBlock.T_LINK_DATA
                            If dba(0).BlockId = CRecordsDataBlock.eBlockID.LinkData Then
                                dba(0).GetBlockData(link_db)
                                .PreviousFileName = link_db.FileName
                            Else
                                .PreviousFileName = ""
                            End If
                            If dba(dba.Length - 1).BlockId = CRecordsDataBlock.eBlockID.LinkData Then
                                dba(dba.Length - 1).GetBlockData(link_db)
                                .NextFileName = link_db.FileName
                            Else
                                .NextFileName = ""
                            End If
                        Else
                            .Invalid = True
                        End If
                    Else
                        .Invalid = True
                    End If
                Else
                    .Invalid = True
                End If

                fs.Close()

            End With


        Catch ex As Exception
            ' Any I/O or parse error marks the file Invalid; the stream is closed if it was
            ' opened.
            fi.Invalid = True
            If (Not fs Is Nothing) Then fs.Close()
        End Try
        Return (fi)
    End Function

    ' _________________________________________________________________
    Private Function BuildSessionInfo(ByVal a_FileName As String) As T_FILE_INFO()

        'This function analyzes a file with a given name and all related files as well. 
        Dim fn As String
        Dim fiarr() As T_FILE_INFO
        Dim i As Integer

        Dim PrevFileExist As Boolean = False
        Dim NextFileExist As Boolean = False

        Try

            ' Reset here; every failure below sets it again before returning.
            m_SessionInvalid = False
            fn = Path.GetFileName(a_FileName)

            ' Also sets m_FileDir, which all later file access in this class prefixes to file
            ' names.
            m_FileDir = a_FileName.Replace(fn, "")

            ReDim fiarr(0)
            ' Backward walk: fiarr(0) holds the oldest file found so far. If a valid file's
            ' previous file exists, the array grows by one and shifts up one slot, and the next
            ' pass overwrites slot 0 with that older file.
            Do
                fiarr(0) = BuildFileInfo(m_FileDir + fn)

                If (fiarr(0).Invalid = False) Then
                    fn = fiarr(0).PreviousFileName
                    ' The walk ends when the previous file is not on disk; an empty name gives a
                    ' path with no file, so a first file ends it too.
                    If File.Exists(m_FileDir + fn) = False Then
                        PrevFileExist = True
                    Else
                        ReDim Preserve fiarr(fiarr.Length)
                        ' Array.Copy handles overlapping source and destination, so entries 0..n-2
                        ' move to 1..n-1 intact.
                        Array.Copy(fiarr, 0, fiarr, 1, fiarr.Length - 1)
                    End If
                Else
                    ' An unreadable file stops the walk; the partial array is returned with
                    ' m_SessionInvalid set so callers can list the invalid entry.
                    m_SessionInvalid = True
                    Return (fiarr)
                End If

            Loop Until PrevFileExist = True


            ' Forward walk from the newest file found so far; it ends when the last file's
            ' NextFileName names no existing file.
            Do
                'within this loop we going up to find every other related file
                'and at the same time, add them to the array.
                If (fiarr(fiarr.Length - 1).Invalid = False) Then

                    fn = fiarr(fiarr.Length - 1).NextFileName
                    If File.Exists(m_FileDir + fn) = False Then
                        NextFileExist = True
                    Else
                        ReDim Preserve fiarr(fiarr.Length)
                        fiarr(fiarr.Length - 1) = BuildFileInfo(m_FileDir + fn)
                    End If
                Else
                    m_SessionInvalid = True
                    Return (fiarr)
                End If

            Loop Until NextFileExist = True

            'Let's check the sequence of the files and calculate the first
            ' index for each info structure.
            If fiarr.Length >= 2 Then
                For i = 0 To fiarr.Length - 2

                    ' Both directions must agree: file i must name i+1 as next and i+1 must name i
                    ' as previous; a mismatch discards the whole chain and returns Nothing.
                    If (fiarr(i).NextFileName <> fiarr(i + 1).FileName) Or (fiarr(i).FileName <> fiarr(i + 1).PreviousFileName) Then
                        m_SessionInvalid = True
                        Return (Nothing)
                    End If

                    ' Running sums give each file the session-wide index of its first record; e.g.
                    ' analysis counts 3000, 3000 and 40 give FirstIndex 0, 3000 and 6000.
                    fiarr(i + 1).ConfigurationData.FirstIndex = fiarr(i).ConfigurationData.FirstIndex + fiarr(i).ConfigurationData.RecordsNum
                    fiarr(i + 1).ConversionData.FirstIndex = fiarr(i).ConversionData.FirstIndex + fiarr(i).ConversionData.RecordsNum
                    fiarr(i + 1).EmptySpectrumData.FirstIndex = fiarr(i).EmptySpectrumData.FirstIndex + fiarr(i).EmptySpectrumData.RecordsNum
                    fiarr(i + 1).AnalysisData.FirstIndex = fiarr(i).AnalysisData.FirstIndex + fiarr(i).AnalysisData.RecordsNum
                    fiarr(i + 1).CommentData.FirstIndex = fiarr(i).CommentData.FirstIndex + fiarr(i).CommentData.RecordsNum

                Next
            End If

            Return (fiarr)

        Catch ex As Exception

            m_SessionInvalid = True
            Return (Nothing)

        End Try


    End Function

    ' _________________________________________________________________
    Private Overloads Function GetDataBlocks(ByVal a_FullFileName As String) As CRecordsDataBlock()

        Dim dba() As CRecordsDataBlock
        Dim fs As FileStream = Nothing
        ' Same block walk as BuildFileInfo without the length check; it returns every block up to
        ' the first one Init marks invalid.
        Dim blockOffset As Int32 = FILE_HEADER_LENGTH

        Dim blockCount As Int32 = 0

        Try

            fs = New FileStream(a_FullFileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)

            Do
                ReDim Preserve dba(blockCount)
                dba(blockCount) = New CRecordsDataBlock

                dba(blockCount).Init(fs, blockOffset)

                If dba(blockCount).IsBlockInvalid = False Then
                    dba(blockCount).OffsetInFile = blockOffset
                    blockOffset += dba(blockCount).BlockLength
                    blockCount += 1
                Else
                    Exit Do
                End If
            Loop
            fs.Close()

            ' Drops that final invalid entry; every returned block keeps its OffsetInFile.
            ReDim Preserve dba(dba.Length - 2)

        Catch ex As Exception
            ' Any error, a missing file included, yields Nothing.
            If (Not fs Is Nothing) Then fs.Close()
            GetDataBlocks = Nothing
            Return GetDataBlocks
        End Try

        Return (dba)

    End Function
    ' _________________________________________________________________
    Private Overloads Function GetDataBlocks(ByVal a_FullFileName As String, ByVal a_type As CRecordsDataBlock.eBlockID) As CRecordsDataBlock()

        Dim RetDBA(), dba() As CRecordsDataBlock
        Dim i, j As Integer
        RetDBA = Nothing
        i = 0
        j = 0

        ' Keeps blocks of the requested type in file order; Nothing when the file cannot be read
        ' or holds no such block.
        dba = GetDataBlocks(a_FullFileName)

        If (dba Is Nothing) = False Then
            For i = 0 To dba.Length - 1
                If dba(i).BlockId = a_type Then
                    ReDim Preserve RetDBA(j)
                    RetDBA(j) = dba(i)
                    j += 1
                End If
            Next
        End If

        GetDataBlocks = RetDBA

    End Function
    ' _________________________________________________________________
    Private Overloads Function GetDataBlocks(ByVal a_type As CRecordsDataBlock.eBlockID) As CRecordsDataBlock()
        Dim RetDBA() As CRecordsDataBlock
        Dim i, j, k As Integer

        Dim fileBlocks() As CRecordsDataBlock

        ' Starts as an empty array, so the result is never Nothing; files are visited in session
        ' order, giving indexes that match T_RECORD_INFO.FirstIndex. m_FileInfo must be set, which
        ' the public callers check first.
        ReDim RetDBA(-1)
        i = 0
        j = 0
        k = 0

        For i = 0 To m_FileInfo.Length - 1
            fileBlocks = GetDataBlocks(m_FileDir + m_FileInfo(i).FileName, a_type)
            If (fileBlocks Is Nothing) = False Then
                For j = 0 To fileBlocks.Length - 1
                    If fileBlocks(j).BlockId = a_type Then
                        ReDim Preserve RetDBA(k)
                        RetDBA(k) = fileBlocks(j)
                        k += 1
                    End If
                Next
            End If
        Next

        GetDataBlocks = RetDBA

    End Function

    ' _________________________________________________________________
    Private Function CloseRecordingFile(ByVal a_fi As T_FILE_INFO) As Boolean
        ' Closes the entry's stream and reports whether it had one; the structure arrives ByVal,
        ' so the Stream field held in m_FileInfo is not cleared.
        If (Not a_fi.Stream Is Nothing) Then
            a_fi.Stream.Close()
            CloseRecordingFile = True
        Else
            CloseRecordingFile = False
        End If
    End Function

    ' _________________________________________________________________
    Private Function OpenRecordingFile(ByVal a_idx As Int32) As Boolean
        ' Creates file a_idx of the session and grows m_FileInfo to a_idx+1 entries; WriteToFile
        ' passes the current length, so the new entry follows the closed file.
        Dim dbi As New CRecordsDataBlock
        Dim ldba() As Byte
        ReDim ldba(-1)

        Try

            If (m_FileInfo Is Nothing) = False Then

                ReDim Preserve m_FileInfo(a_idx)

                With m_FileInfo(a_idx)
                    .Clear()
                    If (a_idx = 0) Then

                        ' The first file takes m_BasicFileName unchanged; FileMode.Create
                        ' truncates an existing file of that name.
                        .FileName = GetNextFileName()
                        .Stream = New FileStream(m_FileDir + .FileName, FileMode.Create, FileAccess.ReadWrite, FileShare.ReadWrite)
                        ' Reserves the 186 header bytes, zero-filled, so blocks can be appended
                        ' after the header before its sections are filled in.
                        .Stream.SetLength(FILE_HEADER_LENGTH)
                        .Stream.Position = .Stream.Length - 1
                    Else
                        ' WriteToFile chose this name and already wrote it into the previous
                        ' file's closing link block, so both files name each other.
                        .FileName = m_FileInfo(a_idx - 1).NextFileName
                        .PreviousFileName = m_FileInfo(a_idx - 1).FileName

                        ' Same running sums as in BuildSessionInfo, so session-wide indexes
                        ' continue across the new file.
                        .ConfigurationData.FirstIndex = m_FileInfo(a_idx - 1).ConfigurationData.FirstIndex + m_FileInfo(a_idx - 1).ConfigurationData.RecordsNum
                        .ConversionData.FirstIndex = m_FileInfo(a_idx - 1).ConversionData.FirstIndex + m_FileInfo(a_idx - 1).ConversionData.RecordsNum
                        .EmptySpectrumData.FirstIndex = m_FileInfo(a_idx - 1).EmptySpectrumData.FirstIndex + m_FileInfo(a_idx - 1).EmptySpectrumData.RecordsNum
                        .CommentData.FirstIndex = m_FileInfo(a_idx - 1).CommentData.FirstIndex + m_FileInfo(a_idx - 1).CommentData.RecordsNum
                        .AnalysisData.FirstIndex = m_FileInfo(a_idx - 1).AnalysisData.FirstIndex + m_FileInfo(a_idx - 1).AnalysisData.RecordsNum

                        .Stream = New FileStream(m_FileDir + .FileName, FileMode.Create, FileAccess.ReadWrite, FileShare.Read)
                        .Stream.SetLength(FILE_HEADER_LENGTH)
                        ' The device ID is copied at once; the info and counter sections stay zero
                        ' until this file is rolled over or StopRecording writes them.
                        .Stream.Position = HEADER_INFO_SECTION_SIZE
                        .Stream.Write(m_HeaderDeviceID, 0, m_HeaderDeviceID.Length)

                        '.--------------------------------------------------------------------------
                        ' writing a LINK DATA BLOCK to the file ( to the end of the file)
                        '.--------------------------------------------------------------------------
                        .Stream.Position = FILE_HEADER_LENGTH
                        ' Back link naming the previous file; BuildFileInfo reads a first block of
                        ' this type as PreviousFileName.
                        dbi.Init(CRecordsDataBlock.eBlockID.LinkData, .PreviousFileName)
                        dbi.GetBlockData(ldba)
                        .Stream.Write(ldba, 0, ldba.Length)

                        ' Replaying the last configuration, conversion and empty-spectrum blocks
                        ' lets the file be decoded on its own and gives it the link plus three
                        ' blocks that BuildFileInfo checks for.
                        .Stream.Write(m_ConfigDataBlock, 0, m_ConfigDataBlock.Length)
                        .Stream.Write(m_ConversionDataBlock, 0, m_ConversionDataBlock.Length)
                        .Stream.Write(m_EmptySpectrumDataBlock, 0, m_EmptySpectrumDataBlock.Length)

                    End If
                End With
            Else
                Return False
            End If

        Catch ex As Exception
            Return False
        End Try
    End Function
    ' _________________________________________________________________
    Private Sub WriteToFile(ByVal a_FileOff As Int32, ByVal a_arr() As Byte)
        Dim dbo As New CRecordsDataBlock
        Dim linkBlock(-1) As Byte
        ' Any exception is passed on to the caller, so a write that fails is not lost quietly.
        Try
            ' A Nothing array is ignored; the target is the newest file in m_FileInfo.
            If a_arr Is Nothing Then Exit Sub
            With m_FileInfo(m_FileInfo.Length - 1)
                ' Int32.MaxValue means append at the end of the file; any other value is an
                ' absolute offset, such as 0, 64 or 160 for the header sections.
                If a_FileOff = Int32.MaxValue Then
                    .Stream.Position = .Stream.Length
                Else
                    .Stream.Position = a_FileOff
                End If
                .Stream.Write(a_arr, 0, a_arr.Length)
                .Stream.Flush()

                ' Rollover is checked after every write, header writes included. AddBlockToFile
                ' raises the analysis count before writing, so with MaxBlocks 3000 the 3000th
                ' block is written, then the link block, and the counter write that follows lands
                ' at offset 160 of the new file.
                If .AnalysisData.RecordsNum >= MaxBlocks Then '<--- Here you determine if the file is big enough
                    ' E.g. run.dat is followed by run-0001.dat, then run-0002.dat.
                    .NextFileName = GetNextFileName(.FileName)

                    ReDim linkBlock(-1)
                    dbo.Init(CRecordsDataBlock.eBlockID.LinkData, .NextFileName)
                    dbo.GetBlockData(linkBlock)
                    ' Forward link appended at the end; BuildFileInfo reads a last block of this
                    ' type as NextFileName.
                    .Stream.Write(linkBlock, 0, linkBlock.Length)

                    ' The closing header gets the texts and the session-wide totals so far.
                    FileHeader_UpdateFileInfo()
                    .Stream.Position = 0
                    .Stream.Write(m_HeaderInfo, 0, m_HeaderInfo.Length)

                    FileHeader_UpdateHeaderCounters()
                    .Stream.Position = 160
                    .Stream.Write(m_HeaderCounters, 0, m_HeaderCounters.Length)

                    .Stream.Close()
                    .Stream = Nothing

                    ' Opens the follow-on file as the new last entry; writes after this call go to
                    ' it.
                    OpenRecordingFile(m_FileInfo.Length)

                End If
            End With
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ' _________________________________________________________________
    Private Function GetNextFileName(Optional ByVal a_LastName As String = "") As String
        Dim BasicName As String = ""
        Dim Extension As String
        Dim NextName As String
        Dim NumStr As String = ""
        ' Without a last name the base name itself is used. Otherwise the last name's numeric
        ' suffix is counted up, skipping names that exist: for base run.dat, last name run.dat
        ' gives suffix 0 and so run-0001.dat; last name run-0001.dat gives 0001 and so
        ' run-0002.dat.
        If a_LastName = "" Then
            NextName = m_BasicFileName
        Else
            BasicName = Path.GetFileNameWithoutExtension(m_BasicFileName)
            Extension = Path.GetExtension(m_BasicFileName)
            a_LastName = Path.GetFileNameWithoutExtension(a_LastName).Replace(BasicName, "")
            If a_LastName = "" Then
                a_LastName = "0"
            Else
                a_LastName = a_LastName.Replace("-", "")
            End If

            ' If the suffix is not a number, the parse error is swallowed and NumStr stays empty,
            ' so the name becomes the base name, a hyphen and the extension.
            Try
                Dim Num As Integer = Int32.Parse(a_LastName)
                Do
                    Num += 1
                    NumStr = Num.ToString()
                    ' Pads to four digits; numbers with five or more digits keep their full width.
                    Do While NumStr.Length < 4
                        NumStr = "0" + NumStr
                    Loop
                Loop While (File.Exists(m_FileDir + BasicName + "-" + NumStr + Extension))
            Catch ex As Exception
            End Try

            NextName = BasicName + "-" + NumStr + Extension
        End If

        Return (NextName)
    End Function

    ' _________________________________________________________________
    Private Function AddBlockToFile(ByVal a_type As CRecordsDataBlock.eBlockID, ByVal a_TimeStamp As Date, ByVal a_args() As IFunctionArgument) As Boolean
        ' Builds configuration or conversion blocks from their a_args ranges and an empty-spectrum
        ' block from the string at PORT_128_ESDATA, keeping the bytes for replay into follow-on
        ' files. Counters grow in memory only; the caller writes m_HeaderCounters. Returns False
        ' for an invalid block or any other type.
        Dim dbo As New CRecordsDataBlock

        Select Case a_type
            Case CRecordsDataBlock.eBlockID.ConfigurationData

                dbo.Init(a_type, a_TimeStamp, a_args, CFG_PRMS_OFFSET)

                If dbo.IsBlockInvalid = True Then
                    'error
                    Return False
                Else
                    dbo.GetBlockData(m_ConfigDataBlock)
                    m_HeaderSection.Counters.ConfigDataBlockNum += 1
                    WriteToFile(Int32.MaxValue, m_ConfigDataBlock)
                End If

            Case CRecordsDataBlock.eBlockID.ConversionData

                dbo.Init(a_type, a_TimeStamp, a_args, CONVERSION_PRMS_OFFSET)

                If dbo.IsBlockInvalid = True Then
                    'error
                    Return False
                Else
                    dbo.GetBlockData(m_ConversionDataBlock)
                    m_HeaderSection.Counters.ConversionDataBlockNum += 1
                    WriteToFile(Int32.MaxValue, m_ConversionDataBlock)
                End If

            Case CRecordsDataBlock.eBlockID.EmptySpectrumData

                dbo.Init(a_type, a_TimeStamp, a_args(PORT_128_ESDATA).Value)

                If dbo.IsBlockInvalid = True Then
                    'error
                    Return False
                Else
                    dbo.GetBlockData(m_EmptySpectrumDataBlock)
                    m_HeaderSection.Counters.EmptySpectrumDataBlockNum += 1
                    WriteToFile(Int32.MaxValue, m_EmptySpectrumDataBlock)
                End If
            Case Else
                Return False
        End Select

    End Function
    ' _________________________________________________________________
    Private Function AddBlockToFile(ByVal a_type As CRecordsDataBlock.eBlockID, ByVal a_TimeStamp As Date, ByVal a_str As String) As Boolean

        ' Comment and link blocks are built from the string alone; empty-spectrum and analysis
        ' blocks also take the timestamp. Link blocks are written without touching any counter.
        Dim dbo As New CRecordsDataBlock
        Dim arr() As Byte
        ReDim arr(-1)

        Select Case a_type

            Case CRecordsDataBlock.eBlockID.CommentData, CRecordsDataBlock.eBlockID.LinkData

                dbo.Init(a_type, a_str)

                If dbo.IsBlockInvalid = True Then
                    'error
                    Return False
                Else
                    dbo.GetBlockData(arr)
                    If a_type = CRecordsDataBlock.eBlockID.CommentData Then m_HeaderSection.Counters.CommentDataBlockNum += 1
                    WriteToFile(Int32.MaxValue, arr)
                End If

            Case CRecordsDataBlock.eBlockID.EmptySpectrumData, CRecordsDataBlock.eBlockID.AnalisisData

                dbo.Init(a_type, a_TimeStamp, a_str)

                If dbo.IsBlockInvalid = True Then
                    'error
                    Return False
                Else

                    ' The empty-spectrum bytes are kept for replay, as in the other overload.
                    If a_type = CRecordsDataBlock.eBlockID.EmptySpectrumData Then
                        dbo.GetBlockData(m_EmptySpectrumDataBlock)
                        m_HeaderSection.Counters.EmptySpectrumDataBlockNum += 1
                        WriteToFile(Int32.MaxValue, m_EmptySpectrumDataBlock)
                    Else
                        dbo.GetBlockData(arr)
                        m_HeaderSection.Counters.AnalysisDataBlockNum += 1
                        With m_FileInfo(m_FileInfo.Length - 1)
                            ' The per-file count rises before the block is written so
                            ' WriteToFile's rollover check sees the new total.
                            .UpdateRecordsInfo(.AnalysisData, a_TimeStamp)
                            WriteToFile(Int32.MaxValue, arr)
                            ' Counters are rewritten after every analysis block, keeping the
                            ' header totals current while the recording runs.
                            FileHeader_UpdateHeaderCounters()
                            WriteToFile(160, m_HeaderCounters)
                        End With

                    End If

                End If

            Case Else
                Return False
        End Select

    End Function

    ' _________________________________________________________________
    Private Sub FileHeader_UpdateFileInfo()

        ' Encodes only into m_HeaderInfo; callers decide when and where it is written.
        Dim cfi As New CRecordsDataBlock

        With cfi

            .SetDataToArray(m_HeaderInfo, 0, FileId, 16)
            .SetDataToArray(m_HeaderInfo, 16, FileComment, 32)
            .SetDataToArray(m_HeaderInfo, 48, DeviceDescription, 16)

        End With

        cfi = Nothing

    End Sub
    ' _________________________________________________________________
    Private Sub FileHeader_UpdateDeviceID(ByVal a_args() As IFunctionArgument, ByVal a_off As Int32)

        ' Encodes four consecutive arguments from a_off into 24-byte slots, then decodes them back
        ' so the ReadFirmware and ReadDeviceSerialNumber properties report what was recorded.
        ' Callers pass 0, i.e. arguments 0..3.
        Dim cfi As New CRecordsDataBlock

        With cfi

            .SetDataToArray(m_HeaderDeviceID, 0, a_args(a_off + 0).Value, 24)
            .SetDataToArray(m_HeaderDeviceID, 24, a_args(a_off + 1).Value, 24)
            .SetDataToArray(m_HeaderDeviceID, 48, a_args(a_off + 2).Value, 24)
            .SetDataToArray(m_HeaderDeviceID, 72, a_args(a_off + 3).Value, 24)

            'update also the header section 
            .GetDataFromArr(m_HeaderSection.DeviceId.FirmwareVersionConverter, m_HeaderDeviceID, 0, 24)
            .GetDataFromArr(m_HeaderSection.DeviceId.FirmwareVersionSensor, m_HeaderDeviceID, 24, 24)
            .GetDataFromArr(m_HeaderSection.DeviceId.FirmwareVersionHMI, m_HeaderDeviceID, 48, 24)
            .GetDataFromArr(m_HeaderSection.DeviceId.ConvertSerNum, m_HeaderDeviceID, 72, 24)

        End With

        cfi = Nothing

    End Sub
    ' _________________________________________________________________
    Private Sub FileHeader_UpdateHeaderCounters()

        ' Rebuilds m_HeaderCounters from the session totals; errors are swallowed, leaving the
        ' buffer as far as it got.
        Dim dbo As New CRecordsDataBlock

        With dbo

            Try

                .SetDataToArray(m_HeaderCounters, 0, m_HeaderSection.Counters.ConfigDataBlockNum)
                .SetDataToArray(m_HeaderCounters, 2, m_HeaderSection.Counters.ConversionDataBlockNum)
                .SetDataToArray(m_HeaderCounters, 4, m_HeaderSection.Counters.EmptySpectrumDataBlockNum)
                .SetDataToArray(m_HeaderCounters, 4, m_HeaderSection.Counters.AnalysisDataBlockNum)
                .SetDataToArray(m_HeaderCounters, 6, m_HeaderSection.Counters.CommentDataBlockNum)
                ' End marker of 18 bytes from offset 8, filling the section to its 26 bytes.
                .SetDataToArray(m_HeaderCounters, 8, "Header Section End", 18)

            Catch ex As Exception

            End Try

        End With

    End Sub


    ' _________________________________________________________________
    Private Sub LoadInitialBlocks(ByVal a_cfg As Boolean, ByVal a_con As Boolean, ByVal a_es As Boolean, ByVal a_dt As DateTime, ByVal a_args() As IFunctionArgument)


        ' Header info goes to 0 and the device ID to 64 first, then the selected blocks are
        ' appended after 186, and the counters go to 160 last so they include the blocks just
        ' added.
        FileHeader_UpdateFileInfo()

        WriteToFile(0, m_HeaderInfo)

        ' In the upload path a_args is m_HBT.IFA, so the device ID comes from the uploaded values.
        FileHeader_UpdateDeviceID(a_args, 0)
        WriteToFile(HEADER_INFO_SECTION_SIZE, m_HeaderDeviceID)

        If a_cfg = True Then AddBlockToFile(CRecordsDataBlock.eBlockID.ConfigurationData, a_dt, a_args)
        If a_con = True Then AddBlockToFile(CRecordsDataBlock.eBlockID.ConversionData, a_dt, a_args)
        If a_es = True Then AddBlockToFile(CRecordsDataBlock.eBlockID.EmptySpectrumData, a_dt, a_args)

        FileHeader_UpdateHeaderCounters()
        WriteToFile(160, m_HeaderCounters)

    End Sub
    ''' <summary>
    ''' Raised after each analysis block is stored and the next read requested, so listeners can
    ''' fetch the new record through Count and the index accessors.
    ''' </summary>
    Public Event AnalysisBlockReadOut()
    Private Sub JobFinished(ByVal a_Reason As CHBT_2.eJobFinishedReason) Handles m_HBT.JobFinished

        ' Only a successful job advances the state machine; a broken connection schedules a retry
        ' of the same request, and any other reason drops to Initial, for which the timer reissues
        ' nothing.
        If (a_Reason = CHBT_2.eJobFinishedReason.Success) Then
            ' The first success after an outage completes the open disconnection entry.
            If m_DeviceConnected = False Then
                m_DeviceConnected = True
                m_DisConnectionInfo(m_DisConnectionInfo.Length - 1).ConnectedTime = DateTime.Now
            End If
            Select Case m_RecState

                ' The empty spectrum arrives as extracted text and is stored with the job's start
                ' time; analysis reads begin right after it.
                Case eRecorderState.UploadingEmptySpectrum

                    'add the empty spectrum data block to the file
                    '.-------------------------------------------------------------------------------------------------
                    AddBlockToFile(CRecordsDataBlock.eBlockID.EmptySpectrumData, m_HBT.ActionStartTime, m_HBT.ExtractedData)


                    '.-------------------------------------------------------------------------------------------------
                    'initiate the input state machine
                    '.-------------------------------------------------------------------------------------------------
                    m_HBT.ReadPort130(PORT_130_OFFSET, CByte(&H1), 0, SIZE_ANALYSIS_BLOCK, 0, 0, 0, m_TelDataLen)
                    m_RecState = eRecorderState.ReadingAnalysisData

                Case eRecorderState.UploadingDataSet

                    Dim dt As DateTime = DateTime.Now


                    ' Configuration and conversion come from the uploaded arguments; the empty
                    ' spectrum is not written here because it is requested next.
                    LoadInitialBlocks(True, True, False, dt, m_HBT.IFA)

                    '.-------------------------------------------------------------------------------------------------
                    'start uploading the empty spectrum data
                    ' .-------------------------------------------------------------------------------------------------
                    m_HBT.ReadPort128(PORT_128_OFFSET, CType(&H0, Byte), CType(&H0, Byte), m_TelDataLen)


                    m_RecState = eRecorderState.UploadingEmptySpectrum

                Case eRecorderState.ReadingAnalysisData

                    'update the records in the file
                    '.-------------------------------------------------------------------------------------------------
                    AddBlockToFile(CRecordsDataBlock.eBlockID.AnalisisData, m_HBT.ActionStartTime, m_HBT.ExtractedData)

                    '.-------------------------------------------------------------------------------------------------
                    'initiate the input state machine
                    ' .-------------------------------------------------------------------------------------------------
                    m_HBT.ReadPort130(PORT_130_OFFSET, CByte(&H1), 0, SIZE_ANALYSIS_BLOCK, 0, 0, 0, m_TelDataLen)
                    ' Raised after the next read is requested, so handlers run while that request
                    ' is pending.
                    RaiseEvent AnalysisBlockReadOut()

            End Select

        ElseIf (a_Reason = CHBT_2.eJobFinishedReason.ConnectionBroken) Then
            ReStartTimer()
        Else
            m_RecState = eRecorderState.Initial
        End If

    End Sub
    Private Sub TimeElapsed(ByVal a_Obj As Object, ByVal a_EventArgs As System.Timers.ElapsedEventArgs) Handles m_Timer.Elapsed

        ' Keeps the timer stopped while the retry is issued; ReStartTimer re-arms it on the next
        ' failure.
        m_Timer.Enabled = False

        ' Elapsed arrives on a worker thread, so the handler re-enters itself through Invoke on
        ' the control's thread, where the HBT requests are made.
        If Me.InvokeRequired Then

            Me.Invoke(New DelTimerElapsed(AddressOf TimeElapsed), New Object() {a_Obj, a_EventArgs})

        Else

            ' Reissues the request that was outstanding when the connection broke; Initial has
            ' nothing to retry.
            If m_RestoreTransactions = True Then

                Select Case m_RecState

                    Case eRecorderState.Initial

                    Case eRecorderState.UploadingEmptySpectrum
                        '.------------------------------------------------------------------------------------------------------
                        ' !!! Restart the uploading of the empty spectrum
                        '.------------------------------------------------------------------------------------------------------
                        m_HBT.ReadPort128(PORT_128_OFFSET, CType(&H0, Byte), CType(&H0, Byte), m_TelDataLen)

                    Case eRecorderState.UploadingDataSet
                        '.------------------------------------------------------------------------------------------------------
                        ' !!! Restart the uploading of the configuration data
                        '.------------------------------------------------------------------------------------------------------
                        m_HBT.UploadConfigData()

                    Case eRecorderState.ReadingAnalysisData
                        '.------------------------------------------------------------------------------------------------------
                        '!!! restart reading the analysis data
                        '.------------------------------------------------------------------------------------------------------
                        m_HBT.ReadPort130(PORT_130_OFFSET, CByte(&H1), 0, SIZE_ANALYSIS_BLOCK, 0, 0, 0, m_TelDataLen)

                End Select

            End If

        End If

    End Sub

    Private Sub ReStartTimer()

        With m_Timer

            ' Only the first break after a connected period opens a disconnection entry, stamped
            ' now in both fields; ConnectedTime is overwritten on the next success. Further breaks
            ' while disconnected only re-arm the timer.
            If (m_DeviceConnected = True) Then
                m_DeviceConnected = False
                If (Not m_DisConnectionInfo Is Nothing) Then
                    ReDim Preserve m_DisConnectionInfo(m_DisConnectionInfo.Length)
                Else
                    ReDim m_DisConnectionInfo(0)
                End If
                m_DisConnectionInfo(m_DisConnectionInfo.Length - 1).DisConnectedTime = DateTime.Now
                m_DisConnectionInfo(m_DisConnectionInfo.Length - 1).ConnectedTime = DateTime.Now
            End If
            ' Disabling, then enabling restarts the countdown, giving one retry 10000 ms (10 s)
            ' after the latest break.
            .Enabled = False
            .Interval = 10000
            .Enabled = True

        End With

    End Sub

    Private Delegate Sub DelTimerElapsed(ByVal a_Obj As Object, ByVal a_EventArgs As System.Timers.ElapsedEventArgs)

    ' _________________________________________________________________
    Public Function ExportData(ByVal a_FileName As String, ByVal a_FileHeaderInfo() As String, ByVal a_Comment As String, ByVal a_args() As IFunctionArgument) As Boolean

        ' Writes a one-file snapshot of the device data in a_args without the HBT;
        ' a_FileHeaderInfo needs at least three entries.
        FileId = a_FileHeaderInfo(0)
        FileComment = a_FileHeaderInfo(1)
        DeviceDescription = a_FileHeaderInfo(2)

        Try
            m_BasicFileName = Path.GetFileName(a_FileName)
            m_FileDir = a_FileName.Replace(m_BasicFileName, "")
        Catch ex As Exception
            Return False
        End Try

        ReDim m_FileInfo(0)
        m_FileInfo(0).Clear()
        ' Starts a new file named after a_FileName, truncating any existing one.
        OpenRecordingFile(0)

        Try
            ' Counters are set up front and written before the blocks; AddBlockToFile's later
            ' increments stay in memory, so the file header shows 1 for configuration and
            ' conversion.
            m_HeaderSection.Counters.ConfigDataBlockNum = 1
            m_HeaderSection.Counters.ConversionDataBlockNum = 1
            ' Empty spectrum and comment are counted only when their text is not empty.
            If (a_args(PORT_128_ESDATA).Value <> "") Then m_HeaderSection.Counters.EmptySpectrumDataBlockNum = 1
            If a_Comment <> "" Then m_HeaderSection.Counters.CommentDataBlockNum = 1

            FileHeader_UpdateFileInfo()

            WriteToFile(0, m_HeaderInfo)

            FileHeader_UpdateDeviceID(a_args, 0)
            WriteToFile(HEADER_INFO_SECTION_SIZE, m_HeaderDeviceID)

            FileHeader_UpdateHeaderCounters()
            WriteToFile(160, m_HeaderCounters)

            Dim dt As DateTime = DateTime.Now
            Dim cdb As New CRecordsDataBlock
            Dim ldba(-1) As Byte

            AddBlockToFile(CRecordsDataBlock.eBlockID.ConfigurationData, dt, a_args)
            AddBlockToFile(CRecordsDataBlock.eBlockID.ConversionData, dt, a_args)

            ' The empty-spectrum block is built here rather than through AddBlockToFile and is
            ' written only when it is valid.
            cdb.Init(CRecordsDataBlock.eBlockID.EmptySpectrumData, dt, a_args(PORT_128_ESDATA).Value)
            If cdb.IsBlockInvalid = False Then
                cdb.GetBlockData(m_EmptySpectrumDataBlock)
                WriteToFile(Int32.MaxValue, m_EmptySpectrumDataBlock)
            End If

            If a_Comment <> "" Then
                cdb.Init(CRecordsDataBlock.eBlockID.CommentData, a_Comment)
                cdb.GetBlockData(ldba)
                WriteToFile(Int32.MaxValue, ldba)
            End If

            'close the file
            m_FileInfo(m_FileInfo.Length - 1).Stream.Close()

        Catch ex As Exception
            ' Closes the file, then rethrows so the caller sees the error.
            If (Not m_FileInfo(m_FileInfo.Length - 1).Stream Is Nothing) Then m_FileInfo(m_FileInfo.Length - 1).Stream.Close()
            Throw
        End Try

        Return True

    End Function

End Class
