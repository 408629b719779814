Imports System.Globalization

''' <summary>
''' Reads big-endian values out of hex text, two characters a byte. Every offset is a character
''' position, so character 40 is byte 20.
''' </summary>
Friend Class CRawConv

    ''' <summary>The byte at a_Offset; False where the text holds no hex byte there.</summary>
    Public Function FromHex(ByRef a_Value As Byte, ByVal a_Src As String, ByVal a_Offset As Integer) As Boolean
        If a_Offset + 2 > a_Src.Length Then Return False
        Return Byte.TryParse(a_Src.Substring(a_Offset, 2), NumberStyles.AllowHexSpecifier, CultureInfo.InvariantCulture, a_Value)
    End Function

    ''' <summary>
    ''' The 4-byte IEEE single at a_Offset. a_ByteOrder 0 reads the most significant byte first, any
    ''' other value the least significant first.
    ''' </summary>
    Public Function FromHex(ByRef a_Value As Single, ByVal a_Src As String, ByVal a_Offset As Integer, ByVal a_ByteOrder As Integer) As Boolean
        Dim l_Bytes(3) As Byte
        For l_Index As Integer = 0 To 3
            If Not FromHex(l_Bytes(l_Index), a_Src, a_Offset + l_Index * 2) Then Return False
        Next
        If (a_ByteOrder = 0) = BitConverter.IsLittleEndian Then Array.Reverse(l_Bytes)
        a_Value = BitConverter.ToSingle(l_Bytes, 0)
        Return True
    End Function

    Public Function GetIntegerFromUint16(ByVal a_Src As String, ByVal a_Offset As Integer) As Integer
        Return Convert.ToUInt16(a_Src.Substring(a_Offset, 4), 16)
    End Function

    Public Function GetIntegerFromInt16(ByVal a_Src As String, ByVal a_Offset As Integer) As Integer
        Return Convert.ToInt16(a_Src.Substring(a_Offset, 4), 16)
    End Function

End Class
