' GZip helpers for byte arrays and files. Decompress inflates a buffer through
' ExtractBytesFromStream, which grows its array one block at a time until the stream is exhausted.
' The two Compress overloads gzip a file's bytes or a byte array into memory and copy out the
' finished stream. CompressFile and DecompressFile stream from file to file in chunks of about 64
' KB.
Imports System.IO
Imports System.IO.Compression

#Region " Compression Helper Class "

Public Module Compression


#Region " Byte Array Data Compression / Decompression "

    Public Function Decompress(buffer As Byte()) As Byte()
        Using stream As New MemoryStream(buffer)

            Using compressionStream As New GZipStream(stream, CompressionMode.Decompress)
                ' The compressed length serves as the read block size; any positive size would do,
                ' because the loop keeps reading until Read returns 0.
                Dim bytes As Byte() = ExtractBytesFromStream(compressionStream, buffer.Length)
                Return bytes
            End Using
        End Using
    End Function

    Private Function ExtractBytesFromStream(stream As Stream, dataBlock As Int32) As Byte()
        Dim offset As Int32 = 0
        Dim data As Byte() = Nothing
        Try
            While True
                ' Each pass makes room for a full block after offset, plus one spare byte, before
                ' reading. With a block of 100 and reads of 100 and then 40, offset reaches 140
                ' and the final resize trims the array to 140 bytes.
                Array.Resize(data, offset + dataBlock + 1)
                Dim readBytes As Int32 = stream.Read(data, offset, dataBlock)
                If readBytes = 0 Then
                    '# Ended reading of the stream so resize the array as needed
                    Array.Resize(data, offset - 1 + 1)
                    Exit While
                End If

                offset += readBytes
            End While
            Return data
        Catch ex As Exception
            ' Any read error, such as data that is not valid gzip, gives Nothing instead of an
            ' exception.
            Return Nothing
        End Try
    End Function

    Public Function Compress(filename As String) As Byte()
        Using stream As New FileStream(filename, FileMode.Open, FileAccess.Read, FileShare.Read)
            Dim data As Byte() = New Byte(CInt(stream.Length - 1)) {}
            Dim readBytes As Integer = stream.Read(data, 0, data.Length)

            ' A short read returns Nothing rather than compressing part of the file.
            If readBytes <> data.Length Then
                stream.Close()
                Return Nothing
            End If
            stream.Close()

            Using compressionStream As New MemoryStream()

                ' With leaveOpen set to True, the MemoryStream stays usable after the GZipStream
                ' closes. Closing the GZipStream first writes the final gzip block, so Length then
                ' covers the whole output.
                Using gzStream As New GZipStream(compressionStream, CompressionMode.Compress, True)
                    gzStream.Write(data, 0, data.Length)
                    gzStream.Close()
                    compressionStream.Position = 0
                    Dim compressedData As Byte() = New Byte(CInt(compressionStream.Length - 1)) {}
                    compressionStream.Read(compressedData, 0, CInt(compressionStream.Length))
                    Return compressedData

                End Using

            End Using
        End Using

    End Function

    Public Function Compress(data As Byte()) As Byte()
        Using compressionStream As New MemoryStream()

            Using gzStream As New GZipStream(compressionStream, CompressionMode.Compress, True)
                gzStream.Write(data, 0, data.Length)
                gzStream.Close()
                compressionStream.Position = 0
                Dim compressedData As Byte() = New Byte(CInt(compressionStream.Length - 1)) {}
                compressionStream.Read(compressedData, 0, CInt(compressionStream.Length))
                Return compressedData
            End Using

        End Using
    End Function

#End Region


#Region " File Compression / Decompression "

    Public Sub CompressFile(source As String, destination As String)
        Using stream As FileStream = New FileStream(source, FileMode.Open, FileAccess.Read, FileShare.Read)
            Using destinationStream As FileStream = File.Create(destination)

                Using compressionStream As New GZipStream(destinationStream, CompressionMode.Compress)
                    ' New Byte(65536) allocates 65,537 bytes, because VB array bounds are upper
                    ' indices. The loop ends when Read returns 0 at end of input.
                    Dim buffer As Byte() = New Byte(65536) {}
                    Dim count As Int32 = stream.Read(buffer, 0, buffer.Length)

                    While count <> 0
                        compressionStream.Write(buffer, 0, count)
                        count = stream.Read(buffer, 0, buffer.Length)
                    End While

                End Using
            End Using
        End Using
    End Sub

    Public Sub DecompressFile(source As String, destination As String)
        Using stream As New FileStream(source, FileMode.Open, FileAccess.Read, FileShare.Read)
            Using destinationStream As FileStream = File.Create(destination)

                Using compressionStream As New GZipStream(stream, CompressionMode.Decompress)
                    Dim buffer As Byte() = New Byte(65536) {}
                    Dim count As Int32 = compressionStream.Read(buffer, 0, buffer.Length)

                    While count <> 0
                        destinationStream.Write(buffer, 0, count)
                        count = compressionStream.Read(buffer, 0, buffer.Length)
                    End While

                End Using
            End Using
        End Using
    End Sub

#End Region

End Module

#End Region
