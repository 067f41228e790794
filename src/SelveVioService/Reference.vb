' Defines the XML-serializable records returned by name checks (NegativeDB) and stock rate queries
' (StockMarketRates), plus the delegate and event-argument types that report asynchronous results
' for the account lookup, stock rates, and corporate and individual name checks. Each event-args
' class holds the raw object array from a completed SOAP call. Its Result property first rethrows
' any stored error or cancellation and only then casts element 0 to the expected type. Handlers
' must therefore check Error and Cancelled, or be ready for an exception, before reading Result.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace SelveVioService
    
    ''' <summary>
    ''' One record in a name-check result. XmlSerializer maps each public property to a child
    ''' element of the same name in the namespace given here, so renaming a property changes the XML
    ''' it reads and writes.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.33440"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://tempuri.org/")>  _
    Public Class NegativeDB
        
        ''' <summary>
        ''' Every field is plain text, and this class does no format or length checks, so whatever
        ''' the response held is passed on unchanged.
        ''' </summary>
        Private recKeyField As String
        
        Private nameField As String
        
        Private addressField As String
        
        Private sexField As String
        
        Private civilStatusField As String
        
        ''' <summary>
        ''' The birth date is a String, not a Date, so it is never parsed or validated here; callers
        ''' that compare dates must parse it themselves.
        ''' </summary>
        Private birthDateField As String
        
        '''<remarks/>
        Public Property recKey() As String
            Get
                Return Me.recKeyField
            End Get
            Set
                ' Setters store the value as given, including Nothing. XmlSerializer leaves a
                ' Nothing string out of the XML, and a missing element deserializes back to
                ' Nothing.
                Me.recKeyField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property address() As String
            Get
                Return Me.addressField
            End Get
            Set
                Me.addressField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property sex() As String
            Get
                Return Me.sexField
            End Get
            Set
                Me.sexField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property civilStatus() As String
            Get
                Return Me.civilStatusField
            End Get
            Set
                Me.civilStatusField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property birthDate() As String
            Get
                Return Me.birthDateField
            End Get
            Set
                Me.birthDateField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.33440"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://tempuri.org/")>  _
    Public Class StockMarketRates
        
        ''' <summary>
        ''' Like the other text fields, this is Nothing when the response omits the element.
        ''' </summary>
        Private securityNameField As String
        
        ''' <summary>
        ''' The Double and Long fields default to 0, so a response that omits price or
        ''' outstandingShares yields 0, which cannot be told apart from a real zero.
        ''' </summary>
        Private priceField As Double
        
        Private outstandingSharesField As Long
        
        ''' <summary>
        ''' Change and percent change are carried as text, so no arithmetic can be done on them
        ''' without parsing first, and a malformed value passes through untouched.
        ''' </summary>
        Private changeField As String
        
        Private changePercentField As String
        
        ''' <summary>
        ''' As with birthDate, the rate date is text and is not checked.
        ''' </summary>
        Private asOfDateField As String
        
        '''<remarks/>
        Public Property securityName() As String
            Get
                Return Me.securityNameField
            End Get
            Set
                Me.securityNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property price() As Double
            Get
                Return Me.priceField
            End Get
            Set
                Me.priceField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property outstandingShares() As Long
            Get
                Return Me.outstandingSharesField
            End Get
            Set
                Me.outstandingSharesField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property change() As String
            Get
                Return Me.changeField
            End Get
            Set
                Me.changeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property changePercent() As String
            Get
                Return Me.changePercentField
            End Get
            Set
                Me.changePercentField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property asOfDate() As String
            Get
                Return Me.asOfDateField
            End Get
            Set
                Me.asOfDateField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440")>  _
    Public Delegate Sub GetAccountInfoByAccountNumberCompletedEventHandler(ByVal sender As Object, ByVal e As GetAccountInfoByAccountNumberCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetAccountInfoByAccountNumberCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw return values of the completed call as handed to the constructor; Result reads only
        ''' element 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend constructor, so only code in this assembly creates these args. It passes the
        ''' error, the cancelled flag and the user token to the base class so that Error, Cancelled
        ''' and UserState work as usual.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Account
            Get
                ' Throws a TargetInvocationException wrapping Error if the call failed, or an
                ' InvalidOperationException if it was cancelled, so Result never hands back a
                ' default value after a failure.
                Me.RaiseExceptionIfNecessary
                ' On success the single return value sits at index 0; CType throws
                ' InvalidCastException if it holds some other type.
                Return CType(Me.results(0),Account)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440")>  _
    Public Delegate Sub GetStockMarketRatesCompletedEventHandler(ByVal sender As Object, ByVal e As GetStockMarketRatesCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetStockMarketRatesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As StockMarketRates
            Get
                Me.RaiseExceptionIfNecessary
                ' Same guard-then-cast sequence as the account result, typed for a stock rate
                ' record.
                Return CType(Me.results(0),StockMarketRates)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440")>  _
    Public Delegate Sub checkNameCorporateCompletedEventHandler(ByVal sender As Object, ByVal e As checkNameCorporateCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class checkNameCorporateCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As NegativeDB()
            Get
                Me.RaiseExceptionIfNecessary
                ' The whole match list is one return value, so index 0 holds the NegativeDB array
                ' itself rather than its first match.
                Return CType(Me.results(0),NegativeDB())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440")>  _
    Public Delegate Sub checkNameIndividualCompletedEventHandler(ByVal sender As Object, ByVal e As checkNameIndividualCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class checkNameIndividualCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As NegativeDB()
            Get
                Me.RaiseExceptionIfNecessary
                ' Identical to the corporate check args except for the event type. Handlers for
                ' the two checks are therefore not interchangeable, even though Result has the
                ' same type.
                Return CType(Me.results(0),NegativeDB())
            End Get
        End Property
    End Class
End Namespace
