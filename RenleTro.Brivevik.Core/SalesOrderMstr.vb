' Holds the header of a sales order: customer, asset quantity, completion date, status and
' timestamp. It is a serializable message that can also carry a CoreMessage error, and Clone
' copies it field by field.
Imports System.Runtime.Serialization

<Serializable()>
<DebuggerDisplay("{ToString(),nq}")>
<DataContract>
Public Class SalesOrderMstr
    Inherits CoreMessage

    <DataMember(IsRequired:=False, Order:=0)>
    Public RecordId As Long

    <DataMember(IsRequired:=True, Order:=1)>
    Public SalesOrderID As String

    <DataMember(IsRequired:=False, Order:=2)>
    Public CustomerName As String

    <DataMember(IsRequired:=False, Order:=3)>
    Public AssetQTY As Integer

    <DataMember(IsRequired:=False, Order:=4)>
    Public CompleteDate As Date

    <DataMember(IsRequired:=False, Order:=5)>
    Public Status As String

    <DataMember(IsRequired:=False, Order:=6)>
    Public TimeStamp As Date

    Public Sub New()

    End Sub

    Public Sub New(ErrCode As ErrorCode, ErrMsg As String)
        MyBase.New(ErrCode, ErrMsg)
    End Sub

    ''' <summary>
    ''' AssetQTY arrives as a Long but is stored as an Integer.
    ''' </summary>
    Public Sub New(RecId As Long, SalesOrderID As String, CustomerName As String, AssetQTY As Long,
                   CompleteDate As Date, Status As String, TimeStamp As DateTime)
        Me.RecordId = RecId
        Me.SalesOrderID = SalesOrderID
        Me.CustomerName = CustomerName
        ' CInt throws an OverflowException for values outside the Integer range. For example,
        ' 3,000,000,000 fails, and 2,147,483,647 is the largest value accepted.
        Me.AssetQTY = CInt(AssetQTY)
        Me.CompleteDate = CompleteDate
        Me.Status = Status
        Me.TimeStamp = TimeStamp
    End Sub

    ''' <summary>
    ''' Every declared field is copied. Strings are immutable and the other fields are values, so
    ''' changing a field on either object leaves the other unchanged.
    ''' </summary>
    Public Function Clone() As SalesOrderMstr
        Dim SOMstr As New SalesOrderMstr()
        SOMstr.RecordId = Me.RecordId
        SOMstr.SalesOrderID = Me.SalesOrderID
        SOMstr.CustomerName = Me.CustomerName
        SOMstr.AssetQTY = Me.AssetQTY
        SOMstr.CompleteDate = Me.CompleteDate
        SOMstr.Status = Me.Status
        SOMstr.TimeStamp = Me.TimeStamp
        Return SOMstr
    End Function

End Class
