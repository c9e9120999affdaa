' Represents a 96-bit sgtin-96 tag. Its filter value is kept in the AFI bits of the Gen2 protocol
' control word, while partition, company prefix, item reference and serial are bit fields of the
' EPC memory, read and written through GetEPCField and SetEPCField. Raw Gen2 words, hex strings
' and raw URIs go through EPCEncodingFactory and are cast to Brivevik96. Tag URIs are matched
' against the regex patterns and split into fields by ParseTagEncodingURI. Brivevik96Factory is
' one shared instance registered with NonEPCTagFactory; it builds a tag only when IsValidGen2PC
' accepts the control word, and it drops the tag when IsValid fails.
Imports System.Text.RegularExpressions

Imports RenleTro.RFID.EPCglobal.TDS
Imports RenleTro.RFID.EPCglobal.TDS.Functions
Imports RenleTro.Utility

Imports RenroVo.Brivevik.TagStructure.MelleLio

<CLSCompliant(False)> Partial Public Class Brivevik96
    Inherits MelleLioTag
    Implements IComparable(Of Brivevik96), IEquatable(Of Brivevik96)

    ''' <summary>
    ''' 96 bits are six 16-bit words, so raw tag data handled here is one protocol control word
    ''' followed by six EPC words, seven words in all.
    ''' </summary>
    Public Const NumBits As Integer = 96

    Public Const EncodingScheme As String = "sgtin-96"

    Public Const UriTagType As String = "sgtin-96"

    ''' <summary>
    ''' This is the full-form prefix: the base class prefix followed by "sgtin-96:". In the tag
    ''' pattern only this part is matched without regard to letter case.
    ''' </summary>
    Public Const UriRegexPatternPrefix As String = UriMelleLioTagTypePrefix & UriTagType & ":"
    Private Const UriRegexPatternNone As String = ""
    Private Const UriRegexPatternFilterValue As String = "[0-7]"
    Private Const UriRegexPatternPartitionValue As String = "[0-6]"
    ''' <summary>
    ''' The capture-group field patterns are reused both inside the tag body pattern and, on their
    ''' own, by the Is...Valid helpers further down.
    ''' </summary>
    Private Const UriRegexPatternCompanyPrefix As String = "([0-9]{6,12})"
    Private Const UriRegexPatternItemReference As String = "([0-9]{1,7})"
    Private Const UriRegexPatternSerial As String = "([0-9]{0,12})"

    ''' <summary>
    ''' The body has five dot-separated fields in the order filter, partition, company prefix, item
    ''' reference, serial. For example 1.5.123456.42.100000 matches, while 8.1.0.100000 fails on the
    ''' filter digit and on having only four fields.
    ''' </summary>
    Public Const UriRegexPatternTagBody As String = UriRegexPatternFilterValue & "\." & _
        UriRegexPatternPartitionValue & "\." & _
        UriRegexPatternCompanyPrefix & "\." & _
        UriRegexPatternItemReference & "\." & _
        UriRegexPatternSerial

    ''' <summary>
    ''' ^ and $ force the whole string to match; (?i) lets the prefix match in any letter case and
    ''' (?-i) switches that off again for the numeric body.
    ''' </summary>
    Public Const UriRegexPatternTag As String = "^(?i)" & UriRegexPatternPrefix & "(?-i)" & UriRegexPatternTagBody & "$"

    ''' <summary>
    ''' Accepts the body behind just "sgtin-96:" with no base prefix; ParseTagEncodingURI uses it to
    ''' detect and complete that short form.
    ''' </summary>
    Public Const UriRegexPatternTagShort As String = "^(?i)" & UriTagType & ":(?-i)" & UriRegexPatternTagBody & "$"

    ''' <summary>
    ''' Covers every value in the filter range 0 to 7; all names are reserved placeholders, and the
    ''' Byte base matches the AFI byte the value is derived from.
    ''' </summary>
    Public Enum FilterValues As Byte
        _Reserved_0 = 0
        _Reserved_1 = 1
        _Reserved_2 = 2
        _Reserved_3 = 3
        _Reserved_4 = 4
        _Reserved_5 = 5
        _Reserved_6 = 6
        _Reserved_7 = 7
    End Enum

    Public Const MinFilterValue As Integer = 0
    Public Const MaxFilterValue As Integer = 7

    Public Property FilterValue() As FilterValues
        Get
            ' The filter value is not stored in EPC memory. It is recovered from the AFI byte of
            ' the protocol control word by clearing bit 3, so an AFI of 24 gives 16, which
            ' ValidateFilterValue rejects with EPCFieldOutOfRangeException.
            Dim _FilterValue As FilterValues = AFIToFilterValue(AFI)
            ValidateFilterValue(_FilterValue)
            Return _FilterValue
        End Get
        Set(ByVal Value As FilterValues)
            ValidateFilterValue(Value)
            ' Assigns a complete new protocol control word built from this class's word count, the
            ' toggle flag and the AFI, rather than changing only the AFI bits.
            MyBase.mProtocolControl = FilterValueToGen2PC(Value)
        End Set
    End Property

    Public Const MinPartitionValue As Integer = 0
    Public Const MaxPartitionValue As Integer = 6

    ''' <summary>
    ''' Bits 83 down to 81, three bits wide. The setter converts through CULng, so a negative value
    ''' raises an overflow exception before anything is written.
    ''' </summary>
    Public Property Partition() As Integer
        Get
            Return CInt(GetEPCField("Partition", 83, 81))
        End Get
        Set(ByVal Value As Integer)
            SetEPCField("Partition", 83, 81, CULng(Value))
        End Set
    End Property

    Public Const MinCompanyPrefixValue As Long = 0
    Public Const MaxCompanyPrefixValue As Long = 999999999999

    ''' <summary>
    ''' Bits 80 down to 58, 23 bits wide, directly below the partition bits.
    ''' </summary>
    Public Property CompanyPrefix() As Long
        Get
            Return CLng(GetEPCField("CompanyPrefix", 80, 58))
        End Get
        Set(ByVal Value As Long)
            SetEPCField("CompanyPrefix", 80, 58, CULng(Value))
        End Set
    End Property

    Public Const MinItemReferenceValue As Integer = 0
    Public Const MaxItemReferenceValue As Integer = 9999999

    ''' <summary>
    ''' Bits 57 down to 38, 20 bits wide, between the company prefix and the serial.
    ''' </summary>
    Public Property ItemReference() As Integer
        Get
            Return CInt(GetEPCField("ItemReference", 57, 38))
        End Get
        Set(ByVal Value As Integer)
            SetEPCField("ItemReference", 57, 38, CULng(Value))
        End Set
    End Property

    Public Const MinSerialValue As Long = 0
    ''' <summary>
    ''' The serial field is 38 bits (37 to 0), so 2^38 - 1 is the largest serial it holds.
    ''' </summary>
    Public Const MaxSerialValue As Long = 274877906943

    ''' <summary>
    ''' Character codes of the digits '0' and '9'.
    ''' </summary>
    Public Const MinSerialChar As Byte = 48
    Public Const MaxSerialChar As Byte = 57

    ''' <summary>
    ''' Occupies the low 38 bits, 37 down to 0; as with the other field setters, a negative value
    ''' fails in CULng.
    ''' </summary>
    Public Property Serial() As Long
        Get
            Return CLng(GetEPCField("Serial", 37, 0))
        End Get
        Set(ByVal Value As Long)
            SetEPCField("Serial", 37, 0, CULng(Value))
        End Set
    End Property

    ''' <summary>
    ''' The serial in plain decimal, e.g. 100000 gives "100000"; GetDisplayString returns the same
    ''' text.
    ''' </summary>
    Public ReadOnly Property UniqueData() As String
        Get
            Return String.Format("{0}", Serial)
        End Get
    End Property

    ' MelleLioTag
    Public Overrides Function GetEncodingString() As String
        ' String.Format writes the enum member name, so filter 1 with serial 100000 gives
        ' "_Reserved_1 100000".
        Return String.Format("{0} {1}", FilterValue, Serial)
    End Function

    Public Function GetDisplayString() As String
        Return String.Format("{0}", Serial)
    End Function

    Public Function GetDecodedString() As String
        ' Same text with a fixed marker in front, e.g. "S96 :_Reserved_1 100000".
        Return "S96 :" & GetEncodingString()
    End Function

#Region "IComparable and IEquatable"
    ''' <summary>
    ''' Takes any object but belongs to no interface in the Implements list; only the typed overload
    ''' below implements IComparable(Of Brivevik96).
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer
        ' TryCast gives Nothing for an object that is not an MelleLioTag, and that Nothing is passed
        ' on to EPCMemory.Compare.
        Return Compare(Me, TryCast(obj, MelleLioTag))
    End Function

    Public Function CompareTo(ByVal other As Brivevik96) As Integer Implements IComparable(Of Brivevik96).CompareTo
        Return Compare(Me, other)
    End Function

    ''' <summary>
    ''' Equality is defined through ordering: two tags are equal exactly when EPCMemory.Compare
    ''' reports 0.
    ''' </summary>
    Public Overloads Function Equals(ByVal other As Brivevik96) As Boolean Implements IEquatable(Of Brivevik96).Equals
        Return Compare(Me, other) = 0
    End Function

    ''' <summary>
    ''' This takes MelleLioTag rather than Brivevik96, so it can compare this tag with any MelleLioTag.
    ''' </summary>
    Public Shared Shadows Function Compare(ByVal v1 As MelleLioTag, ByVal v2 As MelleLioTag) As Integer
        Return EPCMemory.Compare(v1, v2)
    End Function
#End Region

    ''' <summary>
    ''' Hides the base IsValid. Fields are checked from the highest bits down, and checking stops at
    ''' the first field out of range. The filter value is not checked here because it lives in the
    ''' protocol control word.
    ''' </summary>
    Public Shadows Function IsValid() As Boolean
        Dim Valid As Boolean

        Valid = IsEPCFieldInRange("Partition", 83, 81, MinPartitionValue, MaxPartitionValue)
        If Valid Then Valid = IsEPCFieldInRange("CompanyPrefix", 80, 58, MinCompanyPrefixValue, MaxCompanyPrefixValue)
        If Valid Then Valid = IsEPCFieldInRange("ItemReference", 57, 38, MinItemReferenceValue, MaxItemReferenceValue)
        If Valid Then Valid = IsEPCFieldInRange("Serial", 37, 0, MinSerialValue, MaxSerialValue)

        Return Valid
    End Function   ' Brivevik96.IsValid

    Public Shared Function TryConvertTagDataToBrivevik96(ByVal Data() As UInt16) As Brivevik96
        ' Expects exactly seven words with the protocol control word first; a null or differently
        ' sized array returns Nothing instead of throwing.
        If Data Is Nothing Then
            Return Nothing
        ElseIf Data.Length <> 1 + (NumBits \ 16) Then
            Return Nothing
        Else
            Dim Gen2PC As UInt16 = Data(0)
            ' Words 1 through 6 become the EPC data; the length check above guarantees they exist.
            Dim EPCData() As UInt16 = ArrayEx.GetSubset(Data, 1, NumBits \ 16)

            Return Brivevik96.TryConvertTagDataToBrivevik96(Gen2PC, EPCData)
        End If
    End Function   ' Brivevik96.TryConvertTagDataToBrivevik96

    Public Shared Function TryConvertTagDataToBrivevik96(ByVal Gen2PC As UInt16, ByVal EPCData() As UInt16) As Brivevik96
        If EPCData Is Nothing Then
            Return Nothing
        ElseIf EPCData.Length <> (NumBits \ 16) Then
            Return Nothing
        Else
            ' TryCast turns an encoding of another type, or no encoding at all, into Nothing.
            Return TryCast(TryConvertTagDataToEPCEncoding(Gen2PC, EPCData), Brivevik96)
        End If
    End Function   ' Brivevik96.TryConvertTagDataToBrivevik96

    Public Shared Function TryConvertTagHexToBrivevik96(ByVal HexString As String) As Brivevik96
        ' An empty or null string returns Nothing without calling the parser; otherwise a result
        ' of another encoding type becomes Nothing through TryCast.
        If String.IsNullOrEmpty(HexString) Then
            Return Nothing
        Else
            Return TryCast(TryConvertTagHexToEPCEncoding(HexString), Brivevik96)
        End If
    End Function   ' Brivevik96.TryConvertTagHexToBrivevik96

    Public Shared Function TryConvertRawURItoBrivevik96(ByVal RawURI As String) As Brivevik96
        ' Same shape as the hex path, but the text is parsed as a raw URI.
        If String.IsNullOrEmpty(RawURI) Then
            Return Nothing
        Else
            Return TryCast(TryConvertRawURIToEPCEncoding(RawURI), Brivevik96)
        End If
    End Function   ' Brivevik96.TryConvertRawURItoBrivevik96

    Public Shared Function TryConvertTagHexToEPCEncoding(ByVal TagHex As String) As EPCEncoding
        Dim EPCE As EPCEncoding
        Try
            EPCE = Nothing
            ' The Boolean result of TryParseHex is not read. The function returns whatever the
            ' ByRef argument holds, which stays Nothing if the parser leaves it unset, and any
            ' exception also ends in Nothing.
            EPCEncodingFactory.TryParseHex(TagHex, EPCE)
            TryConvertTagHexToEPCEncoding = EPCE
        Catch ex As Exception
            Debug.WriteLine("Brivevik96.TryConvertTagEncodingHexToEPCEncoding: caught exception")
            Return Nothing
        End Try
    End Function   ' Brivevik96.TryConvertTagHexToEPCEncoding

    Public Shared Function TryConvertTagDataToEPCEncoding(ByVal Gen2PC As UInt16, ByVal EPCData() As UInt16) As EPCEncoding
        Dim EPCE As EPCEncoding
        Try
            ' Rebuilds a hex string from the words; X4 pads to four uppercase hex digits, so a
            ' control word of 0x1234 contributes "1234" ahead of the EPC words.
            Dim TagHex As String = Gen2PC.ToString("X4") & ArrayEx.AsString(EPCData, "X4")
            EPCE = Nothing
            EPCEncodingFactory.TryParseHex(TagHex, EPCE)
            TryConvertTagDataToEPCEncoding = EPCE
        Catch ex As Exception
            Debug.WriteLine("TryConvertTagDataToEPCEncoding: caught exception")
            Return Nothing
        End Try
    End Function   ' Brivevik96.TryConvertTagDataToEPCEncoding

    Public Shared Function TryConvertRawURIToEPCEncoding(ByVal RawURI As String) As EPCEncoding
        Dim EPCE As EPCEncoding
        Try
            EPCE = Nothing
            ' Mirrors the hex path: the ByRef result is returned, and exceptions become Nothing.
            EPCEncodingFactory.TryParseRawUri(RawURI, EPCE)
            TryConvertRawURIToEPCEncoding = EPCE
        Catch ex As Exception
            Debug.WriteLine("Brivevik96.TryConvertRawURIToEPCEncoding: caught exception")
            Return Nothing
        End Try
    End Function   ' Brivevik96.TryConvertRawURItoEPCEncoding

    Public Shared Function ParseTagEncodingURI(ByVal Uri As String) As Brivevik96
        Dim UriParts() As String
        Dim TagParts() As String

        Dim ParsedFilterValue As FilterValues
        Dim ItemReferenceValue As Integer

        ' Quick and dirty attempt to support tag uri without prefix
        If Regex.IsMatch(Uri, UriRegexPatternTagShort) Then Uri = UriMelleLioTagTypePrefix & Uri

        ' Only strings that match the full anchored pattern get past here, either as given or
        ' after the short form has gained the base prefix. Anything else raises
        ' EPCUriInvalidException naming the scheme and the input.
        If Not Regex.Match(Uri, UriRegexPatternTag).Success Then
            Throw New EPCUriInvalidException(EncodingScheme, Uri)
        Else
            UriParts = Uri.Split(":"c)
            ' After the short form has had the prefix added, splitting on ':' always gives "urn",
            ' "mellelio", "tag", "sgtin-96" and the body, so the dotted fields are at index 4.
            TagParts = UriParts(4).Split("."c)

            ' Relies on implicit string conversion. The pattern allows a single digit 0 to 7 here,
            ' so "1" becomes _Reserved_1.
            ParsedFilterValue = TagParts(0)
            ' The pattern allows at most seven digits, so the value fits an Integer; the serial's
            ' twelve digits fit a Long.
            ItemReferenceValue = CInt(TagParts(3))
            Dim ParsedSerial As Long = CLng(TagParts(4))

            Try
                ' The constructor sets the filter value and serial first, then the remaining
                ' fields are written. For the short URI sgtin-96:1.5.123456.42.100000 this gives
                ' AFI 9, partition 5, company prefix 123456, item reference 42 and serial 100000.
                Dim Tag As New Brivevik96(ParsedFilterValue, ParsedSerial)
                Tag.Partition = CInt(TagParts(1))
                Tag.CompanyPrefix = CLng(TagParts(2))
                Tag.ItemReference = ItemReferenceValue
                Return Tag
            Catch ex As Exception
                Debug.WriteLine("Brivevik96.ParseTagEncodingURI: exception")
                ' Logs, then passes the same exception object on, so callers see the original
                ' error type and message.
                Throw ex
            End Try
        End If
    End Function   ' Brivevik96.ParseTagEncodingURI

    ''' <summary>
    ''' Any exception from the parse, including a pattern mismatch, becomes a False result with Tag
    ''' set to Nothing.
    ''' </summary>
    Public Shared Function TryParseTagEncodingURI(ByVal Str As String, ByRef Tag As Brivevik96) As Boolean
        Try
            Tag = ParseTagEncodingURI(Str)
            TryParseTagEncodingURI = True
        Catch ex As Exception
            Debug.WriteLine("Brivevik96.TryParseTagEncodingURI: Caught exception ")
            Tag = Nothing
            Return False
        End Try
    End Function

    Public Shared Function FilterValueToAFI(ByVal FilterValue As FilterValues) As Byte
        ' Sets bit 3 on top of the filter bits: filter 0 gives 8, filter 2 gives 10.
        Return CByte(8 Or FilterValue)
    End Function   ' Brivevik96.FilterValueToAFI

    Public Shared Function AFIToFilterValue(ByVal AFI As Byte) As FilterValues
        ' -9 has every bit set except bit 3, so this clears only that bit: AFI 10 gives 2, and AFI
        ' 2 also gives 2.
        Return CType(AFI And -9, FilterValues)
    End Function   ' Brivevik96.AFIToFilterValue

    Public Shared Function FilterValueToGen2PC(ByVal FilterValue As FilterValues) As UInt16
        ' WordsForNumBits turns the 96-bit size into the word count stored in the control word;
        ' the True argument sets the toggle bit that IsValidGen2PC requires.
        Dim NumWords As Integer = WordsForNumBits(NumBits)
        Return EncodeProtocolControl(NumWords, True, FilterValueToAFI(FilterValue))
    End Function   ' Brivevik96.FilterValueToGen2PC

    Public Shared Function Gen2PCToFilterValue(ByVal Gen2PC As UInt16) As FilterValues
        ' Reverse of FilterValueToGen2PC that reads only the AFI; word count and toggle bit are
        ' not checked here.
        Return AFIToFilterValue(GetAFIFromPC(Gen2PC))
    End Function

#Region "Factory-Related"
    Protected Overrides ReadOnly Property _EncodingScheme() As String
        Get
            Return EncodingScheme
        End Get
    End Property

    Protected Overrides ReadOnly Property _UriTagType() As String
        Get
            ' Returns EncodingScheme, which holds the same text as UriTagType.
            Return EncodingScheme
        End Get
    End Property

    Public Shared Function IsValidGen2PC(ByVal Gen2PC As UInt16) As Boolean
        Dim NumWords As Integer
        Dim AFI As Byte

        ' The tests run in order and stop at the first failure. The word count must match 96 bits,
        ' the toggle bit must be set, and the AFI must be one the factory accepts (8, 9 or 10).
        NumWords = GetNumWordsFromPC(Gen2PC)
        If NumWords <> WordsForNumBits(NumBits) Then
            Return False
        ElseIf Not GetNSIToggleBitFromPC(Gen2PC) Then
            Return False
        Else
            AFI = GetAFIFromPC(Gen2PC)
            Try
                AFIToFilterValue(AFI)
            Catch ex As Exception
                Debug.WriteLine("Brivevik96.IsValidGen2PC: Invalid AFI")
                Return False
            End Try

            Return Brivevik96Factory.Instance.IsValidAFI(AFI)
        End If
    End Function   ' Brivevik96.IsValidGen2PC

    Protected Shared Sub ValidateFilterValue(ByVal FilterValue As FilterValues)
        ' Compares through Integer so the bound constants apply directly; a value outside 0 to 7
        ' throws with the field name and bounds.
        If CInt(FilterValue) < MinFilterValue Or MaxFilterValue < CInt(FilterValue) Then
            Throw New EPCFieldOutOfRangeException(EncodingScheme, "FilterValue", FilterValue, MinFilterValue, MaxFilterValue)
        End If
    End Sub

    ''' <summary>
    ''' Each of these helpers tests a string against the matching field pattern from the tag body.
    ''' </summary>
    Protected Shared Function IsPartitionValid(ByVal _Partition As String) As Boolean
        Return Regex.IsMatch(_Partition, UriRegexPatternPartitionValue)
    End Function

    Protected Shared Function IsItemReferenceValid(ByVal _ItemReference As String) As Boolean
        Return Regex.IsMatch(_ItemReference, UriRegexPatternItemReference)
    End Function

    Protected Shared Function IsSerialValid(ByVal _Serial As String) As Boolean
        Return Regex.IsMatch(_Serial, UriRegexPatternSerial)
    End Function

    Protected Shared Function IsCompanyPrefixValid(ByVal _CompanyPrefix As String) As Boolean
        Return Regex.IsMatch(_CompanyPrefix, UriRegexPatternCompanyPrefix)
    End Function

    ''' <summary>
    ''' A blank tag: filter value 0 (AFI 8) and every EPC field zero.
    ''' </summary>
    Public Sub New()
        MyBase.New(NumBits, FilterValueToAFI(FilterValues._Reserved_0))
    End Sub   ' New

    Public Sub New(ByVal FilterValue As FilterValues, ByVal Serial As Long)
        ' Chains to the blank constructor first, so the base tag is sized for 96 bits before the
        ' filter setter replaces the control word and the serial is written.
        Me.New()
        Me.FilterValue = FilterValue
        Me.Serial = Serial
    End Sub   ' New

    Protected Friend Sub New(ByVal Gen2PC As UInt16, ByVal EPCData() As UInt16)
        ' The base is created with no size or AFI. InitMelleLioTag below supplies both from the
        ' given words, but only after the AFI has been accepted.
        MyBase.New()

        Dim AFI As Byte
        Dim ErrMsg As String

        AFI = GetAFIFromPC(Gen2PC)

        Select Case AFI
            ' This list must stay in step with Brivevik96Factory.IsValidAFI. Through
            ' AFIToFilterValue it allows only filter values 0 to 2, although the enum and
            ' ValidateFilterValue allow up to 7.
            Case 8, 9, 10
                ' Okay...
            Case Else
                ' Invalid
                ErrMsg = String.Format("Brivevik96.New: Invalid Gen2PC (0x{0:X4}); invalid AFI (0x{1:X2})", Gen2PC, AFI)
                Throw New ArgumentException(ErrMsg, "Gen2PC")
        End Select

        InitMelleLioTag(NumBits, Gen2PC, EPCData)
    End Sub   ' New  (Protected Friend)
#End Region

#Region "Test Code"
    Public Shared Sub RunTests()
        ' Registration comes first so that the hex and URI parsers used by the tests below can
        ' produce Brivevik96 tags.
        Brivevik96Factory.Register()

        ' Prints examples, runs round trips for filter values 0 to 2, and then feeds malformed
        ' URIs to the parser.
        ShowTagEncodingExamples()

        TestLimitsAndRanges()

        TestInvalidTags()
    End Sub   ' Brivevik96.RunTests

    Protected Shared Sub ShowTagEncodingExamples()
        #Const TRACECODE = True

#If TRACECODE Then
        Dim T As New Brivevik96()

        T.FilterValue = FilterValues._Reserved_0
        ' Assigns a string to a Long property and relies on implicit conversion;
        ' TestLimitsAndRanges does the same with its serials.
        T.Serial = "100000"

        Debug.WriteLine("Brivevik96 tags:")

        ' These lines show the same tag in three external forms: full hex, raw URI and tag URI.
        Debug.WriteLine("  Hex string: " & T.GetHexStringFull())
        Debug.WriteLine("  URI string: " & T.GetRawUriString())
        Debug.WriteLine("  Tag URI string: " & T.GetTagUriString())

        Debug.WriteLine(String.Format("  Serial: {0}", T.Serial))
        Debug.WriteLine("  Unique data string: " & T.UniqueData)
#End If
    End Sub   ' Brivevik96.ShowTagEncodingExamples

    Protected Shared Sub TestLimitsAndRanges()
        #Const TRACECODE = True

#If TRACECODE Then
        ' Only filter values 0 to 2 are tried, since the factory and the protocol-control
        ' constructor accept only AFIs 8 to 10.
        Dim FilterTestValues As FilterValues() = New FilterValues() {FilterValues._Reserved_0, FilterValues._Reserved_1, FilterValues._Reserved_2}

        For Each _FilterValue As FilterValues In FilterTestValues
            ' These values cover a low serial and the largest allowed serial, 274877906943, for
            ' each of the filter values 0 to 2.
            For Each _Serial As String In New String() {"100000", "274877906943"}
                Dim T As New Brivevik96()

                T.FilterValue = _FilterValue
                T.Serial = _Serial

                ' Four round trips per tag: hex back to control and EPC words, hex text, raw URI
                ' and tag URI.
                TestEncodeDecodeRoundTrip(T)
                TestHexRoundTrip(T)
                TestRawUriRoundTrip(T)
                TestTagUriRoundTrip(T)
            Next
        Next
#End If

    End Sub   ' Brivevik96.TestLimitsAndRanges

    Protected Shared Sub TestEncodeDecodeRoundTrip(ByVal TagData As Brivevik96)
        #Const TRACECODE = True

#If TRACECODE Then
        ' The original control word and EPC words are kept so the decoded tag can be compared word
        ' for word.
        Dim Gen2PC1 As UInt16 = TagData.ProtocolControl
        Dim EPCData1() As UInt16 = TagData.GetEPCData()

        Dim T As Brivevik96 = Nothing
        Try
            ' TryConvertTagHexToBrivevik96 catches its own exceptions and returns Nothing, so a
            ' failed decode leaves T as Nothing and nothing is printed.
            T = TryConvertTagHexToBrivevik96(TagData.GetHexStringFull())
        Catch ex As Exception
            Debug.WriteLine(String.Format("Brivevik96.TestEncodeDecodeRoundTrip: Round trip failed for tag '{0}' because '{1}'", TagData.GetTagUriString(), ex.Message))
        End Try

        If T IsNot Nothing Then
            Dim Gen2PC2 As UInt16 = T.ProtocolControl
            Dim EPCData2() As UInt16 = T.GetEPCData()
            ' A difference in either the control word or any EPC word counts as a failure.
            If Gen2PC1 <> Gen2PC2 OrElse ArrayEx.Compare(EPCData1, EPCData2) <> 0 Then
                Debug.WriteLine(String.Format("Brivevik96.TestEncodeDecodeRoundTrip: Round trip failed for tag '{0}' to '{1}'", TagData.GetTagUriString(), T.GetTagUriString()))
            End If
        End If
#End If
    End Sub   ' Brivevik96.TestEncodeDecodeRoundTrip

    Protected Shared Sub TestHexRoundTrip(ByVal TagData As Brivevik96)
        #Const TRACECODE = True

#If TRACECODE Then
        Dim s1 As String = TagData.GetHexStringFull()

        Dim T As Brivevik96 = Nothing
        Try
            T = TryConvertTagHexToBrivevik96(s1)
        Catch ex As Exception
            Debug.WriteLine(String.Format("Brivevik96.TestHexRoundTrip: Round trip failed for Hex '{0}' because '{1}'", s1, ex.Message))
        End Try

        If T IsNot Nothing Then
            Dim s2 As String = T.GetHexStringFull()
            ' Compares the hex text exactly, so any difference in the produced string is reported.
            If s1 <> s2 Then
                Debug.WriteLine(String.Format("Brivevik96.TestHexRoundTrip: Round trip failed for Tag URI '{0}' to '{1}'", s1, s2))
            End If
        End If
#End If
    End Sub   ' Brivevik96.TestHexRoundTrip

    Protected Shared Sub TestRawUriRoundTrip(ByVal TagData As Brivevik96)
        #Const TRACECODE = True

#If TRACECODE Then
        Dim s1 As String = TagData.GetRawUriString()

        Dim T As Brivevik96 = Nothing
        ' No Try here because TryConvertRawURItoBrivevik96 already turns exceptions into Nothing,
        ' which this test reports as a failure.
        T = TryConvertRawURItoBrivevik96(s1)

        If T IsNot Nothing Then
            Dim s2 As String = T.GetRawUriString()
            If s1 <> s2 Then
                Debug.WriteLine(String.Format("Brivevik96.TestRawUriRoundTrip: Round trip failed for Raw URI '{0}' to '{1}'", s1, s2))
            End If
        Else
            Debug.WriteLine("Brivevik96.TestRawUriRoundTrip: No Brivevik96 returned for Raw URI : " & s1)
        End If
#End If
    End Sub   ' Brivevik96.TestRawUriRoundTrip

    Protected Shared Sub TestTagUriRoundTrip(ByVal TagData As Brivevik96)
        #Const TRACECODE = True

#If TRACECODE Then
        Dim s1 As String = TagData.GetTagUriString()

        Dim T As Brivevik96 = Nothing
        Try
            ' ParseTagEncodingURI throws on a bad URI; the exception is caught and reported, and T
            ' stays Nothing.
            T = ParseTagEncodingURI(s1)
        Catch ex As Exception
            Debug.WriteLine(String.Format("Brivevik96.TestTagUriRoundTrip: Round trip failed for Tag URI '{0}' because '{1}'", s1, ex.Message))
        End Try

        If T IsNot Nothing Then
            Dim s2 As String = T.GetTagUriString()
            If s1 <> s2 Then
                Debug.WriteLine(String.Format("Brivevik96.TestTagUriRoundTrip: Round trip failed for Tag URI '{0}' to '{1}'", s1, s2))
            End If
        End If
#End If
    End Sub   ' Brivevik96.TestTagUriRoundTrip

    Protected Shared Sub TestInvalidTags()
        #Const TRACECODE = True

#If TRACECODE Then

        ' Each entry pairs an input URI with the exception message it is expected to produce. None
        ' of these inputs has the five dotted fields the tag pattern requires, so each is rejected
        ' by the pattern check in ParseTagEncodingURI before any field is converted.
        Dim TestValues As String()() = New String()() { _
            New String() {"urn:mellelio:tag:sgtin-96:8.1.0.100000", "Company prefix value '1' must be greater equal to '100000'."}, _
            New String() {"urn:mellelio:tag:sgtin-96:1.0.100000", "Company prefix value '1' must be greater equal to '100000'."}, _
            New String() {"urn:mellelio:tag:sgtin-96:8.1.100000", "Invalid sgtin-96 format string: 8.1.100000"}, _
            New String() {"urn:mellelio:tag:sgtin-96:1.100000", "Invalid sgtin-96 format string: 1.100000"}, _
            New String() {"urn:mellelio:tag:sgtin-96:1.0.100000", "Company prefix value '1' must be greater equal to '100000'."}, _
            New String() {"urn:mellelio:tag:sgtin-96:8.1.0.123", "Item reference value '123' must be greater equal to '1000'."}, _
            New String() {"urn:mellelio:tag:sgtin-96:8.0.123", "Item reference value '123' must be greater equal to '1000'."}, _
            New String() {"urn:mellelio:tag:sgtin-96:8.0.100000.1000", "Serial '1000' must be greater equal to '100000'."}, _
            New String() {"urn:mellelio:tag:sgtin-96:8.0.100000.999999999999999", "Serial '999999999999999' must be less equal to '999999999999'."} _
        }
        For Each TestCase As String() In TestValues
            Try
                Dim T As Brivevik96 = ParseTagEncodingURI(TestCase(0))
                ' Reached only when parsing succeeds, which for these inputs counts as a failure.
                Debug.WriteLine(String.Format("Brivevik96.TestInvalidTags: Tag '{0}' did NOT throw an exception; parsed = '{1}'", TestCase(0), T.ToString()))
            Catch ex As System.Exception
                ' A thrown exception is reported only when its message differs from the expected
                ' text in the second entry.
                If ex.Message <> TestCase(1) Then
                    Debug.WriteLine(String.Format("Brivevik96.TestInvalidTags: Tag '{0}' threw exception '{1}'", TestCase(0), ex.Message))
                End If
            End Try
        Next
#End If
    End Sub  ' Brivevik96.TestInvalidTags
#End Region
End Class  ' Brivevik96

''' <summary>
''' CLSCompliant(False) is needed because public members take UInt16 values. This class decides
''' which protocol control words and URIs become Brivevik96 tags for NonEPCTagFactory.
''' </summary>
<CLSCompliant(False)> Public Class Brivevik96Factory
    Inherits NonEPCTagSubFactory

    ''' <summary>
    ''' Created once, when the type is first used; the protected constructor keeps code outside this
    ''' class and its subclasses from making more.
    ''' </summary>
    Protected Shared mInstance As Brivevik96Factory = New Brivevik96Factory()
    Public Overloads Shared ReadOnly Property Instance() As Brivevik96Factory
        Get
            Return mInstance
        End Get
    End Property

    Public Overloads Shared Sub Register()
        ' Hands the shared instance to NonEPCTagFactory; RunTests calls this before its round
        ' trips.
        NonEPCTagFactory.Register(mInstance)
    End Sub

    Public Overrides Function IsValidAFI(ByVal AFI As Byte) As Boolean
        Select Case AFI
            ' AFIs 8, 9 and 10 correspond to filter values 0, 1 and 2 through FilterValueToAFI.
            Case 8, 9, 10
                Return True
            Case Else
                Return False
        End Select
    End Function   ' Brivevik96Factory.IsValidAFI

    Public Overrides Function IsValidTagEncoding(ByVal Uri As String) As Boolean
        ' Uses only the full pattern, so the short form without the base prefix is not accepted
        ' here, even though ParseTagEncodingURI completes it.
        Return Regex.IsMatch(Uri, Brivevik96.UriRegexPatternTag)
    End Function   ' Brivevik96Factory.IsValidTagEncoding

    Public Overrides Function Create(ByVal Gen2PC As UInt16, ByVal EPCData() As UInt16) As NonEPCTag
        ' Passes -1 as the bit count; the overload below decides using only the control word and
        ' the EPC words.
        Return Create(-1, Gen2PC, EPCData)
    End Function   ' Brivevik96Factory.Create

    Public Overrides Function Create(ByVal NumBits As Integer, ByVal Gen2PC As UInt16, ByVal EPCData() As UInt16) As NonEPCTag
        ' Screening the control word first means the constructor's AFI check cannot throw here,
        ' since both accept the same AFIs.
        If Not Brivevik96.IsValidGen2PC(Gen2PC) Then
            Return Nothing
        Else
            Dim NewTag As Brivevik96 = New Brivevik96(Gen2PC, EPCData)

            ' Each field is read and written back through its setter before the range checks.
            NewTag.ItemReference = NewTag.ItemReference
            NewTag.Serial = NewTag.Serial

            ' Check tag for validity
            If Not NewTag.IsValid() Then
                ' Tag not valid
                NewTag = Nothing
            End If

            ' Nothing is returned both for a rejected control word and for a tag whose fields fail
            ' IsValid.
            Return NewTag
        End If
    End Function   ' Brivevik96Factory.Create

    Public Overrides Function ParseTagEncodingUri(ByVal Uri As String) As NonEPCTag
        ' Unlike Create, this throws on a bad URI rather than returning Nothing.
        Return Brivevik96.ParseTagEncodingURI(Uri)
    End Function

    ' Protected constructor
    Protected Sub New()
    End Sub   ' New
End Class   ' Brivevik96Factory
