' Compresses and decompresses data with GZip, either for byte arrays or for files. Byte-array work
' is done in memory through a MemoryStream, while the file methods stream data between two
' FileStreams in chunks. Decompress hands its GZipStream to ExtractBytesFromStream, which grows
' its output as it reads because the unpacked size is not known beforehand. Compress(filename)
' reads the whole file into memory and then runs the same compression steps as Compress(data).
Imports System.IO.Compression
Imports System.IO
Public Class Compression
    Public Function Decompress(buffer As Byte()) As Byte()
        'http://www.codeproject.com/Articles/13458/A-Simple-Compression-Utility-using-GZipStream#heading0008
        Using ms As MemoryStream = New MemoryStream(buffer)
            Using decompressioin As GZipStream = New GZipStream(ms, CompressionMode.Decompress)
                ' The compressed length only sets the chunk size for each read; the decompressed
                ' output can be larger, and the array grows one chunk at a time.
                Return Me.ExtractBytesFromStream(decompressioin, buffer.Length)
            End Using
        End Using
    End Function

    Public Function ExtractBytesFromStream(stream As Stream, dataBlock As Integer) As Byte()
        Dim readData As Byte() = Nothing
        Dim totalRead As Integer = 0
        Try
            Do
                ' Each pass widens the array so a full dataBlock fits after totalRead. For
                ' example, with dataBlock 100 and 150 bytes of data, the array grows to 101 then
                ' 201 elements, the reads return 100 then 50, and a third read of 0 ends the loop.
                ReDim Preserve readData(totalRead + dataBlock)
                Dim bytesRead As Integer = stream.Read(readData, totalRead, dataBlock)
                If bytesRead = 0 Then Exit Do
                totalRead += bytesRead
            Loop

            ' Trims the array to exactly totalRead bytes. With no data the upper bound is -1,
            ' which gives an empty array. Any exception during reading returns Nothing instead.
            ReDim Preserve readData(totalRead - 1)
            Return readData
        Catch ex As Exception
            Return Nothing
        End Try
    End Function


    Public Function Compress(filename As String) As Byte()
        ' http://stackoverflow.com/questions/992019/c-sharp-in-memory-byte-array-compression
        Using fs As FileStream = New System.IO.FileStream(filename, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read)
            Dim data = New Byte(fs.Length - 1) {}
            Dim read = fs.Read(data, 0, data.Length)
            ' Only one Read call is made, so if it returns fewer bytes than the file length the
            ' method returns Nothing rather than compressing partial data.
            If read <> data.Length Then
                fs.Close()
                Return Nothing
            End If
            fs.Close()

            Using ms As New MemoryStream()
                ' leaveOpen is True, so closing the GZipStream writes the GZip trailer into ms
                ' while ms stays open to be copied into cdata.
                Using gzipstream As GZipStream = New GZipStream(ms, CompressionMode.Compress, True)
                    gzipstream.Write(data, 0, data.Length)
                    gzipstream.Close()
                    ms.Position = 0
                    Dim cdata = New Byte(ms.Length - 1) {}
                    ms.Read(cdata, 0, ms.Length)
                    Return cdata
                End Using
            End Using
        End Using
    End Function

    Public Function Compress(data As Byte()) As Byte()
        Using ms As New MemoryStream()
            Using gzipstream As GZipStream = New GZipStream(ms, CompressionMode.Compress, True)
                gzipstream.Write(data, 0, data.Length)
                gzipstream.Close()
                ms.Position = 0
                Dim cdata = New Byte(ms.Length - 1) {}
                ms.Read(cdata, 0, ms.Length)
                Return cdata
            End Using
        End Using
    End Function


    Public Sub CompressFile(source As String, destination As String)

        Using sourceStream As FileStream = New FileStream(source, FileMode.Open, FileAccess.Read, FileShare.Read)
            Using destinationStream As FileStream = File.Create(destination)
                ' The nesting disposes the GZipStream before destinationStream, which flushes the
                ' last compressed block and the trailer into the file before it closes.
                Using compressionStream As GZipStream = New GZipStream(destinationStream, CompressionMode.Compress)
                    Dim data = New Byte(65536) {}

                    Dim read As Integer = sourceStream.Read(data, 0, data.Length)
                    While read <> 0
                        compressionStream.Write(data, 0, read)
                        read = sourceStream.Read(data, 0, data.Length)
                    End While
                End Using
            End Using
        End Using
    End Sub


    Public Sub DecompressFile(source As String, destination As String)
        Using sourceStream As FileStream = New FileStream(source, FileMode.Open, FileAccess.Read, FileShare.Read)
            Using destinationStream As FileStream = File.Create(destination)
                Using decompressionStream As GZipStream = New GZipStream(sourceStream, CompressionMode.Decompress)
                    Dim data = New Byte(65536) {}

                    Dim read As Integer = decompressionStream.Read(data, 0, data.Length)
                    While read <> 0
                        destinationStream.Write(data, 0, read)
                        read = decompressionStream.Read(data, 0, data.Length)
                    End While
                End Using
            End Using
        End Using
    End Sub

End Class
