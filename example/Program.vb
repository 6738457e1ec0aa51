' Example: parses one message, prints its labelled dump and the message built back from it.
Module Program

    Private Const sUsage As String = "usage: example text|binary|raw <message: characters for text, hex for binary and raw>"

    ''' <summary>
    ''' Arguments: a layout (text, binary or raw) and a message (characters for text, hex otherwise).
    ''' </summary>
    Function Main(ByVal sArgs() As String) As Integer
        Dim sLayouts() As String = {"text", "binary", "raw"}
        If sArgs.Length <> 2 OrElse System.Array.IndexOf(sLayouts, sArgs(0)) < 0 Then
            Console.WriteLine(sUsage)
            Return 1
        End If
        Dim objMsg As New ISO_8583()
        objMsg.Syntax2 = sArgs(0) <> "text"
        objMsg.Syntax1 = sArgs(0) = "raw"
        Dim sMessage() As Byte
        Try
            If objMsg.Syntax2 Then
                sMessage = GeneralConvert.Hex2Bytes(sArgs(1))
            Else
                sMessage = System.Text.Encoding.Latin1.GetBytes(sArgs(1))
            End If
        Catch
            Console.WriteLine(sUsage)
            Return 1
        End Try
        If Not objMsg.MessagePut(sMessage) Then
            Console.WriteLine("MessagePut failed")
            Return 1
        End If
        Console.WriteLine(objMsg.DebugMessage())
        Dim sOut() As Byte
        If Not objMsg.MessageGet(sOut) Then
            Console.WriteLine("MessageGet failed")
            Return 1
        End If
        If objMsg.Syntax2 Then
            Console.WriteLine(GeneralConvert.Bytes2Hex(sOut))
        Else
            Console.WriteLine(GeneralConvert.Bytes2String(sOut))
        End If
        Return 0
    End Function

End Module
