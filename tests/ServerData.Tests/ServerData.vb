Imports System.Data.SQLite
Imports DalraBex.DataUtilities
Imports DalraBex.Framework
Imports DalraBex.Framework.ClientDataAccess

''' <summary>
''' What the tests share: SQL against the local data file, the server's copy of the local tables,
''' and the object a calling program hands to DataAccess.MissingDataHost.
''' </summary>
Friend Module ServerData

    ''' <summary>
    ''' Runs SQL against the local data file; the values are bound in order to @p0, @p1, …
    ''' </summary>
    Public Function Local(sql As String, ParamArray values() As Object) As Object
        Using cn As SQLiteConnection = Connection.GetConnection()
            Using command As New SQLiteCommand(sql, cn)
                For i As Integer = 0 To values.Length - 1
                    command.Parameters.AddWithValue("@p" & i, values(i))
                Next
                Return command.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' The CREATE statements of these local tables, so the server holds the company's data in the
    ''' same shape, with the column types its own database hands out (int and decimal, where the
    ''' local file says INTEGER and DOUBLE).
    ''' </summary>
    Public Function ServerTables(ParamArray names() As String) As String
        Return String.Join(";" & vbLf, names.Select(Function(name) CStr(Local("SELECT sql FROM sqlite_master WHERE type = 'table' AND name = @p0", name)).Replace(" INTEGER", " INT").Replace(" DOUBLE", " DECIMAL"))) & ";" & vbLf
    End Function

    ''' <summary>
    ''' A new local user, signed in; the permissions list the numbers denied ("" allows everything).
    ''' </summary>
    Public Function SignIn(permissions As String) As Guid
        Dim userID As Guid = Guid.NewGuid
        Local("INSERT INTO Users (ID, FirstName, LastName, Permissions, Archived) VALUES (@p0, 'Test', 'User', @p1, 0)", userID, permissions)
        Properties.CurrentUserID = userID
        Return userID
    End Function

End Module

''' <summary>
''' As a calling program joins the parts: 006 asks this object for data it lacks, and it forwards
''' to 001's ServerMethods.
''' </summary>
Friend Class ServerDataHost
    Implements IMissingDataHost

    Public Function GetMissingOrders(ParamArray orderIds() As Guid) As List(Of Order) Implements IMissingDataHost.GetMissingOrders
        Return ServerMethods.GetOrders(orderIds)
    End Function

    Public Function GetOrderTotalCost(ParamArray orderIds() As Guid) As Decimal Implements IMissingDataHost.GetOrderTotalCost
        Return ServerMethods.GetTotalCost(orderIds)
    End Function

    Public Function GetOrderTotalCostByGroup(ParamArray orderIdGroups As Guid()()) As Decimal() Implements IMissingDataHost.GetOrderTotalCostByGroup
        Return ServerMethods.GetTotalCostByGroup(orderIdGroups)
    End Function

    Public Function GetCustomerCurrentBalance(customerID As Guid) As Decimal Implements IMissingDataHost.GetCustomerCurrentBalance
        Return ServerMethods.GetCustomerCurrentBalance(customerID)
    End Function

End Class
