' Stand-in for the maker's RenleTro.Utility library (not served by any registry): array helpers.
Namespace RenleTro.Utility

    Public NotInheritable Class ArrayEx
        Private Sub New()
        End Sub

        ''' <summary>Count elements of Source from Start.</summary>
        Public Shared Function GetSubset(Of T)(Source() As T, Start As Integer, Count As Integer) As T()
            Dim Result(Count - 1) As T
            Array.Copy(Source, Start, Result, 0, Count)
            Return Result
        End Function

        ''' <summary>Each element formatted (hex of the element's width when Format is empty), joined by Separator.</summary>
        Public Shared Function AsString(Of T As IFormattable)(Source() As T, Format As String, Optional Separator As String = "") As String
            If String.IsNullOrEmpty(Format) Then Format = "X" & (Runtime.InteropServices.Marshal.SizeOf(GetType(T)) * 2)
            Return String.Join(Separator, Source.Select(Function(Item) Item.ToString(Format, Globalization.CultureInfo.InvariantCulture)))
        End Function

        ''' <summary>0 when both hold the same elements; else the sign of the first difference, or of the length difference.</summary>
        Public Shared Function Compare(Of T As IComparable(Of T))(First() As T, Second() As T) As Integer
            For Index As Integer = 0 To Math.Min(First.Length, Second.Length) - 1
                Dim Result As Integer = First(Index).CompareTo(Second(Index))
                If Result <> 0 Then Return Math.Sign(Result)
            Next
            Return First.Length.CompareTo(Second.Length)
        End Function
    End Class

End Namespace
