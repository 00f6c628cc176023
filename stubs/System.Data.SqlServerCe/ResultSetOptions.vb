' Stands in for System.Data.SqlServerCe.ResultSetOptions (Microsoft SQL Server Compact): how
' SqlCeCommand.ExecuteResultSet opens its result set.
Namespace System.Data.SqlServerCe

    <Flags>
    Public Enum ResultSetOptions
        None = 0
        Scrollable = 2
    End Enum

End Namespace
