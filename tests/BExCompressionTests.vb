''' <summary>
''' xUnit tests that check BExCompression against standard GZip: compressed output is unpacked by
''' hand with GZipStream, a sample made by the gzip tool is decompressed, and empty or malformed
''' input must give an empty string.
''' </summary>
Public Class BExCompressionTests
    ''' <summary>
    ''' Mixes accented Latin and CJK characters so that any encoding mismatch changes the
    ''' round-tripped text.
    ''' </summary>
    Private Const Text As String = "Grüße, 世界"

    <Fact>
    Public Sub Compress_GivesBase64OfGZipData()
        ' With no encoding given, the output must read back as UTF-8, so this pins the default
        ' encoding.
        Dim compressed As String = BExCompression.Compress(Text)

        Using gs As New GZipStream(New MemoryStream(Convert.FromBase64String(compressed)), CompressionMode.Decompress)
            Using reader As New StreamReader(gs, Encoding.UTF8)
                Assert.Equal(Text, reader.ReadToEnd())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub DeCompress_ReadsOutsideGZipAndRoundTripsAnExplicitEncoding()
        ' printf 'Grüße, 世界' | gzip -n | base64 -w0
        Assert.Equal(Text, BExCompression.DeCompress("H4sIAAAAAAAAA3MvOrzn8PxUHYUnO6Y9n9oDAEwMRlIPAAAA"))

        ' Round-tripping with UTF-16 shows the encoding given to Compress must also be given to
        ' DeCompress.
        Dim compressed As String = BExCompression.Compress(Text, Encoding.Unicode)
        Assert.Equal(Text, BExCompression.DeCompress(compressed, Encoding.Unicode))
    End Sub

    <Fact>
    Public Sub EmptyOrBadInput_GivesEmptyString()
        Assert.Equal(String.Empty, BExCompression.Compress(""))
        Assert.Equal(String.Empty, BExCompression.DeCompress(""))
        ' Invalid Base64 must yield an empty string rather than an exception.
        Assert.Equal(String.Empty, BExCompression.DeCompress("not base64!"))
        ' Base64 of "plain text", which is not GZip data.
        Assert.Equal(String.Empty, BExCompression.DeCompress("cGxhaW4gdGV4dA=="))
    End Sub

    <Fact>
    Public Sub SupportsCompression_IsTrue()
        Assert.True(BExCompression.SupportsCompression)
    End Sub
End Class
