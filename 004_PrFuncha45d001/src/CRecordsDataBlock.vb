' Builds, parses and serializes the blocks of a recording data file. Each block is a 16-byte
' header (identifier, millisecond and day time stamp, data length, spare field) followed by a data
' portion whose layout depends on the identifier, all in BitConverter byte order. The Init
' overloads assemble header and data bytes from a byte array, a file stream, a string or an
' IFunctionArgument array, then hand them to CreateBlock, which checks the declared length against
' the block type and stores the header and a copy of the data portion. The typed GetBlockData
' overloads decode that data portion into configuration, conversion table, empty spectrum,
' numerical, analog signal, comment or link structures; GetBlockData(bytes) writes the whole block
' back out. m_BlockInvalid is the shared state that every reader checks first, and a failed Init
' leaves it True.
Option Strict On
Option Explicit On
Imports PrFunc_ha45d001.CRecordsDataBlock
Imports IKS.DTM.PrivateFunctions
Imports System

''' <summary>
''' An instance holds one block; each Init call overwrites the header and, when the bytes pass the
''' checks, the data portion of the previous block.
''' </summary>
Friend Class CRecordsDataBlock

    ''' <summary>
    ''' The header is 2 + 4 + 4 + 2 + 4 = 16 bytes, matching the eHeader_BLOCK offsets 0, 2, 6, 10
    ''' and 12.
    ''' </summary>
    Private Const BLOCK_HEADER_LENGTH As Int32 = 16
    Private Const SIZE_SNAPSHOT As Integer = 200
    Private Const SIZE_OSCILLOSCOPE As Integer = 500
    Private Const SIZE_OF_NUMERIC_AND_ANALOG_DATA As Integer = 160
    Private Const SIZE_SPECTRUM As Int32 = 1024
    ''' <summary>
    ''' The configuration data portion ends with a four-byte Single at offset 106, so 106 + 4 = 110;
    ''' CreateBlock rejects configuration blocks of any other length.
    ''' </summary>
    Private Const CONFIG_BLOCK_LENGTH As Int32 = 110
    ''' <summary>
    ''' Upper bound on conversion table points, checked by CreateBlock and the SConversion reader;
    ''' it also fixes the gap between the level and volume argument indexes in eConversionData.
    ''' </summary>
    Private Const MAXI_POINT_NUMBER_IN_CONVERSION_TABLE As Int32 = 30
    ''' <summary>
    ''' Values written to and read from the header's Int16 identification field; CreateBlock marks
    ''' any value not listed here as invalid.
    ''' </summary>
    Friend Enum eBlockID As Int32
        ConfigurationData = 0
        ConversionData = 1
        EmptySpectrumData = 2
        AnalisisData = 8
        CommentData = 16
        LinkData = 256
    End Enum

    Friend structure T_BLOCK
        dim Header As T_BLOCK_HEADER
        dim DataPortion() As Byte
    End structure

    ''' <summary>
    ''' Positions relative to a_off in the argument array passed to Init, so Tag is read from a_off
    ''' and MaxiStillwell from a_off + 41; the order must match the caller's argument layout, not
    ''' the byte layout of the block.
    ''' </summary>
    Friend Enum eCfgData As Int32
        Tag
        LengthUnit
        ConversionUnit
        DisplayLanguage
        DisplayLengthUnit
        DisplayVolumeUnit
        OutputFct
        OutputRange
        OutputErrorDelay
        MeasuringMode
        TankType
        AntennaType
        PipeEnable
        OverfillDetectionEnable
        MultipleReflectionEnable
        EmptySpectrumEnable
        PeakLostAlarm
        TemperatureAlarm
        OverfillAlarm
        MiniAmplitudeRequired
        MaxiAmplitudeRequired
        MiniPeakRequired
        TankHeight
        TimeConstant
        CurrentScale_Min
        CurrentScale_Max
        AntennaExtension
        DistancePiece
        BlockingDistance
        PipeDiameter
        PipeHeight
        TracingVelocity
        EpsilonRProduct
        CorrectionOffset
        CorrectionFactor
        OverfillDetectionThreshold
        MiniPlausibleWindow
        MiniSweepFrequency
        MaxiSweepFrequency
        MaxiTankHeight
        MiniStillwell
        MaxiStillwell


    End Enum
    ''' <summary>
    ''' Argument indexes relative to a_off: point count 0, level unit 1, volume unit 2, level values
    ''' 3 to 32, volume values 33 to 62, so a table of n points reads levels from 3 and volumes from
    ''' 33 whatever n is.
    ''' </summary>
    Private Enum eConversionData As Int32
        Points
        LevelUnit
        VolumeUnit
        LevelValues
        VolumeValues = LevelValues + MAXI_POINT_NUMBER_IN_CONVERSION_TABLE
    End Enum
    ''' <summary>
    ''' Byte offsets inside the 16-byte header: 0, 2, 6, 10 and 12.
    ''' </summary>
    Private Enum eHeader_BLOCK As Int32
        BlockIdentification
        TimeStamp_ms = BlockIdentification + 2
        TimeStamp_Date = TimeStamp_ms + 4
        DataLength = TimeStamp_Date + 4
        Unused = DataLength + 2
    End Enum
    ' Structure of data block header
    Friend Structure T_BLOCK_HEADER
        Dim BlockIdentification As Int16
        Dim TimeStamp_ms As Int32
        Dim TimeStamp_days As Int32
        Dim DataLength As Int16
        Dim Unused As Int32
    End Structure

    Friend Structure T_COMMENT_DATA
        Dim TextString As String
    End Structure

    Friend Structure T_LINK_DATA
        Dim FileName As String
    End Structure

    ' Converion table data block 
    Friend Structure T_CONVERSION_DATA
        Dim PointsNum As Int16
        Dim LengthUnit As Byte
        Dim VolumeUnit As Byte
        Dim Level() As Single
        Dim Volume() As Single
    End Structure

    Private m_RC As New CRawConv
    ''' <summary>
    ''' Starts True, so a new instance reports an invalid block, a BlockLength of 0 and the
    ''' ConfigurationData id until an Init call succeeds.
    ''' </summary>
    Private m_BlockInvalid As Boolean = True
    ' contains offset value of block from the start of recording data file
    Private m_StartOffsetInFile As Int32
    ''' <summary>
    ''' Filled by CreateBlock; the TimeStamp setters change its fields directly without touching the
    ''' data portion.
    ''' </summary>
    Private m_BlockHeader As T_BLOCK_HEADER
    ''' <summary>
    ''' Holds exactly DataLength bytes, allocated by CreateBlock; it stays Nothing until the first
    ''' block that passes the checks.
    ''' </summary>
    Private m_DataPortion() As Byte
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Only stored and returned here; the Init overloads take their own offset argument.
    ''' </summary>
    Friend Property OffsetInFile() As Int32
        Get
            Return m_StartOffsetInFile
        End Get
        Set(ByVal Value As Int32)
            m_StartOffsetInFile = Value
        End Set
    End Property

    ' True - block is empty (no data available), false - block data is ok
    Friend ReadOnly Property IsBlockInvalid() As Boolean
        Get
            Return m_BlockInvalid
        End Get
    End Property

    ' Represents block total length ( [header] + [data] )
    Friend ReadOnly Property BlockLength() As Int32
        Get
            ' Header plus data, e.g. a comment block with 5 text bytes gives 16 + 5 = 21.
            If (Not m_BlockInvalid) Then
                Return (BLOCK_HEADER_LENGTH + m_DataPortion.Length)
            Else
                Return 0
            End If
        End Get
    End Property

    ' Represents block identifier (see enumeration above)
    Friend ReadOnly Property BlockId() As eBlockID
        Get
            ' An invalid block reports ConfigurationData (0), so callers must check IsBlockInvalid
            ' before trusting the id.
            If Not m_BlockInvalid Then
                Return CType(m_BlockHeader.BlockIdentification, eBlockID)
            Else
                Return eBlockID.ConfigurationData
            End If
        End Get
    End Property

    Friend Property TimeStamp() As DateTime
        Get
            ' The date comes from the stored day and millisecond counts; see GetTimeStamp_Date.
            Return GetTimeStamp_Date(m_BlockHeader.TimeStamp_days, _
                m_BlockHeader.TimeStamp_ms)
        End Get
        Set(ByVal Value As DateTime)
            ' Only the header changes, so the next GetBlockData(bytes) call writes the new stamp
            ' with the old data portion.
            m_BlockHeader.TimeStamp_ms = GetTimeStamp_ms(Value)
            m_BlockHeader.TimeStamp_days = GetTimeStamp_days(Value)
        End Set
    End Property

    Friend Property TimeStamp_ms() As Int32
        Get
            Return Me.m_BlockHeader.TimeStamp_ms
        End Get
        Set(ByVal Value As Int32)
            Me.m_BlockHeader.TimeStamp_ms = Value
        End Set
    End Property

    Friend Property TimeStamp_days() As Int32
        Get
            Return Me.m_BlockHeader.TimeStamp_days
        End Get
        Set(ByVal Value As Int32)
            Me.m_BlockHeader.TimeStamp_days = Value
        End Set
    End Property

    ''' <summary>
    ''' Parses a block already in memory; all checks and the copy are done by CreateBlock.
    ''' </summary>
    Public Sub Init(ByVal a_arr() As Byte, ByVal a_Off As Int32)
        CreateBlock(a_arr, a_Off)
    End Sub

    ''' <summary>
    ''' Reads the 16-byte header at a_Off, takes the data length from it, grows the buffer and reads
    ''' that many data bytes behind the header, then parses the buffer from index 0; any exception,
    ''' such as a negative length in ReDim, leaves the block invalid.
    ''' </summary>
    Public Sub Init(ByVal fs As System.IO.FileStream, ByVal a_Off As Int32)
        Try
            Dim part() As Byte = New Byte(BLOCK_HEADER_LENGTH - 1) {}
            Dim data_length As Short
            fs.Position = a_Off
            fs.Read(part, 0, BLOCK_HEADER_LENGTH)
            ' Offset 10 is eHeader_BLOCK.DataLength.
            data_length = BitConverter.ToInt16(part, 10)
            ' ReDim Preserve keeps the header bytes already read; a data length of 110 gives a
            ' 126-byte buffer.
            ReDim Preserve part(BLOCK_HEADER_LENGTH + data_length - 1)
            fs.Position = a_Off + BLOCK_HEADER_LENGTH
            fs.Read(part, BLOCK_HEADER_LENGTH, data_length)
            CreateBlock(part, 0)

        Catch ex As Exception
            CreateBlock(Nothing, 0)
        End Try

    End Sub

    ''' <summary>
    ''' Builds a text block with the identifier given and the current local time as its stamp.
    ''' </summary>
    Public Sub Init( _
        ByVal a_BlockType As eBlockID, _
        ByVal a_str As String)
        Dim arr() As Byte
        Dim str_len As Int32
        Dim dt_Now As DateTime = DateTime.Now

        str_len = a_str.Length
        ' Upper bound 16 + str_len gives 17 + str_len bytes: header, text and one zero terminator,
        ' e.g. "abc" needs 20 bytes.
        ReDim Preserve arr( _
            BLOCK_HEADER_LENGTH + str_len)
        SetDataToArray(arr, eHeader_BLOCK.BlockIdentification, CShort(a_BlockType))
        SetDataToArray(arr, eHeader_BLOCK.TimeStamp_ms, GetTimeStamp_ms(dt_Now))
        SetDataToArray(arr, eHeader_BLOCK.TimeStamp_Date, GetTimeStamp_days(dt_Now))
        ' DataLength counts only the text, so CreateBlock copies str_len bytes and leaves the
        ' terminator out of the data portion.
        SetDataToArray(arr, eHeader_BLOCK.DataLength, CShort(str_len))
        ' With a_Len equal to the string length each character becomes one byte and no space
        ' padding is added.
        SetDataToArray(arr, BLOCK_HEADER_LENGTH, a_str, str_len)
        SetDataToArray(arr, BLOCK_HEADER_LENGTH + str_len, CByte(0))
        CreateBlock(arr, 0)
    End Sub

    ''' <summary>
    ''' Turns a string into an empty spectrum block (EmptySpectrumData) or, for any other
    ''' identifier, into the bytes produced by GetAD; a Nothing string or a False result from either
    ''' helper leaves the block invalid.
    ''' </summary>
    Public Sub Init(ByVal a_BlockType As eBlockID, _
                    ByVal a_TimeStamp As DateTime, _
                    ByVal a_str As String)
        Dim arr() As Byte
        Dim hb As New CHBT_2
        Dim hbArr() As Byte = New Byte() {}
        Try
            If a_str Is Nothing Then
                CreateBlock(Nothing, 0)
                Return
            End If

            If a_BlockType = eBlockID.EmptySpectrumData Then
                If a_str <> "" Then
                    If Not hb.GetES(hbArr, a_str) Then
                        CreateBlock(Nothing, 0)
                        Return
                    End If
                Else
                    ' An empty string gives 20 zero bytes, the minimum CreateBlock accepts for
                    ' EmptySpectrumData; the SEmptySpectrum reader still refuses such a block
                    ' because it needs at least 36 bytes.
                    hbArr = New Byte(19) {}
                End If
            Else
                If Not hb.GetAD(hbArr, a_str) Then
                    CreateBlock(Nothing, 0)
                    Return
                End If
            End If

            ' Header plus helper bytes, e.g. 20 bytes of spectrum data give a 36-byte array.
            ReDim arr(BLOCK_HEADER_LENGTH + (hbArr.Length) - 1)
            SetDataToArray(arr, eHeader_BLOCK.BlockIdentification, CShort(a_BlockType))
            SetDataToArray(arr, eHeader_BLOCK.TimeStamp_ms, GetTimeStamp_ms(a_TimeStamp))
            SetDataToArray(arr, eHeader_BLOCK.TimeStamp_Date, GetTimeStamp_days(a_TimeStamp))
            ' CShort throws an OverflowException above 32767 bytes, which the Catch turns into an
            ' invalid block.
            SetDataToArray(arr, eHeader_BLOCK.DataLength, CShort(hbArr.Length))
            Array.Copy(hbArr, 0, arr, BLOCK_HEADER_LENGTH, hbArr.Length)
            CreateBlock(arr, 0)
        Catch ex As Exception
            CreateBlock(Nothing, 0)
        End Try

    End Sub

    ''' <summary>
    ''' Builds a configuration or conversion block from a run of arguments starting at a_off;
    ''' EmptySpectrumData is passed to the string overload using the argument at a_off, and other
    ''' identifiers get a header with zero data length.
    ''' </summary>
    Public Sub Init(ByVal a_BlockType As eBlockID, _
                    ByVal a_TimeStamp As DateTime, _
                    ByVal a_args() As IFunctionArgument, _
                    ByVal a_off As Int32)

        Dim arr() As Byte
        Dim index As Int32
        Dim rc As New CRawConv
        Dim p_conv_len As Int32
        Try
            If (a_BlockType = eBlockID.EmptySpectrumData) Then
                Me.Init(eBlockID.EmptySpectrumData, a_TimeStamp, a_args(a_off).Value)
            Else
                ' The new array is all zeros, so DataLength stays 0 unless a Case below writes it.
                ReDim arr(BLOCK_HEADER_LENGTH - 1)
                SetDataToArray(arr, eHeader_BLOCK.BlockIdentification, CShort(a_BlockType))
                SetDataToArray(arr, eHeader_BLOCK.TimeStamp_ms, GetTimeStamp_ms(a_TimeStamp))
                SetDataToArray(arr, eHeader_BLOCK.TimeStamp_Date, GetTimeStamp_days(a_TimeStamp))

                Select Case a_BlockType
                    Case eBlockID.ConfigurationData
                        ' CONFIG_BLOCK_LENGTH is Int32, so the Int32 writer puts four bytes at
                        ' offsets 10 to 13; for 110 the upper two are zero, which leaves the first
                        ' half of the spare field zero.
                        SetDataToArray(arr, eHeader_BLOCK.DataLength, CONFIG_BLOCK_LENGTH)
                        ReDim Preserve arr(BLOCK_HEADER_LENGTH + CONFIG_BLOCK_LENGTH - 1)
                        ' The tag fills exactly 10 bytes, cut off if longer and padded with spaces
                        ' if shorter.
                        SetDataToArray(arr, BLOCK_HEADER_LENGTH, a_args(a_off + eCfgData.Tag).Value, 10)
                        ' Offsets 10 to 27 each hold one byte; CByte throws for a value outside 0
                        ' to 255, and the Catch then marks the block invalid.
                        SetDataToArray(arr, BLOCK_HEADER_LENGTH + 10, CByte(a_args(a_off + eCfgData.LengthUnit).IntValue))
                        SetDataToArray(arr, BLOCK_HEADER_LENGTH + 11, CByte(a_args(a_off + eCfgData.ConversionUnit).IntValue))
                        SetDataToArray(arr, BLOCK_HEADER_LENGTH + 12, CByte(a_args(a_off + eCfgData.DisplayLanguage).IntValue))
                        SetDataToArray(arr, BLOCK_HEADER_LENGTH + 13, CByte(a_args(a_off + eCfgData.DisplayLengthUnit).IntValue))
                        SetDataToArray(arr, BLOCK_HEADER_LENGTH + 14, CByte(a_args(a_off + eCfgData.DisplayVolumeUnit).IntValue))
                        SetDataToArray(arr, BLOCK_HEADER_LENGTH + 15, CByte(a_args(a_off + eCfgData.OutputFct).IntValue))
                        SetDataToArray(arr, BLOCK_HEADER_LENGTH + 16, CByte(a_args(a_off + eCfgData.OutputRange).IntValue))
                        SetDataToArray(arr, BLOCK_HEADER_LENGTH + 17, CByte(a_args(a_off + eCfgData.OutputErrorDelay).IntValue))
                        SetDataToArray(arr, BLOCK_HEADER_LENGTH + 18, CByte(a_args(a_off + eCfgData.MeasuringMode).IntValue))
                        SetDataToArray(arr, BLOCK_HEADER_LENGTH + 19, CByte(a_args(a_off + eCfgData.TankType).IntValue))
                        SetDataToArray(arr, BLOCK_HEADER_LENGTH + 20, CByte(a_args(a_off + eCfgData.AntennaType).IntValue))
                        SetDataToArray(arr, BLOCK_HEADER_LENGTH + 21, CByte(a_args(a_off + eCfgData.PipeEnable).IntValue))
                        SetDataToArray(arr, BLOCK_HEADER_LENGTH + 22, CByte(a_args(a_off + eCfgData.OverfillDetectionEnable).IntValue))
                        SetDataToArray(arr, BLOCK_HEADER_LENGTH + 23, CByte(a_args(a_off + eCfgData.MultipleReflectionEnable).IntValue))
                        SetDataToArray(arr, BLOCK_HEADER_LENGTH + 24, CByte(a_args(a_off + eCfgData.EmptySpectrumEnable).IntValue))
                        SetDataToArray(arr, BLOCK_HEADER_LENGTH + 25, CByte(a_args(a_off + eCfgData.PeakLostAlarm).IntValue))
                        SetDataToArray(arr, BLOCK_HEADER_LENGTH + 26, CByte(a_args(a_off + eCfgData.TemperatureAlarm).IntValue))
                        SetDataToArray(arr, BLOCK_HEADER_LENGTH + 27, CByte(a_args(a_off + eCfgData.OverfillAlarm).IntValue))
                        ' Offsets 28, 30 and 32 are two bytes apart, and
                        ' GetBlockData(SConfiguration) reads the same three offsets.
                        SetDataToArray(arr, BLOCK_HEADER_LENGTH + 28, a_args(a_off + eCfgData.MiniAmplitudeRequired).IntValue)
                        SetDataToArray(arr, BLOCK_HEADER_LENGTH + 30, a_args(a_off + eCfgData.MaxiAmplitudeRequired).IntValue)
                        SetDataToArray(arr, BLOCK_HEADER_LENGTH + 32, a_args(a_off + eCfgData.MiniPeakRequired).IntValue)

                        ' Each DoubleValue goes through the Double writer, which narrows it to a
                        ' four-byte Single, so these fields sit 4 bytes apart from 34 up to 106.
                        SetDataToArray(arr, BLOCK_HEADER_LENGTH + 34, a_args(a_off + eCfgData.TankHeight).DoubleValue)
                        SetDataToArray(arr, BLOCK_HEADER_LENGTH + 38, a_args(a_off + eCfgData.TimeConstant).DoubleValue)
                        SetDataToArray(arr, BLOCK_HEADER_LENGTH + 42, a_args(a_off + eCfgData.CurrentScale_Min).DoubleValue)
                        SetDataToArray(arr, BLOCK_HEADER_LENGTH + 46, a_args(a_off + eCfgData.CurrentScale_Max).DoubleValue)

                        ' The two IntValue fields sit at 50 and 52, between the Single fields
                        ' ending at 50 and starting at 54.
                        SetDataToArray(arr, BLOCK_HEADER_LENGTH + 50, a_args(a_off + eCfgData.AntennaExtension).IntValue)
                        SetDataToArray(arr, BLOCK_HEADER_LENGTH + 52, a_args(a_off + eCfgData.DistancePiece).IntValue)
                        SetDataToArray(arr, BLOCK_HEADER_LENGTH + 54, a_args(a_off + eCfgData.BlockingDistance).DoubleValue)
                        SetDataToArray(arr, BLOCK_HEADER_LENGTH + 58, a_args(a_off + eCfgData.PipeDiameter).DoubleValue)
                        SetDataToArray(arr, BLOCK_HEADER_LENGTH + 62, a_args(a_off + eCfgData.PipeHeight).DoubleValue)
                        SetDataToArray(arr, BLOCK_HEADER_LENGTH + 66, a_args(a_off + eCfgData.TracingVelocity).DoubleValue)
                        SetDataToArray(arr, BLOCK_HEADER_LENGTH + 70, a_args(a_off + eCfgData.EpsilonRProduct).DoubleValue)
                        SetDataToArray(arr, BLOCK_HEADER_LENGTH + 74, a_args(a_off + eCfgData.CorrectionOffset).DoubleValue)
                        SetDataToArray(arr, BLOCK_HEADER_LENGTH + 78, a_args(a_off + eCfgData.CorrectionFactor).DoubleValue)
                        SetDataToArray(arr, BLOCK_HEADER_LENGTH + 82, a_args(a_off + eCfgData.OverfillDetectionThreshold).DoubleValue)
                        SetDataToArray(arr, BLOCK_HEADER_LENGTH + 86, a_args(a_off + eCfgData.MiniPlausibleWindow).DoubleValue)
                        SetDataToArray(arr, BLOCK_HEADER_LENGTH + 90, a_args(a_off + eCfgData.MiniSweepFrequency).DoubleValue)
                        SetDataToArray(arr, BLOCK_HEADER_LENGTH + 94, a_args(a_off + eCfgData.MaxiSweepFrequency).DoubleValue)
                        SetDataToArray(arr, BLOCK_HEADER_LENGTH + 98, a_args(a_off + eCfgData.MaxiTankHeight).DoubleValue)
                        SetDataToArray(arr, BLOCK_HEADER_LENGTH + 102, a_args(a_off + eCfgData.MiniStillwell).DoubleValue)
                        SetDataToArray(arr, BLOCK_HEADER_LENGTH + 106, a_args(a_off + eCfgData.MaxiStillwell).DoubleValue)

                    Case eBlockID.ConversionData
                        p_conv_len = a_args(a_off + eConversionData.Points).IntValue
                        ' Four bytes of count and units plus 8 bytes per point, e.g. 3 points give
                        ' 28.
                        SetDataToArray(arr, eHeader_BLOCK.DataLength, CShort(4 + (p_conv_len * 8)))
                        ' Upper bound 19 + 8n equals 16 + 4 + 8n - 1, so 3 points give a 44-byte
                        ' array.
                        ReDim Preserve arr(19 + p_conv_len * 8)
                        ' Count at data offset 0, level unit at 2, volume unit at 3.
                        SetDataToArray(arr, BLOCK_HEADER_LENGTH, rc.IntToUInt16(a_args(a_off + eConversionData.Points).IntValue))
                        SetDataToArray(arr, BLOCK_HEADER_LENGTH + 2, CByte(a_args(a_off + eConversionData.LevelUnit).IntValue))
                        SetDataToArray(arr, BLOCK_HEADER_LENGTH + 3, CByte(a_args(a_off + eConversionData.VolumeUnit).IntValue))
                        ' Points are stored as interleaved pairs: for 3 points the levels go to
                        ' data offsets 4, 12 and 20 and the volumes to 8, 16 and 24, each narrowed
                        ' to Single.
                        For index = 0 To p_conv_len - 1
                            SetDataToArray(arr, BLOCK_HEADER_LENGTH + 4 + (8 * index), a_args(a_off + eConversionData.LevelValues + (index)).DoubleValue)
                            SetDataToArray(arr, BLOCK_HEADER_LENGTH + 8 + (8 * index), a_args(a_off + eConversionData.VolumeValues + (index)).DoubleValue)
                        Next
                End Select
                m_BlockInvalid = False
                ' CreateBlock repeats the checks and sets m_BlockInvalid again, e.g. a count above
                ' 30 makes the block invalid.
                CreateBlock(arr, 0)
            End If

        Catch ex As Exception
            ' On exception the flag is set while the header and data portion from an earlier block
            ' stay in place; every reader checks the flag first, so they are not used.
            m_BlockInvalid = True
        End Try

    End Sub


    'Function returns a_arr array containing block data.
    ' function return T if successfull
    ' or F - if GetBlockData method can not extract data
    Friend Function GetBlockData(ByRef a_arr() As Byte) As Boolean
        Dim arr() As Byte
        If Not m_BlockInvalid Then
            ' The output is rebuilt from the stored fields rather than kept bytes, so a changed
            ' TimeStamp is included; offsets mirror CreateBlock, so writing and re-parsing gives
            ' the same block.
            ReDim a_arr(BLOCK_HEADER_LENGTH + m_DataPortion.Length - 1)
            arr = BitConverter.GetBytes(m_BlockHeader.BlockIdentification)
            Array.Copy(arr, 0, a_arr, CInt(eHeader_BLOCK.BlockIdentification), 2)
            arr = BitConverter.GetBytes(m_BlockHeader.TimeStamp_ms)
            Array.Copy(arr, 0, a_arr, CInt(eHeader_BLOCK.TimeStamp_ms), 4)
            arr = BitConverter.GetBytes(m_BlockHeader.TimeStamp_days)
            Array.Copy(arr, 0, a_arr, CInt(eHeader_BLOCK.TimeStamp_Date), 4)
            arr = BitConverter.GetBytes(m_BlockHeader.DataLength)
            Array.Copy(arr, 0, a_arr, CInt(eHeader_BLOCK.DataLength), 2)
            arr = BitConverter.GetBytes(m_BlockHeader.Unused)
            Array.Copy(arr, 0, a_arr, CInt(eHeader_BLOCK.Unused), 4)
            Array.Copy(m_DataPortion, 0, a_arr, BLOCK_HEADER_LENGTH, m_DataPortion.Length)
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Reads a configuration block into a_cfg; False leaves a_cfg unchanged.
    ''' </summary>
    Friend Function GetBlockData(ByRef a_cfg As CDeviceTrendStructures.SConfiguration) As Boolean

        ' Block is invalid or invalid type
        If ((m_BlockInvalid) Or (m_BlockHeader.BlockIdentification <> CInt(eBlockID.ConfigurationData))) Then
            Return False

        End If
        ' CreateBlock already enforces 110 bytes; this check keeps the fixed offsets below inside
        ' the array.
        If (m_DataPortion.Length <> _
            (CONFIG_BLOCK_LENGTH)) Then
            Return False
        End If
        ' The tag stops at the first zero byte, so the space padding written by Init stays part of
        ' the string.
        GetDataFromArr(a_cfg.Tag, m_DataPortion, 0, 10)
        GetDataFromArr(a_cfg.LengthUnit, m_DataPortion, 10)
        GetDataFromArr(a_cfg.ConversionUnit, m_DataPortion, 11)
        GetDataFromArr(a_cfg.DisplayLanguage, m_DataPortion, 12)
        GetDataFromArr(a_cfg.DisplayLengthUnit, m_DataPortion, 13)
        GetDataFromArr(a_cfg.DisplayVolumeUnit, m_DataPortion, 14)
        GetDataFromArr(a_cfg.OutputFct, m_DataPortion, 15)
        GetDataFromArr(a_cfg.OutputRange, m_DataPortion, 16)
        GetDataFromArr(a_cfg.OutputErrorDelay, m_DataPortion, 17)
        GetDataFromArr(a_cfg.MeasuringMode, m_DataPortion, 18)
        GetDataFromArr(a_cfg.TankType, m_DataPortion, 19)
        GetDataFromArr(a_cfg.AntennaType, m_DataPortion, 20)
        GetDataFromArr(a_cfg.PipeEnable, m_DataPortion, 21)
        GetDataFromArr(a_cfg.OverfillDetectionEnable, m_DataPortion, 22)
        GetDataFromArr(a_cfg.MultipleReflectionEnable, m_DataPortion, 23)
        GetDataFromArr(a_cfg.EmptySpectrumEnable, m_DataPortion, 24)
        GetDataFromArr(a_cfg.PeakLostAlarm, m_DataPortion, 25)
        GetDataFromArr(a_cfg.TemperatureAlarm, m_DataPortion, 26)
        GetDataFromArr(a_cfg.OverfillAlarm, m_DataPortion, 27)
        ' Offsets mirror the configuration case of the argument Init, so a round trip keeps each
        ' field in place.
        GetDataFromArr(a_cfg.MiniAmplitudeRequired, m_DataPortion, 28)
        GetDataFromArr(a_cfg.MaxiAmplitudeRequired, m_DataPortion, 30)
        GetDataFromArr(a_cfg.MiniPeakRequired, m_DataPortion, 32)
        ' Offsets 34 to 106 step by four bytes, matching the Singles written by Init.
        GetDataFromArr(a_cfg.TankHeight, m_DataPortion, 34)
        GetDataFromArr(a_cfg.TimeConstant, m_DataPortion, 38)
        GetDataFromArr(a_cfg.CurrentScale_Min, m_DataPortion, 42)
        GetDataFromArr(a_cfg.CurrentScale_Max, m_DataPortion, 46)
        GetDataFromArr(a_cfg.AntennaExtension, m_DataPortion, 50)
        GetDataFromArr(a_cfg.DistancePiece, m_DataPortion, 52)
        GetDataFromArr(a_cfg.BlockingDistance, m_DataPortion, 54)
        GetDataFromArr(a_cfg.PipeDiameter, m_DataPortion, 58)
        GetDataFromArr(a_cfg.PipeHeight, m_DataPortion, 62)
        GetDataFromArr(a_cfg.TracingVelocity, m_DataPortion, 66)
        GetDataFromArr(a_cfg.EpsilonRProduct, m_DataPortion, 70)
        GetDataFromArr(a_cfg.CorrectionOffset, m_DataPortion, 74)
        GetDataFromArr(a_cfg.CorrectionFactor, m_DataPortion, 78)
        GetDataFromArr(a_cfg.OverfillDetectionThreshold, m_DataPortion, 82)
        GetDataFromArr(a_cfg.MiniPlausibleWindow, m_DataPortion, 86)
        GetDataFromArr(a_cfg.MiniSweepFrequency, m_DataPortion, 90)
        GetDataFromArr(a_cfg.MaxiSweepFrequency, m_DataPortion, 94)
        GetDataFromArr(a_cfg.MaxiTankHeight, m_DataPortion, 98)
        GetDataFromArr(a_cfg.MiniStillwell, m_DataPortion, 102)
        GetDataFromArr(a_cfg.MaxiStillwell, m_DataPortion, 106)


        Return (True)
    End Function

    '* type = 1
    Friend Function GetBlockData(ByRef a_con As CDeviceTrendStructures.SConversion) As Boolean
        Dim pnum As Int32
        Dim index As Int32


        ' Block is invalid or invalid type
        If ((m_BlockInvalid) Or (m_BlockHeader.BlockIdentification <> CInt(eBlockID.ConversionData))) Then
            Return False
        End If
        '* no data to be got 
        If m_DataPortion.Length < 4 Then
            Return False
        End If
        ' Count at 0, units at bytes 2 and 3.
        GetDataFromArr(a_con.PointsNum, m_DataPortion, 0)
        GetDataFromArr(a_con.LengthUnit, m_DataPortion, 2)
        GetDataFromArr(a_con.VolumeUnit, m_DataPortion, 3)

        ' The count is converted to Int32 through its text form.
        pnum = Integer.Parse(a_con.PointsNum.ToString())


        ' Zero points succeeds with Level and Volume untouched; 1 point or more than 30 fails; 2
        ' to 30 need an exact length, e.g. 5 points need 5 * 8 + 4 = 44 bytes.
        If pnum = 0 Then
            Return True
        ElseIf (pnum <= MAXI_POINT_NUMBER_IN_CONVERSION_TABLE) And _
         (pnum >= 2) Then
            If (pnum * 8 + 4) <> m_DataPortion.Length Then
                Return False
            End If
            ReDim a_con.Level(pnum - 1)
            ReDim a_con.Volume(pnum - 1)
            For index = 0 To pnum - 1
                ' Level for point i is at 4 + 8i and volume at 8 + 8i, the same interleaving that
                ' Init writes.
                GetDataFromArr(a_con.Level(index), m_DataPortion, 4 + index * 8)
                GetDataFromArr(a_con.Volume(index), m_DataPortion, 8 + index * 8)
            Next
        Else
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Reads an empty spectrum block; exceptions from the decoders are caught and reported as
    ''' False.
    ''' </summary>
    Friend Function GetBlockData(ByRef a_es As CDeviceTrendStructures.SEmptySpectrum) As Boolean
        Dim pointsNum As Int32
        Dim spectrumSize As Int32

        ' Block is invalid or invalid type
        If ((m_BlockInvalid) Or (m_BlockHeader.BlockIdentification <> CInt(eBlockID.EmptySpectrumData))) Then
            Return False
        End If
        Try
            ' The fields up to offset 20 plus at least 16 spectrum bytes must be present.
            If m_DataPortion.Length < 36 Then
                Return False
            End If
            ' Source and TypeOfEmptySpectrum are fixed values, not read from the block.
            a_es.Source = 0
            a_es.TypeOfEmptySpectrum = 1
            ' Layout: bytes 0 and 1, then fields at 2, 4, 8, 12 and 16, spectrum size at 18 and
            ' spectrum bytes from 20.
            GetDataFromArr(a_es.Recording, m_DataPortion, 0)
            GetDataFromArr(a_es.Gain, m_DataPortion, 1)
            GetDataFromArr(a_es.SpectraOptions, m_DataPortion, 2)
            GetDataFromArr(a_es.Range, m_DataPortion, 4)
            GetDataFromArr(a_es.DistanceZero, m_DataPortion, 8)
            GetDataFromArr(a_es.DistanceMax, m_DataPortion, 12)
            GetDataFromArr(a_es.NoOfPoints, m_DataPortion, 16)
            pointsNum = Integer.Parse(a_es.NoOfPoints.ToString())
            ' A block that names zero points is refused even when bytes follow.
            If pointsNum = 0 Then
                Return False
            End If
            GetDataFromArr(a_es.SizeOfSpectrum, m_DataPortion, 18)
            spectrumSize = Integer.Parse(a_es.SizeOfSpectrum.ToString())
            ' The spectrum may hold at most two bytes per point, e.g. 100 points allow up to 200
            ' bytes.
            If (pointsNum * 2) < spectrumSize Then
                Return False
            End If
            ' The spectrum starts at offset 20, so the data portion must reach 20 + spectrumSize.
            If m_DataPortion.Length < (spectrumSize + 20) Then
                Return False
            End If
            ReDim a_es.EmptySpectrumData(spectrumSize - 1)
            Array.Copy(m_DataPortion, 20, a_es.EmptySpectrumData, 0, a_es.EmptySpectrumData.Length)
            ' Spectrum size plus 24 kept in the low 16 bits, e.g. 1024 gives 1048.
            a_es.TotalSize = BitConverter.ToUInt16(BitConverter.GetBytes(spectrumSize + 24), 0)
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Reads the numerical values of an analysis block.
    ''' </summary>
    Friend Function GetBlockData(ByRef a_nd As CDeviceTrendStructures.SNumericalData) As Boolean
        ' New Byte(160) allocates 161 bytes, so the data portion must hold at least 6 + 161 = 167
        ' bytes.
        Dim numData() As Byte = New Byte(SIZE_OF_NUMERIC_AND_ANALOG_DATA) {}

        If m_BlockInvalid OrElse (m_DataPortion.Length < (6 + numData.Length)) Or _
            (m_BlockHeader.BlockIdentification <> CInt(eBlockID.AnalisisData)) Then
            Return False
        End If
        ' The numeric part starts 6 bytes into the data portion; bytes 4 and 5 hold the signal
        ' offset used by the SAnalogSignal reader.
        Array.Copy(m_DataPortion, 6, numData, 0, numData.Length)
        ' Each field is read at a fixed offset in the 161-byte copy; the GetDataFromArr overload,
        ' and so the byte count, follows the type of the target field.
        GetDataFromArr(a_nd.valLevel, numData, 0)
        GetDataFromArr(a_nd.valDistance, numData, 4)
        GetDataFromArr(a_nd.valReflection, numData, 8)
        GetDataFromArr(a_nd.valVolume, numData, 12)
        GetDataFromArr(a_nd.valUllage, numData, 16)
        GetDataFromArr(a_nd.valCurrent, numData, 20)
        GetDataFromArr(a_nd.valPercentage, numData, 24)
        GetDataFromArr(a_nd.HardwareStatus, numData, 28)
        GetDataFromArr(a_nd.VoltageStatus, numData, 29)
        GetDataFromArr(a_nd.PeakErrorStatus, numData, 30)
        GetDataFromArr(a_nd.MeasureStatus, numData, 31)
        GetDataFromArr(a_nd.AdditionalWarningStatus, numData, 32)
        GetDataFromArr(a_nd.InfoStatus, numData, 33)
        GetDataFromArr(a_nd.TimeStamp, numData, 34)
        GetDataFromArr(a_nd.MeasurementAvailableFlag, numData, 38)
        GetDataFromArr(a_nd.ConfigurationLockedFlag, numData, 39)
        GetDataFromArr(a_nd.OperationRequestStatus, numData, 40)
        GetDataFromArr(a_nd.valDistanceRaw, numData, 42)
        GetDataFromArr(a_nd.valReflectionRaw, numData, 46)
        GetDataFromArr(a_nd.usSensorStatus, numData, 50)
        GetDataFromArr(a_nd.usActualGain, numData, 52)
        GetDataFromArr(a_nd.usThresholdUp, numData, 54)
        GetDataFromArr(a_nd.usThresholdBottom, numData, 56)
        GetDataFromArr(a_nd.usThresholdTBF, numData, 58)
        GetDataFromArr(a_nd.usMaxiPeakAmplitude, numData, 60)
        GetDataFromArr(a_nd.usMaxiPeakIndex, numData, 62)
        GetDataFromArr(a_nd.usCorrectedPeakAmplitude, numData, 64)
        GetDataFromArr(a_nd.usCorrectedPeakIndex, numData, 66)
        GetDataFromArr(a_nd.usTbfMaxiPeakAmplitude, numData, 68)
        GetDataFromArr(a_nd.usTbfMaxiPeakIndex, numData, 70)
        GetDataFromArr(a_nd.usTbfCorrectedPeakAmplitude, numData, 72)
        GetDataFromArr(a_nd.usTbfCorrectedPeakIndex, numData, 74)
        GetDataFromArr(a_nd.usTbfComputedPeakAmplitude, numData, 76)
        GetDataFromArr(a_nd.usTbfComputedPeakIndex, numData, 78)
        GetDataFromArr(a_nd.usPeak_1_Amplitude, numData, 80)
        GetDataFromArr(a_nd.usPeak_1_Index, numData, 82)
        GetDataFromArr(a_nd.usPeak_2_Amplitude, numData, 84)
        GetDataFromArr(a_nd.usPeak_2_Index, numData, 86)
        GetDataFromArr(a_nd.usPeak_3_Amplitude, numData, 88)
        GetDataFromArr(a_nd.usPeak_3_Index, numData, 90)
        GetDataFromArr(a_nd.usPeak_4_Amplitude, numData, 92)
        GetDataFromArr(a_nd.usPeak_4_Index, numData, 94)
        GetDataFromArr(a_nd.usPeak_5_Amplitude, numData, 96)
        GetDataFromArr(a_nd.usPeak_5_Index, numData, 98)
        GetDataFromArr(a_nd.usPeak_6_Amplitude, numData, 100)
        GetDataFromArr(a_nd.usPeak_6_Index, numData, 102)
        GetDataFromArr(a_nd.usSearchWindowStartIndex, numData, 104)
        GetDataFromArr(a_nd.usSearchWindowEndIndex, numData, 106)
        GetDataFromArr(a_nd.usPlausibleWindowStartIndex, numData, 108)
        GetDataFromArr(a_nd.usPlausibleWindowEndIndex, numData, 110)
        GetDataFromArr(a_nd.usTankBottomAreaStartIndex, numData, 112)
        GetDataFromArr(a_nd.usTankBottomAreaEndIndex, numData, 114)
        GetDataFromArr(a_nd.usTBFPlausWinStartIndex, numData, 116)
        GetDataFromArr(a_nd.usTBFPlausWinEndIndex, numData, 118)
        GetDataFromArr(a_nd.usGoodSpectraPercent, numData, 120)
        GetDataFromArr(a_nd.usTBFGoodSpectraPercent, numData, 122)
        GetDataFromArr(a_nd.fSNR, numData, 124)
        GetDataFromArr(a_nd.fSpectraLinesScale, numData, 128)
        GetDataFromArr(a_nd.TimeStampLastSuccessfulMeasure, numData, 132)
        ' Offset 136 is the last field read; the remaining copied bytes are not decoded.
        GetDataFromArr(a_nd.OperationStatusSensor, numData, 136)
        Return True
    End Function

    ''' <summary>
    ''' Copies the spectrum of an analysis block; any exception is reported as False.
    ''' </summary>
    Friend Function GetBlockData(ByRef a_ad As CDeviceTrendStructures.SAnalogSignal) As Boolean
        Dim signalOffset As Int32
        Try
            ' Block is invalid or invalid type
            If ((m_BlockInvalid) Or (m_BlockHeader.BlockIdentification <> CInt(eBlockID.AnalisisData))) Then
                Return False
            End If
            ' The UInt16 at data offset 4 gives where the spectrum starts inside the data portion;
            ' 65535 means the block carries no spectrum.
            signalOffset = Integer.Parse(BitConverter.ToUInt16(m_DataPortion, 4).ToString())
            If signalOffset = 65535 Then
                Return False
            End If
            ' Fixed values set before the length check, so they are written even when the call
            ' returns False.
            a_ad.nDftVal = 512.0F
            a_ad.spcOot = 1
            ' The full 1024 bytes must fit after the offset, e.g. offset 200 needs at least 1224
            ' bytes.
            If m_DataPortion.Length < (SIZE_SPECTRUM + signalOffset) Then
                Return False
            End If
            ' ReDim with 1024 gives 1025 elements; only 1024 are copied, so the last one stays
            ' zero.
            ReDim a_ad.sigField(SIZE_SPECTRUM)
            Array.Copy(m_DataPortion, signalOffset, a_ad.sigField, 0, a_ad.sigField.Length - 1)
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Reads the text of a comment block, stopping at the first zero byte or the end of the data.
    ''' </summary>
    Friend Function GetBlockData(ByRef a_comment As T_COMMENT_DATA) As Boolean
        ' Block is invalid or invalid type
        If ((m_BlockInvalid) Or (m_BlockHeader.BlockIdentification <> CInt(eBlockID.CommentData))) Then
            Return False
        End If
        If m_DataPortion.Length > 0 Then
            GetDataFromArr(a_comment.TextString, m_DataPortion, 0, m_DataPortion.Length)
        Else
            a_comment.TextString = ""
        End If
        Return True
    End Function

    ''' <summary>
    ''' Reads the file name of a link block in the same way as the comment reader.
    ''' </summary>
    Friend Function GetBlockData(ByRef a_lnk As T_LINK_DATA) As Boolean
        ' Block is invalid or invalid type
        If ((m_BlockInvalid) Or (m_BlockHeader.BlockIdentification <> CInt(eBlockID.LinkData))) Then
            Return False
        End If
        If m_DataPortion.Length > 0 Then
            GetDataFromArr(a_lnk.FileName, m_DataPortion, 0, m_DataPortion.Length)
        Else
            a_lnk.FileName = ""
        End If
        Return True
    End Function

    ''' <summary>
    ''' Parses a header plus data portion, checks the length against the block type and copies the
    ''' data; every failed check sets m_BlockInvalid and returns, and exceptions land in the Catch
    ''' with the same result.
    ''' </summary>
    Private Sub CreateBlock(ByVal a_arr() As Byte, ByVal a_Off As Int32)
        Dim fieldValue As Short
        Dim cfgLength As Short
        Dim convLength As Short
        Try
            ' Cleared first so each check below only has to set it on failure.
            m_BlockInvalid = False
            If a_arr Is Nothing Then
                m_BlockInvalid = True
                Return
            End If
            ' Header fields are decoded at the fixed eHeader_BLOCK offsets once the array holds a
            ' full header.
            If (a_Off + BLOCK_HEADER_LENGTH) <= a_arr.Length Then
                m_BlockHeader.BlockIdentification = BitConverter.ToInt16(a_arr, eHeader_BLOCK.BlockIdentification)
                m_BlockHeader.TimeStamp_ms = BitConverter.ToInt32(a_arr, eHeader_BLOCK.TimeStamp_ms)
                m_BlockHeader.TimeStamp_days = BitConverter.ToInt32(a_arr, eHeader_BLOCK.TimeStamp_Date)
                m_BlockHeader.DataLength = BitConverter.ToInt16(a_arr, eHeader_BLOCK.DataLength)
                m_BlockHeader.Unused = BitConverter.ToInt32(a_arr, eHeader_BLOCK.Unused)
            Else
                m_BlockInvalid = True
                Return
            End If
            ' The whole declared data portion must fit in the array.
            If (a_Off + BLOCK_HEADER_LENGTH + m_BlockHeader.DataLength) > a_arr.Length Then
                m_BlockInvalid = True
                Return
            End If
            Select Case CType(m_BlockHeader.BlockIdentification, eBlockID)
                ' Link and comment blocks accept any length, including zero.
                Case eBlockID.LinkData

                Case eBlockID.ConfigurationData
                    ' A configuration block must be exactly 110 bytes.
                    If m_BlockHeader.DataLength <> CONFIG_BLOCK_LENGTH Then
                        cfgLength = m_BlockHeader.DataLength
                        m_BlockInvalid = True
                        Return
                    End If
                Case eBlockID.ConversionData
                    ' A conversion block needs at least the 4 bytes of count and units, a count
                    ' from 0 to 30 and an exact length of 4 + 8 * count, e.g. count 2 needs 20
                    ' bytes.
                    If m_BlockHeader.DataLength < 4 Then
                        convLength = m_BlockHeader.DataLength
                        m_BlockInvalid = True
                        Return
                    End If
                    fieldValue = BitConverter.ToInt16(a_arr, BLOCK_HEADER_LENGTH)
                    If (fieldValue > MAXI_POINT_NUMBER_IN_CONVERSION_TABLE) Or (fieldValue < 0) Then
                        m_BlockInvalid = True
                        Return
                    End If
                    If m_BlockHeader.DataLength <> (fieldValue * 8 + 4) Then
                        m_BlockInvalid = True
                        Return
                    End If
                Case eBlockID.EmptySpectrumData
                    ' The empty spectrum fields up to offset 20 must be present.
                    If m_BlockHeader.DataLength < 20 Then
                        m_BlockInvalid = True
                        Return
                    End If
                Case eBlockID.AnalisisData
                    ' The first Int16 of the data portion must be at least as large as DataLength.
                    fieldValue = BitConverter.ToInt16(a_arr, BLOCK_HEADER_LENGTH)
                    If fieldValue < m_BlockHeader.DataLength Then
                        m_BlockInvalid = True
                        Return
                    End If
                Case eBlockID.CommentData

                ' Unknown identifiers are flagged invalid; the copy below still runs, but the
                ' readers see the flag and refuse.
                Case Else
                    m_BlockInvalid = True
            End Select
            ' A DataLength of 0 gives an empty array; a negative value throws and ends in the
            ' Catch.
            m_DataPortion = New Byte(m_BlockHeader.DataLength - 1) {}
            Array.Copy(a_arr, a_Off + BLOCK_HEADER_LENGTH, m_DataPortion, 0, m_BlockHeader.DataLength)
        Catch ex As Exception
            m_BlockInvalid = True
        End Try
    End Sub

    ''' <summary>
    ''' Maps each byte to a character with Chr up to the first zero byte or a_len bytes; an index
    ''' past the array end stops the loop and keeps the characters read so far.
    ''' </summary>
    Friend Sub GetDataFromArr(ByRef a_str As String, ByVal a_Arr() As Byte, ByVal a_Offset As Int32, ByVal a_len As Int32)
        a_str = ""
        Dim index As Int32
        Try
            For index = 0 To a_len - 1
                If a_Arr(a_Offset + index) <> 0 Then
                    a_str = a_str & Chr(a_Arr(a_Offset + index))
                Else
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' These numeric readers let out-of-range exceptions through; the SEmptySpectrum and
    ''' SAnalogSignal readers catch them, the others rely on their length checks.
    ''' </summary>
    Friend Sub GetDataFromArr(ByRef a_sng As Single, ByVal a_Arr() As Byte, ByVal a_Offset As Int32)
        a_sng = BitConverter.ToSingle(a_Arr, a_Offset)
    End Sub

    Friend Sub GetDataFromArr(ByRef a_int As Int32, ByVal a_Arr() As Byte, ByVal a_Offset As Int32)
        a_int = BitConverter.ToInt32(a_Arr, a_Offset)
    End Sub

    Friend Sub GetDataFromArr(ByRef a_uint32 As UInt32, ByVal a_Arr() As Byte, ByVal a_Offset As Int32)
        a_uint32 = BitConverter.ToUInt32(a_Arr, a_Offset)
    End Sub

    Friend Sub GetDataFromArr(ByRef a_int16 As Int16, ByVal a_Arr() As Byte, ByVal a_Offset As Int32)
        a_int16 = BitConverter.ToInt16(a_Arr, a_Offset)
    End Sub

    Friend Sub GetDataFromArr(ByRef a_uint16 As UInt16, ByVal a_Arr() As Byte, ByVal a_Offset As Int32)
        a_uint16 = BitConverter.ToUInt16(a_Arr, a_Offset)
    End Sub

    Friend Sub GetDataFromArr(ByRef a_byte As Byte, ByVal a_Arr() As Byte, ByVal a_Offset As Int32)
        a_byte = a_Arr(a_Offset)
    End Sub

    ''' <summary>
    ''' These writers swallow exceptions, so an offset past the end of a_Out leaves the array
    ''' unchanged instead of throwing.
    ''' </summary>
    Friend Sub SetDataToArray(ByRef a_Out() As Byte, ByVal a_Offset As Int32, ByVal a_Byte As Byte)
        Try
            a_Out(a_Offset) = a_Byte
        Catch ex As Exception
        End Try
    End Sub

    Friend Sub SetDataToArray(ByRef a_Out() As Byte, ByVal a_Offset As Int32, ByVal a_UInt16 As UInt16)
        Try
            Dim bytes() As Byte = BitConverter.GetBytes(a_UInt16)
            Array.Copy(bytes, 0, a_Out, a_Offset, bytes.Length)
        Catch ex As Exception
        End Try
    End Sub

    Friend Sub SetDataToArray(ByRef a_Out() As Byte, ByVal a_Offset As Int32, ByVal a_Int32 As Int32)
        Try
            Dim bytes() As Byte = BitConverter.GetBytes(a_Int32)
            Array.Copy(bytes, 0, a_Out, a_Offset, bytes.Length)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writes exactly a_Len bytes: longer strings are cut off, shorter ones padded with spaces.
    ''' </summary>
    Friend Sub SetDataToArray(ByRef a_Out() As Byte, ByVal a_Offset As Int32, ByVal a_str As String, ByVal a_Len As Int32)
        Dim buf() As Byte
        Dim index As Int32
        Dim str_len As Int32 = a_str.Length
        Try
            buf = New Byte(a_Len - 1) {}
            If str_len > a_Len Then
                str_len = a_Len
            End If
            For index = 0 To str_len - 1
                ' A character above 255 is stored as "?" (63).
                Dim code As Int32 = AscW(a_str.Chars(index))
                If code > 255 Then code = 63
                buf(index) = CByte(code)
            Next
            For index = str_len To a_Len - 1
                ' Padding byte 32 is a space, not a zero terminator.
                buf(index) = 32
            Next
            Array.Copy(buf, 0, a_Out, a_Offset, buf.Length)
        Catch ex As Exception
        End Try
    End Sub

    Friend Sub SetDataToArray(ByRef a_Out() As Byte, ByVal a_Offset As Int32, ByVal a_sng As Single)
        Try
            Dim bytes() As Byte = BitConverter.GetBytes(a_sng)
            Array.Copy(bytes, 0, a_Out, a_Offset, bytes.Length)
        Catch ex As Exception
        End Try
    End Sub

    Friend Sub SetDataToArray(ByRef a_Out() As Byte, ByVal a_Offset As Int32, ByVal a_dbl As Double)
        ' The value is narrowed to Single, so only four bytes are written.
        SetDataToArray(a_Out, a_Offset, CSng(a_dbl))
    End Sub

    ''' <summary>
    ''' Day 1 is the first day of the DateTime range and ms counts from midnight; the result is
    ''' built from the header's stored day and millisecond fields.
    ''' </summary>
    Private Function GetTimeStamp_Date(ByVal days As Int32, ByVal ms As Int32) As DateTime
        Dim dt As DateTime = CDate("01.01.0001").AddDays(m_BlockHeader.TimeStamp_days - 1)
        dt = dt.AddMilliseconds(m_BlockHeader.TimeStamp_ms)
        Return dt
    End Function

    Private Function GetTimeStamp_ms(ByVal dt As DateTime) As Int32
        ' Milliseconds since midnight, from 0 to 86399999, rounded by CInt.
        Return CInt(dt.TimeOfDay.TotalMilliseconds)
    End Function

    Private Function GetTimeStamp_days(ByVal dt As DateTime) As Int32
        ' One-based day count, e.g. the second day of year 1 gives 2, the inverse of
        ' GetTimeStamp_Date.
        Return dt.Subtract(CDate("01.01.0001")).Days + 1
    End Function

    Private Function ReadConfigurationData(ByVal a_args() As IFunctionArgument, ByVal a_Off As Int32) As Boolean
        Dim result As Boolean
        Return result
    End Function

    Private Function WriteConfigurationData(ByVal a_args() As IFunctionArgument, ByVal a_Off As Int32) As Boolean
        Dim result As Boolean
        Return result
    End Function

    Private Function WriteConversionData(ByVal a_args() As IFunctionArgument, ByVal a_Off As Int32) As Boolean
        Dim result As Boolean
        Return result
    End Function

End Class
