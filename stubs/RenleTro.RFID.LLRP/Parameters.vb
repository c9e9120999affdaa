' Stand-in for RenleTro.RFID.EPCglobal.LLRP's parameter classes: the LLRP parameters LLRPControl builds into its reader
' configuration and ROSpec, and those the reader sends in capabilities, identification, tag reports and events.
Namespace RenleTro.RFID.EPCglobal.LLRP

    ''' <summary>LLRP parameter type numbers.</summary>
    Public Enum ParameterType As UShort
        AntennaID = 1
        PeakRSSI = 6
        C1G2PC = 12
        EPC96 = 13
        AccessSpecID = 16
        GeneralDeviceCapabilities = 137
        ReceiveSensitivityTableEntry = 139
        LLRPCapabilities = 142
        RegulatoryCapabilities = 143
        UHFBandCapabilities = 144
        TransmitPowerLevelTableEntry = 145
        ROSpec = 177
        ROBoundarySpec = 178
        ROSpecStartTrigger = 179
        ROSpecStopTrigger = 182
        AISpec = 183
        AISpecStopTrigger = 184
        InventoryParameterSpec = 186
        Identification = 218
        AntennaConfiguration = 222
        RFReceiver = 223
        RFTransmitter = 224
        ROReportSpec = 237
        TagReportContentSelector = 238
        TagReportData = 240
        EPCData = 241
        ReaderEventNotificationSpec = 244
        EventNotificationState = 245
        ReaderEventNotificationData = 246
        ROSpecEvent = 249
        AISpecEvent = 254
        AntennaEvent = 255
        ConnectionAttemptEvent = 256
        ConnectionCloseEvent = 257
        LLRPStatus = 287
        C1G2LLRPCapabilities = 327
        C1G2InventoryCommand = 330
        C1G2RFControl = 335
        C1G2SingulationControl = 336
        C1G2EPCMemorySelector = 348
        Custom = 1023
    End Enum

    Public Enum IdentificationType As Byte
        MACAddress = 0
        EPC = 1
    End Enum

    ''' <summary>
    ''' Only Disabled is defined here, while LLRP also gives an ROSpec the states Inactive (1) and
    ''' Active (2).
    ''' </summary>
    Public Enum ROSpecState As Byte
        Disabled = 0
    End Enum

    ''' <summary>
    ''' Only Immediate is defined here, while LLRP also has the start triggers Null (0), Periodic
    ''' (2) and GPI (3).
    ''' </summary>
    Public Enum ROSpecStartTriggerType As Byte
        Immediate = 1
    End Enum

    ''' <summary>
    ''' Only Null is defined here, while LLRP also has the stop triggers Duration (1) and GPI with
    ''' timeout (2).
    ''' </summary>
    Public Enum ROSpecStopTriggerType As Byte
        Null = 0
    End Enum

    ''' <summary>
    ''' Only Null is defined here, while LLRP also has the AISpec stop triggers Duration (1), GPI
    ''' with timeout (2) and Tag observation (3).
    ''' </summary>
    Public Enum AISpecStopTriggerType As Byte
        Null = 0
    End Enum

    ''' <summary>
    ''' Only Class 1 Gen 2 is defined here, while LLRP also has Unspecified (0).
    ''' </summary>
    Public Enum AirProtocols As Byte
        EPCGlobalClass1Gen2 = 1
    End Enum

    ''' <summary>
    ''' Only this trigger is defined here, while LLRP also has None (0) and Upon N tags or end of
    ''' ROSpec (2), among others.
    ''' </summary>
    Public Enum ROReportTriggerType As Byte
        Upon_N_Tags_Or_End_Of_AISpec = 1
    End Enum

    Public Enum NotificationEventType As UShort
        ROSpecEvent = 2
        ReportBufferLevelWarningEvent = 3
        ReaderExceptionEvent = 5
        AISpecEvent = 7
        AntennaEvent = 9
    End Enum

    ''' <summary>
    ''' Only End_Of_ROSpec is defined here, while LLRP also reports the start (0) and the preemption
    ''' (2) of an ROSpec.
    ''' </summary>
    Public Enum ROSpecEventType As Byte
        End_Of_ROSpec = 1
    End Enum

    ''' <summary>
    ''' Only Success is defined here, while LLRP also has failure statuses 1 to 4 for a refused or
    ''' displaced connection.
    ''' </summary>
    Public Enum ConnectionAttemptStatusType As UShort
        Success = 0
    End Enum

    Public Class Parameter
        Public ReadOnly Property Type As ParameterType
        Public ReadOnly Property SubParameters As New List(Of Parameter)

        Protected Sub New(ParameterType As ParameterType)
            Me.Type = ParameterType
        End Sub

        Public Function GetXml() As String
            Return ToXElement().ToString(SaveOptions.DisableFormatting)
        End Function

        ''' <summary>
        ''' In this stub the XML holds only each parameter's class name and its nested
        ''' SubParameters, so field values such as Index, AntennaID or ROSpecID never appear;
        ''' EPCData alone adds its EPC. An LLRP library's XML form of a parameter carries its fields
        ''' as well.
        ''' </summary>
        Friend Overridable Function ToXElement() As XElement
            Return New XElement(Me.GetType().Name, SubParameters.Select(Function(P) P.ToXElement()))
        End Function

        Public Overrides Function ToString() As String
            Return Me.GetType().Name
        End Function
    End Class

    <CLSCompliant(False)>
    Public Class CustomParameter
        Inherits Parameter

        ''' <summary>
        ''' In this stub a custom parameter holds only the vendor and subtype, with no payload,
        ''' while an LLRP Custom parameter also carries the vendor's data after the subtype.
        ''' </summary>
        Public Sub New(VendorIdentifier As UInteger, ParameterSubtype As UInteger)
            MyBase.New(ParameterType.Custom)
            Me.VendorIdentifier = VendorIdentifier
            Me.ParameterSubtype = ParameterSubtype
        End Sub

        Public ReadOnly Property VendorIdentifier As UInteger
        Public ReadOnly Property ParameterSubtype As UInteger
    End Class

    ' ---- Reader capabilities and identification

    <CLSCompliant(False)>
    Public Class GeneralDeviceCapabilities
        Inherits Parameter

        Public Sub New(MaxNumberOfAntennaSupported As UShort, DeviceManufacturerName As UInteger, ModelName As UInteger, ReaderFirmwareVersion As String)
            MyBase.New(ParameterType.GeneralDeviceCapabilities)
            Me.MaxNumberOfAntennaSupported = MaxNumberOfAntennaSupported
            Me.DeviceManufacturerName = DeviceManufacturerName
            Me.ModelName = ModelName
            Me.ReaderFirmwareVersion = ReaderFirmwareVersion
        End Sub

        Public ReadOnly Property MaxNumberOfAntennaSupported As UShort
        Public ReadOnly Property DeviceManufacturerName As UInteger
        Public ReadOnly Property ModelName As UInteger
        Public ReadOnly Property ReaderFirmwareVersion As String
    End Class

    ''' <summary>ReceiveSensitivityValue is in dB above the reader's best sensitivity.</summary>
    <CLSCompliant(False)>
    Public Class ReceiveSensitivityTableEntry
        Inherits Parameter

        Public Sub New(Index As UShort, ReceiveSensitivityValue As Short)
            MyBase.New(ParameterType.ReceiveSensitivityTableEntry)
            Me.Index = Index
            Me.ReceiveSensitivityValue = ReceiveSensitivityValue
        End Sub

        Public ReadOnly Property Index As UShort
        Public ReadOnly Property ReceiveSensitivityValue As Short
    End Class

    Public Class RegulatoryCapabilities
        Inherits Parameter

        Public Sub New()
            MyBase.New(ParameterType.RegulatoryCapabilities)
        End Sub
    End Class

    Public Class UHFBandCapabilities
        Inherits Parameter

        Public Sub New()
            MyBase.New(ParameterType.UHFBandCapabilities)
        End Sub
    End Class

    ''' <summary>TransmitPowerValue is in dBm*100.</summary>
    <CLSCompliant(False)>
    Public Class TransmitPowerLevelTableEntry
        Inherits Parameter

        Public Sub New(Index As UShort, TransmitPowerValue As Short)
            MyBase.New(ParameterType.TransmitPowerLevelTableEntry)
            Me.Index = Index
            Me.TransmitPowerValue = TransmitPowerValue
        End Sub

        Public ReadOnly Property Index As UShort
        Public ReadOnly Property TransmitPowerValue As Short
    End Class

    Public Class C1G2LLRPCapabilities
        Inherits Parameter

        Public Sub New()
            MyBase.New(ParameterType.C1G2LLRPCapabilities)
        End Sub
    End Class

    Public Class Identification
        Inherits Parameter

        Public Sub New(IDType As IdentificationType, ReaderID As IEnumerable(Of Byte))
            MyBase.New(ParameterType.Identification)
            Me.IDType = IDType
            Me.ReaderID = New List(Of Byte)(ReaderID)
        End Sub

        Public ReadOnly Property IDType As IdentificationType
        Public ReadOnly Property ReaderID As List(Of Byte)
    End Class

    ' ---- Reader configuration

    Public Class ReaderEventNotificationSpec
        Inherits Parameter

        Public Sub New()
            MyBase.New(ParameterType.ReaderEventNotificationSpec)
        End Sub

        Public ReadOnly Property EventNotificationState As New List(Of EventNotificationState)
    End Class

    Public Class EventNotificationState
        Inherits Parameter

        Public Sub New(EventType As NotificationEventType, NotificationState As Boolean)
            MyBase.New(ParameterType.EventNotificationState)
            Me.EventType = EventType
            Me.NotificationState = NotificationState
        End Sub

        Public ReadOnly Property EventType As NotificationEventType
        Public ReadOnly Property NotificationState As Boolean
    End Class

    <CLSCompliant(False)>
    Public Class AntennaConfiguration
        Inherits Parameter

        Public Sub New(AntennaID As UShort)
            MyBase.New(ParameterType.AntennaConfiguration)
            Me.AntennaID = AntennaID
        End Sub

        Public ReadOnly Property AntennaID As UShort
        Public ReadOnly Property RFReceiver As New List(Of RFReceiver)
        Public ReadOnly Property RFTransmitter As New List(Of RFTransmitter)
        Public ReadOnly Property AirProtocolInventoryCommandSettings As New List(Of Parameter)
    End Class

    <CLSCompliant(False)>
    Public Class RFReceiver
        Inherits Parameter

        Public Sub New(ReceiverSensitivity As UShort)
            MyBase.New(ParameterType.RFReceiver)
            Me.ReceiverSensitivity = ReceiverSensitivity
        End Sub

        ''' <summary>An index into the receive sensitivity table.</summary>
        Public ReadOnly Property ReceiverSensitivity As UShort
    End Class

    <CLSCompliant(False)>
    Public Class RFTransmitter
        Inherits Parameter

        Public Sub New(HopTableID As UShort, ChannelIndex As UShort, TransmitPower As UShort)
            MyBase.New(ParameterType.RFTransmitter)
            Me.HopTableID = HopTableID
            Me.ChannelIndex = ChannelIndex
            Me.TransmitPower = TransmitPower
        End Sub

        Public ReadOnly Property HopTableID As UShort
        Public ReadOnly Property ChannelIndex As UShort
        ''' <summary>An index into the transmit power table.</summary>
        Public ReadOnly Property TransmitPower As UShort
    End Class

    Public Class C1G2InventoryCommand
        Inherits Parameter

        Public Sub New(TagInventoryStateAware As Boolean)
            MyBase.New(ParameterType.C1G2InventoryCommand)
            Me.TagInventoryStateAware = TagInventoryStateAware
        End Sub

        Public ReadOnly Property TagInventoryStateAware As Boolean
    End Class

    <CLSCompliant(False)>
    Public Class C1G2RFControl
        Inherits Parameter

        Public Sub New(ModeIndex As UShort, Tari As UShort)
            MyBase.New(ParameterType.C1G2RFControl)
            Me.ModeIndex = ModeIndex
            Me.Tari = Tari
        End Sub

        Public ReadOnly Property ModeIndex As UShort
        Public ReadOnly Property Tari As UShort
    End Class

    <CLSCompliant(False)>
    Public Class C1G2SingulationControl
        Inherits Parameter

        Public Sub New(Session As Byte, TagPopulation As UShort, TagTransitTime As UInteger)
            MyBase.New(ParameterType.C1G2SingulationControl)
            Me.Session = Session
            Me.TagPopulation = TagPopulation
            Me.TagTransitTime = TagTransitTime
        End Sub

        Public ReadOnly Property Session As Byte
        Public ReadOnly Property TagPopulation As UShort
        Public ReadOnly Property TagTransitTime As UInteger
    End Class

    ' ---- ROSpec

    <CLSCompliant(False)>
    Public Class ROSpec
        Inherits Parameter

        Public Sub New(ROSpecID As UInteger, Priority As Byte, CurrentState As ROSpecState)
            MyBase.New(ParameterType.ROSpec)
            Me.ROSpecID = ROSpecID
            Me.Priority = Priority
            Me.CurrentState = CurrentState
        End Sub

        Public ReadOnly Property ROSpecID As UInteger
        Public ReadOnly Property Priority As Byte
        Public ReadOnly Property CurrentState As ROSpecState
    End Class

    Public Class ROBoundarySpec
        Inherits Parameter

        Public Sub New()
            MyBase.New(ParameterType.ROBoundarySpec)
        End Sub

        Public ROSpecStartTrigger As ROSpecStartTrigger
        Public ROSpecStopTrigger As ROSpecStopTrigger
    End Class

    Public Class ROSpecStartTrigger
        Inherits Parameter

        Public Sub New(ROSpecStartTriggerType As ROSpecStartTriggerType)
            MyBase.New(ParameterType.ROSpecStartTrigger)
            Me.ROSpecStartTriggerType = ROSpecStartTriggerType
        End Sub

        Public ReadOnly Property ROSpecStartTriggerType As ROSpecStartTriggerType
    End Class

    <CLSCompliant(False)>
    Public Class ROSpecStopTrigger
        Inherits Parameter

        Public Sub New(ROSpecStopTriggerType As ROSpecStopTriggerType, DurationTriggerValue As UInteger)
            MyBase.New(ParameterType.ROSpecStopTrigger)
            Me.ROSpecStopTriggerType = ROSpecStopTriggerType
            Me.DurationTriggerValue = DurationTriggerValue
        End Sub

        Public ReadOnly Property ROSpecStopTriggerType As ROSpecStopTriggerType
        Public ReadOnly Property DurationTriggerValue As UInteger
    End Class

    <CLSCompliant(False)>
    Public Class AISpec
        Inherits Parameter

        Public Sub New()
            MyBase.New(ParameterType.AISpec)
        End Sub

        ''' <summary>Antenna 0 means every antenna.</summary>
        Public ReadOnly Property AntennaIDs As New List(Of UShort)
    End Class

    <CLSCompliant(False)>
    Public Class AISpecStopTrigger
        Inherits Parameter

        Public Sub New(AISpecStopTriggerType As AISpecStopTriggerType, DurationTrigger As UInteger)
            MyBase.New(ParameterType.AISpecStopTrigger)
            Me.AISpecStopTriggerType = AISpecStopTriggerType
            Me.DurationTrigger = DurationTrigger
        End Sub

        Public ReadOnly Property AISpecStopTriggerType As AISpecStopTriggerType
        Public ReadOnly Property DurationTrigger As UInteger
    End Class

    <CLSCompliant(False)>
    Public Class InventoryParameterSpec
        Inherits Parameter

        Public Sub New(InventoryParameterSpecID As UShort, ProtocolID As AirProtocols)
            MyBase.New(ParameterType.InventoryParameterSpec)
            Me.InventoryParameterSpecID = InventoryParameterSpecID
            Me.ProtocolID = ProtocolID
        End Sub

        Public ReadOnly Property InventoryParameterSpecID As UShort
        Public ReadOnly Property ProtocolID As AirProtocols
    End Class

    <CLSCompliant(False)>
    Public Class ROReportSpec
        Inherits Parameter

        Public Sub New(ROReportTrigger As ROReportTriggerType, N As UShort)
            MyBase.New(ParameterType.ROReportSpec)
            Me.ROReportTrigger = ROReportTrigger
            Me.N = N
        End Sub

        Public ReadOnly Property ROReportTrigger As ROReportTriggerType
        Public ReadOnly Property N As UShort
    End Class

    Public Class TagReportContentSelector
        Inherits Parameter

        Public Sub New()
            MyBase.New(ParameterType.TagReportContentSelector)
        End Sub

        Public EnableROSpecID As Boolean
        Public EnableSpecIndex As Boolean
        Public EnableInventoryParameterSpecID As Boolean
        Public EnableAntennaID As Boolean
        Public EnableChannelIndex As Boolean
        Public EnablePeakRSSI As Boolean
        Public EnableFirstSeenTimestamp As Boolean
        Public EnableLastSeenTimestamp As Boolean
        Public EnableTagSeenCount As Boolean
        Public EnableAccessSpecID As Boolean
    End Class

    Public Class C1G2EPCMemorySelector
        Inherits Parameter

        Public Sub New(EnableCRC As Boolean, EnablePCBits As Boolean)
            MyBase.New(ParameterType.C1G2EPCMemorySelector)
            Me.EnableCRC = EnableCRC
            Me.EnablePCBits = EnablePCBits
        End Sub

        Public ReadOnly Property EnableCRC As Boolean
        Public ReadOnly Property EnablePCBits As Boolean
    End Class

    ' ---- Tag reports

    Public Class TagReportData
        Inherits Parameter

        Public Sub New()
            MyBase.New(ParameterType.TagReportData)
        End Sub
    End Class

    ''' <summary>A 96-bit EPC.</summary>
    <CLSCompliant(False)>
    Public Class EPC96
        Inherits EPCData

        Public Sub New(EPCAsWords As UShort())
            MyBase.New(ParameterType.EPC96, EPCAsWords)
        End Sub
    End Class

    ''' <summary>An EPC of any other length.</summary>
    <CLSCompliant(False)>
    Public Class EPCData
        Inherits Parameter

        Public Sub New(EPCAsWords As UShort())
            Me.New(ParameterType.EPCData, EPCAsWords)
        End Sub

        Protected Sub New(Type As ParameterType, EPCAsWords As UShort())
            MyBase.New(Type)
            Me.EPCAsWords = EPCAsWords
        End Sub

        Public ReadOnly Property EPCAsWords As UShort()

        Friend Overrides Function ToXElement() As XElement
            Return New XElement(Me.GetType().Name, New XAttribute("EPC", String.Concat(EPCAsWords.Select(Function(W) W.ToString("X4")))))
        End Function
    End Class

    <CLSCompliant(False)>
    Public Class AntennaID
        Inherits Parameter

        Public Sub New(AntennaID As UShort)
            MyBase.New(ParameterType.AntennaID)
            Me.AntennaID = AntennaID
        End Sub

        Public ReadOnly Property AntennaID As UShort
    End Class

    Public Class PeakRSSI
        Inherits Parameter

        Public Sub New(PeakRSSI As SByte)
            MyBase.New(ParameterType.PeakRSSI)
            Me.PeakRSSI = PeakRSSI
        End Sub

        Public ReadOnly Property PeakRSSI As SByte
    End Class

    <CLSCompliant(False)>
    Public Class C1G2PC
        Inherits Parameter

        Public Sub New(PCBits As UShort)
            MyBase.New(ParameterType.C1G2PC)
            Me.PCBits = PCBits
        End Sub

        Public ReadOnly Property PCBits As UShort
    End Class

    <CLSCompliant(False)>
    Public Class AccessSpecID
        Inherits Parameter

        Public Sub New(AccessSpecID As UInteger)
            MyBase.New(ParameterType.AccessSpecID)
            Me.AccessSpecID = AccessSpecID
        End Sub

        Public ReadOnly Property AccessSpecID As UInteger
    End Class

    ' ---- Reader events

    Public Class ReaderEventNotificationData
        Inherits Parameter

        ''' <summary>
        ''' In this stub the event data holds only the given events, with no timestamp, while LLRP's
        ''' ReaderEventNotificationData always begins with a UTC timestamp or an uptime.
        ''' </summary>
        Public Sub New(ParamArray Events As Parameter())
            MyBase.New(ParameterType.ReaderEventNotificationData)
            SubParameters.AddRange(Events)
        End Sub
    End Class

    <CLSCompliant(False)>
    Public Class ROSpecEvent
        Inherits Parameter

        Public Sub New(EventType As ROSpecEventType, ROSpecID As UInteger, PreemptingROSpecID As UInteger)
            MyBase.New(ParameterType.ROSpecEvent)
            Me.EventType = EventType
            Me.ROSpecID = ROSpecID
            Me.PreemptingROSpecID = PreemptingROSpecID
        End Sub

        Public ReadOnly Property EventType As ROSpecEventType
        Public ReadOnly Property ROSpecID As UInteger
        Public ReadOnly Property PreemptingROSpecID As UInteger
    End Class

    <CLSCompliant(False)>
    Public Class AntennaEvent
        Inherits Parameter

        Public Sub New(EventType As Byte, AntennaID As UShort)
            MyBase.New(ParameterType.AntennaEvent)
            Me.EventType = EventType
            Me.AntennaID = AntennaID
        End Sub

        ''' <summary>0 disconnected, 1 connected.</summary>
        Public ReadOnly Property EventType As Byte
        Public ReadOnly Property AntennaID As UShort
    End Class

    Public Class ConnectionAttemptEvent
        Inherits Parameter

        Public Sub New(Status As ConnectionAttemptStatusType)
            MyBase.New(ParameterType.ConnectionAttemptEvent)
            Me.Status = Status
        End Sub

        Public ReadOnly Property Status As ConnectionAttemptStatusType
    End Class

    Public Class ConnectionCloseEvent
        Inherits Parameter

        Public Sub New()
            MyBase.New(ParameterType.ConnectionCloseEvent)
        End Sub
    End Class

End Namespace
