Imports System.Data.SQLite
Imports System.Runtime.CompilerServices

''' <summary>
''' Reads typed values from DataRow columns and returns a caller-supplied or type default when the
''' column is null. Every getter goes through the IsDBNull extension at the end, which also treats a
''' column absent from the row's table as null, so a misspelt name yields the default instead of
''' throwing. Non-null values are cast with DirectCast, so the stored type must match exactly. Only
''' GetEnumOrDefault catches conversion errors. Encrypted text is decrypted through Crypto with the
''' chosen method.
''' </summary>
Public Module DataExtensions

#Region " Methods "

  <Extension()>
  Public Function GetBooleanOrDefault(ByRef row As DataRow, columnName As String) As Boolean
    Return row.GetBooleanOrDefault(columnName, False)
  End Function
  <Extension()>
  Public Function GetBooleanOrDefault(ByRef row As DataRow, columnName As String, defaultValue As Boolean) As Boolean
    If row.IsDBNull(columnName) Then
      Return defaultValue
    Else
      ' DirectCast needs the boxed value to be a Boolean already; a column holding an integer 1
      ' throws InvalidCastException instead of converting.
      Return DirectCast(row(columnName), Boolean)
    End If
  End Function

  <Extension()>
  Public Function GetBlobOrDefault(ByRef row As DataRow, columnName As String) As Byte()
    Return row.GetBlobOrDefault(columnName, Nothing)
  End Function
  <Extension()>
  Public Function GetBlobOrDefault(ByRef row As DataRow, columnName As String, defaultValue As Byte()) As Byte()
    If row.IsDBNull(columnName) Then
      Return defaultValue
    Else
      Return DirectCast(row(columnName), Byte())
    End If
  End Function

  <Extension()>
  Public Function GetIntegerOrDefault(ByRef row As DataRow, columnName As String) As Integer
    Return row.GetIntegerOrDefault(columnName, 0)
  End Function
  <Extension()>
  Public Function GetIntegerOrDefault(ByRef row As DataRow, columnName As String, defaultValue As Integer) As Integer
    If row.IsDBNull(columnName) Then
      Return defaultValue
    Else
      ' No narrowing happens here, so a Long stored in the column throws rather than becoming an
      ' Integer.
      Return DirectCast(row(columnName), Integer)
    End If
  End Function

  <Extension()>
  Public Function GetDecimalOrDefault(ByRef row As DataRow, columnName As String) As Decimal
    Return row.GetDecimalOrDefault(columnName, 0D)
  End Function
  <Extension()>
  Public Function GetDecimalOrDefault(ByRef row As DataRow, columnName As String, defaultValue As Decimal) As Decimal
    If row.IsDBNull(columnName) Then
      Return defaultValue
    Else
      Return DirectCast(row(columnName), Decimal)
    End If
  End Function

  <Extension()>
  Public Function GetLongOrDefault(ByRef row As DataRow, columName As String) As Long
    If row.IsDBNull(columName) Then
      ' Nothing for Long is 0, so a null column and a stored 0 look the same to callers.
      Return Nothing
    Else
      Return DirectCast(row(columName), Long)
    End If
  End Function

  <Extension()>
  Public Function GetStringOrDefault(ByRef row As DataRow, columnName As String) As String
    If row.IsDBNull(columnName) Then
      ' This overload yields an empty string, not Nothing, for a missing or null column.
      Return String.Empty
    Else
      Return DirectCast(row(columnName), String)
    End If
  End Function
  <Extension()>
  Public Function GetStringOrDefault(ByRef row As DataRow, columnName As String, defaultValue As String) As String
    If row.IsDBNull(columnName) Then
      Return defaultValue
    Else
      Return DirectCast(row(columnName), String)
    End If
  End Function

  <Extension()>
  Public Function GetEncryptedStringOrDefault(ByRef row As DataRow, columnName As String, encryptionKey As String, Optional method As Crypto.EncryptionMethod = Crypto.EncryptionMethod.Base64) As String
    If row.IsDBNull(columnName) Then
      Return String.Empty
    Else
      ' Empty or whitespace-only text comes back as an empty string without calling the decryptor.
      If Not String.IsNullOrWhiteSpace(DirectCast(row(columnName), String)) Then
        If method = Crypto.EncryptionMethod.Base64 Then
          Return Crypto.DecryptFromBase64String(DirectCast(row(columnName), String), encryptionKey)
        ElseIf method = Crypto.EncryptionMethod.AES Then
          Return Crypto.DecryptAES(DirectCast(row(columnName), String), encryptionKey)
        Else
          ' Only Base64 and AES are handled; any other method value throws.
          Throw New NotSupportedException("Encryption method not supported.")
        End If
      Else
        Return String.Empty
      End If
    End If
  End Function

  <Extension()>
  Public Function GetGuidOrDefault(ByRef row As DataRow, columnName As String) As Guid
    Return row.GetGuidOrDefault(columnName, New Guid)
  End Function
  <Extension()>
  Public Function GetGuidOrDefault(ByRef row As DataRow, columnName As String, defaultValue As Guid) As Guid
    If row.IsDBNull(columnName) Then
      Return defaultValue
    Else
      Return DirectCast(row(columnName), Guid)
    End If
  End Function

  <Extension()>
  Public Function GetDateTimeOrDefault(ByRef row As DataRow, columnName As String) As Date
    ' Nothing for Date is Date.MinValue.
    Return row.GetDateTimeOrDefault(columnName, Nothing)
  End Function
  <Extension()>
  Public Function GetDateTimeOrDefault(ByRef row As DataRow, columnName As String, defaultValue As Date) As Date
    If row.IsDBNull(columnName) Then
      Return defaultValue
    Else
      Return DirectCast(row(columnName), Date)
    End If
  End Function

  <Extension()>
  Public Function GetEnumOrDefault(Of T)(ByRef row As DataRow, columnName As String, defaultValue As T) As T
    Dim result As T

    Try
      If row.IsDBNull(columnName) Then
        result = defaultValue
      Else
        ' The value goes through its string form, so 3, 3L or "3" all give the enum member with
        ' value 3. Text such as "Red", or a non-enum T, makes Parse or ToObject throw, and the
        ' Catch returns defaultValue.
        result = DirectCast(System.[Enum].ToObject(GetType(T), Integer.Parse(row(columnName).ToString())), T)
      End If
    Catch
      result = defaultValue
    End Try

    Return result
  End Function

  <Extension()>
  Public Function IsDBNull(ByRef row As DataRow, columnName As String) As Boolean
    ' A column missing from the row's table counts as null, and OrElse then skips the indexer,
    ' which would throw for an unknown name. If Table is Nothing, the left side is False and the
    ' indexer is reached.
    Return (Not row.Table?.Columns.Contains(columnName)).GetValueOrDefault() OrElse row(columnName) Is DBNull.Value
  End Function

#End Region

End Module
