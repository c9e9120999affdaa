' Stand-in for RenleTro.RFID.EPCglobal.TDS's exceptions: a field value outside its range, a tag URI that does not parse.
Namespace RenleTro.RFID.EPCglobal.TDS

    Public Class EPCFieldOutOfRangeException
        Inherits Exception

        Public Sub New(ByVal EncodingScheme As String, ByVal FieldName As String, ByVal Value As Object, ByVal MinValue As Object, ByVal MaxValue As Object)
            MyBase.New(If(CDec(Value) < CDec(MinValue),
                          String.Format("{0} {1} value '{2}' must be greater equal to '{3}'.", EncodingScheme, FieldName, CDec(Value), MinValue),
                          String.Format("{0} {1} value '{2}' must be less equal to '{3}'.", EncodingScheme, FieldName, CDec(Value), MaxValue)))
        End Sub
    End Class

    Public Class EPCUriInvalidException
        Inherits Exception

        ''' <summary>The message names the text after the last ':' of the URI.</summary>
        Public Sub New(ByVal EncodingScheme As String, ByVal Uri As String)
            MyBase.New(String.Format("Invalid {0} format string: {1}", EncodingScheme, If(Uri, "").Substring(If(Uri, "").LastIndexOf(":"c) + 1)))
        End Sub
    End Class

End Namespace
