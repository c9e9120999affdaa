Namespace MelleLio

    ''' <summary>
    ''' Base class for all RenleTro Tags
    ''' </summary>
    ''' <remarks>A RenleTro tag is based on the EPC definition plus a Header byte and a SubHeader byte</remarks>
    <System.Diagnostics.DebuggerDisplay("{ToString(),nq}")>
    <CLSCompliant(False)>
    Public MustInherit Class MelleLioTag

        Inherits RenleTro.RFID.EPCglobal.TDS.NonEPCTag

        ''' <summary>
        ''' Uri namespace for RenleTro tag types
        ''' </summary>
        Public Const UrnMelleLioNamespaceId As String = "mellelio"

        ''' <summary>
        ''' Uri tag type prefix for RenleTro tag types
        ''' </summary>
        Public Const UriMelleLioTagTypePrefix As String = "urn:" & UrnMelleLioNamespaceId & ":tag:"

        ''' <summary>
        ''' Uri tag type regular expression pattern for RenleTro tag types
        ''' </summary>
        Public Const UriMelleLioTagTypeRegexPattern As String = "[a-z]+-[0-9]+"

        ''' <summary>
        ''' Uri tag body regular expression pattern for RenleTro tags
        ''' </summary>
        Public Const UriMelleLioTagBodyRegexPattern As String = ".+"

        ''' <summary>
        ''' Uri encoding regular expression pattern for RenleTro tags
        ''' </summary>
        Public Const UriMelleLioTagEncodingRegexPattern As String = "^" & UriMelleLioTagTypePrefix & UriMelleLioTagTypeRegexPattern & ":" & UriMelleLioTagBodyRegexPattern & "$"

        ''' <summary>
        ''' Uri encoding regular expression pattern for RenleTro tags
        ''' </summary>
        Public Const UriMelleLioTagEncodingRegexPatternTagShort As String = "^" & UriMelleLioTagTypeRegexPattern & ":" & UriMelleLioTagBodyRegexPattern & "$"

        ''' <summary>
        ''' Derived tags give the type part of the URI, which must match
        ''' UriMelleLioTagTypeRegexPattern, or Nothing if the tag has no URI.
        ''' </summary>
        Protected MustOverride ReadOnly Property _UriTagType As String


        ''' <summary>
        ''' Header byte
        ''' </summary>
        Public ReadOnly Property Header As Byte
            Get
                ' An empty EPC array has no header word, so this check throws before indexing.
                If mEPCData.Length < 1 Then Throw New System.Exception("EPC data is too few words for gAI_90 tag")
                ' The header is the high byte of the first EPC word and the sub-header the low
                ' byte, so a word &H1234 gives header &H12 and sub-header &H34.
                Return CType(mEPCData(0) >> 8, Byte)
            End Get
        End Property

        ''' <summary>
        ''' SubHeader byte
        ''' </summary>
        Public ReadOnly Property SubHeader As Byte
            Get
                If mEPCData.Length < 1 Then Throw New System.Exception("EPC data is too few words for gAI_90 tag")
                Return CType(mEPCData(0) And &HFF, Byte)
            End Get
        End Property

        ''' <summary>
        ''' Uri pure identity EPC prefix, or Nothing if Uri is not defined
        ''' </summary>
        Public Overrides ReadOnly Property UriTagPrefix As String
            Get
                ' A Nothing tag type means the tag has no URI form, and no prefix is built.
                Dim ut As String = _UriTagType
                If ut Is Nothing Then Return Nothing
                ' For a tag type "abc-1" this gives "urn:mellelio:tag:abc-1:", the form matched by
                ' UriMelleLioTagEncodingRegexPattern.
                Return UriMelleLioTagTypePrefix & ut & ":"
            End Get
        End Property

#Region " Constructors "
        ''' <summary>
        ''' Constructor for new tag built around raw tag memory data 
        ''' </summary>
        Protected Sub New()
        End Sub

        ''' <summary>
        ''' Constructor for an EPC based on only a header byte and sub-header byte 
        ''' </summary>
        ''' <param name="NumBits">The number of bits of data appearing in tag memory, starting with the EPC</param>
        ''' <param name="AFI">An AFI value</param>
        Protected Sub New(ByVal NumBits As Integer, ByVal AFI As Byte)
            ' The word count comes from NumBits for both the protocol control word and the data
            ' array, so the two agree.
            Dim Gen2PC As UShort = RenleTro.RFID.EPCglobal.TDS.Functions.EncodeProtocolControl(RenleTro.RFID.EPCglobal.TDS.Functions.WordsForNumBits(NumBits), True, AFI)
            Dim EPCData() As UShort = RenleTro.RFID.EPCglobal.TDS.EPCEncoding.CreateEPCDataArray(RenleTro.RFID.EPCglobal.TDS.Functions.WordsForNumBits(NumBits))
            InitMelleLioTag(NumBits, Gen2PC, EPCData)
        End Sub

        ''' <summary>
        ''' Constructor for an EPC based on a header byte and sub-header byte 
        ''' </summary>
        ''' <param name="NumBits">The number of bits of data appearing in tag memory, starting with the EPC</param>
        ''' <param name="AFI">An AFI value</param>
        ''' <param name="Header">A header byte</param>
        ''' <param name="SubHeader">A sub-header byte</param>
        Protected Sub New(ByVal NumBits As Integer, ByVal AFI As Byte, ByVal Header As Byte, ByVal SubHeader As Byte)
            Dim Gen2PC As UShort = RenleTro.RFID.EPCglobal.TDS.Functions.EncodeProtocolControl(RenleTro.RFID.EPCglobal.TDS.Functions.WordsForNumBits(NumBits), True, AFI)
            ' Qualified with MelleLioTag so the overload that writes the header and sub-header is
            ' used, not the library one.
            Dim EPCData() As UShort = MelleLioTag.CreateEPCDataArray(RenleTro.RFID.EPCglobal.TDS.Functions.WordsForNumBits(NumBits), Header, SubHeader)
            InitMelleLioTag(NumBits, Gen2PC, EPCData)
        End Sub

        ''' <summary>
        ''' Constructor for specific-length EPC with raw data
        ''' </summary>
        ''' <param name="NumBits">The number of bits of data appearing in tag memory, starting with the EPC</param>
        ''' <param name="AFI">An AFI value</param>
        ''' <param name="EPCData">EPC tag data as an array of ushort -- EPCData(0) is the first word after the Gen2 Protocol control word</param>
        Protected Sub New(ByVal NumBits As Integer, ByVal AFI As Byte, ByVal EPCData() As UShort)
            Dim Gen2PC As UShort = RenleTro.RFID.EPCglobal.TDS.Functions.EncodeProtocolControl(RenleTro.RFID.EPCglobal.TDS.Functions.WordsForNumBits(NumBits), True, AFI)
            ' The protocol control word's length comes from NumBits, not from the length of
            ' EPCData.
            InitMelleLioTag(NumBits, Gen2PC, EPCData)
        End Sub

        ''' <summary>
        ''' Constructor for specific-length EPC with raw data
        ''' </summary>
        ''' <param name="NumBits">The number of bits of data appearing in tag memory, starting with the EPC</param>
        ''' <param name="Gen2PC">A full Gen2 Protocol Control word, including the NumWords, AFI, and any additional bit flags</param>
        ''' <param name="EPCData">EPC tag data as an array of ushort -- EPCData(0) is the first word after the Gen2 Protocol control word</param>
        Protected Sub New(ByVal NumBits As Integer, ByVal Gen2PC As UShort, ByVal EPCData() As UShort)
            InitMelleLioTag(NumBits, Gen2PC, EPCData)
        End Sub

        Protected Sub InitMelleLioTag(ByVal NumBits As Integer, ByVal Gen2PC As UShort, ByVal EPCData() As UShort)
            Me.InitNonEPCTag(NumBits, Gen2PC, EPCData)
        End Sub

        ''' <summary>
        ''' The data is stored by the base init first, so the header checks run on data already held
        ''' by the tag; EPCData must hold at least one word.
        ''' </summary>
        Protected Sub InitMelleLioTag(ByVal NumBits As Integer, ByVal Gen2PC As UShort, ByVal EPCData() As UShort, ByVal ExpectedHeaderByte As Byte, ByVal ExpectedSubHeaderByte As Byte)
            InitMelleLioTag(NumBits, Gen2PC, EPCData)
            ' Check first header byte
            Dim HeaderByte1 As Byte = CType(EPCData(0) >> 8, Byte)
            ' The header is checked before the sub-header, so data wrong in both bytes reports
            ' only the header.
            If HeaderByte1 <> ExpectedHeaderByte Then
                Dim MsgText As String
                ' Both byte values appear in decimal in this message.
                MsgText = System.String.Format("Tag data is {0} but must be {1}", HeaderByte1, ExpectedHeaderByte)
                Throw New System.ArgumentException(MsgText, "EPCData")
            End If

            ' Check second header byte
            Dim HeaderByte2 As Byte = CType(EPCData(0) And &HFF, Byte)
            If HeaderByte2 <> ExpectedSubHeaderByte Then
                Dim MsgText As String
                MsgText = System.String.Format("Tag data is {0} but must be {1}", HeaderByte2, ExpectedSubHeaderByte)
                Throw New System.ArgumentException(MsgText, "EPCData")
            End If
        End Sub

#End Region ' Constructors

        ''' <summary>
        ''' NumWords must be at least 1, since word 0 is always written; every word after it stays
        ''' zero.
        ''' </summary>
        Protected Shared Function CreateEPCDataArray(ByVal NumWords As Integer, ByVal Header As Byte, ByVal SubHeader As Byte) As UShort()

            ' Create array with capacity for all data words
            Dim EPCData() As UShort = New UShort(NumWords - 1) {}

            ' Initialize first word
            EPCData(0) = CUShort(CUShort(Header) << 8 Or SubHeader)
            Return EPCData

        End Function

    End Class

End Namespace
