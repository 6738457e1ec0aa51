' Conversion helpers that ISO_8583 uses for hex text, bit masks, ISO-8859-1 text and padding.
''' -----------------------------------------------------------------------------
''' <summary>
''' Yleiset muunnokset: hex, bitit, merkkijonot ja täytteet.
''' </summary>
''' -----------------------------------------------------------------------------
Public Class GeneralConvert

    Private Shared ReadOnly objLatin1 As System.Text.Encoding = System.Text.Encoding.Latin1

    ''' <summary>
    ''' Two hex characters per byte, either case. Throws on text that is not hex.
    ''' </summary>
    Public Shared Function Hex2Bytes(ByVal sHex As String) As Byte()
        Return Convert.FromHexString(sHex)
    End Function
    ''' <summary>
    ''' Upper-case hex, two characters per byte.
    ''' </summary>
    Public Shared Function Bytes2Hex(ByVal sData() As Byte) As String
        Return Convert.ToHexString(sData)
    End Function
    ''' <summary>
    ''' One character per byte with the same code (ISO-8859-1).
    ''' </summary>
    Public Shared Function Bytes2String(ByVal sData() As Byte) As String
        Return objLatin1.GetString(sData)
    End Function
    ''' <summary>
    ''' Each byte as eight "0"/"1" digits, most significant bit first, joined by sSeparator.
    ''' </summary>
    Public Shared Function Bytes2BitString(ByVal sData() As Byte, ByVal sSeparator As String) As String
        Dim arrBytes(sData.Length - 1) As String
        For iPos As Integer = 0 To sData.Length - 1
            arrBytes(iPos) = TeeAlkuNolla(Convert.ToString(sData(iPos), 2), 8)
        Next
        Return String.Join(sSeparator, arrBytes)
    End Function
    ''' <summary>
    ''' Reads bit iIndex, counted from 0 at the most significant bit of the first byte.
    ''' </summary>
    Public Shared Function StrReadBit(ByVal sData() As Byte, ByVal iIndex As Integer) As Boolean
        Return (sData(iIndex \ 8) And (&H80 >> (iIndex Mod 8))) <> 0
    End Function
    ''' <summary>
    ''' Sets or clears bit iIndex in place, counted as in StrReadBit.
    ''' </summary>
    Public Shared Function StrWriteBit(ByVal sData() As Byte, ByVal iIndex As Integer, ByVal bValue As Boolean) As Boolean
        Dim bMask As Byte = CByte(&H80 >> (iIndex Mod 8))
        If bValue Then
            sData(iIndex \ 8) = sData(iIndex \ 8) Or bMask
        Else
            sData(iIndex \ 8) = sData(iIndex \ 8) And Not bMask
        End If
        Return True
    End Function
    ''' <summary>
    ''' Leading "0"s to iLen characters; a longer value is not cut.
    ''' </summary>
    Public Shared Function TeeAlkuNolla(ByVal sValue As String, ByVal iLen As Integer) As String
        Return TeeEtuMerkki(sValue, "0", iLen)
    End Function
    ''' <summary>
    ''' Leading sChar to iLen characters; a longer value is not cut.
    ''' </summary>
    Public Shared Function TeeEtuMerkki(ByVal sValue As String, ByVal sChar As String, ByVal iLen As Integer) As String
        Return sValue.PadLeft(iLen, CChar(sChar))
    End Function
    ''' <summary>
    ''' Trailing sChar to iLen characters; a longer value is not cut.
    ''' </summary>
    Public Shared Function TeeLoppuMerkki(ByVal sValue As String, ByVal sChar As String, ByVal iLen As Integer) As String
        Return sValue.PadRight(iLen, CChar(sChar))
    End Function
    ''' <summary>
    ''' Trailing spaces to iLen characters; a longer value is not cut.
    ''' </summary>
    Public Shared Function TeeLoppuSpace(ByVal sValue As String, ByVal iLen As Integer) As String
        Return TeeLoppuMerkki(sValue, " ", iLen)
    End Function

End Class
