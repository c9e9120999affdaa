' Stand-in for RenleTro.Utility's XmlHelper: XmlSerializer round trip of a typed object.
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

Namespace RenleTro.Utility

    Public NotInheritable Class XmlHelper
        Private Sub New()
        End Sub

        ''' <summary>The object as XML without declaration or namespaces.</summary>
        Public Shared Function XmlSerialize(Of T)(Value As T) As String
            Dim Names As New XmlSerializerNamespaces()
            Names.Add("", "")
            Using Writer As New StringWriter()
                Using Xml As XmlWriter = XmlWriter.Create(Writer, New XmlWriterSettings With {.OmitXmlDeclaration = True})
                    Call New XmlSerializer(GetType(T)).Serialize(Xml, Value, Names)
                End Using
                Return Writer.ToString()
            End Using
        End Function

        Public Shared Function XmlDeserialize(Of T)(Xml As String) As T
            Using Reader As New StringReader(Xml)
                Return CType(New XmlSerializer(GetType(T)).Deserialize(Reader), T)
            End Using
        End Function
    End Class

End Namespace
