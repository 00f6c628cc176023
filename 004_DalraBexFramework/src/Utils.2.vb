' Shared helpers that turn a byte count into a KB, MB or GB label and move text into and out of a
' stream. Both stream helpers rewind to position 0.
Imports System.IO
Public Class Utils

#Region " Fields "

#End Region

#Region " Methods "

    ''' <summary>
    ''' A size of 1 to 1023 shows as "1 KB". KB is shown without decimals, and MB and GB with two;
    ''' for example, 2048 gives "2 KB" and 1572864 gives "1.50 MB". Negative sizes reach Case Else.
    ''' </summary>
    Public Shared Function FormatFileSize(ByVal fileSize As Long) As String

        ' 1 KB = 1024 Bytes
        ' 1 MB = 1048576 Bytes
        ' 1 GB = 1073741824 Bytes

        Select Case fileSize
            Case 0 : Return "0 KB"
            Case 1 To 1023 : Return "1 KB"
            Case 1024 To 1048575 : Return String.Format("{0:N0} KB", fileSize / 1024)
            Case 1048576 To 1073741823 : Return String.Format("{0:N2} MB", fileSize / 1048576)
            Case Is >= 1073741824 : Return String.Format("{0:N2} GB", fileSize / 1073741824)
            Case Else : Return ""
        End Select

    End Function

    Public Shared Function FormatFileSize(ByVal fileSize As Integer) As String
        Return DalraBex.Framework.Utils.FormatFileSize(CType(fileSize, Long))
    End Function

    ''' <summary>
    ''' The writer is left undisposed, because disposing it would close the returned stream.
    ''' </summary>
    Public Shared Function GenerateStreamFromString(ByVal s As String) As Stream

        Dim outStream As Stream = New MemoryStream()
        Dim writer As New StreamWriter(outStream)
        writer.Write(s)
        writer.Flush()
        outStream.Position = 0
        Return outStream

    End Function

    ''' <summary>
    ''' Disposing the reader also closes s, so s cannot be used after this call.
    ''' </summary>
    Public Shared Function GenerateStringFromStream(ByVal s As Stream) As String
        s.Position = 0
        Using reader As New StreamReader(s)
            Return reader.ReadToEnd()
        End Using
    End Function

#End Region

#Region " Properties "

#End Region

End Class
