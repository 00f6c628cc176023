' Prepares values for database parameters: date text in year-month-day form, DateTime values
' converted to UTC and checked against the SQL Server datetime range, and AddWithValue overloads
' for SQL Server Compact, SQL Server and SQLite that send DBNull for a Nothing value.
Imports System.Data.SqlServerCe
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports System.Data.SQLite

Namespace CompilerExtensions
    Public Module SQLParameterExtension

        <Runtime.CompilerServices.Extension()>
        Public Function ToSQLCompatibleDateString(dt As Date) As String
            Return dt.ToString("yyyy-MM-dd")
        End Function

        <Runtime.CompilerServices.Extension()>
        Public Function ToUniversalTimeForSQLParameter(dt As DateTime) As Object
            ' The default DateTime and any date outside the SqlDateTime range (years 1753 to 9999)
            ' both become DBNull, so the column receives NULL.
            If dt = Nothing Then Return DBNull.Value
            If dt < SqlDateTime.MinValue.Value Or dt > SqlDateTime.MaxValue.Value Then Return DBNull.Value
            Return dt.ToUniversalTime
        End Function

        <Runtime.CompilerServices.Extension()>
        Public Function ToUniversalTimeWithinSQLDateRange(dt As DateTime) As DateTime
            ' Unlike the method above, out-of-range dates are clamped to the limits, and a clamped
            ' limit is returned without UTC conversion.
            If dt < SqlDateTime.MinValue.Value Then Return SqlDateTime.MinValue.Value
            If dt > SqlDateTime.MaxValue.Value Then Return SqlDateTime.MaxValue.Value
            Return dt.ToUniversalTime
        End Function


        <Runtime.CompilerServices.Extension()>
        Public Function AddWithValueSafe(parameters As SqlCeParameterCollection, parameterName As String, value As Object) As SqlCeParameter
            ' If(value, DBNull.Value) substitutes DBNull whenever value is Nothing, so the
            ' parameter is sent as a database NULL.
            Return parameters.AddWithValue(parameterName, If(value, DBNull.Value))
        End Function

        <Runtime.CompilerServices.Extension()>
        Public Function AddWithValueSafe(parameters As SqlParameterCollection, parameterName As String, value As Object) As SqlParameter
            Return parameters.AddWithValue(parameterName, If(value, DBNull.Value))
        End Function

        <Runtime.CompilerServices.Extension()>
        Public Function AddWithValueSafe(parameters As SQLiteParameterCollection, parameterName As String, value As Object) As SQLiteParameter
            Return parameters.AddWithValue(parameterName, If(value, DBNull.Value))
        End Function

    End Module

End Namespace
