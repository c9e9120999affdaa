Option Strict On
Option Explicit On

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("RenleTro.Brivevik.Core.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to AuthenticateStation reply: IsError={0} ErrMsg={1}.
        '''</summary>
        Friend ReadOnly Property AuthenticateStationReply() As String
            Get
                Return ResourceManager.GetString("AuthenticateStationReply", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Authenticating the station at endpoint {0}.
        '''</summary>
        Friend ReadOnly Property AuthenticationEndpoint() As String
            Get
                Return ResourceManager.GetString("AuthenticationEndpoint", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Authenticating the station at endpoint: .
        '''</summary>
        Friend ReadOnly Property AuthenticationEndpointDebug() As String
            Get
                Return ResourceManager.GetString("AuthenticationEndpointDebug", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to AuthenticateStation call failed: {0}.
        '''</summary>
        Friend ReadOnly Property AuthenticationFault() As String
            Get
                Return ResourceManager.GetString("AuthenticationFault", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Not connected to the Core service..
        '''</summary>
        Friend ReadOnly Property ConnectionError() As String
            Get
                Return ResourceManager.GetString("ConnectionError", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to CoreClientControl.
        '''</summary>
        Friend ReadOnly Property CoreClientName() As String
            Get
                Return ResourceManager.GetString("CoreClientName", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to CustomerSalesOrder_GetAll failed: {0}.
        '''</summary>
        Friend ReadOnly Property CustomerSalesOrder_GetAll_SysError() As String
            Get
                Return ResourceManager.GetString("CustomerSalesOrder_GetAll_SysError", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to CustomerSalesOrder_Insert failed: {0}.
        '''</summary>
        Friend ReadOnly Property CustomerSalesOrder_Insert_SysError() As String
            Get
                Return ResourceManager.GetString("CustomerSalesOrder_Insert_SysError", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to CustomerSalesOrder_Upsert failed: {0}.
        '''</summary>
        Friend ReadOnly Property CustomerSalesOrder_Upsert_SysError() As String
            Get
                Return ResourceManager.GetString("CustomerSalesOrder_Upsert_SysError", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to  - Details: .
        '''</summary>
        Friend ReadOnly Property ErrorDetailSeparator() As String
            Get
                Return ResourceManager.GetString("ErrorDetailSeparator", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to _.
        '''</summary>
        Friend ReadOnly Property FileNameReplacementChar() As String
            Get
                Return ResourceManager.GetString("FileNameReplacementChar", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to LogObservation call failed: {0}.
        '''</summary>
        Friend ReadOnly Property LogObservationFault() As String
            Get
                Return ResourceManager.GetString("LogObservationFault", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Observation queue is full, observation dropped. Queued: .
        '''</summary>
        Friend ReadOnly Property LogObservationFullError() As String
            Get
                Return ResourceManager.GetString("LogObservationFullError", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to LogObservation: not connected to the Core service..
        '''</summary>
        Friend ReadOnly Property LogObservationNotConnected() As String
            Get
                Return ResourceManager.GetString("LogObservationNotConnected", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Observation queued..
        '''</summary>
        Friend ReadOnly Property LogObservationNotification() As String
            Get
                Return ResourceManager.GetString("LogObservationNotification", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to LogObservation retry after re-authentication failed: {0}.
        '''</summary>
        Friend ReadOnly Property LogObservationRetryFault() As String
            Get
                Return ResourceManager.GetString("LogObservationRetryFault", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to ObsStore.
        '''</summary>
        Friend ReadOnly Property ObsStoreFolder() As String
            Get
                Return ResourceManager.GetString("ObsStoreFolder", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to PartMaster_GetAll failed: {0}.
        '''</summary>
        Friend ReadOnly Property PartMaster_GetAll_SysError() As String
            Get
                Return ResourceManager.GetString("PartMaster_GetAll_SysError", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to PartMaster_Upsert failed: {0}.
        '''</summary>
        Friend ReadOnly Property PartMaster_Upsert_SysError() As String
            Get
                Return ResourceManager.GetString("PartMaster_Upsert_SysError", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to SalesOrderDetl_GetAllBySalesOrderID failed: {0}.
        '''</summary>
        Friend ReadOnly Property SalesOrderDetl_GetAllBySalesOrderID_SysError() As String
            Get
                Return ResourceManager.GetString("SalesOrderDetl_GetAllBySalesOrderID_SysError", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to SalesOrderDetl_Insert failed: {0}.
        '''</summary>
        Friend ReadOnly Property SalesOrderDetl_Insert_SysError() As String
            Get
                Return ResourceManager.GetString("SalesOrderDetl_Insert_SysError", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to SalesOrderDetl_Upsert failed: {0}.
        '''</summary>
        Friend ReadOnly Property SalesOrderDetl_Upsert_SysError() As String
            Get
                Return ResourceManager.GetString("SalesOrderDetl_Upsert_SysError", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to SalesOrderMstr_GetBySalesOrderID failed: {0}.
        '''</summary>
        Friend ReadOnly Property SalesOrderMstr_GetBySalesOrderID_SysError() As String
            Get
                Return ResourceManager.GetString("SalesOrderMstr_GetBySalesOrderID_SysError", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to SalesOrderMstr_Insert failed: {0}.
        '''</summary>
        Friend ReadOnly Property SalesOrderMstr_Insert_SysError() As String
            Get
                Return ResourceManager.GetString("SalesOrderMstr_Insert_SysError", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to SalesOrderMstr_Upsert failed: {0}.
        '''</summary>
        Friend ReadOnly Property SalesOrderMstr_Upsert_SysError() As String
            Get
                Return ResourceManager.GetString("SalesOrderMstr_Upsert_SysError", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Station control: authentication reply received..
        '''</summary>
        Friend ReadOnly Property StationControlAuth() As String
            Get
                Return ResourceManager.GetString("StationControlAuth", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Station control: authentication failed with a database error..
        '''</summary>
        Friend ReadOnly Property StationControlAuthError_DbError() As String
            Get
                Return ResourceManager.GetString("StationControlAuthError_DbError", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Station control: authentication failed, invalid activation key..
        '''</summary>
        Friend ReadOnly Property StationControlAuthError_InvalidActKey() As String
            Get
                Return ResourceManager.GetString("StationControlAuthError_InvalidActKey", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Station control: authentication failed, not authorized..
        '''</summary>
        Friend ReadOnly Property StationControlAuthError_NotAuth() As String
            Get
                Return ResourceManager.GetString("StationControlAuthError_NotAuth", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Station control: authentication failed with a server fault..
        '''</summary>
        Friend ReadOnly Property StationControlAuthError_ServerFault() As String
            Get
                Return ResourceManager.GetString("StationControlAuthError_ServerFault", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Station control: no authentication reply..
        '''</summary>
        Friend ReadOnly Property StationControlAuthNil() As String
            Get
                Return ResourceManager.GetString("StationControlAuthNil", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Station control: connected and subscribed..
        '''</summary>
        Friend ReadOnly Property StationControlConnectSuccess() As String
            Get
                Return ResourceManager.GetString("StationControlConnectSuccess", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Station control: connection status changed..
        '''</summary>
        Friend ReadOnly Property StationControlConnectionChanged() As String
            Get
                Return ResourceManager.GetString("StationControlConnectionChanged", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Station control loop error: {0}.
        '''</summary>
        Friend ReadOnly Property StationControlDequeueException() As String
            Get
                Return ResourceManager.GetString("StationControlDequeueException", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Station control: error sending the station status..
        '''</summary>
        Friend ReadOnly Property StationControlErrorSendingStatus() As String
            Get
                Return ResourceManager.GetString("StationControlErrorSendingStatus", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Station control: authenticated, but unable to subscribe..
        '''</summary>
        Friend ReadOnly Property StationControlErrorSubscribe() As String
            Get
                Return ResourceManager.GetString("StationControlErrorSubscribe", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Station control initialization begins..
        '''</summary>
        Friend ReadOnly Property StationControlInitializationBegins() As String
            Get
                Return ResourceManager.GetString("StationControlInitializationBegins", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Station control initialization failed: {0}.
        '''</summary>
        Friend ReadOnly Property StationControlInitializationError() As String
            Get
                Return ResourceManager.GetString("StationControlInitializationError", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Station control initialization succeeded..
        '''</summary>
        Friend ReadOnly Property StationControlInitializationSuccess() As String
            Get
                Return ResourceManager.GetString("StationControlInitializationSuccess", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Station control: not connected..
        '''</summary>
        Friend ReadOnly Property StationControlNonConnected() As String
            Get
                Return ResourceManager.GetString("StationControlNonConnected", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Station control thread started..
        '''</summary>
        Friend ReadOnly Property StationControlStart() As String
            Get
                Return ResourceManager.GetString("StationControlStart", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Station control: trying to authenticate..
        '''</summary>
        Friend ReadOnly Property StationControlTryAuth() As String
            Get
                Return ResourceManager.GetString("StationControlTryAuth", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Station control: moving queued observations to the local store..
        '''</summary>
        Friend ReadOnly Property StationControlTryDequeue() As String
            Get
                Return ResourceManager.GetString("StationControlTryDequeue", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Unable to encode '{0}' as Base64: {1}.
        '''</summary>
        Friend ReadOnly Property StringToBase64Error() As String
            Get
                Return ResourceManager.GetString("StringToBase64Error", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Unspecified error..
        '''</summary>
        Friend ReadOnly Property UnspecifiedError() As String
            Get
                Return ResourceManager.GetString("UnspecifiedError", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Unspecified server fault..
        '''</summary>
        Friend ReadOnly Property UnspecifiedServerFault() As String
            Get
                Return ResourceManager.GetString("UnspecifiedServerFault", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
