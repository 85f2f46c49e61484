''' <summary>
''' Hex text helpers for HART block data: two characters per byte, offsets in characters.
''' Byte order 0 is LSB first (the block data, as the GetXxxFrom helpers and the BitConverter decoders
''' of CRecordsDataBlock read it), 1 is MSB first (the offset fields of command 112).
''' </summary>
Public Class CRawConv

#Region " To hex "

    ''' <summary>
    ''' Two upper-case hex digits, so 10 becomes "0A".
    ''' </summary>
    Public Function ToHex(ByVal a_Value As Byte) As String
        Return a_Value.ToString("X2")
    End Function

    Public Function ToHex(ByVal a_Value As Int16, ByVal a_ByteOrder As Integer) As String
        ' The mask reinterprets the signed value as its 16 bits: -2 becomes 65534, written "FEFF"
        ' with byte order 0.
        Return ToHex(CUShort(a_Value And &HFFFF), a_ByteOrder)
    End Function

    Public Function ToHex(ByVal a_Value As UInt16, ByVal a_ByteOrder As Integer) As String
        Dim l_Hi As Byte = CByte(a_Value >> 8)
        Dim l_Lo As Byte = CByte(a_Value And &HFF)
        ' Byte order 0 writes the low byte first: &H1234 gives "3412", and any other order gives
        ' "1234".
        If a_ByteOrder = 0 Then
            Return ToHex(l_Lo) & ToHex(l_Hi)
        End If
        Return ToHex(l_Hi) & ToHex(l_Lo)
    End Function

#End Region

#Region " From hex "

    Public Function FromHex(ByRef a_Value As Byte, ByVal a_Src As String, ByVal a_Offset As Integer) As Boolean
        ' Null text, a negative offset or fewer than two characters left give False instead of an
        ' exception.
        If a_Src Is Nothing OrElse a_Offset < 0 OrElse a_Src.Length < a_Offset + 2 Then
            Return False
        End If
        Return Byte.TryParse(a_Src.Substring(a_Offset, 2), Globalization.NumberStyles.HexNumber, Nothing, a_Value)
    End Function

    Public Function FromHex(ByRef a_Value As UInt16, ByVal a_Src As String, ByVal a_Offset As Integer, ByVal a_ByteOrder As Integer) As Boolean
        Dim l_Bytes() As Byte = Nothing
        ' "3412" at offset 0 with byte order 0 gives the bytes &H34, &H12, which BitConverter
        ' reads LSB first as &H1234.
        If Not GetBytes(l_Bytes, a_Src, a_Offset, 2, a_ByteOrder) Then
            Return False
        End If
        a_Value = BitConverter.ToUInt16(l_Bytes, 0)
        Return True
    End Function

    Public Function FromHex(ByRef a_Value As Single, ByVal a_Src As String, ByVal a_Offset As Integer, ByVal a_ByteOrder As Integer) As Boolean
        Dim l_Bytes() As Byte = Nothing
        If Not GetBytes(l_Bytes, a_Src, a_Offset, 4, a_ByteOrder) Then
            Return False
        End If
        a_Value = BitConverter.ToSingle(l_Bytes, 0)
        Return True
    End Function

    Public Function GetIntegerFromUint16(ByVal a_Src As String, ByVal a_Offset As Integer) As Integer
        Dim l_Value As UInt16
        ' The result of FromHex is not checked; when the text cannot be read, l_Value keeps its 0.
        FromHex(l_Value, a_Src, a_Offset, 0)
        Return l_Value
    End Function

    Public Function GetIntegerFromInt16(ByVal a_Src As String, ByVal a_Offset As Integer) As Integer
        Dim l_Value As Integer = GetIntegerFromUint16(a_Src, a_Offset)
        ' Values from &H8000 up are negative in 16-bit two's complement, so 65534 becomes -2.
        If l_Value > &H7FFF Then
            l_Value -= &H10000
        End If
        Return l_Value
    End Function

    Public Function GetLongFromUint32(ByVal a_Src As String, ByVal a_Offset As Integer) As Long
        Dim l_Bytes() As Byte = Nothing
        If Not GetBytes(l_Bytes, a_Src, a_Offset, 4, 0) Then
            Return 0
        End If
        ' Widened to Long, so values of 2^31 and above stay positive.
        Return BitConverter.ToUInt32(l_Bytes, 0)
    End Function

    ''' <summary>
    ''' Reads a_Count bytes into an array in machine (LSB first) order.
    ''' </summary>
    Private Function GetBytes(ByRef a_Bytes() As Byte, ByVal a_Src As String, ByVal a_Offset As Integer, ByVal a_Count As Integer, ByVal a_ByteOrder As Integer) As Boolean
        ReDim a_Bytes(a_Count - 1)
        For i As Integer = 0 To a_Count - 1
            ' Each byte takes two characters, so byte i starts at a_Offset + 2i.
            If Not FromHex(a_Bytes(i), a_Src, a_Offset + i * 2) Then
                Return False
            End If
        Next
        If a_ByteOrder <> 0 Then
            ' For byte order 1 the text holds the high byte first, so reversing gives the
            ' LSB-first order that BitConverter reads.
            Array.Reverse(a_Bytes)
        End If
        Return True
    End Function

#End Region

#Region " Integer conversion "

    Public Function IntToUInt16(ByVal a_Value As Integer) As UInt16
        ' Keeps the low 16 bits: -1 gives 65535 and 65541 gives 5.
        Return CUShort(a_Value And &HFFFF)
    End Function

    Public Function UInt16ToInt(ByVal a_Value As UInt16) As Integer
        Return a_Value
    End Function

#End Region

End Class

