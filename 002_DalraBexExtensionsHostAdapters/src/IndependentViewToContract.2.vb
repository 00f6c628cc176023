' Presents an add-in's IIndependentContract to the host as an IIndependentView by forwarding every
' member to the contract set in the constructor. Strings pass through unchanged. The ribbon button
' list, number generator and server functions are converted between contract and host-view types
' on each access. A ContractHandle created alongside the stored contract holds the contract's
' lifetime for as long as this adapter exists.
Imports System.AddIn.Pipeline
Imports DalraBex.Extensions.Contracts
Imports DalraBex.Extensions.HostViews

<HostAdapter()> _
Public Class IndependentViewToContract
    Implements IIndependentView
    ReadOnly _contract As IIndependentContract
    ''' <summary>
    ''' Held only so the handle's lifetime token on the contract lasts as long as this adapter; it
    ''' is not read anywhere else.
    ''' </summary>
    ReadOnly _handle As ContractHandle

    Public ReadOnly Property Buttons As IList(Of IRibbonButton) Implements IIndependentView.Buttons
        Get
            Return CollectionHostAdapterUtilities.RibbonButtonIListContractToIList(_contract.Buttons)
        End Get
    End Property

    Public Property NumberGenerator As INumberGenerator Implements IIndependentView.NumberGenerator
        Get
            Return If(_contract.NumberGenerator Is Nothing, Nothing, NumberGeneratorHostAdapter.ContractToViewAdapter(_contract.NumberGenerator))
        End Get
        Set
            _contract.NumberGenerator = NumberGeneratorHostAdapter.ViewToContractAdapter(Value)
        End Set
    End Property

    Public ReadOnly Property RibbonPageGroupCaption As String Implements IIndependentView.RibbonPageGroupCaption
        Get
            Return _contract.RibbonPageGroupCaption
        End Get
    End Property

    Public ReadOnly Property RibbonPageGroupDescription As String Implements IIndependentView.RibbonPageGroupDescription
        Get
            Return _contract.RibbonPageGroupDescription
        End Get
    End Property

    Public Property ServerFunctions As IServerFunctions Implements IIndependentView.ServerFunctions
        Get
            ' Nothing maps to Nothing. A contract that wraps a host view in this domain is
            ' unwrapped back to that view by ServerFunctionsHostAdapter.
            Return If(_contract.ServerFunctions Is Nothing, Nothing, ServerFunctionsHostAdapter.ContractToViewAdapter(_contract.ServerFunctions))
        End Get
        Set(ByVal value As IServerFunctions)
            _contract.ServerFunctions = ServerFunctionsHostAdapter.ViewToContractAdapter(value)
        End Set
    End Property

    Public Sub New(contract As IIndependentContract)
        _contract = contract
        _handle = New ContractHandle(contract)
    End Sub

    Public Sub Initialize(extensionName As String, extensionID As Guid, connectionString As String) Implements IIndependentView.Initialize
        _contract.Initialize(extensionName, extensionID, connectionString)
    End Sub

    Public Sub Initialize(extensionName As String, extensionID As Guid, connectionString As String, webServiceURL As String) Implements IIndependentView.Initialize
        ' This overload passes the web service URL on to the contract's four-argument Initialize.
        _contract.Initialize(extensionName, extensionID, connectionString, webServiceURL)
    End Sub
End Class
