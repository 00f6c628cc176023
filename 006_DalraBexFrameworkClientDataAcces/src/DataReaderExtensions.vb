Imports System.Data.SQLite
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Runtime.Serialization.Formatters.Binary

''' <summary>
''' Reads typed values from the current row of a SQLiteDataReader, by column name or by ordinal, and
''' substitutes a default when the column is DBNull. Each name overload resolves the ordinal with
''' GetOrdinal and forwards to its ordinal overload. That overload checks IsDBNull and then calls
''' the reader's own typed getter, so a non-null value of the wrong type fails unless the method
''' catches errors, as the enum and deserialised-blob readers do. Blobs can also be turned into
''' objects with one shared BinaryFormatter, or into images. The generic GetValueOrDefault narrows
''' Int64 integers to Integer or Short when asked.
''' </summary>
Public Module DataReaderExtensions

#Region " Variables "

  ''' <summary>
  ''' Created once and shared by every call. Simple assembly style matches serialized types by
  ''' assembly name without version, and the binder maps each serialized type name to the Type that
  ''' gets created.
  ''' </summary>
  Private ReadOnly s_binaryFormatter As BinaryFormatter = New BinaryFormatter() With {.AssemblyFormat = Runtime.Serialization.Formatters.FormatterAssemblyStyle.Simple, .Binder = New DalraBex.Framework.KnownTypesBinder}

#End Region

#Region " Methods "

  <Extension()>
  Public Function GetBooleanOrDefault(ByRef reader As SQLiteDataReader, columnName As String) As Boolean
    ' An unknown name is not mapped to the default here; whatever GetOrdinal returns or throws is
    ' passed on, unlike the DataRow version, which treats a missing column as null.
    Return reader.GetBooleanOrDefault(reader.GetOrdinal(columnName))
  End Function
  <Extension()>
  Public Function GetBooleanOrDefault(ByRef reader As SQLiteDataReader, ordinal As Integer) As Boolean
    ' Plain overloads pass False, so a null boolean reads as False and cannot be told apart from a
    ' stored False.
    Return reader.GetBooleanOrDefault(ordinal, False)
  End Function
  <Extension()>
  Public Function GetBooleanOrDefault(ByRef reader As SQLiteDataReader, columnName As String, defaultValue As Boolean) As Boolean
    Return reader.GetBooleanOrDefault(reader.GetOrdinal(columnName), defaultValue)
  End Function
  <Extension()>
  Public Function GetBooleanOrDefault(ByRef reader As SQLiteDataReader, ordinal As Integer, defaultValue As Boolean) As Boolean
    ' IsDBNull is checked first so the typed getter never sees a null; the ordinal must refer to a
    ' column of the current row.
    If reader.IsDBNull(ordinal) Then
      Return defaultValue
    Else
      Return reader.GetBoolean(ordinal)
    End If
  End Function
  <Extension()>
  Public Function GetBlobOrDefault(ByRef reader As SQLiteDataReader, columnName As String) As Byte()
    Return reader.GetBlobOrDefault(reader.GetOrdinal(columnName))
  End Function
  <Extension()>
  Public Function GetBlobOrDefault(ByRef reader As SQLiteDataReader, ordinal As Integer) As Byte()
    ' The default for a null blob is Nothing, not an empty array.
    Return reader.GetBlobOrDefault(ordinal, Nothing)
  End Function
  <Extension()>
  Public Function GetBlobOrDefault(ByRef reader As SQLiteDataReader, columnName As String, defaultValue As Byte()) As Byte()
    Return reader.GetBlobOrDefault(reader.GetOrdinal(columnName), defaultValue)
  End Function
  <Extension()>
  Public Function GetBlobOrDefault(ByRef reader As SQLiteDataReader, ordinal As Integer, defaultValue As Byte()) As Byte()
    If reader.IsDBNull(ordinal) Then
      Return defaultValue
    Else
      ' GetValue returns Object and the conversion to Byte() happens at run time, so a text or
      ' integer value in the column throws InvalidCastException.
      Return reader.GetValue(ordinal)
    End If
  End Function

  <Extension()>
  Public Function GetDateTimeOrDefault(ByRef reader As SQLiteDataReader, columnName As String) As DateTime
    ' Null dates default to DateTime.MinValue unless a default is given.
    Return reader.GetDateTimeOrDefault(reader.GetOrdinal(columnName), DateTime.MinValue)
  End Function
  <Extension()>
  Public Function GetDateTimeOrDefault(ByRef reader As SQLiteDataReader, columnName As String, defaultValue As DateTime) As DateTime
    Return reader.GetDateTimeOrDefault(reader.GetOrdinal(columnName), defaultValue)
  End Function
  <Extension()>
  Public Function GetDateTimeOrDefault(ByRef reader As SQLiteDataReader, ordinal As Integer) As DateTime
    Return reader.GetDateTimeOrDefault(ordinal, DateTime.MinValue)
  End Function
  <Extension()>
  Public Function GetDateTimeOrDefault(ByRef reader As SQLiteDataReader, ordinal As Integer, defaultValue As DateTime) As DateTime
    If reader.IsDBNull(ordinal) Then
      Return defaultValue
    Else
      Return reader.GetDateTime(ordinal)
    End If
  End Function

  <Extension()>
  Public Function GetDecimalOrDefault(ByRef reader As SQLiteDataReader, columnName As String) As Decimal
    Return reader.GetDecimalOrDefault(reader.GetOrdinal(columnName), Decimal.Zero)
  End Function
  <Extension()>
  Public Function GetDecimalOrDefault(ByRef reader As SQLiteDataReader, columnName As String, defaultValue As Decimal) As Decimal
    Return reader.GetDecimalOrDefault(reader.GetOrdinal(columnName), defaultValue)
  End Function
  <Extension()>
  Public Function GetDecimalOrDefault(ByRef reader As SQLiteDataReader, ordinal As Integer) As Decimal
    Return reader.GetDecimalOrDefault(ordinal, Decimal.Zero)
  End Function
  <Extension()>
  Public Function GetDecimalOrDefault(ByRef reader As SQLiteDataReader, ordinal As Integer, defaultValue As Decimal) As Decimal
    If reader.IsDBNull(ordinal) Then
      Return defaultValue
    Else
      Return reader.GetDecimal(ordinal)
    End If
  End Function

  <Extension()>
  Public Function GetDeserializedBlobOrDefault(Of T)(ByRef reader As SQLiteDataReader, columnName As String) As T
    Return reader.GetDeserializedBlobOrDefault(Of T)(reader.GetOrdinal(columnName))
  End Function
  <Extension()>
  Public Function GetDeserializedBlobOrDefault(Of T)(ByRef reader As SQLiteDataReader, ordinal As Integer) As T
    ' DBNull, a null byte array, bytes that fail to deserialise and an object of another type all
    ' end as Nothing. For a value-type T, Nothing is its zero value, so callers cannot tell these
    ' cases apart.
    If reader.IsDBNull(ordinal) Then
      Return Nothing
    Else
      Try
        Dim serializedBlob As Byte() = reader.GetValue(ordinal)

        ' A null array is checked separately because the MemoryStream constructor throws on
        ' Nothing.
        If serializedBlob Is Nothing Then
          Return Nothing
        Else
          Using serializedBlobStream As MemoryStream = New MemoryStream(serializedBlob)
            ' Deserialisation reads from the start of the blob and builds whatever graph the
            ' shared formatter's binder allows.
            Dim deserializedBlobObject As Object = s_binaryFormatter.Deserialize(serializedBlobStream)

            ' The type test turns a stored object of another type into Nothing instead of an
            ' InvalidCastException.
            If TypeOf deserializedBlobObject Is T Then
              Return DirectCast(deserializedBlobObject, T)
            Else
              Return Nothing
            End If
          End Using
        End If
      Catch
        ' Any exception, including one from the binder or from malformed bytes, is swallowed here.
        Return Nothing
      End Try
    End If
  End Function

  <Extension()>
  Public Function GetDoubleOrDefault(ByRef reader As SQLiteDataReader, columnName As String) As Double
    Return reader.GetDoubleOrDefault(reader.GetOrdinal(columnName), 0R)
  End Function
  <Extension()>
  Public Function GetDoubleOrDefault(ByRef reader As SQLiteDataReader, columnName As String, defaultValue As Double) As Double
    Return reader.GetDoubleOrDefault(reader.GetOrdinal(columnName), defaultValue)
  End Function
  <Extension()>
  Public Function GetDoubleOrDefault(ByRef reader As SQLiteDataReader, ordinal As Integer) As Double
    Return reader.GetDoubleOrDefault(ordinal, 0R)
  End Function
  <Extension()>
  Public Function GetDoubleOrDefault(ByRef reader As SQLiteDataReader, ordinal As Integer, defaultValue As Double) As Double
    If reader.IsDBNull(ordinal) Then
      Return defaultValue
    Else
      Return reader.GetDouble(ordinal)
    End If
  End Function

  <Extension()>
  Public Function GetEncryptedStringOrDefault(ByRef reader As SQLiteDataReader, columnName As String, encryptionKey As String, Optional method As Crypto.EncryptionMethod = Crypto.EncryptionMethod.Base64) As String
    Return reader.GetEncryptedStringOrDefault(reader.GetOrdinal(columnName), encryptionKey, method)
  End Function
  <Extension()>
  Public Function GetEncryptedStringOrDefault(ByRef reader As SQLiteDataReader, ordinal As Integer, encryptionKey As String, Optional method As Crypto.EncryptionMethod = Crypto.EncryptionMethod.Base64) As String
    If reader.IsDBNull(ordinal) Then
      Return String.Empty
    Else
      ' The string is read again for each use. Whitespace-only text skips decryption and returns
      ' an empty string.
      If Not String.IsNullOrWhiteSpace(reader.GetString(ordinal)) Then
        If method = Crypto.EncryptionMethod.Base64 Then
          Return Crypto.DecryptFromBase64String(reader.GetString(ordinal), encryptionKey)
        ElseIf method = Crypto.EncryptionMethod.AES Then
          Return Crypto.DecryptAES(reader.GetString(ordinal), encryptionKey)
        Else
          ' Only Base64 and AES are handled; other method values throw and are not caught.
          Throw New NotSupportedException("Encryption method not supported.")
        End If
      Else
        Return String.Empty
      End If
    End If
  End Function

  <Extension()>
  Public Function GetEnumOrDefault(Of T)(ByRef reader As SQLiteDataReader, columnName As String) As T
    Return reader.GetEnumOrDefault(Of T)(reader.GetOrdinal(columnName))
  End Function
  <Extension()>
  Public Function GetEnumOrDefault(Of T)(ByRef reader As SQLiteDataReader, ordinal As Integer) As T
    ' Nothing as the default is the enum's zero value, whether or not a member has that value.
    Return reader.GetEnumOrDefault(Of T)(ordinal, Nothing)
  End Function
  <Extension()>
  Public Function GetEnumOrDefault(Of T)(ByRef reader As SQLiteDataReader, columnName As String, defaultValue As T) As T
    Return reader.GetEnumOrDefault(Of T)(reader.GetOrdinal(columnName), defaultValue)
  End Function
  <Extension()>
  Public Function GetEnumOrDefault(Of T)(ByRef reader As SQLiteDataReader, ordinal As Integer, defaultValue As T) As T
    Dim result As T

    Try
      If reader.IsDBNull(ordinal) Then
        result = defaultValue
      Else
        ' The raw value goes to Enum.ToObject without validation, so 2L gives the member with
        ' value 2 and 99L gives an undefined enum value 99. A text value or a non-enum T throws,
        ' and the Catch returns defaultValue.
        result = DirectCast([Enum].ToObject(GetType(T), reader.GetValue(ordinal)), T)
      End If
    Catch
      result = defaultValue
    End Try

    Return result
  End Function

  ''' <summary>
  ''' No DBNull check here: a null column goes straight to the reader's GetGuid.
  ''' </summary>
  <Extension()>
  Public Function GetGuid(ByRef reader As SQLiteDataReader, columnName As String) As Guid
    Return reader.GetGuid(reader.GetOrdinal(columnName))
  End Function

  <Extension()>
  Public Function GetGuidOrDefault(ByRef reader As SQLiteDataReader, columnName As String) As Guid
    Return reader.GetGuidOrDefault(reader.GetOrdinal(columnName), Nothing)
  End Function
  <Extension()>
  Public Function GetGuidOrDefault(ByRef reader As SQLiteDataReader, ordinal As Integer) As Guid
    Return reader.GetGuidOrDefault(ordinal, Nothing)
  End Function
  <Extension()>
  Public Function GetGuidOrDefault(ByRef reader As SQLiteDataReader, columnName As String, defaultValue As Guid) As Guid
    Return reader.GetGuidOrDefault(reader.GetOrdinal(columnName), defaultValue)
  End Function
  <Extension()>
  Public Function GetGuidOrDefault(ByRef reader As SQLiteDataReader, ordinal As Integer, defaultValue As Guid) As Guid
    If reader.IsDBNull(ordinal) Then
      Return defaultValue
    Else
      Return reader.GetGuid(ordinal)
    End If
  End Function

  <Extension()>
  Public Function GetImageOrDefault(ByRef reader As SQLiteDataReader, columnName As String) As Drawing.Image
    Return reader.GetImageOrDefault(reader.GetOrdinal(columnName))
  End Function
  <Extension()>
  Public Function GetImageOrDefault(ByRef reader As SQLiteDataReader, ordinal As Integer) As Drawing.Image
    If reader.IsDBNull(ordinal) Then
      Return Nothing
    Else
      Dim loadedImage As Drawing.Image = Nothing
      ' If GetValue yields Nothing, loadedImage stays Nothing and no stream is built.
      Dim bytes As Byte() = reader.GetValue(ordinal)

      If bytes IsNot Nothing Then
        ' The MemoryStream is left open because Image.FromStream needs its stream for the life of
        ' the image. Bytes that are not an image make FromStream throw, and nothing catches it.
        loadedImage = Drawing.Image.FromStream(New MemoryStream(bytes))
      End If

      Return loadedImage
    End If
  End Function

  <Extension()>
  Public Function GetIntegerOrDefault(ByRef reader As SQLiteDataReader, columnName As String) As Integer
    ' Integer reads default to 0 in both the name and the plain ordinal overloads.
    Return reader.GetIntegerOrDefault(reader.GetOrdinal(columnName), 0)
  End Function
  <Extension()>
  Public Function GetIntegerOrDefault(ByRef reader As SQLiteDataReader, ordinal As Integer) As Integer
    Return reader.GetIntegerOrDefault(ordinal, 0)
  End Function
  <Extension()>
  Public Function GetIntegerOrDefault(ByRef reader As SQLiteDataReader, columnName As String, defaultValue As Integer) As Integer
    Return reader.GetIntegerOrDefault(reader.GetOrdinal(columnName), defaultValue)
  End Function
  <Extension()>
  Public Function GetIntegerOrDefault(ByRef reader As SQLiteDataReader, ordinal As Integer, defaultValue As Integer) As Integer
    If reader.IsDBNull(ordinal) Then
      Return defaultValue
    Else
      Return reader.GetInt32(ordinal)
    End If
  End Function

  <Extension()>
  Public Function GetLongOrDefault(ByRef reader As SQLiteDataReader, columnName As String) As Int64
    Return reader.GetLongOrDefault(reader.GetOrdinal(columnName))
  End Function
  <Extension()>
  Public Function GetLongOrDefault(ByRef reader As SQLiteDataReader, ordinal As Integer) As Int64
    If reader.IsDBNull(ordinal) Then
      ' Nothing for Int64 is 0, so a null column and a stored 0 return the same value.
      Return Nothing
    Else
      Return reader.GetInt64(ordinal)
    End If
  End Function

  <Extension()>
  Public Function GetShortOrDefault(ByRef reader As SQLiteDataReader, columnName As String) As Int16
    Return reader.GetShortOrDefault(reader.GetOrdinal(columnName))
  End Function
  <Extension()>
  Public Function GetShortOrDefault(ByRef reader As SQLiteDataReader, ordinal As Integer) As Int16
    If reader.IsDBNull(ordinal) Then
      ' As with the Long reader, null comes back as 0.
      Return Nothing
    Else
      Return reader.GetInt16(ordinal)
    End If
  End Function

  <Extension()>
  Public Function GetStringOrDefault(ByRef reader As SQLiteDataReader, columnName As String) As String
    ' Null text becomes an empty string unless a default is passed.
    Return reader.GetStringOrDefault(reader.GetOrdinal(columnName), String.Empty)
  End Function
  <Extension()>
  Public Function GetStringOrDefault(ByRef reader As SQLiteDataReader, ordinal As Integer) As String
    Return reader.GetStringOrDefault(ordinal, String.Empty)
  End Function
  <Extension()>
  Public Function GetStringOrDefault(ByRef reader As SQLiteDataReader, columnName As String, defaultValue As String) As String
    Return reader.GetStringOrDefault(reader.GetOrdinal(columnName), defaultValue)
  End Function
  <Extension()>
  Public Function GetStringOrDefault(ByRef reader As SQLiteDataReader, ordinal As Integer, defaultValue As String) As String
    If reader.IsDBNull(ordinal) Then
      Return defaultValue
    Else
      Return reader.GetString(ordinal)
    End If
  End Function

  <Extension()>
  Public Function GetValueOrDefault(ByRef reader As SQLiteDataReader, columnName As String) As Object
    Return reader.GetValueOrDefault(reader.GetOrdinal(columnName), Nothing)
  End Function
  <Extension()>
  Public Function GetValueOrDefault(ByRef reader As SQLiteDataReader, ordinal As Integer) As Object
    Return reader.GetValueOrDefault(ordinal, Nothing)
  End Function
  <Extension()>
  Public Function GetValueOrDefault(ByRef reader As SQLiteDataReader, columnName As String, defaultValue As Object) As Object
    Return reader.GetValueOrDefault(reader.GetOrdinal(columnName), defaultValue)
  End Function
  <Extension()>
  Public Function GetValueOrDefault(ByRef reader As SQLiteDataReader, ordinal As Integer, defaultValue As Object) As Object
    ' The non-generic form returns the value exactly as the reader boxes it, with no conversion.
    If reader.IsDBNull(ordinal) Then
      Return defaultValue
    End If

    Return reader.GetValue(ordinal)
  End Function
  <Extension()>
  Public Function GetValueOrDefault(Of T)(ByRef reader As SQLiteDataReader, columnName As String) As T
    Return reader.GetValueOrDefault(Of T)(reader.GetOrdinal(columnName), Nothing)
  End Function
  <Extension()>
  Public Function GetValueOrDefault(Of T)(ByRef reader As SQLiteDataReader, ordinal As Integer) As T
    Return reader.GetValueOrDefault(Of T)(ordinal, Nothing)
  End Function
  <Extension()>
  Public Function GetValueOrDefault(Of T)(ByRef reader As SQLiteDataReader, columnName As String, defaultValue As T) As T
    Return reader.GetValueOrDefault(Of T)(reader.GetOrdinal(columnName), defaultValue)
  End Function
  <Extension()>
  Public Function GetValueOrDefault(Of T)(ByRef reader As SQLiteDataReader, ordinal As Integer, defaultValue As T) As T
    If reader.IsDBNull(ordinal) Then
      Return defaultValue
    Else
      ' GetValue gives the value in the reader's own boxed form, which the checks below test
      ' against T.
      Dim value As Object = reader.GetValue(ordinal)

      ' Only an Int64 is narrowed, and only for Integer or Short targets. With T = Integer, 42L
      ' becomes 42, while 3000000000L makes Convert.ToInt32 throw OverflowException, which is not
      ' caught.
      If TypeOf value Is Int64 Then
        Dim targetType As Type = GetType(T)

        ' Both the plain and the nullable form of each target type trigger the narrowing.
        If targetType Is GetType(Integer) OrElse targetType Is GetType(Integer?) Then
          value = Convert.ToInt32(value)
        ElseIf targetType Is GetType(Int16) OrElse targetType Is GetType(Int16?) Then
          value = Convert.ToInt16(value)
        End If
      End If

      ' Any remaining type mismatch returns defaultValue rather than converting, so with T =
      ' Double an Int64 value of 5 gives the default, not 5.0.
      If TypeOf value Is T Then
        Return DirectCast(value, T)
      Else
        Return defaultValue
      End If
    End If
  End Function

  <Extension()>
  Public Function IsDBNull(ByRef reader As SQLiteDataReader, columnName As String) As Boolean
    ' Name form of the reader's IsDBNull; the other name overloads here call GetOrdinal themselves
    ' instead of using it.
    Return reader.IsDBNull(reader.GetOrdinal(columnName))
  End Function

#End Region

End Module
