' Reply carrying a list of LabelPrint items and a separate count. Neither constructor fills them,
' so the list starts as Nothing and the count is never synced to it.
Imports System.Runtime.Serialization
Imports System.Xml.Serialization
<Serializable(), DataContract(), CLSCompliant(False)> _
Public Class LabelPrintListResp : Inherits CoreMessage

    <DataMember(IsRequired:=True, Order:=0)> Public PrintLabelList As List(Of LabelPrint)
    <DataMember(IsRequired:=True, Order:=1)> Public PrintLabelCnt As Int32

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal ErrCode As ErrorCode, ByVal ErrMsg As String)
        MyBase.New(ErrCode, ErrMsg)
    End Sub

End Class
