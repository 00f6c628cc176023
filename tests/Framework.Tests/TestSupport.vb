Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Data.SQLite

''' <summary>
''' A small SQLite price file in the temp folder with the two tables PriceSet.GetPrice reads. IDs are
''' bound as Guid parameters, as PriceSet binds them for SQLite.
''' </summary>
Friend NotInheritable Class PriceData
    Implements IDisposable

    ''' <summary>
    ''' Each instance gets a new file name from a fresh Guid, so tests never share a database;
    ''' SQLite creates the file on the first open in Execute.
    ''' </summary>
    Private ReadOnly _Path As String = Path.Combine(Path.GetTempPath(), "prices-" & Guid.NewGuid.ToString & ".db")

    Public Sub New()
        ' Both tables exist once the constructor returns, so AddZones and AddPrice can be called
        ' straight after construction.
        Execute("CREATE TABLE PriceSetSelectedZones (ID GUID PRIMARY KEY, PriceSetID GUID, ZoneID GUID, Archived BIT)")
        Execute("CREATE TABLE PriceSetDetails (ID GUID PRIMARY KEY, PriceSetID GUID, iFrom GUID, iTo GUID, Price TEXT, Archived BIT)")
    End Sub

    Public ReadOnly Property ConnectionString As String
        Get
            ' Execute uses this same string, so the file a test passes to GetPrice is the one its
            ' rows were written to.
            Return "Data Source=" & _Path
        End Get
    End Property

    Public Sub AddZones(priceSetID As Guid, ParamArray zoneIDs As Guid())
        For Each zoneID In zoneIDs
            ' Each zone gets its own row with a fresh row ID and Archived 0; passing no zone IDs
            ' inserts nothing.
            Execute("INSERT INTO PriceSetSelectedZones VALUES (@p0, @p1, @p2, 0)", Guid.NewGuid, priceSetID, zoneID)
        Next
    End Sub

    Public Sub AddPrice(priceSetID As Guid, fromZoneID As Guid, toZoneID As Guid, price As String)
        ' The price goes in as text, unchanged, so text that is not a number, such as "abc",
        ' reaches the reader as written.
        Execute("INSERT INTO PriceSetDetails VALUES (@p0, @p1, @p2, @p3, @p4, NULL)", Guid.NewGuid, priceSetID, fromZoneID, toZoneID, price)
    End Sub

    Private Sub Execute(sql As String, ParamArray values As Object())
        Using cn As New SQLiteConnection(ConnectionString)
            cn.Open()
            Using command As New SQLiteCommand(sql, cn)
                ' Parameters are named @p0, @p1 and so on by position, matching the placeholders
                ' in the SQL text.
                For index As Integer = 0 To values.Length - 1
                    command.Parameters.AddWithValue("@p" & index, values(index))
                Next
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Clearing the pools closes connections the pool still holds, so the file is not held open
        ' when it is deleted.
        SQLiteConnection.ClearAllPools()
        File.Delete(_Path)
    End Sub
End Class

''' <summary>
''' Answers one SMTP session on the loopback address and returns what was sent after DATA.
''' </summary>
Friend Module SmtpListener
    Public Function ReceiveOne(port As Integer) As Task(Of String)
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        ' The listener is started before the task is returned, so a client can connect as soon as
        ' ReceiveOne returns.
        listener.Start()
        Return Task.Run(Function()
                            Try
                                Using client As TcpClient = listener.AcceptTcpClient()
                                    ' A silent client makes ReadLine fail after 10 seconds, which
                                    ' ends the task instead of leaving it waiting.
                                    client.ReceiveTimeout = 10000
                                    Dim stream As NetworkStream = client.GetStream()
                                    Dim reader As New StreamReader(stream)
                                    Dim writer As New StreamWriter(stream) With {.AutoFlush = True, .NewLine = vbCrLf}
                                    Dim data As New Text.StringBuilder
                                    Dim inData As Boolean = False
                                    ' The client waits for this greeting before sending its first
                                    ' command.
                                    writer.WriteLine("220 localhost")
                                    Do
                                        Dim line As String = reader.ReadLine()
                                        If line Is Nothing Then Exit Do
                                        If inData Then
                                            If line = "." Then
                                                inData = False
                                                writer.WriteLine("250 OK")
                                            Else
                                                data.AppendLine(line)
                                            End If
                                        ElseIf line.StartsWith("DATA") Then
                                            inData = True
                                            writer.WriteLine("354 End data with .")
                                        ElseIf line.StartsWith("QUIT") Then
                                            writer.WriteLine("221 Bye")
                                            Exit Do
                                        Else
                                            writer.WriteLine("250 OK")
                                        End If
                                    Loop
                                    ' If the client closes without QUIT, ReadLine returns Nothing
                                    ' and the text gathered so far is returned.
                                    Return data.ToString()
                                End Using
                            Finally
                                ' Stopping in Finally frees the port whether the session ends
                                ' normally or throws.
                                listener.Stop()
                            End Try
                        End Function)
    End Function
End Module
