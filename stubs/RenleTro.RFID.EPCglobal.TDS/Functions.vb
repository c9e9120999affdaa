' Stand-in for RenleTro.RFID.EPCglobal.TDS's Functions: the Gen2 protocol control (PC) word.
' PC word bits: 15-11 EPC length in words, 10 UMI, 9 XI, 8 toggle (NSI), 7-0 AFI.
Namespace RenleTro.RFID.EPCglobal.TDS

    <CLSCompliant(False)>
    Public Module Functions

        Public Function WordsForNumBits(ByVal NumBits As Integer) As Integer
            Return (NumBits + 15) \ 16
        End Function

        Public Function EncodeProtocolControl(ByVal NumWords As Integer, ByVal ToggleBit As Boolean, ByVal AFI As Byte) As UShort
            If NumWords < 0 OrElse NumWords > 31 Then Throw New ArgumentOutOfRangeException("NumWords", NumWords, "A PC word holds 0 to 31 words")
            Return CUShort((NumWords << 11) Or If(ToggleBit, &H100, 0) Or AFI)
        End Function

        Public Function GetNumWordsFromPC(ByVal Gen2PC As UShort) As Integer
            Return Gen2PC >> 11
        End Function

        Public Function GetNSIToggleBitFromPC(ByVal Gen2PC As UShort) As Boolean
            Return (Gen2PC And &H100US) <> 0
        End Function

        Public Function GetAFIFromPC(ByVal Gen2PC As UShort) As Byte
            Return CByte(Gen2PC And &HFFUS)
        End Function

    End Module

End Namespace
