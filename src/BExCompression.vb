' Turns text into Base64-encoded GZip data and back, encoding text as UTF-8 unless another
' Encoding is passed, which must match on both sides. Each direction returns an empty string for
' empty input and for any exception it catches. SupportsCompression reports False only when
' calling Compress raises FileNotFoundException.
Imports System.IO
Imports System.IO.Compression
Imports System.Text
Public Class BExCompression
    ''' <summary>
    '''  new function to test if deployment of compression functionality in binary libraries.
    ''' </summary>
    Public Shared ReadOnly Property SupportsCompression As Boolean
        Get
            Try
                Compress("")
                Return True
            Catch ex As System.IO.FileNotFoundException
                Trace.WriteLine("BExCompression.SupportsCompression: Compression NOT supported" & vbNewLine & ex.Message)
                Return False
            End Try
        End Get
    End Property
    Public Shared Function Compress(ByVal iString As String, Optional ByVal iEncoding As Encoding = Nothing) As String
        ' Nothing input throws here, outside the Try, because Length is read on it.
        If iString.Length = 0 Then Return String.Empty

        If iEncoding Is Nothing Then iEncoding = System.Text.Encoding.UTF8

        Try
            Dim bytes As Byte() = iEncoding.GetBytes(iString)

            Using mso As New MemoryStream()
                ' Disposing the GZipStream writes its final block and footer into mso and closes
                ' mso; ToArray still works on a closed MemoryStream, so it must run after this
                ' Using ends.
                Using gs As New GZipStream(mso, CompressionMode.Compress)
                    gs.Write(bytes, 0, bytes.Length)
                End Using
                Return Convert.ToBase64String(mso.ToArray())
            End Using
        Catch ex As Exception
            ' multiple errors in case compression is not supported.
            Return String.Empty
        End Try
    End Function

    Public Shared Function DeCompress(ByVal iString As String, Optional ByVal iEncoding As Encoding = Nothing) As String
        If iString.Length = 0 Then Return String.Empty

        If iEncoding Is Nothing Then iEncoding = System.Text.Encoding.UTF8

        Try
            ' Bad Base64, or data that is not GZip, throws and falls to the Catch, giving an empty
            ' string.
            Dim compressedBytes As Byte() = Convert.FromBase64String(iString)
            Using gs As New GZipStream(New MemoryStream(compressedBytes), CompressionMode.Decompress)
                Dim buffer As Byte() = New Byte(4095) {}
                Using mso As New MemoryStream()
                    Dim readBytes As Integer
                    Do
                        ' Read returns 0 only at end of stream, which ends the loop; each pass
                        ' copies at most 4096 bytes.
                        readBytes = gs.Read(buffer, 0, buffer.Length)
                        If readBytes > 0 Then mso.Write(buffer, 0, readBytes)
                    Loop While readBytes > 0
                    Return iEncoding.GetString(mso.ToArray())
                End Using
            End Using
        Catch ex As Exception
            ' multiple errors in case compression is not supported.
            Return String.Empty
        End Try
    End Function
End Class
