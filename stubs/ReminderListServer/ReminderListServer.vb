' Stand-in for the ReminderList web service. It answers the three SOAP 1.1 operations of
' ReminderListServices (document/literal, wrapped) from the accounts in an XML data file, on
' 127.0.0.1 only. Deleted items leave the data in memory; the file is not written.
' Usage: mono ReminderListServer.exe DATAFILE [PORT]
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Xml

Public Module ReminderListServer
    Private Const DefaultPort As Integer = 8731
    Private Const ServiceNamespace As String = "http://ReminderList.Gartenex.Com/Interfaces/WebService/ReminderList"
    Private Const SoapNamespace As String = "http://schemas.xmlsoap.org/soap/envelope/"
    Private ReadOnly Data As New XmlDocument

    Sub Main(ByVal args() As String)
        Data.Load(args(0))
        Dim port As Integer = If(args.Length > 1, Integer.Parse(args(1)), DefaultPort)
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("ReminderList stand-in service on 127.0.0.1:" & port)
        ' Connections are accepted and served one at a time on this thread. Each one carries a
        ' single request and is then closed, so a client must open a new connection for every
        ' call. An HTTP/1.1 host can instead keep a connection alive and serve several clients at
        ' once.
        Do
            Using client As TcpClient = listener.AcceptTcpClient()
                Try
                    Serve(client.GetStream())
                Catch ex As Exception
                    Console.WriteLine(ex.Message)
                End Try
            End Using
        Loop
    End Sub

    ''' <summary>Reads one HTTP request and writes the SOAP answer, or a SOAP fault with status 500.</summary>
    Private Sub Serve(ByVal Stream As NetworkStream)
        Dim head As New StringBuilder
        Do Until head.ToString().EndsWith(vbCrLf & vbCrLf)
            Dim b As Integer = Stream.ReadByte()
            If b < 0 Then Exit Sub
            head.Append(ChrW(b))
        Loop
        ' Only a Content-Length header sizes the body. A request sent with chunked transfer
        ' encoding, which an HTTP/1.1 host accepts, leaves length at 0 here, so its body is read
        ' as empty and the request is answered with a fault.
        Dim length As Integer = 0
        For Each line As String In head.ToString().Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
            Dim parts() As String = line.Split(New Char() {":"c}, 2)
            If parts.Length < 2 Then Continue For
            Select Case parts(0).Trim().ToLowerInvariant()
                Case "content-length"
                    length = Integer.Parse(parts(1).Trim())
                Case "expect"
                    Write(Stream, "HTTP/1.1 100 Continue" & vbCrLf & vbCrLf)
            End Select
        Next
        Dim body(length - 1) As Byte
        Dim read As Integer = 0
        Do While read < length
            Dim n As Integer = Stream.Read(body, read, length - read)
            If n = 0 Then Exit Sub
            read += n
        Loop
        Dim status As String = "200 OK"
        Dim response As String
        Try
            Dim request As New XmlDocument
            request.LoadXml(Encoding.UTF8.GetString(body))
            response = Envelope(Sub(w) Answer(CType(request.GetElementsByTagName("Body", SoapNamespace)(0).FirstChild, XmlElement), w))
        Catch ex As Exception
            status = "500 Internal Server Error"
            response = Envelope(Sub(w)
                                  w.WriteStartElement("soap", "Fault", SoapNamespace)
                                  w.WriteElementString("faultcode", "soap:Server")
                                  w.WriteElementString("faultstring", ex.Message)
                                  w.WriteEndElement()
                              End Sub)
        End Try
        Dim bytes() As Byte = Encoding.UTF8.GetBytes(response)
        Write(Stream, "HTTP/1.1 " & status & vbCrLf & "Content-Type: text/xml; charset=utf-8" & vbCrLf & _
              "Content-Length: " & bytes.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
        Stream.Write(bytes, 0, bytes.Length)
    End Sub

    Private Sub Write(ByVal Stream As NetworkStream, ByVal Text As String)
        Dim bytes() As Byte = Encoding.ASCII.GetBytes(Text)
        Stream.Write(bytes, 0, bytes.Length)
    End Sub

    Private Function Envelope(ByVal Content As Action(Of XmlWriter)) As String
        Dim sb As New StringBuilder
        Using w As XmlWriter = XmlWriter.Create(sb, New XmlWriterSettings With {.OmitXmlDeclaration = True})
            w.WriteStartElement("soap", "Envelope", SoapNamespace)
            w.WriteStartElement("soap", "Body", SoapNamespace)
            Content(w)
            w.WriteEndElement()
            w.WriteEndElement()
        End Using
        Return sb.ToString()
    End Function

    Private Function Accounts() As XmlNodeList
        Return Data.DocumentElement.SelectNodes("Account")
    End Function

    ''' <summary>Writes the wrapped response element of the operation that Operation calls.</summary>
    Private Sub Answer(ByVal Operation As XmlElement, ByVal w As XmlWriter)
        Dim param As String = Operation.InnerText
        w.WriteStartElement(Operation.LocalName & "Response", ServiceNamespace)
        Select Case Operation.LocalName
            Case "GetUserIDFromTempID"
                Dim userID As Guid = Guid.Empty
                For Each account As XmlElement In Accounts()
                    If Integer.Parse(account.GetAttribute("TempID")) = Integer.Parse(param) Then
                        userID = New Guid(account.GetAttribute("UserID"))
                    End If
                Next
                w.WriteElementString("GetUserIDFromTempIDResult", ServiceNamespace, userID.ToString())
            Case "GetReminderListItems"
                w.WriteStartElement("GetReminderListItemsResult", ServiceNamespace)
                For Each account As XmlElement In Accounts()
                    If New Guid(account.GetAttribute("UserID")) = New Guid(param) Then
                        For Each item As XmlElement In account.SelectNodes("Item")
                            w.WriteStartElement("ReminderListItem", ServiceNamespace)
                            For Each field As XmlAttribute In item.Attributes
                                w.WriteElementString(field.Name, ServiceNamespace, field.Value)
                            Next
                            w.WriteEndElement()
                        Next
                    End If
                Next
                w.WriteEndElement()
            Case "DeleteItemsFromReminderList"
                For Each id As XmlElement In Operation.GetElementsByTagName("ReminderListItemID", ServiceNamespace)
                    For Each item As XmlElement In Data.SelectNodes("//Item")
                        If New Guid(item.GetAttribute("ReminderListItemID")) = New Guid(id.InnerText) Then
                            item.ParentNode.RemoveChild(item)
                        End If
                    Next
                Next
            Case Else
                Throw New InvalidOperationException("Unknown operation " & Operation.LocalName)
        End Select
        w.WriteEndElement()
    End Sub
End Module
