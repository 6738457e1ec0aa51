' Parses BER-TLV data objects (as EMV chip data uses them) for the nested dump in
' ISO_8583.DebugMessage.
''' -----------------------------------------------------------------------------
''' <summary>
''' BER-TLV tietueet puretaan sisäkkäisiksi objekteiksi tulostusta varten.
''' </summary>
''' -----------------------------------------------------------------------------
Public Class BER_TLV

    ''' <summary>
    ''' One parsed data object: its tag bytes, its value bytes and, when constructed, the objects
    ''' nested in the value.
    ''' </summary>
    Private Class GenericTLV
        Friend Tag() As Byte
        Friend Value() As Byte
        Friend Children As New System.Collections.Generic.List(Of GenericTLV)
    End Class

    Private arrObjects As New System.Collections.Generic.List(Of GenericTLV)

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Parses sData as a sequence of data objects. Returns False on Nothing or empty input and on
    ''' data that runs short.
    ''' </summary>
    Public Function MessagePut(ByVal sData() As Byte) As Boolean
        Try
            arrObjects.Clear()
            If sData Is Nothing OrElse sData.Length = 0 Then
                Return False
            End If
            Return PuraTLV(sData, arrObjects)
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads objects from sData into objList; a constructed tag (bit &amp;H20) is parsed again
    ''' into its own list.
    ''' </summary>
    Private Function PuraTLV(ByVal sData() As Byte, ByVal objList As System.Collections.Generic.List(Of GenericTLV)) As Boolean
        Dim objArr As New ByteArray(sData)
        Dim iPos As Integer = 0
        Do While iPos < objArr.Len
            Dim objTLV As New GenericTLV
            Dim iStart As Integer = iPos
            ' Low five bits all set: further tag bytes follow while their top bit is set.
            If (objArr.ValueByte(iPos, True) And &H1F) = &H1F Then
                Do While (objArr.ValueByte(iPos, True) And &H80) = &H80
                Loop
            End If
            objTLV.Tag = objArr.ValueBytes(iStart, iPos - iStart)
            Dim iLen As Integer = objArr.ValueByte(iPos, True)
            If iLen = &H81 Then
                iLen = objArr.ValueByte(iPos, True)
            ElseIf iLen = &H82 Then
                iLen = objArr.ValueByte(iPos, True) * 256
                iLen += objArr.ValueByte(iPos, True)
            End If
            objTLV.Value = objArr.ValueBytes(iPos, iLen)
            iPos += iLen
            If (objTLV.Tag(0) And &H20) = &H20 AndAlso iLen > 0 Then
                If Not PuraTLV(objTLV.Value, objTLV.Children) Then
                    Return False
                End If
            End If
            objList.Add(objTLV)
        Loop
        Return True
    End Function

    ''' <summary>
    ''' One line per object: tag in hex, length and, for a primitive object, the value in hex.
    ''' Nested objects are indented one step deeper. Returns "" if anything throws.
    ''' </summary>
    Public Function DebugMessage() As String
        Try
            Dim objSW As New System.IO.StringWriter
            TulostaTLV(objSW, arrObjects, 1)
            Return objSW.ToString()
        Catch
            Return ""
        End Try
    End Function

    Private Sub TulostaTLV(ByVal objSW As System.IO.StringWriter, ByVal objList As System.Collections.Generic.List(Of GenericTLV), ByVal iLevel As Integer)
        For Each objTLV As GenericTLV In objList
            Dim sLine As String = New String(" "c, iLevel * 4) & _
                GeneralConvert.Bytes2Hex(objTLV.Tag) & " (" & objTLV.Value.Length & ")"
            If (objTLV.Tag(0) And &H20) = &H20 Then
                objSW.WriteLine(sLine)
                TulostaTLV(objSW, objTLV.Children, iLevel + 1)
            Else
                objSW.WriteLine(sLine & " " & GeneralConvert.Bytes2Hex(objTLV.Value))
            End If
        Next objTLV
    End Sub

End Class
