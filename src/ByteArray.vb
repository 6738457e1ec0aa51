' Growable byte buffer that ISO_8583 writes messages into and reads them from.
''' -----------------------------------------------------------------------------
''' <summary>
''' Kasvava tavupuskuri viestien lukuun ja kirjoitukseen.
''' </summary>
''' -----------------------------------------------------------------------------
Public Class ByteArray

    Private objBytes As New System.Collections.Generic.List(Of Byte)

    ''' <summary>
    ''' Empty buffer.
    ''' </summary>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Buffer holding a copy of sData; Nothing gives an empty buffer.
    ''' </summary>
    Public Sub New(ByVal sData() As Byte)
        Append(sData)
    End Sub

    ''' <summary>
    ''' Appends one byte per character, the character's ISO-8859-1 code.
    ''' </summary>
    Public Sub Append(ByVal sValue As String)
        Append(System.Text.Encoding.Latin1.GetBytes(sValue))
    End Sub
    Public Sub Append(ByVal bValue As Byte)
        objBytes.Add(bValue)
    End Sub
    Public Sub Append(ByVal sData() As Byte)
        If Not sData Is Nothing Then
            objBytes.AddRange(sData)
        End If
    End Sub

    ''' <summary>
    ''' The bytes held, as a new array.
    ''' </summary>
    Public ReadOnly Property Array() As Byte()
        Get
            Return objBytes.ToArray()
        End Get
    End Property
    Public Function ArrayGet() As Byte()
        Return Me.Array
    End Function
    Public ReadOnly Property Len() As Integer
        Get
            Return objBytes.Count
        End Get
    End Property

    ''' <summary>
    ''' The byte at iPos; with bMove, iPos moves past it.
    ''' </summary>
    Public Function ValueByte(ByRef iPos As Integer, ByVal bMove As Boolean) As Byte
        Dim bValue As Byte = objBytes(iPos)
        If bMove Then
            iPos += 1
        End If
        Return bValue
    End Function
    ''' <summary>
    ''' A copy of iLen bytes from iPos; throws when fewer remain.
    ''' </summary>
    Public Function ValueBytes(ByVal iPos As Integer, ByVal iLen As Integer) As Byte()
        Return objBytes.GetRange(iPos, iLen).ToArray()
    End Function
    ''' <summary>
    ''' ValueBytes that, with bMove, also moves iPos past the bytes read; throws when fewer remain.
    ''' </summary>
    Private Function ValueMove(ByRef iPos As Integer, ByVal iLen As Integer, ByVal bMove As Boolean) As Byte()
        Dim sData() As Byte = ValueBytes(iPos, iLen)
        If bMove Then
            iPos += iLen
        End If
        Return sData
    End Function
    ''' <summary>
    ''' iLen bytes from iPos as upper-case hex; "" when fewer remain. With bMove, iPos moves past them.
    ''' </summary>
    Public Function ValueHex(ByRef iPos As Integer, ByVal iLen As Integer, Optional ByVal bMove As Boolean = False) As String
        Try
            Return GeneralConvert.Bytes2Hex(ValueMove(iPos, iLen, bMove))
        Catch
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' iLen bytes from iPos as ISO-8859-1 characters; "" when fewer remain. With bMove, iPos moves
    ''' past them.
    ''' </summary>
    Public Function ValueString(ByRef iPos As Integer, ByVal iLen As Integer, Optional ByVal bMove As Boolean = False) As String
        Try
            Return GeneralConvert.Bytes2String(ValueMove(iPos, iLen, bMove))
        Catch
            Return ""
        End Try
    End Function

End Class
