' Stands in for System.AddIn.Contract.IListContract(Of T) of the .NET Framework's System.AddIn.Contract assembly.

Namespace System.AddIn.Contract

    ''' <summary>
    ''' A list passed across the isolation boundary: the list operations as contract calls.
    ''' </summary>
    Public Interface IListContract(Of T)
        Inherits IContract

        Sub Add(item As T)
        Sub Clear()
        Function Contains(item As T) As Boolean
        Function GetCount() As Integer
        Function GetIsReadOnly() As Boolean
        Function GetItem(index As Integer) As T
        Function IndexOf(item As T) As Integer
        Sub Insert(index As Integer, item As T)
        Function Remove(item As T) As Boolean
        Sub RemoveAt(index As Integer)
        Sub SetItem(index As Integer, item As T)
    End Interface

End Namespace
