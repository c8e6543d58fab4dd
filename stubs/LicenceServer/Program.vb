' Stand-in for the licence server (http://licence.example/Licence2/Service/Licence.asmx, SOAP 1.1,
' operations Register, Check, Provision, Certificate, List). It listens on 127.0.0.1 (port 8731, or
' the first argument) and answers every operation with a refusal: HTTP 200 and <OpResult>DENIED</OpResult>,
' a text the client treats as "not accepted" without changing the licence. The plug-in's fixed
' address reaches it as an HTTP proxy: http_proxy=http://127.0.0.1:8731.
Module Program

    Const Refusal As String = "DENIED"

    Sub Main(args As String())
        Dim port As Integer = If(args.Length > 0, Integer.Parse(args(0)), 8731)
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("Licence server stand-in on 127.0.0.1:" & port)
        Do
            Dim client = listener.AcceptTcpClient()
            Try
                Answer(client)
            Catch ex As Exception
                Console.WriteLine(ex.Message)
            Finally
                client.Close()
            End Try
        Loop
    End Sub

    Private Sub Answer(client As TcpClient)
        Dim strm = client.GetStream()
        strm.ReadTimeout = 10000
        ' Headers up to the empty line, then Content-Length bytes of body.
        Dim head As New StringBuilder
        Do Until head.ToString().EndsWith(vbCrLf & vbCrLf)
            Dim b = strm.ReadByte()
            If b < 0 Then Return
            head.Append(ChrW(b))
        Loop
        If head.ToString().IndexOf("Expect: 100-continue", StringComparison.OrdinalIgnoreCase) >= 0 Then
            Dim goOn = Encoding.ASCII.GetBytes("HTTP/1.1 100 Continue" & vbCrLf & vbCrLf)
            strm.Write(goOn, 0, goOn.Length)
        End If
        Dim length = Regex.Match(head.ToString(), "^Content-Length:\s*(\d+)", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
        Dim body(If(length.Success, Integer.Parse(length.Groups(1).Value), 0) - 1) As Byte
        Dim read = 0
        While read < body.Length
            Dim n = strm.Read(body, read, body.Length - read)
            If n <= 0 Then Exit While
            read += n
        End While

        ' The operation: from the SOAPAction header, else from the first element in the SOAP body.
        Dim op = Regex.Match(head.ToString(), "^SOAPAction:\s*""?http://tempuri\.org/(\w+)", RegexOptions.Multiline Or RegexOptions.IgnoreCase).Groups(1).Value
        If op = "" Then op = Regex.Match(Encoding.UTF8.GetString(body, 0, read), "<(?:\w+:)?Body[^>]*>\s*<(?:\w+:)?(\w+)").Groups(1).Value
        If op = "" Then op = "Check"
        Console.WriteLine(head.ToString().Split(ControlChars.Cr)(0) & " -> " & op & "Result " & Refusal)

        Dim reply = Encoding.UTF8.GetBytes(
            "<?xml version=""1.0"" encoding=""utf-8""?>" &
            "<soap:Envelope xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/"" xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"">" &
            "<soap:Body><" & op & "Response xmlns=""http://tempuri.org/""><" & op & "Result>" & Refusal & "</" & op & "Result></" & op & "Response></soap:Body></soap:Envelope>")
        Dim header = Encoding.ASCII.GetBytes(
            "HTTP/1.1 200 OK" & vbCrLf &
            "Content-Type: text/xml; charset=utf-8" & vbCrLf &
            "Content-Length: " & reply.Length & vbCrLf &
            "Connection: close" & vbCrLf & vbCrLf)
        strm.Write(header, 0, header.Length)
        strm.Write(reply, 0, reply.Length)
        strm.Flush()
    End Sub

End Module
