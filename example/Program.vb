''' <summary>
''' Command-line wrapper around BExCompression that first prints whether compression is supported,
''' then compresses text or decompresses Base64 and prints the result, optionally with an encoding
''' named by a third argument.
''' </summary>
Module Program
    Function Main(args As String()) As Integer
        Console.WriteLine("SupportsCompression: " & BExCompression.SupportsCompression)
        ' Only two or three arguments are accepted; anything else prints usage and exits with code
        ' 2 before any encoding lookup.
        If args.Length < 2 OrElse args.Length > 3 Then Return Usage()

        ' Encoding.GetEncoding throws for an unknown name, so a bad third argument ends with an
        ' exception rather than usage.
        Dim enc As Encoding = If(args.Length = 3, Encoding.GetEncoding(args(2)), Nothing)
        Select Case args(0)
            Case "compress"
                Console.WriteLine(BExCompression.Compress(args(1), enc))
            Case "decompress"
                Console.WriteLine(BExCompression.DeCompress(args(1), enc))
            Case Else
                Return Usage()
        End Select
        Return 0
    End Function

    Function Usage() As Integer
        Console.WriteLine("usage: example (compress TEXT | decompress BASE64) [ENCODING]")
        Return 2
    End Function
End Module
