' Has the same shape as CoreAuthResponse, but the antenna data travels as one string instead of a
' list of AntennaMaster records. ToString uses the base IsError flag to choose between the error
' text and the token text.
Imports System.Runtime.Serialization

<CLSCompliant(False)>
<DataContract()>
<Serializable()>
<DebuggerDisplay("{ToString(),nq}")>
Public Class CoreAuthResponseDorado
    Inherits CoreMessage

    <DataMember(Order:=0, IsRequired:=True)>
    Public AuthToken As String

    <DataMember(Order:=1, IsRequired:=True)>
    Public StationType As String

    ''' <summary>
    ''' This is kept as raw text: nothing in this class parses or checks its contents. IsRequired
    ''' rejects any payload that lacks it.
    ''' </summary>
    <DataMember(Order:=2, IsRequired:=True)>
    Public AntennaListString As String

    'Constructors
    Public Sub New()

    End Sub

    Public Sub New(ErrCode As ErrorCode, ErrMsg As String)
        MyBase.New(ErrCode, ErrMsg)
    End Sub

    Public Sub New(AuthToken As String, strAntennas As String)
        Me.AuthToken = AuthToken
        Me.AntennaListString = strAntennas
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
