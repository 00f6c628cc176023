Imports System.AddIn.Pipeline

''' <summary>
''' Wraps a ribbon button contract the host writes into a button list, so the extension's list
''' holds an SDK button.
''' </summary>
<AddInAdapter()> _
Public Class RibbonButtonContractToView
    Implements DalraBex.Extensions.SDK.IRibbonButton

    Private _contract As DalraBex.Extensions.Contracts.IRibbonButtonContract
    ''' <summary>
    ''' Held only for its lifetime effect: the handle keeps the contract alive for as long as this
    ''' adapter exists.
    ''' </summary>
    Private _handle As ContractHandle

    Public Sub New(ByVal contract As Contracts.IRibbonButtonContract)
        _contract = contract
        _handle = New System.AddIn.Pipeline.ContractHandle(contract)
    End Sub

    Public ReadOnly Property Caption As String Implements SDK.IRibbonButton.Caption
        Get
            Return _contract.Caption
        End Get
    End Property

    ''' <summary>
    ''' Lets RibbonButtonExtensionAdapter unwrap this adapter instead of wrapping it a second time.
    ''' </summary>
    Public Function GetSourceContract() As Contracts.IRibbonButtonContract
        Return _contract
    End Function
End Class

<AddInAdapter()> _
Public Class RibbonButtonExtensionAdapter
    ''' <summary>
    ''' Turns a contract into a view. A contract from another AppDomain is always wrapped. In the
    ''' same domain, a contract that is exactly a RibbonButtonViewToContract is unwrapped to its
    ''' original view.
    ''' </summary>
    Friend Shared Function ContractToViewAdapter(ByVal contract As DalraBex.Extensions.Contracts.IRibbonButtonContract) As SDK.IRibbonButton
        If System.Runtime.Remoting.RemotingServices.IsObjectOutOfAppDomain(contract) Then
            Return New RibbonButtonContractToView(contract)
        Else
            If contract.GetType().Equals(GetType(RibbonButtonViewToContract)) Then
                Return CType(contract, RibbonButtonViewToContract).GetSourceView
            Else
                Return New RibbonButtonContractToView(contract)
            End If
        End If
    End Function

    ''' <summary>
    ''' Mirror of ContractToViewAdapter for the other direction. A same-domain
    ''' RibbonButtonContractToView is unwrapped to its source contract.
    ''' </summary>
    Friend Shared Function ViewToContractAdapter(ByVal view As SDK.IRibbonButton) As Contracts.IRibbonButtonContract
        If System.Runtime.Remoting.RemotingServices.IsObjectOutOfAppDomain(view) Then
            Return New RibbonButtonViewToContract(view)
        Else
            If view.GetType().Equals(GetType(RibbonButtonContractToView)) Then
                Return CType(view, RibbonButtonContractToView).GetSourceContract
            Else
                Return New RibbonButtonViewToContract(view)
            End If
        End If

    End Function
End Class

''' <summary>
''' Exposes an extension's ribbon button as a contract. ContractBase supplies the lifetime
''' handling that objects crossing the boundary need.
''' </summary>
<AddInAdapter()> _
Public Class RibbonButtonViewToContract
    Inherits System.AddIn.Pipeline.ContractBase
    Implements DalraBex.Extensions.Contracts.IRibbonButtonContract

    Private _view As DalraBex.Extensions.SDK.IRibbonButton

    Public Sub New(ByVal view As SDK.IRibbonButton)
        _view = view
    End Sub

    Public ReadOnly Property Caption As String Implements Contracts.IRibbonButtonContract.Caption
        Get
            Return _view.Caption
        End Get
    End Property

    ''' <summary>
    ''' Read by ContractToViewAdapter to recover the original view.
    ''' </summary>
    Public Function GetSourceView() As SDK.IRibbonButton
        Return _view
    End Function
End Class
