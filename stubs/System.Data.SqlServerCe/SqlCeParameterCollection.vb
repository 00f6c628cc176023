' Stands in for System.Data.SqlServerCe.SqlCeParameterCollection (Microsoft SQL Server Compact):
' keeps the SqlCeParameter objects and puts their SQLite parameters in the SQLite command.
Imports System.Collections.Generic
Imports System.Data.SQLite

Namespace System.Data.SqlServerCe

    Public NotInheritable Class SqlCeParameterCollection
        Inherits DbParameterCollection

        Private ReadOnly _inner As SQLiteParameterCollection
        Private ReadOnly _items As New List(Of SqlCeParameter)

        Friend Sub New(inner As SQLiteParameterCollection)
            _inner = inner
        End Sub

        ''' <summary>
        ''' Parameters come in only through this method, Add(Object), AddRange and Insert; SQL
        ''' Server Compact's collection also has Add overloads that take a name with a SqlDbType.
        ''' </summary>
        Public Function AddWithValue(parameterName As String, value As Object) As SqlCeParameter
            Dim parameter As New SqlCeParameter(parameterName, value)
            Add(parameter)
            Return parameter
        End Function

        Public Overrides ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property

        Public Overrides ReadOnly Property SyncRoot As Object
            Get
                Return DirectCast(_items, Collections.ICollection).SyncRoot
            End Get
        End Property

        Public Overrides Function Add(value As Object) As Integer
            Dim parameter = DirectCast(value, SqlCeParameter)
            _items.Add(parameter)
            _inner.Add(parameter.Inner)
            Return _items.Count - 1
        End Function

        Public Overrides Sub AddRange(values As Array)
            For Each value In values
                Add(value)
            Next
        End Sub

        Public Overrides Sub Insert(index As Integer, value As Object)
            Dim parameter = DirectCast(value, SqlCeParameter)
            _items.Insert(index, parameter)
            _inner.Insert(index, parameter.Inner)
        End Sub

        Public Overrides Sub Remove(value As Object)
            RemoveAt(IndexOf(value))
        End Sub

        Public Overrides Sub RemoveAt(index As Integer)
            _items.RemoveAt(index)
            _inner.RemoveAt(index)
        End Sub

        Public Overrides Sub RemoveAt(parameterName As String)
            RemoveAt(IndexOf(parameterName))
        End Sub

        Public Overrides Sub Clear()
            _items.Clear()
            _inner.Clear()
        End Sub

        Public Overrides Function Contains(value As Object) As Boolean
            Return IndexOf(value) >= 0
        End Function

        Public Overrides Function Contains(value As String) As Boolean
            Return IndexOf(value) >= 0
        End Function

        Public Overrides Function IndexOf(value As Object) As Integer
            Return _items.IndexOf(TryCast(value, SqlCeParameter))
        End Function

        Public Overrides Function IndexOf(parameterName As String) As Integer
            Return _items.FindIndex(Function(p) String.Equals(p.ParameterName, parameterName, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Overrides Sub CopyTo(array As Array, index As Integer)
            DirectCast(_items, Collections.ICollection).CopyTo(array, index)
        End Sub

        Public Overrides Function GetEnumerator() As Collections.IEnumerator
            Return _items.GetEnumerator()
        End Function

        Protected Overrides Function GetParameter(index As Integer) As DbParameter
            Return _items(index)
        End Function

        Protected Overrides Function GetParameter(parameterName As String) As DbParameter
            Return _items(IndexOf(parameterName))
        End Function

        Protected Overrides Sub SetParameter(index As Integer, value As DbParameter)
            Dim parameter = DirectCast(value, SqlCeParameter)
            _items(index) = parameter
            _inner(index) = parameter.Inner
        End Sub

        Protected Overrides Sub SetParameter(parameterName As String, value As DbParameter)
            SetParameter(IndexOf(parameterName), value)
        End Sub

    End Class

End Namespace
