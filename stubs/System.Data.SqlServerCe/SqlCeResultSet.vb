' Stands in for System.Data.SqlServerCe.SqlCeResultSet (Microsoft SQL Server Compact): the result
' set of SqlCeCommand.ExecuteResultSet, read like its base SqlCeDataReader.
Imports System.Data.SQLite

Namespace System.Data.SqlServerCe

    Public NotInheritable Class SqlCeResultSet
        Inherits SqlCeDataReader

        Friend Sub New(inner As SQLiteDataReader)
            MyBase.New(inner)
        End Sub

    End Class

End Namespace
