' Returns a list of parts with a separately set count, or an error through the base constructor.
' The list stays Nothing until it is assigned.
Imports System.Runtime.Serialization

<CLSCompliant(False)>
<Serializable()>
<DataContract()>
Public Class PartListResp
    Inherits CoreMessage

    <DataMember(IsRequired:=True, Order:=0)>
    Public PartListCnt As Integer

    <DataMember(IsRequired:=True, Order:=1)>
    Public PartList As List(Of Part)

    Public Sub New()

    End Sub

    Public Sub New(ErrCode As ErrorCode, ErrMsg As String)
        MyBase.New(ErrCode, ErrMsg)
    End Sub
End Class
