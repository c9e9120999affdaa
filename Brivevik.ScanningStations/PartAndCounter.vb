''' <summary>
''' The found and expected tag counts of one part on the order being scanned.
''' </summary>
Public Class PartCount
    Public FoundCount As Integer
    Public ExpectedCount As Integer

    Public Sub New(FoundCount As Integer, ExpectedCount As Integer)
        Me.FoundCount = FoundCount
        Me.ExpectedCount = ExpectedCount
    End Sub
End Class

''' <summary>
''' A part number with its counts; Clone copies the counts too, so a pallet snapshot keeps its values.
''' </summary>
Public Class PartAndCounter
    Implements ICloneable

    Public partNumber As String
    Public partCount As PartCount

    Public Sub New(partNumber As String, partCount As PartCount)
        Me.partNumber = partNumber
        Me.partCount = partCount
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        Return New PartAndCounter(partNumber, New PartCount(partCount.FoundCount, partCount.ExpectedCount))
    End Function
End Class
