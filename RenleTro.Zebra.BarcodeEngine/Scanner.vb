Imports System.Xml.Serialization

''' <summary>
''' One scanner as the driver lists it in its scanners XML (topology, PNP events). Cascaded scanners
''' (those behind a cradle or hub) are its nested "scanners" list.
''' </summary>
<XmlType("scanner")>
Public Class Scanner
  <XmlElement("scannerID")>
  Public ScannerId As Integer
  <XmlElement("serialnumber")>
  Public SerialNumber As String
  <XmlElement("modelnumber")>
  Public ModelNumber As String
  <XmlArray("scanners")>
  <XmlArrayItem("scanner")>
  Public cascadedScanners As New List(Of Scanner)

  ''' <summary>
  ''' Scanners with the same ID are the same scanner, so an unplug event's cascaded scanners can be
  ''' removed from the stored entry.
  ''' </summary>
  Public Overrides Function Equals(obj As Object) As Boolean
    Dim other As Scanner = TryCast(obj, Scanner)
    Return other IsNot Nothing AndAlso other.ScannerId = ScannerId
  End Function

  Public Overrides Function GetHashCode() As Integer
    Return ScannerId
  End Function
End Class
