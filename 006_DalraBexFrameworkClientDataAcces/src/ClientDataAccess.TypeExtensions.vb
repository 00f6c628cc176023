Imports System.Runtime.CompilerServices

''' <summary>
''' Maps .NET types and DbType values to provider type names. Comparisons are exact type
''' matches, so Nullable(Of T) and derived types fall through to the default branch.
''' </summary>
Public Module TypeExtensions

    <Extension()>
    Public Function ToDbType(ByVal type As Type) As DbType
        ' Enums are checked first because no Case below matches an enum type. Every enum maps
        ' to Int32 whatever its underlying type. A Nothing type reaches Case Else and gives
        ' Object.
        If Not (type Is Nothing) AndAlso type.IsEnum Then Return DbType.Int32

        Select Case type
            Case GetType(Guid) : Return DbType.Guid
            Case GetType(String) : Return DbType.String
            Case GetType(Long) : Return DbType.Int64
            Case GetType(Integer) : Return DbType.Int32
            Case GetType(Short) : Return DbType.Int16
            Case GetType(Byte) : Return DbType.Byte
            Case GetType(DateTime) : Return DbType.DateTime

            Case GetType(Decimal) : Return DbType.Decimal
            Case GetType(Byte()) : Return DbType.Binary
            Case GetType(Boolean) : Return DbType.Boolean
            Case Else : Return DbType.[Object]
        End Select
    End Function

    <Extension()>
    Public Function ToSqlDbType(ByVal type As Type) As SqlDbType
        ' There is no enum check here, so enums and every other unmatched type give NVarChar.
        Select Case type
            Case GetType(Guid) : Return SqlDbType.UniqueIdentifier
            Case GetType(String) : Return SqlDbType.NText
            Case GetType(Long) : Return SqlDbType.BigInt
            Case GetType(Integer) : Return SqlDbType.Int
            Case GetType(Short) : Return SqlDbType.SmallInt
            Case GetType(Byte) : Return SqlDbType.TinyInt
            Case GetType(DateTime) : Return SqlDbType.DateTime

            Case GetType(Decimal) : Return SqlDbType.Decimal
            Case GetType(Byte()) : Return SqlDbType.Image
            Case GetType(Boolean) : Return SqlDbType.Bit
            Case Else : Return SqlDbType.NVarChar
        End Select
    End Function

    <Extension()>
    Public Function ToSqlDbTypeString(ByVal type As Type) As String
        ' Names are the uppercase enum names, such as "UNIQUEIDENTIFIER". Decimal is fixed at
        ' precision 18, scale 2. Unmatched types give String.Empty, which callers must handle.
        Select Case type
            Case GetType(Guid) : Return SqlDbType.UniqueIdentifier.ToString().ToUpper
            Case GetType(String) : Return SqlDbType.NVarChar.ToString().ToUpper()
            Case GetType(Long) : Return SqlDbType.BigInt.ToString().ToUpper()
            Case GetType(Integer) : Return SqlDbType.Int.ToString().ToUpper()
            Case GetType(Short) : Return SqlDbType.SmallInt.ToString().ToUpper()
            Case GetType(Byte) : Return SqlDbType.TinyInt.ToString().ToUpper()
            Case GetType(DateTime) : Return SqlDbType.DateTime.ToString().ToUpper()

            Case GetType(Decimal) : Return SqlDbType.Decimal.ToString().ToUpper() & "(18,2)"
            Case GetType(Byte()) : Return SqlDbType.Image.ToString().ToUpper()
            Case GetType(Boolean) : Return SqlDbType.Bit.ToString().ToUpper()
            Case Else : Return String.Empty
        End Select
    End Function

    ''' <summary>
    ''' Maps a DbType to a known SQLite type affinity.
    ''' </summary>
    ''' <param name="dbType">The DbType to convert.</param>
    ''' <returns>Corresponding data type name in SQLite.</returns>
    ''' <remarks>
    ''' These values are registered and must ensure case is consistent.
    ''' </remarks>
    <Extension()>
    Public Function ToSQLiteTypeName(ByVal dbType As DbType) As String
        ' These names are registered with AddTypeMapping when a connection is created.
        ' Changing their spelling changes which declared column types the provider reads back
        ' as these DbTypes. Date, DateTime and DateTime2 all share "DATE". Unmatched values
        ' give String.Empty.
        Select Case dbType
            Case DbType.Boolean : Return "BOOLEAN"
            Case DbType.Date, DbType.DateTime, DbType.DateTime2 : Return "DATE"
            Case DbType.Decimal : Return "DECIMAL"
            Case DbType.Double : Return "DOUBLE"
            Case DbType.Int32 : Return "INTEGER"
            Case DbType.Guid : Return "GUID"
            Case DbType.Int64 : Return "BIGINT"
            Case DbType.Int16 : Return "SMALLINT"
            Case DbType.Single : Return "SINGLE"
            Case DbType.String : Return "TEXT"
            Case DbType.Binary : Return "BLOB"
        End Select

        Return String.Empty
    End Function

    ''' <summary>
    ''' Maps a Type to a known SQLite type affinity.
    ''' </summary>
    ''' <param name="type">The Type to convert.</param>
    ''' <returns>Corresponding data type name in SQLite.</returns>
    ''' <remarks>
    ''' These values are registered and must ensure case is consistent.
    ''' </remarks>
    <Extension()>
    Public Function ToSQLiteTypeName(ByVal type As Type) As String
        ' Enums map to "INTEGER", matching ToDbType's Int32. Single gives "FLOAT" here, while
        ' the DbType overload gives "SINGLE".
        If Not (type Is Nothing) AndAlso type.IsEnum Then Return "INTEGER"

        Select Case type
            Case GetType(Boolean) : Return "BOOLEAN"
            Case GetType(DateTime) : Return "DATE"
            Case GetType(Decimal) : Return "DECIMAL"
            Case GetType(Double) : Return "DOUBLE"
            Case GetType(Integer) : Return "INTEGER"
            Case GetType(Guid) : Return "GUID"
            Case GetType(Long) : Return "BIGINT"
            Case GetType(Short) : Return "SMALLINT"
            Case GetType(Single) : Return "FLOAT"
            Case GetType(String) : Return "TEXT"
            Case GetType(Byte()) : Return "BLOB"
        End Select

        Return String.Empty
    End Function

    ''' <summary>
    ''' Maps a Type to a known SQLite type affinity.
    ''' </summary>
    ''' <param name="type">The Type to convert.</param>
    ''' <returns>Corresponding affinity in SQLite.</returns>
    ''' <remarks>
    ''' These values are known and must ensure case is invariant.
    ''' </remarks>
    <Extension()>
    Public Function ToSQLiteAffinity(ByVal type As Type) As String
        ' Boolean, DateTime and Decimal share NUMERIC affinity. Guid, Byte, Single and enums
        ' are not listed, so they give String.Empty.
        Select Case type
            Case GetType(String) : Return "TEXT"
            Case GetType(Short), GetType(Integer), GetType(Long) : Return "INTEGER"
            Case GetType(Boolean), GetType(DateTime), GetType(Decimal) : Return "NUMERIC"
            Case GetType(Double) : Return "REAL"
            Case GetType(Byte()) : Return "BLOB"
        End Select

        Return String.Empty
    End Function

    ''' <summary>
    ''' Maps a DbType to a known SQLite type affinity.
    ''' </summary>
    ''' <param name="dbType">The DbType to convert.</param>
    ''' <returns>Corresponding affinity in SQLite.</returns>
    ''' <remarks>
    ''' These values are known and must ensure case is invariant.
    ''' </remarks>
    <Extension()>
    Public Function ToSQLiteAffinity(ByVal dbType As DbType) As String
        ' This mirrors the Type overload. Guid, Byte, Single, Date and DateTime2 give
        ' String.Empty.
        Select Case dbType
            Case DbType.String : Return "TEXT"
            Case DbType.Int16, DbType.Int32, DbType.Int64 : Return "INTEGER"
            Case DbType.Boolean, DbType.DateTime, DbType.Decimal : Return "NUMERIC"
            Case DbType.Double : Return "REAL"
            Case DbType.Binary : Return "BLOB"
        End Select

        Return String.Empty
    End Function

End Module
