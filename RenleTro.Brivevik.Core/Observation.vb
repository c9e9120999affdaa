' Holds one tag observation (time, EPC text, SerializedTID, RSSI, part, order, status, station,
' antenna, event type, user and notes) for DataContract and XML serialization. EPCData and TagId
' are two views of one tag, kept in the protected fields mEPCData and mTagId. Setting EPCData
' parses the text into an EPCEncoding, setting TagId writes the encoding's full hex string back,
' and TagAsString prefers the parsed tag's URI. The event type is held as an enum and turns into
' and back from its member name through ObservationTypeToString and SetObsType.
Imports RenleTro.RFID.Protocol.EPCGen2
Imports RenleTro.RFID.EPCglobal.TDS
Imports RenleTro.RFID.EPCglobal

''' <summary>
''' Under DataContractSerializer only the DataMember members travel, so mEPCData and mTagId are not
''' written; on read the tag is rebuilt by the EPCData setter.
''' </summary>
<Serializable()>
<System.Runtime.Serialization.DataContract()>
Public Class Observation


#Region "Constructors"
	Public Sub New()
		' Nothing to do here
	End Sub

	''' <summary>
	''' Every member in the order of ToString; EPCData is parsed into TagId as when it is set.
	''' </summary>
	Public Sub New(ObservationTime As Date, EPCData As String, SerializedTID As String, RSSI As Integer, PartNumber As String, ItemReference As String, CompanyPrefix As String, SalesOrder As String, Status As String, StationName As String, Antenna As Integer, ObsType As ObservationType, UserId As String, ErrorCode As Integer, Notes As String)
		Me.ObservationTime = ObservationTime
		' Goes through the property so the text is parsed into TagId as well. RecordId is not a
		' parameter and stays 0.
		Me.EPCData = EPCData
		Me.SerializedTID = SerializedTID
		Me.RSSI = RSSI
		Me.PartNumber = PartNumber
		Me.ItemReference = ItemReference
		Me.CompanyPrefix = CompanyPrefix
		Me.SalesOrder = SalesOrder
		Me.Status = Status
		Me.StationName = StationName
		Me.Antenna = Antenna
		Me.ObsType = ObsType
		Me.UserId = UserId
		Me.ErrorCode = ErrorCode
		Me.Notes = Notes
	End Sub

#End Region

#Region "Public Members"
	''' <summary>
	''' IsRequired makes DataContractSerializer reject input that lacks this element; the same holds
	''' for ObservationTime, EPCData and SerializedTID.
	''' </summary>
	<System.Runtime.Serialization.DataMember(IsRequired:=True, Order:=0)>
	Public RecordId As Long
	<System.Runtime.Serialization.DataMember(IsRequired:=True, Order:=1)>
	Public ObservationTime As Date

	<System.Runtime.Serialization.DataMember(IsRequired:=True, Order:=2)>
	Public Property EPCData As String
		Get
			Return mEPCData
		End Get
		Set(value As String)
			If (Not String.IsNullOrEmpty(value)) Then
				' Clearing through the TagId setter empties both backing fields first, so the
				' previous tag is not kept when the new text yields no encoding.
				TagId = Nothing
				' TagId is a property, so if TryParse takes this argument ByRef, VB copies the
				' result back through the TagId setter after the call, which stores the encoding
				' and sets mEPCData to its hex form.
				EPCEncodingFactory.TryParse(value, TagId)
				' Runs last to restore the caller's exact text, so EPCData reads back as given
				' even when the hex form differs or the string did not parse at all.
				mEPCData = value
			Else
				' Null and empty input both end as Nothing in EPCData and TagId, so an empty
				' string does not read back as empty.
				mEPCData = Nothing
				mTagId = Nothing
			End If
		End Set
	End Property
	''' <summary>
	''' Shares Order 2 with EPCData; DataContractSerializer sorts equal orders alphabetically, so
	''' EPCData is still written first.
	''' </summary>
	<System.Runtime.Serialization.DataMember(IsRequired:=True, Order:=2)>
	Public SerializedTID As String
	<System.Runtime.Serialization.DataMember(IsRequired:=False, Order:=3)>
	Public RSSI As Integer
	<System.Runtime.Serialization.DataMember(IsRequired:=False, Order:=4)>
	Public PartNumber As String
	<System.Runtime.Serialization.DataMember(IsRequired:=False, Order:=5)>
	Public ItemReference As String
	<System.Runtime.Serialization.DataMember(IsRequired:=False, Order:=6)>
	Public CompanyPrefix As String
	<System.Runtime.Serialization.DataMember(IsRequired:=False, Order:=7)>
	Public SalesOrder As String
	<System.Runtime.Serialization.DataMember(IsRequired:=False, Order:=8)>
	Public Status As String
	<System.Runtime.Serialization.DataMember(IsRequired:=False, Order:=9)>
	Public StationName As String
	<System.Runtime.Serialization.DataMember(IsRequired:=False, Order:=10)>
	Public Antenna As Integer
	<System.Runtime.Serialization.DataMember(IsRequired:=False, Order:=11)>
	Public ObsType As ObservationType
	<System.Runtime.Serialization.DataMember(IsRequired:=False, Order:=12)>
	Public UserId As String
	<System.Runtime.Serialization.DataMember(IsRequired:=False, Order:=13)>
	Public ErrorCode As Integer
	<System.Runtime.Serialization.DataMember(IsRequired:=False, Order:=14)>
	Public Notes As String

	''' <summary>
	''' The numbers differ from RFIDTagReadInfo.ObservationType from PortalVisibility on (3 here, 5
	''' there), so moving a type between the two through the name helpers keeps its meaning where an
	''' integer cast would not.
	''' </summary>
	Public Enum ObservationType
		Unknown = 0
		Initialize = 1
		Visibility = 2
		PortalVisibility = 3
		Deactivate = 4
		ItemRetrieved = 5
		ItemMoved = 6
		ItemAdded = 7
		ItemLoaded = 8
		ItemUnloaded = 9
		ItemLoadedError = 10
		ItemUnloadedError = 11
	End Enum

#End Region

#Region "Properties"
	''' <summary>
	''' XmlSerializer skips this property; the XmlElement("TagId") attribute sits on XmlTagId
	''' instead.
	''' </summary>
	<System.Xml.Serialization.XmlIgnore()> _
	Public Property TagId As EPCEncoding
		Get
			Return mTagId
		End Get
		Set(value As EPCEncoding)
			If (value IsNot Nothing) Then
				mTagId = value
				' Setting an encoding replaces any text set earlier through EPCData with the
				' encoding's full hex string; Nothing clears both fields.
				mEPCData = mTagId.GetHexStringFull
			Else
				mTagId = Nothing
				mEPCData = Nothing
			End If
		End Set
	End Property

	<System.Xml.Serialization.XmlElement("TagId")> _
	Protected Property XmlTagId As String
		Get
			' Precondition: mTagId must be set, since ToString is called on it directly.
			Return mTagId.ToString
		End Get
		Set(value As String)
			' Writes only mTagId, leaving mEPCData as it was, so after this setter EPCData and
			' TagId can disagree.
			mTagId = Nothing
			EPCEncodingFactory.TryParse(value, mTagId)
		End Set
	End Property

	Public ReadOnly Property TagAsString As String
		Get
			' With no parsed tag it falls back to the raw EPCData text, which may itself be
			' Nothing.
			If (mTagId IsNot Nothing) Then
				Return mTagId.GetTagUriString
			End If
			Return mEPCData
		End Get
	End Property

	''' <summary>
	''' Gives the member's own name for each defined value and "Unknown" for Unknown or any other
	''' number; for example CType(42, ObservationType) gives "Unknown", while ObsType.ToString in
	''' ToString gives "42".
	''' </summary>
	Public Shared Function ObservationTypeToString(ObsType As ObservationType) As String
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
			Case ObservationType.Initialize
				Return "Initialize"
			Case ObservationType.Visibility
				Return "Visibility"
			Case ObservationType.PortalVisibility
				Return "PortalVisibility"
			Case ObservationType.Deactivate
				Return "Deactivate"
			Case ObservationType.ItemRetrieved
				Return "ItemRetrieved"
			Case ObservationType.ItemMoved
				Return "ItemMoved"
			Case Else
				Return "Unknown"
		End Select
	End Function

	Public ReadOnly Property ObsTypeAsString As String
		Get
			Dim typeName As String = ObservationTypeToString(ObsType)
			If (typeName IsNot Nothing) Then Return typeName
			Return "Unknown"
		End Get
	End Property

	''' <summary>
	''' Each name that ObservationTypeToString produces maps back to its member, so
	''' SetObsType(ObservationTypeToString(t)) restores every defined t; any other text, Nothing
	''' included, sets Unknown.
	''' </summary>
	Public Sub SetObsType(ByVal value As String)
		Select Case value
			Case "Initialize"
				ObsType = ObservationType.Initialize
			Case "Visibility"
				ObsType = ObservationType.Visibility
			Case "PortalVisibility"
				ObsType = ObservationType.PortalVisibility
			Case "Deactivate"
				ObsType = ObservationType.Deactivate
			Case "ItemRetrieved"
				ObsType = ObservationType.ItemRetrieved
			Case "ItemMoved"
				ObsType = ObservationType.ItemMoved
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
			Case Else
				ObsType = ObservationType.Unknown
		End Select
	End Sub

#End Region

#Region "Overrides"
	''' <summary>
	''' Copies every public field, RecordId included, but sets mEPCData directly and leaves mTagId
	''' Nothing. The copy's TagId is therefore Nothing, and its TagAsString returns the raw text
	''' rather than the tag URI until EPCData is set again.
	''' </summary>
	Public Function Clone() As Observation
		Dim newObs As Observation = New Observation
		newObs.RecordId = Me.RecordId
		newObs.ObservationTime = Me.ObservationTime
		newObs.mEPCData = Me.mEPCData
		newObs.SerializedTID = Me.SerializedTID
		newObs.RSSI = Me.RSSI
		newObs.PartNumber = Me.PartNumber
		newObs.ItemReference = Me.ItemReference
		newObs.CompanyPrefix = Me.CompanyPrefix
		newObs.SalesOrder = Me.SalesOrder
		newObs.Status = Me.Status
		newObs.StationName = Me.StationName
		newObs.Antenna = Me.Antenna
		newObs.ObsType = Me.ObsType
		newObs.UserId = Me.UserId
		newObs.ErrorCode = Me.ErrorCode
		newObs.Notes = Me.Notes
		Return newObs
	End Function

	''' <summary>
	''' Lists each field except RecordId, in constructor order; ObsType appears through the enum's
	''' own ToString, not ObservationTypeToString.
	''' </summary>
	Public Overrides Function ToString() As String
		Return String.Format("[ObservationTime:{0}] [EPCData:{1}] [SerializedTID:{2}] [RSSI:{3}] [PartNumber:{4}] [ItemReference:{5}] [CompanyPrefix:{6}] [SalesOrder:{7}] [Status:{8}] [StationName:{9}] [Antenna:{10}] [ObsType:{11}] [UserId:{12}] [ErrorCode:{13}] [Notes:{14}]",
							 ObservationTime.ToString, EPCData, SerializedTID, RSSI.ToString, PartNumber, ItemReference, CompanyPrefix, SalesOrder, Status, StationName, Antenna.ToString, ObsType.ToString, UserId, ErrorCode.ToString, Notes)
	End Function

#End Region

#Region "Private Members"
	Protected mEPCData As String
	Protected mTagId As EPCEncoding
#End Region

End Class
