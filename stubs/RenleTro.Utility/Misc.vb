' Stand-in for RenleTro.Utility's Misc helpers.
Namespace RenleTro.Utility

    Public NotInheritable Class Misc
        Private Sub New()
        End Sub

        ''' <summary>FileName with every character that a file name may not hold replaced by Replacement.</summary>
        Public Shared Function RemoveIllegalCharsInFileName(FileName As String, Replacement As String) As String
            Dim Illegal As Char() = IO.Path.GetInvalidFileNameChars().Concat({"\"c, "/"c, ":"c, "*"c, "?"c, """"c, "<"c, ">"c, "|"c}).ToArray()
            Dim Result As New Text.StringBuilder
            For Each C As Char In If(FileName, "")
                If Illegal.Contains(C) Then Result.Append(Replacement) Else Result.Append(C)
            Next
            Return Result.ToString()
        End Function
    End Class

End Namespace
