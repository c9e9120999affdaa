' Defines the data contracts that describe a station. StationMaster carries its configuration,
' StationStatus its running flags, and StationInfo pairs one of each with logon and
' last-transaction timestamps. StationInfo reads the name, description and address through its
' StationMaster and the online state through its StationStatus, so both should be set before those
' members are used. StationMaster normalizes every address assigned through its IPAddress
' property, and deserialized addresses also pass through it. StationMasterListResponse returns a
' copied list of masters, and StationStatusEvent records which status flags changed for one
' station.
Option Strict On
Option Explicit On

Imports System.Diagnostics
Imports System.Runtime.Serialization
Imports RenleTro.RFID.EPCglobal

''' <summary>
''' Summary class with details about a given Brivevik station
''' </summary>
<DataContract()>
Public Class StationInfo

    <DataMember()>
    Public StnMaster As StationMaster
    <DataMember()>
    Public StnStatus As StationStatus
    'Last Transaction Time of Any type
    <DataMember()>
    Public LastTxTime As DateTime
    <DataMember()>
    Public LastTransaction As String
    <DataMember()>
    Public LoggedOn As DateTime
    <DataMember()>
    Public LoggedOff As DateTime

    Public Sub New(ByVal StnMaster As StationMaster, ByVal StnStatus As StationStatus)
        Me.StnMaster = StnMaster
        Me.StnStatus = StnStatus
    End Sub

    ''' <summary>
    ''' Stamps LoggedOn and LastTxTime with the same instant and marks the station online; StnStatus
    ''' must not be Nothing here, unlike in the IsOnLine property, which guards it.
    ''' </summary>
    Public Sub StationLoggedOn()
        LoggedOn = DateTime.Now
        LastTransaction = "Logon"
        LastTxTime = LoggedOn
        StnStatus.IsOnLine = True
    End Sub

    ''' <summary>
    ''' Mirrors StationLoggedOn: the same instant goes to LoggedOff and LastTxTime, and the status
    ''' goes offline.
    ''' </summary>
    Public Sub StationLoggedOff()
        LoggedOff = DateTime.Now
        LastTransaction = "LogOff"
        LastTxTime = LoggedOff
        StnStatus.IsOnLine = False
    End Sub

    ''' <summary>
    ''' Updates only the last-transaction pair; LoggedOn and LoggedOff keep their values.
    ''' </summary>
    Public Sub LogTransaction(ByVal TransactionType As String)
        'Log when a given transaction takes place
        LastTxTime = DateTime.Now
        LastTransaction = TransactionType
    End Sub

    ''' <summary>
    ''' The station name doubles as the unique identifier, so two StationInfo objects whose masters
    ''' share a name share an ID.
    ''' </summary>
    Public ReadOnly Property UniqueID As String
        Get
            Return Name
        End Get
    End Property

    ''' <summary>
    ''' Name, Description and IPAddress read through StnMaster and throw if it is Nothing.
    ''' </summary>
    Public ReadOnly Property Name As String
        Get
            Return StnMaster.Name
        End Get
    End Property

    Public ReadOnly Property Description() As String
        Get
            Return StnMaster.Description
        End Get
    End Property
    Public ReadOnly Property IPAddress As String
        Get
            Return StnMaster.IPAddress
        End Get
    End Property

    ''' <summary>
    ''' Reports False rather than throwing when no StationStatus is attached.
    ''' </summary>
    Public ReadOnly Property IsOnLine As Boolean
        Get
            Return StnStatus IsNot Nothing AndAlso StnStatus.IsOnLine
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return String.Format("Name: {0} Addr: {1} OnLine:{2} LastTxTIme:{3} LastTx:{4} LoggedOn:{5} LoggedOff:{6}", Name, IPAddress, IsOnLine.ToString, LastTxTime.ToString, LastTransaction, LoggedOn.ToString, LoggedOff.ToString)
    End Function
End Class


''' <summary>
''' The Station Master is the top level config
''' for a given brivevik station
''' </summary>

<Serializable()>
<DataContract()>
<DebuggerDisplay("{ToString(),nq}")>
Public Class StationMaster
    Inherits CoreMessage

    <DataMember(IsRequired:=True, Order:=0)>
    Public Name As String
    <DataMember(IsRequired:=True, Order:=1)>
    Public StationType As String
    <DataMember(IsRequired:=False, Order:=2)>
    Public Description As String
    <DataMember(IsRequired:=False, Order:=3)>
    Public CreationDate As DateTime
    <DataMember(IsRequired:=False, Order:=4)>
    Public ActivationKey As String
    ''' <summary>
    ''' Because DataMember sits on the property, deserialization also goes through the setter, so a
    ''' received address is normalized, or becomes Nothing if it does not parse.
    ''' </summary>
    <DataMember(IsRequired:=True, Order:=5)>
    Public Property IPAddress As String
        Get
            Return mIPAddress
        End Get
        Set(value As String)
            mIPAddress = FormatIPAddress(value)
        End Set
    End Property
    <DataMember(IsRequired:=False, Order:=6)>
    Public AuthToken As String
    <DataMember(IsRequired:=False, Order:=7)>
    Public AuthTimestamp As DateTime
    <DataMember(IsRequired:=False, Order:=8)>
    Public LicenseKey As String

    ''' <summary>
    ''' Has no DataMember attribute, so data-contract serialization leaves it out.
    ''' </summary>
    Public subscriber As ICoreServiceEvents

    Public Sub New()
        Name = Nothing
        StationType = Nothing
        Description = Nothing
        AuthToken = Nothing
        mIPAddress = Nothing
    End Sub

    Public Sub New(ByVal ErrCode As ErrorCode, ByVal ErrMsg As String)
        Name = Nothing
        StationType = Nothing
        Description = Nothing
        AuthToken = Nothing
        mIPAddress = Nothing

        Me.ErrCode = ErrCode
        Me.ErrMsg = ErrMsg
    End Sub

    Public Sub New(ByVal Name As String, ByVal Description As String, ByVal IPAddress As String)
        Me.Name = Nothing
        StationType = Nothing
        Me.Description = Nothing
        AuthToken = Nothing
        mIPAddress = Nothing
        Me.Name = Name
        Me.Description = Description
        Me.IPAddress = IPAddress
    End Sub


    Public Overrides Function ToString() As String
        Return String.Join(",", Name, StationType, Description, IPAddress, CreationDate.ToString)
    End Function

    ''' <summary>
    ''' Every listed field must match, and And evaluates all terms without short-circuiting. VB
    ''' string equality treats Nothing and an empty string as equal. CreationDate and the inherited
    ''' error fields are not compared, so masters that differ only there count as equal. Neither
    ''' argument may be Nothing.
    ''' </summary>
    Public Overloads Shared Function Compare(ByVal sc1 As StationMaster, ByVal sc2 As StationMaster) As Boolean
        Return sc1.Name = sc2.Name And
            sc1.StationType = sc2.StationType And
            sc1.Description = sc2.Description And
            sc1.IPAddress = sc2.IPAddress And
            sc1.ActivationKey = sc2.ActivationKey And
            sc1.AuthToken = sc2.AuthToken And
            sc1.AuthTimestamp = sc2.AuthTimestamp And
            sc1.LicenseKey = sc2.LicenseKey
    End Function

    Public Overloads Function CompareTo(ByVal StnConfig As StationMaster) As Boolean
        Return Compare(Me, StnConfig)
    End Function

    ''' <summary>
    ''' Both operators call CompareTo on sc1, so sc1 must not be Nothing; equality is field by field
    ''' through Compare.
    ''' </summary>
    Public Overloads Shared Operator =(ByVal sc1 As StationMaster, ByVal sc2 As StationMaster) As Boolean
        Return sc1.CompareTo(sc2)
    End Operator

    Public Overloads Shared Operator <>(ByVal sc1 As StationMaster, ByVal sc2 As StationMaster) As Boolean
        Return Not sc1.CompareTo(sc2)
    End Operator

    ''' <summary>
    ''' Parse fails on Nothing, empty or malformed text; any exception is caught and turned into
    ''' Nothing, so the property setter never throws.
    ''' </summary>
    Protected Overloads Shared Function FormatIPAddress(ByVal IPAddress As String) As String
        Try
            'in .net we will assume our IPAddress is ALREADY formatted correctly 
            Return Net.IPAddress.Parse(IPAddress).ToString
        Catch ex As Exception
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Backing store for IPAddress; the constructors clear it directly, without going through
    ''' FormatIPAddress.
    ''' </summary>
    Protected mIPAddress As String


End Class

'This class allows us to return a given collection of Station Masters
<Serializable()>
<DataContract()>
<CLSCompliant(False)>
<DebuggerDisplay("{ToString(),nq}")>
Public Class StationMasterListResponse

    Inherits CoreMessage


    <DataMember(Order:=0)>
    Public StnMasterList As List(Of StationMaster)

    Public Sub New()
        StnMasterList = Nothing
    End Sub

    Public Sub New(ByVal ErrCode As ErrorCode, ByVal ErrMsg As String)
        MyBase.New(ErrCode, ErrMsg)
        StnMasterList = Nothing
        Me.ErrCode = ErrCode
        Me.ErrMsg = ErrMsg
    End Sub

    ''' <summary>
    ''' Copies the items into a new list, so later changes to the caller's list do not show in the
    ''' response; a Nothing argument gives an empty list rather than Nothing.
    ''' </summary>
    Public Sub New(ByVal StnMstrLst As List(Of StationMaster))
        StnMasterList = Nothing
        StnMasterList = New List(Of StationMaster)
        If StnMstrLst IsNot Nothing Then
            StnMasterList.AddRange(StnMstrLst)
        End If
    End Sub

    Public Overrides Function ToString() As String
        Return MyBase.ToString
    End Function
End Class

<Serializable()>
<DataContract()>
<DebuggerDisplay("{ToString(),nq}")>
Public Class StationStatus
    'when did Brivevik start from 
    <DataMember(Order:=0)>
    Public UpTime As Timespan
    <DataMember(Order:=1)>
    Public IsOnLine As Boolean
    <DataMember(Order:=2)>
    Public IsEnabled As Boolean
    <DataMember(Order:=3)>
    Public IsRunning As Boolean

    Public Sub New()

    End Sub

    ''' <summary>
    ''' IsOnLine is always set True here, whatever the other arguments are; Reset or the field
    ''' itself marks a station offline.
    ''' </summary>
    Public Sub New(ByVal UpTime As Timespan, ByVal IsEnabled As Boolean, ByVal IsRunning As Boolean)
        Me.UpTime = UpTime
        Me.IsOnLine = True
        Me.IsEnabled = IsEnabled
        Me.IsRunning = IsRunning
    End Sub

    ''' <summary>
    ''' Copies field by field into this instance, so references already held to it stay valid;
    ''' StnStatus must not be Nothing.
    ''' </summary>
    Public Sub Copy(ByVal StnStatus As StationStatus)
        UpTime = StnStatus.UpTime
        IsOnLine = StnStatus.IsOnLine
        IsEnabled = StnStatus.IsEnabled
        IsRunning = StnStatus.IsRunning
    End Sub

    Public Sub Reset()
        UpTime = TimeSpan.Zero
        IsOnLine = False
        IsEnabled = False
        IsRunning = False
    End Sub

    Public Overrides Function ToString() As String
        ' UpTime is left out of the text, although Compare does check it.
        Return String.Format("IsOnLine:{0} IsEnabled:{1} IsRunning{2}", If(IsOnLine, "Yes", "No"), If(IsEnabled, "Yes", "No"), If(IsRunning, "Yes", "No"))
    End Function


    ''' <summary>
    ''' Includes UpTime, so two statuses with the same flags but different uptimes compare unequal;
    ''' neither argument may be Nothing.
    ''' </summary>
    Public Overloads Shared Function Compare(ByVal ss1 As StationStatus, ByVal ss2 As StationStatus) As Boolean
        Return ss1.UpTime = ss2.UpTime And
            ss1.IsOnLine = ss2.IsOnLine And
            ss1.IsEnabled = ss2.IsEnabled And
            ss1.IsRunning = ss2.IsRunning
    End Function

    Public Overloads Function CompareTo(ByVal StnStatus As StationStatus) As Boolean
        Return Compare(Me, StnStatus)
    End Function

    Public Overloads Shared Operator =(ByVal ss1 As StationStatus, ByVal ss2 As StationStatus) As Boolean
        Return ss1.CompareTo(ss2)
    End Operator

    Public Overloads Shared Operator <>(ByVal ss1 As StationStatus, ByVal ss2 As StationStatus) As Boolean
        Return Not ss1.CompareTo(ss2)
    End Operator
End Class

''' <summary>
''' The Core only sends events when the status of the Brivevik changes. This is done
''' by sending individual ON / OFF events when they occur. This greatly reduces the amount
''' of REST based calls that a client needs to maintain a live status connection with 
''' a given brivevik
''' </summary>

Public Class StationStatusEvent

    ''' <summary>
    ''' Set to the construction time, which may differ from when the change itself occurred.
    ''' </summary>
    Public Timestamp As DateTime
    Public StnMaster As StationMaster
    Public NewStatus As StationStatus
    Public IsOnLineChanged As Boolean
    Public IsEnabledChanged As Boolean
    Public IsRunningChanged As Boolean
    Public ReaderOnLineChanged As Boolean

    Public Sub New()
        Timestamp = DateTime.Now
    End Sub

    Public Sub New(ByVal StnConfig As StationMaster)
        Timestamp = DateTime.Now
        Me.StnMaster = StnConfig
    End Sub

    ''' <summary>
    ''' True when at least one of the four change flags is set; NewStatus is not consulted, so
    ''' whoever builds the event must set the flags.
    ''' </summary>
    Public Function AnyStateChanges() As Boolean
        Return IsOnLineChanged OrElse IsEnabledChanged OrElse IsRunningChanged OrElse ReaderOnLineChanged
    End Function
End Class
