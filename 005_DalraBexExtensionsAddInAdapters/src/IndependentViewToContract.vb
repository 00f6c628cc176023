' Exposes an add-in's IndependentView to the host through IIndependentContract, using a single
' ribbon group and a Guid extension ID. Initialize passes the setup values to the view and then
' runs the view's own Initialize. Every other member reads or writes the view. The number
' generator, server functions and ribbon buttons are converted between view and contract forms
' through the shared adapters.
Imports System.AddIn.Pipeline

<AddInAdapter()> _
Public Class IndependentViewToContract
    Inherits ContractBase
    Implements DalraBex.Extensions.Contracts.IIndependentContract

    ''' <summary>
    ''' The wrapped add-in view, fixed at construction.
    ''' </summary>
    Private _view As DalraBex.Extensions.SDK.IndependentView

    Private _extensionName, _connectionString As String
    Private _extensionID As Guid

    Public Sub New(ByVal view As DalraBex.Extensions.SDK.IndependentView)
        _view = view
    End Sub

    ''' <summary>
    ''' The values reach the view through InitializeInternal before its Initialize runs, so the
    ''' add-in's own setup already sees them.
    ''' </summary>
    Public Sub Initialize(ByVal extensionName As String, ByVal extensionID As System.Guid, ByVal connectionString As String) Implements DalraBex.Extensions.Contracts.IIndependentContract.Initialize
        _connectionString = connectionString
        _extensionName = extensionName
        _extensionID = extensionID

        _view.InitializeInternal(extensionName, extensionID, connectionString)
        _view.Initialize()
    End Sub

    ''' <summary>
    ''' Identical sequence, with webServiceURL forwarded only to the view.
    ''' </summary>
    Public Sub Initialize(ByVal extensionName As String, ByVal extensionID As System.Guid, ByVal connectionString As String, ByVal webServiceURL As String) Implements DalraBex.Extensions.Contracts.IIndependentContract.Initialize
        _connectionString = connectionString
        _extensionName = extensionName
        _extensionID = extensionID

        _view.InitializeInternal(extensionName, extensionID, connectionString, webServiceURL)
        _view.Initialize()
    End Sub

    Public Property NumberGenerator() As Contracts.INumberGeneratorContract Implements Contracts.IIndependentContract.NumberGenerator
        Get
            ' Nothing on the view stays Nothing for the host; otherwise the generator is converted
            ' to its contract.
            If _view.NumberGenerator IsNot Nothing Then
                Return Extensions.AddInAdapters.NumberGeneratorExtensionAdapter.ViewToContractAdapter(_view.NumberGenerator)
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As Contracts.INumberGeneratorContract)
            _view.NumberGenerator = Extensions.AddInAdapters.NumberGeneratorExtensionAdapter.ContractToViewAdapter(value)
        End Set
    End Property

    ''' <summary>
    ''' The view's Buttons list is converted to an IListContract on every read.
    ''' </summary>
    Public ReadOnly Property Buttons() As System.AddIn.Contract.IListContract(Of DalraBex.Extensions.Contracts.IRibbonButtonContract) Implements DalraBex.Extensions.Contracts.IIndependentContract.Buttons
        Get
            Return DalraBex.Extensions.AddInAdapters.CollectionExtensionAdapterUtilities.RibbonButtonIListToIListContract(_view.Buttons)
        End Get
    End Property

    Public ReadOnly Property RibbonPageGroupDescription() As String Implements Contracts.IIndependentContract.RibbonPageGroupDescription
        Get
            Return _view.RibbonPageGroupDescription
        End Get
    End Property

    Public ReadOnly Property RibbonPageGroupCaption() As String Implements Contracts.IIndependentContract.RibbonPageGroupCaption
        Get
            Return _view.RibbonPageGroupCaption
        End Get
    End Property

    Public Property ServerFunctions() As Contracts.IServerFunctionsContract Implements Contracts.IIndependentContract.ServerFunctions
        Get
            ' Uses the same Nothing-or-adapt rule. When the view's ServerFunctions is a local
            ' ServerFunctionsContractToView, ViewToContractAdapter hands back its source contract
            ' instead of building a new wrapper.
            If _view.ServerFunctions IsNot Nothing Then
                Return Extensions.AddInAdapters.ServerFunctionsExtensionAdapter.ViewToContractAdapter(_view.ServerFunctions)
            Else
                Return Nothing
            End If
        End Get
        Set(value As Contracts.IServerFunctionsContract)
            _view.ServerFunctions = Extensions.AddInAdapters.ServerFunctionsExtensionAdapter.ContractToViewAdapter(value)
        End Set
    End Property
End Class
