' SOAP client proxy for three operations: ping tests a named channel, sendAndReceive passes
' request XML over a channel and returns the reply text, and getChannelList returns the channel
' list as one string. Each operation has a blocking form built on Invoke and an event-based form
' built on InvokeAsync. In the event-based form, a per-operation callback wraps
' InvokeCompletedEventArgs in typed args and raises the matching event. The Url and
' UseDefaultCredentials overrides share a flag, so default credentials that were switched on for a
' local endpoint are dropped again when the URL moves elsewhere, unless the caller chose them.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace T24Connector
    
    ''' <summary>
    ''' The binding name and namespace here, together with the RequestNamespace and
    ''' ResponseNamespace on each method, must agree with the service contract, or the server will
    ''' not recognize the request elements.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="T24ConnectorSoapBinding", [Namespace]:="http://t24.ws.alleto.com")>  _
    Public Class T24ConnectorService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion callbacks, one per operation, are created on the first async call and reused
        ''' afterwards.
        ''' </summary>
        Private pingOperationCompleted As System.Threading.SendOrPostCallback
        
        Private sendAndReceiveOperationCompleted As System.Threading.SendOrPostCallback
        
        Private getChannelListOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Becomes True once the caller sets UseDefaultCredentials, or when the constructor finds a
        ''' non-local URL. While it is False, the Url setter may switch default credentials back
        ''' off.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' The endpoint is read from application settings at construction; assigning Url later
            ' changes it for this instance only.
            Me.Url = Global.T24Connector.My.MySettings.Default.T24Connector_T24Connector_T24ConnectorService
            ' For localhost on port 1024 or above (see IsLocalFileSystemWebService), default
            ' credentials are switched on but marked as not explicit, so the Url setter can undo
            ' them. Any other URL counts as an explicit choice and keeps the base setting.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' The check reads the old MyBase.Url, so it must run before the assignment below.
                ' Example: settings point at localhost port 8080 and nobody set credentials;
                ' setting Url to a remote host turns UseDefaultCredentials from True to False.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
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
                ' Marking the choice as explicit stops later Url changes from overriding it.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event pingCompleted As pingCompletedEventHandler
        
        '''<remarks/>
        Public Event sendAndReceiveCompleted As sendAndReceiveCompletedEventHandler
        
        '''<remarks/>
        Public Event getChannelListCompleted As getChannelListCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://t24.ws.alleto.com", ResponseNamespace:="http://t24.ws.alleto.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ping(ByVal t24ChannelName As String) As <System.Xml.Serialization.XmlElementAttribute("pingReturn")> Boolean
            ' Invoke serializes the channel name inside the wrapped request element and blocks
            ' until the reply arrives. A SOAP fault surfaces as a SoapException, and element 0 of
            ' the results is the pingReturn value.
            Dim results() As Object = Me.Invoke("ping", New Object() {t24ChannelName})
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub pingAsync(ByVal t24ChannelName As String)
            ' Supplies no user state; use the other overload to tell concurrent calls apart in the
            ' handler or to cancel one of them.
            Me.pingAsync(t24ChannelName, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub pingAsync(ByVal t24ChannelName As String, ByVal userState As Object)
            If (Me.pingOperationCompleted Is Nothing) Then
                Me.pingOperationCompleted = AddressOf Me.OnpingOperationCompleted
            End If
            ' Starts the call and returns at once. The callback later receives
            ' InvokeCompletedEventArgs, on the synchronization context that was current when the
            ' call started.
            Me.InvokeAsync("ping", New Object() {t24ChannelName}, Me.pingOperationCompleted, userState)
        End Sub
        
        Private Sub OnpingOperationCompleted(ByVal arg As Object)
            ' pingCompletedEvent is the hidden backing field that VB creates for the pingCompleted
            ' event. With no subscribers, the result, including any error, is dropped silently.
            If (Not (Me.pingCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The results array, error, cancelled flag and user state are passed through
                ' unchanged, so reading Result on the new args rethrows any error.
                RaiseEvent pingCompleted(Me, New pingCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://t24.ws.alleto.com", ResponseNamespace:="http://t24.ws.alleto.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function sendAndReceive(ByVal t24ChannelName As String, ByVal t24RequestXml As String) As <System.Xml.Serialization.XmlElementAttribute("sendAndReceiveReturn")> String
            ' Arguments go in the order channel name, then request XML, matching the service
            ' parameters. The reply comes back as a plain string and is not parsed here.
            Dim results() As Object = Me.Invoke("sendAndReceive", New Object() {t24ChannelName, t24RequestXml})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub sendAndReceiveAsync(ByVal t24ChannelName As String, ByVal t24RequestXml As String)
            Me.sendAndReceiveAsync(t24ChannelName, t24RequestXml, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub sendAndReceiveAsync(ByVal t24ChannelName As String, ByVal t24RequestXml As String, ByVal userState As Object)
            If (Me.sendAndReceiveOperationCompleted Is Nothing) Then
                Me.sendAndReceiveOperationCompleted = AddressOf Me.OnsendAndReceiveOperationCompleted
            End If
            Me.InvokeAsync("sendAndReceive", New Object() {t24ChannelName, t24RequestXml}, Me.sendAndReceiveOperationCompleted, userState)
        End Sub
        
        Private Sub OnsendAndReceiveOperationCompleted(ByVal arg As Object)
            If (Not (Me.sendAndReceiveCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent sendAndReceiveCompleted(Me, New sendAndReceiveCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://t24.ws.alleto.com", ResponseNamespace:="http://t24.ws.alleto.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getChannelList() As <System.Xml.Serialization.XmlElementAttribute("getChannelListReturn")> String
            ' New Object(-1) {} is an empty argument array, because getChannelList takes no
            ' parameters. The list arrives as a single string, and splitting it is left to the
            ' caller.
            Dim results() As Object = Me.Invoke("getChannelList", New Object(-1) {})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub getChannelListAsync()
            Me.getChannelListAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub getChannelListAsync(ByVal userState As Object)
            If (Me.getChannelListOperationCompleted Is Nothing) Then
                Me.getChannelListOperationCompleted = AddressOf Me.OngetChannelListOperationCompleted
            End If
            Me.InvokeAsync("getChannelList", New Object(-1) {}, Me.getChannelListOperationCompleted, userState)
        End Sub
        
        Private Sub OngetChannelListOperationCompleted(ByVal arg As Object)
            If (Not (Me.getChannelListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent getChannelListCompleted(Me, New getChannelListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Cancels the pending call started with this user state; its handler then sees
            ' Cancelled as True, and Result throws.
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' A Nothing or empty URL counts as non-local, so the constructor and the Url setter
            ' make no credential change for it.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' New Uri throws UriFormatException for a relative or malformed string, so a bad URL
            ' fails here, during construction or assignment, before any request is made.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Both tests must pass. Localhost on port 8080 gives True; localhost with no port,
            ' which means port 80 for HTTP, gives False; any other host, including a numeric
            ' loopback address, gives False. The host match ignores case.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub pingCompletedEventHandler(ByVal sender As Object, ByVal e As pingCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class pingCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' Rethrows a stored error or cancellation before the cast, so a failed ping cannot
                ' be mistaken for False.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub sendAndReceiveCompletedEventHandler(ByVal sender As Object, ByVal e As sendAndReceiveCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class sendAndReceiveCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' The reply text from sendAndReceive, returned only after the same error check.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub getChannelListCompletedEventHandler(ByVal sender As Object, ByVal e As getChannelListCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class getChannelListCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' The channel list string, returned only when the call completed without error or
                ' cancellation.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
End Namespace
