' Stand-in for the device's HART block transfer over commands 111 (open, reset, close a port) and 112
' (segments of the port's data, as many bytes as the segment length given at opening allows): port
' 128 its empty spectrum, 129 writes one (kept until the store command), 130 analysis data made fresh from its level on each read.
' The device holds a conversion table (CONV_* items, levels in m, volumes in m³) for the volumes of the analysis data.
' Opening a port while one is open answers 10 (port must be reset). Multi-byte data is LSB first, the
' offset fields of command 112 MSB first (as the DTM's CHBT_2 and CRecordsDataBlock decode them).
Imports System.Globalization

Namespace Global.HartDevice

    Partial Public Class CHartDevice

#Region "Members"

        Private Const RC_PORT_MUST_BE_RESET As Byte = 10

        Private Shared ReadOnly s_TelLengths() As Integer = {8, 16, 32, 64, 128}

        Private Const SIZE_ANALYSIS_DATA As Integer = &H4A6

        Private m_OpenPort As Byte
        Private m_TelDataLen As Integer
        Private m_PortData As New List(Of Byte)
        Private m_BtResponse As String = ""
        Private m_BtCode As Byte
        Private m_WrittenES As String

        ''' <summary>Reads the content of a read port (from the extra data of its first 112 request).</summary>
        Private m_PortReaders As New Dictionary(Of Byte, Func(Of String, Byte()))

#End Region

        Private Sub RegisterBlockTransfer()
            Value("LEVEL") = "3.2"
            Value("REFLECTION") = "80"
            For n As Integer = 1 To 30
                Value("CONV_LEVEL_" & n) = "0"
                Value("CONV_VOLUME_" & n) = "0"
            Next
            ' 10 m³ per m of the 12.5 m tank
            Value("CONV_TABLE_SIZE") = "2" : Value("CONV_LEVEL_2") = "12.5" : Value("CONV_VOLUME_2") = "125"
            Value("CONV_LENGTH_UNIT") = "45" : Value("CONV_VOLUME_UNIT") = "43" : Value("CONV_HMI_UNIT") = "0"
            Value("EMPTY_SPECTRUM") = MakeEmptySpectrum()
            Register("BT_111_REQ", AddressOf Command111)
            Register("BT_111_RES", AddressOf BlockResponse)
            For Each l As Integer In s_TelLengths
                Register("BT_112_REQ_" & l, AddressOf Command112)
                Register("BT_112_RES_" & l, AddressOf BlockResponse)
                For Each p As String In New String() {"P128", "P129", "P130", "P131"}
                    Register(p & "_RES_" & l, AddressOf BlockResponse)
                Next
                Register("P129_REQ_" & l, AddressOf Command112)
            Next
            For Each p As String In New String() {"P128", "P130", "P131"}
                Register(p & "_REQ", AddressOf Command112)
            Next
            Register("ES_STORE", AddressOf StoreEmptySpectrum)
            m_PortReaders(128) = Function(extra) HexToBytes(Value("EMPTY_SPECTRUM"))
            m_PortReaders(130) = Function(extra) MakeAnalysisData()
            RegisterErrorProtocol()
        End Sub

#Region "Commands"

        ''' <summary>Command 111 (a read of a request item gives the last answer): port, function (1 open, 2 reset, 4 close), segment length, start count.</summary>
        Private Function Command111(ByVal a_WriteValue As String, ByRef a_Value As String) As Byte
            If a_WriteValue Is Nothing Then Return BlockResponse(a_WriteValue, a_Value)
            Dim req() As Byte = HexToBytes(a_WriteValue)
            m_BtCode = RC_SUCCESS
            Select Case req(1)
                Case 1
                    If m_OpenPort <> 0 Then
                        m_BtCode = RC_PORT_MUST_BE_RESET
                    Else
                        m_OpenPort = req(0)
                    End If
                Case 2
                    m_OpenPort = req(0)
                Case Else
                    m_OpenPort = 0
            End Select
            If m_OpenPort <> 0 Then
                m_TelDataLen = req(2) - 9
                If req(1) <> 4 Then m_PortData.Clear()
            End If
            m_BtResponse = a_WriteValue
            Return m_BtCode
        End Function

        ''' <summary>
        ''' Command 112: port, function (0 data, 3 ready to close), data length, two 16-bit fields (the
        ''' offset), data. A read port answers each request with one segment from the offset, marked 3
        ''' when it is the last; the first request (with its extra data) prepares the port's content.
        ''' </summary>
        Private Function Command112(ByVal a_WriteValue As String, ByRef a_Value As String) As Byte
            If a_WriteValue Is Nothing Then Return BlockResponse(a_WriteValue, a_Value)
            Dim req() As Byte = HexToBytes(a_WriteValue)
            Dim port As Byte = req(0)
            Dim offset As Integer = req(5) * 256 + req(6)
            If port <> m_OpenPort Then
                m_BtCode = RC_PORT_MUST_BE_RESET
                Return m_BtCode
            End If
            m_BtCode = RC_SUCCESS
            Dim segment As New List(Of Byte)
            Dim fct As Byte = req(1)
            If port = 129 Then
                For i As Integer = 0 To req(2) - 1
                    While m_PortData.Count <= offset + i
                        m_PortData.Add(0)
                    End While
                    m_PortData(offset + i) = req(7 + i)
                Next
                If fct = 3 Then m_WrittenES = BytesToHex(m_PortData.ToArray())
            ElseIf req(2) > 0 OrElse m_PortData.Count = 0 Then
                m_PortData.Clear()
                m_PortData.AddRange(m_PortReaders(port)(a_WriteValue.Substring(14)))
                fct = 0
            Else
                Dim count As Integer = Math.Max(0, Math.Min(m_TelDataLen, m_PortData.Count - offset))
                segment.AddRange(m_PortData.GetRange(offset, count))
                fct = CByte(If(offset + count >= m_PortData.Count, 3, 0))
            End If
            Dim payload As Integer = segment.Count
            While segment.Count < m_TelDataLen
                segment.Add(0)
            End While
            m_BtResponse = BytesToHex(New Byte() {port, fct, CByte(payload), 0, 0, CByte(offset \ 256), CByte(offset And 255)}) & BytesToHex(segment.ToArray())
            Return m_BtCode
        End Function

        Private Function BlockResponse(ByVal a_WriteValue As String, ByRef a_Value As String) As Byte
            a_Value = m_BtResponse
            Return m_BtCode
        End Function

        ''' <summary>The store command stores the empty spectrum written over port 129, or without one records that of the present level.</summary>
        Private Function StoreEmptySpectrum(ByVal a_WriteValue As String, ByRef a_Value As String) As Byte
            If a_WriteValue Is Nothing Then
                a_Value = "0"
            Else
                Value("EMPTY_SPECTRUM") = If(m_WrittenES, MakeEmptySpectrum())
                m_WrittenES = Nothing
                a_Value = a_WriteValue
            End If
            Return RC_SUCCESS
        End Function

#End Region

#Region "Port content"

        ''' <summary>Header of 24 bytes (size, source, type absolute, recording, gain, options, range, distances, points, spectrum size), then 512 points of 2 bytes.</summary>
        Private Function MakeEmptySpectrum() As String
            Dim points As Integer = 512
            Dim height As Double = DoubleOf("TANK_HEIGHT")
            Dim bottom As Double = (height - DoubleOf("LEVEL")) / height * points
            Dim es As New List(Of Byte)
            es.AddRange(BitConverter.GetBytes(CUShort(24 + points * 2)))
            es.AddRange(New Byte() {1, 0, 0, 1})
            es.AddRange(BitConverter.GetBytes(CUShort(0)))
            es.AddRange(BitConverter.GetBytes(CUShort(1000)))
            es.AddRange(New Byte() {0, 0})
            es.AddRange(BitConverter.GetBytes(0.0F))
            es.AddRange(BitConverter.GetBytes(CSng(height)))
            es.AddRange(BitConverter.GetBytes(CUShort(points)))
            es.AddRange(BitConverter.GetBytes(CUShort(points * 2)))
            For i As Integer = 0 To points - 1
                es.AddRange(BitConverter.GetBytes(CUShort(300 + 2000 * Math.Exp(-i / 20.0) + 1500 * Math.Exp(-((i - bottom) / 6.0) ^ 2))))
            Next
            Return BytesToHex(es.ToArray())
        End Function

        ''' <summary>Analysis data: size, no signal, then level, distance (mm), reflection, volume, ullage (l), loop current and percentage from the device's values and a time stamp.</summary>
        Private Function MakeAnalysisData() As Byte()
            Dim data(SIZE_ANALYSIS_DATA - 1) As Byte
            Dim level As Double = DoubleOf("LEVEL")
            Dim height As Double = DoubleOf("TANK_HEIGHT")
            BitConverter.GetBytes(CShort(SIZE_ANALYSIS_DATA)).CopyTo(data, 0)
            BitConverter.GetBytes(UShort.MaxValue).CopyTo(data, 2)
            ' the spectrum (512 lines, its scale in length per line at 6 + 128) at 144, its peak at the level's distance
            BitConverter.GetBytes(CUShort(144)).CopyTo(data, 4)
            BitConverter.GetBytes(CSng(height * 1000 / 512)).CopyTo(data, 6 + 128)
            For i As Integer = 0 To 511
                BitConverter.GetBytes(CUShort(If(Math.Abs(i - CInt((height - level) / height * 512)) < 4, 4000, 200))).CopyTo(data, 144 + i * 2)
            Next
            ' lengths in mm, as the views read them
            Dim volume As Double = VolumeAt(level)
            Dim values() As Double = {level * 1000, (height - level) * 1000, DoubleOf("REFLECTION"), volume, VolumeAt(height) - volume, DoubleOf("LOOP_CURRENT"), 100 * level / height}
            For i As Integer = 0 To values.Length - 1
                BitConverter.GetBytes(CSng(values(i))).CopyTo(data, 6 + i * 4)
            Next
            BitConverter.GetBytes(CInt(DateTime.Now.TimeOfDay.TotalSeconds)).CopyTo(data, 6 + 34)
            Return data
        End Function

        ''' <summary>The volume in l at a level in m, from the conversion table (held at its ends; 0 without a table).</summary>
        Private Function VolumeAt(ByVal a_Level As Double) As Double
            Dim size As Integer = CInt(Value("CONV_TABLE_SIZE"))
            If size < 2 Then Return 0
            Dim n As Integer = 2
            While n < size AndAlso DoubleOf("CONV_LEVEL_" & n) < a_Level
                n += 1
            End While
            Dim x0 As Double = DoubleOf("CONV_LEVEL_" & (n - 1)), x1 As Double = DoubleOf("CONV_LEVEL_" & n)
            Dim y0 As Double = DoubleOf("CONV_VOLUME_" & (n - 1)), y1 As Double = DoubleOf("CONV_VOLUME_" & n)
            Return 1000 * (y0 + (y1 - y0) * If(x1 > x0, Math.Max(0, Math.Min(1, (a_Level - x0) / (x1 - x0))), 1))
        End Function

        Private Shared Function HexToBytes(ByVal a_Hex As String) As Byte()
            Dim bytes(a_Hex.Length \ 2 - 1) As Byte
            For i As Integer = 0 To bytes.Length - 1
                bytes(i) = Byte.Parse(a_Hex.Substring(i * 2, 2), NumberStyles.HexNumber)
            Next
            Return bytes
        End Function

        Private Shared Function BytesToHex(ByVal a_Bytes() As Byte) As String
            Return BitConverter.ToString(a_Bytes).Replace("-", "")
        End Function

#End Region

    End Class

End Namespace
