' SOAP client proxy for the SelveVio service: account lookup by account number, stock market rates
' of a security, and the corporate and individual name checks against the negative database. Each
' operation has a blocking form built on Invoke and an event-based form built on InvokeAsync that
' raises its Completed event with the event-args classes in Reference.vb. Url and
' UseDefaultCredentials follow the same rule as in T24ConnectorService.
Namespace SelveVioService
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="SelveVioServiceSoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class SelveVioService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' The callback is created on the first GetAccountInfoByAccountNumberAsync call and reused
        ''' after that, so every asynchronous call of this operation on this instance completes
        ''' through the same delegate.
        ''' </summary>
        Private GetAccountInfoByAccountNumberOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetStockMarketRatesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private checkNameCorporateOperationCompleted As System.Threading.SendOrPostCallback
        
        Private checkNameIndividualOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This is True once the caller has assigned UseDefaultCredentials through this class, or
        ''' when the constructor's URL was not local. While it is False, the Url setter may switch
        ''' default credentials off.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' At this point MyBase.Url is not yet local, so the shadowed setter only assigns the
            ' URL and leaves the credentials alone.
            Me.Url = Global.T24Connector.My.MySettings.Default.T24Connector_SelveVioService_SelveVioService
            ' A local URL turns default credentials on without marking them as the caller's
            ' choice. A later move to a remote URL can then turn them off again.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a non-local URL the credentials keep the base class default, and marking
                ' them explicit means no later Url change will ever touch them.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows hides rather than overrides, so the credentials rule below applies only when Url
        ''' is set through a reference typed as this class; setting it through a base-class
        ''' reference skips it.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' This writes the base property directly, so the flag stays False, unlike
                    ' assigning through this class's property.
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Any assignment counts, even of the current value, and nothing sets the flag back
                ' to False for this instance.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event GetAccountInfoByAccountNumberCompleted As GetAccountInfoByAccountNumberCompletedEventHandler
        
        '''<remarks/>
        Public Event GetStockMarketRatesCompleted As GetStockMarketRatesCompletedEventHandler
        
        '''<remarks/>
        Public Event checkNameCorporateCompleted As checkNameCorporateCompletedEventHandler
        
        '''<remarks/>
        Public Event checkNameIndividualCompleted As checkNameIndividualCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAccountInfoByAccountNumber", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAccountInfoByAccountNumber(ByVal accountNumber As String) As Account
            ' Invoke finds the SOAP method by this name among this class's methods, so the string
            ' must match the method name, and the array must list arguments in parameter order. A
            ' fault returned by the service is thrown as SoapException.
            Dim results() As Object = Me.Invoke("GetAccountInfoByAccountNumber", New Object() {accountNumber})
            ' The response has no out parameters, so the return value is the first and only entry.
            Return CType(results(0),Account)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetAccountInfoByAccountNumberAsync(ByVal accountNumber As String)
            ' The call starts with Nothing as its user state, so its completion carries no state
            ' to tell it apart from other pending calls.
            Me.GetAccountInfoByAccountNumberAsync(accountNumber, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetAccountInfoByAccountNumberAsync(ByVal accountNumber As String, ByVal userState As Object)
            If (Me.GetAccountInfoByAccountNumberOperationCompleted Is Nothing) Then
                Me.GetAccountInfoByAccountNumberOperationCompleted = AddressOf Me.OnGetAccountInfoByAccountNumberOperationCompleted
            End If
            ' InvokeAsync returns at once; when the call ends, the cached callback receives the
            ' outcome as an InvokeCompletedEventArgs.
            Me.InvokeAsync("GetAccountInfoByAccountNumber", New Object() {accountNumber}, Me.GetAccountInfoByAccountNumberOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetAccountInfoByAccountNumberOperationCompleted(ByVal arg As Object)
            ' GetAccountInfoByAccountNumberCompletedEvent is the backing field that VB generates
            ' for the event; it is Nothing when no handler is attached, and then the outcome is
            ' discarded.
            If (Not (Me.GetAccountInfoByAccountNumberCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The raw results array, error, cancelled flag and user state are passed unchanged
                ' to the typed event args, so a failed call reaches handlers only through Error.
                RaiseEvent GetAccountInfoByAccountNumberCompleted(Me, New GetAccountInfoByAccountNumberCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetStockMarketRates", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetStockMarketRates(ByVal securityName As String) As StockMarketRates
            Dim results() As Object = Me.Invoke("GetStockMarketRates", New Object() {securityName})
            ' Same pattern as GetAccountInfoByAccountNumber, with the security name as the only
            ' argument.
            Return CType(results(0),StockMarketRates)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetStockMarketRatesAsync(ByVal securityName As String)
            Me.GetStockMarketRatesAsync(securityName, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetStockMarketRatesAsync(ByVal securityName As String, ByVal userState As Object)
            If (Me.GetStockMarketRatesOperationCompleted Is Nothing) Then
                Me.GetStockMarketRatesOperationCompleted = AddressOf Me.OnGetStockMarketRatesOperationCompleted
            End If
            Me.InvokeAsync("GetStockMarketRates", New Object() {securityName}, Me.GetStockMarketRatesOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetStockMarketRatesOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetStockMarketRatesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetStockMarketRatesCompleted(Me, New GetStockMarketRatesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/checkNameCorporate", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function checkNameCorporate(ByVal name As String) As NegativeDB()
            Dim results() As Object = Me.Invoke("checkNameCorporate", New Object() {name})
            ' The name checks return the records as an array, one NegativeDB for each matching
            ' record.
            Return CType(results(0),NegativeDB())
        End Function
        
        '''<remarks/>
        Public Overloads Sub checkNameCorporateAsync(ByVal name As String)
            Me.checkNameCorporateAsync(name, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub checkNameCorporateAsync(ByVal name As String, ByVal userState As Object)
            If (Me.checkNameCorporateOperationCompleted Is Nothing) Then
                Me.checkNameCorporateOperationCompleted = AddressOf Me.OncheckNameCorporateOperationCompleted
            End If
            Me.InvokeAsync("checkNameCorporate", New Object() {name}, Me.checkNameCorporateOperationCompleted, userState)
        End Sub
        
        Private Sub OncheckNameCorporateOperationCompleted(ByVal arg As Object)
            If (Not (Me.checkNameCorporateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent checkNameCorporateCompleted(Me, New checkNameCorporateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/checkNameIndividual", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function checkNameIndividual(ByVal name As String) As NegativeDB()
            Dim results() As Object = Me.Invoke("checkNameIndividual", New Object() {name})
            ' Same pattern as checkNameCorporate, but it calls the individual-name operation.
            Return CType(results(0),NegativeDB())
        End Function
        
        '''<remarks/>
        Public Overloads Sub checkNameIndividualAsync(ByVal name As String)
            Me.checkNameIndividualAsync(name, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub checkNameIndividualAsync(ByVal name As String, ByVal userState As Object)
            If (Me.checkNameIndividualOperationCompleted Is Nothing) Then
                Me.checkNameIndividualOperationCompleted = AddressOf Me.OncheckNameIndividualOperationCompleted
            End If
            Me.InvokeAsync("checkNameIndividual", New Object() {name}, Me.checkNameIndividualOperationCompleted, userState)
        End Sub
        
        Private Sub OncheckNameIndividualOperationCompleted(ByVal arg As Object)
            If (Not (Me.checkNameIndividualCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent checkNameIndividualCompleted(Me, New checkNameIndividualCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' It cancels the pending call that was started with this same userState object. That
            ' call still completes through its event, with Cancelled set to True.
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' A missing or empty URL never counts as local, which is what lets the constructor's
            ' first Url assignment pass through.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A non-empty string that is not an absolute URI makes the Uri constructor throw, so
            ' the exception escapes from the Url setter or from the constructor.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.33440"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://tempuri.org/")>  _
    Public Class Account
        
        ''' <summary>
        ''' XmlSerializer fills these fields from the response elements whose names match the
        ''' properties.
        ''' </summary>
        Private accountNumberField As String
        
        Private accountNameField As String
        
        Private currencyField As String
        
        ''' <summary>
        ''' If the balance element is absent from the response, this keeps its default of 0.
        ''' </summary>
        Private balanceField As Double
        
        '''<remarks/>
        Public Property accountNumber() As String
            Get
                Return Me.accountNumberField
            End Get
            Set
                Me.accountNumberField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property accountName() As String
            Get
                Return Me.accountNameField
            End Get
            Set
                Me.accountNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property currency() As String
            Get
                Return Me.currencyField
            End Get
            Set
                Me.currencyField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property balance() As Double
            Get
                Return Me.balanceField
            End Get
            Set
                Me.balanceField = value
            End Set
        End Property
    End Class
End Namespace
