''' <summary>
''' Holder pairing an asset ID with status text. Only the two-argument constructor stamps TimeStamp
''' with local time.
''' </summary>
Public Class LoadStatus

    ''' <summary>
    ''' Asset ID for a load.
    ''' </summary>
    Public AssetId As String

    Public _loadStatusText As String

    Public TimeStamp As DateTime

    Public Sub New()

    End Sub
    Public Sub New(ByVal AssetId As String, ByVal LoadStatus As String)
        Me.AssetId = AssetId
        Me._loadStatusText = LoadStatus
        Me.TimeStamp = Now
    End Sub

End Class
