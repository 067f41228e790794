' Stand-in for the real T24 connector and SelveVio web services, which can't be had here. It serves
' both over HTTP on the localhost URLs of the library's settings, reads each SOAP 1.1 request and
' computes the answer from data.xml; a bad request gets a SOAP fault (HTTP 500, soap:Client).
Public Class StubServer
    
    Private Shared ReadOnly soap As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"
    
    Private Shared ReadOnly t24 As XNamespace = "http://t24.ws.alleto.com"
    
    Private Shared ReadOnly tempuri As XNamespace = "http://tempuri.org/"
    
    Private Shared listener As HttpListener
    
    Private Shared data As XElement
    
    Friend Shared Function Settings() As String()
        Return {Global.T24Connector.My.MySettings.Default.T24Connector_T24Connector_T24ConnectorService, Global.T24Connector.My.MySettings.Default.T24Connector_SelveVioService_SelveVioService}
    End Function
    
    Public Shared Sub Start()
        data = XElement.Load(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data.xml"))
        listener = New HttpListener()
        For Each prefix In Settings().Select(Function(url) New Uri(url).GetLeftPart(UriPartial.Authority) & "/").Distinct()
            listener.Prefixes.Add(prefix)
        Next
        listener.Start()
        Dim worker As New Thread(AddressOf Serve) With {.IsBackground = True}
        worker.Start()
    End Sub
    
    Public Shared Sub [Stop]()
        listener.Close()
    End Sub
    
    Private Shared Sub Serve()
        Do
            Dim context As HttpListenerContext
            Try
                context = listener.GetContext()
            Catch ex As Exception When TypeOf ex Is HttpListenerException OrElse TypeOf ex Is ObjectDisposedException
                Return
            End Try
            Dim status As Integer = 200
            Dim body As XElement
            Try
                Dim request As XElement = XElement.Load(context.Request.InputStream).Element(soap + "Body").Elements().First()
                body = Answer(context.Request.Url.AbsolutePath, request)
            Catch ex As Exception
                status = 500
                body = <soap:Fault xmlns:soap="http://schemas.xmlsoap.org/soap/envelope/">
                           <faultcode>soap:Client</faultcode>
                           <faultstring><%= ex.Message %></faultstring>
                           <detail/>
                       </soap:Fault>
            End Try
            Dim bytes As Byte() = Text.Encoding.UTF8.GetBytes(New XElement(soap + "Envelope", New XElement(soap + "Body", body)).ToString())
            context.Response.StatusCode = status
            context.Response.ContentType = "text/xml; charset=utf-8"
            context.Response.OutputStream.Write(bytes, 0, bytes.Length)
            context.Response.Close()
        Loop
    End Sub
    
    ' The wrapped response element of the operation, holding the result element.
    Private Shared Function Answer(path As String, request As XElement) As XElement
        Dim operation As String = request.Name.LocalName
        Dim arg = Function(name As String) CStr(request.Elements().FirstOrDefault(Function(e) e.Name.LocalName = name))
        Dim ns As XNamespace = request.Name.Namespace
        Dim channels As IEnumerable(Of String) = data.<channel>.Select(Function(c) c.Value)
        Dim result As Object
        If path = New Uri(Settings()(0)).AbsolutePath AndAlso ns = t24 Then
            Select Case operation
                Case "ping"
                    result = XmlConvert.ToString(channels.Contains(arg("t24ChannelName")))
                Case "getChannelList"
                    result = String.Join(",", channels)
                Case "sendAndReceive"
                    Dim channel As String = arg("t24ChannelName")
                    If Not channels.Contains(channel) Then Throw New ArgumentException("Unknown channel " & channel)
                    result = New XElement("reply", New XAttribute("channel", channel), XElement.Parse(arg("t24RequestXml"))).ToString(SaveOptions.DisableFormatting)
                Case Else
                    result = Nothing
            End Select
            If result IsNot Nothing Then Return New XElement(ns + (operation & "Response"), New XElement(ns + (operation & "Return"), result))
        ElseIf path = New Uri(Settings()(1)).AbsolutePath AndAlso ns = tempuri Then
            Select Case operation
                Case "GetAccountInfoByAccountNumber"
                    result = Record(Find(data.<account>, "accountNumber", arg("accountNumber")))
                Case "GetStockMarketRates"
                    result = Record(Find(data.<rates>, "securityName", arg("securityName")))
                Case "checkNameCorporate", "checkNameIndividual"
                    Dim records As IEnumerable(Of XElement) = If(operation = "checkNameCorporate", data.<corporate>, data.<individual>)
                    result = From r In records Where r.<name>.Value.IndexOf(arg("name"), StringComparison.OrdinalIgnoreCase) >= 0 Select New XElement(ns + "NegativeDB", Record(r))
                Case Else
                    result = Nothing
            End Select
            If result IsNot Nothing Then Return New XElement(ns + (operation & "Response"), New XElement(ns + (operation & "Result"), result))
        End If
        Throw New ArgumentException("Unknown operation " & request.Name.ToString() & " at " & path)
    End Function
    
    Private Shared Function Find(records As IEnumerable(Of XElement), key As String, value As String) As XElement
        Dim found As XElement = records.FirstOrDefault(Function(r) r.Element(key).Value = value)
        If found Is Nothing Then Throw New ArgumentException("No record with " & key & " " & value)
        Return found
    End Function
    
    ' The fields of a data record as child elements in the SelveVio namespace.
    Private Shared Function Record(source As XElement) As IEnumerable(Of XElement)
        Return source.Elements().Select(Function(field) New XElement(tempuri + field.Name.LocalName, field.Value))
    End Function
End Class

Module Program
    Sub Main()
        StubServer.Start()
        Console.WriteLine("Stand-in server listening on " & String.Join(" and ", StubServer.Settings()))
        Thread.Sleep(Timeout.Infinite)
    End Sub
End Module
