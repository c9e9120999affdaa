' Keeps a station signed in to a remote service through a WCF duplex client and forwards its tag
' observations, part data and sales-order data to it. The worker loop in ThreadMain rebuilds the
' CoreClient whenever m_AutomaticReconnectEvent is set, signs in after a backoff chosen from the
' service's error code, subscribes to alerts and reports station status. Observations go from
' LogObservation into a bounded in-memory queue, move to a disk store while offline, and once
' connected are sent from the store first and then from the queue. The public data methods run on
' the caller's thread, lock the client, and retry once after signing in again when the answer is
' NotAuthorized. A failed call drops the client through SafelyCleanClientObject, and the next
' worker pass builds a new one.
Imports System.IO
Imports System.ServiceModel
Imports System.Threading
Imports System.Xml.Serialization
Imports RenleTro
Imports RenleTro.Logger
Imports RenleTro.RFID.EPCglobal.ALE
Imports RenleTro.Threading
Imports RenleTro.Utility

Partial Public Class CoreClientControl
    Inherits ThreadManager
    ''' <summary>
    ''' Capacity of m_ObsQueue. LogObservation refuses new observations once the queue holds this
    ''' many.
    ''' </summary>
    Private Const BLOCKING_QUEUE_SIZE As Integer = 1000
    ''' <summary>
    ''' WaitAny timeout in milliseconds (15 seconds) once the worker has been connected. An idle
    ''' timeout while connected re-sends station status.
    ''' </summary>
    Private Const NON_AUTH_FLUSH_TIME As Integer = 15000
    ''' <summary>
    ''' 5000 ms. This is the first WaitAny timeout and the sign-in backoff after a DatabaseError or
    ''' ServerFault answer.
    ''' </summary>
    Private Const MIN_FAULT_BACKOFF_TIME As Integer = 5000
    ''' <summary>
    ''' Sign-in backoff after a NotAuthorized answer: 60 × 1000 = 60000 ms, one minute.
    ''' </summary>
    Private Const NON_AUTHORIZED_BACKOFF_TIME As Integer = 60 * 1000
    ''' <summary>
    ''' Sign-in backoff after an InvalidActivationKey answer: 60 × 24 × 1000 = 1,440,000 ms, which
    ''' is 24 minutes.
    ''' </summary>
    Private Const INVALID_ACTCODE_BACKOFF_TIME As Integer = 60 * 24 * 1000

#Region "Member Variables"
    ''' <summary>
    ''' Milliseconds the backoff stopwatch must exceed before the worker tries to sign in again.
    ''' ThreadMain starts it at 1, and each failed sign-in resets it from the answer's error code.
    ''' </summary>
    Private m_BackOffTime As Integer
    Private m_EndPointName As String
    Private m_RemoteUri As String


    ''' <summary>
    ''' The live service client. Only the worker's reconnect branch assigns a new one.
    ''' SafelyCleanClientObject sets it to Nothing, and every caller locks on this object.
    ''' </summary>
    Private m_Cli As CoreClient
    ''' <summary>
    ''' Callback context for the duplex channel. A new one with a new CoreCallbackHandler is built
    ''' for every new CoreClient.
    ''' </summary>
    Private m_ClientContext As InstanceContext
    Private m_SerialNumber As String
    ''' <summary>
    ''' Starts as an Uninitialized error reply, so IsAuthenticated and IsConnected stay False until
    ''' the service sends a successful reply.
    ''' </summary>
    Private m_StationAuthRsp As CoreAuthResponse
    ''' <summary>
    ''' Guards m_StationAuthRsp, which is replaced on every sign-in and so cannot be its own lock.
    ''' </summary>
    Private ReadOnly m_AuthLock As New Object
    ''' <summary>
    ''' Token passed to every service call. It is copied from each sign-in reply and set to Nothing
    ''' by SafelyCleanClientObject.
    ''' </summary>
    Private m_StationAuthToken As String
    Private m_ActivationCode As String
    ''' <summary>
    ''' Set by SetLastError from the sign-in, write and observation calls. The read calls and
    ''' PartMaster_Delete leave it unchanged.
    ''' </summary>
    Private m_LastErrorCode As ErrorCode
    Private m_LastErrorMsg As String
    ''' <summary>
    ''' Set when the worker starts. UpTime measures from this value.
    ''' </summary>
    Private m_UpTime As DateTime
    Private m_LastAliveStatus As DateTime
    ''' <summary>
    ''' One shared object. SetStationStatus changes it on the caller's thread, and the worker sends
    ''' the same instance in SendStationStatus.
    ''' </summary>
    Private m_StationStatus As StationStatus
    ''' <summary>
    ''' Asks the worker to drop and rebuild the client. The constructor, Restart, failed sign-ins
    ''' and failed status sends set it, and only the reconnect branch resets it.
    ''' </summary>
    Private m_AutomaticReconnectEvent As ManualResetEvent
    Private m_LogoffEvent As ManualResetEvent
    ''' <summary>
    ''' Means that station status must be sent. SetStationStatus and a successful sign-in set it,
    ''' and the connected branch resets it before it sends the status.
    ''' </summary>
    Private m_SubscribeEvent As ManualResetEvent
    Private m_ObsStore As TagObservationStore
    ''' <summary>
    ''' Bounded buffer between LogObservation callers and the worker. While offline, the worker
    ''' moves its contents into m_ObsStore.
    ''' </summary>
    Private m_ObsQueue As BlockingQueue(Of Observation)
    Private m_LocalObsStorePath As String

#End Region

#Region "Events"
    Public Delegate Sub AuthenticationChangedDelegate(sender As Object, AuthRsp As CoreAuthResponse)
    Public Delegate Sub ConnectionStatusChangedDelegate(sender As Object, IsConnected As Boolean)

    ''' <summary>
    ''' Raised on the worker thread, so handlers run there. It is raised with False on every client
    ''' rebuild and on every loss of a working connection, and with True after sign-in and
    ''' subscription succeed.
    ''' </summary>
    Public Event ConnectionStatusChanged As ConnectionStatusChangedDelegate
    ''' <summary>
    ''' Raised inside AuthenticateStation when the error code changes, which can happen on a
    ''' caller's thread during a data call. The worker also raises it after each of its own sign-in
    ''' attempts.
    ''' </summary>
    Public Event AuthenticationChanged As AuthenticationChangedDelegate
#End Region

#Region "Constructor"
    ''' <summary>
    ''' The worker is not started here; Start runs it. Its first pass builds the CoreClient on the
    ''' named endpoint through the reconnect branch, and the station counts as not authenticated
    ''' until the service answers.
    ''' </summary>
    Public Sub New(ByVal EndPointName As String, ByVal SerialNumber As String)
        m_AutomaticReconnectEvent = New ManualResetEvent(False)
        m_LogoffEvent = New ManualResetEvent(False)
        m_SubscribeEvent = New ManualResetEvent(False)
        m_StationStatus = New StationStatus(TimeSpan.Zero, False, False)
        m_StationAuthRsp = New CoreAuthResponse(ErrorCode.Uninitialized, My.Resources.ConnectionError)
        Init(EndPointName, SerialNumber)
        m_AutomaticReconnectEvent.Set()
    End Sub
#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Encodes the UTF-8 bytes of the string as Base64. For example, "AB" gives bytes 0x41 0x42 and
    ''' returns "QUI=". If encoding throws, for example on Nothing, it logs the error and returns
    ''' Nothing, and that value is then sent as the serial number.
    ''' </summary>
    Private Function StringToBase64(ByVal aString As String) As String
        Dim retValue As String = Nothing

        Try
            retValue = Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(aString))
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Error, My.Resources.StringToBase64Error, aString, ex.Message)
        End Try

        Return retValue
    End Function

    ''' <summary>
    ''' Builds CommonApplicationData\company\product, with characters that are illegal in file names
    ''' replaced, from the assembly info. The Static local caches the result after the first
    ''' non-empty computation, so later calls return the same string without recomputing it.
    ''' </summary>
    Public Shared Function GetCommonAppDataPath() As String
        Static strData As String = Nothing

        If String.IsNullOrEmpty(strData) Then
            strData = Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData)

            strData = IO.Path.Combine(strData, Misc.RemoveIllegalCharsInFileName(My.Application.Info.CompanyName, My.Resources.FileNameReplacementChar))
            strData = IO.Path.Combine(strData, Misc.RemoveIllegalCharsInFileName(My.Application.Info.ProductName, My.Resources.FileNameReplacementChar))
        End If
        Return strData
    End Function

    ''' <summary>
    ''' Does nothing under IsTesting, and every field it would set stays Nothing. An exception part
    ''' way through is only logged, so the fields assigned before the failing step keep their values
    ''' and the rest stay Nothing.
    ''' </summary>
    Private Sub Init(ByVal EndPointName As String, ByVal SerialNumber As String)
        If IsTesting() Then Return

        Try
            AppLogger.LogMsg(LogLevel.ExtremeDebug, My.Resources.StationControlInitializationBegins)

            ' The service receives the serial number only in this Base64 form, as the argument to
            ' AuthenticateStation.
            m_SerialNumber = StringToBase64(SerialNumber)
            m_EndPointName = EndPointName
            ' This context is replaced on the worker's first reconnect pass, before any client
            ' uses it.
            m_ClientContext = New InstanceContext(New CoreCallbackHandler)
            m_ObsQueue = New BlockingQueue(Of Observation)(BLOCKING_QUEUE_SIZE)
            ' GetFullPath resolves the combined path to an absolute one. The folder is created if
            ' missing, so TagObservationStore gets an existing directory.
            m_LocalObsStorePath = IO.Path.GetFullPath(IO.Path.Combine(GetCommonAppDataPath, My.Resources.ObsStoreFolder))
            If (Not Directory.Exists(m_LocalObsStorePath)) Then Directory.CreateDirectory(m_LocalObsStorePath)
            m_ObsStore = New TagObservationStore(m_LocalObsStorePath)

            AppLogger.LogMsg(LogLevel.ExtremeDebug, My.Resources.StationControlInitializationSuccess)

        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Error, My.Resources.StationControlInitializationError, ex.Message + My.Resources.ErrorDetailSeparator + ex.ToString)
        End Try
    End Sub
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Changes only fields and sets the reconnect event. The running worker reads m_EndPointName
    ''' when it rebuilds the client on its next pass, and the new serial number is used at the
    ''' following sign-in.
    ''' </summary>
    Public Sub Restart(ByVal EndPointName As String, ByVal RemoteUri As String, ByVal SerialNumber As String)
        m_EndPointName = EndPointName
        m_RemoteUri = RemoteUri
        m_SerialNumber = StringToBase64(SerialNumber)
        m_AutomaticReconnectEvent.Set()
    End Sub

    ''' <summary>
    ''' True only when a client exists, its channel is Opened and the last sign-in reply was not an
    ''' error. A client that is open but not signed in counts as disconnected.
    ''' </summary>
    Public ReadOnly Property IsConnected() As Boolean
        Get
            Return (m_Cli IsNot Nothing AndAlso m_Cli.State = CommunicationState.Opened AndAlso IsAuthenticated())
        End Get
    End Property

    ''' <summary>
    ''' Before ThreadMain runs, m_UpTime holds the DateTime default, so the span is measured from
    ''' year 1.
    ''' </summary>
    Public ReadOnly Property UpTime As TimeSpan
        Get
            Return DateTime.Now - m_UpTime
        End Get
    End Property

    Public ReadOnly Property LastErrorCode() As ErrorCode
        Get
            Return m_LastErrorCode
        End Get
    End Property

    Public ReadOnly Property LastErrorMessage() As String
        Get
            Return m_LastErrorMsg
        End Get
    End Property

    Public Overrides ReadOnly Property Name As String
        Get
            Return My.Resources.CoreClientName
        End Get
    End Property

    ''' <summary>
    ''' Returns the service version, ConnectionError text when not connected, or UnspecifiedError
    ''' after any exception. In the last case the client is dropped, and the worker rebuilds it.
    ''' </summary>
    Public Function GetVersion() As String
        Dim retStr = String.Empty
        Try
            If IsConnected() Then
                SyncLock m_Cli
                    retStr = m_Cli.GetVersion
                End SyncLock
            Else
                retStr = My.Resources.ConnectionError
            End If
        Catch ex As Exception
            retStr = My.Resources.UnspecifiedError
            SafelyCleanClientObject() ' if fault occurred, then manager dead, reset it.
        End Try
        Return retStr
    End Function


    ''' <summary>
    ''' Never contacts the service. It only queues a clone, so later changes to the caller's object
    ''' do not reach the worker. It returns False without queueing when 1000 items are waiting.
    ''' </summary>
    Public Function LogObservation(ByVal Obs As Observation) As Boolean
        If (m_ObsQueue.IsFull = False) Then
            AppLogger.LogMsg(LogLevel.ExtremeDebug, My.Resources.LogObservationNotification)
            m_ObsQueue.Enqueue(Obs.Clone)
            Return True
        Else
            AppLogger.LogMsgUncond(LogLevel.ExtremeDebug, My.Resources.LogObservationFullError + m_ObsQueue.Count.ToString)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Every data method below follows this pattern. If connected, it calls the service under the
    ''' m_Cli lock. If the answer is NotAuthorized, it signs in once and resends. If not connected,
    ''' it builds a NotAuthorized/ConnectionError reply without any call. An exception drops the
    ''' client. The Boolean result is Not Reply.IsError.
    ''' </summary>
    Public Function PartMaster_Upsert(ByVal _Part As Part, ByRef Reply As CoreResponse) As Boolean
        Reply = Nothing
        Try
            If (IsConnected()) Then
                SyncLock m_Cli
                    Reply = m_Cli.PartMaster_Upsert(m_StationAuthToken, _Part)
                    ' Only NotAuthorized gets a retry, and only one. AuthenticateStation runs
                    ' while this method still holds the m_Cli lock, so no other call that locks
                    ' m_Cli can run between the sign-in and the resend.
                    If (Reply.ErrCode = ErrorCode.NotAuthorized) Then
                        If (AuthenticateStation()) Then Reply = m_Cli.PartMaster_Upsert(m_StationAuthToken, _Part)
                    End If
                End SyncLock
            Else
                ' No request is sent in this case. The caller still gets a reply object and False,
                ' and LastErrorCode becomes NotAuthorized.
                Reply = New CoreResponse(ErrorCode.NotAuthorized, My.Resources.ConnectionError)
            End If

        Catch ex As Exception
            SafelyCleanClientObject() ' if fault occurred, then manager dead, reset it.
            AppLogger.LogMsg(LogLevel.Error, My.Resources.PartMaster_Upsert_SysError, ex.Message + My.Resources.ErrorDetailSeparator + ex.ToString)
        End Try
        ' After an exception before any answer, Reply is Nothing and becomes ServerFault. If the
        ' resend throws, Reply keeps the first NotAuthorized answer.
        If (Reply Is Nothing) Then Reply = New CoreResponse(ErrorCode.ServerFault, My.Resources.UnspecifiedServerFault)
        ' Write calls record their outcome here, so LastErrorCode and LastErrorMessage reflect the
        ' most recent call of this kind.
        SetLastError(Reply)
        Return (Not Reply.IsError)
    End Function

    ''' <summary>
    ''' Same pattern as PartMaster_Upsert, sending a SalesOrderMstr.
    ''' </summary>
    Public Function SalesOrderMstr_Upsert(ByVal _SalesOrderMstr As SalesOrderMstr, ByRef Reply As CoreResponse) As Boolean
        Reply = Nothing
        Try
            If (IsConnected()) Then
                SyncLock m_Cli
                    Reply = m_Cli.SalesOrderMstr_Upsert(m_StationAuthToken, _SalesOrderMstr)
                    If (Reply.ErrCode = ErrorCode.NotAuthorized) Then
                        If (AuthenticateStation()) Then Reply = m_Cli.SalesOrderMstr_Upsert(m_StationAuthToken, _SalesOrderMstr)
                    End If
                End SyncLock
            Else
                Reply = New CoreResponse(ErrorCode.NotAuthorized, My.Resources.ConnectionError)
            End If

        Catch ex As Exception
            SafelyCleanClientObject() ' if fault occurred, then manager dead, reset it.
            AppLogger.LogMsg(LogLevel.Error, My.Resources.SalesOrderMstr_Upsert_SysError, ex.Message + My.Resources.ErrorDetailSeparator + ex.ToString)
        End Try
        If (Reply Is Nothing) Then Reply = New CoreResponse(ErrorCode.ServerFault, My.Resources.UnspecifiedServerFault)
        SetLastError(Reply)
        Return (Not Reply.IsError)
    End Function

    ''' <summary>
    ''' Same pattern as PartMaster_Upsert, sending a SalesOrderDetl.
    ''' </summary>
    Public Function SalesOrderDetl_Upsert(ByVal _SalesOrderDetl As SalesOrderDetl, ByRef Reply As CoreResponse) As Boolean
        Reply = Nothing
        Try
            If (IsConnected()) Then
                SyncLock m_Cli
                    Reply = m_Cli.SalesOrderDetl_Upsert(m_StationAuthToken, _SalesOrderDetl)
                    If (Reply.ErrCode = ErrorCode.NotAuthorized) Then
                        If (AuthenticateStation()) Then Reply = m_Cli.SalesOrderDetl_Upsert(m_StationAuthToken, _SalesOrderDetl)
                    End If
                End SyncLock
            Else
                Reply = New CoreResponse(ErrorCode.NotAuthorized, My.Resources.ConnectionError)
            End If

        Catch ex As Exception
            SafelyCleanClientObject() ' if fault occurred, then manager dead, reset it.
            AppLogger.LogMsg(LogLevel.Error, My.Resources.SalesOrderDetl_Upsert_SysError, ex.Message + My.Resources.ErrorDetailSeparator + ex.ToString)
        End Try
        If (Reply Is Nothing) Then Reply = New CoreResponse(ErrorCode.ServerFault, My.Resources.UnspecifiedServerFault)
        SetLastError(Reply)
        Return (Not Reply.IsError)
    End Function

    ''' <summary>
    ''' Same pattern as PartMaster_Upsert, sending a CustomerSalesOrder.
    ''' </summary>
    Public Function CustomerSalesOrder_Upsert(ByVal _CustomerSalesOrder As CustomerSalesOrder, ByRef Reply As CoreResponse) As Boolean
        Reply = Nothing
        Try
            If (IsConnected()) Then
                SyncLock m_Cli
                    Reply = m_Cli.CustomerSalesOrder_Upsert(m_StationAuthToken, _CustomerSalesOrder)
                    If (Reply.ErrCode = ErrorCode.NotAuthorized) Then
                        If (AuthenticateStation()) Then Reply = m_Cli.CustomerSalesOrder_Upsert(m_StationAuthToken, _CustomerSalesOrder)
                    End If
                End SyncLock
            Else
                Reply = New CoreResponse(ErrorCode.NotAuthorized, My.Resources.ConnectionError)
            End If

        Catch ex As Exception
            SafelyCleanClientObject() ' if fault occurred, then manager dead, reset it.
            AppLogger.LogMsg(LogLevel.Error, My.Resources.CustomerSalesOrder_Upsert_SysError, ex.Message + My.Resources.ErrorDetailSeparator + ex.ToString)
        End Try
        If (Reply Is Nothing) Then Reply = New CoreResponse(ErrorCode.ServerFault, My.Resources.UnspecifiedServerFault)
        SetLastError(Reply)
        Return (Not Reply.IsError)
    End Function

    ''' <summary>
    ''' Same pattern as the upserts, using the service's insert operation for a SalesOrderMstr.
    ''' </summary>
    Public Function SalesOrderMstr_Insert(ByVal _SalesOrderMstr As SalesOrderMstr, ByRef Reply As CoreResponse) As Boolean
        Reply = Nothing
        Try
            If (IsConnected()) Then
                SyncLock m_Cli
                    Reply = m_Cli.SalesOrderMstr_Insert(m_StationAuthToken, _SalesOrderMstr)
                    If (Reply.ErrCode = ErrorCode.NotAuthorized) Then
                        If (AuthenticateStation()) Then Reply = m_Cli.SalesOrderMstr_Insert(m_StationAuthToken, _SalesOrderMstr)
                    End If
                End SyncLock
            Else
                Reply = New CoreResponse(ErrorCode.NotAuthorized, My.Resources.ConnectionError)
            End If

        Catch ex As Exception
            SafelyCleanClientObject() ' if fault occurred, then manager dead, reset it.
            AppLogger.LogMsg(LogLevel.Error, My.Resources.SalesOrderMstr_Insert_SysError, ex.Message + My.Resources.ErrorDetailSeparator + ex.ToString)
        End Try
        If (Reply Is Nothing) Then Reply = New CoreResponse(ErrorCode.ServerFault, My.Resources.UnspecifiedServerFault)
        SetLastError(Reply)
        Return (Not Reply.IsError)
    End Function

    ''' <summary>
    ''' Same pattern as the upserts, using the insert operation for a SalesOrderDetl.
    ''' </summary>
    Public Function SalesOrderDetl_Insert(ByVal _SalesOrderDetl As SalesOrderDetl, ByRef Reply As CoreResponse) As Boolean
        Reply = Nothing
        Try
            If (IsConnected()) Then
                SyncLock m_Cli
                    Reply = m_Cli.SalesOrderDetl_Insert(m_StationAuthToken, _SalesOrderDetl)
                    If (Reply.ErrCode = ErrorCode.NotAuthorized) Then
                        If (AuthenticateStation()) Then Reply = m_Cli.SalesOrderDetl_Insert(m_StationAuthToken, _SalesOrderDetl)
                    End If
                End SyncLock
            Else
                Reply = New CoreResponse(ErrorCode.NotAuthorized, My.Resources.ConnectionError)
            End If

        Catch ex As Exception
            SafelyCleanClientObject() ' if fault occurred, then manager dead, reset it.
            AppLogger.LogMsg(LogLevel.Error, My.Resources.SalesOrderDetl_Insert_SysError, ex.Message + My.Resources.ErrorDetailSeparator + ex.ToString)
        End Try
        If (Reply Is Nothing) Then Reply = New CoreResponse(ErrorCode.ServerFault, My.Resources.UnspecifiedServerFault)
        SetLastError(Reply)
        Return (Not Reply.IsError)
    End Function

    ''' <summary>
    ''' Same pattern as the upserts, using the insert operation for a CustomerSalesOrder.
    ''' </summary>
    Public Function CustomerSalesOrder_Insert(ByVal _CustomerSalesOrder As CustomerSalesOrder, ByRef Reply As CoreResponse) As Boolean
        Reply = Nothing
        Try
            If (IsConnected()) Then
                SyncLock m_Cli
                    Reply = m_Cli.CustomerSalesOrder_Insert(m_StationAuthToken, _CustomerSalesOrder)
                    If (Reply.ErrCode = ErrorCode.NotAuthorized) Then
                        If (AuthenticateStation()) Then Reply = m_Cli.CustomerSalesOrder_Insert(m_StationAuthToken, _CustomerSalesOrder)
                    End If
                End SyncLock
            Else
                Reply = New CoreResponse(ErrorCode.NotAuthorized, My.Resources.ConnectionError)
            End If

        Catch ex As Exception
            SafelyCleanClientObject() ' if fault occurred, then manager dead, reset it.
            AppLogger.LogMsg(LogLevel.Error, My.Resources.CustomerSalesOrder_Insert_SysError, ex.Message + My.Resources.ErrorDetailSeparator + ex.ToString)
        End Try
        If (Reply Is Nothing) Then Reply = New CoreResponse(ErrorCode.ServerFault, My.Resources.UnspecifiedServerFault)
        SetLastError(Reply)
        Return (Not Reply.IsError)
    End Function

    ''' <summary>
    ''' The reply object is the order itself, and it carries the error fields. When not connected,
    ''' or after a failure, the caller still gets a SalesOrderMstr, built from an error code and a
    ''' message.
    ''' </summary>
    Public Function SalesOrderMstr_GetBySalesOrderID(ByVal SalesOrderID As String, ByRef Reply As SalesOrderMstr) As Boolean
        Reply = Nothing
        Try
            If (IsConnected()) Then
                SyncLock m_Cli
                    Reply = m_Cli.SalesOrderMstr_GetBySalesOrderID(m_StationAuthToken, SalesOrderID)
                    If (Reply.ErrCode = ErrorCode.NotAuthorized) Then
                        If (AuthenticateStation()) Then Reply = m_Cli.SalesOrderMstr_GetBySalesOrderID(m_StationAuthToken, SalesOrderID)
                    End If
                End SyncLock
            Else
                Reply = New SalesOrderMstr(ErrorCode.NotAuthorized, My.Resources.ConnectionError)
            End If

        Catch ex As Exception
            SafelyCleanClientObject() ' if fault occurred, then manager dead, reset it.
            AppLogger.LogMsg(LogLevel.Error, My.Resources.SalesOrderMstr_GetBySalesOrderID_SysError, ex.Message + My.Resources.ErrorDetailSeparator + ex.ToString)
        End Try
        If (Reply Is Nothing) Then Reply = New SalesOrderMstr(ErrorCode.ServerFault, My.Resources.UnspecifiedServerFault)
        ' Unlike the write calls, this does not call SetLastError, so LastErrorCode still shows
        ' the previous call's result.
        Return (Not Reply.IsError)
    End Function


    ''' <summary>
    ''' Same request pattern as the upserts, keyed only by ItemReference. It does not update
    ''' LastErrorCode.
    ''' </summary>
    Public Function PartMaster_Delete(ByVal ItemReference As String, ByRef Reply As CoreResponse) As Boolean
        Reply = Nothing
        Try
            If (IsConnected()) Then
                SyncLock m_Cli
                    Reply = m_Cli.PartMaster_Delete(m_StationAuthToken, ItemReference)
                    If (Reply.ErrCode = ErrorCode.NotAuthorized) Then
                        If (AuthenticateStation()) Then Reply = m_Cli.PartMaster_Delete(m_StationAuthToken, ItemReference)
                    End If
                End SyncLock
            Else
                Reply = New CoreResponse(ErrorCode.NotAuthorized, My.Resources.ConnectionError)
            End If

        Catch ex As Exception
            SafelyCleanClientObject() ' if fault occurred, then manager dead, reset it.
            AppLogger.LogMsg(LogLevel.Error, My.Resources.SalesOrderMstr_GetBySalesOrderID_SysError, ex.Message + My.Resources.ErrorDetailSeparator + ex.ToString)
        End Try
        If (Reply Is Nothing) Then Reply = New CoreResponse(ErrorCode.ServerFault, My.Resources.UnspecifiedServerFault)
        Return (Not Reply.IsError)
    End Function


    ''' <summary>
    ''' Returns the full part list in a PartListResp. The error fields travel inside the list reply,
    ''' so the caller checks the Boolean or Reply.IsError before reading the items.
    ''' </summary>
    Public Function PartMaster_GetAll(ByRef Reply As PartListResp) As Boolean
        Reply = Nothing
        Try
            If (IsConnected()) Then
                SyncLock m_Cli
                    Reply = m_Cli.PartMaster_GetAll(m_StationAuthToken)
                    If (Reply.ErrCode = ErrorCode.NotAuthorized) Then
                        If (AuthenticateStation()) Then Reply = m_Cli.PartMaster_GetAll(m_StationAuthToken)
                    End If
                End SyncLock
            Else
                Reply = New PartListResp(ErrorCode.NotAuthorized, My.Resources.ConnectionError)
            End If

        Catch ex As Exception
            SafelyCleanClientObject() ' if fault occurred, then manager dead, reset it.
            AppLogger.LogMsg(LogLevel.Error, My.Resources.PartMaster_GetAll_SysError, ex.Message + My.Resources.ErrorDetailSeparator + ex.ToString)
        End Try
        If (Reply Is Nothing) Then Reply = New PartListResp(ErrorCode.ServerFault, My.Resources.UnspecifiedServerFault)
        Return (Not Reply.IsError)
    End Function

    ''' <summary>
    ''' Lists the details of one sales order. Failure replies are built the same way as for the
    ''' other read calls.
    ''' </summary>
    Public Function SalesOrderDetl_GetAllBySalesOrderID(ByVal SalesOrderID As String, ByRef Reply As SalesOrderDetlListResp) As Boolean
        Reply = Nothing
        Try
            If (IsConnected()) Then
                SyncLock m_Cli
                    Reply = m_Cli.SalesOrderDetl_GetAllBySalesOrderID(m_StationAuthToken, SalesOrderID)
                    If (Reply.ErrCode = ErrorCode.NotAuthorized) Then
                        If (AuthenticateStation()) Then Reply = m_Cli.SalesOrderDetl_GetAllBySalesOrderID(m_StationAuthToken, SalesOrderID)
                    End If
                End SyncLock
            Else
                Reply = New SalesOrderDetlListResp(ErrorCode.NotAuthorized, My.Resources.ConnectionError)
            End If

        Catch ex As Exception
            SafelyCleanClientObject() ' if fault occurred, then manager dead, reset it.
            AppLogger.LogMsg(LogLevel.Error, My.Resources.SalesOrderDetl_GetAllBySalesOrderID_SysError, ex.Message + My.Resources.ErrorDetailSeparator + ex.ToString)
        End Try
        If (Reply Is Nothing) Then Reply = New SalesOrderDetlListResp(ErrorCode.ServerFault, My.Resources.UnspecifiedServerFault)
        Return (Not Reply.IsError)
    End Function

    ''' <summary>
    ''' Lists every customer sales order. It follows the same pattern as the other read calls and
    ''' does not call SetLastError.
    ''' </summary>
    Public Function CustomerSalesOrder_GetAll(ByRef Reply As CustomerSalesOrderListResp) As Boolean
        Reply = Nothing
        Try
            If (IsConnected()) Then
                SyncLock m_Cli
                    Reply = m_Cli.CustomerSalesOrder_GetAll(m_StationAuthToken)
                    If (Reply.ErrCode = ErrorCode.NotAuthorized) Then
                        If (AuthenticateStation()) Then Reply = m_Cli.CustomerSalesOrder_GetAll(m_StationAuthToken)
                    End If
                End SyncLock
            Else
                Reply = New CustomerSalesOrderListResp(ErrorCode.NotAuthorized, My.Resources.ConnectionError)
            End If

        Catch ex As Exception
            SafelyCleanClientObject() ' if fault occurred, then manager dead, reset it.
            AppLogger.LogMsg(LogLevel.Error, My.Resources.CustomerSalesOrder_GetAll_SysError, ex.Message + My.Resources.ErrorDetailSeparator + ex.ToString)
        End Try
        If (Reply Is Nothing) Then Reply = New CustomerSalesOrderListResp(ErrorCode.ServerFault, My.Resources.UnspecifiedServerFault)
        Return (Not Reply.IsError)
    End Function

    ''' <summary>
    ''' Filtered form of CustomerSalesOrder_GetAll. Its failure handling is the same.
    ''' </summary>
    Public Function CustomerSalesOrder_GetAllBySalesOrderID(ByVal SalesOrderID As String, ByRef Reply As CustomerSalesOrderListResp) As Boolean
        Reply = Nothing
        Try
            If (IsConnected()) Then
                SyncLock m_Cli
                    Reply = m_Cli.CustomerSalesOrder_GetAllBySalesOrderID(m_StationAuthToken, SalesOrderID)
                    If (Reply.ErrCode = ErrorCode.NotAuthorized) Then
                        If (AuthenticateStation()) Then Reply = m_Cli.CustomerSalesOrder_GetAllBySalesOrderID(m_StationAuthToken, SalesOrderID)
                    End If
                End SyncLock
            Else
                Reply = New CustomerSalesOrderListResp(ErrorCode.NotAuthorized, My.Resources.ConnectionError)
            End If

        Catch ex As Exception
            SafelyCleanClientObject() ' if fault occurred, then manager dead, reset it.
            AppLogger.LogMsg(LogLevel.Error, My.Resources.CustomerSalesOrder_GetAll_SysError, ex.Message + My.Resources.ErrorDetailSeparator + ex.ToString)
        End Try
        If (Reply Is Nothing) Then Reply = New CustomerSalesOrderListResp(ErrorCode.ServerFault, My.Resources.UnspecifiedServerFault)
        Return (Not Reply.IsError)
    End Function

    ''' <summary>
    ''' Sends the observation at once on the caller's thread instead of queueing it. If the station
    ''' is not connected, the call fails with NotAuthorized, and the observation is neither queued
    ''' nor stored.
    ''' </summary>
    Public Function LogDeactivate(ByVal obs As Observation, ByRef reply As CoreResponse) As Boolean
        Return LogObservationInternal(obs, reply)
    End Function


    ''' <summary>
    ''' Updates the shared status object and wakes the worker. The status reaches the service only
    ''' on the next connected pass.
    ''' </summary>
    Public Sub SetStationStatus(ByVal IsEnabled As Boolean, ByVal IsRunning As Boolean)
        m_StationStatus.IsEnabled = IsEnabled
        m_StationStatus.IsRunning = IsRunning
        m_SubscribeEvent.Set()
    End Sub
#End Region '/Public Methods

#Region "ThreadMain"

    ''' <summary>
    ''' Worker loop. Each pass checks shutdown, rebuilds the client if asked, then either tries to
    ''' sign in and moves queued observations to disk, or, when connected, sends status and flushes
    ''' observations. It then blocks on WaitAny. Under IsTesting it returns at once.
    ''' </summary>
    Protected Overrides Sub ThreadMain()
        If (IsTesting() = False) Then
            Dim idxEvent As Integer = 0
            Dim [handles]() As WaitHandle
            Dim shutdownInProgress As Boolean = False
            Dim LoginSuccessful As Boolean = False
            Dim SelectTimeout As Integer = MIN_FAULT_BACKOFF_TIME

            Dim BackoffTimer As Stopwatch


            m_UpTime = DateTime.Now
            m_LastAliveStatus = DateTime.Now.Subtract(New TimeSpan(0, 0, 10))
            ' The disk store must be ready before the first pass, because both branches of the
            ' loop read it.
            m_ObsStore.Initialize()

            ' WaitAny returns the lowest signalled index: 0 subscribe, 1 queue, 2 logoff, 3
            ' reconnect, 4 shutdown. These ManualResetEvents stay signalled until reset, so any
            ' one left set makes WaitAny return at once on every pass.
            [handles] = New WaitHandle() {m_SubscribeEvent, m_ObsQueue.WaitDequeue, m_LogoffEvent, m_AutomaticReconnectEvent, ShutdownEvent}
            BackoffTimer = New Stopwatch
            ' A 1 ms backoff lets the first sign-in start on the first pass where the stopwatch
            ' shows more than 1 ms.
            m_BackOffTime = 1
            BackoffTimer.Start()

            AppLogger.LogMsg(LogLevel.ExtremeDebug, My.Resources.StationControlStart)
            Do
                Try
                    ' Checking shutdown costs up to 10 ms at the start of every pass. When
                    ' shutdown is signalled, the pass only saves the queue, and the loop then
                    ' ends.
                    If (ShutdownEvent.WaitOne(10, False)) Then
                        shutdownInProgress = True
                        ' Passing the full count moves every queued observation into the disk
                        ' store. Observations not yet sent are therefore kept for the next run and
                        ' are not lost.
                        If (Not (m_ObsQueue.IsEmpty)) Then SyncQueue(m_ObsQueue.Count)
                    Else
                        ' A reconnect always discards the old channel and builds a new
                        ' CoreClient on a new callback context. The backoff timer restarts
                        ' so authentication waits m_BackOffTime on the new client.
                        If (m_AutomaticReconnectEvent.WaitOne(0, False)) Then
                            SafelyCleanClientObject()
                            m_AutomaticReconnectEvent.Reset()
                            RaiseEvent ConnectionStatusChanged(Me, False)
                            m_ClientContext = New InstanceContext(New CoreCallbackHandler)
                            m_Cli = New CoreClient(m_ClientContext, m_EndPointName)
                            BackoffTimer = Stopwatch.StartNew
                        End If

                        ' This branch runs both before the first sign-in and after a lost
                        ' connection.
                        If (IsConnected() = False) Then
                            AppLogger.LogMsg(LogLevel.ExtremeDebug, My.Resources.StationControlNonConnected)
                            ' LoginSuccessful marks an earlier good connection. Its loss restarts
                            ' the backoff timer and is reported once, not on every pass.
                            If (LoginSuccessful) Then
                                'reset backoff timer because we just went from connected to not connected
                                BackoffTimer = Stopwatch.StartNew
                                RaiseEvent ConnectionStatusChanged(Me, False)
                                LoginSuccessful = False
                            End If

                            'm_BackOffTime milliseconds backoff timer 
                            If (BackoffTimer.ElapsedMilliseconds > m_BackOffTime) Then
                                ' Reset stops the stopwatch and sets it to zero. Every path below
                                ' that should retry later starts it again with StartNew, either
                                ' directly or through the reconnect branch.
                                BackoffTimer.Reset()

                                ' m_Cli is built by the reconnect branch, which the constructor
                                ' asks for first. A client dropped after a failed call (Nothing)
                                ' or a faulted one cannot sign in, so a reconnect is asked for
                                ' and the next pass builds a new one.
                                If (m_Cli Is Nothing OrElse m_Cli.State = CommunicationState.Faulted) Then
                                    m_AutomaticReconnectEvent.Set()
                                    Continue Do
                                End If
                                ' The sign-in runs under the client lock, the same order the data
                                ' methods use, so it cannot overlap a call that locks m_Cli.
                                SyncLock m_Cli
                                    AppLogger.LogMsg(LogLevel.ExtremeDebug, My.Resources.StationControlTryAuth)
                                    AuthenticateStation()
                                End SyncLock

                                ' A service that answers with Nothing leaves the reply Nothing.
                                ' Only the timer restarts, and m_BackOffTime keeps its previous
                                ' value.
                                If (Me.m_StationAuthRsp Is Nothing) Then
                                    AppLogger.LogMsg(LogLevel.ExtremeDebug, My.Resources.StationControlAuthNil)
                                    BackoffTimer = Stopwatch.StartNew
                                Else
                                    ' Subscribers can receive AuthenticationChanged twice for one
                                    ' attempt: once inside AuthenticateStation if the code
                                    ' changed, and once here.
                                    AppLogger.LogMsg(LogLevel.ExtremeDebug, My.Resources.StationControlAuth)
                                    'now we know that the client is up, see if we successfully logged in
                                    RaiseEvent AuthenticationChanged(Me, m_StationAuthRsp)
                                    If (m_StationAuthRsp.IsError) Then
                                        ' Example: a NotAuthorized reply sets the backoff to 60000
                                        ' ms, so the next attempt comes after the restarted
                                        ' stopwatch passes one minute, measured at the next pass
                                        ' after WaitAny returns.
                                        Select Case m_StationAuthRsp.ErrCode
                                            Case ErrorCode.NotAuthorized
                                                AppLogger.LogMsg(LogLevel.ExtremeDebug, My.Resources.StationControlAuthError_NotAuth)
                                                m_BackOffTime = NON_AUTHORIZED_BACKOFF_TIME
                                            Case ErrorCode.InvalidActivationKey
                                                AppLogger.LogMsg(LogLevel.ExtremeDebug, My.Resources.StationControlAuthError_InvalidActKey)
                                                m_BackOffTime = INVALID_ACTCODE_BACKOFF_TIME
                                            Case ErrorCode.DatabaseError
                                                AppLogger.LogMsg(LogLevel.ExtremeDebug, My.Resources.StationControlAuthError_DbError)
                                                m_BackOffTime = MIN_FAULT_BACKOFF_TIME
                                            Case ErrorCode.ServerFault
                                                AppLogger.LogMsg(LogLevel.ExtremeDebug, My.Resources.StationControlAuthError_ServerFault)
                                                m_BackOffTime = MIN_FAULT_BACKOFF_TIME
                                            ' InvalidStationNumber, and any code not listed, such
                                            ' as NoResponse, keeps the current m_BackOffTime. If
                                            ' that is still the first value of 1 ms, the next
                                            ' attempt follows on the next pass.
                                            Case ErrorCode.InvalidStationNumber

                                        End Select

                                        'if login failed, restart timer!
                                        BackoffTimer = Stopwatch.StartNew
                                    Else
                                        ' Subscribing is the last step before the station counts
                                        ' as fully connected. If it fails, SubscribeDeviceAlerts
                                        ' drops the client, and the next sign-in attempt asks for
                                        ' a rebuild.
                                        If (Not SubscribeDeviceAlerts()) Then
                                            'authenticated, but unable to subscribe
                                            BackoffTimer = Stopwatch.StartNew
                                            AppLogger.LogMsg(LogLevel.ExtremeDebug, My.Resources.StationControlErrorSubscribe)
                                        Else
                                            LoginSuccessful = True
                                            AppLogger.LogMsg(LogLevel.ExtremeDebug, My.Resources.StationControlConnectSuccess)
                                            ' Setting this makes the first connected pass send the
                                            ' station status.
                                            m_SubscribeEvent.Set()
                                            AppLogger.LogMsg(LogLevel.ExtremeDebug, My.Resources.StationControlConnectionChanged)
                                            RaiseEvent ConnectionStatusChanged(Me, True)
                                        End If

                                    End If
                                End If
                            End If
                            'if not connected, or not login, try to empty the queue
                            If (Not (m_ObsQueue.IsEmpty)) Then
                                AppLogger.LogMsg(LogLevel.ExtremeDebug, My.Resources.StationControlTryDequeue)
                                ' While offline, up to 26 observations per pass move from memory
                                ' to disk, because SyncQueue's count test allows count + 1. This
                                ' keeps the 1000-item queue from filling during a long outage.
                                SyncQueue(25)
                            End If


                        Else 'IsConnected()
                            ' Sends status requested by SetStationStatus or by a fresh sign-in.
                            ' The event is reset first, so a request that arrives during the send
                            ' is kept for the next pass.
                            If (m_SubscribeEvent.WaitOne(0, False)) Then
                                m_SubscribeEvent.Reset()
                                SendStationStatus()
                            End If
                            'sync offline database first...
                            If (Not (m_ObsStore.IsEmpty())) Then
                                ' Moving queued items to disk first keeps one order: everything
                                ' already stored is sent before anything newer.
                                SyncQueue(25)
                                'maybe some bad entries cannot be transferred, and cause queue to max out... but does not throw exception...
                                Dim key As Integer = 0
                                Dim storedObs As Observation = Nothing
                                Dim reply As CoreResponse = Nothing
                                Dim count As Integer = 0

                                ' At most 26 attempts per pass, because count is tested before it
                                ' is incremented. This keeps entries the service keeps rejecting
                                ' from holding the loop.
                                While (Not (m_ObsStore.IsEmpty())) AndAlso (count <= 25)
                                    count += 1
                                    If (m_ObsStore.TryGetObservation(key, storedObs)) Then
                                        LogObservationInternal(storedObs, reply)
                                        ' An entry leaves the store only after the service accepts
                                        ' it. A rejected or failed entry stays for a later pass.
                                        If reply IsNot Nothing AndAlso Not reply.IsError Then m_ObsStore.RemoveObservation(key)
                                    End If
                                End While

                            End If

                            ' The in-memory queue is sent directly only when the store is empty,
                            ' so older stored observations always go first.
                            If (m_ObsStore.IsEmpty()) Then
                                Dim count As Integer = 0
                                While (m_ObsQueue.IsEmpty = False) AndAlso (count <= 25)
                                    count += 1
                                    Dim reply As CoreResponse = Nothing
                                    ' Peek, send, and Dequeue only on success keeps a failing head
                                    ' item in place. It is tried again, up to 26 attempts in this
                                    ' pass.
                                    LogObservationInternal(m_ObsQueue.Peek, reply)
                                    If reply IsNot Nothing AndAlso Not reply.IsError Then
                                        m_ObsQueue.Dequeue()
                                    End If
                                End While
                            End If

                            ' After this, WaitAny blocks for up to 15 seconds. SelectTimeout is
                            ' not set back, so after the first connected pass the disconnected
                            ' passes also wait up to 15 seconds.
                            SelectTimeout = NON_AUTH_FLUSH_TIME
                        End If


                        ' A signalled handle returns early and starts the next pass. The returned
                        ' index is used only for the timeout test below.
                        idxEvent = WaitHandle.WaitAny([handles], SelectTimeout, False)

                        ' This branch runs only when no handle was signalled within
                        ' SelectTimeout. While connected, that is
                        ' 15000 ms, so station status is re-sent about every 15 seconds of
                        ' idle time.
                        If (idxEvent = WaitHandle.WaitTimeout) Then
                            'this is to exclude checks when shutting down, and also so we won't recursively set the event here
                            If (IsConnected()) Then
                                SendStationStatus()
                            End If
                        End If

                    End If

                Catch ex As Exception
                    ' Any exception in a pass is logged and the loop continues. Only the shutdown
                    ' flag ends it.
                    AppLogger.LogMsg(LogLevel.Debug, My.Resources.StationControlDequeueException, ex)
                End Try

            Loop While (Not shutdownInProgress)
            ' Logs off and closes the client once the loop ends on shutdown.
            SafelyCleanClientObject()
        End If
    End Sub

#End Region '/ Threading Management
#Region "Private Methods (Threading)"
    ''' <summary>
    ''' Moves observations from memory to the disk store and returns how many it moved. Because ret
    ''' is tested before it is incremented, a count of 25 moves at most 26.
    ''' </summary>
    Private Function SyncQueue(ByVal count As Integer) As Integer
        Dim ret As Integer = 0
        Dim obs As Observation
        While (m_ObsQueue.IsEmpty = False) AndAlso (ret <= count)
            ret += 1
            obs = m_ObsQueue.Dequeue
            m_ObsStore.AddObservation(obs)
        End While
        Return ret
    End Function

    ''' <summary>
    ''' Sends one observation with the usual single retry after NotAuthorized. It returns False and
    ''' sets a reply in every case, ServerFault when nothing came back, so callers can decide
    ''' whether to remove the item.
    ''' </summary>
    Private Function LogObservationInternal(ByVal Obs As Observation, ByRef reply As CoreResponse) As Boolean
        reply = Nothing
        Try

            If (IsConnected()) Then
                SyncLock m_Cli

                    Try
                        ' This inner handler only logs a failed send. reply then stays Nothing, so
                        ' the ErrCode test below throws, the outer handler drops the client, and
                        ' the final fallback reports ServerFault.
                        reply = m_Cli.LogObservation(Me.m_StationAuthToken, Obs)
                    Catch ex As Exception
                        AppLogger.LogMsg(LogLevel.Debug, My.Resources.LogObservationFault, ex)
                    End Try

                    If (reply.ErrCode = ErrorCode.NotAuthorized) Then
                        If (AuthenticateStation()) Then
                            Try
                                reply = m_Cli.LogObservation(Me.m_StationAuthToken, Obs)
                            Catch ex As Exception
                                AppLogger.LogMsg(LogLevel.Debug, My.Resources.LogObservationRetryFault, ex)
                            End Try
                        End If
                    End If
                End SyncLock

            Else
                AppLogger.LogMsg(LogLevel.Debug, My.Resources.LogObservationNotConnected)
                ' When not connected, nothing is sent. The worker's loops keep the item because
                ' this reply is an error.
                reply = New CoreResponse(ErrorCode.NotAuthorized, My.Resources.ConnectionError)
            End If

        Catch ex As Exception
            ' Drops the client. The worker's next pass builds and signs in a new one.
            SafelyCleanClientObject()
        End Try
        If (reply Is Nothing) Then reply = New CoreResponse(ErrorCode.ServerFault, My.Resources.UnspecifiedServerFault)
        SetLastError(reply)
        Return (Not reply.IsError)
    End Function

    ''' <summary>
    ''' Takes m_AuthLock so that a reply swapped in by AuthenticateStation on another thread is read
    ''' whole.
    ''' </summary>
    Private Function IsAuthenticated() As Boolean
        SyncLock m_AuthLock
            Return (m_StationAuthRsp IsNot Nothing) AndAlso (Not m_StationAuthRsp.IsError)
        End SyncLock
    End Function

    ''' <summary>
    ''' Takes CoreMessage, so every reply type here can record its code and message. An argument of
    ''' Nothing throws.
    ''' </summary>
    Private Sub SetLastError(ByVal errObj As CoreMessage)
        m_LastErrorCode = errObj.ErrCode
        m_LastErrorMsg = errObj.ErrMsg
    End Sub

    ''' <summary>
    ''' Returns True only if Subscribe returned without throwing. On failure the client is dropped,
    ''' which leaves m_Cli Nothing for the worker's rebuild test.
    ''' </summary>
    Private Function SubscribeDeviceAlerts() As Boolean
        Try
            m_Cli.Subscribe()
            Return True
        Catch ex As Exception
            SafelyCleanClientObject()
        End Try
        Return False
    End Function

    ''' <summary>
    ''' This leaves the token Nothing, and m_Cli Nothing unless the worker has built a new client
    ''' meanwhile, so IsConnected is False afterwards until that client signs in. The client is
    ''' cleaned under its own lock, so a call still running on it ends first.
    ''' Logoff is attempted only on an open, authenticated channel. A faulted WCF channel is
    ''' aborted because Close throws on it.
    ''' </summary>
    Private Sub SafelyCleanClientObject()
        If (IsTesting() = False) Then
            ' A local copy keeps the lock, the close and the CompareExchange on the same client
            ' even if the worker assigns a new m_Cli meanwhile.
            Dim Cli As CoreClient = m_Cli
            If (Cli IsNot Nothing) Then
                SyncLock Cli
                    Try
                        ' Logoff is attempted only while the channel is not faulted. Close is also
                        ' skipped on a faulted channel, and Abort is used instead.
                        If Cli.State <> CommunicationState.Faulted Then
                            If (IsConnected()) Then
                                Cli.StationLogOff(m_StationAuthToken)
                            End If
                            Cli.Close()
                        Else
                            Cli.Abort()
                        End If
                    Catch ex As Exception
                        ' Close or StationLogOff can throw on a broken channel, and Abort releases it
                        ' without further communication. Under Mono, Abort of a client whose channel
                        ' never connected tries to connect first and throws; that must not end the thread.
                        Try
                            Cli.Abort()
                        Catch abortEx As Exception
                        End Try
                    Finally
                        ' Only this client is dropped; one the worker has built since stays.
                        Interlocked.CompareExchange(m_Cli, Nothing, Cli)
                    End Try
                End SyncLock
            End If

            m_StationAuthToken = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Lock order is m_Cli and then m_AuthLock, because callers hold m_Cli. Any exception
    ''' here, including a Nothing reply or client, records NoResponse and schedules a full
    ''' reconnect.
    ''' </summary>
    Private Function AuthenticateStation() As Boolean
        Dim oldErrCode As ErrorCode
        Dim ret As Boolean = False
        Try
            ' If m_StationAuthRsp is Nothing, this read throws, and the outer handler records
            ' NoResponse and asks for a reconnect.
            oldErrCode = m_StationAuthRsp.ErrCode
            SyncLock m_AuthLock
                Debug.Print(My.Resources.AuthenticationEndpointDebug & m_Cli.Endpoint.Address.ToString())
                AppLogger.LogMsg(LogLevel.ExtremeDebug, My.Resources.AuthenticationEndpoint, m_Cli.Endpoint.Address.ToString())

                Try
                    ' The sign-in sends the Base64 serial number built in Init or Restart and
                    ' replaces the whole reply object under m_AuthLock.
                    m_StationAuthRsp = m_Cli.AuthenticateStation(m_SerialNumber)
                Catch ex As Exception
                    AppLogger.LogMsg(LogLevel.ExtremeDebug, My.Resources.AuthenticationFault, ex)
                    ' No answer: the last reply must not keep the station signed in.
                    m_StationAuthRsp = New CoreAuthResponse(ErrorCode.NoResponse, ex.Message)
                End Try

                ' The Boolean result, IsConnected and IsAuthenticated all depend on the IsError of
                ' this single reply.
                ret = (Not m_StationAuthRsp.IsError)
                ' The token is copied even from an error reply, so every later call carries
                ' whatever token the latest reply returned.
                m_StationAuthToken = m_StationAuthRsp.AuthToken
                ' The event fires only when the code changes. For example, Uninitialized to
                ' NotAuthorized raises it, but a second NotAuthorized in a row does not.
                If (Not (oldErrCode = m_StationAuthRsp.ErrCode)) Then RaiseEvent AuthenticationChanged(Me, m_StationAuthRsp)
                SetLastError(m_StationAuthRsp)
                AppLogger.LogMsg(LogLevel.ExtremeDebug, My.Resources.AuthenticateStationReply, m_StationAuthRsp.IsError.ToString, m_StationAuthRsp.ErrMsg)

            End SyncLock
        Catch ex As Exception
            m_LastErrorCode = ErrorCode.NoResponse
            m_LastErrorMsg = ex.Message
            ' A failure outside the service call, such as a Nothing client, makes the worker
            ' rebuild the client on its next pass.
            m_AutomaticReconnectEvent.Set()
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' In the shown code only the worker calls this, from the connected branch and on the idle
    ''' timeout. It does not lock m_Cli.
    ''' </summary>
    Private Sub SendStationStatus()
        If (IsTesting() = False) Then
            Try
                'IMPORTANT: Only send if we are authenticated....
                If (IsAuthenticated()) Then
                    ' Sends the shared m_StationStatus, so fields changed by SetStationStatus
                    ' between passes are included. A NotAuthorized answer leads to one sign-in and
                    ' one resend.
                    Dim reply As CoreResponse = m_Cli.SetStationStatus(m_StationAuthToken, m_StationStatus)
                    If (reply.ErrCode = ErrorCode.NotAuthorized) Then
                        If (AuthenticateStation()) Then reply = m_Cli.SetStationStatus(m_StationAuthToken, m_StationStatus)
                    End If
                End If
            Catch ex As Exception
                AppLogger.LogMsg(LogLevel.Error, My.Resources.StationControlErrorSendingStatus)
                ' Any failure to send status, including a Nothing reply or client, asks the worker
                ' to rebuild the client on its next pass.
                m_AutomaticReconnectEvent.Set()
            End Try
        End If
    End Sub

#End Region

End Class
