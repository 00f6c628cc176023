' Stores and reads named text settings in a CompanySettings table through the SQLite connection
' that ClientDataAccess.Connection supplies, with each operation opening its own connection unless
' one is passed in. A setting's text sits either in Value or in LargeValue, and reads prefer
' LargeValue whenever it is non-null. The generic LoadSetting parses that text into Boolean, Date,
' Integer, String, Byte() or an enum and falls back to a caller default. SaveSetting updates an
' existing row first, inserts only when the table already has rows, and marks every write with
' ClientChanged = 1.
Imports DalraBex.Framework.CompilerExtensions

Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SQLite

Public NotInheritable Class CompanySettings

    ''' <summary>
    ''' Counts the table's rows, so this is true only when at least one setting exists; a
    ''' SQLiteException, for example from a missing table, yields False.
    ''' </summary>
    Private Shared ReadOnly Property AllowInsert() As Boolean
        Get
            Try
                Using connection As IDbConnection = ClientDataAccess.Connection.GetConnection()
                    Using command As IDbCommand = connection.CreateCommand()
                        command.CommandText = "SELECT COUNT(*) FROM CompanySettings"
                        Return CLng(command.ExecuteScalar()) > 0
                    End Using
                End Using
            Catch ex As SQLiteException
                Return False
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Matches the name without regard to case and returns an empty string when no row matches, so
    ''' a missing setting looks the same as an empty one.
    ''' </summary>
    Public Shared Function LoadSetting(ByVal name As String) As String
        Using conn As SQLiteConnection = ClientDataAccess.Connection.GetConnection()
            Using command As New SQLiteCommand("SELECT Value, LargeValue FROM CompanySettings WHERE Name = @Name COLLATE NOCASE", conn)
                command.Parameters.AddWithValue("@Name", name)

                Using datareader As SQLiteDataReader = command.ExecuteReader()
                    ' Returns from the first matching row, so any further rows with the same name
                    ' are ignored.
                    While datareader.Read()
                        If Not datareader.IsDBNull(1) Then
                            Return datareader.GetString(1)
                        Else
                            Return datareader.GetString(0)
                        End If
                    End While
                End Using
            End Using
        End Using

        Return String.Empty
    End Function

    ''' <summary>
    ''' Each branch parses the raw text and uses defaultValue only when parsing fails; for example,
    ''' with T = Integer, stored text "abc" and default 5, the result is 5.
    ''' </summary>
    Public Shared Function LoadSetting(Of T)(ByVal settingKey As String, ByVal defaultValue As T) As T
        Dim currType As Type = GetType(T)

        If currType Is GetType(Boolean) Then
            Dim boolValue As Boolean

            If Not Boolean.TryParse(LoadSetting(settingKey), boolValue) Then
                boolValue = CBool(CObj(defaultValue))
            End If

            Return CType(CObj(boolValue), T)
        ElseIf currType Is GetType(Date) Then
            Dim dateValue As Date

            If Not Date.TryParse(LoadSetting(settingKey), dateValue) Then
                dateValue = CDate(CObj(defaultValue))
            End If

            Return CType(CObj(dateValue), T)
        ElseIf currType Is GetType(Integer) Then
            Dim intValue As Integer

            If Not Integer.TryParse(LoadSetting(settingKey), intValue) Then
                intValue = CInt(CObj(defaultValue))
            End If

            Return CType(CObj(intValue), T)
        ElseIf currType Is GetType(String) Then
            Dim stringValue As String = LoadSetting(settingKey)

            If StringExtension.IsNullOrEmpty(stringValue) Then
                stringValue = CStr(CObj(defaultValue))
            End If

            Return CType(CObj(stringValue), T)
        ElseIf currType Is GetType(Byte()) Then
            ' Ignores defaultValue and returns the ASCII bytes of the stored text, which is an
            ' empty array when the setting is missing.
            Return CType(CObj(System.Text.Encoding.ASCII.GetBytes(LoadSetting(settingKey))), T)
        ElseIf GetType(T).IsEnum Then
            ' An enum name that Enum.Parse rejects lands in the Catch and returns defaultValue.
            Try
                Dim settingValue As String = LoadSetting(settingKey)

                If settingValue IsNot String.Empty Then
                    Return DirectCast([System].Enum.Parse(GetType(T), settingValue), T)
                Else
                    Return defaultValue
                End If
            Catch
                Return defaultValue
            End Try
        End If

        ' Any T other than the listed types or an enum throws.
        Throw New NotSupportedException("Type not supported.")
    End Function

    Public Shared Sub SaveSetting(ByVal name As String, ByVal value As String, Optional ByVal useLargeValue As Boolean = False)
        Using conn As SQLiteConnection = ClientDataAccess.Connection.GetConnection()
            SaveSetting(conn, name, value, useLargeValue)
        End Using
    End Sub

    ''' <summary>
    ''' Null name or value becomes an empty string, and nothing is written when LoadSetting, which
    ''' opens its own connection, already returns the same text.
    ''' </summary>
    Public Shared Sub SaveSetting(ByRef connection As SQLiteConnection, ByVal name As String, ByVal value As String, Optional ByVal useLargeValue As Boolean = False)
        If name Is Nothing Then name = String.Empty
        If value Is Nothing Then value = String.Empty
        If Not LoadSetting(name).Equals(value) Then
            Using command As New SQLiteCommand("UPDATE CompanySettings SET Name = @Name, Value = @Value, LargeValue = @LargeValue, ClientChanged = 1 WHERE Name = @Name COLLATE NOCASE", connection)
                command.Parameters.AddWithValue("@Name", name)

                ' Only one column holds the text and the other is set to NULL, which matches
                ' LoadSetting's LargeValue-first precedence.
                If useLargeValue Then
                    command.Parameters.AddWithValue("@Value", DBNull.Value)
                    command.Parameters.AddWithValue("@LargeValue", value)
                Else
                    command.Parameters.AddWithValue("@Value", value)
                    command.Parameters.AddWithValue("@LargeValue", DBNull.Value)
                End If

                ' Zero updated rows means the name is absent. The insert reuses the same
                ' parameters plus a new Guid ID, but it is refused with a DataException when
                ' AllowInsert finds the table empty.
                If command.ExecuteNonQuery() = 0 Then
                    If AllowInsert Then
                        command.CommandText = "INSERT INTO CompanySettings (ID, Name, Value, LargeValue, Archived, ClientChanged) VALUES (@ID, @Name, @Value, @LargeValue, 0, 1)"
                        command.Parameters.AddWithValue("@ID", Guid.NewGuid())
                        command.ExecuteNonQuery()
                    Else
                        Throw New DataException("Cannot insert new CompanySetting when table is empty.")
                    End If
                End If
            End Using
        End If
    End Sub

End Class
