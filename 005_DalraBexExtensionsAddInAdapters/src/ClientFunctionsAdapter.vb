Imports System.AddIn.Pipeline

''' <summary>
''' Wraps the host's client functions contract so an extension can call it through the SDK
''' interface.
''' </summary>
<AddInAdapter()> _
Public Class ClientFunctionsContractToView
    Implements DalraBex.Extensions.SDK.IClientFunctions

    Private _contract As DalraBex.Extensions.Contracts.IClientFunctionsContract
    ''' <summary>
    ''' Held only for its lifetime effect: the handle keeps the contract alive for as long as this
    ''' adapter exists.
    ''' </summary>
    Private _handle As ContractHandle

    Public Sub New(ByVal contract As Contracts.IClientFunctionsContract)
        _contract = contract
        _handle = New System.AddIn.Pipeline.ContractHandle(contract)
    End Sub

    Public Function ShowDialog(form As Object) As Object Implements SDK.IClientFunctions.ShowDialog
        Return _contract.ShowDialog(form)
    End Function

    Public Sub ShowForm(form As Object) Implements SDK.IClientFunctions.ShowForm
        _contract.ShowForm(form)
    End Sub

    Public Sub RefreshAndSynchronize() Implements SDK.IClientFunctions.RefreshAndSynchronize
        _contract.RefreshAndSynchronize()
    End Sub

    ''' <summary>
    ''' Lets ClientFunctionsExtensionAdapter unwrap this adapter instead of wrapping it a second
    ''' time.
    ''' </summary>
    Public Function GetSourceContract() As Contracts.IClientFunctionsContract
        Return _contract
    End Function
End Class

<AddInAdapter()> _
Public Class ClientFunctionsExtensionAdapter
    ''' <summary>
    ''' Turns a contract into a view. A contract from another AppDomain is always wrapped. In the
    ''' same domain, a contract that is exactly a ClientFunctionsViewToContract is unwrapped to its
    ''' original view.
    ''' </summary>
    Friend Shared Function ContractToViewAdapter(ByVal contract As DalraBex.Extensions.Contracts.IClientFunctionsContract) As SDK.IClientFunctions
        If System.Runtime.Remoting.RemotingServices.IsObjectOutOfAppDomain(contract) Then
            Return New ClientFunctionsContractToView(contract)
        Else
            If contract.GetType().Equals(GetType(ClientFunctionsViewToContract)) Then
                Return CType(contract, ClientFunctionsViewToContract).GetSourceView
            Else
                Return New ClientFunctionsContractToView(contract)
            End If
        End If
    End Function

    ''' <summary>
    ''' Mirror of ContractToViewAdapter for the other direction. A same-domain
    ''' ClientFunctionsContractToView is unwrapped to its source contract.
    ''' </summary>
    Friend Shared Function ViewToContractAdapter(ByVal view As SDK.IClientFunctions) As Contracts.IClientFunctionsContract
        If System.Runtime.Remoting.RemotingServices.IsObjectOutOfAppDomain(view) Then
            Return New ClientFunctionsViewToContract(view)
        Else
            If view.GetType().Equals(GetType(ClientFunctionsContractToView)) Then
                Return CType(view, ClientFunctionsContractToView).GetSourceContract
            Else
                Return New ClientFunctionsViewToContract(view)
            End If
        End If

    End Function
End Class

''' <summary>
''' Exposes an extension's client functions as a contract. ContractBase supplies the lifetime
''' handling that objects crossing the boundary need.
''' </summary>
<AddInAdapter()> _
Public Class ClientFunctionsViewToContract
    Inherits System.AddIn.Pipeline.ContractBase
    Implements DalraBex.Extensions.Contracts.IClientFunctionsContract

    Private _view As DalraBex.Extensions.SDK.IClientFunctions

    Public Sub New(ByVal view As SDK.IClientFunctions)
        _view = view
    End Sub

    Public Function ShowDialog(form As Object) As Object Implements Contracts.IClientFunctionsContract.ShowDialog
        Return _view.ShowDialog(form)
    End Function

    Public Sub ShowForm(form As Object) Implements Contracts.IClientFunctionsContract.ShowForm
        _view.ShowForm(form)
    End Sub

    Public Sub RefreshAndSynchronize() Implements Contracts.IClientFunctionsContract.RefreshAndSynchronize
        _view.RefreshAndSynchronize()
    End Sub

    ''' <summary>
    ''' Read by ContractToViewAdapter to recover the original view.
    ''' </summary>
    Public Function GetSourceView() As SDK.IClientFunctions
        Return _view
    End Function
End Class
