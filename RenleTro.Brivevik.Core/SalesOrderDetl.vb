' Holds one detail line of a sales order: part, quantity, serial, shortage notes, an active flag
' and a timestamp. It is a serializable message that can also carry a CoreMessage error. It is
' built empty for deserialization, from an error, or from its values, and Clone returns a separate
' copy.
Imports System.Runtime.Serialization

<Serializable()>
<DebuggerDisplay("{ToString(),nq}")>
<DataContract>
Public Class SalesOrderDetl
    Inherits CoreMessage

    <DataMember(IsRequired:=False, Order:=0)>
    Public DtlRecordId As Long

    ''' <summary>
    ''' SalesOrderID and PartNumber are the only required members, so deserialization fails if
    ''' either is missing. All other members fall back to their defaults.
    ''' </summary>
    <DataMember(IsRequired:=True, Order:=1)>
    Public SalesOrderID As String

    <DataMember(IsRequired:=True, Order:=2)>
    Public PartNumber As String

    <DataMember(IsRequired:=False, Order:=3)>
    Public Qty As Long

    <DataMember(IsRequired:=False, Order:=4)>
    Public Description As String

    <DataMember(IsRequired:=False, Order:=5)>
    Public Serial As String

    <DataMember(IsRequired:=False, Order:=6)>
    Public ShortageNotes As String

    <DataMember(IsRequired:=False, Order:=7)>
    Public OfflineDate As Date

    <DataMember(IsRequired:=False, Order:=8)>
    Public Active As Boolean

    <DataMember(IsRequired:=False, Order:=9)>
    Public Notes As String

    <DataMember(IsRequired:=False, Order:=10)>
    Public TimeStamp As Date

    Public Sub New()

    End Sub

    Public Sub New(ErrCode As ErrorCode, ErrMsg As String)
        MyBase.New(ErrCode, ErrMsg)
    End Sub

    ''' <summary>
    ''' DateTime and Date are the same type in Visual Basic, so TimeStamp is assigned without any
    ''' conversion.
    ''' </summary>
    Public Sub New(DtlRecId As Long, SalesOrderID As String, PartNumber As String, Qty As Long, Description As String,
                   Serial As String, ShortageNotes As String, Active As Boolean, Notes As String, TimeStamp As DateTime)
        DtlRecordId = DtlRecId
        Me.SalesOrderID = SalesOrderID
        Me.PartNumber = PartNumber
        Me.Qty = Qty
        Me.Description = Description
        Me.Serial = Serial
        Me.ShortageNotes = ShortageNotes
        Me.Active = Active
        Me.Notes = Notes
        Me.TimeStamp = TimeStamp
    End Sub

    ''' <summary>
    ''' The copy is built through the parameterless constructor, so the inherited error fields are
    ''' not copied from this instance.
    ''' </summary>
    Public Function Clone() As SalesOrderDetl
        Dim SODetl As New SalesOrderDetl
        SODetl.DtlRecordId = Me.DtlRecordId
        SODetl.SalesOrderID = Me.SalesOrderID
        SODetl.PartNumber = Me.PartNumber
        SODetl.Qty = Me.Qty
        SODetl.Description = Me.Description
        SODetl.Serial = Me.Serial
        SODetl.ShortageNotes = Me.ShortageNotes
        SODetl.Active = Me.Active
        SODetl.Notes = Me.Notes
        SODetl.TimeStamp = Me.TimeStamp

        Return SODetl
    End Function
End Class
