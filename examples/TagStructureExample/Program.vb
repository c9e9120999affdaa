Imports RenroVo.Brivevik.TagStructure

' Decodes two Brivevik96 tag reads (PC word and EPC as hex) and one foreign SGTIN-96 tag, and prints the fields.
Module Program

    Sub Main()
        Brivevik96Factory.Register()

        For Each Hex As String In New String() {"3108000A257BF461A840000186A0", "3109000A257BF461A88000030D40", "30003074257BF7194E4000001A85"}
            Dim Tag As Brivevik96 = Brivevik96.TryConvertTagHexToBrivevik96(Hex)
            Console.WriteLine(Hex)
            If Tag Is Nothing Then
                Console.WriteLine("  not a Brivevik96 tag: " & Brivevik96.TryConvertTagHexToEPCEncoding(Hex).GetTagUriString())
            Else
                Console.WriteLine("  FilterValue {0}, Partition {1}, CompanyPrefix {2}, ItemReference {3}, Serial {4}",
                                  CInt(Tag.FilterValue), Tag.Partition, Tag.CompanyPrefix, Tag.ItemReference, Tag.Serial)
                Console.WriteLine("  raw URI " & Tag.GetRawUriString())
            End If
        Next
    End Sub

End Module
