' Holds one customer sales order line as a serializable message: part, quantity, serial and status
' with their dates, plus the error code and message inherited from CoreMessage. An instance is
' built empty for deserialization, from an error, or from every field at once. Clone makes an
' independent copy.
Imports System.Runtime.Serialization

<Serializable()>
<DebuggerDisplay("{ToString(),nq}")>
<DataContract>
Public Class CustomerSalesOrder
    Inherits CoreMessage

    ''' <summary>
    ''' This member is optional, so a payload without it leaves the default 0. SalesOrderID and
    ''' PartNumber are the only required members in this class.
    ''' </summary>
    <DataMember(IsRequired:=False, Order:=0)>
    Public RecordId As Long

    <DataMember(IsRequired:=True, Order:=1)>
    Public SalesOrderID As String

    <DataMember(IsRequired:=True, Order:=2)>
    Public PartNumber As String

    <DataMember(IsRequired:=False, Order:=3)>
    Public Qty As Long

    <DataMember(IsRequired:=False, Order:=4)>
    Public ItemReference As String

    <DataMember(IsRequired:=False, Order:=5)>
    Public Description As String

    <DataMember(IsRequired:=False, Order:=6)>
    Public Serial As String

    <DataMember(IsRequired:=False, Order:=7)>
    Public Status As String

    ''' <summary>
    ''' A date that is left out of the payload or never assigned stays at Date.MinValue.
    ''' </summary>
    <DataMember(IsRequired:=False, Order:=8)>
    Public CompleteDate As Date

    <DataMember(IsRequired:=False, Order:=9)>
    Public Notes As String

    <DataMember(IsRequired:=False, Order:=10)>
    Public DateAdded As Date

    <DataMember(IsRequired:=False, Order:=11)>
    Public LastAccessed As Date

    Public Sub New()

    End Sub

    Public Sub New(ErrCode As ErrorCode, ErrMsg As String)
        MyBase.New(ErrCode, ErrMsg)
    End Sub

    Public Sub New(recordId As Long, SalesOrderID As String, PartNumber As String, Qty As Long,
                   ItemReference As String, Description As String, Serial As String, Status As String,
                   CompleteDate As Date, Notes As String, DateAdded As Date, LastAccessed As Date)
        Me.RecordId = recordId
        Me.SalesOrderID = SalesOrderID
        Me.PartNumber = PartNumber
        Me.Qty = Qty
        Me.ItemReference = ItemReference
        Me.Description = Description
        Me.Serial = Serial
        Me.Status = Status
        Me.CompleteDate = CompleteDate
        Me.Notes = Notes
        Me.DateAdded = DateAdded
        Me.LastAccessed = LastAccessed
    End Sub

    ''' <summary>
    ''' Copies each declared field into a new instance. Strings are immutable and dates are values,
    ''' so a later change to either object does not reach the other. The inherited error code and
    ''' message are not copied.
    ''' </summary>
    Public Function Clone() As CustomerSalesOrder
        Dim CustOrder As New CustomerSalesOrder
        CustOrder.RecordId = Me.RecordId
        CustOrder.SalesOrderID = Me.SalesOrderID
        CustOrder.PartNumber = Me.PartNumber
        CustOrder.Qty = Me.Qty
        CustOrder.ItemReference = Me.ItemReference
        CustOrder.Description = Me.Description
        CustOrder.Serial = Me.Serial
        CustOrder.Status = Me.Status
        CustOrder.CompleteDate = Me.CompleteDate
        CustOrder.Notes = Me.Notes
        CustOrder.DateAdded = Me.DateAdded
        CustOrder.LastAccessed = Me.LastAccessed

        Return CustOrder
    End Function
End Class
