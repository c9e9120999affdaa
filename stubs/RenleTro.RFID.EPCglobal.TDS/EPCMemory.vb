' Stand-in for RenleTro.RFID.EPCglobal.TDS's EPCMemory: a tag's Gen2 PC word and EPC words, as hex and raw URI.
Imports System.Text
Imports System.Text.RegularExpressions

Namespace RenleTro.RFID.EPCglobal.TDS

    <CLSCompliant(False)>
    Public Class EPCMemory

        ''' <summary>Raw URI: urn:epc:raw:Bits.xHex, or urn:epc:raw:Bits.AAfi.xHex when the toggle bit is set.</summary>
        Friend Const UriRawPrefix As String = "urn:epc:raw:"
        Friend Const UriRawRegexPattern As String = "^(?i)urn:epc:raw:([0-9]+)(\.A([0-9A-F]{2}))?\.x([0-9A-F]+)$"

        Protected mNumBits As Integer
        Protected mProtocolControl As UShort
        Protected mEPCData() As UShort = New UShort() {}

        Protected Sub New()
        End Sub

        Public Sub New(ByVal Gen2PC As UShort, ByVal EPCData() As UShort)
            mNumBits = EPCData.Length * 16
            mProtocolControl = Gen2PC
            mEPCData = CType(EPCData.Clone(), UShort())
        End Sub

        Public ReadOnly Property ProtocolControl As UShort
            Get
                Return mProtocolControl
            End Get
        End Property

        Public ReadOnly Property AFI As Byte
            Get
                Return GetAFIFromPC(mProtocolControl)
            End Get
        End Property

        Public Function GetEPCData() As UShort()
            Return CType(mEPCData.Clone(), UShort())
        End Function

        ''' <summary>PC word then EPC words, four upper-case hex digits each.</summary>
        Public Function GetHexStringFull() As String
            Return mProtocolControl.ToString("X4") & WordsToHex(mEPCData)
        End Function

        Public Function GetRawUriString() As String
            Dim AfiPart As String = If(GetNSIToggleBitFromPC(mProtocolControl), ".A" & AFI.ToString("X2"), "")
            Return UriRawPrefix & (mEPCData.Length * 16).ToString() & AfiPart & ".x" & WordsToHex(mEPCData)
        End Function

        Public Overrides Function ToString() As String
            Return GetHexStringFull()
        End Function

        ''' <summary>Orders by PC word, then EPC words; Nothing sorts first.</summary>
        Public Shared Function Compare(ByVal v1 As EPCMemory, ByVal v2 As EPCMemory) As Integer
            If v1 Is Nothing OrElse v2 Is Nothing Then Return (v1 IsNot Nothing).CompareTo(v2 IsNot Nothing)
            If v1.mProtocolControl <> v2.mProtocolControl Then Return v1.mProtocolControl.CompareTo(v2.mProtocolControl)
            For i As Integer = 0 To Math.Min(v1.mEPCData.Length, v2.mEPCData.Length) - 1
                If v1.mEPCData(i) <> v2.mEPCData(i) Then Return v1.mEPCData(i).CompareTo(v2.mEPCData(i))
            Next
            Return v1.mEPCData.Length.CompareTo(v2.mEPCData.Length)
        End Function

        Friend Shared Function WordsToHex(ByVal Words() As UShort) As String
            Dim sb As New StringBuilder()
            For Each w As UShort In Words
                sb.Append(w.ToString("X4"))
            Next
            Return sb.ToString()
        End Function

        ''' <summary>Nothing unless the text is whole words of hex digits.</summary>
        Friend Shared Function HexToWords(ByVal Hex As String) As UShort()
            If String.IsNullOrEmpty(Hex) OrElse Hex.Length Mod 4 <> 0 OrElse Not Regex.IsMatch(Hex, "^[0-9A-Fa-f]+$") Then Return Nothing
            Dim Words(Hex.Length \ 4 - 1) As UShort
            For i As Integer = 0 To Words.Length - 1
                Words(i) = Convert.ToUInt16(Hex.Substring(i * 4, 4), 16)
            Next
            Return Words
        End Function

    End Class

End Namespace
