' Shared helpers build SQL against SQLite tables whose names arrive as strings, and a set of
' instance methods forwards order and balance queries to a pluggable host. Table and column names
' are put into the SQL text with String.Format, so each such name first passes CheckIdentifier,
' while record IDs go in as bound @ID parameters. Schema templates are read once per table into a
' shared cache guarded by a lock and handed out as copies. RecordExists, RecordsExist and GetValue
' share one archive filter that hides rows unless the caller opts in.
Imports DalraBex.Framework.DTOs
Imports DalraBex.Framework.CompilerExtensions
Imports System.Data.SQLite
Imports System.Data.Common
Imports System.Text.RegularExpressions

Partial Public MustInherit Class DataAccess

#Region " Classes and Enums "

    ''' <summary>
    ''' Being Shared, one host serves every DataAccess instance; when it is Nothing the forwarding
    ''' methods below return empty or default results instead.
    ''' </summary>
    Public Shared Property MissingDataHost As IMissingDataHost

#End Region

#Region " Methods "

    ''' <summary>
    ''' Maps a table name to a DataSet holding only that table's schema, and is read or written only
    ''' inside SyncLock on itself.
    ''' </summary>
    Private Shared ReadOnly s_templateDataSets As New Dictionary(Of String, DataSet)

    ''' <summary>
    ''' Word characters, dots and square brackets pass, so dbo.[Orders] is accepted while a name
    ''' with a space, quote or semicolon throws; Nothing is not rejected here.
    ''' </summary>
    Private Shared Sub CheckIdentifier(name As String, paramName As String)
        If name IsNot Nothing AndAlso Not Regex.IsMatch(name, "^[\w\.\[\]]+$") Then
            Throw New ArgumentException("Invalid identifier.", paramName)
        End If
    End Sub

    Friend Function GetTemplateDataSet(tableName As String) As DataSet
        Using connection As SQLiteConnection = GetConnection()
            Return GetTemplateDataSet(connection, tableName)
        End Using
    End Function

    ''' <summary>
    ''' FillSchema reads structure without rows, and Clone copies that structure without data, so
    ''' callers can change their copy without touching the cached template.
    ''' </summary>
    Friend Function GetTemplateDataSet(ByRef connection As SQLiteConnection, tableName As String) As DataSet
        ' This check is needed because CheckIdentifier lets Nothing through.
        If tableName.IsNullOrEmpty() Then Throw New ArgumentNullException("tableName")
        CheckIdentifier(tableName, "tableName")

        Dim template As DataSet
        SyncLock s_templateDataSets
            If Not s_templateDataSets.ContainsKey(tableName) Then
                Using command As New SQLiteCommand(String.Format("SELECT * FROM {0}", tableName), connection)
                    Using adapter As New SQLiteDataAdapter(command)
                        Dim ds As New DataSet
                        adapter.FillSchema(ds, SchemaType.Mapped, tableName)

                        If Not s_templateDataSets.ContainsKey(tableName) Then
                            s_templateDataSets.Add(tableName, ds)
                        End If
                    End Using
                End Using
            End If

            template = s_templateDataSets(tableName).Clone
        End SyncLock

        Return template
    End Function

    Public Function ValidateMaxLengths(parameters As DbParameterCollection) As Dictionary(Of String, Integer)
        If parameters Is Nothing Then Throw New ArgumentNullException("Order")

        Dim columns As New Dictionary(Of String, Integer)
        For Each param As DbParameter In parameters
            If param IsNot Nothing Then
                ' DBNull.Value.ToString gives an empty string, so database nulls are skipped like
                ' missing values.
                Dim value As String = If(param.Value Is Nothing, Nothing, param.Value.ToString)
                Dim columnName As String = param.ParameterName.Replace("@", String.Empty)

                If Me.ColumnMaxLengths.ContainsKey(columnName) Then
                    If Not String.IsNullOrEmpty(value) Then
                        Dim maxLength As Integer = Me.ColumnMaxLengths(columnName)
                        If value.Length > maxLength Then
                            columns.Add(columnName, maxLength)
                        End If
                    End If
                End If
            End If
        Next

        Return columns
    End Function

    ''' <summary>
    ''' Guid.Empty returns False without opening a connection; otherwise True means at least one
    ''' visible row, where a NULL Archived counts as not archived.
    ''' </summary>
    Public Shared Function RecordExists(id As Guid, tableName As String, Optional allowArchived As Boolean = False) As Boolean
        If id = Guid.Empty Then Return False
        CheckIdentifier(tableName, "tableName")
        Using conn As SQLiteConnection = Connection.GetConnection
            Using command As New SQLiteCommand(String.Format(
                                                   "SELECT ID FROM {0} WHERE (ID = @ID) {1}",
                                                   tableName,
                                                   If(allowArchived, String.Empty, " AND (Archived = 0 OR Archived IS NULL)")),
                                                   conn)
                command.Parameters.AddWithValue("@ID", id)
                Using reader As SQLiteDataReader = command.ExecuteReader()
                    Return reader.Read
                End Using
            End Using
        End Using
    End Function

    Public Shared Function RecordsExist(ids As List(Of Guid), tableName As String, Optional allowArchived As Boolean = False) As Boolean
        If ids Is Nothing OrElse ids.Count = 0 Then Return False
        CheckIdentifier(tableName, "tableName")

        Dim idParameter As New SQLiteParameter("@ID", DbType.Guid)

        Using conn As SQLiteConnection = Connection.GetConnection
            Using command As New SQLiteCommand(String.Format(
                                                   "SELECT ID FROM {0} WHERE (ID = @ID) {1}",
                                                   tableName,
                                                   If(allowArchived, String.Empty, " AND (Archived = 0 OR Archived IS NULL)")),
                                                   conn)
                command.Parameters.Add(idParameter)

                For Each id As Guid In ids
                    idParameter.Value = id

                    ' ExecuteScalar yields Nothing when no row comes back, which is the not-found
                    ' signal.
                    If command.ExecuteScalar Is Nothing Then
                        Return False
                    End If
                Next
            End Using
        End Using

        Return True
    End Function

    Public Shared Function GetValue(Of T)(id As Guid, tableName As String, columnName As String, Optional allowArchived As Boolean = False) As T
        Using conn As SQLiteConnection = Connection.GetConnection
            Return GetValue(Of T)(conn, id, tableName, columnName, allowArchived)
        End Using
    End Function

    ''' <summary>
    ''' Guid.Empty or no matching row returns Nothing, which for a value type T becomes its default,
    ''' so 0 for Integer, making a missing record look like a stored zero.
    ''' </summary>
    Public Shared Function GetValue(Of T)(ByRef connection As SQLiteConnection, id As Guid, tableName As String, columnName As String, Optional allowArchived As Boolean = False) As T
        If id = Guid.Empty Then Return Nothing
        CheckIdentifier(tableName, "tableName")
        CheckIdentifier(columnName, "columnName")

        Using command As New SQLiteCommand(String.Format(
                                               "SELECT {0} FROM {1} WHERE (ID = @ID) {2}",
                                               columnName,
                                               tableName,
                                               If(allowArchived, String.Empty, " AND (Archived = 0 OR Archived IS NULL)")),
                                               connection)
            command.Parameters.AddWithValue("@ID", id)
            Using reader As SQLiteDataReader = command.ExecuteReader()
                If reader.Read Then Return reader.GetValueOrDefault(Of T)(columnName)
            End Using
        End Using

        Return Nothing
    End Function

#End Region

#Region " IMissingDataHost Methods "

    ''' <summary>
    ''' Each method here forwards to the Shared MissingDataHost when one is set.
    ''' </summary>
    Public Function GetMissingOrders(ParamArray orderIds() As Guid) As System.Collections.Generic.List(Of Order) Implements IMissingDataHost.GetMissingOrders
        If MissingDataHost Is Nothing Then Return New List(Of Order)
        Return MissingDataHost.GetMissingOrders(orderIds)
    End Function

    Public Function GetOrderTotalCost(ParamArray orderIds() As Guid) As Decimal Implements IMissingDataHost.GetOrderTotalCost
        ' Nothing in a Decimal function yields 0, so an unset host reads as zero cost, while
        ' GetOrderTotalCostByGroup returns a Nothing array.
        If MissingDataHost Is Nothing Then Return Nothing
        Return MissingDataHost.GetOrderTotalCost(orderIds)
    End Function

    Public Function GetOrderTotalCostByGroup(ParamArray orderIdGroups As Guid()()) As Decimal() Implements IMissingDataHost.GetOrderTotalCostByGroup
        If MissingDataHost Is Nothing Then Return Nothing
        Return MissingDataHost.GetOrderTotalCostByGroup(orderIdGroups)
    End Function

    Public Function GetCustomerCurrentBalance(customerID As Guid) As Decimal Implements IMissingDataHost.GetCustomerCurrentBalance
        If MissingDataHost Is Nothing Then Return Nothing
        Return MissingDataHost.GetCustomerCurrentBalance(customerID)
    End Function

#End Region

End Class
