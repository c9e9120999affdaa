' Concrete CoreMessage that adds no fields. The empty constructor implicitly runs the base
' default, so a new response reports Success with an empty message.
Imports System.Runtime.Serialization

<Serializable(), DebuggerDisplay("{ToString(),nq}"), DataContract(), CLSCompliant(False)> _
Public Class CoreResponse : Inherits CoreMessage

    Public Sub New()
    End Sub

    Public Sub New(ByVal ErrCode As ErrorCode, ByVal ErrMsg As String)
        MyBase.New(ErrCode, ErrMsg)
    End Sub

    Public Overrides Function ToString() As String
        Return String.Format("Error code: {0}  Error message: {1}", Me.ErrCode.ToString(), Me.ErrMsg)
    End Function

End Class
