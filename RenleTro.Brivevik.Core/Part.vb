' Describes a part by number, description, item reference and company, with its dates, as a
' serializable message that can also carry a CoreMessage error.
Imports System.Runtime.Serialization

<Serializable()>
<DebuggerDisplay("{ToString(),nq}")>
<DataContract>
Public Class Part
    Inherits CoreMessage

    <DataMember(IsRequired:=False, Order:=0)>
    Public RecordID As Long

    <DataMember(IsRequired:=False, Order:=1)>
    Public ItemReference As String

    <DataMember(IsRequired:=True, Order:=2)>
    Public PartNumber As String

    <DataMember(IsRequired:=False, Order:=3)>
    Public Description As String

    <DataMember(IsRequired:=False, Order:=4)>
    Public Company As String

    <DataMember(IsRequired:=False, Order:=5)>
    Public LastModified As Date

    <DataMember(IsRequired:=False, Order:=6)>
    Public CreateDate As Date

    Public Sub New()
    End Sub

    Public Sub New(ErrCode As ErrorCode, ErrMsg As String)
        MyBase.New(ErrCode, ErrMsg)
    End Sub

    ''' <summary>
    ''' RecordID, Company and both dates keep their defaults.
    ''' </summary>
    Public Sub New(partNumber As String, description As String, itemReference As String)
        Me.PartNumber = partNumber
        Me.Description = description
        Me.ItemReference = itemReference
    End Sub

    ''' <summary>
    ''' The &amp; operator treats a Nothing string as empty, so a part that has only a number gives
    ''' that number followed by a tab.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.PartNumber & vbTab & Me.Description
    End Function
End Class
