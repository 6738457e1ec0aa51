' Tests of each use of ISO_8583 through its public surface, then of the rules those uses rest
' on. Binary frames are spelled out as characters: Chr(1), the frame, then vbCr.
Public Class ISO_8583Tests

    ' 1804/831 with field 11 "000123", field 24 "831" and field 47 holding E1 08 9F1A 02 0246 5A 01 11.
    Private Const sText As String = "18040020010000020000000123831010E1089F1A0202465A0111"
    ''' <summary>
    ''' The framed binary form of sText: BuildsFramedBinaryAndParsesItBack expects exactly this from
    ''' sText once Syntax2 is set, and it opens with Chr(1) and closes with vbCr.
    ''' </summary>
    Private Shared ReadOnly sFramed As String = Chr(1) & " U1#X#D#@ #A#@#@#B#@#@#@#A###H1#@#P&a#H&#_#Z#B#BFZ#A#QX" & vbCr
    ''' <summary>
    ''' The same message in the raw layout: number and bitmask as plain bytes, field 11 as three
    ''' digit bytes, field 24 as "0831" with a pad nibble, and field 47 behind a two-byte length
    ''' "0010" counting its 10 bytes.
    ''' </summary>
    Private Const sRawHex As String = "1804002001000002000000012308310010E1089F1A0202465A0111"

    ''' <summary>
    ''' Latin1 keeps one byte per character, so Chr(1), vbCr and the escape characters of a frame
    ''' each stay a single byte.
    ''' </summary>
    Private Shared Function Bytes(ByVal sValue As String) As Byte()
        Return System.Text.Encoding.Latin1.GetBytes(sValue)
    End Function
    Private Shared Function Text(ByVal sData() As Byte) As String
        Return System.Text.Encoding.Latin1.GetString(sData)
    End Function
    ''' <summary>
    ''' The "unset" start shows whether BitRead wrote the argument at all; EditsFieldsAndBitmask
    ''' sees Nothing come back for a reset field.
    ''' </summary>
    Private Shared Function Read(ByVal objMsg As ISO_8583, ByVal iBit As Integer) As String
        Dim sValue As String = "unset"
        objMsg.BitRead(iBit, sValue)
        Return sValue
    End Function
    Private Shared Function Built(ByVal objMsg As ISO_8583) As String
        Dim sData() As Byte
        Assert.True(objMsg.MessageGet(sData))
        Return Text(sData)
    End Function
    ''' <summary>
    ''' Shared by every layout: in each of them field 47 reads back as hex text, though the text
    ''' layout's prefix "010" counts its 10 bytes, not its 20 characters.
    ''' </summary>
    Private Shared Sub AssertSample(ByVal objMsg As ISO_8583)
        Assert.Equal(1804, objMsg.MessageNumber)
        Assert.Equal("000123", Read(objMsg, 11))
        Assert.Equal("831", Read(objMsg, 24))
        Assert.Equal("E1089F1A0202465A0111", Read(objMsg, 47))
        Assert.False(objMsg.BitExist(12))
    End Sub

    <Fact>
    Public Sub ParsesTextLayout()
        Dim objMsg As New ISO_8583()
        Assert.True(objMsg.MessagePut(Bytes(sText)))
        AssertSample(objMsg)
        Dim iAction As Integer
        ' The Integer overload of BitRead turns the text "831" into the number 831.
        Assert.True(objMsg.BitRead(24, iAction))
        Assert.Equal(831, iAction)
        Assert.True(objMsg.BitExist(47))
    End Sub

    <Fact>
    Public Sub BuildsTextLayoutWithPadding()
        Dim objMsg As New ISO_8583()
        objMsg.MessageNumber = 1804
        objMsg.BitWrite(11, 123)
        objMsg.BitWrite(37, "AB")
        objMsg.BitWrite(32, "123456")
        objMsg.BitWrite(52, "AB")
        Dim sMessage As String = Nothing
        Assert.True(objMsg.MessageGet(sMessage))
        ' Fields come out in bit order, not write order: 11 as "000123", 32 as "06" plus its
        ' digits, 37 space-padded to 12, 52 zero-padded to 16; mask bytes 20, 01, 08 and 10 mark
        ' bits 11, 32, 37 and 52.
        Assert.Equal("1804002000010800100000012306123456AB          AB00000000000000", sMessage)
        Assert.Equal(sMessage, Built(objMsg))
        ' Parsing the built text keeps field 52's zero padding as part of the value.
        Assert.Equal("AB00000000000000", Read(New ISO_8583(Bytes(sMessage)), 52))
    End Sub

    <Fact>
    Public Sub ParsesFramedBinary()
        Dim objMsg As New ISO_8583()
        objMsg.Syntax2 = True
        ' Syntax2 alone selects the framed layout; Syntax1 is left False.
        Assert.True(objMsg.MessagePut(Bytes(sFramed)))
        AssertSample(objMsg)
    End Sub

    <Fact>
    Public Sub BuildsFramedBinaryAndParsesItBack()
        Dim objMsg As New ISO_8583(Bytes(sText))
        objMsg.Syntax2 = True
        Assert.Equal(sFramed, Built(objMsg))
        ' With Compress set the frame differs, but parsing it and rebuilding as text must give
        ' sText back, so packing loses nothing.
        objMsg.Compress = True
        Dim objBack As New ISO_8583(Bytes(Built(objMsg)), True)
        objBack.Syntax2 = False
        Assert.Equal(sText, Built(objBack))
    End Sub

    <Fact>
    Public Sub ParsesAndBuildsRawBinary()
        Dim objMsg As New ISO_8583()
        objMsg.Syntax2 = True
        objMsg.Syntax1 = True
        Assert.True(objMsg.MessagePut(GeneralConvert.Hex2Bytes(sRawHex)))
        AssertSample(objMsg)
        Dim sData() As Byte
        Assert.True(objMsg.MessageGet(sData))
        Assert.Equal(sRawHex, GeneralConvert.Bytes2Hex(sData))
    End Sub

    <Fact>
    Public Sub ConstructorsParseAtOnce()
        AssertSample(New ISO_8583(Bytes(sText)))
        AssertSample(New ISO_8583(Bytes(sFramed), True))
        ' The constructor's flags take the places of Syntax2 and then Syntax1, and the message is
        ' parsed at once.
        AssertSample(New ISO_8583(GeneralConvert.Hex2Bytes(sRawHex), True, True))
    End Sub

    <Fact>
    Public Sub EditsFieldsAndBitmask()
        Dim objMsg As New ISO_8583(Bytes(sText))
        Assert.True(objMsg.BitWrite(11, 77))
        Assert.True(objMsg.BitWrite(42, Bytes("SHOP")))
        ' Reset clears only the bit: BitRead then returns False and zeroes the Integer, yet
        ' BitSet(24) brings "831" back.
        Assert.True(objMsg.BitReset(24))
        Dim iValue As Integer = -1
        Assert.False(objMsg.BitRead(24, iValue))
        Assert.Equal(0, iValue)
        Assert.Null(Read(objMsg, 24))
        Assert.True(objMsg.BitSet(24))
        Assert.Equal("831", Read(objMsg, 24))
        Assert.True(objMsg.BitWrite(96, "9F1A020246"))
        Assert.True(objMsg.BitExist(1))
        ' Field 96 needs the second mask, so bit 1 is set (first byte 80) and 16 more hex
        ' characters follow; 11 reads "000077", 42 pads "SHOP" to 15 and 96 carries a three-digit
        ' byte count "005".
        Assert.Equal("180480200100004200000000000100000000000077831SHOP           010E1089F1A0202465A01110059F1A020246", Built(objMsg))
        Assert.True(objMsg.BitReset(96))
        Assert.False(objMsg.BitExist(1))
        ' With no bit above 64 left, bit 1 and the second mask are dropped.
        Assert.Equal("18040020010000420000000077831SHOP           010E1089F1A0202465A0111", Built(objMsg))
    End Sub

    <Fact>
    Public Sub MessageNumberShapesField39AndBabsFields()
        Dim objMsg As New ISO_8583()
        objMsg.MessageNumber = 1844
        objMsg.BitWrite(39, "5")
        ' For 1844, field 39 is written as the single "5"; for 810 it becomes "5 ", padded to two
        ' characters.
        Assert.Equal("18440000000002000000005", Built(objMsg))
        objMsg.MessageNumber = 810
        Assert.Equal("08100000000002000000" & "5 ", Built(objMsg))
        Dim objBabs As New ISO_8583()
        objBabs.BABS = True
        objBabs.MessageNumber = 1804
        objBabs.BitWrite(33, "123")
        objBabs.BitWrite(41, "T1")
        objBabs.BitWrite(72, "abc")
        objBabs.Syntax2 = True
        objBabs.Syntax1 = True
        Dim sData() As Byte
        Assert.True(objBabs.MessageGet(sData))
        ' With BABS, field 33 is ten digits with no length prefix, field 41 is "T1" padded with
        ' spaces to 16 bytes and field 72 carries a two-byte length 0003 before "abc".
        Assert.Equal("1804" & "80000000808000000100000000000000" & "0000000123" & "5431" & _
            String.Concat(Enumerable.Repeat("20", 14)) & "0003616263", GeneralConvert.Bytes2Hex(sData))
    End Sub

    <Fact>
    Public Sub DebugMessageLabelsFieldsAndDumpsBerTlv()
        Dim sDump As String = New ISO_8583(Bytes(sText)).DebugMessage()
        Assert.Contains("Verkonhallintapyyntö (Yhteystesti)", sDump)
        ' Label and padding fill 44 characters, so every value starts in the same column.
        Assert.Contains("  0=Sanomanumero" & New String(" "c, 28) & "1804", sDump)
        Assert.Contains("  1=BitMask" & New String(" "c, 33) & "00000000 00100000 00000001 00000000", sDump)
        Assert.Contains(" 11=Tapahtumanumero" & New String(" "c, 25) & "000123", sDump)
        Assert.Contains(" 12=Tapahtumapäivä ja -aika" & New String(" "c, 17) & "<missing>", sDump)
        Assert.Contains(" 94=Sanoman lähettäjän tunnus" & New String(" "c, 15) & "<missing>", sDump)
        ' Field 47 is dumped as BER-TLV: E1 is constructed, so its children are indented four more
        ' spaces; vbCr is removed because WriteLine ends lines with the platform newline.
        Assert.Contains("    E1 (8)" & vbLf & "        9F1A (2) 0246", sDump.Replace(vbCr, ""))
        Assert.Contains("        5A (1) 11", sDump)
    End Sub

    <Fact>
    Public Sub ErrorPathsReturnFalseOrEmpty()
        Dim objMsg As New ISO_8583()
        Assert.False(objMsg.MessagePut(Nothing))
        Assert.False(objMsg.MessagePut(New Byte() {}))
        Assert.False(objMsg.BitExist(2))
        Assert.Equal("", objMsg.DebugMessage())
        ' Bit 1 is the mask itself and cannot take a value, and bit 5 is refused as well.
        Assert.False(objMsg.BitWrite(1, "x"))
        Assert.False(objMsg.BitWrite(5, "x"))
        ' Bits are accepted only from 1 to 128.
        Assert.False(objMsg.BitSet(0))
        Assert.False(objMsg.BitSet(129))
        Assert.False(objMsg.BitReset(129))
        ' Setting a bit with no value is allowed, but building then fails and leaves sData as
        ' Nothing.
        Assert.True(objMsg.BitSet(2))
        Dim sData() As Byte = Nothing
        Assert.False(objMsg.MessageGet(sData))
        Assert.Null(sData)
        ' Thirty characters stop inside field 11, so parsing fails.
        Assert.False(objMsg.MessagePut(Bytes(sText.Substring(0, 30))))
        objMsg.Syntax2 = True
        ' A frame must open with Chr(1), and changing its closing characters also makes parsing
        ' fail.
        Assert.False(objMsg.MessagePut(Bytes(Chr(2) & sFramed.Substring(1))))
        Assert.False(objMsg.MessagePut(Bytes(sFramed.Replace("QX", "QY"))))
        objMsg.Syntax1 = True
        ' Twenty raw bytes end before field 47 is complete.
        Assert.False(objMsg.MessagePut(GeneralConvert.Hex2Bytes(sRawHex.Substring(0, 40))))
    End Sub

    ' Escape coding: bytes 0-31 and 127 flipped with Xor 64 behind "#", the markers behind "#",
    ' and the top bit as an "&" prefix; Compress packs runs of 3 or more only.
    <Fact>
    Public Sub FramedBinaryEscapesAndPacksRuns()
        Dim objMsg As New ISO_8583()
        objMsg.MessageNumber = 1804
        objMsg.BitWrite(62, "000A1F7F23267E808AFF41")
        objMsg.Syntax2 = True
        Dim sFrame As String = Chr(1) & " R1#X#D#@#@#@#@#@#@#@#D#@#Q#@#J#_#?###&#~&#@&#J&#?A""" & vbCr
        Assert.Equal(sFrame, Built(objMsg))
        ' Reading the frame back restores every escaped byte of field 62.
        Assert.Equal("000A1F7F23267E808AFF41", Read(New ISO_8583(Bytes(sFrame), True), 62))
        Dim objRun As New ISO_8583()
        objRun.MessageNumber = 1804
        objRun.BitWrite(48, "AAAABBC")
        objRun.Syntax2 = True
        objRun.Compress = True
        sFrame = Chr(1) & " 81#X#D~%#@#A~##@#G~$ABBCP" & vbCr
        Assert.Equal(sFrame, Built(objRun))
        Assert.Equal("AAAABBC", Read(New ISO_8583(Bytes(sFrame), True), 48))
    End Sub

    ' Odd digit counts carry one pad nibble in front, for fixed and variable N fields.
    <Fact>
    Public Sub RawBinaryPadsOddDigitCounts()
        Dim objMsg As New ISO_8583()
        objMsg.Syntax2 = True
        objMsg.Syntax1 = True
        objMsg.MessageNumber = 1100
        objMsg.BitWrite(23, "1")
        objMsg.BitWrite(32, "12345")
        Dim sData() As Byte
        Assert.True(objMsg.MessageGet(sData))
        ' Field 23 holds three digits, so "1" becomes 001 and is sent as 0001; field 32's five
        ' digits get the length byte 05 and a leading pad nibble.
        Assert.Equal("11000000020100000000" & "0001" & "05012345", GeneralConvert.Bytes2Hex(sData))
        Dim objBack As New ISO_8583(sData, True, True)
        ' The fixed field reads back zero-padded as "001".
        Assert.Equal("001", Read(objBack, 23))
        Assert.Equal("12345", Read(objBack, 32))
    End Sub

    ' The 16-byte mask stays while any bit above 64 is set, and goes with the last one.
    <Fact>
    Public Sub SecondaryBitmaskFollowsHighBits()
        Dim objMsg As New ISO_8583()
        objMsg.MessageNumber = 1804
        objMsg.BitWrite(75, 5)
        objMsg.BitWrite(93, "1")
        ' Bits 75 and 93 both fall in the second mask (bytes 20 and 08); 75 is ten zero-padded
        ' digits, 93 a two-digit length "01" and then "1".
        Assert.Equal("1804800000000000000000200008000000000000000005011", Built(objMsg))
        Assert.True(objMsg.BitReset(93))
        ' Bit 75 still lies above 64, so the second mask stays.
        Assert.True(objMsg.BitExist(1))
        Assert.True(objMsg.BitReset(75))
        Assert.False(objMsg.BitExist(1))
        Assert.Equal("18040000000000000000", Built(objMsg))
        Assert.False(objMsg.BitExist(75))
    End Sub

    ' BER-TLV: two-byte tags, the &H81 length form, and data that is not hex.
    <Fact>
    Public Sub DebugMessageDecodesLongTlvAndFailsOnBadHex()
        Dim objMsg As New ISO_8583()
        objMsg.MessageNumber = 1340
        ' Length byte 80 after &H81 means 128, so the 256 hex characters form one primitive object
        ' of 128 bytes.
        objMsg.BitWrite(96, "9F1A8180" & New String("A", 256))
        Assert.Contains("    9F1A (128) " & New String("A", 256), objMsg.DebugMessage())
        objMsg.BitWrite(96, "XYZ")
        ' Text that is not hex makes the whole dump return "", not just the field 96 part.
        Assert.Equal("", objMsg.DebugMessage())
    End Sub

End Class
