' Stands in for System.AddIn.Pipeline.CollectionAdapters of the .NET Framework's System.AddIn assembly.

Imports System.AddIn.Contract

Namespace System.AddIn.Pipeline

    ''' <summary>
    ''' Turns lists into list contracts and back. The result wraps the list it is given, so reads
    ''' and writes reach that list; items are converted on the way with the adapters passed in.
    ''' Nothing gives Nothing.
    ''' </summary>
    Public NotInheritable Class CollectionAdapters

        Private Sub New()
        End Sub

        Public Shared Function ToIList(Of T)(collection As IListContract(Of T)) As IList(Of T)
            If collection Is Nothing Then Return Nothing
            Return New ContractListAdapter(Of T, T)(collection, Function(item) item, Function(item) item)
        End Function

        Public Shared Function ToIList(Of TContract As IContract, TView)(collection As IListContract(Of TContract), contractViewAdapter As Converter(Of TContract, TView), viewContractAdapter As Converter(Of TView, TContract)) As IList(Of TView)
            If collection Is Nothing Then Return Nothing
            Return New ContractListAdapter(Of TContract, TView)(collection, contractViewAdapter, viewContractAdapter)
        End Function

        Public Shared Function ToIListContract(Of T)(collection As IList(Of T)) As IListContract(Of T)
            If collection Is Nothing Then Return Nothing
            Return New ListContractAdapter(Of T, T)(collection, Function(item) item, Function(item) item)
        End Function

        Public Shared Function ToIListContract(Of TView, TContract As IContract)(collection As IList(Of TView), viewContractAdapter As Converter(Of TView, TContract), contractViewAdapter As Converter(Of TContract, TView)) As IListContract(Of TContract)
            If collection Is Nothing Then Return Nothing
            Return New ListContractAdapter(Of TView, TContract)(collection, viewContractAdapter, contractViewAdapter)
        End Function

        ''' <summary>
        ''' A list contract over a list of views.
        ''' </summary>
        Private Class ListContractAdapter(Of TView, TContract)
            Inherits ContractBase
            Implements IListContract(Of TContract)

            Private ReadOnly _list As IList(Of TView)
            Private ReadOnly _toContract As Converter(Of TView, TContract)
            Private ReadOnly _toView As Converter(Of TContract, TView)

            Public Sub New(list As IList(Of TView), toContract As Converter(Of TView, TContract), toView As Converter(Of TContract, TView))
                _list = list
                _toContract = toContract
                _toView = toView
            End Sub

            Public Sub Add(item As TContract) Implements IListContract(Of TContract).Add
                _list.Add(_toView(item))
            End Sub

            Public Sub Clear() Implements IListContract(Of TContract).Clear
                _list.Clear()
            End Sub

            Public Function Contains(item As TContract) As Boolean Implements IListContract(Of TContract).Contains
                Return _list.Contains(_toView(item))
            End Function

            Public Function GetCount() As Integer Implements IListContract(Of TContract).GetCount
                Return _list.Count
            End Function

            Public Function GetIsReadOnly() As Boolean Implements IListContract(Of TContract).GetIsReadOnly
                Return _list.IsReadOnly
            End Function

            Public Function GetItem(index As Integer) As TContract Implements IListContract(Of TContract).GetItem
                Return _toContract(_list(index))
            End Function

            Public Function IndexOf(item As TContract) As Integer Implements IListContract(Of TContract).IndexOf
                Return _list.IndexOf(_toView(item))
            End Function

            Public Sub Insert(index As Integer, item As TContract) Implements IListContract(Of TContract).Insert
                _list.Insert(index, _toView(item))
            End Sub

            Public Function Remove(item As TContract) As Boolean Implements IListContract(Of TContract).Remove
                Return _list.Remove(_toView(item))
            End Function

            Public Sub RemoveAt(index As Integer) Implements IListContract(Of TContract).RemoveAt
                _list.RemoveAt(index)
            End Sub

            Public Sub SetItem(index As Integer, item As TContract) Implements IListContract(Of TContract).SetItem
                _list(index) = _toView(item)
            End Sub

        End Class

        ''' <summary>
        ''' A list of views over a list contract. The handle keeps the contract alive while the
        ''' list is in use.
        ''' </summary>
        Private Class ContractListAdapter(Of TContract, TView)
            Implements IList(Of TView)

            Private ReadOnly _contract As IListContract(Of TContract)
            Private ReadOnly _handle As ContractHandle
            Private ReadOnly _toView As Converter(Of TContract, TView)
            Private ReadOnly _toContract As Converter(Of TView, TContract)

            Public Sub New(contract As IListContract(Of TContract), toView As Converter(Of TContract, TView), toContract As Converter(Of TView, TContract))
                _contract = contract
                _handle = New ContractHandle(contract)
                _toView = toView
                _toContract = toContract
            End Sub

            Default Public Property Item(index As Integer) As TView Implements IList(Of TView).Item
                Get
                    Return _toView(_contract.GetItem(index))
                End Get
                Set(value As TView)
                    _contract.SetItem(index, _toContract(value))
                End Set
            End Property

            Public ReadOnly Property Count As Integer Implements ICollection(Of TView).Count
                Get
                    Return _contract.GetCount()
                End Get
            End Property

            Public ReadOnly Property IsReadOnly As Boolean Implements ICollection(Of TView).IsReadOnly
                Get
                    Return _contract.GetIsReadOnly()
                End Get
            End Property

            Public Sub Add(item As TView) Implements ICollection(Of TView).Add
                _contract.Add(_toContract(item))
            End Sub

            Public Sub Clear() Implements ICollection(Of TView).Clear
                _contract.Clear()
            End Sub

            Public Function Contains(item As TView) As Boolean Implements ICollection(Of TView).Contains
                Return _contract.Contains(_toContract(item))
            End Function

            ''' <summary>
            ''' Unlike the CollectionAdapters of System.AddIn, this stub does not check its
            ''' arguments first: a Nothing array fails with a NullReferenceException, not an
            ''' ArgumentNullException, and an array too short from arrayIndex gives an
            ''' IndexOutOfRangeException only after filling what fits. With three items and room for
            ''' two, for example, items 0 and 1 are written before the third one throws, where the
            ''' library throws before copying anything.
            ''' </summary>
            Public Sub CopyTo(array() As TView, arrayIndex As Integer) Implements ICollection(Of TView).CopyTo
                For i As Integer = 0 To Count - 1
                    array(arrayIndex + i) = Item(i)
                Next
            End Sub

            Public Function IndexOf(item As TView) As Integer Implements IList(Of TView).IndexOf
                Return _contract.IndexOf(_toContract(item))
            End Function

            Public Sub Insert(index As Integer, item As TView) Implements IList(Of TView).Insert
                _contract.Insert(index, _toContract(item))
            End Sub

            Public Function Remove(item As TView) As Boolean Implements ICollection(Of TView).Remove
                Return _contract.Remove(_toContract(item))
            End Function

            Public Sub RemoveAt(index As Integer) Implements IList(Of TView).RemoveAt
                _contract.RemoveAt(index)
            End Sub

            Public Iterator Function GetEnumerator() As IEnumerator(Of TView) Implements IEnumerable(Of TView).GetEnumerator
                For i As Integer = 0 To Count - 1
                    Yield Item(i)
                Next
            End Function

            Private Function GetEnumeratorUntyped() As IEnumerator Implements IEnumerable.GetEnumerator
                Return GetEnumerator()
            End Function

        End Class

    End Class

End Namespace
