Imports RenleTro.RFID.EPCglobal.TDS
Imports RenroVo.Brivevik.TagStructure
Imports Xunit

Namespace Brivevik.Tests

    ''' <summary>Brivevik96 through the tag structure library's own conversions, with the tag data stand-in beneath.</summary>
    Public Class TagStructureTests

        ' PC 0x3109: 6 words, toggle bit, AFI 9 (filter value 1); partition 5, company prefix 614141,
        ' item reference 812345, serial 6789.
        Private Const TagHex As String = "3109000A257BF7194E4000001A85"

        ''' <summary>
        ''' These values match the ones listed above TagHex, and AssertFields checks the same five.
        ''' NewTag, AssertFields and TagHex must be changed together.
        ''' </summary>
        Private Shared Function NewTag() As Brivevik96
            Dim T As New Brivevik96()
            T.FilterValue = Brivevik96.FilterValues._Reserved_1
            T.Partition = 5
            T.CompanyPrefix = 614141
            T.ItemReference = 812345
            T.Serial = 6789
            Return T
        End Function

        Private Shared Sub AssertFields(ByVal T As Brivevik96)
            Assert.NotNull(T)
            Assert.Equal(Brivevik96.FilterValues._Reserved_1, T.FilterValue)
            Assert.Equal(5, T.Partition)
            Assert.Equal(614141L, T.CompanyPrefix)
            Assert.Equal(812345, T.ItemReference)
            Assert.Equal(6789L, T.Serial)
        End Sub

        <Fact>
        Public Sub DecodeTagRead_HexWordsAndRawUri_GiveTheEncodedFields()
            ' Each decoding test calls Register itself rather than relying on another test having
            ' run first.
            Brivevik96Factory.Register()
            AssertFields(Brivevik96.TryConvertTagHexToBrivevik96(TagHex))

            ' The 28 hex characters are split into seven 4-digit words. For example, i = 0 gives
            ' "3109", which is &H3109, the PC word, and words 1 to 6 hold the 96-bit EPC. The
            ' two-argument overload takes the PC apart from those six words.
            Dim Words() As UShort = Enumerable.Range(0, 7).Select(Function(i) Convert.ToUInt16(TagHex.Substring(i * 4, 4), 16)).ToArray()
            AssertFields(Brivevik96.TryConvertTagDataToBrivevik96(Words))
            AssertFields(Brivevik96.TryConvertTagDataToBrivevik96(Words(0), Words.Skip(1).ToArray()))
            ' The raw URI is built from the 24 hex digits that follow the PC (Substring(4)).
            AssertFields(Brivevik96.TryConvertRawURItoBrivevik96("urn:epc:raw:96.A09." & "x" & TagHex.Substring(4)))
        End Sub

        ''' <summary>
        ''' Most cases change TagHex in exactly one way, as their comments say. Every input must
        ''' come back as Nothing instead of throwing.
        ''' </summary>
        <Theory>
        <InlineData("3107000A257BF7194E4000001A85")> ' AFI 7
        <InlineData("310B000A257BF7194E4000001A85")> ' AFI 11
        <InlineData("3009000A257BF7194E4000001A85")> ' toggle bit clear
        <InlineData("2909000A257BF7194E4000001A85")> ' PC says 5 words
        <InlineData("3109000A257BF7194E4000001A8")> ' a word short
        <InlineData("3109000A257BF7194E4000001A850000")> ' a word over
        <InlineData("3109000A257BF7194E4000001AZ5")> ' not hex
        <InlineData("")>
        <InlineData("30003074257BF7194E4000001A85")> ' an SGTIN-96 tag, not a Brivevik96
        Public Sub DecodeTagRead_BadOrForeignTag_GivesNothing(ByVal Hex As String)
            Brivevik96Factory.Register()
            Assert.Null(Brivevik96.TryConvertTagHexToBrivevik96(Hex))
        End Sub

        <Fact>
        Public Sub DecodeTagRead_WrongWordCountInData_GivesNothing()
            Brivevik96Factory.Register()
            ' The array overload needs PC plus six words, so six in total is one short. The split
            ' overload needs six EPC words, so seven is one over.
            Assert.Null(Brivevik96.TryConvertTagDataToBrivevik96(New UShort() {&H3109US, 0, 0, 0, 0, 0}))
            Assert.Null(Brivevik96.TryConvertTagDataToBrivevik96(&H3109US, New UShort() {0, 0, 0, 0, 0, 0, 0}))
        End Sub

        <Fact>
        Public Sub DecodeTagRead_PartitionOutsideZeroToSix_GivesNothing()
            Brivevik96Factory.Register()
            ' Partition 7 (bits 83-81) fails IsValid in the factory.
            Assert.Null(Brivevik96.TryConvertTagHexToBrivevik96("3109000E257BF7194E4000001A85"))
        End Sub

        <Fact>
        Public Sub Encode_HexAndRawUriDecodeBack_TagUriAndSerialStrings()
            Brivevik96Factory.Register()
            Dim T As Brivevik96 = NewTag()

            ' 28 characters is seven words of four hex digits each. The hex starts with the PC in
            ' uppercase, and the PC equals &H3109, the same word that opens TagHex.
            Dim Hex As String = T.GetHexStringFull()
            Assert.Equal(28, Hex.Length)
            Assert.StartsWith(T.ProtocolControl.ToString("X4"), Hex)
            Assert.Equal(&H3109US, T.ProtocolControl)
            Dim FromHex As Brivevik96 = Brivevik96.TryConvertTagHexToBrivevik96(Hex)
            AssertFields(FromHex)
            ' Both round trips must be equal to the original tag, checked with Equals for the hex
            ' form and with CompareTo returning 0 for the raw URI.
            Assert.True(T.Equals(FromHex))

            Dim FromRaw As Brivevik96 = Brivevik96.TryConvertRawURItoBrivevik96(T.GetRawUriString())
            AssertFields(FromRaw)
            Assert.Equal(0, T.CompareTo(FromRaw))

            Assert.StartsWith(T.UriTagPrefix, T.GetTagUriString())
            Assert.Equal("urn:mellelio:tag:sgtin-96:", T.UriTagPrefix)
            ' UniqueData and the display string are both just the serial, 6789, written in
            ' decimal.
            Assert.Equal("6789", T.UniqueData)
            Assert.Equal("6789", T.GetDisplayString())
        End Sub

        <Fact>
        Public Sub Encode_SettingAFieldLeavesItsNeighbours()
            Dim T As Brivevik96 = NewTag()
            T.CompanyPrefix = 0
            ' (1 << 20) - 1 is 1048575, twenty one-bits. Writing it and a zero company prefix must
            ' leave Partition and Serial as they were, which shows each setter touches only its
            ' own bits.
            T.ItemReference = (1 << 20) - 1
            Assert.Equal(5, T.Partition)
            Assert.Equal(0L, T.CompanyPrefix)
            Assert.Equal(6789L, T.Serial)

            T.Serial = Brivevik96.MaxSerialValue
            Assert.Equal(Brivevik96.MaxSerialValue, T.Serial)
        End Sub

        <Fact>
        Public Sub Encode_FilterValueAboveSeven_Throws()
            Dim T As New Brivevik96()
            ' Casting 8 into FilterValues yields a value outside 0 to 7, and the setter rejects it
            ' with EPCFieldOutOfRangeException.
            Assert.Throws(Of EPCFieldOutOfRangeException)(Sub() T.FilterValue = CType(8, Brivevik96.FilterValues))
        End Sub

        <Fact>
        Public Sub ParseTagUri_FullAndShortForms()
            Dim T As Brivevik96 = Nothing
            ' The fields are filter, partition, company prefix, item reference and serial, in that
            ' order. The second case drops the "urn:mellelio:tag:" part and still parses.
            Assert.True(Brivevik96.TryParseTagEncodingURI("urn:mellelio:tag:sgtin-96:2.5.614141.812345.6789", T))
            Assert.Equal(Brivevik96.FilterValues._Reserved_2, T.FilterValue)
            Assert.Equal(5, T.Partition)
            Assert.Equal(614141L, T.CompanyPrefix)
            Assert.Equal(812345, T.ItemReference)
            Assert.Equal(6789L, T.Serial)

            ' T is reset to Nothing so that the following asserts prove TryParse created a new
            ' tag.
            T = Nothing
            Assert.True(Brivevik96.TryParseTagEncodingURI("sgtin-96:1.5.614141.812345.100000", T))
            Assert.Equal(Brivevik96.FilterValues._Reserved_1, T.FilterValue)
            Assert.Equal(100000L, T.Serial)
        End Sub

        <Fact>
        Public Sub ParseTagUri_TwelveDigitCompanyPrefix_Parses()
            Dim T As Brivevik96 = Nothing
            ' Partition 0 goes with a 12-digit company prefix and item reference 1, and the serial
            ' 42 still parses.
            Assert.True(Brivevik96.TryParseTagEncodingURI("urn:mellelio:tag:sgtin-96:0.0.999999999999.1.42", T))
            Assert.Equal(42L, T.Serial)
        End Sub

        <Theory>
        <InlineData("urn:mellelio:tag:sgtin-96:1.100000")>
        <InlineData("urn:mellelio:tag:sgtin-96:8.0.614141.1.1")>
        <InlineData("urn:mellelio:tag:sgtin-96:1.5.614141.1.1 ")>
        <InlineData("urn:mellelio:tag:sgtin-64:1.5.614141.1.1")>
        <InlineData("")>
        Public Sub ParseTagUri_MalformedText_FalseAndThrows(ByVal Uri As String)
            ' T starts out as a full tag, so Assert.Null proves that a failed TryParse sets its
            ' output to Nothing. ParseTagEncodingURI must reject the same text by throwing
            ' EPCUriInvalidException.
            Dim T As Brivevik96 = NewTag()
            Assert.False(Brivevik96.TryParseTagEncodingURI(Uri, T))
            Assert.Null(T)
            Assert.Throws(Of EPCUriInvalidException)(Sub() Brivevik96.ParseTagEncodingURI(Uri))
        End Sub

        <Fact>
        Public Sub RunTests_RunsToItsEnd()
            ' RunTests is the type's own self-check, and this test passes as long as the call
            ' returns without an exception.
            Brivevik96.RunTests()
        End Sub

    End Class

End Namespace
