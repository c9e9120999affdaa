' Reply carrying a list of Personnel. The list constructor copies the given items into a new list
' and treats Nothing as empty.
Imports System.Runtime.Serialization

<Serializable(), DataContract(), CLSCompliant(False), DebuggerDisplay("{ToString(),nq}")>
Public Class PeopleListResponse : Inherits CoreMessage

    <DataMember(Order:=0)> Public People As List(Of Personnel)

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal ErrCode As ErrorCode, ByVal ErrMsg As String)
        MyBase.New(ErrCode, ErrMsg)
    End Sub

    ''' <summary>
    ''' Implicitly runs the base default constructor, so this reply also reports Success.
    ''' </summary>
    Public Sub New(ByVal value As List(Of Personnel))
        Me.People = New List(Of Personnel)
        If value IsNot Nothing Then
            Me.People.AddRange(value)
        End If
    End Sub

    ''' <summary>
    ''' Returns 0 when People is Nothing, so callers need no null check first.
    ''' </summary>
    Public Function NumberOfEmployees() As Integer
        If Me.People Is Nothing Then
            Return 0
        Else
            Return Me.People.Count
        End If
    End Function

    Public Overrides Function ToString() As String
        Return MyBase.ToString()
    End Function

End Class
