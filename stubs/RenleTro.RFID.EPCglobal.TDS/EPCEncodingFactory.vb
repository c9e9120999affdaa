' Stand-in for RenleTro.RFID.EPCglobal.TDS's EPCEncodingFactory: decodes a PC word and EPC words, tag hex,
' a raw URI or a tag URI into the EPCEncoding that claims it.
Imports System.Text.RegularExpressions

Namespace RenleTro.RFID.EPCglobal.TDS

    <CLSCompliant(False)>
    Public NotInheritable Class EPCEncodingFactory

        Private Sub New()
        End Sub

        Public Shared Function Create(ByVal Tag As EPCMemory) As EPCEncoding
            Return Create(Tag.ProtocolControl, Tag.GetEPCData())
        End Function

        ''' <summary>
        ''' Nothing when the PC word's word count is not the number of EPC words. With the toggle bit set the
        ''' registered non-EPC encodings are asked by AFI; without it an SGTIN-96 header gives SGTIN96. Any
        ''' other tag is a plain EPCEncoding.
        ''' </summary>
        Public Shared Function Create(ByVal Gen2PC As UShort, ByVal EPCData() As UShort) As EPCEncoding
            If EPCData Is Nothing OrElse EPCData.Length = 0 OrElse GetNumWordsFromPC(Gen2PC) <> EPCData.Length Then Return Nothing
            Dim Tag As EPCEncoding = Nothing
            If GetNSIToggleBitFromPC(Gen2PC) Then
                Tag = NonEPCTagFactory.Create(Gen2PC, EPCData)
            ElseIf SGTIN96.IsSGTIN96(EPCData) Then
                Tag = New SGTIN96(Gen2PC, EPCData)
            End If
            If Tag Is Nothing Then Tag = New EPCEncoding(Gen2PC, EPCData)
            Return Tag
        End Function

        ''' <summary>Hex of the PC word followed by the EPC words.</summary>
        Public Shared Function TryParseHex(ByVal Hex As String, ByRef Tag As EPCEncoding) As Boolean
            Tag = Nothing
            Dim Words() As UShort = EPCMemory.HexToWords(Hex)
            If Words IsNot Nothing AndAlso Words.Length > 1 Then Tag = Create(Words(0), Words.Skip(1).ToArray())
            Return Tag IsNot Nothing
        End Function

        ''' <summary>urn:epc:raw:Bits[.AAfi].xHex; the PC word is rebuilt from the bit count, toggle bit and AFI.</summary>
        Public Shared Function TryParseRawUri(ByVal Uri As String, ByRef Tag As EPCEncoding) As Boolean
            Tag = Nothing
            Dim M As Match = Regex.Match(If(Uri, ""), EPCMemory.UriRawRegexPattern)
            If M.Success Then
                Dim Words() As UShort = EPCMemory.HexToWords(M.Groups(4).Value)
                Dim NumBits As Integer
                If Words IsNot Nothing AndAlso Integer.TryParse(M.Groups(1).Value, NumBits) AndAlso NumBits = Words.Length * 16 AndAlso Words.Length <= 31 Then
                    Dim HasAFI As Boolean = M.Groups(2).Success
                    Dim AFI As Byte = If(HasAFI, Convert.ToByte(M.Groups(3).Value, 16), CByte(0))
                    Tag = Create(EncodeProtocolControl(Words.Length, HasAFI, AFI), Words)
                End If
            End If
            Return Tag IsNot Nothing
        End Function

        ''' <summary>Tag hex, then a raw URI, then a tag URI of a registered encoding. Never throws.</summary>
        Public Shared Function TryParse(ByVal Text As String, ByRef Tag As EPCEncoding) As Boolean
            Tag = Nothing
            Try
                If TryParseHex(Text, Tag) OrElse TryParseRawUri(Text, Tag) Then Return True
                If Not String.IsNullOrEmpty(Text) Then Tag = NonEPCTagFactory.ParseTagEncodingUri(Text)
            Catch ex As Exception
                Tag = Nothing
            End Try
            Return Tag IsNot Nothing
        End Function

    End Class

End Namespace
