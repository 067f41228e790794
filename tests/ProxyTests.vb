' One test a job, through the proxies against the stand-in in stubs/, then the error paths: SOAP
' faults, CancelAsync and the Url / UseDefaultCredentials rule.
Public Class StubFixture
    Implements IDisposable
    
    ''' <summary>
    ''' xUnit creates one instance of this fixture for the whole ProxyTests class, so the server
    ''' starts once before the first test and stops after the last.
    ''' </summary>
    Public Sub New()
        StubServer.Start()
    End Sub
    
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closing the listener makes the serving thread's pending GetContext throw, which ends its
        ' loop.
        StubServer.Stop()
    End Sub
End Class

Public Class ProxyTests
    Implements IClassFixture(Of StubFixture)
    
    <Fact>
    Public Async Function PingAnswersWhetherTheChannelIsListed() As Task
        Dim t24 As New T24ConnectorService()
        Assert.True(t24.ping("T24.BRANCH"))
        Assert.False(t24.ping("T24.NONE"))
        ' The TaskCompletionSource turns the event-based call into something the test can Await;
        ' the handler completes it when pingCompleted fires.
        Dim done As New TaskCompletionSource(Of pingCompletedEventArgs)()
        AddHandler t24.pingCompleted, Sub(sender, e) done.SetResult(e)
        t24.pingAsync("T24.ATM")
        ' T24.ATM is in the channel list, so the asynchronous ping must also answer True.
        Assert.True((Await done.Task).Result)
    End Function
    
    <Fact>
    Public Async Function SendAndReceiveReturnsTheReplyToTheRequest() As Task
        Dim t24 As New T24ConnectorService()
        ' The server echoes the request XML unformatted inside a reply element that carries the
        ' channel name.
        Assert.Equal("<reply channel=""T24.ATM""><request><id>7</id></request></reply>", t24.sendAndReceive("T24.ATM", "<request><id>7</id></request>"))
        Dim done As New TaskCompletionSource(Of sendAndReceiveCompletedEventArgs)()
        AddHandler t24.sendAndReceiveCompleted, Sub(sender, e) done.SetResult(e)
        t24.sendAndReceiveAsync("T24.BRANCH", "<request/>")
        ' An empty element comes back serialized as "<request />", with a space, because the
        ' server rebuilds the reply with XElement.
        Assert.Equal("<reply channel=""T24.BRANCH""><request /></reply>", (Await done.Task).Result)
    End Function
    
    <Fact>
    Public Async Function GetChannelListReturnsTheChannels() As Task
        Dim t24 As New T24ConnectorService()
        ' The list keeps the order of the channel elements in data.xml, joined by commas.
        Assert.Equal("T24.BRANCH,T24.ATM", t24.getChannelList())
        Dim done As New TaskCompletionSource(Of getChannelListCompletedEventArgs)()
        AddHandler t24.getChannelListCompleted, Sub(sender, e) done.SetResult(e)
        t24.getChannelListAsync()
        Assert.Equal("T24.BRANCH,T24.ATM", (Await done.Task).Result)
    End Function
    
    <Fact>
    Public Async Function AccountLookupFindsTheAccountByNumber() As Task
        Dim selveVio As New SelveVioService.SelveVioService()
        Dim account As Account = selveVio.GetAccountInfoByAccountNumber("1001234567")
        Assert.Equal({"1001234567", "Juan Dela Cruz", "PHP"}, {account.accountNumber, account.accountName, account.currency})
        Assert.Equal(15250.75, account.balance)
        Dim done As New TaskCompletionSource(Of GetAccountInfoByAccountNumberCompletedEventArgs)()
        AddHandler selveVio.GetAccountInfoByAccountNumberCompleted, Sub(sender, e) done.SetResult(e)
        selveVio.GetAccountInfoByAccountNumberAsync("2009876543")
        Assert.Equal("Acme Trading Corp", (Await done.Task).Result.accountName)
    End Function
    
    <Fact>
    Public Async Function StockMarketRatesAreThoseOfTheSecurity() As Task
        Dim selveVio As New SelveVioService.SelveVioService()
        Dim rates As StockMarketRates = selveVio.GetStockMarketRates("ACME")
        Assert.Equal({"ACME", "+0.25", "2.04", "2026-12-22"}, {rates.securityName, rates.change, rates.changePercent, rates.asOfDate})
        Assert.Equal(12.5, rates.price)
        Assert.Equal(4000000L, rates.outstandingShares)
        Dim done As New TaskCompletionSource(Of GetStockMarketRatesCompletedEventArgs)()
        AddHandler selveVio.GetStockMarketRatesCompleted, Sub(sender, e) done.SetResult(e)
        selveVio.GetStockMarketRatesAsync("ACME")
        Assert.Equal(12.5, (Await done.Task).Result.price)
    End Function
    
    <Fact>
    Public Async Function CorporateNameCheckFindsCorporateRecordsOnly() As Task
        Dim selveVio As New SelveVioService.SelveVioService()
        Dim found As NegativeDB() = selveVio.checkNameCorporate("santos")
        ' Single fails if more than one record matched. The lowercase "santos" still matches
        ' because the server compares names ignoring case, and the individual record with the same
        ' surname must not appear here.
        Assert.Equal({"C-001", "Santos Holdings Inc", "12 Ayala Ave, Makati"}, {found.Single().recKey, found(0).name, found(0).address})
        ' A name with no match gives an empty array rather than Nothing.
        Assert.Empty(selveVio.checkNameCorporate("Nobody"))
        Dim done As New TaskCompletionSource(Of checkNameCorporateCompletedEventArgs)()
        AddHandler selveVio.checkNameCorporateCompleted, Sub(sender, e) done.SetResult(e)
        selveVio.checkNameCorporateAsync("HOLDINGS")
        Assert.Equal("C-001", (Await done.Task).Result.Single().recKey)
    End Function
    
    <Fact>
    Public Async Function IndividualNameCheckFindsIndividualRecordsOnly() As Task
        Dim selveVio As New SelveVioService.SelveVioService()
        Dim found As NegativeDB = selveVio.checkNameIndividual("SANTOS").Single()
        Assert.Equal({"I-001", "Maria Santos", "F", "Married", "1980-04-12"}, {found.recKey, found.name, found.sex, found.civilStatus, found.birthDate})
        Dim done As New TaskCompletionSource(Of checkNameIndividualCompletedEventArgs)()
        AddHandler selveVio.checkNameIndividualCompleted, Sub(sender, e) done.SetResult(e)
        selveVio.checkNameIndividualAsync("maria")
        Assert.Equal("I-001", (Await done.Task).Result.Single().recKey)
    End Function
    
    <Fact>
    Public Async Function FaultsThrowFromBlockingCallsAndSetErrorInEventBasedOnes() As Task
        Dim selveVio As New SelveVioService.SelveVioService()
        ' An unknown account number makes the server send a soap:Client fault, which the blocking
        ' call throws as SoapException.
        Assert.Throws(Of SoapException)(Function() selveVio.GetAccountInfoByAccountNumber("0000"))
        Dim account As New TaskCompletionSource(Of GetAccountInfoByAccountNumberCompletedEventArgs)()
        AddHandler selveVio.GetAccountInfoByAccountNumberCompleted, Sub(sender, e) account.SetResult(e)
        selveVio.GetAccountInfoByAccountNumberAsync("0000")
        Dim accountArgs = Await account.Task
        Assert.IsType(Of SoapException)(accountArgs.Error)
        ' The fault arrives only in Error, and reading Result on those args throws instead of
        ' returning a value.
        Assert.ThrowsAny(Of Exception)(Function() accountArgs.Result)
        
        Dim t24 As New T24ConnectorService()
        Assert.Throws(Of SoapException)(Function() t24.sendAndReceive("T24.NONE", "<request/>"))
        Dim reply As New TaskCompletionSource(Of sendAndReceiveCompletedEventArgs)()
        AddHandler t24.sendAndReceiveCompleted, Sub(sender, e) reply.SetResult(e)
        t24.sendAndReceiveAsync("T24.NONE", "<request/>")
        Dim replyArgs = Await reply.Task
        Assert.IsType(Of SoapException)(replyArgs.Error)
        Assert.ThrowsAny(Of Exception)(Function() replyArgs.Result)
    End Function
    
    <Fact>
    Public Async Function CancelAsyncEndsThePendingCall() As Task
        ' Port 0 lets the system choose a free port. The listener accepts the connection but never
        ' answers, so the ping stays pending until it is cancelled.
        Dim silent As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        silent.Start()
        Dim t24 As New T24ConnectorService()
        t24.Url = "http://localhost:" & CType(silent.LocalEndpoint, Net.IPEndPoint).Port & "/"
        ' If cancelling failed, the call would end after this timeout with Error set and Cancelled
        ' False, so the test fails instead of hanging.
        t24.Timeout = 10000
        Dim done As New TaskCompletionSource(Of pingCompletedEventArgs)()
        AddHandler t24.pingCompleted, Sub(sender, e) done.SetResult(e)
        Dim userState As New Object()
        t24.pingAsync("T24.BRANCH", userState)
        ' Waiting for the accepted connection makes sure the request is in flight before
        ' CancelAsync runs.
        Using connection = Await silent.AcceptTcpClientAsync()
            t24.CancelAsync(userState)
            Dim args = Await done.Task
            Assert.True(args.Cancelled)
            ' The completion carries back the exact object that was passed to pingAsync, which is
            ' how CancelAsync found the call.
            Assert.Same(userState, args.UserState)
        End Using
        silent.Stop()
    End Function
    
    <Fact>
    Public Sub MovingTheUrlFromLocalhostDropsDefaultCredentialsUnlessTheCallerSetThem()
        Dim t24 As New T24ConnectorService()
        Dim selveVio As New SelveVioService.SelveVioService()
        ' Both proxies start with default credentials on, which means their settings URLs are
        ' localhost with a port of 1024 or above.
        Assert.True(t24.UseDefaultCredentials AndAlso selveVio.UseDefaultCredentials)
        t24.Url = "http://bank.example/T24ConnectorService"
        selveVio.Url = "http://bank.example/SelveVioService"
        ' Neither caller set the credentials, so moving to a remote host turns them off on both
        ' proxies.
        Assert.False(t24.UseDefaultCredentials OrElse selveVio.UseDefaultCredentials)
        
        ' Setting the property in the object initializer marks it as the caller's choice, so the
        ' later Url change leaves it on.
        t24 = New T24ConnectorService() With {.UseDefaultCredentials = True}
        selveVio = New SelveVioService.SelveVioService() With {.UseDefaultCredentials = True}
        t24.Url = "http://bank.example/T24ConnectorService"
        selveVio.Url = "http://bank.example/SelveVioService"
        Assert.True(t24.UseDefaultCredentials AndAlso selveVio.UseDefaultCredentials)
    End Sub
End Class
