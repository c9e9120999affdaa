' Holds one RFID tag read (time, EPC text, TID, HN, Location, station, antenna, event type, codes,
' pallet, status and portal) for DataContract and XML serialization. EPCData and TagId are two
' views of one tag, kept in mEPCData and mTagId. EPCData parses text and keeps it as given, and
' TagId stores an encoding and rewrites the text as its full hex string. SGTIN96Tag exposes the
' tag when it is an SGTIN96, and the event type turns into and back from its member name through
' ObservationTypeToCode and SetObsType.
Imports RenleTro.Util
Imports RenleTro.RFID.Protocol.EPCGen2
Imports RenleTro.RFID.EPCglobal.TDS
Imports RenleTro.RFID.EPCglobal
Imports System.Xml.Serialization

<Serializable()> _
<System.Runtime.Serialization.DataContract()> _
Partial Public Class RFIDTagReadInfo
	''' <summary>
	''' Has Visibility_New, Visibility_Duplicate, ItemRemoved and ItemBackordered but no ItemMoved,
	''' so Observation's "ItemMoved" passed to SetObsType here ends as Unknown.
	''' </summary>
	Public Enum ObservationType
		Unknown = 0
		Initialize = 1
		Visibility = 2
		Visibility_New = 3
		Visibility_Duplicate = 4
		PortalVisibility = 5
		Deactivate = 6
		ItemRetrieved = 7
		ItemRemoved = 8
		ItemAdded = 9
		ItemLoaded = 10
		ItemUnloaded = 11
		ItemLoadedError = 12
		ItemUnloadedError = 13
		ItemBackordered = 14
	End Enum

#Region "Constructors"
	Public Sub New()

	End Sub

	Public Sub New(ByVal Timestamp As Date,
				   ByVal EPCData As String,
				   ByVal TagTID As String,
				   ByVal HN As String,
				   ByVal Location As String,
				   ByVal StnName As String,
				   ByVal Antenna As Integer,
				   ByVal ObsType As ObservationType,
				   ByVal ErrorCode As Integer,
				   ByVal Code1 As String,
				   ByVal PalletId As ULong,
				   ByVal Status As String,
				   ByVal Portal As Integer)
		ObservationTime = Timestamp
		' The text goes through the EPCData property and is parsed into TagId. UserId is not a
		' parameter and stays Nothing.
		Me.EPCData = EPCData
		SerializedTID = TagTID
		Me.HN = HN
		Me.Location = Location
		StationName = StnName
		Me.Antenna = Antenna
		Me.ObsType = ObsType
		Me.ErrorCode = ErrorCode
		Me.Code1 = Code1
		Me.PalletId = PalletId
		Me.Status = Status
		Me.Portal = Portal
	End Sub

	Public Sub New(ByVal Timestamp As Date, ByVal EPCData As EPCEncoding, ByVal Antenna As Integer, ByVal ObsType As ObservationType)
		' Delegates with Nothing as the TID.
		Me.New(Timestamp, EPCData, Nothing, Antenna, ObsType)
	End Sub

	''' <summary>
	''' The tag goes through TagId, so EPCData becomes its full hex string.
	''' </summary>
	Public Sub New(ByVal Timestamp As Date, ByVal EPCData As EPCEncoding, ByVal TagTID As String, ByVal Antenna As Integer, ByVal ObsType As ObservationType)
		ObservationTime = Timestamp
		' A Nothing encoding leaves both EPCData and TagId Nothing.
		TagId = EPCData
		SerializedTID = TagTID
		Me.Antenna = Antenna
		Me.ObsType = ObsType
	End Sub
#End Region
#Region "Public Members"
	''' <summary>
	''' ObservationTime, EPCData, Location, StationName and ObsType are required, so
	''' DataContractSerializer rejects input that lacks any of them.
	''' </summary>
	<System.Runtime.Serialization.DataMember(IsRequired:=True, Order:=0)>
	Public ObservationTime As Date
	<System.Runtime.Serialization.DataMember(IsRequired:=True, Order:=1)>
	Public Property EPCData As String
		Get
			Return mEPCData
		End Get
		Set(value As String)
			If (Not String.IsNullOrEmpty(value)) Then
				' Clear, parse, then restore: TryParse's result, if written back through the TagId
				' setter, sets the hex form, and the last assignment puts back the caller's exact
				' text, so EPCData reads back unchanged even when it did not parse.
				TagId = Nothing
				EPCEncodingFactory.TryParse(value, TagId)
				mEPCData = value
			Else
				mEPCData = Nothing
				' Null and empty input both leave EPCData and TagId as Nothing.
				mTagId = Nothing
			End If
		End Set
	End Property
	''' <summary>
	''' Shares Order 1 with EPCData; DataContractSerializer sorts equal orders alphabetically, so
	''' EPCData is written first.
	''' </summary>
	<System.Runtime.Serialization.DataMember(IsRequired:=False, Order:=1)>
	Public SerializedTID As String
	<System.Runtime.Serialization.DataMember(IsRequired:=False, Order:=2)>
	Public HN As String
	<System.Runtime.Serialization.DataMember(IsRequired:=True, Order:=3)>
	Public Location As String
	<System.Xml.Serialization.XmlIgnore()> _
	Public Property TagId As EPCEncoding
		Get
			Return mTagId
		End Get
		Set(value As EPCEncoding)
			If (value IsNot Nothing) Then
				mTagId = value
				' From an encoding, EPCData becomes its full hex string, replacing any text set
				' earlier.
				mEPCData = mTagId.GetHexStringFull
			Else
				mTagId = Nothing
				mEPCData = Nothing
			End If
		End Set
	End Property

	<System.Xml.Serialization.XmlIgnore()>
	Public ReadOnly Property SGTIN96Tag As SGTIN96
		Get
			' TryCast gives Nothing when no tag is held or the tag is another encoding, so callers
			' must check before use.
			Return TryCast(TagId, SGTIN96)
		End Get
	End Property

	<System.Xml.Serialization.XmlIgnore()>
	Public ReadOnly Property GTINVal As ULong
		Get
			If SGTIN96Tag IsNot Nothing Then
			End If
			Return 0
		End Get
	End Property

	<System.Runtime.Serialization.DataMember(IsRequired:=True, Order:=5)>
	Public StationName As String
	<System.Runtime.Serialization.DataMember(IsRequired:=False, Order:=6)>
	Public Antenna As Integer
	<System.Runtime.Serialization.DataMember(IsRequired:=True, Order:=7)>
	Public ObsType As ObservationType
	<System.Runtime.Serialization.DataMember(IsRequired:=False, Order:=8)>
	Public ErrorCode As Integer
	<System.Runtime.Serialization.DataMember(IsRequired:=False, Order:=9)>
	Public Code1 As String
	<System.Runtime.Serialization.DataMember(IsRequired:=False, Order:=10)>
	Public PalletId As ULong
	<System.Runtime.Serialization.DataMember(IsRequired:=False, Order:=11)>
	Public UserId As String
	<System.Runtime.Serialization.DataMember(IsRequired:=False, Order:=12)>
	Public Status As String
	<System.Runtime.Serialization.DataMember(IsRequired:=False, Order:=13)>
	Public Portal As Integer
#End Region

#Region "Properties"

	<System.Xml.Serialization.XmlElement("TagId")> _
	Protected Property XmlTagId As String
		Get
			' Precondition: mTagId must be set, since ToString is called on it directly.
			Return mTagId.ToString
		End Get
		Set(value As String)
			' Writes only mTagId, leaving mEPCData as it was, so EPCData and TagId can disagree
			' afterwards.
			mTagId = Nothing
			EPCEncodingFactory.TryParse(value, mTagId)
		End Set
	End Property

	Public ReadOnly Property TagAsString As String
		Get
			' With no parsed tag it falls back to the raw EPCData text, which may be Nothing.
			If (mTagId IsNot Nothing) Then
				Return mTagId.GetTagUriString
			End If
			Return mEPCData
		End Get
	End Property

	''' <summary>
	''' Gives each defined member's own name and "Unknown" for Unknown or any undefined number; for
	''' example CType(99, ObservationType) gives "Unknown".
	''' </summary>
	Public Shared Function ObservationTypeToCode(ObsType As ObservationType) As String
		Select Case (ObsType)
			Case ObservationType.ItemAdded
				Return "ItemAdded"
			Case ObservationType.ItemLoaded
				Return "ItemLoaded"
			Case ObservationType.ItemUnloaded
				Return "ItemUnloaded"
			Case ObservationType.ItemLoadedError
				Return "ItemLoadedError"
			Case ObservationType.ItemUnloadedError
				Return "ItemUnloadedError"
			Case ObservationType.ItemBackordered
				Return "ItemBackordered"
			Case ObservationType.Initialize
				Return "Initialize"
			Case ObservationType.Visibility
				Return "Visibility"
			Case ObservationType.Visibility_New
				Return "Visibility_New"
			Case ObservationType.Visibility_Duplicate
				Return "Visibility_Duplicate"
			Case ObservationType.PortalVisibility
				Return "PortalVisibility"
			Case ObservationType.Deactivate
				Return "Deactivate"
			Case ObservationType.ItemRetrieved
				Return "ItemRetrieved"
			Case ObservationType.ItemRemoved
				Return "ItemRemoved"
			Case Else
				Return "Unknown"
		End Select
	End Function

	Public ReadOnly Property ObsTypeAsCode As String
		Get
			Return ObservationTypeToCode(ObsType)
		End Get
	End Property

	''' <summary>
	''' Each name ObservationTypeToCode produces maps back to its member, so the two round-trip for
	''' every defined value; any other text, Nothing included, sets Unknown.
	''' </summary>
	Public Sub SetObsType(ByVal value As String)
		Select Case value
			Case "Initialize"
				ObsType = ObservationType.Initialize
			Case "Visibility"
				ObsType = ObservationType.Visibility
			Case "Visibility_New"
				ObsType = ObservationType.Visibility_New
			Case "Visibility_Duplicate"
				ObsType = ObservationType.Visibility_Duplicate
			Case "PortalVisibility"
				ObsType = ObservationType.PortalVisibility
			Case "Deactivate"
				ObsType = ObservationType.Deactivate
			Case "ItemRetrieved"
				ObsType = ObservationType.ItemRetrieved
			Case "ItemRemoved"
				ObsType = ObservationType.ItemRemoved
			Case "ItemAdded"
				ObsType = ObservationType.ItemAdded
			Case "ItemLoaded"
				ObsType = ObservationType.ItemLoaded
			Case "ItemUnloaded"
				ObsType = ObservationType.ItemUnloaded
			Case "ItemLoadedError"
				ObsType = ObservationType.ItemLoadedError
			Case "ItemUnloadedError"
				ObsType = ObservationType.ItemUnloadedError
			Case "ItemBackordered"
				ObsType = ObservationType.ItemBackordered
			Case Else
				ObsType = ObservationType.Unknown
		End Select
	End Sub

#End Region

#Region "Private Members"

	''' <summary>
	''' Backing fields for EPCData and TagId; with no DataMember, only the EPCData property carries
	''' the tag through DataContractSerializer.
	''' </summary>
	Protected mEPCData As String
	Protected mTagId As EPCEncoding
#End Region

End Class
