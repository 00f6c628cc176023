' Reads and writes named string settings in a SQLite LocalSettings table, with a cached read path
' and an uncached path for the login database. LoadSetting goes through Cache under a
' "LocalSettings." key for DEFAULT_CACHE_DURATION and supplies LoadSettingFromDatabase as the
' loader; the generic overload parses that string into a few value types. SaveSetting writes only
' when the value differs from what LoadSetting returns, then updates the cache entry and raises
' the shared SettingChanged event. The login pair uses GetLoginConnection and skips the cache and
' the event.
Imports System.Data.SQLite

Public Class SettingChangedEventArgs : Inherits EventArgs

  Sub New(ByVal name As String, ByVal value As String)
    Me.Name = name
    Me.Value = value
  End Sub

  Public ReadOnly Property Name As String

  Public ReadOnly Property Value As String

End Class

Public NotInheritable Class LocalSettings

#Region " Constants "

  ''' <summary>
  ''' Duration passed to Cache for every settings entry, on both reads and saves; its unit is
  ''' whatever Cache uses.
  ''' </summary>
  Private Const DEFAULT_CACHE_DURATION As Integer = 3600

#End Region

#Region " Events "

  ''' <summary>
  ''' Shared, so handlers hear saves from any caller; sender is always Nothing.
  ''' </summary>
  Public Shared Event SettingChanged(ByVal sender As Object, ByVal e As SettingChangedEventArgs)

#End Region

#Region " LoadSetting "

  Public Shared Function LoadSetting(ByVal name As String) As String

    ' For name "Theme" the cache key is "LocalSettings.Theme", the same key SaveSetting updates.
    Return Cache.GetObjectFromCache(Of String)(
    String.Format("LocalSettings.{0}", name),
    DEFAULT_CACHE_DURATION,
    Function()
      Return LocalSettings.LoadSettingFromDatabase(name)
    End Function
    )

  End Function

  ''' <summary>
  ''' Matching is case-insensitive through COLLATE NOCASE and only the first row counts; a NULL
  ''' value or no row both give String.Empty, so a missing setting looks like an empty one.
  ''' </summary>
  Public Shared Function LoadSettingFromDatabase(ByVal name As String) As String

    Using conn As SQLiteConnection = Connection.GetConnection

      Using cmd As SQLiteCommand = New SQLiteCommand("SELECT Value FROM LocalSettings WHERE Name = @Name COLLATE NOCASE", conn)

        cmd.Parameters.AddWithValue("@Name", name)
        Using reader As SQLiteDataReader = cmd.ExecuteReader

          While reader.Read

            If Not reader.IsDBNull(0) Then
              Return reader.GetString(0)
            Else
              Return String.Empty
            End If

          End While

        End Using

      End Using

    End Using

    Return String.Empty

  End Function

  ''' <summary>
  ''' A value that fails to parse, including an absent setting, returns defaultValue: "42" with T
  ''' Integer gives 42, "abc" gives defaultValue; String returns the raw text even when empty, and
  ''' any other T throws before reading.
  ''' </summary>
  Public Shared Function LoadSetting(Of T)(ByVal settingKey As String, ByVal defaultValue As T) As T

    If GetType(T) Is GetType(Boolean) Then
      Dim value As Boolean
      If Boolean.TryParse(LocalSettings.LoadSetting(settingKey), value) Then
        ' CObj boxes the value so it can be converted to the generic T.
        Return CType(CObj(value), T)
      End If
    ElseIf GetType(T) Is GetType(DateTime) Then
      Dim value As DateTime
      If DateTime.TryParse(LocalSettings.LoadSetting(settingKey), value) Then
        Return CType(CObj(value), T)
      End If
    ElseIf GetType(T) Is GetType(Integer) Then
      Dim value As Integer
      If Integer.TryParse(LocalSettings.LoadSetting(settingKey), value) Then
        Return CType(CObj(value), T)
      End If
    ElseIf GetType(T) Is GetType(Guid) Then
      Dim value As Guid
      If Guid.TryParse(LocalSettings.LoadSetting(settingKey), value) Then
        Return CType(CObj(value), T)
      End If
    ElseIf GetType(T) Is GetType(String) Then
      Return CType(CObj(LocalSettings.LoadSetting(settingKey)), T)
    Else
      Throw New NotSupportedException("Type not supported.")
    End If

    Return defaultValue

  End Function

#End Region

#Region " SaveSetting "

  Public Shared Sub SaveSetting(ByVal name As String, ByVal value As String)

    Using conn As SQLiteConnection = ClientDataAccess.Connection.GetConnection
      LocalSettings.SaveSetting(conn, name, value)
    End Using

  End Sub

  ''' <summary>
  ''' The caller owns the connection; it is used but not closed here.
  ''' </summary>
  Public Shared Sub SaveSetting(ByRef connection As SQLiteConnection, ByVal name As String, ByVal value As String)

    ' Equals is case-sensitive, so "True" replacing "true" still writes and raises the event,
    ' while an identical value skips the write, cache update and event.
    If Not LocalSettings.LoadSetting(name).Equals(value) Then

      ' Update first; zero affected rows means no match, so the same command and parameters are
      ' reused for the insert. Setting Name makes the stored casing follow the latest save.
      Using cmd As SQLiteCommand = New SQLiteCommand("UPDATE LocalSettings SET Name = @Name, Value = @Value WHERE Name = @Name COLLATE NOCASE", connection)

        cmd.Parameters.AddWithValue("@Name", name)
        cmd.Parameters.AddWithValue("@Value", value)
        If cmd.ExecuteNonQuery() = 0 Then
          cmd.CommandText = "INSERT INTO LocalSettings (Name, Value) VALUES (@Name, @Value)"
          cmd.ExecuteNonQuery()
        End If

      End Using

      Cache.UpdateObjectInCache(Of String)(String.Format("LocalSettings.{0}", name), LocalSettings.DEFAULT_CACHE_DURATION, value)
      RaiseEvent SettingChanged(Nothing, New SettingChangedEventArgs(name, value))

    End If

  End Sub

#End Region

#Region " LoadSettingForLogin/SaveSettingForLogin "

  ''' <summary>
  ''' Unlike LoadSettingFromDatabase, a NULL value moves on to later rows instead of returning at
  ''' once.
  ''' </summary>
  Public Shared Function LoadSettingForLogin(ByVal name As String) As String

    Using conn As SQLiteConnection = ClientDataAccess.Connection.GetLoginConnection

      Using cmd As SQLiteCommand = New SQLiteCommand("SELECT Value FROM LocalSettings WHERE Name = @Name COLLATE NOCASE", conn)

        cmd.Parameters.AddWithValue("@Name", name)
        Using reader As SQLiteDataReader = cmd.ExecuteReader

          While reader.Read
            If Not reader.IsDBNull(0) Then
              Return reader.GetString(0)
            End If
          End While

        End Using

      End Using

    End Using

    Return String.Empty

  End Function

  ''' <summary>
  ''' Same update-then-insert as SaveSetting, but always writes and touches neither the cache nor
  ''' the event.
  ''' </summary>
  Public Shared Sub SaveSettingForLogin(ByVal name As String, ByVal value As String)

    Using conn As SQLiteConnection = ClientDataAccess.Connection.GetLoginConnection

      Using cmd As SQLiteCommand = New SQLiteCommand("UPDATE LocalSettings SET Name = @Name, Value = @Value WHERE Name = @Name COLLATE NOCASE", conn)

        cmd.Parameters.AddWithValue("@Name", name)
        cmd.Parameters.AddWithValue("@Value", value)
        If cmd.ExecuteNonQuery() = 0 Then
          cmd.CommandText = "INSERT INTO LocalSettings (Name, Value) VALUES (@Name, @Value)"
          cmd.ExecuteNonQuery()
        End If

      End Using

    End Using

  End Sub

#End Region

End Class
