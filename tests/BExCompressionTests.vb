Public Class BExCompressionTests
    <Fact>
    Public Sub CompressGivesBase64OfGzip()
        Dim text As String = "Grüße, 世界"
        Dim output As New MemoryStream
        Using zip As New GZipStream(New MemoryStream(Convert.FromBase64String(BExCompression.Compress(text))), CompressionMode.Decompress)
            zip.CopyTo(output)
        End Using
        Assert.Equal(Encoding.UTF8.GetBytes(text), output.ToArray())
    End Sub

    <Fact>
    Public Sub DeCompressReadsGzipOfTheGzipCommand()
        ' printf 'Grüße' | gzip -n | base64 -w0
        Assert.Equal("Grüße", BExCompression.DeCompress("H4sIAAAAAAAAA3MvOrzn8PxUAHFw0/sHAAAA"))
    End Sub

    <Fact>
    Public Sub SupportsCompressionWhenTheRuntimeLoads()
        Assert.True(BExCompression.SupportsCompression)
    End Sub

    <Fact>
    Public Sub RoundTripsTheEmptyTextAndATextOfManyReads()
        Dim random As New Random(1)
        Dim large As New String(Enumerable.Range(0, 3000000).Select(Function(i) ChrW(32 + random.Next(400))).ToArray())
        For Each text As String In {"", large}
            Assert.Equal(text, BExCompression.DeCompress(BExCompression.Compress(text)))
        Next
    End Sub
End Class
