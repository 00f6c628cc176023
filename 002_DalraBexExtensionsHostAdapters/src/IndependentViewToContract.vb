' Presents an add-in's IIndependentContract to the host as an IIndependentView, forwarding every
' member to the one wrapped contract. It follows the billing and tracking pattern, but with a
' single ribbon group, no selection lists and a Guid extension ID. Ribbon buttons, the number
' generator and the client and server function objects are converted between contract and view
' form by their host adapters. Captions pass straight through.
Imports System.AddIn
Imports System.AddIn.Pipeline
Imports DalraBex.Extensions.HostViews
Imports DalraBex.Extensions.Contracts

<HostAdapter()>
Public Class IndependentViewToContract : Implements IIndependentView

    ''' <summary>
    ''' The ContractHandle acquires a lifetime token on the contract. Storing it in _handle keeps
    ''' that token held for as long as this view lives.
    ''' </summary>
    Public Sub New(contract As IIndependentContract)
        _contract = contract
        _handle = New ContractHandle(contract)
    End Sub

    Private _contract As IIndependentContract

    Private _handle As ContractHandle

    Public ReadOnly Property Buttons As System.Collections.Generic.IList(Of IRibbonButton) Implements IIndependentView.Buttons
        Get
            ' List conversion is handed to CollectionHostAdapterUtilities, with no null guard
            ' here, unlike the single-object properties below.
            Return CollectionHostAdapterUtilities.RibbonButtonIListContractToIList(_contract.Buttons)
        End Get
    End Property

    Public Property NumberGenerator As INumberGenerator Implements IIndependentView.NumberGenerator
        Get
            ' Nothing in the contract maps to Nothing; otherwise the contract generator is adapted
            ' into a host view. The setter adapts in the other direction before storing.
            If _contract.NumberGenerator IsNot Nothing Then
                Return NumberGeneratorHostAdapter.ContractToViewAdapter(_contract.NumberGenerator)
            End If
            Return Nothing
        End Get
        Set(value As INumberGenerator)
            _contract.NumberGenerator = NumberGeneratorHostAdapter.ViewToContractAdapter(value)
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

#Region " Mandatory "

    ''' <summary>
    ''' The Guid extension ID is passed through as is. The only difference from the next overload is
    ''' the missing web service address.
    ''' </summary>
    Public Sub Initialize(extensionName As String, extensionID As System.Guid, connectionString As String) Implements IIndependentView.Initialize
        _contract.Initialize(extensionName, extensionID, connectionString)
    End Sub

    Public Sub Initialize(extensionName As String, extensionID As System.Guid, connectionString As String, webServiceURL As String) Implements IIndependentView.Initialize
        _contract.Initialize(extensionName, extensionID, connectionString, webServiceURL)
    End Sub

#End Region

    Public Property ClientFunctions As IClientFunctions Implements IIndependentView.ClientFunctions
        Get
            If _contract.ClientFunctions IsNot Nothing Then
                Return ClientFunctionsHostAdapter.ContractToViewAdapter(_contract.ClientFunctions)
            End If
            Return Nothing
        End Get
        Set(value As IClientFunctions)
            _contract.ClientFunctions = ClientFunctionsHostAdapter.ViewToContractAdapter(value)
        End Set
    End Property

    Public Property ServerFunctions As IServerFunctions Implements IIndependentView.ServerFunctions
        Get
            If _contract.ServerFunctions IsNot Nothing Then
                ' Goes through the same adapter that unwraps an in-domain
                ' ServerFunctionsViewToContract, so a host object that was set earlier comes back
                ' as itself.
                Return ServerFunctionsHostAdapter.ContractToViewAdapter(_contract.ServerFunctions)
            End If
            Return Nothing
        End Get
        Set(value As IServerFunctions)
            _contract.ServerFunctions = ServerFunctionsHostAdapter.ViewToContractAdapter(value)
        End Set
    End Property

End Class
