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
End Class
