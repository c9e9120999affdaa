' Carries RFIDTagReadInfo reads as a CoreMessage reply. The error constructor hands code and text
' to CoreMessage and leaves the list Nothing, so NumberOfTagReads returns 0 for a missing list.
Imports System.Runtime.Serialization
Imports RenleTro.Util
Imports RenleTro.RFID.EPCglobal.TDS

<Serializable()> _
<DebuggerDisplay("{ToString(),nq}")> _
<CLSCompliant(False)> _
<DataContract()> _
Public Class RFIDTagReadInfoResponse
	Inherits CoreMessage

#Region "Constructors"

	Public Sub New()
	End Sub
	Public Sub New(ByVal ErrCode As ErrorCode, ByVal ErrMsg As String)
		MyBase.New(ErrCode, ErrMsg)
	End Sub

	''' <summary>
	''' Copies the items into a new list, so later changes to the caller's list do not show here;
	''' Nothing yields an empty list.
	''' </summary>
	Public Sub New(ByVal value As List(Of RFIDTagReadInfo))
		RFIDTagReadInfoList = New List(Of RFIDTagReadInfo)
		If (value IsNot Nothing) Then
			RFIDTagReadInfoList.AddRange(value)
		End If
	End Sub

#End Region

#Region "Members"
	<DataMember(Order:=0)>
	Public RFIDTagReadInfoList As List(Of RFIDTagReadInfo)
	Public Function NumberOfTagReads() As Integer
		If (RFIDTagReadInfoList Is Nothing) Then Return 0
		Return RFIDTagReadInfoList.Count
	End Function


#End Region

#Region "Methods"
	Public Overrides Function ToString() As String
		Return MyBase.ToString()
	End Function
#End Region

End Class
