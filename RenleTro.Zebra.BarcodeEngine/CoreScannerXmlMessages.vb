' Maps the XML messages exchanged with the CoreScanner driver onto classes that XmlSerializer can
' read or write. Replies rooted at outArgs (device topology, barcode events, plug-and-play events)
' deserialize through an arg-xml wrapper into nested payload classes, mirroring the element
' nesting. Requests rooted at inArgs are either serialized directly or, in several command
' classes, built by GetXml filling numbered placeholders of a resource template with
' String.Format. In those GetXml calls, the argument order must match the template's placeholder
' order. After deserialization, BarcodeScanData turns its hex-coded label into text and its
' numeric type into an enum value.
Imports System.Timers
Imports System.ComponentModel
Imports System.Reflection
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO


''' ----------------------------------------------------------------------------------------------------------------------------------
''' <summary>
''' contains the first data tier when the IBScannerGetDeviceTopology function is not passed a specifc scanner Id number.
''' </summary>
''' <remarks></remarks>
''' ----------------------------------------------------------------------------------------------------------------------------------
<XmlRoot("outArgs")>
Public Class ScannerTopology
  ''' <summary>
  ''' Binds the arg-xml child of outArgs, so a topology reply is read along the path outArgs, then
  ''' arg-xml, then scanners.
  ''' </summary>
  <XmlElement("arg-xml")>
  Public FirstTier As ScannerData
  Public Sub New()
  End Sub
End Class

''' ----------------------------------------------------------------------------------------------------------------------------------
''' <summary>
''' conatins scanners data
''' </summary>
''' <remarks></remarks>
''' ----------------------------------------------------------------------------------------------------------------------------------
<XmlRoot(ElementName:="arg-xml")>
Public Class ScannerData
  ''' <summary>
  ''' Has no XML attribute, so the field name itself is the element name; renaming it stops the
  ''' scanners element from being read.
  ''' </summary>
  Public scanners As ScannersList
  Public Sub New()
  End Sub
End Class

''' ----------------------------------------------------------------------------------------------------------------------------------
''' <summary>
''' <para>triggered by EVENT_BARCODE, EVENT_IMAGE, EVENT_VIDEO, and EVENT_MISC_DATA event types.</para>
''' <para>CoreScanner Drive Programmer's Guide</para>
''' </summary>
''' <remarks></remarks>
''' ----------------------------------------------------------------------------------------------------------------------------------
<Serializable()>
<XmlRoot("outArgs")>
Public Class BarCodeDataEvent

  ''' <summary>
  ''' Has no attribute, so it is read from a scannerID element directly under outArgs, beside
  ''' arg-xml.
  ''' </summary>
  Public scannerID As Integer
  <XmlElement("arg-xml")>
  Public Data As BarcodeData

End Class

''' ----------------------------------------------------------------------------------------------------------------------------------
''' <summary>
''' barcode data
''' </summary>
''' <remarks></remarks>
''' ----------------------------------------------------------------------------------------------------------------------------------
<Serializable()>
<XmlRoot(ElementName:="arg-xml")>
Public Class BarcodeData
  ''' <summary>
  ''' Each field below it is read from the scandata child element of the same name, so the field
  ''' names must keep matching the driver's element names.
  ''' </summary>
  <XmlElement("scandata")>
  Public scandata As BarcodeScanData
End Class


<Serializable()>
<XmlRoot("scandata")>
Public Class BarcodeScanData
  Public modelnumber As String
  Public serialnumber As String
  Public GUID As String
  Public datatype As Integer
  Public datalabel As String
  Public rawdata As String

  ''' <summary>
  ''' Decodes datalabel, a space-separated list of hex character codes, by parsing each token in
  ''' base 16 and appending that character; for example "41 42 43" gives "ABC". Decoding stops at
  ''' the first empty token, so a leading space yields an empty string and anything after a double
  ''' space is dropped.
  ''' </summary>
  Public Function BarcodeData() As String
    Dim str As String = ""
    For Each token As String In datalabel.Split(" "c)
      If (String.IsNullOrEmpty(token)) Then
        Exit For

      End If

      ' Rebuilds the string once per token; ChrW accepts codes up to FFFF.
      str = str & ChrW(Convert.ToInt32(token, 16))
    Next

    Return str
  End Function


  ''' ------------------------------------------------------------------------------------------------------------------------------
  ''' <summary>
  ''' verifies that the barcode type is known to the SDK
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  ''' ------------------------------------------------------------------------------------------------------------------------------
  Public Function BarcodeType() As BarcodeDataType
    ' Any number that is not a named member of BarcodeDataType returns Unknown, so callers never
    ' receive an unnamed enum value.
    If [Enum].IsDefined(GetType(BarcodeDataType), datatype) = True Then

      Return CType(datatype, BarcodeDataType)
    End If

    Return BarcodeDataType.Unknown

  End Function

End Class

''' ----------------------------------------------------------------------------------------------------------------------------------
''' <summary>
''' contains scanner data
''' </summary>
''' <remarks></remarks>
''' ----------------------------------------------------------------------------------------------------------------------------------
<XmlRoot("scanners")>
Public Class ScannersList
  Inherits List(Of Scanner)
End Class    'ScannersList


''' ----------------------------------------------------------------------------------------------------------------------------------
''' <summary>
''' Triggered when the following type assigned to the pnpNotice variable is found after calling  [37] EVENT_PNP (IBScannerSubscribeForEvents)
''' </summary>
''' <remarks></remarks>
''' ----------------------------------------------------------------------------------------------------------------------------------
<Serializable()>
<XmlRoot("outArgs")>
Public Class ScannerPNPEvent
  ''' <summary>
  ''' Binds the arg-xml child of outArgs; the scanners and status elements are read from inside it.
  ''' </summary>
  <XmlElement("arg-xml")>
  Public EventData As ScannerPNPArguments

End Class   'ScannerPNPEvent


''' <summary>
''' scanner pnp data
''' </summary>
''' <remarks></remarks>
<Serializable()>
<XmlRoot("arg-xml")>
Public Class ScannerPNPArguments
  ''' <summary>
  ''' Expects a scanners wrapper element holding one scanner element per device; an absent wrapper
  ''' leaves the list unset.
  ''' </summary>
  <XmlArray("scanners")>
  <XmlArrayItem("scanner")>
  Public scanners As List(Of Scanner)
  Public status As Integer

#Region " READONLY PROPETIES "

  ''' ------------------------------------------------------------------------------------------------------------------------------
  ''' <summary>
  ''' denotes the current connection state of the scanner
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  ''' ------------------------------------------------------------------------------------------------------------------------------
  <XmlIgnore()>
  Public ReadOnly Property IsConnected() As Boolean
    Get

      ' Only a status of 1 counts as connected; 0 or any other code gives False.
      Return status = 1

    End Get
  End Property

#End Region


End Class   'ScannerPNPArguments

''' <summary>
''' xml formatted command used by the SDK to request a scanner topology.
''' </summary>
''' <remarks></remarks>
<XmlRoot("inArgs")>
Public Class CMDGetDeviceTopology

  Public Function GetXml() As String

    ' Returns the stored request text unchanged, because a topology request takes no scanner ID or
    ' other arguments.
    Return My.Resources.CMDGetDeviceTopology

  End Function

End Class   'CMDGetDeviceTopology


''' <summary>
''' wrapper for command data register for event notification messages.
''' </summary>
''' <remarks></remarks>
<XmlRoot("inArgs")>
Public Class CMDRegisterForEvents
  ''' <summary>
  ''' Serializes as a cmdArgs element holding one arg-int element per entry, in list order; entries
  ''' are strings, so each value is written exactly as given.
  ''' </summary>
  <XmlArray("cmdArgs")>
  <XmlArrayItem("arg-int")>
  Public cmdArgs As List(Of String)
End Class


#Region "WARNING!!!!! PERMANENNTLY CHANGES THE CONFIGURATION OF THE DEVICE"

''' ----------------------------------------------------------------------------------------------------------------------------------
''' <summary>
''' also used to send command strings to the scanner.
''' </summary>
''' <remarks></remarks>
''' ----------------------------------------------------------------------------------------------------------------------------------
<XmlRoot(ElementName:="inArgs")>
Public Class CMDScannerID
  ''' <summary>
  ''' Written as a scannerID element directly under inArgs when the object is serialized.
  ''' </summary>
  <XmlElement("scannerID")>
  Public scannerID As Integer   ' Scanner ID for which we want to send the command

  Public Sub New()
  End Sub

  ''' <summary>
  ''' The parameter differs from the field only by case, so Me is what selects the field here.
  ''' </summary>
  Public Sub New(ByVal ScannerID As Integer)
    Me.scannerID = ScannerID

  End Sub

End Class   'CMDScannerID


''' ----------------------------------------------------------------------------------------------------------------------------------
''' <summary>
''' command addresses to the con figuration screen of a specific scanner
''' </summary>
''' <remarks></remarks>
''' ----------------------------------------------------------------------------------------------------------------------------------
Public Class CMDSetAction

  Public scannerID As Integer
  ''' <summary>
  ''' Written as arg-int when serialized, while GetXml sends the numeric value of the enum instead.
  ''' </summary>
  <XmlElement("arg-int")>
  Public Action As ActionCommand

  Public Sub New()
  End Sub

  Public Sub New(ByVal ScannerId As Integer, ByVal Action As ActionCommand)
    Me.scannerID = ScannerId
    Me.Action = Action

  End Sub

  Public Function GetXml() As String
    ' Fills placeholder 0 with the scanner ID and placeholder 1 with the action's integer value.
    Return String.Format(My.Resources.CMDSetAction, scannerID, CInt(Action))

  End Function
End Class


#End Region


#Region "  FILE GENERATION "

Public Class CMDGetPairingBarcode


  ''' <summary>
  ''' The member values are the numeric protocol codes written into the pairing-barcode request.
  ''' </summary>
  Public Enum Protocol
    Legacy = &H1
    SerialPortProfile_SPP = &HE
    HumanInterfaceDevice_HID = &H11
    SSIBTClassic_NonDiscoverable = &H16
    SSI_BT_LE = &H17
    SSI_BT_wMFi_iOS_Support = &H13
  End Enum

  Public Enum DefaultOption
    NotApplicaple = &H0
    SetFactoryDefaults = &H1
    RestoreFactoryDefaults = &H2
  End Enum

  ' // ImageSize defines the number of times Scale enlarges image pixels
  ' // by a factor of "ScaleMultiplier".
  Public Enum ImageSize
    Small = &H1
    Medium = &H2
    Large = &H3
  End Enum

  ''' <summary>
  ''' Sent as placeholder 0 of the pairing-barcode template, alongside the chosen ImageSize.
  ''' </summary>
  Private Const nScaleMultiplier As Integer = 3

  Public prot As CMDGetPairingBarcode.Protocol
  Public dOption As CMDGetPairingBarcode.DefaultOption
  Public size As CMDGetPairingBarcode.ImageSize

  Public Sub New()
  End Sub

  Public Sub New(ByVal prot As CMDGetPairingBarcode.Protocol, ByVal dOption As CMDGetPairingBarcode.DefaultOption, ByVal size As CMDGetPairingBarcode.ImageSize)

    Me.prot = prot
    Me.dOption = dOption
    Me.size = size
  End Sub

  Public Function GetXml() As String
    ' Fills placeholders in the order multiplier, protocol, default option, size; for example
    ' SerialPortProfile_SPP, SetFactoryDefaults and Medium give the arguments 3, 14, 1 and 2.
    Return String.Format(My.Resources.CMDGetPairingBarcode, nScaleMultiplier, CInt(prot), CInt(dOption), CInt(size))
  End Function
End Class   'CMDGetPairingBarcode


#End Region


Public Class CMDDeviceSwitchHostMode
  ''' <summary>
  ''' Each constant is the host-mode code string sent to the scanner for the matching USBHostMode
  ''' value.
  ''' </summary>
  Public Const USB_IBMHID As String = "XUA-45001-1"
  Public Const USB_IBMTT As String = "XUA-45001-2"
  Public Const USB_HIDKB As String = "XUA-45001-3"
  Public Const USB_OPOS As String = "XUA-45001-8"
  Public Const USB_SNAPIwImaging As String = "XUA-45001-9"
  Public Const USB_SNAPINoImaging As String = "XUA-45001-10"
  Public Const USB_CDCSerialEmulation As String = "XUA-45001-11"

  Public scannerID As Integer
  <XmlElement("arg-string")>
  Public HostMode As String
  ''' <summary>
  ''' Both boolean fields share the arg-bool element name, so when serialized only their declaration
  ''' order tells them apart; SilentSwitch must stay ahead of PermChange.
  ''' </summary>
  <XmlElement("arg-bool")>
  Public SilentSwitch As Boolean
  <XmlElement("arg-bool")>
  Public PermChange As Boolean

  Public Sub New()
  End Sub

  Public Sub New(ByVal ScannerId As Integer, ByVal newHostMode As USBHostMode, ByVal Silent As Boolean, ByVal Permanent As Boolean)
    Me.scannerID = ScannerId
    ' Stores the translated code string, not the enum value, so HostMode always holds one of the
    ' constants above.
    HostMode = GetHostModeCode(newHostMode)
    SilentSwitch = Silent
    PermChange = Permanent
  End Sub


  Private Function GetHostModeCode(ByVal m As USBHostMode) As String
    Select Case m
      Case USBHostMode.USB_IBMHID : Return USB_IBMHID
      Case USBHostMode.USB_IBMTT : Return USB_IBMTT
      Case USBHostMode.USB_HIDKB : Return USB_HIDKB
      Case USBHostMode.USB_OPOS : Return USB_OPOS
      Case USBHostMode.USB_SNAPIwImaging : Return USB_SNAPIwImaging
      Case USBHostMode.USB_SNAPINoImaging : Return USB_SNAPINoImaging
      Case USBHostMode.USB_CDCSerialEmulation : Return USB_CDCSerialEmulation
      ' Any USBHostMode value without its own case falls back to the SNAPI mode without imaging.
      Case Else : Return USB_SNAPINoImaging

    End Select
  End Function

  Public Function GetXml() As String
    ' The booleans are formatted as the text True or False, and the template receives them in the
    ' order scanner ID, host mode, silent, permanent.
    Return String.Format(My.Resources.CMDDeviceSwitchHostMode, scannerID, HostMode, SilentSwitch, PermChange)
  End Function

End Class

Friend Class ILLicenseModule
  Public Sub New()
  End Sub
End Class
