' Stands in for System.Data.SqlServerCe.SqlCeException (Microsoft SQL Server Compact): the error
' the provider raises; here it carries the SQLite error that stands behind it.
Imports System.Data.SQLite

Namespace System.Data.SqlServerCe

    Public NotInheritable Class SqlCeException
        Inherits DbException

        Friend Sub New(inner As SQLiteException)
            MyBase.New(inner.Message, inner)
        End Sub

    End Class

End Namespace
