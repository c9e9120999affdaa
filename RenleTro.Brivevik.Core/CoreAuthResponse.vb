' Carries the result of an authentication request: either a token, a station type and an antenna
' list, or an error code and message held by the CoreMessage base. ToString reports whichever one
' applies.
Imports System.Runtime.Serialization

<CLSCompliant(False)>
<DataContract()>
<Serializable()>
<DebuggerDisplay("{ToString(),nq}")>
Public Class CoreAuthResponse
    Inherits CoreMessage

    ''' <summary>
    ''' IsRequired makes DataContract deserialization fail when this member is missing from the
    ''' incoming data, and the same holds for all three members.
    ''' </summary>
    <DataMember(Order:=0, IsRequired:=True)>
    Public AuthToken As String

    <DataMember(Order:=1, IsRequired:=True)>
    Public StationType As String

    <DataMember(Order:=2, IsRequired:=True)>
    Public AntennaList As List(Of AntennaMaster)

    'Constructors
    Public Sub New()

    End Sub

    Public Sub New(ErrCode As ErrorCode, ErrMsg As String)
        MyBase.New(ErrCode, ErrMsg)
    End Sub

    Public Sub New(AuthToken As String, lstAntennas As List(Of AntennaMaster))
        Me.AuthToken = AuthToken
        Me.AntennaList = lstAntennas
    End Sub

    Public Overrides Function ToString() As String
        If Me.IsError Then
            Return String.Format("ErrCode: {0} - ErrMsg: {1}", Me.ErrCode, Me.ErrMsg)
        Else
            Return String.Format("Auth Token: {0} - Station Type: {1}",
                                 Me.AuthToken, Me.StationType)
        End If
    End Function
End Class
