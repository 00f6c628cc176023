Imports System.Runtime.CompilerServices
Namespace CompilerExtensions

    ''' <summary> SQL parameter extensions.</summary>
    Public Module SQLParameterExtension
        ''' <summary> Converts date/time into yyyy-MM-dd.</summary>
        ''' <param name="dt"> Date/Time to be converted.</param>
        ''' <returns> A string.</returns>
        <Extension()>
        Public Function ToSQLCompatibleDateString(dt As Date) As String
            ' The time part is dropped, so any two moments on the same day give the same string.
            Return dt.ToString("yyyy-MM-dd")
        End Function

        ''' <summary>
        ''' Converts empty dates to DBNull and if the date falls outside the inclusive range of SqlDateTime min and max,
        ''' to Null.  Otherwise, converts to UTC.   Useful when trying to insert DateTime values that can be
        ''' null values or that can be irregular.
        ''' </summary>
        ''' <param name="dt"> The dt.</param>
        ''' <returns> The given data converted to a Object.</returns>
        <Extension()>
        Public Function ToUniversalTimeForSQLParameter(ByVal dt As Date) As [Object]
            ' An unset date (Date.MinValue) and any date outside the SqlDateTime range both become
            ' DBNull rather than being clamped. The range check runs before the UTC conversion.
            If dt = Nothing Then Return DBNull.Value
            If dt < SqlTypes.SqlDateTime.MinValue.Value Or dt > SqlTypes.SqlDateTime.MaxValue.Value Then Return DBNull.Value
            Return dt.ToUniversalTime
        End Function

        ''' <summary> Converts Datetime to Sql Date/Time min or max if it is outside the range of SQL Server 
        ''' Date/Time or Return Dt.ToUniversalTime() if in range.</summary>
        ''' <param name="dt"> Date/Time to extend.</param>
        ''' <returns> Utc Date converted or Sql min/max date time value.</returns>
        <Extension()>
        Public Function ToUniversalTimeWithinSQLDateRange(dt As Date) As DateTime
            ' Out-of-range values are clamped to the SqlDateTime bounds and returned without UTC
            ' conversion. ToUniversalTime treats an Unspecified kind as local and leaves a Utc
            ' kind unchanged.
            If dt < SqlTypes.SqlDateTime.MinValue.Value Then Return SqlTypes.SqlDateTime.MinValue.Value
            If dt > SqlTypes.SqlDateTime.MaxValue.Value Then Return SqlTypes.SqlDateTime.MaxValue.Value
            Return dt.ToUniversalTime
        End Function

        ''' <summary> Sql compact edition parameter collection extension that handles null values like nothing.</summary>
        ''' <param name="parameters">    The parameters to extend.</param>
        ''' <param name="parameterName"> Name of the parameter.</param>
        ''' <param name="value">         Value of the parameter.</param>
        ''' <returns> Returns a SqlCeparameter.</returns>
        <Extension()>
        Public Function AddWithValueSafe(parameters As  System.Data.SqlServerCe.SqlCeParameterCollection, parameterName As String, value As Object) As System.Data.SqlServerCe.SqlCeParameter
            'SQL Compact Edition will not update columns to NULL if a C# null literal is passed in.
            If value Is Nothing Then
                ' Only Nothing is mapped. A boxed nullable with no value arrives as Nothing and
                ' becomes DBNull too.
                Return parameters.AddWithValue(parameterName, DBNull.Value)
            Else
                Return parameters.AddWithValue(parameterName, value)
            End If
        End Function

        ''' <summary> Sql parameter collection extension that handles null values like nothing.</summary>
        ''' <param name="parameters">    The parameters to extend.</param>
        ''' <param name="parameterName"> Name of the parameter.</param>
        ''' <param name="value">         Value of the parameter.</param>
        ''' <returns> Returns a SqlParameter.</returns>
        <Extension()>
        Public Function AddWithValueSafe(parameters As System.Data.SqlClient.SqlParameterCollection, parameterName As String, value As Object) As System.Data.SqlClient.SqlParameter
            ' With SqlClient, a parameter whose value is Nothing is treated as not supplied, while
            ' DBNull sends SQL NULL.
            If value Is Nothing Then
                Return parameters.AddWithValue(parameterName, DBNull.Value)
            Else
                Return parameters.AddWithValue(parameterName, value)
            End If
        End Function
    End Module
End Namespace
