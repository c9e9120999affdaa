' Opens the barcode engine against the devices stand-in (stubs/Devices, started first), lists the
' scanner, and prints the first two barcodes sent to it ("barcode <text>" lines typed into the stand-in).
Imports System.Threading
Imports RenleTro.Zebra.BarcodeEngine

Module Program

    Function Main() As Integer
        Dim engine As New BarcodeEngine()
        Dim reads As New CountdownEvent(2)
        AddHandler engine.BarcodeRead, Sub(scanner, data)
                                           Console.WriteLine("barcode from scanner {0}: {1}", scanner.ScannerId, data.BarcodeData())
                                           If Not reads.IsSet Then reads.Signal()
                                       End Sub

        Dim count As Integer = engine.Open()
        Console.WriteLine("{0} scanner(s)", count)
        For Each scanner As Scanner In engine.ConnectedScanners
            Console.WriteLine("scanner {0}: model {1}, serial {2}", scanner.ScannerId, scanner.ModelNumber, scanner.SerialNumber)
        Next
        If count = 0 Then
            Console.WriteLine("no scanner: start the devices stand-in first")
            engine.Close()
            Return 1
        End If

        Console.WriteLine("waiting for two barcodes")
        Dim done As Boolean = reads.Wait(TimeSpan.FromMinutes(2))
        engine.Close()
        Return If(done, 0, 1)
    End Function

End Module
