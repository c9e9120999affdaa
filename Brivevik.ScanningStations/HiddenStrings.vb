' These strings are hidden in this source: the calls below stand for the program's own texts,
' which are not given here. Each member answers String.Empty; nothing is decoded.

Partial Public Class FrmMain

    Private Shared Function DOOO0OO00(Key As Integer, Part1 As Object, Part2 As Object, Part3 As Object, Part4 As Object) As String
        Return String.Empty
    End Function

    Private Shared Function GetString(Id As Integer) As String
        Return String.Empty
    End Function

End Class

Namespace dl4pTOyHsMQbSo8Rxd

    Friend NotInheritable Class bymALRf1lpiBkvXQPs

        Public Shared Function SrRdHA1ULg(Id As Integer) As String
            Return String.Empty
        End Function
    End Class
End Namespace
