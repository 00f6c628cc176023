Imports System.Data.SQLite

Namespace ServerDataAccess

    ''' <summary>
    ''' Company settings read and written through a given connection string, in the CompanySettings
    ''' table of the data file (Name, Value, LargeValue). A setting is held in Value, or in
    ''' LargeValue when useLargeValue is True, with the other column NULL.
    ''' </summary>
    Public NotInheritable Class CompanySettings

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Returns the setting's text from Value or, with useLargeValue, from LargeValue. A missing
        ''' setting or a NULL column gives an empty string.
        ''' </summary>
        Public Shared Function LoadSetting(ByVal name As String, ByVal connectionString As String, ByVal useLargeValue As Boolean) As String
            Using connection As New SQLiteConnection(connectionString)
                connection.Open()
                Using command As New SQLiteCommand(If(useLargeValue, "SELECT LargeValue FROM CompanySettings WHERE Name = @Name COLLATE NOCASE", "SELECT Value FROM CompanySettings WHERE Name = @Name COLLATE NOCASE"), connection)
                    command.Parameters.AddWithValue("@Name", name)
                    Dim value As Object = command.ExecuteScalar()
                    If value Is Nothing OrElse IsDBNull(value) Then Return String.Empty
                    Return value.ToString()
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Updates the setting, or adds it when no row has the name, and marks it ClientChanged so
        ''' that the next synchronisation sends it. Nothing is stored as an empty string.
        ''' </summary>
        Public Shared Sub SaveSetting(ByVal name As String, ByVal value As String, ByVal connectionString As String, ByVal useLargeValue As Boolean)
            If name Is Nothing Then name = String.Empty
            If value Is Nothing Then value = String.Empty
            Using connection As New SQLiteConnection(connectionString)
                connection.Open()
                Using command As New SQLiteCommand("UPDATE CompanySettings SET Value = @Value, LargeValue = @LargeValue, ClientChanged = 1 WHERE Name = @Name COLLATE NOCASE", connection)
                    command.Parameters.AddWithValue("@Name", name)
                    command.Parameters.AddWithValue("@Value", If(useLargeValue, CObj(DBNull.Value), value))
                    command.Parameters.AddWithValue("@LargeValue", If(useLargeValue, value, CObj(DBNull.Value)))
                    If command.ExecuteNonQuery() = 0 Then
                        command.CommandText = "INSERT INTO CompanySettings (ID, Name, Value, LargeValue, Archived, ClientChanged) VALUES (@ID, @Name, @Value, @LargeValue, 0, 1)"
                        command.Parameters.AddWithValue("@ID", Guid.NewGuid())
                        command.ExecuteNonQuery()
                    End If
                End Using
            End Using
        End Sub

    End Class

End Namespace
