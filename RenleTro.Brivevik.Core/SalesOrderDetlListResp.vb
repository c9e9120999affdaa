' Returns a list of sales order detail lines with a separately set count, or an error through the
' base constructor. The count is not tied to the list length.
Imports System.Runtime.Serialization

<CLSCompliant(False)>
<Serializable()>
<DataContract()>
Public Class SalesOrderDetlListResp
    Inherits CoreMessage

    <DataMember(IsRequired:=True, Order:=0)>
    Public SalesOrderDetlListCnt As Integer

    <DataMember(IsRequired:=True, Order:=1)>
    Public SalesOrderDetlList As List(Of SalesOrderDetl)

    Public Sub New()

    End Sub

    Public Sub New(ErrCode As ErrorCode, ErrMsg As String)
        MyBase.New(ErrCode, ErrMsg)
    End Sub
End Class
