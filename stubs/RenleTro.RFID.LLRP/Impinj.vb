' Stand-in for RenleTro.RFID.Impinj.LLRP, the Impinj extensions of the LLRP library: the custom messages and
' parameters LLRPControl uses, and the factories that make the connection decode them once registered.
Imports RenleTro.RFID.EPCglobal.LLRP

Namespace RenleTro.RFID.Impinj.LLRP

    Public Enum ImpinjInventorySearchType As UShort
        Reader_Selected = 0
        Single_Target = 1
        Dual_Target = 2
        Single_Target_With_Suppression = 3
    End Enum

    ''' <summary>Registers the Impinj custom parameters; until then the reader's Impinj parameters come as plain CustomParameter.</summary>
    Public NotInheritable Class ParameterFactory
        Private Sub New()
        End Sub

        Friend Shared Registered As Boolean

        Public Shared Sub Register()
            Registered = True
        End Sub
    End Class

    ''' <summary>Registers the Impinj custom messages; until then their responses cannot be read.</summary>
    Public NotInheritable Class MessageFactory
        Private Sub New()
        End Sub

        Friend Shared Registered As Boolean

        Public Shared Sub Register()
            Registered = True
        End Sub
    End Class

    Friend Module ImpinjVendor
        Public Const IMPINJ_VENDOR As UInteger = 25882
    End Module

    <CLSCompliant(False)>
    Public Class IMPINJ_ENABLE_EXTENSIONS
        Inherits Message

        Public Sub New(MessageID As UInteger)
            MyBase.New(MessageID)
        End Sub

        Friend Overrides Function CreateResponse() As Message
            If Not MessageFactory.Registered Then Return Nothing
            Return New IMPINJ_ENABLE_EXTENSIONS_RESPONSE(MessageID, New LLRPStatus(StatusCode.M_Success))
        End Function
    End Class

    <CLSCompliant(False)>
    Public Class IMPINJ_ENABLE_EXTENSIONS_RESPONSE
        Inherits Message

        Public Sub New(MessageID As UInteger, LLRPStatus As LLRPStatus)
            MyBase.New(MessageID)
            Me.LLRPStatus = LLRPStatus
        End Sub

        Public ReadOnly Property LLRPStatus As LLRPStatus
    End Class

    ''' <summary>Impinj parameter 29: the reader's serial number.</summary>
    Public Class ImpinjDetailedVersion
        Inherits CustomParameter

        Public Sub New(SerialNumber As String)
            MyBase.New(IMPINJ_VENDOR, 29)
            Me.SerialNumber = SerialNumber
        End Sub

        Public ReadOnly Property SerialNumber As String
    End Class

    Public Class ImpinjInventorySearchMode
        Inherits CustomParameter

        Public Sub New(InventorySearchMode As ImpinjInventorySearchType)
            MyBase.New(IMPINJ_VENDOR, 23)
            Me.InventorySearchMode = InventorySearchMode
        End Sub

        Public ReadOnly Property InventorySearchMode As ImpinjInventorySearchType
    End Class

    Public Class ImpinjTagReportContentSelector
        Inherits CustomParameter

        Public Sub New()
            MyBase.New(IMPINJ_VENDOR, 50)
        End Sub
    End Class

End Namespace
