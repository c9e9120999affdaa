' Stand-in for the Core service's database: the stations (with activation keys and antennas), parts,
' sales order masters and lines and customer sales orders, read from a plain XML file and kept in memory.
Imports System.Globalization
Imports System.Xml.Linq
Imports RenleTro.Brivevik.Core

Namespace Brivevik.CoreService

    Public Class CoreData
        Public ReadOnly Stations As New List(Of StationMaster)
        Public ReadOnly Antennas As New List(Of AntennaMaster)
        Public ReadOnly Parts As New List(Of Part)
        Public ReadOnly SalesOrders As New List(Of SalesOrderMstr)
        Public ReadOnly SalesOrderLines As New List(Of SalesOrderDetl)
        Public ReadOnly CustomerSalesOrders As New List(Of CustomerSalesOrder)

        ''' <summary>Reads the file; record ids are numbered from 1 in file order.</summary>
        Public Shared Function Load(ByVal FilePath As String) As CoreData
            Dim Root As XElement = XDocument.Load(FilePath).Root
            Dim Data As New CoreData
            For Each E As XElement In Root.Elements("Station")
                Dim Stn As New StationMaster(Text(E, "Name"), Text(E, "Description"), Text(E, "IPAddress"))
                Stn.StationType = Text(E, "StationType")
                Stn.ActivationKey = Text(E, "ActivationKey")
                Data.Stations.Add(Stn)
                For Each A As XElement In E.Elements("Antenna")
                    Data.Antennas.Add(New AntennaMaster With {._id = Data.Antennas.Count + 1, .StationName = Stn.Name,
                        .PortalName = Text(A, "PortalName"), .AntennaID = CInt(Number(A, "AntennaID")),
                        .RFIDAntenna = CInt(Number(A, "RFIDAntenna")), .TxPower = Number(A, "TxPower"),
                        .RxSensitivity = CInt(Number(A, "RxSensitivity")), .Enabled = Text(A, "Enabled") = "true"})
                Next
            Next
            For Each E As XElement In Root.Elements("Part")
                Dim P As New Part(Text(E, "PartNumber"), Text(E, "Description"), Text(E, "ItemReference"))
                P.Company = Text(E, "Company")
                P.RecordID = Data.Parts.Count + 1
                Data.Parts.Add(P)
            Next
            For Each E As XElement In Root.Elements("SalesOrder")
                Dim SO As New SalesOrderMstr(Data.SalesOrders.Count + 1, Text(E, "SalesOrderID"), Text(E, "CustomerName"),
                                             CLng(Number(E, "AssetQTY")), Day(E, "CompleteDate"), Text(E, "Status"), DateTime.Now)
                Data.SalesOrders.Add(SO)
                For Each L As XElement In E.Elements("Line")
                    Data.SalesOrderLines.Add(New SalesOrderDetl(Data.SalesOrderLines.Count + 1, SO.SalesOrderID, Text(L, "PartNumber"),
                        CLng(Number(L, "Qty")), Text(L, "Description"), Text(L, "Serial"), Nothing, True, Nothing, DateTime.Now))
                Next
            Next
            For Each E As XElement In Root.Elements("CustomerSalesOrder")
                Data.CustomerSalesOrders.Add(New CustomerSalesOrder(Data.CustomerSalesOrders.Count + 1, Text(E, "SalesOrderID"),
                    Text(E, "PartNumber"), CLng(Number(E, "Qty")), Text(E, "ItemReference"), Text(E, "Description"),
                    Text(E, "Serial"), Text(E, "Status"), Day(E, "CompleteDate"), Text(E, "Notes"), DateTime.Now, DateTime.Now))
            Next
            Return Data
        End Function

        Private Shared Function Text(ByVal E As XElement, ByVal Name As String) As String
            Dim A As XAttribute = E.Attribute(Name)
            Return If(A Is Nothing, Nothing, A.Value)
        End Function

        Private Shared Function Number(ByVal E As XElement, ByVal Name As String) As Double
            Dim Value As String = Text(E, Name)
            Return If(String.IsNullOrEmpty(Value), 0, Double.Parse(Value, CultureInfo.InvariantCulture))
        End Function

        Private Shared Function Day(ByVal E As XElement, ByVal Name As String) As Date
            Dim Value As String = Text(E, Name)
            Return If(String.IsNullOrEmpty(Value), Date.MinValue, Date.ParseExact(Value, "yyyy-MM-dd", CultureInfo.InvariantCulture))
        End Function
    End Class

End Namespace
