' Message describing one label print job: asset identity, six label field values, the printer
' address, print and reprint flags, quantity and two dates. All of these are optional members of
' the data contract. Clone produces a separate instance with the same job data but fresh message
' status.
Imports System.Runtime.Serialization
Imports System.Xml.Serialization

<Serializable(), DataContract(), DebuggerDisplay("{ToString(),nq}")> _
Public Class LabelPrint : Inherits CoreMessage
    ''' <summary>
    ''' The data contract serializer writes base class members before derived ones, so Order 0 here
    ''' does not clash with the base CurrentTime.
    ''' </summary>
    <DataMember(IsRequired:=False, Order:=0)> Public RecordId As Long
    <DataMember(IsRequired:=False, Order:=1)> Public AssetId As String
    <DataMember(IsRequired:=False, Order:=2)> Public AssetType As Int16
    <DataMember(IsRequired:=False, Order:=3)> Public LabelField1Val As String
    <DataMember(IsRequired:=False, Order:=4)> Public LabelField2Val As String
    <DataMember(IsRequired:=False, Order:=5)> Public LabelField3Val As String
    <DataMember(IsRequired:=False, Order:=6)> Public LabelField4Val As String
    <DataMember(IsRequired:=False, Order:=7)> Public LabelField5Val As String
    <DataMember(IsRequired:=False, Order:=8)> Public LabelField6Val As String
    <DataMember(IsRequired:=False, Order:=9)> Public PrinterIPAddress As String
    <DataMember(IsRequired:=False, Order:=10)> Public PrintLabel As Boolean
    <DataMember(IsRequired:=False, Order:=11)> Public ReprintLabel As Boolean
    <DataMember(IsRequired:=False, Order:=12)> Public QtyToPrint As Int32
    <DataMember(IsRequired:=False, Order:=13)> Public OrigPrintDate As DateTime
    <DataMember(IsRequired:=False, Order:=14)> Public TimeStamp As DateTime

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal ErrCode As ErrorCode, ByVal ErrMsg As String)
        MyBase.New(ErrCode, ErrMsg)
    End Sub

    ''' <summary>
    ''' Copies only this class's fields. The new instance takes its CurrentTime, Success code and
    ''' empty ErrMsg from the base constructor, so error state is not carried over. For example,
    ''' cloning a job whose ErrCode is not Success gives a copy whose IsError is False. Strings are
    ''' shared, but since .NET strings are immutable, a change to one copy never shows in the other.
    ''' </summary>
    Public Function Clone() As LabelPrint

        Dim retVal As LabelPrint

        retVal = New LabelPrint


        With retVal
            .RecordId = Me.RecordId
            .AssetId = Me.AssetId
            .AssetType = Me.AssetType
            .LabelField1Val = Me.LabelField1Val
            .LabelField2Val = Me.LabelField2Val
            .LabelField3Val = Me.LabelField3Val
            .LabelField4Val = Me.LabelField4Val
            .LabelField5Val = Me.LabelField5Val
            .LabelField6Val = Me.LabelField6Val
            .PrinterIPAddress = Me.PrinterIPAddress
            .PrintLabel = Me.PrintLabel
            .ReprintLabel = Me.ReprintLabel
            .QtyToPrint = Me.QtyToPrint
            .OrigPrintDate = Me.OrigPrintDate
            .TimeStamp = Me.TimeStamp
        End With

        Return retVal

    End Function

End Class
