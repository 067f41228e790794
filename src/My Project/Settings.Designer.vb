' Application settings of the library: the endpoint URLs of the two web services, read by the
' proxies' constructors. The defaults point at the stand-in server in stubs/.
Namespace My
    
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Public NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase
        
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)
        
        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost:8080/T24ConnectorService")>  _
        Public ReadOnly Property T24Connector_T24Connector_T24ConnectorService() As String
            Get
                Return CType(Me("T24Connector_T24Connector_T24ConnectorService"), String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost:8080/SelveVioService")>  _
        Public ReadOnly Property T24Connector_SelveVioService_SelveVioService() As String
            Get
                Return CType(Me("T24Connector_SelveVioService_SelveVioService"), String)
            End Get
        End Property
    End Class
End Namespace
