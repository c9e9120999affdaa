' Stand-in for RenleTro.RFID.EPCglobal.LLRP's message classes: the LLRP messages LLRPControl sends and receives.
Namespace RenleTro.RFID.EPCglobal.LLRP

    Public Enum StatusCode As UShort
        M_Success = 0
        M_UnsupportedMessage = 109
    End Enum

    Public Enum GetReaderCapabilitiesRequestedData As Byte
        All = 0
    End Enum

    Public Enum GetReaderConfigRequestedData As Byte
        Identification = 1
    End Enum

    Public Class LLRPStatus
        Inherits Parameter

        Public Sub New(StatusCode As StatusCode, Optional ErrorDescription As String = "")
            MyBase.New(ParameterType.LLRPStatus)
            Me.StatusCode = StatusCode
            Me.ErrorDescription = ErrorDescription
        End Sub

        Public ReadOnly Property StatusCode As StatusCode
        Public ReadOnly Property ErrorDescription As String

        Public Overrides Function ToString() As String
            Return (StatusCode.ToString() & " " & ErrorDescription).Trim()
        End Function
    End Class

    <CLSCompliant(False)>
    Public MustInherit Class Message
        Public ReadOnly Property MessageID As UInteger

        Protected Sub New(MessageID As UInteger)
            Me.MessageID = MessageID
        End Sub

        ''' <summary>The reader's answer to this message; Nothing for a message it does not understand.</summary>
        Friend Overridable Function CreateResponse() As Message
            Return Nothing
        End Function

        Protected Overridable Function Parameters() As IEnumerable(Of Parameter)
            Return Enumerable.Empty(Of Parameter)()
        End Function

        Public Function GetXml() As String
            Return New XElement(Me.GetType().Name, New XAttribute("MessageID", MessageID), Parameters().Select(Function(P) P.ToXElement())).ToString(SaveOptions.DisableFormatting)
        End Function
    End Class

    <CLSCompliant(False)>
    Public Class ERROR_MESSAGE
        Inherits Message

        Public Sub New(LLRPStatus As LLRPStatus)
            MyBase.New(0)
            Me.LLRPStatus = LLRPStatus
        End Sub

        Public ReadOnly Property LLRPStatus As LLRPStatus
    End Class

    <CLSCompliant(False)>
    Public Class SET_READER_CONFIG
        Inherits Message

        Public ReadOnly Property ResetToFactoryDefault As Boolean
        Public ReadOnly Property SubParameters As New List(Of Parameter)

        Public Sub New(MessageID As UInteger, ResetToFactoryDefault As Boolean)
            MyBase.New(MessageID)
            Me.ResetToFactoryDefault = ResetToFactoryDefault
        End Sub

        Friend Overrides Function CreateResponse() As Message
            Return New SET_READER_CONFIG_RESPONSE(MessageID, New LLRPStatus(StatusCode.M_Success))
        End Function
    End Class

    <CLSCompliant(False)>
    Public Class SET_READER_CONFIG_RESPONSE
        Inherits Message

        Public Sub New(MessageID As UInteger, LLRPStatus As LLRPStatus)
            MyBase.New(MessageID)
            Me.LLRPStatus = LLRPStatus
        End Sub

        Public ReadOnly Property LLRPStatus As LLRPStatus
    End Class

    ''' <summary>Tag reports from the reader.</summary>
    <CLSCompliant(False)>
    Public Class RO_ACCESS_REPORT
        Inherits Message

        Public Sub New()
            MyBase.New(0)
        End Sub

        Public ReadOnly Property TagReportData As New List(Of TagReportData)

        Protected Overrides Function Parameters() As IEnumerable(Of Parameter)
            Return TagReportData
        End Function
    End Class

End Namespace
