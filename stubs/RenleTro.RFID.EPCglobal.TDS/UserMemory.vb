' Stand-in for RenleTro.RFID.EPCglobal.TDS's user memory types: a tag's user memory bank words.
Namespace RenleTro.RFID.EPCglobal.TDS

    <CLSCompliant(False)>
    Public Class UserMemory

        Protected Friend mData() As UShort

        Public Sub New(ByVal Data() As UShort)
            mData = CType(Data.Clone(), UShort())
        End Sub

        Public Function GetHexString() As String
            Return EPCMemory.WordsToHex(mData)
        End Function

    End Class

    <CLSCompliant(False)>
    Public Class UserEncoding
        Inherits UserMemory

        Friend Sub New(ByVal Data() As UShort)
            MyBase.New(Data)
        End Sub

    End Class

    <CLSCompliant(False)>
    Public NotInheritable Class UserEncodingFactory

        Private Sub New()
        End Sub

        Public Shared Function Create(ByVal Memory As UserMemory) As UserEncoding
            Return New UserEncoding(Memory.mData)
        End Function

    End Class

End Namespace
