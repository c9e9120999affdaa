' Stand-in for RenleTro.RFID.EPCglobal.TDS's SGTIN96: the EPCglobal SGTIN-96 tag (header 0x30).
' Bits 95-88 header, 87-85 filter, 84-82 partition, 81-38 company prefix and item reference split by the
' partition table, 37-0 serial.
Namespace RenleTro.RFID.EPCglobal.TDS

    <CLSCompliant(False)>
    Public Class SGTIN96
        Inherits EPCEncoding

        Private Const Header As Byte = &H30

        ' Company prefix bits and digits for partitions 0 to 6; the item reference takes the rest of the 44
        ' bits and 13 digits.
        Private Shared ReadOnly CompanyPrefixBits() As Integer = {40, 37, 34, 30, 27, 24, 20}
        Private Shared ReadOnly CompanyPrefixDigits() As Integer = {12, 11, 10, 9, 8, 7, 6}

        Friend Shared Function IsSGTIN96(ByVal EPCData() As UShort) As Boolean
            Return EPCData.Length = 6 AndAlso (EPCData(0) >> 8) = Header AndAlso ((EPCData(0) >> 2) And 7US) <= 6
        End Function

        Friend Sub New(ByVal Gen2PC As UShort, ByVal EPCData() As UShort)
            MyBase.New(Gen2PC, EPCData)
        End Sub

        Protected Overrides ReadOnly Property _EncodingScheme As String
            Get
                Return "sgtin-96"
            End Get
        End Property

        Public Overrides ReadOnly Property UriTagPrefix As String
            Get
                Return "urn:epc:tag:sgtin-96:"
            End Get
        End Property

        ''' <summary>Filter.CompanyPrefix.ItemReference.Serial, the two middle parts zero-padded to their digits.</summary>
        Public Overrides Function GetEncodingString() As String
            Dim Partition As Integer = CInt(GetEPCField("Partition", 84, 82))
            Dim CPLow As Integer = 82 - CompanyPrefixBits(Partition)
            Return String.Format("{0}.{1}.{2}.{3}", GetEPCField("Filter", 87, 85),
                                 GetEPCField("CompanyPrefix", 81, CPLow).ToString().PadLeft(CompanyPrefixDigits(Partition), "0"c),
                                 GetEPCField("ItemReference", CPLow - 1, 38).ToString().PadLeft(13 - CompanyPrefixDigits(Partition), "0"c),
                                 GetEPCField("Serial", 37, 0))
        End Function

    End Class

End Namespace
