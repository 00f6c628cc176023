' Shared helpers: they turn a byte count into readable text, pull an integer out of a list of
' prefixed setting strings, and convert between strings and in-memory streams.
Imports System.ComponentModel
Imports System.IO

Public Module Utils

#Region "KEEP"
    ''' <summary>
    ''' 500 gives "1 KB", 2048 gives "2 KB", and 1572864 gives "1.50 MB". A negative size matches no
    ''' range and returns "".
    ''' </summary>
    Public Function FormatFileSize(ByVal fileSize As Long) As String
        Select Case fileSize
            Case 0 : Return "0 KB"
            Case 1 To 1023 : Return "1 KB"
            Case 1024 To 1048575 : Return String.Format("{0:N0} KB", fileSize / 1024)
            Case 1048576 To 1073741823 : Return String.Format("{0:N2} MB", fileSize / 1048576)
            Case Is >= 1073741824 : Return String.Format("{0:N2} GB", fileSize / 1073741824)
            Case Else : Return ""
        End Select
    End Function
    Public Function FormatFileSize(ByVal fileSize As Integer) As String
        Return FormatFileSize(CType(fileSize, Long))
    End Function

    Public Function ExtractIntegerFromMobileSetting(settingPrefix As String, values As IEnumerable(Of String), defaultValue As Integer) As Integer
        Dim result As Integer = -1
        For Each item In values
            If item.Trim.StartsWith(settingPrefix) Then
                ' Removes the prefix and every "s" from the untrimmed item, so "Timeout=30s" with
                ' prefix "Timeout=" yields 30.
                result = CInt(item.Replace(settingPrefix, "").Replace("s", ""))
                Exit For
            End If
        Next
        ' -1 doubles as the not-found marker, so a stored value of -1 is also replaced by
        ' defaultValue.
        If result = -1 Then result = defaultValue
        Return result
    End Function

    Public Function GenerateStreamFromString(s As String) As Stream
        Dim stream As New MemoryStream()
        ' The writer is not disposed, because disposing it would close the stream that is
        ' returned.
        Dim writer As New StreamWriter(stream)
        writer.Write(s)
        writer.Flush()
        ' Rewinds the stream so that a reader starts at the first byte.
        stream.Position = 0
        Return stream
    End Function

    Public Function GenerateStringFromStream(s As Stream) As String
        s.Position = 0
        ' Disposing the reader also closes the stream passed in, so the caller cannot reuse it
        ' afterwards.
        Using reader As New StreamReader(s)
            Return reader.ReadToEnd
        End Using
    End Function
#End Region

End Module
