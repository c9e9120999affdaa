' Holds a service's name, open flag, error text and state as a serializable data contract so that
' shutdown status can be passed around. SetState updates the flag and error text of an existing
' instance and leaves state as it was.
Option Strict On
Option Explicit On

Imports System.Runtime.Serialization

'Wrapper for Service State used to track service Shutdowns
<Serializable()>
<DataContract()>
Public Class ServiceStatus


    Public Enum ServiceState

        UnKnown = 0
        Open = 1
        Closed = 2
    End Enum

    <DataMember()>
    Public ServiceName As String
    <DataMember()>
    Public IsOpen As Boolean
    <DataMember()>
    Public state As ServiceState
    <DataMember()>
    Public ErrMsg As String

    Public Sub New()

    End Sub

    Public Sub New(ByVal ServiceName As String, ByVal IsOpen As Boolean, ByVal ErrMsg As String)
        Me.ServiceName = ServiceName
        Me.IsOpen = IsOpen
        Me.ErrMsg = ErrMsg
    End Sub

    Public Sub SetState(ByVal IsOpen As Boolean, ByVal ErrMsg As String)
        Me.IsOpen = IsOpen
        Me.ErrMsg = ErrMsg
    End Sub
End Class
