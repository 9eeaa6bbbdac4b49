' The library's example: compress or decompress standard input, or tell whether compression is supported.
Module Program
    Sub Main(args As String())
        Select Case args(0)
            Case "compress" : Console.Write(BExCompression.Compress(Console.In.ReadToEnd()))
            Case "decompress" : Console.Write(BExCompression.DeCompress(Console.In.ReadToEnd()))
            Case "supports" : Console.WriteLine(BExCompression.SupportsCompression)
        End Select
    End Sub
End Module
