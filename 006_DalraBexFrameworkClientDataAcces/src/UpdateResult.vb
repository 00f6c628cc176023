' Implements an optimistic concurrency check and its result. CompareSyncVersion compares the
' SyncVersion a caller loaded with the row's current value, and reports a conflict only when
' another user made the change. It fills in who made the change and when, so ToString can build
' the message shown to the user. CurrentUserID is shared and decides what counts as the caller's
' own edit.
Imports System.Data.SQLite
Imports System.Runtime.CompilerServices

Public Class UpdateResult
    Public Const FailedUpdateMessage As String = "Update failed because this record was recently changed by another user. Please reopen this record and try updating again."

    Public Enum UpdateStatus
        OK
        SyncVersionsDoNotMatch
    End Enum

    Public Sub New()
        Status = UpdateStatus.OK
        LastModifiedByID = Guid.Empty
        LastModifiedBy = ""
        LastModified = Nothing
        InnerResults = New List(Of UpdateResult)
    End Sub

    ''' <summary>
    ''' Status stays OK when the row does not exist, when the versions match, or when the last
    ''' modifier is CurrentUserID. Example: a caller that loaded version 5 while the row is now at
    ''' 6, last changed by another user, gets SyncVersionsDoNotMatch.
    ''' </summary>
    Public Shared Function CompareSyncVersion(table As String, id As Guid, syncVersion As Long) As UpdateResult
        Dim result As UpdateResult

        result = New UpdateResult
        result.Status = UpdateStatus.OK

        Using conn = Connection.GetConnection()
            ' Puts the table name in double quotes and doubles any embedded quote so it is read as
            ' one identifier. A Nothing table name becomes an empty name.
            Using command As New SQLiteCommand("SELECT LastModifiedBy, LastModified, SyncVersion FROM """ & If(table, "").Replace("""", """""") & """ WHERE ID = @ID", conn)
                command.Parameters.AddWithValue("@ID", id)

                Using reader As SQLiteDataReader = command.ExecuteReader
                    If reader.Read AndAlso syncVersion <> reader.GetLongOrDefault("SyncVersion") Then
                        result.LastModifiedByID = reader.GetGuidOrDefault("LastModifiedBy")

                        ' If CurrentUserID was never set and the row's LastModifiedBy is empty,
                        ' both are Guid.Empty, so the change counts as the caller's own and no
                        ' conflict is reported.
                        If result.LastModifiedByID <> CurrentUserID Then
                            result.Status = UpdateStatus.SyncVersionsDoNotMatch

                            ' A conflict with no recorded modifier keeps the empty name and the
                            ' default time.
                            If result.LastModifiedByID <> Nothing Then
                                ' Opens a second connection while the first reader is still open,
                                ' to look up the modifier's name.
                                Using connection2 = Connection.GetConnection()
                                    Using command2 As New SQLiteCommand("SELECT TRIM(FirstName || ' ' || LastName) AS FullName, LastModified FROM Users WHERE ID = @ID", connection2)
                                        command2.Parameters.AddWithValue("@ID", result.LastModifiedByID)

                                        Using reader2 As SQLiteDataReader = command2.ExecuteReader
                                            If reader2.Read Then
                                                result.LastModifiedBy = reader2.GetStringOrDefault("FullName")
                                                ' The time comes from the checked record's row
                                                ' through the first reader, not from the user row.
                                                result.LastModified = reader.GetDateTimeOrDefault("LastModified")

                                                If result.LastModified <> Nothing Then
                                                    result.LastModified = result.LastModified.ToLocalTime
                                                End If
                                            End If

                                            reader2.Close()
                                        End Using
                                    End Using
                                End Using
                            End If
                        End If
                    End If

                    reader.Close()
                End Using
            End Using
        End Using

        Return result
    End Function

    ''' <summary>
    ''' Builds the conflict text whatever the Status is, so callers should check Status first.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return FailedUpdateMessage & vbCrLf & vbCrLf &
               "Details: Last modified by " & LastModifiedBy & " at " & LastModified.ToString
    End Function

#Region "Properties"
    Public Property Status As UpdateStatus
    Public Property Type As Type
    Public Property LastModifiedByID As Guid
    Public Property LastModifiedBy As String
    Public Property LastModified As DateTime
    Public Property InnerResults As List(Of UpdateResult)
    Public Property NonQueryResult As Integer
    ''' <summary>
    ''' Shared by every instance and call. Set it to the signed-in user before calling
    ''' CompareSyncVersion.
    ''' </summary>
    Public Shared Property CurrentUserID As Guid = Guid.Empty
#End Region

End Class
