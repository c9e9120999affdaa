' Data contract record for one person, holding a primary and a temporary tag (each with EPC, TID
' and init date) plus name, status, presence and company fields. It does not inherit CoreMessage,
' so it carries no error state. Clone copies all sixteen fields into a new instance, and ToString
' formats all sixteen on one line.
Imports System.Runtime.Serialization
<Serializable(), DataContract()> _
Public Class Personnel

    ''' <summary>
    ''' No DataMember here sets Order, so the serializer writes these members alphabetically rather
    ''' than in declaration order.
    ''' </summary>
    <DataMember()> Public RecID As Int32
    <DataMember()> Public BadgeType As Int32
    <DataMember()> Public TagEPC As String
    <DataMember()> Public TagTID As String
    <DataMember()> Public TagInitDate As DateTime
    <DataMember()> Public TempTagEPC As String
    <DataMember()> Public TempTagTID As String
    <DataMember()> Public TempTagInitDate As DateTime
    <DataMember()> Public FirstName As String
    <DataMember()> Public LastName As String
    <DataMember()> Public Status As String
    <DataMember()> Public TimeStamp As DateTime
    <DataMember()> Public OnSite As Int16
    <DataMember()> Public GateScanTime As DateTime
    <DataMember()> Public SentToCloud As Int16
    <DataMember()> Public CompanyName As String

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Every field is a value type or an immutable string, so the copy shares nothing that either
    ''' side can change.
    ''' </summary>
    Public Function Clone() As Personnel

        Dim retVal As Personnel

        retVal = New Personnel


        With retVal
            .RecID = Me.RecID
            .BadgeType = Me.BadgeType
            .TagEPC = Me.TagEPC
            .TagTID = Me.TagTID
            .TagInitDate = Me.TagInitDate
            .TempTagEPC = Me.TempTagEPC
            .TempTagTID = Me.TempTagTID
            .TempTagInitDate = Me.TempTagInitDate
            .FirstName = Me.FirstName
            .LastName = Me.LastName
            .Status = Me.Status
            .TimeStamp = Me.TimeStamp
            .OnSite = Me.OnSite
            .GateScanTime = Me.GateScanTime
            .SentToCloud = Me.SentToCloud
            .CompanyName = Me.CompanyName
        End With

        Return retVal

    End Function

    ''' <summary>
    ''' A null string field prints as empty text because String.Format writes nothing for a null
    ''' argument. A DateTime that was never set prints as DateTime.MinValue in the current culture.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return String.Format("RecID: {0}  BadgeType: {1}  TagEPC: {2}  TagTID: {3}  TagInitDate: {4}  TempTagEPC: {5}  TempTagTID: {6}  TempTagInitDate: {7}  " & _
                                "FirstName: {8}  LastName: {9}  Status: {10}  TimeStamp: {11}  OnSite: {12}  GateScanTime: {13}  SentToCloud: {14} CompanyName: {15}",
                             New Object() {Me.RecID.ToString(), Me.BadgeType.ToString(), Me.TagEPC, Me.TagTID, Me.TagInitDate.ToString(), Me.TempTagEPC, Me.TempTagTID, Me.TempTagInitDate.ToString(), _
                                            Me.FirstName, Me.LastName, Me.Status, Me.TimeStamp.ToString(), Me.OnSite.ToString(), Me.GateScanTime.ToString(), Me.SentToCloud.ToString(), Me.CompanyName})
    End Function

End Class
