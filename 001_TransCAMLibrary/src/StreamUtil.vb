''' <summary>
''' Moves bytes between streams, byte arrays and files, and Deflate-compresses or decompresses byte
''' arrays in memory. The three CopyTo overloads share one read-write loop, and the declared type of
''' the output argument picks which one runs. getBytesFromStream sizes its array from the stream's
''' Length, so it needs a seekable stream at its start to fill the array. The Deflate pair swallow
''' exceptions and return Nothing on failure.
''' </summary>
Module StreamUtil
    Public Sub exporterDataDansFichier(ByVal data As Byte(), filePath As String)
        Using strm As New IO.FileStream(filePath, IO.FileMode.Create)
            strm.Write(data, 0, data.Length)
            strm.Close()
        End Using
    End Sub

    Public Sub CopyTo(ByRef input As IO.Stream, ByRef output As IO.Stream)
        Dim bytes As Integer
        ' 2 ^ 14 is a Double converted to the upper bound, and VB bounds are inclusive, so the
        ' buffer holds 16385 bytes.
        Dim buffer(2 ^ 14) As Byte 'buffer de 16384 = limite de capacité d'envoi des données sur socket.
        bytes = input.Read(buffer, 0, buffer.Length)
        ' Read returning 0 means end of stream, and each partial read is written with its actual
        ' count.
        Do While bytes > 0
            output.Write(buffer, 0, bytes)
            bytes = input.Read(buffer, 0, buffer.Length)
        Loop
    End Sub

    ''' <summary>
    ''' Writes pass through GZip compression, and the caller must close the GZipStream to complete
    ''' the output.
    ''' </summary>
    Public Sub CopyTo(ByVal input As IO.Stream, ByRef output As IO.Compression.GZipStream)
        Dim buffer(2 ^ 14) As Byte 'buffer de 16384 = limite de capacité d'envoi des données sur socket.
        Dim bytes As Integer
        bytes = input.Read(buffer, 0, buffer.Length)
        Do While bytes > 0
            output.Write(buffer, 0, bytes)
            bytes = input.Read(buffer, 0, buffer.Length)
        Loop
    End Sub
    Public Sub CopyTo(ByVal input As IO.Stream, ByRef output As IO.FileStream)
        Dim buffer(2 ^ 14) As Byte 'buffer de 16384 = limite de capacité d'envoi des données sur socket.
        Dim bytes As Integer
        bytes = input.Read(buffer, 0, buffer.Length)
        Do While bytes > 0
            output.Write(buffer, 0, bytes)
            bytes = input.Read(buffer, 0, buffer.Length)
        Loop
    End Sub

    Public Function getBytesFromStream(ms As System.IO.Stream) As Byte()
        ' Upper bound Length - 1 gives exactly Length bytes, and an empty stream gives an empty
        ' array. CInt throws OverflowException past Integer range.
        Dim b(CInt(ms.Length - 1)) As Byte
        Dim length As Integer = CInt(ms.Length)

        Dim Incr As Integer = 0
        Dim actualLen As Int32
        While length > 0
            actualLen = ms.Read(b, Incr, length)
            ' If the stream ends early, the unread tail of the array stays zero.
            If actualLen = 0 Then Exit While
            Incr += actualLen
            length -= actualLen
        End While
        length = b.Length
        Return b
    End Function

    Public Function CompressDeflate(data As Byte()) As Byte()
        Dim result As Byte() = Nothing
        Try
            Using inputStream As New System.IO.MemoryStream
                Using outputStream As New System.IO.Compression.DeflateStream(inputStream,
                                                                              System.IO.Compression.CompressionMode.Compress)
                    ' Leaving this Using block disposes the DeflateStream, which flushes the final
                    ' block, so ToArray has to come after it.
                    outputStream.Write(data, 0, data.Length)
                End Using
                result = inputStream.ToArray()
            End Using
        Catch ex As Exception

        End Try
        Return result
    End Function
    Public Function DeCompressDeflate(data As Byte()) As Byte()
        Dim result As Byte() = Nothing
        Dim retour As New IO.MemoryStream
        Try
            Using dataStream As New IO.MemoryStream(data)
                Using outputStream As New IO.Compression.DeflateStream(dataStream, IO.Compression.CompressionMode.Decompress)
                    ' ToArray below returns the whole buffer whatever retour's position is.
                    outputStream.CopyTo(retour)
                End Using
                result = retour.ToArray
            End Using
        Catch ex As Exception

        End Try
        Return result
    End Function
End Module
