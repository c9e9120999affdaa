' Returns a list of customer sales orders with a separately set count, or an error through the
' base constructor. Nothing here keeps the count equal to the list length.
Imports System.Runtime.Serialization

<CLSCompliant(False)>
<Serializable()>
<DataContract()>
Public Class CustomerSalesOrderListResp
    Inherits CoreMessage

    <DataMember(IsRequired:=True, Order:=0)>
    Public CustomerSalesOrderListCnt As Integer

    <DataMember(IsRequired:=True, Order:=1)>
    Public CustomerSalesOrderList As List(Of CustomerSalesOrder)

    Public Sub New()

    End Sub

    Public Sub New(ErrCode As ErrorCode, ErrMsg As String)
        MyBase.New(ErrCode, ErrMsg)
    End Sub
End Class
