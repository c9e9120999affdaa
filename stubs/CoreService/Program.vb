' Stand-in for the Core service program: CoreService.exe [data file] [base port] hosts the service
' until "quit" is typed (with standard input closed it runs until it is killed).
Imports System.IO

Namespace Brivevik.CoreService

    Public Module Program
        Public Function Main(ByVal Args() As String) As Integer
            Dim DataFile As String = If(Args.Length > 0, Args(0), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CoreData.xml"))
            Dim BasePort As Integer = If(Args.Length > 1, Integer.Parse(Args(1)), CoreServiceHost.DefaultBasePort)
            Dim Host As New CoreServiceHost(DataFile, BasePort)
            Host.Service.Log = Console.Out
            Host.Start()
            Console.WriteLine("Core service stand-in, data from {0}", DataFile)
            Console.WriteLine("  ICoreService         {0}", Host.CoreServiceAddress)
            Console.WriteLine("  ICoreUIService       {0}", Host.CoreUIServiceAddress)
            Console.WriteLine("  ICoreServiceEmbedded {0}", Host.CoreServiceEmbeddedAddress)
            Console.WriteLine("Type quit to stop.")
            Dim Line As String = Console.ReadLine()
            While Line IsNot Nothing AndAlso Line.Trim() <> "quit"
                Line = Console.ReadLine()
            End While
            If Line Is Nothing Then Threading.Thread.Sleep(Threading.Timeout.Infinite)
            Host.Stop()
            Return 0
        End Function
    End Module

End Namespace
