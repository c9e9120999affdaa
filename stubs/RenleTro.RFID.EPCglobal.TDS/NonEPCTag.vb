' Stand-in for RenleTro.RFID.EPCglobal.TDS's NonEPCTag: a tag with the toggle bit set, whose AFI names its
' encoding, and the sub-factory that an encoding registers with NonEPCTagFactory.
Namespace RenleTro.RFID.EPCglobal.TDS

    <CLSCompliant(False)>
    Public MustInherit Class NonEPCTag
        Inherits EPCEncoding

        Protected Sub New()
        End Sub

        Protected Sub InitNonEPCTag(ByVal NumBits As Integer, ByVal Gen2PC As UShort, ByVal EPCData() As UShort)
            If EPCData Is Nothing Then Throw New ArgumentNullException("EPCData")
            If EPCData.Length <> WordsForNumBits(NumBits) Then Throw New ArgumentException(String.Format("{0} words given for {1} bits", EPCData.Length, NumBits), "EPCData")
            mNumBits = NumBits
            mProtocolControl = Gen2PC
            mEPCData = CType(EPCData.Clone(), UShort())
        End Sub

    End Class

    <CLSCompliant(False)>
    Public MustInherit Class NonEPCTagSubFactory

        Public MustOverride Function IsValidAFI(ByVal AFI As Byte) As Boolean

        Public MustOverride Function IsValidTagEncoding(ByVal Uri As String) As Boolean

        Public MustOverride Function Create(ByVal Gen2PC As UShort, ByVal EPCData() As UShort) As NonEPCTag

        Public MustOverride Function Create(ByVal NumBits As Integer, ByVal Gen2PC As UShort, ByVal EPCData() As UShort) As NonEPCTag

        Public MustOverride Function ParseTagEncodingUri(ByVal Uri As String) As NonEPCTag

    End Class

    ''' <summary>The registry of non-EPC encodings, asked by EPCEncodingFactory in the order they registered.</summary>
    <CLSCompliant(False)>
    Public NotInheritable Class NonEPCTagFactory

        Private Shared ReadOnly mSubFactories As New List(Of NonEPCTagSubFactory)

        Private Sub New()
        End Sub

        ''' <summary>Registering the same sub-factory again changes nothing.</summary>
        Public Shared Sub Register(ByVal SubFactory As NonEPCTagSubFactory)
            SyncLock mSubFactories
                If Not mSubFactories.Contains(SubFactory) Then mSubFactories.Add(SubFactory)
            End SyncLock
        End Sub

        Friend Shared Function SubFactories() As NonEPCTagSubFactory()
            SyncLock mSubFactories
                Return mSubFactories.ToArray()
            End SyncLock
        End Function

        ''' <summary>The tag from the first sub-factory that takes the PC word's AFI, or Nothing.</summary>
        Friend Shared Function Create(ByVal Gen2PC As UShort, ByVal EPCData() As UShort) As NonEPCTag
            For Each SubFactory As NonEPCTagSubFactory In SubFactories()
                If SubFactory.IsValidAFI(GetAFIFromPC(Gen2PC)) Then Return SubFactory.Create(Gen2PC, EPCData)
            Next
            Return Nothing
        End Function

        ''' <summary>The tag from the first sub-factory whose tag URI pattern matches, or Nothing.</summary>
        Friend Shared Function ParseTagEncodingUri(ByVal Uri As String) As NonEPCTag
            For Each SubFactory As NonEPCTagSubFactory In SubFactories()
                If SubFactory.IsValidTagEncoding(Uri) Then Return SubFactory.ParseTagEncodingUri(Uri)
            Next
            Return Nothing
        End Function

    End Class

End Namespace
