' Example: runs one command of the two web services given on the command line and prints the answer.
' ping CHANNEL | send CHANNEL FILE | channels | account NUMBER | rates SECURITY | corporate NAME | individual NAME
Module Program
    ''' <summary>
    ''' The exit code is 0 on success, 1 when the service returns a SOAP fault and 2 for an unknown
    ''' or missing command.
    ''' </summary>
    Function Main(args As String()) As Integer
        ' Both proxies take their URLs from the application settings, so no address is given on
        ' the command line.
        Dim t24 As New T24ConnectorService()
        Dim selveVio As New SelveVioService.SelveVioService()
        Try
            ' With no arguments the selector is an empty string, which falls through to Case Else
            ' and prints the usage text.
            Select Case If(args.Length > 0, args(0), "")
                Case "ping"
                    Console.WriteLine(t24.ping(args(1)))
                Case "send"
                    ' The file is read whole and its text is sent as the request XML on the named
                    ' channel.
                    Console.WriteLine(t24.sendAndReceive(args(1), IO.File.ReadAllText(args(2))))
                Case "channels"
                    Console.WriteLine(t24.getChannelList())
                Case "account"
                    Dim account As Account = selveVio.GetAccountInfoByAccountNumber(args(1))
                    Console.WriteLine("{0} {1} {2} {3}", account.accountNumber, account.accountName, account.currency, account.balance)
                Case "rates"
                    Dim rates As StockMarketRates = selveVio.GetStockMarketRates(args(1))
                    Console.WriteLine("{0} {1} {2} {3} ({4}%) {5}", rates.securityName, rates.price, rates.outstandingShares, rates.change, rates.changePercent, rates.asOfDate)
                Case "corporate", "individual"
                    ' Both name checks share one printing loop; only the proxy method differs,
                    ' chosen again by the first argument.
                    Dim records As NegativeDB() = If(args(0) = "corporate", selveVio.checkNameCorporate(args(1)), selveVio.checkNameIndividual(args(1)))
                    For Each record In records
                        Console.WriteLine("{0} {1}; {2}; {3} {4} {5}", record.recKey, record.name, record.address, record.sex, record.civilStatus, record.birthDate)
                    Next
                Case Else
                    Console.Error.WriteLine("Commands: ping CHANNEL, send CHANNEL FILE, channels, account NUMBER, rates SECURITY, corporate NAME, individual NAME")
                    Return 2
            End Select
        Catch ex As System.Web.Services.Protocols.SoapException
            Console.Error.WriteLine("error: " & ex.Message)
            Return 1
        End Try
        Return 0
    End Function
End Module
