' Stand-in for RenleTro.RFID.EPCglobal.TDS's EPCEncoding: a decoded tag, its tag URI and its fields by bit range.
' A tag no encoding claims stays a plain EPCEncoding whose tag URI is the raw URI.
Namespace RenleTro.RFID.EPCglobal.TDS

    <CLSCompliant(False)>
    Public Class EPCEncoding
        Inherits EPCMemory

        Protected Sub New()
        End Sub

        Friend Sub New(ByVal Gen2PC As UShort, ByVal EPCData() As UShort)
            MyBase.New(Gen2PC, EPCData)
        End Sub

        Protected Shared Function CreateEPCDataArray(ByVal NumWords As Integer) As UShort()
            Return New UShort(NumWords - 1) {}
        End Function

        Protected Overridable ReadOnly Property _EncodingScheme As String
            Get
                Return "raw"
            End Get
        End Property

        ''' <summary>Tag URI prefix, or Nothing when the tag has no tag URI.</summary>
        Public Overridable ReadOnly Property UriTagPrefix As String
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>The body of the tag URI after UriTagPrefix.</summary>
        Public Overridable Function GetEncodingString() As String
            Return "x" & WordsToHex(mEPCData)
        End Function

        Public Function GetTagUriString() As String
            If UriTagPrefix Is Nothing Then Return GetRawUriString()
            Return UriTagPrefix & GetEncodingString()
        End Function

        ''' <summary>
        ''' Bits are numbered from the end of the EPC: bit NumBits-1 is the top bit of the first EPC word, bit 0
        ''' the last. A field is HighBit down to LowBit, at most 64 bits, inside the tag.
        ''' </summary>
        Protected Function GetEPCField(ByVal FieldName As String, ByVal HighBit As Integer, ByVal LowBit As Integer) As ULong
            CheckBitRange(FieldName, HighBit, LowBit)
            Dim Value As ULong = 0
            For Bit As Integer = HighBit To LowBit Step -1
                Dim Pos As Integer = mNumBits - 1 - Bit
                Value = (Value << 1) Or CULng((mEPCData(Pos \ 16) >> (15 - Pos Mod 16)) And 1US)
            Next
            Return Value
        End Function

        ''' <summary>Writes the low HighBit-LowBit+1 bits of Value into the field; no other bit changes.</summary>
        Protected Sub SetEPCField(ByVal FieldName As String, ByVal HighBit As Integer, ByVal LowBit As Integer, ByVal Value As ULong)
            CheckBitRange(FieldName, HighBit, LowBit)
            For Bit As Integer = LowBit To HighBit
                Dim Pos As Integer = mNumBits - 1 - Bit
                Dim Mask As UShort = CUShort(1 << (15 - Pos Mod 16))
                If ((Value >> (Bit - LowBit)) And 1UL) <> 0 Then
                    mEPCData(Pos \ 16) = mEPCData(Pos \ 16) Or Mask
                Else
                    mEPCData(Pos \ 16) = mEPCData(Pos \ 16) And Not Mask
                End If
            Next
        End Sub

        Protected Function IsEPCFieldInRange(ByVal FieldName As String, ByVal HighBit As Integer, ByVal LowBit As Integer, ByVal MinValue As ULong, ByVal MaxValue As ULong) As Boolean
            Dim Value As ULong = GetEPCField(FieldName, HighBit, LowBit)
            Return MinValue <= Value AndAlso Value <= MaxValue
        End Function

        Private Sub CheckBitRange(ByVal FieldName As String, ByVal HighBit As Integer, ByVal LowBit As Integer)
            If HighBit >= mNumBits OrElse HighBit - LowBit >= 64 Then
                Throw New EPCFieldOutOfRangeException(_EncodingScheme, FieldName & " high bit", HighBit, LowBit, Math.Min(mNumBits - 1, LowBit + 63))
            ElseIf LowBit < 0 OrElse LowBit > HighBit Then
                Throw New EPCFieldOutOfRangeException(_EncodingScheme, FieldName & " low bit", LowBit, 0, HighBit)
            End If
        End Sub

    End Class

End Namespace
