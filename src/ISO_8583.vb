' Parses ISO 8583 card messages into per-field strings and builds them back from those strings,
' all inside one ISO_8583 instance. The field table built by the constructor and the bitmask
' together drive every step. MessagePut reads either a text layout or, when Syntax2 is set, a
' binary layout, which may also be framed and escape-encoded. MessageGet walks the same table in
' the same order to write the message back out. BitWrite, BitRead, BitSet, BitReset and BitExist
' edit the fields and the bitmask in between, and DebugMessage labels each present field from a
' static table keyed by message number, action code (field 24) and bit.
Option Explicit On 

Imports System.IO
''' -----------------------------------------------------------------------------
''' <summary>
''' Kortiston Kortinkysely byte viesti puretaan BitX muuttujiksi.
''' </summary>
''' -----------------------------------------------------------------------------
Public Class ISO_8583

    ''' <summary>
    ''' Field encodings used by MessagePut and MessageGet. In the binary layout N and Z are packed
    ''' two digits per byte, and B is kept as hex text with two characters per byte. AN, ANS and ANP
    ''' are all copied as plain characters, and no branch treats them differently.
    ''' </summary>
    Private Enum BitFormat As Integer
        N = 1
        AN = 2
        ANS = 3
        B = 4
        Z = 5
        ANP = 6
    End Enum
    ''' <summary>
    ''' One entry of the field table: a bit number, its encoding, its length rule and the value
    ''' currently held for it.
    ''' </summary>
    Private Class GenericBit
        Friend Bit As Integer
        Friend Format As BitFormat
        ''' <summary>
        ''' For fixed fields this is the exact length; for variable fields it is the maximum. It
        ''' counts digits for N and Z, characters for AN, ANS and ANP, and bytes for B. A value
        ''' below 100 selects the short length prefix (one byte in binary, two digits in text); 100
        ''' or more selects the long one (two bytes in binary, three digits in text).
        ''' </summary>
        Friend Len As Integer
        Friend FixedLen As Boolean
        ''' <summary>
        ''' Held as text in every format: decimal digits for N and Z, characters for AN, ANS and
        ''' ANP, and hex characters for B. The hex form is why DebugMessage can pass B data to
        ''' Hex2Bytes.
        ''' </summary>
        Friend Data As String

        Public Sub New(ByVal iBit As Integer, ByVal eFormat As BitFormat, ByVal iLen As Integer, ByVal bFixed As Boolean)
            Bit = iBit
            Format = eFormat
            Len = iLen
            FixedLen = bFixed
        End Sub
    End Class
    ''' <summary>
    ''' One row of the debug label table. The key is the triple of MessageNumber, ActionCode and
    ''' Bit; Bit 0 holds the title line for the whole message.
    ''' </summary>
    Private Structure DebugInfo
        Public MessageNumber As Integer
        Public ActionCode As Integer
        Public Bit As Integer
        Public Name As String
        ''' <summary>
        ''' When True, DebugMessage also decodes the field's hex data with BER_TLV and prints the
        ''' nested dump under the field line.
        ''' </summary>
        Public TLVBER As Boolean
        Public Sub New(ByVal iMessageNumber As Integer, ByVal iActionCode As Integer, ByVal iBit As Integer, ByVal sName As String)
            MessageNumber = iMessageNumber
            ActionCode = iActionCode
            Bit = iBit
            Name = sName
            TLVBER = False
        End Sub
        Public Sub New(ByVal iMessageNumber As Integer, ByVal iActionCode As Integer, ByVal iBit As Integer, ByVal sName As String, ByVal bTLVBER As Boolean)
            MessageNumber = iMessageNumber
            ActionCode = iActionCode
            Bit = iBit
            Name = sName
            TLVBER = bTLVBER
        End Sub
    End Structure
    ''' <summary>
    ''' Only has an effect while Syntax2 is True. In that case the binary bytes are read and written
    ''' as they are, with no framing and no escape encoding.
    ''' </summary>
    Public Syntax1 As Boolean = False
    ''' <summary>
    ''' Selects the binary layout in MessagePut and MessageGet. When False, the text layout with a
    ''' four-digit message number and a hex bitmask is used.
    ''' </summary>
    Public Syntax2 As Boolean = False
    ''' <summary>
    ''' Turns on run-length packing in TeeKoodaus. It therefore only matters for binary output that
    ''' is also framed (Syntax2 True, Syntax1 False), and it must be set before MessageGet is
    ''' called.
    ''' </summary>
    Public Compress As Boolean = False
    ''' <summary>
    ''' Read only inside the MessageNumber setter. It must therefore be set before MessageNumber is
    ''' assigned, and before MessagePut is called, because MessagePut assigns MessageNumber. The
    ''' constructors that take bytes parse at once, so they never see a BABS value.
    ''' </summary>
    Public BABS As Boolean = False
    ''' <summary>
    ''' Instance field table, filled in ascending bit order by the constructor. Fields are
    ''' positional on the wire, so that order is also the parse and build order. Only bits listed
    ''' here can be read or written.
    ''' </summary>
    Private arrBits() As GenericBit
    Private iMessageNumber As Integer
    ''' <summary>
    ''' Primary bitmask of 8 bytes, or 16 bytes when bit 1 is set to flag a secondary map for bits
    ''' 65 to 128. It is Nothing until MessagePut or BitSet creates it.
    ''' </summary>
    Private BitMask() As Byte
    ''' <summary>
    ''' Labels for DebugMessage. FindDebugInfo searches linearly and takes the first row whose three
    ''' keys all match. Messages below 1000, and a few others such as 1114, 1340 and 1414, are
    ''' stored with action code 0. That is the value DebugMessage gets when field 24 is absent,
    ''' because BitRead then writes 0. The rows for bits 47, 55 and 96 carry the TLVBER flag.
    ''' </summary>
    Private Shared arrInfo() As DebugInfo = New DebugInfo() _
      {New DebugInfo(100, 0, 0, "Varmennuskysely (vanha)") _
     , New DebugInfo(100, 0, 2, "Kortin numero") _
     , New DebugInfo(100, 0, 3, "Prosessointikoodi") _
     , New DebugInfo(100, 0, 4, "Ostoksen summa") _
     , New DebugInfo(100, 0, 7, "Tapahtumapäivä ja -aika") _
     , New DebugInfo(100, 0, 11, "Sanoman numero") _
     , New DebugInfo(100, 0, 14, "Kortin voimassaolo") _
     , New DebugInfo(100, 0, 18, "Toimialakoodi") _
     , New DebugInfo(100, 0, 32, "Varmentaja") _
     , New DebugInfo(100, 0, 33, "Reitittäjä") _
     , New DebugInfo(100, 0, 35, "Kortin tiedot") _
     , New DebugInfo(100, 0, 41, "Päätteen tunnus") _
     , New DebugInfo(100, 0, 42, "Varmennuksen pyytäjän tunnus") _
     , New DebugInfo(100, 0, 49, "Valuuttakoodi") _
     , New DebugInfo(100, 0, 52, "PIN_koodi salakirjoitettuna") _
     , New DebugInfo(101, 0, 0, "Varmennuskyselyn toisto (vanha)") _
     , New DebugInfo(101, 0, 2, "Kortin numero") _
     , New DebugInfo(101, 0, 3, "Prosessointikoodi") _
     , New DebugInfo(101, 0, 4, "Ostoksen summa") _
     , New DebugInfo(101, 0, 7, "Tapahtumapäivä ja -aika") _
     , New DebugInfo(101, 0, 11, "Sanoman numero") _
     , New DebugInfo(101, 0, 14, "Kortin voimassaolo") _
     , New DebugInfo(101, 0, 18, "Toimialakoodi") _
     , New DebugInfo(101, 0, 32, "Varmentaja") _
     , New DebugInfo(101, 0, 33, "Reitittäjä") _
     , New DebugInfo(101, 0, 35, "Kortin tiedot") _
     , New DebugInfo(101, 0, 41, "Päätteen tunnus") _
     , New DebugInfo(101, 0, 42, "Varmennuksen pyytäjän tunnus") _
     , New DebugInfo(101, 0, 49, "Valuuttakoodi") _
     , New DebugInfo(101, 0, 52, "PIN_koodi salakirjoitettuna") _
     , New DebugInfo(110, 0, 0, "Vastaus Varmennuskyselyyn (vanha)") _
     , New DebugInfo(110, 0, 2, "Kortin numero") _
     , New DebugInfo(110, 0, 3, "Prosessointikoodi") _
     , New DebugInfo(110, 0, 4, "Ostoksen summa") _
     , New DebugInfo(110, 0, 7, "Tapahtumapäivä ja -aika") _
     , New DebugInfo(110, 0, 11, "Sanoman numero") _
     , New DebugInfo(110, 0, 32, "Varmentaja") _
     , New DebugInfo(110, 0, 33, "Reitittäjä") _
     , New DebugInfo(110, 0, 38, "Varmennustunnus") _
     , New DebugInfo(110, 0, 39, "Vastauskoodi") _
     , New DebugInfo(110, 0, 41, "Päätteen tunnus") _
     , New DebugInfo(110, 0, 42, "Varmennuksen pyytäjän tunnus") _
     , New DebugInfo(110, 0, 47, "Sanomateksti") _
     , New DebugInfo(110, 0, 49, "Valuuttakoodi") _
     , New DebugInfo(400, 0, 0, "Varmennuksen peruutus (vanha)") _
     , New DebugInfo(400, 0, 2, "Kortin numero") _
     , New DebugInfo(400, 0, 3, "Prosessointikoodi") _
     , New DebugInfo(400, 0, 4, "Ostoksen summa") _
     , New DebugInfo(400, 0, 7, "Tapahtumapäivä ja -aika") _
     , New DebugInfo(400, 0, 11, "Sanoman numero") _
     , New DebugInfo(400, 0, 18, "Toimialakoodi") _
     , New DebugInfo(400, 0, 32, "Varmentaja") _
     , New DebugInfo(400, 0, 33, "Reitittäjä") _
     , New DebugInfo(400, 0, 35, "Kortin tiedot") _
     , New DebugInfo(400, 0, 38, "Alkuperäinen varmennustunnus") _
     , New DebugInfo(400, 0, 39, "Alkuperäinen vastauskoodi") _
     , New DebugInfo(400, 0, 41, "Päätteen tunnus") _
     , New DebugInfo(400, 0, 42, "Peruutuksen pyytäjän tunnus") _
     , New DebugInfo(400, 0, 47, "Alkuperäinen pyytäjä tunnus") _
     , New DebugInfo(400, 0, 49, "Valuuttakoodi") _
     , New DebugInfo(400, 0, 52, "PIN_koodi salakirjoitettuna") _
     , New DebugInfo(400, 0, 90, "Alkuperäinen sanomatiedot") _
     , New DebugInfo(401, 0, 0, "Varmennuksen peruutus toisto (vanha)") _
     , New DebugInfo(401, 0, 2, "Kortin numero") _
     , New DebugInfo(401, 0, 3, "Prosessointikoodi") _
     , New DebugInfo(401, 0, 4, "Ostoksen summa") _
     , New DebugInfo(401, 0, 7, "Tapahtumapäivä ja -aika") _
     , New DebugInfo(401, 0, 11, "Sanoman numero") _
     , New DebugInfo(401, 0, 18, "Toimialakoodi") _
     , New DebugInfo(401, 0, 32, "Varmentaja") _
     , New DebugInfo(401, 0, 33, "Reitittäjä") _
     , New DebugInfo(401, 0, 35, "Kortin tiedot") _
     , New DebugInfo(401, 0, 38, "Alkuperäinen varmennustunnus") _
     , New DebugInfo(401, 0, 39, "Alkuperäinen vastauskoodi") _
     , New DebugInfo(401, 0, 41, "Päätteen tunnus") _
     , New DebugInfo(401, 0, 42, "Peruutuksen pyytäjän tunnus") _
     , New DebugInfo(401, 0, 47, "Alkuperäinen pyytäjä tunnus") _
     , New DebugInfo(401, 0, 49, "Valuuttakoodi") _
     , New DebugInfo(401, 0, 52, "PIN_koodi salakirjoitettuna") _
     , New DebugInfo(401, 0, 90, "Alkuperäinen sanomatiedot") _
     , New DebugInfo(410, 0, 0, "Varmennuksen peruutus vastaus (vanha)") _
     , New DebugInfo(410, 0, 2, "Kortin numero") _
     , New DebugInfo(410, 0, 3, "Prosessointikoodi") _
     , New DebugInfo(410, 0, 4, "Ostoksen summa") _
     , New DebugInfo(410, 0, 7, "Tapahtumapäivä ja -aika") _
     , New DebugInfo(410, 0, 11, "Sanoman numero") _
     , New DebugInfo(410, 0, 32, "Peruuttaja") _
     , New DebugInfo(410, 0, 33, "Reitittäjä") _
     , New DebugInfo(410, 0, 39, "Vastauskoodi") _
     , New DebugInfo(410, 0, 41, "Päätteen tunnus") _
     , New DebugInfo(410, 0, 42, "Peruutuksen pyytäjän tunnus") _
     , New DebugInfo(410, 0, 47, "Sanomateksdti") _
     , New DebugInfo(410, 0, 49, "Valuuttakoodi") _
     , New DebugInfo(410, 0, 90, "Alkuperäinen sanomatiedot") _
     , New DebugInfo(1104, 100, 0, "Varmennuskysely Tarkka summa") _
     , New DebugInfo(1104, 100, 2, "Kortin numero") _
     , New DebugInfo(1104, 100, 3, "Prosessointikoodi") _
     , New DebugInfo(1104, 100, 4, "Summa, tapahtumavaluutta") _
     , New DebugInfo(1104, 100, 11, "Tapahtumanumero") _
     , New DebugInfo(1104, 100, 12, "Tapahtumapäivä ja -aika") _
     , New DebugInfo(1104, 100, 14, "Kortin voimassaoloaika") _
     , New DebugInfo(1104, 100, 22, "Palvelutunniste") _
     , New DebugInfo(1104, 100, 23, "Kortinnumeron järjestysnumero") _
     , New DebugInfo(1104, 100, 24, "Toimintokoodi") _
     , New DebugInfo(1104, 100, 25, "Syykoodi") _
     , New DebugInfo(1104, 100, 26, "Maksunsaajan liikealatunnus") _
     , New DebugInfo(1104, 100, 35, "Magneettijuovan ura2:n tiedot") _
     , New DebugInfo(1104, 100, 37, "Arkistointitunnus") _
     , New DebugInfo(1104, 100, 41, "Pyytäjän päätteen tunnus") _
     , New DebugInfo(1104, 100, 42, "Varmennuksen pyytäjän tunnus") _
     , New DebugInfo(1104, 100, 43, "Pyytäjän osoitetiedot") _
     , New DebugInfo(1104, 100, 47, "Lisätiedot", True) _
     , New DebugInfo(1104, 100, 49, "Valuuttakoodi") _
     , New DebugInfo(1104, 100, 52, "Tunnuslukulohko (PIN)") _
     , New DebugInfo(1104, 100, 53, "Salaustiedot") _
     , New DebugInfo(1104, 100, 55, "Sirun tiedot", True) _
     , New DebugInfo(1104, 101, 0, "Varmennuskysely Arvioitu summa") _
     , New DebugInfo(1104, 101, 2, "Kortin numero") _
     , New DebugInfo(1104, 101, 3, "Prosessointikoodi") _
     , New DebugInfo(1104, 101, 4, "Summa, tapahtumavaluutta") _
     , New DebugInfo(1104, 101, 11, "Tapahtumanumero") _
     , New DebugInfo(1104, 101, 12, "Tapahtumapäivä ja -aika") _
     , New DebugInfo(1104, 101, 14, "Kortin voimassaoloaika") _
     , New DebugInfo(1104, 101, 22, "Palvelutunniste") _
     , New DebugInfo(1104, 101, 23, "Kortinnumeron järjestysnumero") _
     , New DebugInfo(1104, 101, 24, "Toimintokoodi") _
     , New DebugInfo(1104, 101, 25, "Syykoodi") _
     , New DebugInfo(1104, 101, 26, "Maksunsaajan liikealatunnus") _
     , New DebugInfo(1104, 101, 35, "Magneettijuovan ura2:n tiedot") _
     , New DebugInfo(1104, 101, 37, "Arkistointitunnus") _
     , New DebugInfo(1104, 101, 41, "Pyytäjän päätteen tunnus") _
     , New DebugInfo(1104, 101, 42, "Varmennuksen pyytäjän tunnus") _
     , New DebugInfo(1104, 101, 43, "Pyytäjän osoitetiedot") _
     , New DebugInfo(1104, 101, 47, "Lisätiedot", True) _
     , New DebugInfo(1104, 101, 49, "Valuuttakoodi") _
     , New DebugInfo(1104, 101, 52, "Tunnuslukulohko (PIN)") _
     , New DebugInfo(1104, 101, 53, "Salaustiedot") _
     , New DebugInfo(1104, 101, 55, "Sirun tiedot", True) _
     , New DebugInfo(1105, 100, 0, "Varmennuskyselyn toisto Tarkka summa") _
     , New DebugInfo(1105, 100, 2, "Kortin numero") _
     , New DebugInfo(1105, 100, 3, "Prosessointikoodi") _
     , New DebugInfo(1105, 100, 4, "Summa, tapahtumavaluutta") _
     , New DebugInfo(1105, 100, 11, "Tapahtumanumero") _
     , New DebugInfo(1105, 100, 12, "Tapahtumapäivä ja -aika") _
     , New DebugInfo(1105, 100, 14, "Kortin voimassaoloaika") _
     , New DebugInfo(1105, 100, 22, "Palvelutunniste") _
     , New DebugInfo(1105, 100, 23, "Kortinnumeron järjestysnumero") _
     , New DebugInfo(1105, 100, 24, "Toimintokoodi") _
     , New DebugInfo(1105, 100, 25, "Syykoodi") _
     , New DebugInfo(1105, 100, 26, "Maksunsaajan liikealatunnus") _
     , New DebugInfo(1105, 100, 35, "Magneettijuovan ura2:n tiedot") _
     , New DebugInfo(1105, 100, 37, "Arkistointitunnus") _
     , New DebugInfo(1105, 100, 41, "Pyytäjän päätteen tunnus") _
     , New DebugInfo(1105, 100, 42, "Varmennuksen pyytäjän tunnus") _
     , New DebugInfo(1105, 100, 43, "Pyytäjän osoitetiedot") _
     , New DebugInfo(1105, 100, 47, "Lisätiedot", True) _
     , New DebugInfo(1105, 100, 49, "Valuuttakoodi") _
     , New DebugInfo(1105, 100, 52, "Tunnuslukulohko (PIN)") _
     , New DebugInfo(1105, 100, 53, "Salaustiedot") _
     , New DebugInfo(1105, 100, 55, "Sirun tiedot", True) _
     , New DebugInfo(1105, 101, 0, "Varmennuskyselyn toisto Arvioitu summa") _
     , New DebugInfo(1105, 101, 2, "Kortin numero") _
     , New DebugInfo(1105, 101, 3, "Prosessointikoodi") _
     , New DebugInfo(1105, 101, 4, "Summa, tapahtumavaluutta") _
     , New DebugInfo(1105, 101, 11, "Tapahtumanumero") _
     , New DebugInfo(1105, 101, 12, "Tapahtumapäivä ja -aika") _
     , New DebugInfo(1105, 101, 14, "Kortin voimassaoloaika") _
     , New DebugInfo(1105, 101, 22, "Palvelutunniste") _
     , New DebugInfo(1105, 101, 23, "Kortinnumeron järjestysnumero") _
     , New DebugInfo(1105, 101, 24, "Toimintokoodi") _
     , New DebugInfo(1105, 101, 25, "Syykoodi") _
     , New DebugInfo(1105, 101, 26, "Maksunsaajan liikealatunnus") _
     , New DebugInfo(1105, 101, 35, "Magneettijuovan ura2:n tiedot") _
     , New DebugInfo(1105, 101, 37, "Arkistointitunnus") _
     , New DebugInfo(1105, 101, 41, "Pyytäjän päätteen tunnus") _
     , New DebugInfo(1105, 101, 42, "Varmennuksen pyytäjän tunnus") _
     , New DebugInfo(1105, 101, 43, "Pyytäjän osoitetiedot") _
     , New DebugInfo(1105, 101, 47, "Lisätiedot", True) _
     , New DebugInfo(1105, 101, 49, "Valuuttakoodi") _
     , New DebugInfo(1105, 101, 52, "Tunnuslukulohko (PIN)") _
     , New DebugInfo(1105, 101, 53, "Salaustiedot") _
     , New DebugInfo(1105, 101, 55, "Sirun tiedot", True) _
     , New DebugInfo(1114, 0, 0, "Vastaus Varmennuskyselyyn") _
     , New DebugInfo(1114, 0, 2, "Kortin numero") _
     , New DebugInfo(1114, 0, 3, "Prosessointikoodi") _
     , New DebugInfo(1114, 0, 4, "Summa, tapahtumavaluutta") _
     , New DebugInfo(1114, 0, 11, "Tapahtumanumero") _
     , New DebugInfo(1114, 0, 12, "Tapahtumapäivä ja -aika") _
     , New DebugInfo(1114, 0, 33, "Reitittäjän tunnus") _
     , New DebugInfo(1114, 0, 37, "Arkistointitunnus") _
     , New DebugInfo(1114, 0, 38, "Varmennustunnus") _
     , New DebugInfo(1114, 0, 39, "Vastauskoodi") _
     , New DebugInfo(1114, 0, 41, "Maksunsaajan päättetunnus") _
     , New DebugInfo(1114, 0, 42, "Maksunsaajan tunnistustiedot") _
     , New DebugInfo(1114, 0, 43, "Pyytäjän osoitetiedot") _
     , New DebugInfo(1114, 0, 47, "Lisätiedot", True) _
     , New DebugInfo(1114, 0, 49, "Tapahtumavaluutta") _
     , New DebugInfo(1114, 0, 55, "Sirun tiedot", True) _
     , New DebugInfo(1114, 0, 58, "Varmentaja") _
     , New DebugInfo(1240, 450, 0, "Palaute-aineisto Hylkäystapahtuma") _
     , New DebugInfo(1240, 450, 2, "Kortin numero") _
     , New DebugInfo(1240, 450, 3, "Prosessointikoodi") _
     , New DebugInfo(1240, 450, 4, "Summa, tapahtumavaluutta") _
     , New DebugInfo(1240, 450, 11, "Tapahtumanumero") _
     , New DebugInfo(1240, 450, 12, "Tapahtumapäivä ja -aika") _
     , New DebugInfo(1240, 450, 14, "Kortin voimassaoloaika") _
     , New DebugInfo(1240, 450, 22, "Palvelutunniste") _
     , New DebugInfo(1240, 450, 23, "Kortinnumeron järjestysnumero") _
     , New DebugInfo(1240, 450, 24, "Toimintokoodi") _
     , New DebugInfo(1240, 450, 25, "Syykoodi") _
     , New DebugInfo(1240, 450, 26, "Maksunsaajan liikealatunnus") _
     , New DebugInfo(1240, 450, 35, "Magneettijuovan ura2:n tiedot") _
     , New DebugInfo(1240, 450, 37, "Arkistointitunnus") _
     , New DebugInfo(1240, 450, 38, "Varmennustunnus") _
     , New DebugInfo(1240, 450, 39, "Vastauskoodi") _
     , New DebugInfo(1240, 450, 41, "Maksunsaajan päättetunnus") _
     , New DebugInfo(1240, 450, 42, "Maksunsaajan tunnistustiedot") _
     , New DebugInfo(1240, 450, 43, "Lähettäjän osoitetiedot") _
     , New DebugInfo(1240, 450, 47, "Lisätiedot", True) _
     , New DebugInfo(1240, 450, 49, "Tapahtumavaluutta") _
     , New DebugInfo(1240, 450, 55, "Sirun tiedot", True) _
     , New DebugInfo(1240, 450, 58, "Varmentaja") _
     , New DebugInfo(1240, 450, 93, "Tapahtuman vastaanottajan tunnus") _
     , New DebugInfo(1244, 200, 0, "Tapahtuma-aineisto Veloitussanoma (Alkuperäinen offline-tapahtuma)") _
     , New DebugInfo(1244, 200, 2, "Kortin numero") _
     , New DebugInfo(1244, 200, 3, "Prosessointikoodi") _
     , New DebugInfo(1244, 200, 4, "Summa, tapahtumavaluutta") _
     , New DebugInfo(1244, 200, 11, "Tapahtumanumero") _
     , New DebugInfo(1244, 200, 12, "Tapahtumapäivä ja -aika") _
     , New DebugInfo(1244, 200, 14, "Kortin voimassaoloaika") _
     , New DebugInfo(1244, 200, 22, "Palvelutunniste") _
     , New DebugInfo(1244, 200, 23, "Kortinnumeron järjestysnumero") _
     , New DebugInfo(1244, 200, 24, "Toimintokoodi") _
     , New DebugInfo(1244, 200, 26, "Maksunsaajan liikealatunnus") _
     , New DebugInfo(1244, 200, 35, "Magneettijuovan ura2:n tiedot") _
     , New DebugInfo(1244, 200, 37, "Arkistointitunnus") _
     , New DebugInfo(1244, 200, 38, "Varmennustunnus") _
     , New DebugInfo(1244, 200, 39, "Vastauskoodi") _
     , New DebugInfo(1244, 200, 41, "Maksunsaajan päättetunnus") _
     , New DebugInfo(1244, 200, 42, "Maksunsaajan tunnistustiedot") _
     , New DebugInfo(1244, 200, 43, "Lähettäjän osoitetiedot") _
     , New DebugInfo(1244, 200, 47, "Lisätiedot", True) _
     , New DebugInfo(1244, 200, 49, "Tapahtumavaluutta") _
     , New DebugInfo(1244, 200, 55, "Sirun tiedot", True) _
     , New DebugInfo(1244, 200, 58, "Varmentaja") _
     , New DebugInfo(1244, 200, 93, "Tapahtuman vastaanottajan tunnus") _
     , New DebugInfo(1244, 201, 0, "Tapahtuma-aineisto Veloitussanoma (Varmennettu-tapahtuma)") _
     , New DebugInfo(1244, 201, 2, "Kortin numero") _
     , New DebugInfo(1244, 201, 3, "Prosessointikoodi") _
     , New DebugInfo(1244, 201, 4, "Summa, tapahtumavaluutta") _
     , New DebugInfo(1244, 201, 11, "Tapahtumanumero") _
     , New DebugInfo(1244, 201, 12, "Tapahtumapäivä ja -aika") _
     , New DebugInfo(1244, 201, 14, "Kortin voimassaoloaika") _
     , New DebugInfo(1244, 201, 22, "Palvelutunniste") _
     , New DebugInfo(1244, 201, 23, "Kortinnumeron järjestysnumero") _
     , New DebugInfo(1244, 201, 24, "Toimintokoodi") _
     , New DebugInfo(1244, 201, 26, "Maksunsaajan liikealatunnus") _
     , New DebugInfo(1244, 201, 35, "Magneettijuovan ura2:n tiedot") _
     , New DebugInfo(1244, 201, 37, "Arkistointitunnus") _
     , New DebugInfo(1244, 201, 38, "Varmennustunnus") _
     , New DebugInfo(1244, 201, 39, "Vastauskoodi") _
     , New DebugInfo(1244, 201, 41, "Maksunsaajan päättetunnus") _
     , New DebugInfo(1244, 201, 42, "Maksunsaajan tunnistustiedot") _
     , New DebugInfo(1244, 201, 43, "Lähettäjän osoitetiedot") _
     , New DebugInfo(1244, 201, 47, "Lisätiedot", True) _
     , New DebugInfo(1244, 201, 49, "Tapahtumavaluutta") _
     , New DebugInfo(1244, 201, 55, "Sirun tiedot", True) _
     , New DebugInfo(1244, 201, 58, "Varmentaja") _
     , New DebugInfo(1244, 201, 93, "Tapahtuman vastaanottajan tunnus") _
     , New DebugInfo(1244, 202, 0, "Tapahtuma-aineisto Veloitussanoma (Varmennettu eri summa)") _
     , New DebugInfo(1244, 202, 2, "Kortin numero") _
     , New DebugInfo(1244, 202, 3, "Prosessointikoodi") _
     , New DebugInfo(1244, 202, 4, "Summa, tapahtumavaluutta") _
     , New DebugInfo(1244, 202, 11, "Tapahtumanumero") _
     , New DebugInfo(1244, 202, 12, "Tapahtumapäivä ja -aika") _
     , New DebugInfo(1244, 202, 14, "Kortin voimassaoloaika") _
     , New DebugInfo(1244, 202, 22, "Palvelutunniste") _
     , New DebugInfo(1244, 202, 23, "Kortinnumeron järjestysnumero") _
     , New DebugInfo(1244, 202, 24, "Toimintokoodi") _
     , New DebugInfo(1244, 202, 26, "Maksunsaajan liikealatunnus") _
     , New DebugInfo(1244, 202, 35, "Magneettijuovan ura2:n tiedot") _
     , New DebugInfo(1244, 202, 37, "Arkistointitunnus") _
     , New DebugInfo(1244, 202, 38, "Varmennustunnus") _
     , New DebugInfo(1244, 202, 39, "Vastauskoodi") _
     , New DebugInfo(1244, 202, 41, "Maksunsaajan päättetunnus") _
     , New DebugInfo(1244, 202, 42, "Maksunsaajan tunnistustiedot") _
     , New DebugInfo(1244, 202, 43, "Lähettäjän osoitetiedot") _
     , New DebugInfo(1244, 202, 47, "Lisätiedot", True) _
     , New DebugInfo(1244, 202, 49, "Tapahtumavaluutta") _
     , New DebugInfo(1244, 202, 55, "Sirun tiedot", True) _
     , New DebugInfo(1244, 202, 58, "Varmentaja") _
     , New DebugInfo(1244, 202, 93, "Tapahtuman vastaanottajan tunnus") _
     , New DebugInfo(1244, 260, 0, "Tapahtuma-aineisto Ilmoitussanoma") _
     , New DebugInfo(1244, 260, 2, "Kortin numero") _
     , New DebugInfo(1244, 260, 3, "Prosessointikoodi") _
     , New DebugInfo(1244, 260, 4, "Summa, tapahtumavaluutta") _
     , New DebugInfo(1244, 260, 11, "Tapahtumanumero") _
     , New DebugInfo(1244, 260, 12, "Tapahtumapäivä ja -aika") _
     , New DebugInfo(1244, 260, 14, "Kortin voimassaoloaika") _
     , New DebugInfo(1244, 260, 22, "Palvelutunniste") _
     , New DebugInfo(1244, 260, 23, "Kortinnumeron järjestysnumero") _
     , New DebugInfo(1244, 260, 24, "Toimintokoodi") _
     , New DebugInfo(1244, 260, 25, "Syykoodi") _
     , New DebugInfo(1244, 260, 26, "Maksunsaajan liikealatunnus") _
     , New DebugInfo(1244, 260, 35, "Magneettijuovan ura2:n tiedot") _
     , New DebugInfo(1244, 260, 37, "Arkistointitunnus") _
     , New DebugInfo(1244, 260, 39, "Vastauskoodi") _
     , New DebugInfo(1244, 260, 41, "Maksunsaajan päättetunnus") _
     , New DebugInfo(1244, 260, 42, "Maksunsaajan tunnistustiedot") _
     , New DebugInfo(1244, 260, 43, "Lähettäjän osoitetiedot") _
     , New DebugInfo(1244, 260, 47, "Lisätiedot", True) _
     , New DebugInfo(1244, 260, 49, "Tapahtumavaluutta") _
     , New DebugInfo(1244, 260, 55, "Sirun tiedot", True) _
     , New DebugInfo(1244, 260, 58, "Varmentaja") _
     , New DebugInfo(1244, 260, 93, "Tapahtuman vastaanottajan tunnus") _
     , New DebugInfo(1444, 400, 0, "Tapahtuma-aineisto Peruutussanoma (Koko summa)") _
     , New DebugInfo(1444, 400, 2, "Kortin numero") _
     , New DebugInfo(1444, 400, 3, "Prosessointikoodi") _
     , New DebugInfo(1444, 400, 4, "Summa, tapahtumavaluutta") _
     , New DebugInfo(1444, 400, 11, "Tapahtumanumero") _
     , New DebugInfo(1444, 400, 12, "Tapahtumapäivä ja -aika") _
     , New DebugInfo(1444, 400, 14, "Kortin voimassaoloaika") _
     , New DebugInfo(1444, 400, 22, "Palvelutunniste") _
     , New DebugInfo(1444, 400, 24, "Toimintokoodi") _
     , New DebugInfo(1444, 400, 25, "Syykoodi") _
     , New DebugInfo(1444, 400, 26, "Maksunsaajan liikealatunnus") _
     , New DebugInfo(1444, 400, 37, "Arkistointitunnus") _
     , New DebugInfo(1444, 400, 38, "Varmennustunnus") _
     , New DebugInfo(1444, 400, 39, "Vastauskoodi") _
     , New DebugInfo(1444, 400, 41, "Maksunsaajan päättetunnus") _
     , New DebugInfo(1444, 400, 42, "Maksunsaajan tunnistustiedot") _
     , New DebugInfo(1444, 400, 43, "Lähettäjän osoitetiedot") _
     , New DebugInfo(1444, 400, 47, "Lisätiedot", True) _
     , New DebugInfo(1444, 400, 49, "Tapahtumavaluutta") _
     , New DebugInfo(1444, 400, 56, "Alkuperäisen tapahtuman tiedot") _
     , New DebugInfo(1444, 400, 93, "Tapahtuman vastaanottajan tunnus") _
     , New DebugInfo(1444, 401, 0, "Tapahtuma-aineisto Peruutussanoma (Osa summa)") _
     , New DebugInfo(1444, 401, 2, "Kortin numero") _
     , New DebugInfo(1444, 401, 3, "Prosessointikoodi") _
     , New DebugInfo(1444, 401, 4, "Summa, tapahtumavaluutta") _
     , New DebugInfo(1444, 401, 11, "Tapahtumanumero") _
     , New DebugInfo(1444, 401, 12, "Tapahtumapäivä ja -aika") _
     , New DebugInfo(1444, 401, 14, "Kortin voimassaoloaika") _
     , New DebugInfo(1444, 401, 22, "Palvelutunniste") _
     , New DebugInfo(1444, 401, 24, "Toimintokoodi") _
     , New DebugInfo(1444, 401, 25, "Syykoodi") _
     , New DebugInfo(1444, 401, 26, "Maksunsaajan liikealatunnus") _
     , New DebugInfo(1444, 401, 37, "Arkistointitunnus") _
     , New DebugInfo(1444, 401, 38, "Varmennustunnus") _
     , New DebugInfo(1444, 401, 39, "Vastauskoodi") _
     , New DebugInfo(1444, 401, 41, "Maksunsaajan päättetunnus") _
     , New DebugInfo(1444, 401, 42, "Maksunsaajan tunnistustiedot") _
     , New DebugInfo(1444, 401, 43, "Lähettäjän osoitetiedot") _
     , New DebugInfo(1444, 401, 47, "Lisätiedot", True) _
     , New DebugInfo(1444, 401, 49, "Tapahtumavaluutta") _
     , New DebugInfo(1444, 401, 56, "Alkuperäisen tapahtuman tiedot") _
     , New DebugInfo(1444, 401, 93, "Tapahtuman vastaanottajan tunnus") _
     , New DebugInfo(1444, 420, 0, "Tapahtuma-aineisto Hyvityssanoma (Koko summa)") _
     , New DebugInfo(1444, 420, 2, "Kortin numero") _
     , New DebugInfo(1444, 420, 3, "Prosessointikoodi") _
     , New DebugInfo(1444, 420, 4, "Summa, tapahtumavaluutta") _
     , New DebugInfo(1444, 420, 11, "Tapahtumanumero") _
     , New DebugInfo(1444, 420, 12, "Tapahtumapäivä ja -aika") _
     , New DebugInfo(1444, 420, 14, "Kortin voimassaoloaika") _
     , New DebugInfo(1444, 420, 22, "Palvelutunniste") _
     , New DebugInfo(1444, 420, 24, "Toimintokoodi") _
     , New DebugInfo(1444, 420, 25, "Syykoodi") _
     , New DebugInfo(1444, 420, 26, "Maksunsaajan liikealatunnus") _
     , New DebugInfo(1444, 420, 37, "Arkistointitunnus") _
     , New DebugInfo(1444, 420, 38, "Varmennustunnus") _
     , New DebugInfo(1444, 420, 39, "Vastauskoodi") _
     , New DebugInfo(1444, 420, 41, "Maksunsaajan päättetunnus") _
     , New DebugInfo(1444, 420, 42, "Maksunsaajan tunnistustiedot") _
     , New DebugInfo(1444, 420, 43, "Lähettäjän osoitetiedot") _
     , New DebugInfo(1444, 420, 47, "Lisätiedot", True) _
     , New DebugInfo(1444, 420, 49, "Tapahtumavaluutta") _
     , New DebugInfo(1444, 420, 56, "Alkuperäisen tapahtuman tiedot") _
     , New DebugInfo(1444, 420, 93, "Tapahtuman vastaanottajan tunnus") _
     , New DebugInfo(1444, 421, 0, "Tapahtuma-aineisto Hyvityssanoma (Osa summa)") _
     , New DebugInfo(1444, 421, 2, "Kortin numero") _
     , New DebugInfo(1444, 421, 3, "Prosessointikoodi") _
     , New DebugInfo(1444, 421, 4, "Summa, tapahtumavaluutta") _
     , New DebugInfo(1444, 421, 11, "Tapahtumanumero") _
     , New DebugInfo(1444, 421, 12, "Tapahtumapäivä ja -aika") _
     , New DebugInfo(1444, 421, 14, "Kortin voimassaoloaika") _
     , New DebugInfo(1444, 421, 22, "Palvelutunniste") _
     , New DebugInfo(1444, 421, 24, "Toimintokoodi") _
     , New DebugInfo(1444, 421, 25, "Syykoodi") _
     , New DebugInfo(1444, 421, 26, "Maksunsaajan liikealatunnus") _
     , New DebugInfo(1444, 421, 37, "Arkistointitunnus") _
     , New DebugInfo(1444, 421, 38, "Varmennustunnus") _
     , New DebugInfo(1444, 421, 39, "Vastauskoodi") _
     , New DebugInfo(1444, 421, 41, "Maksunsaajan päättetunnus") _
     , New DebugInfo(1444, 421, 42, "Maksunsaajan tunnistustiedot") _
     , New DebugInfo(1444, 421, 43, "Lähettäjän osoitetiedot") _
     , New DebugInfo(1444, 421, 47, "Lisätiedot", True) _
     , New DebugInfo(1444, 421, 49, "Tapahtumavaluutta") _
     , New DebugInfo(1444, 421, 56, "Alkuperäisen tapahtuman tiedot") _
     , New DebugInfo(1444, 421, 93, "Tapahtuman vastaanottajan tunnus") _
     , New DebugInfo(1340, 0, 0, "Avain aineisto") _
     , New DebugInfo(1340, 0, 11, "Järjestysnumero") _
     , New DebugInfo(1340, 0, 12, "Tapahtumapäivä ja -aika") _
     , New DebugInfo(1340, 0, 32, "Avaimesta vastaavan Acquirerin tunnus") _
     , New DebugInfo(1340, 0, 96, "Avaimen tiedot", True) _
     , New DebugInfo(1404, 400, 0, "Varmennuskyselyn peruutus Koko summa") _
     , New DebugInfo(1404, 400, 2, "Kortin numero") _
     , New DebugInfo(1404, 400, 3, "Prosessointikoodi") _
     , New DebugInfo(1404, 400, 4, "Summa, tapahtumavaluutta") _
     , New DebugInfo(1404, 400, 11, "Tapahtumanumero") _
     , New DebugInfo(1404, 400, 12, "Tapahtumapäivä ja -aika") _
     , New DebugInfo(1404, 400, 22, "Palvelutunniste") _
     , New DebugInfo(1404, 400, 23, "Kortinnumeron järjestysnumero") _
     , New DebugInfo(1404, 400, 24, "Toimintokoodi") _
     , New DebugInfo(1404, 400, 25, "Syykoodi") _
     , New DebugInfo(1404, 400, 35, "Magneettijuovan ura2:n tiedot") _
     , New DebugInfo(1404, 400, 37, "Arkistointitunnus") _
     , New DebugInfo(1404, 400, 41, "Pyytäjän päätteen tunnus") _
     , New DebugInfo(1404, 400, 42, "Varmennuksen pyytäjän tunnus") _
     , New DebugInfo(1404, 400, 43, "Pyytäjän osoitetiedot") _
     , New DebugInfo(1404, 400, 47, "Lisätiedot", True) _
     , New DebugInfo(1404, 400, 49, "Valuuttakoodi") _
     , New DebugInfo(1404, 400, 55, "Sirun tiedot", True) _
     , New DebugInfo(1404, 400, 56, "Alkuperäisen tapahtuman tiedot") _
     , New DebugInfo(1404, 401, 0, "Varmennuskyselyn peruutus Osa summa") _
     , New DebugInfo(1404, 401, 2, "Kortin numero") _
     , New DebugInfo(1404, 401, 3, "Prosessointikoodi") _
     , New DebugInfo(1404, 401, 4, "Summa, tapahtumavaluutta") _
     , New DebugInfo(1404, 401, 11, "Tapahtumanumero") _
     , New DebugInfo(1404, 401, 12, "Tapahtumapäivä ja -aika") _
     , New DebugInfo(1404, 401, 22, "Palvelutunniste") _
     , New DebugInfo(1404, 401, 23, "Kortinnumeron järjestysnumero") _
     , New DebugInfo(1404, 401, 24, "Toimintokoodi") _
     , New DebugInfo(1404, 401, 25, "Syykoodi") _
     , New DebugInfo(1404, 401, 35, "Magneettijuovan ura2:n tiedot") _
     , New DebugInfo(1404, 401, 37, "Arkistointitunnus") _
     , New DebugInfo(1404, 401, 41, "Pyytäjän päätteen tunnus") _
     , New DebugInfo(1404, 401, 42, "Varmennuksen pyytäjän tunnus") _
     , New DebugInfo(1404, 401, 43, "Pyytäjän osoitetiedot") _
     , New DebugInfo(1404, 401, 47, "Lisätiedot", True) _
     , New DebugInfo(1404, 401, 49, "Valuuttakoodi") _
     , New DebugInfo(1404, 401, 55, "Sirun tiedot", True) _
     , New DebugInfo(1404, 401, 56, "Alkuperäisen tapahtuman tiedot") _
     , New DebugInfo(1405, 400, 0, "Varmennuskyselyn peruutuksen toisto Koko summa") _
     , New DebugInfo(1405, 400, 2, "Kortin numero") _
     , New DebugInfo(1405, 400, 3, "Prosessointikoodi") _
     , New DebugInfo(1405, 400, 4, "Summa, tapahtumavaluutta") _
     , New DebugInfo(1405, 400, 11, "Tapahtumanumero") _
     , New DebugInfo(1405, 400, 12, "Tapahtumapäivä ja -aika") _
     , New DebugInfo(1405, 400, 22, "Palvelutunniste") _
     , New DebugInfo(1405, 400, 23, "Kortinnumeron järjestysnumero") _
     , New DebugInfo(1405, 400, 24, "Toimintokoodi") _
     , New DebugInfo(1405, 400, 25, "Syykoodi") _
     , New DebugInfo(1405, 400, 35, "Magneettijuovan ura2:n tiedot") _
     , New DebugInfo(1405, 400, 37, "Arkistointitunnus") _
     , New DebugInfo(1405, 400, 41, "Pyytäjän päätteen tunnus") _
     , New DebugInfo(1405, 400, 42, "Varmennuksen pyytäjän tunnus") _
     , New DebugInfo(1405, 400, 43, "Pyytäjän osoitetiedot") _
     , New DebugInfo(1405, 400, 47, "Lisätiedot", True) _
     , New DebugInfo(1405, 400, 49, "Valuuttakoodi") _
     , New DebugInfo(1405, 400, 55, "Sirun tiedot", True) _
     , New DebugInfo(1405, 400, 56, "Alkuperäisen tapahtuman tiedot") _
     , New DebugInfo(1405, 401, 0, "Varmennuskyselyn peruutuksen toisto Osa summa") _
     , New DebugInfo(1405, 401, 2, "Kortin numero") _
     , New DebugInfo(1405, 401, 3, "Prosessointikoodi") _
     , New DebugInfo(1405, 401, 4, "Summa, tapahtumavaluutta") _
     , New DebugInfo(1405, 401, 11, "Tapahtumanumero") _
     , New DebugInfo(1405, 401, 12, "Tapahtumapäivä ja -aika") _
     , New DebugInfo(1405, 401, 22, "Palvelutunniste") _
     , New DebugInfo(1405, 401, 23, "Kortinnumeron järjestysnumero") _
     , New DebugInfo(1405, 401, 24, "Toimintokoodi") _
     , New DebugInfo(1405, 401, 25, "Syykoodi") _
     , New DebugInfo(1405, 401, 35, "Magneettijuovan ura2:n tiedot") _
     , New DebugInfo(1405, 401, 37, "Arkistointitunnus") _
     , New DebugInfo(1405, 401, 41, "Pyytäjän päätteen tunnus") _
     , New DebugInfo(1405, 401, 42, "Varmennuksen pyytäjän tunnus") _
     , New DebugInfo(1405, 401, 43, "Pyytäjän osoitetiedot") _
     , New DebugInfo(1405, 401, 47, "Lisätiedot", True) _
     , New DebugInfo(1405, 401, 49, "Valuuttakoodi") _
     , New DebugInfo(1405, 401, 55, "Sirun tiedot", True) _
     , New DebugInfo(1405, 401, 56, "Alkuperäisen tapahtuman tiedot") _
     , New DebugInfo(1414, 0, 0, "Varmennuksen peruutuksen vastaus") _
     , New DebugInfo(1414, 0, 2, "Kortin numero") _
     , New DebugInfo(1414, 0, 3, "Prosessointikoodi") _
     , New DebugInfo(1414, 0, 4, "Summa, tapahtumavaluutta") _
     , New DebugInfo(1414, 0, 11, "Tapahtumanumero") _
     , New DebugInfo(1414, 0, 12, "Tapahtumapäivä ja -aika") _
     , New DebugInfo(1414, 0, 33, "Reitittäjän tunnus") _
     , New DebugInfo(1414, 0, 37, "Arkistointitunnus") _
     , New DebugInfo(1414, 0, 39, "Vastauskoodi") _
     , New DebugInfo(1414, 0, 41, "Maksunsaajan päätteen tunnus") _
     , New DebugInfo(1414, 0, 42, "Maksunsaajan tunnistetiedot") _
     , New DebugInfo(1414, 0, 47, "Lisätiedot", True) _
     , New DebugInfo(1414, 0, 49, "Tapahtumavaluutta") _
     , New DebugInfo(1414, 0, 58, "Varmentaja") _
     , New DebugInfo(1540, 544, 0, "Palaute-aineisto Lähetyssumma") _
     , New DebugInfo(1540, 544, 11, "Lähetyseränumero") _
     , New DebugInfo(1540, 544, 24, "Toimintokoodi") _
     , New DebugInfo(1540, 544, 75, "Peruutusten/Hyvitysten lukumäärä") _
     , New DebugInfo(1540, 544, 76, "Veloitustapahtumien lukumäärä") _
     , New DebugInfo(1540, 544, 87, "Peruutusten ja hyvitysten summa") _
     , New DebugInfo(1540, 544, 88, "Veloitustapahtumien summa") _
     , New DebugInfo(1540, 544, 97, "Lähetyserän nettosumma") _
     , New DebugInfo(1540, 544, 109, "Maksunsaajalta veloitettavat palkkiot (Credit)") _
     , New DebugInfo(1540, 544, 110, "Maksunsaajalta veloitettavat palkkiot (Debit)") _
     , New DebugInfo(1540, 545, 0, "Palaute-aineisto Tilityssumma") _
     , New DebugInfo(1540, 545, 11, "Tilitysnumero") _
     , New DebugInfo(1540, 545, 24, "Toimintokoodi") _
     , New DebugInfo(1540, 545, 75, "Peruutusten/Hyvitysten lukumäärä") _
     , New DebugInfo(1540, 545, 76, "Veloitustapahtumien lukumäärä") _
     , New DebugInfo(1540, 545, 87, "Peruutusten ja hyvitysten summa") _
     , New DebugInfo(1540, 545, 88, "Veloitustapahtumien summa") _
     , New DebugInfo(1540, 545, 97, "Tilityserän nettosumma") _
     , New DebugInfo(1540, 545, 109, "Maksunsaajalta veloitettavat palkkiot (Credit)") _
     , New DebugInfo(1540, 545, 110, "Maksunsaajalta veloitettavat palkkiot (Debit)") _
     , New DebugInfo(1544, 540, 0, "Tapahtuma-aineisto Lähetyssumma") _
     , New DebugInfo(1544, 540, 11, "Lähetyserän numero") _
     , New DebugInfo(1544, 540, 24, "Toimintokoodi") _
     , New DebugInfo(1544, 540, 75, "Peruutusten/Hyvitysten lukumäärä") _
     , New DebugInfo(1544, 540, 76, "Veloitustapahtumien lukumäärä") _
     , New DebugInfo(1544, 540, 87, "Peruutusten ja hyvitysten summa") _
     , New DebugInfo(1544, 540, 88, "Veloitustapahtumien summa") _
     , New DebugInfo(1544, 540, 97, "Lähetyserän nettosumma") _
     , New DebugInfo(1544, 541, 0, "Tapahtuma-aineisto Tilityssumma") _
     , New DebugInfo(1544, 541, 11, "Tilitysnumero") _
     , New DebugInfo(1544, 541, 24, "Toimintokoodi") _
     , New DebugInfo(1544, 541, 75, "Peruutusten/Hyvitysten lukumäärä") _
     , New DebugInfo(1544, 541, 76, "Veloitustapahtumien lukumäärä") _
     , New DebugInfo(1544, 541, 87, "Peruutusten ja hyvitysten summa") _
     , New DebugInfo(1544, 541, 88, "Veloitustapahtumien summa") _
     , New DebugInfo(1544, 541, 97, "Tilityserän nettosumma") _
     , New DebugInfo(1640, 632, 0, "Palaute-aineisto Lähetyserä") _
     , New DebugInfo(1640, 632, 11, "Lähetyserän numero") _
     , New DebugInfo(1640, 632, 12, "Tapahtumapäivä ja -aika") _
     , New DebugInfo(1640, 632, 24, "Toimintokoodi") _
     , New DebugInfo(1640, 632, 42, "Maksunsaajan tunnus") _
     , New DebugInfo(1640, 632, 43, "Maksunsaajan osoitetiedot") _
     , New DebugInfo(1640, 632, 47, "Lisätiedot", True) _
     , New DebugInfo(1640, 632, 94, "Lähettäjän tunnus") _
     , New DebugInfo(1640, 633, 0, "Palaute-aineisto Tilityserä") _
     , New DebugInfo(1640, 633, 2, "Hyvitettävä tili") _
     , New DebugInfo(1640, 633, 11, "Tilityseränumero") _
     , New DebugInfo(1640, 633, 12, "Tapahtumapäivä ja -aika") _
     , New DebugInfo(1640, 633, 24, "Toimintokoodi") _
     , New DebugInfo(1640, 633, 31, "Viitetieto") _
     , New DebugInfo(1640, 633, 42, "Maksunsaajan tunnus") _
     , New DebugInfo(1640, 633, 43, "Maksunsaajan osoitetiedot") _
     , New DebugInfo(1640, 633, 47, "Lisätiedot", True) _
     , New DebugInfo(1640, 633, 50, "Tapahtumavaluutta") _
     , New DebugInfo(1644, 630, 0, "Tapahtuma-aineisto Lähetyserä") _
     , New DebugInfo(1644, 630, 11, "Lähetyserän numero") _
     , New DebugInfo(1644, 630, 12, "Lähetysaineiston luontiaika") _
     , New DebugInfo(1644, 630, 24, "Toimintokoodi") _
     , New DebugInfo(1644, 630, 42, "Lähettäjän tunnistetiedot") _
     , New DebugInfo(1644, 630, 43, "Lähettäjän osoitetiedot") _
     , New DebugInfo(1644, 630, 47, "Lisätiedot", True) _
     , New DebugInfo(1644, 630, 93, "Lähetyserän vastaanottajan tunnus") _
     , New DebugInfo(1644, 631, 0, "Tapahtuma-aineisto Tilityserä") _
     , New DebugInfo(1644, 631, 11, "Tilityseränumero") _
     , New DebugInfo(1644, 631, 12, "Tapahtumapäivä ja -aika") _
     , New DebugInfo(1644, 631, 24, "Toimintokoodi") _
     , New DebugInfo(1644, 631, 31, "Viitetieto") _
     , New DebugInfo(1644, 631, 41, "Maksupäätteen tunnus") _
     , New DebugInfo(1644, 631, 42, "Lähettäjän tunnistetiedot") _
     , New DebugInfo(1644, 631, 43, "Lähettäjän osoitetiedot") _
     , New DebugInfo(1644, 631, 47, "Lisätiedot", True) _
     , New DebugInfo(1644, 631, 50, "Tilityserän valuutta") _
     , New DebugInfo(1644, 631, 56, "Alpuperäinen Päivämäärä ja -aika") _
     , New DebugInfo(1644, 631, 93, "Tilityserän vastaanottajan tunnus") _
     , New DebugInfo(1804, 831, 0, "Verkonhallintapyyntö (Yhteystesti)") _
     , New DebugInfo(1804, 831, 11, "Tapahtumanumero") _
     , New DebugInfo(1804, 831, 12, "Tapahtumapäivä ja -aika") _
     , New DebugInfo(1804, 831, 24, "Toimintokoodi") _
     , New DebugInfo(1804, 831, 37, "Arkistointitunnus") _
     , New DebugInfo(1804, 831, 47, "Lisätiedot", True) _
     , New DebugInfo(1804, 831, 93, "Sanoman vastaanottajan tunnus") _
     , New DebugInfo(1804, 831, 94, "Sanoman lähettäjän tunnus") _
     , New DebugInfo(1804, 940, 0, "Verkonhallintapyyntö (Kysely)") _
     , New DebugInfo(1804, 940, 11, "Tapahtumanumero") _
     , New DebugInfo(1804, 940, 12, "Tapahtumapäivä ja -aika") _
     , New DebugInfo(1804, 940, 24, "Toimintokoodi") _
     , New DebugInfo(1804, 940, 37, "Arkistointitunnus") _
     , New DebugInfo(1804, 940, 47, "Lisätiedot", True) _
     , New DebugInfo(1804, 940, 93, "Sanoman vastaanottajan tunnus") _
     , New DebugInfo(1804, 940, 94, "Sanoman lähettäjän tunnus") _
     , New DebugInfo(1804, 941, 0, "Verkonhallintapyyntö (Viesti)") _
     , New DebugInfo(1804, 941, 11, "Tapahtumanumero") _
     , New DebugInfo(1804, 941, 12, "Tapahtumapäivä ja -aika") _
     , New DebugInfo(1804, 941, 24, "Toimintokoodi") _
     , New DebugInfo(1804, 941, 37, "Arkistointitunnus") _
     , New DebugInfo(1804, 941, 47, "Lisätiedot", True) _
     , New DebugInfo(1804, 941, 93, "Sanoman vastaanottajan tunnus") _
     , New DebugInfo(1804, 941, 94, "Sanoman lähettäjän tunnus") _
     , New DebugInfo(1814, 831, 0, "Verkonhallintavastaus (Yhteystesti)") _
     , New DebugInfo(1814, 831, 11, "Tapahtumanumero") _
     , New DebugInfo(1814, 831, 12, "Tapahtumapäivä ja -aika") _
     , New DebugInfo(1814, 831, 24, "Toimintokoodi") _
     , New DebugInfo(1814, 831, 37, "Arkistointitunnus") _
     , New DebugInfo(1814, 831, 39, "Vastauskoodi") _
     , New DebugInfo(1814, 831, 47, "Lisätiedot", True) _
     , New DebugInfo(1814, 831, 93, "Sanoman vastaanottajan tunnus") _
     , New DebugInfo(1814, 831, 94, "Sanoman lähettäjän tunnus") _
     , New DebugInfo(1814, 940, 0, "Verkonhallintavastaus (Kysely)") _
     , New DebugInfo(1814, 940, 11, "Tapahtumanumero") _
     , New DebugInfo(1814, 940, 12, "Tapahtumapäivä ja -aika") _
     , New DebugInfo(1814, 940, 24, "Toimintokoodi") _
     , New DebugInfo(1814, 940, 37, "Arkistointitunnus") _
     , New DebugInfo(1814, 940, 39, "Vastauskoodi") _
     , New DebugInfo(1814, 940, 47, "Lisätiedot", True) _
     , New DebugInfo(1814, 940, 93, "Sanoman vastaanottajan tunnus") _
     , New DebugInfo(1814, 940, 94, "Sanoman lähettäjän tunnus") _
     , New DebugInfo(1814, 941, 0, "Verkonhallintavastaus (Viesti)") _
     , New DebugInfo(1814, 941, 11, "Tapahtumanumero") _
     , New DebugInfo(1814, 941, 12, "Tapahtumapäivä ja -aika") _
     , New DebugInfo(1814, 941, 24, "Toimintokoodi") _
     , New DebugInfo(1814, 941, 37, "Arkistointitunnus") _
     , New DebugInfo(1814, 941, 39, "Vastauskoodi") _
     , New DebugInfo(1814, 941, 47, "Lisätiedot", True) _
     , New DebugInfo(1814, 941, 93, "Sanoman vastaanottajan tunnus") _
     , New DebugInfo(1814, 941, 94, "Sanoman lähettäjän tunnus") _
     , New DebugInfo(1840, 811, 0, "Avain lähetyserä") _
     , New DebugInfo(1840, 811, 11, "Lähetyserän numero") _
     , New DebugInfo(1840, 811, 12, "Tapahtumapäivä ja -aika") _
     , New DebugInfo(1840, 811, 24, "Toimintokoodi") _
     , New DebugInfo(1840, 811, 32, "Lähettäjän tunnus") _
     , New DebugInfo(1840, 811, 33, "Reitittäjän tunnus") _
     , New DebugInfo(1840, 811, 42, "Maksunsaajan tunnistetiedot") _
     , New DebugInfo(1840, 811, 47, "Lisätiedot", True) _
     , New DebugInfo(1840, 812, 0, "Avain lähetyssumma") _
     , New DebugInfo(1840, 812, 24, "Toimintokoodi") _
     , New DebugInfo(1840, 812, 78, "Avainten lukumäärä") _
     , New DebugInfo(1840, 813, 0, "Palaute-aineisto Parametri ja avain päivityssanoma") _
     , New DebugInfo(1840, 813, 24, "Toimintokoodi") _
     , New DebugInfo(1840, 813, 47, "Lisätiedot", True) _
     , New DebugInfo(1840, 862, 0, "Palaute-aineisto Maksunsaajantiedote") _
     , New DebugInfo(1840, 862, 12, "Tapahtumapäivä ja -aika") _
     , New DebugInfo(1840, 862, 24, "Toimintokoodi") _
     , New DebugInfo(1840, 862, 47, "Lisätiedot", True) _
     , New DebugInfo(1844, 860, 0, "Avainaineiston kuittaus") _
     , New DebugInfo(1844, 860, 11, "Lähetyseränumero") _
     , New DebugInfo(1844, 860, 12, "Tapahtumapäivä ja -aika") _
     , New DebugInfo(1844, 860, 24, "Toimintokoodi") _
     , New DebugInfo(1844, 860, 32, "Acquirer tunnus") _
     , New DebugInfo(1844, 860, 39, "Vastauskoodi") _
     , New DebugInfo(1844, 860, 42, "Maksunsaajan tunnustetiedot") _
     , New DebugInfo(1844, 860, 47, "Lisätiedot", True) _
     , New DebugInfo(1844, 860, 96, "Avaintiedot", True)}

    ''' <summary>
    ''' Besides storing the number, the setter reshapes entries in arrBits. The changes persist in
    ''' this instance and are not reverted when a later number or BABS value would not call for
    ''' them.
    ''' </summary>
    Public Property MessageNumber() As Integer
        Set(ByVal Value As Integer)
            iMessageNumber = Value
            ' Field 39 is assumed to be in the table; FindBit would return Nothing otherwise.
            Dim oBit As GenericBit = FindBit(39)
            ' Numbers of 1000 and above get a three-digit numeric field 39; lower numbers get two
            ' alphanumeric characters. In the binary layout a three-digit N field occupies 2 bytes
            ' (3 \ 2 + 3 Mod 2), and the pad nibble is dropped on read.
            If Value >= 1000 Then
                oBit.Len = 3
                oBit.Format = BitFormat.N
            Else
                oBit.Len = 2
                oBit.Format = BitFormat.AN
            End If
            ' With BABS, field 33 becomes a fixed 9 digits, field 41 becomes 16 characters and
            ' field 72 becomes ANS. These changes affect both MessagePut and MessageGet for this
            ' instance.
            If BABS Then
                oBit = FindBit(33)
                oBit.Len = 9
                oBit.FixedLen = True
                oBit = FindBit(41)
                oBit.Len = 16
                oBit = FindBit(72)
                oBit.Format = BitFormat.ANS
            End If
        End Set
        Get
            Return iMessageNumber
        End Get
    End Property

    ''' <summary>
    ''' Builds a fresh per-instance field table, so the length and format changes made by the
    ''' MessageNumber setter never leak between instances.
    ''' </summary>
    Public Sub New()
        ' The entries must stay in ascending bit order, because MessagePut consumes fields
        ' positionally in table order. A missing or misplaced entry shifts every later field.
        arrBits = New GenericBit() _
          {New GenericBit(2, BitFormat.N, 19, False) _
         , New GenericBit(3, BitFormat.N, 6, True) _
         , New GenericBit(4, BitFormat.N, 12, True) _
         , New GenericBit(7, BitFormat.N, 10, True) _
         , New GenericBit(11, BitFormat.N, 6, True) _
         , New GenericBit(12, BitFormat.N, 12, True) _
         , New GenericBit(14, BitFormat.N, 4, True) _
         , New GenericBit(18, BitFormat.N, 4, True) _
         , New GenericBit(22, BitFormat.AN, 12, True) _
         , New GenericBit(23, BitFormat.N, 3, True) _
         , New GenericBit(24, BitFormat.N, 3, True) _
         , New GenericBit(25, BitFormat.N, 4, True) _
         , New GenericBit(26, BitFormat.N, 4, True) _
         , New GenericBit(31, BitFormat.ANS, 99, False) _
         , New GenericBit(32, BitFormat.N, 11, False) _
         , New GenericBit(33, BitFormat.N, 11, False) _
         , New GenericBit(35, BitFormat.Z, 37, False) _
         , New GenericBit(37, BitFormat.ANP, 12, True) _
         , New GenericBit(38, BitFormat.ANP, 6, True) _
         , New GenericBit(39, BitFormat.AN, 2, True) _
         , New GenericBit(41, BitFormat.ANS, 8, True) _
         , New GenericBit(42, BitFormat.ANS, 15, True) _
         , New GenericBit(43, BitFormat.ANS, 99, False) _
         , New GenericBit(47, BitFormat.B, 999, False) _
         , New GenericBit(48, BitFormat.ANS, 999, False) _
         , New GenericBit(49, BitFormat.N, 3, True) _
         , New GenericBit(50, BitFormat.N, 3, True) _
         , New GenericBit(52, BitFormat.B, 8, True) _
         , New GenericBit(53, BitFormat.B, 48, False) _
         , New GenericBit(55, BitFormat.B, 255, False) _
         , New GenericBit(56, BitFormat.N, 35, False) _
         , New GenericBit(58, BitFormat.N, 11, False) _
         , New GenericBit(60, BitFormat.ANS, 999, False) _
         , New GenericBit(61, BitFormat.ANS, 999, False) _
         , New GenericBit(62, BitFormat.B, 999, False) _
         , New GenericBit(72, BitFormat.B, 999, False) _
         , New GenericBit(75, BitFormat.N, 10, True) _
         , New GenericBit(76, BitFormat.N, 10, True) _
         , New GenericBit(78, BitFormat.N, 10, True) _
         , New GenericBit(87, BitFormat.N, 16, True) _
         , New GenericBit(88, BitFormat.N, 16, True) _
         , New GenericBit(90, BitFormat.N, 42, True) _
         , New GenericBit(93, BitFormat.N, 11, False) _
         , New GenericBit(94, BitFormat.N, 11, False) _
         , New GenericBit(96, BitFormat.B, 999, False) _
         , New GenericBit(97, BitFormat.AN, 17, True) _
         , New GenericBit(109, BitFormat.ANS, 84, False) _
         , New GenericBit(110, BitFormat.ANS, 84, False)}
    End Sub
    ''' <summary>
    ''' Parses at once with the text layout. The Boolean result of MessagePut is not kept, so call
    ''' MessagePut directly when success has to be checked.
    ''' </summary>
    Public Sub New(ByVal sMessage() As Byte)
        Me.New()
        Me.Syntax1 = False
        Me.Syntax2 = False
        MessagePut(sMessage)
    End Sub
    ''' <summary>
    ''' Same as the single-argument form, but bSyntax2 chooses the binary layout, which is then
    ''' unframed and decoded before parsing.
    ''' </summary>
    Public Sub New(ByVal sMessage() As Byte, ByVal bSyntax2 As Boolean)
        Me.New()
        Me.Syntax1 = False
        Me.Syntax2 = bSyntax2
        MessagePut(sMessage)
    End Sub
    ''' <summary>
    ''' With both flags True the bytes are parsed as raw binary, with no frame or escape decoding.
    ''' </summary>
    Public Sub New(ByVal sMessage() As Byte, ByVal bSyntax2 As Boolean, ByVal bSyntax1 As Boolean)
        Me.New()
        Me.Syntax1 = bSyntax1
        Me.Syntax2 = bSyntax2
        MessagePut(sMessage)
    End Sub


    ''' <summary>
    ''' Linear search of arrBits by bit number. It returns Nothing for bits not in the table, such
    ''' as bit 1, which only exists in the bitmask.
    ''' </summary>
    Private Function FindBit(ByVal iBit As Integer) As GenericBit
        Dim Bit As GenericBit
        Try
            For Each Bit In arrBits
                If Bit.Bit = iBit Then
                    Return Bit
                End If
            Next Bit
            Return Nothing
        Catch
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns the tail of sData starting at the 1-based position iPos. Both cutters call it with 2
    ''' to drop one leading byte.
    ''' </summary>
    Private Function ByteMid(ByVal sData() As Byte, _
                             ByVal iPos As Integer) As Byte()
        Try
            ' Taking position 2 of a one-byte array returns Nothing, not an empty array. This is
            ' why PuraKoodaus tests for Nothing as well as for length.
            If iPos > sData.Length Then
                Return Nothing
            End If
            ' The upper bound Length - iPos gives Length - iPos + 1 elements, exactly the bytes
            ' from iPos to the end. For a 5-byte array and iPos 2 that is 4 bytes copied from
            ' index 1.
            Dim sTemp(sData.Length - iPos) As Byte
            System.Array.Copy(sData, iPos - 1, sTemp, 0, sTemp.Length)
            Return sTemp
        Catch
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Removes the first byte of sData through ByRef and returns it as a one-character string. On
    ''' Nothing input the Length access throws and "" is returned.
    ''' </summary>
    Private Function LeikkaaMerkki(ByRef sData() As Byte) As String
        Try
            If sData.Length <= 0 Then
                Return ""
            End If
            Dim sLeikkaaMerkki As String
            sLeikkaaMerkki = Chr(sData(0))
            sData = ByteMid(sData, 2)
            Return sLeikkaaMerkki
        Catch
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Byte counterpart of LeikkaaMerkki. It returns 0 on empty or Nothing input, which PuraFrame
    ''' treats as a missing start byte.
    ''' </summary>
    Private Function LeikkaaTavu(ByRef sData() As Byte) As Byte
        Try
            If sData.Length <= 0 Then
                Return 0
            End If
            Dim bLeikkaaTavu As Byte
            bLeikkaaTavu = sData(0)
            sData = ByteMid(sData, 2)
            Return bLeikkaaTavu
        Catch
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' ToChar and FromChar map values 0 to 95 onto printable codes by an offset of 32 (value 12
    ''' becomes ","). The frame length digits and the checksum character both use this mapping.
    ''' </summary>
    Private Function ToChar(ByVal sChar As Byte) As String
        Return Chr(sChar + 32)
    End Function
    Private Function FromChar(ByVal sChar As String) As Byte
        Return Asc(sChar) - 32
    End Function
    ''' <summary>
    ''' Sums the first iLen bytes onto lBaseCRC, folds bits 6 and 7 back into the low bits and keeps
    ''' 6 bits, so the result is one printable character. Example: a sum of 501 has bits 6 and 7
    ''' equal to 192, adding 192 \ 64 = 3 gives 504, 504 And 63 = 56, and ToChar gives Chr(88).
    ''' </summary>
    Private Function LaskeCRC(ByVal sData() As Byte, _
                              ByVal lBaseCRC As Long, _
                              ByVal iLen As Integer) _
                              As String
        Dim iCrc As Integer = lBaseCRC
        For iPos As Integer = 0 To iLen - 1
            iCrc += sData(iPos)
        Next
        ' Any bits above bit 7 of the sum are discarded by the mask, not folded.
        iCrc += (iCrc And &HC0) \ &H40
        iCrc = iCrc And &H3F
        Return ToChar(CByte(iCrc))
    End Function
    ''' <summary>
    ''' Reverses TeeKoodaus: "~" starts a run with a count character, "&amp;" sets bit 7 on the next
    ''' byte, and "#" marks either an escaped literal or a control byte stored Xor 64. Any malformed
    ''' tail, such as a trailing "~", makes Asc("") throw, and the result is Nothing.
    ''' </summary>
    Private Function PuraKoodaus(ByVal sData() As Byte) As Byte()
        Try
            Dim bNext As Byte
            Dim sChar As String
            Dim objArr As New ByteArray()
            Do While Not sData Is Nothing AndAlso sData.Length > 0
                bNext = 0
                sChar = LeikkaaMerkki(sData)
                ' Run form: "~", then the count + 32, then one possibly escaped byte that is
                ' repeated count times. Example: "~%A" gives five bytes of "A", since Asc("%") -
                ' 32 = 5.
                If sChar = "~" Then
                    sChar = LeikkaaMerkki(sData)
                    Dim iCount As Long = Asc(sChar) - 32
                    sChar = LeikkaaMerkki(sData)
                    ' The "&" prefix comes before "#" so that a high byte whose low 7 bits are a
                    ' control code decodes as "&#X".
                    If sChar = "&" Then
                        bNext = 128
                        sChar = LeikkaaMerkki(sData)
                    End If
                    ' After "#", the three marker characters stand for themselves; any other
                    ' character was a control or 127 byte flipped with Xor 64. For example "#J"
                    ' gives 0x0A.
                    If sChar = "#" Then
                        sChar = LeikkaaMerkki(sData)
                        If sChar = "#" Or _
                           sChar = "&" Or _
                           sChar = "~" Then
                            bNext = bNext Or Asc(sChar)
                        Else
                            bNext = bNext Or (Asc(sChar) Xor &H40)
                        End If
                    Else
                        bNext = bNext Or Asc(sChar)
                    End If
                    For lLoop As Long = 1 To iCount
                        objArr.Append(bNext)
                    Next
                Else
                    ' Single-byte form, with the same prefix handling as a run but appended once.
                    If sChar = "&" Then
                        bNext = 128
                        sChar = LeikkaaMerkki(sData)
                    End If
                    If sChar = "#" Then
                        sChar = LeikkaaMerkki(sData)
                        If sChar = "#" Or _
                           sChar = "&" Or _
                           sChar = "~" Then
                            bNext = bNext Or Asc(sChar)
                        Else
                            bNext = bNext Or (Asc(sChar) Xor &H40)
                        End If
                    Else
                        bNext = bNext Or Asc(sChar)
                    End If
                    objArr.Append(bNext)
                End If
            Loop
            Return objArr.Array
        Catch
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Escape-encodes binary data into printable characters for framing, and optionally run-length
    ''' packs it when Compress is set. Returns Nothing on Nothing input or on any exception.
    ''' </summary>
    Private Function TeeKoodaus(ByVal sData() As Byte) As Byte()
        Try
            Dim iPos As Integer = 0
            Dim bChar, bNext As Byte
            Dim objMsg As New ByteArray(sData)
            Dim objArr As New ByteArray()
            If sData Is Nothing Then
                Return Nothing
            End If
            Do While iPos < sData.Length
                Dim iCount As Integer = 1
                bNext = objMsg.ValueByte(iPos, False)
                ' Counts how many following bytes equal the current one, up to 94, so that the
                ' count character stays a printable 7-bit one that PuraKoodaus reads back; the
                ' rest of a longer run starts a new run. When Compress is False the count stays
                ' 1, so every byte is written singly.
                Do While Compress AndAlso iCount < 94 AndAlso iPos + iCount < sData.Length AndAlso objMsg.ValueByte(iPos + iCount, False) = bNext
                    iCount += 1
                Loop
                ' Only runs of 3 or more are packed, since a run costs at least three characters.
                ' A run of 2 advances one byte, and the next pass recounts the remaining byte as a
                ' run of 1.
                If iCount > 2 Then
                    objArr.Append("~")
                    ' The count is stored as count + 32 in one byte.
                    objArr.Append(CByte(iCount + 32))
                    iPos += iCount
                Else
                    iPos += 1
                End If
                bChar = bNext
                ' Bit 7 is moved into an "&" prefix so the remaining character is 7-bit. For
                ' example 0x8A becomes "&" followed by the encoding of 0x0A, which is "#J".
                If bChar And 128 Then
                    objArr.Append("&")
                    bChar = bChar And 127
                End If
                ' Control bytes and 127 are flipped with Xor 64 into printable letters. The marker
                ' characters #, & and ~ get a "#" prefix and are kept as they are, so the decoder
                ' can tell the two cases apart.
                If bChar < 32 OrElse _
                   bChar = 127 Then
                    objArr.Append("#")
                    bChar = bChar Xor 64
                Else
                    Select Case bChar
                        Case 35, 38, 126   '# & ~
                            objArr.Append("#")
                    End Select
                End If
                objArr.Append(bChar)
            Loop
            Return objArr.Array
        Catch
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Strips the frame built by TeeFrame and checks its checksum. The layout is byte 1, two length
    ''' characters, the character "1", the payload, one checksum character and a trailing CR. A
    ''' wrong start byte, a bad checksum or any index error returns Nothing.
    ''' </summary>
    Private Function PuraFrame(ByVal sData() As Byte) As Byte()
        Try
            If LeikkaaTavu(sData) <> 1 Then
                Return Nothing
            End If
            Dim sLen As String
            Dim lBaseCRC As Long
            Dim lCLen As Long
            ' The two length characters encode a base-95 count of the "1" marker, the payload and
            ' the checksum. Their raw codes are also summed into the checksum seed, because
            ' TeeFrame includes them in its checksum.
            sLen = Chr(LeikkaaTavu(sData))
            lBaseCRC = Asc(sLen)
            ' Example: a 200-byte payload is sent as Chr(34) and Chr(44). FromChar gives 2 * 95 +
            ' 12 = 202, that is, 1 marker + 200 payload + 1 checksum.
            lCLen = FromChar(sLen) * 95
            sLen = Chr(LeikkaaTavu(sData))
            lBaseCRC += Asc(sLen)
            lCLen += FromChar(sLen)
            ' Index lCLen - 1 is the checksum character. It is compared with the checksum over the
            ' marker and payload, seeded with the length characters, which reproduces TeeFrame's
            ' checksum over the whole header.
            If Chr(sData(lCLen - 1)) <> LaskeCRC(sData, lBaseCRC, lCLen - 1) Then
                Return Nothing
            End If
            ' Keeps the marker and payload, dropping the checksum and the trailing CR together
            ' with anything after them.
            ReDim Preserve sData(lCLen - 2)
            ' Removes the leading "1" marker; its value is not checked.
            LeikkaaTavu(sData)
            Return sData
        Catch
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Wraps encoded data as byte 1, a header and a trailing CR. The header is two base-95 length
    ''' characters, "1" and the data, and a checksum over that header follows it.
    ''' </summary>
    Private Function TeeFrame(ByVal sData() As Byte) As Byte()
        Try
            Dim objHeader As New ByteArray
            ' The length counts data + 2, covering the "1" marker and the checksum, which matches
            ' what PuraFrame indexes. Two characters cover up to 95 * 95 - 1 units; beyond that,
            ' the result is Nothing.
            If sData.Length + 2 > 95 * 95 - 1 Then
                Return Nothing
            End If
            objHeader.Append(CByte((sData.Length + 2) \ 95 + 32))
            objHeader.Append(CByte((sData.Length + 2) Mod 95 + 32))
            objHeader.Append("1")
            objHeader.Append(sData)
            Dim objFrame As New ByteArray
            objFrame.Append(CByte(1))
            objFrame.Append(objHeader.Array)
            ' The checksum starts from 0 here but covers the length characters. PuraFrame starts
            ' from their sum instead, because it has already cut them off.
            objFrame.Append(LaskeCRC(objHeader.Array, 0, objHeader.Len))
            objFrame.Append(CByte(13))
            Return objFrame.Array
        Catch
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Loads a message into the bitmask and field data. Returns False on empty input, on a binary
    ''' field that comes out empty where content was expected, or on any exception. Fields are read
    ''' strictly in arrBits order, and iPos is never advanced in this method, so consecutive reads
    ''' depend on the True-flagged ValueHex and ValueString calls moving it forward.
    ''' </summary>
    Public Function MessagePut(ByVal sMessage() As Byte) As Boolean
        Try
            If sMessage Is Nothing OrElse sMessage.Length = 0 Then
                Return False
            End If
            ' Binary layout: a 2-byte message number, an 8- or 16-byte bitmask, then packed
            ' fields. Unless Syntax1 is set, the input is first unframed and then un-escaped.
            If Syntax2 Then
                Dim objArr As ByteArray
                If Syntax1 Then
                    objArr = New ByteArray(sMessage)
                Else
                    objArr = New ByteArray(PuraKoodaus(PuraFrame(sMessage)))
                End If
                If objArr Is Nothing Then
                    Return False
                End If
                ' Assigning the property here also resizes field 39 and applies BABS, so those
                ' rules are in place before any field is read.
                Me.MessageNumber = objArr.ValueHex(0, 2)
                Me.BitMask = objArr.ValueBytes(2, 8)
                Dim iPos As Integer
                ' Bit 1 of the first 8 mask bytes flags a 16-byte mask. The mask is then re-read
                ' wider, and data starts after 2 + 16 bytes instead of 2 + 8.
                If BitExist(1) Then
                    Me.BitMask = objArr.ValueBytes(2, 16)
                    iPos = 18
                Else
                    iPos = 10
                End If
                Dim iLen As Integer
                Dim Bit As GenericBit
                ' Absent fields have their Data cleared here, so no value survives from a previous
                ' message in the binary layout.
                For Each Bit In arrBits
                    If Not BitExist(Bit.Bit) Then
                        Bit.Data = Nothing
                        Continue For
                    End If
                    If Bit.FixedLen Then
                        iLen = Bit.Len
                    Else
                        ' Variable fields start with a packed decimal length: one byte (up to 99)
                        ' when the maximum is under 100, otherwise two bytes (up to 9999).
                        If Bit.Len < 100 Then
                            iLen = objArr.ValueHex(iPos, 1, True)
                        Else
                            iLen = objArr.ValueHex(iPos, 2, True)
                        End If
                    End If
                    ' iLen is a digit count for N and Z but a byte count for B, so the number of
                    ' bytes read differs by format.
                    Select Case Bit.Format
                        Case BitFormat.N
                            ' Odd digit counts are stored with one pad nibble in front. Example:
                            ' field 23 with length 3 reads 2 bytes as hex "0001", and Mid from 2
                            ' leaves "001".
                            Bit.Data = objArr.ValueHex(iPos, iLen \ 2 + iLen Mod 2, True)
                            If (iLen Mod 2) Then
                                Bit.Data = Mid(Bit.Data, 2)
                            End If
                        Case BitFormat.AN
                            Bit.Data = objArr.ValueString(iPos, iLen, True)
                        Case BitFormat.ANS
                            Bit.Data = objArr.ValueString(iPos, iLen, True)
                        Case BitFormat.ANP
                            Bit.Data = objArr.ValueString(iPos, iLen, True)
                        ' B data is kept as hex text, so 8 bytes of field 52 become 16 hex
                        ' characters.
                        Case BitFormat.B
                            Bit.Data = objArr.ValueHex(iPos, iLen, True)
                        Case BitFormat.Z
                            Bit.Data = objArr.ValueHex(iPos, iLen \ 2 + iLen Mod 2, True)
                            If (iLen Mod 2) Then
                                Bit.Data = Mid(Bit.Data, 2)
                            End If
                    End Select
                    ' A field that should have content but came back empty means the input ran
                    ' short, and parsing stops with False. Fields read after this point keep their
                    ' old Data.
                    If iLen > 0 AndAlso Bit.Data.Length = 0 Then
                        Return False
                    End If
                Next Bit
            Else
                ' Text layout: a four-digit message number, a 16- or 32-character hex bitmask,
                ' then fields as characters. Unlike the binary branch, absent fields keep their
                ' old Data here, but BitRead and MessageGet still ignore them because they check
                ' the mask.
                Dim objArr As New ByteArray(sMessage)
                Me.MessageNumber = objArr.ValueString(0, 4)
                Me.BitMask = GeneralConvert.Hex2Bytes(objArr.ValueString(4, 16))
                Dim iPos As Integer
                ' Data starts after 4 + 16 characters, or after 4 + 32 when bit 1 announces the
                ' secondary mask.
                If BitExist(1) Then
                    Me.BitMask = GeneralConvert.Hex2Bytes(objArr.ValueString(4, 32))
                    iPos = 36
                Else
                    iPos = 20
                End If
                Dim iLen As Integer
                Dim Bit As GenericBit
                For Each Bit In arrBits
                    If Not BitExist(Bit.Bit) Then
                        Continue For
                    End If
                    If Bit.FixedLen Then
                        iLen = Bit.Len
                    Else
                        ' Length prefixes are 2 decimal digits for maximums under 100 and 3 digits
                        ' otherwise. The binary layout uses 4 digits for the long form.
                        If Bit.Len < 100 Then
                            iLen = objArr.ValueString(iPos, 2, True)
                        Else
                            iLen = objArr.ValueString(iPos, 3, True)
                        End If
                    End If
                    Select Case Bit.Format
                        Case BitFormat.N
                            Bit.Data = objArr.ValueString(iPos, iLen, True)
                        Case BitFormat.AN
                            Bit.Data = objArr.ValueString(iPos, iLen, True)
                        Case BitFormat.ANS
                            Bit.Data = objArr.ValueString(iPos, iLen, True)
                        Case BitFormat.ANP
                            Bit.Data = objArr.ValueString(iPos, iLen, True)
                        Case BitFormat.B
                            ' B lengths count bytes, so twice as many hex characters are read.
                            ' Fixed field 52, for example, takes 16 characters.
                            Bit.Data = objArr.ValueString(iPos, iLen * 2, True)
                        Case BitFormat.Z
                            Bit.Data = objArr.ValueString(iPos, iLen, True)
                    End Select
                Next
            End If
            Return True
        Catch
            Return False
        End Try
    End Function
    ''' <summary>
    ''' String form of MessageGet. The bytes are converted with GeneralConvert.Bytes2String, and
    ''' sMessage is left unchanged on failure.
    ''' </summary>
    Public Function MessageGet(ByRef sMessage As String) As Boolean
        Try
            Dim oByte As Byte()
            If Not MessageGet(oByte) Then
                Return False
            End If
            sMessage = GeneralConvert.Bytes2String(oByte)
            Return True
        Catch
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Writes the message in the same layout and field order that MessagePut reads. Only fields
    ''' marked in BitMask are written, each from its Data, and any exception (for example, a set bit
    ''' whose Data is Nothing) returns False.
    ''' </summary>
    Public Function MessageGet(ByRef sMessage() As Byte) As Boolean
        Try
            Dim objArr As New ByteArray
            Dim sLine As String
            Dim iLen As Integer
            If Syntax2 Then
                ' The four-digit text of the number goes through Hex2Bytes, giving the 2-byte
                ' header that MessagePut reads back with ValueHex(0, 2). For example, 1104 becomes
                ' "1104".
                objArr.Append(GeneralConvert.Hex2Bytes(Format(Me.MessageNumber, "0000")))
                ' The mask is written as held. Its length (8 or 16 bytes) is kept in step with bit
                ' 1 by BitSet and BitReset.
                objArr.Append(Me.BitMask)
                Dim Bit As GenericBit
                For Each Bit In arrBits
                    If Not BitExist(Bit.Bit) Then
                        Continue For
                    End If
                    If Not Bit.FixedLen Then
                        ' Variable B lengths count bytes, so half the hex text length is used. All
                        ' other formats count characters or digits of Data.
                        If Bit.Format = BitFormat.B Then
                            iLen = Bit.Data.Length \ 2
                        Else
                            iLen = Bit.Data.Length
                        End If
                        ' Format "00" or "0000" followed by Hex2Bytes produces the one- or
                        ' two-byte packed length that MessagePut expects for the same maximum.
                        If Bit.Len < 100 Then
                            objArr.Append(GeneralConvert.Hex2Bytes(Format(iLen, "00")))
                        Else
                            objArr.Append(GeneralConvert.Hex2Bytes(Format(iLen, "0000")))
                        End If
                    End If
                    sLine = Bit.Data
                    Select Case Bit.Format
                        Case BitFormat.N
                            ' N values are zero-filled to the fixed length, then given one leading
                            ' pad "0" if odd, so they pack into whole bytes. Example: "1" in field
                            ' 23 becomes "001", then "0001", which is 2 bytes.
                            If Bit.FixedLen Then
                                sLine = GeneralConvert.TeeAlkuNolla(sLine, Bit.Len)
                            End If
                            If sLine.Length Mod 2 Then
                                sLine = "0" & sLine
                            End If
                            objArr.Append(GeneralConvert.Hex2Bytes(sLine))
                        Case BitFormat.AN
                            If Bit.FixedLen Then
                                sLine = GeneralConvert.TeeLoppuSpace(sLine, Bit.Len)
                            End If
                            objArr.Append(sLine)
                        Case BitFormat.ANS
                            If Bit.FixedLen Then
                                sLine = GeneralConvert.TeeLoppuSpace(sLine, Bit.Len)
                            End If
                            objArr.Append(sLine)
                        Case BitFormat.ANP
                            If Bit.FixedLen Then
                                sLine = GeneralConvert.TeeLoppuSpace(sLine, Bit.Len)
                            End If
                            objArr.Append(sLine)
                        Case BitFormat.B
                            ' Fixed B and Z values are filled with "0" to twice the length in
                            ' characters before packing. An odd count gains a leading "0" just as
                            ' N values do.
                            If Bit.FixedLen Then
                                sLine = GeneralConvert.TeeLoppuMerkki(sLine, "0", Bit.Len * 2)
                            End If
                            If sLine.Length Mod 2 Then
                                sLine = "0" & sLine
                            End If
                            objArr.Append(GeneralConvert.Hex2Bytes(sLine))
                        Case BitFormat.Z
                            If Bit.FixedLen Then
                                sLine = GeneralConvert.TeeLoppuMerkki(sLine, "0", Bit.Len * 2)
                            End If
                            If sLine.Length Mod 2 Then
                                sLine = "0" & sLine
                            End If
                            objArr.Append(GeneralConvert.Hex2Bytes(sLine))
                    End Select
                Next Bit
                ' Without Syntax1 the packed bytes are escape-encoded (and run-length packed if
                ' Compress is set) and then framed. The reverse order of MessagePut is required.
                ' A frame too long for its two length characters is Nothing and fails.
                If Syntax1 Then
                    sMessage = objArr.ArrayGet
                Else
                    sMessage = TeeFrame(TeeKoodaus(objArr.ArrayGet))
                    If sMessage Is Nothing Then
                        Return False
                    End If
                End If
            Else
                ' The text header mirrors MessagePut: four digits, then the mask as hex text.
                objArr.Append(Format(Me.MessageNumber, "0000"))
                objArr.Append(GeneralConvert.Bytes2Hex(Me.BitMask))
                Dim Bit As GenericBit
                For Each Bit In arrBits
                    If Not BitExist(Bit.Bit) Then
                        Continue For
                    End If
                    If Not Bit.FixedLen Then
                        ' Variable fields get a 2- or 3-digit length, followed by Data unchanged
                        ' in every format. The Select only repeats the same append for each
                        ' format.
                        If Bit.Format = BitFormat.B Then
                            iLen = Bit.Data.Length \ 2
                        Else
                            iLen = Bit.Data.Length
                        End If
                        If Bit.Len < 100 Then
                            objArr.Append(Format(iLen, "00"))
                        Else
                            objArr.Append(Format(iLen, "000"))
                        End If
                        Select Case Bit.Format
                            Case BitFormat.N
                                objArr.Append(Bit.Data)
                            Case BitFormat.AN
                                objArr.Append(Bit.Data)
                            Case BitFormat.ANS
                                objArr.Append(Bit.Data)
                            Case BitFormat.ANP
                                objArr.Append(Bit.Data)
                            Case BitFormat.B
                                objArr.Append(Bit.Data)
                            Case BitFormat.Z
                                objArr.Append(Bit.Data)
                        End Select
                        Continue For
                    End If
                    ' Fixed fields are padded to Len: N with TeeAlkuNolla, the alphanumeric
                    ' formats with TeeLoppuSpace, and B and Z with "0" through TeeLoppuMerkki. B is
                    ' filled to two hex characters per byte, the 2 * Len characters MessagePut reads.
                    iLen = Bit.Len
                    Select Case Bit.Format
                        Case BitFormat.N
                            objArr.Append(GeneralConvert.TeeAlkuNolla(Bit.Data, iLen))
                        Case BitFormat.AN
                            objArr.Append(GeneralConvert.TeeLoppuSpace(Bit.Data, iLen))
                        Case BitFormat.ANS
                            objArr.Append(GeneralConvert.TeeLoppuSpace(Bit.Data, iLen))
                        Case BitFormat.ANP
                            objArr.Append(GeneralConvert.TeeLoppuSpace(Bit.Data, iLen))
                        Case BitFormat.B
                            objArr.Append(GeneralConvert.TeeLoppuMerkki(Bit.Data, "0", iLen * 2))
                        Case BitFormat.Z
                            objArr.Append(GeneralConvert.TeeLoppuMerkki(Bit.Data, "0", iLen))
                    End Select
                Next Bit
                sMessage = objArr.ArrayGet
            End If
            Return True
        Catch
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Stores the decimal text of iValue, so an integer written to a fixed N field is zero-filled
    ''' only when the message is built.
    ''' </summary>
    Public Function BitWrite(ByVal iBit As Integer, ByVal iValue As Integer) As Boolean
        Try
            Return BitWrite(iBit, CStr(iValue))
        Catch
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Stores the value and marks its bit. Returns False without touching the mask for bits not in
    ''' arrBits, such as bit 1. The value is not checked against Len or Format here.
    ''' </summary>
    Public Function BitWrite(ByVal iBit As Integer, ByVal sValue As String) As Boolean
        Try
            Dim Bit As GenericBit = FindBit(iBit)
            If Bit Is Nothing Then
                Return False
            End If
            Bit.Data = sValue
            Return BitSet(iBit)
        Catch
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Converts the bytes with GeneralConvert.Bytes2String and stores the result as ordinary text.
    ''' </summary>
    Public Function BitWrite(ByVal iBit As Integer, ByVal sValue() As Byte) As Boolean
        Try
            Return BitWrite(iBit, GeneralConvert.Bytes2String(sValue))
        Catch
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns False both for unknown bits and for bits not set in the mask; iValue is set to 0
    ''' only in the second case. DebugMessage relies on that 0 to find the action-code-0 labels.
    ''' </summary>
    Public Function BitRead(ByVal iBit As Integer, ByRef iValue As Integer) As Boolean
        Try
            Dim Bit As GenericBit = FindBit(iBit)
            If Bit Is Nothing Then
                Return False
            End If
            If BitExist(iBit) Then
                ' Implicit string-to-Integer conversion. Non-numeric Data throws, and the method
                ' returns False with iValue unchanged.
                iValue = Bit.Data
                Return True
            Else
                iValue = 0
                Return False
            End If
        Catch
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns Nothing in sValue when the bit is not set. For an unknown bit, sValue is left as it
    ''' was.
    ''' </summary>
    Public Function BitRead(ByVal iBit As Integer, ByRef sValue As String) As Boolean
        Try
            Dim Bit As GenericBit = FindBit(iBit)
            If Bit Is Nothing Then
                Return False
            End If
            If BitExist(iBit) Then
                sValue = Bit.Data
                Return True
            Else
                sValue = Nothing
                Return False
            End If
        Catch
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Bits are numbered from 1, while the mask helper is indexed from 0. Any exception, including
    ''' one from a mask not yet created, is reported as not present.
    ''' </summary>
    Public Function BitExist(ByVal iBit As Integer) As Boolean
        Try
            Return GeneralConvert.StrReadBit(BitMask, iBit - 1)
        Catch
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Clears a bit and, when the last bit above 64 goes, also clears bit 1 and trims the mask to 8
    ''' bytes. The header then shrinks back to the short mask that MessagePut and MessageGet expect.
    ''' </summary>
    Public Function BitReset(ByVal iBit As Integer) As Boolean
        Try
            If iBit > 128 OrElse iBit < 1 Then
                Return False
            ElseIf iBit > (BitMask.Length * 8) Then
                Return True
            End If
            Dim bRet As Boolean = GeneralConvert.StrWriteBit(BitMask, iBit - 1, False)
            ' Bit 1 must stay set while any bit from 65 to 128 is set, because it alone tells the
            ' parser to read 16 mask bytes.
            If iBit > 64 AndAlso BitExist(1) Then
                For iHighBit As Integer = 65 To 128
                    If BitExist(iHighBit) Then
                        Return bRet
                    End If
                Next
                BitReset(1)
                ' The resize comes after BitReset(1), so bit 1 is cleared in the first byte, which
                ' is preserved. The recursive call cannot loop again because 1 is not above 64.
                ReDim Preserve BitMask(7)
            End If
            Return bRet
        Catch
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Sets a bit from 1 to 128, creating or widening the mask as needed. Values outside that range
    ''' return False.
    ''' </summary>
    Public Function BitSet(ByVal iBit As Integer) As Boolean
        Try
            If iBit > 128 OrElse iBit < 1 Then
                Return False
            End If
            ' A first write creates an 8-byte zeroed mask, the primary map only.
            If BitMask Is Nothing Then
                ReDim Preserve BitMask(7)
            End If
            ' Any bit above 64 needs the 16-byte mask with bit 1 set as its marker. Preserve keeps
            ' the existing first 8 bytes, so earlier bits survive the resize.
            If iBit > 64 AndAlso Not BitExist(1) Then
                ReDim Preserve BitMask(15)
                BitSet(1)
            End If
            Return GeneralConvert.StrWriteBit(BitMask, iBit - 1, True)
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the label of the first table row matching all three keys, or "" when none does. Bit
    ''' 0 gives the message title.
    ''' </summary>
    Private Function FindDebugInfo(ByVal iMessage As Integer, ByVal iAction As Integer, ByVal iBit As Integer) As String
        Dim Info As DebugInfo
        For Each Info In arrInfo
            If Info.MessageNumber = iMessage AndAlso _
               Info.ActionCode = iAction AndAlso _
               Info.Bit = iBit Then
                Return Info.Name
            End If
        Next Info
        Return ""
    End Function
    ''' <summary>
    ''' Same lookup as FindDebugInfo but returns the TLVBER flag, False when no row matches.
    ''' </summary>
    Private Function FindDebugTLVBER(ByVal iMessage As Integer, ByVal iAction As Integer, ByVal iBit As Integer) As Boolean
        Dim Info As DebugInfo
        For Each Info In arrInfo
            If Info.MessageNumber = iMessage AndAlso _
               Info.ActionCode = iAction AndAlso _
               Info.Bit = iBit Then
                Return Info.TLVBER
            End If
        Next Info
        Return False
    End Function
    ''' <summary>
    ''' Builds a multi-line dump: the title, the message number, the bitmask as bits, then one line
    ''' per known field. Returns "" if anything throws, for example if BER_TLV fails on non-hex
    ''' data.
    ''' </summary>
    Public Function DebugMessage() As String
        Try
            Dim objSW As New StringWriter
            Dim sLabel As String
            Dim iAction As Integer
            Dim Bit As GenericBit
            Dim BERTLV As BER_TLV
            ' The action code from field 24 selects the label set; with field 24 absent it becomes
            ' 0.
            BitRead(24, iAction)
            objSW.WriteLine(FindDebugInfo(Me.MessageNumber, iAction, 0))
            objSW.WriteLine("  0=" & _
                GeneralConvert.TeeLoppuSpace("Sanomanumero", 40) & _
                Me.MessageNumber)
            objSW.WriteLine("  1=" & _
                GeneralConvert.TeeLoppuSpace("BitMask", 40) & _
                GeneralConvert.Bytes2BitString(Me.BitMask, " "))
            ' Walks arrBits in ascending order, so the dump lists fields in wire order. Field
            ' numbers are right-aligned to 3 characters, and labels are padded to 40.
            For Each Bit In arrBits
                sLabel = FindDebugInfo(Me.MessageNumber, iAction, Bit.Bit)
                If BitExist(Bit.Bit) Then
                    objSW.WriteLine(GeneralConvert.TeeEtuMerkki(Bit.Bit, " ", 3) & _
                        "=" & _
                        GeneralConvert.TeeLoppuSpace(sLabel, 40) & _
                        Bit.Data)
                    ' Flagged fields hold hex text in Data, so Hex2Bytes turns them back into
                    ' bytes for BER_TLV to dump.
                    If FindDebugTLVBER(Me.MessageNumber, iAction, Bit.Bit) Then
                        BERTLV = New BER_TLV
                        BERTLV.MessagePut(GeneralConvert.Hex2Bytes(Bit.Data))
                        objSW.WriteLine(BERTLV.DebugMessage())
                    End If
                ElseIf Not sLabel = "" Then
                    objSW.WriteLine(GeneralConvert.TeeEtuMerkki(Bit.Bit, " ", 3) & _
                        "=" & _
                        GeneralConvert.TeeLoppuSpace(sLabel, 40) & _
                        "<missing>")
                End If
            Next Bit
            Return objSW.ToString()
        Catch
            Return ""
        End Try
    End Function

End Class
