' Exposes an add-in's TrackingView to the host through ITrackingContract. Initialize stores the
' name, Guid ID, extension path and connection string, passes them to the view through
' InitializeInternal, and then runs the view's own Initialize. The remaining members read or write
' the view directly. The number generator, server functions, context-menu button and ribbon
' buttons are converted between view and contract forms by the shared adapters, and optional
' members return Nothing when the view has none.
Imports System.AddIn.Pipeline
Imports System.Drawing
Imports DalraBex.Extensions.Contracts

<System.AddIn.Pipeline.AddInAdapter()> _
Public Class TrackingViewToContract
    Inherits System.AddIn.Pipeline.ContractBase
    Implements DalraBex.Extensions.Contracts.ITrackingContract

    ''' <summary>
    ''' The add-in view that every member reads or writes; it is set once in the constructor.
    ''' </summary>
    Private _view As DalraBex.Extensions.SDK.TrackingView

    Private _extensionID As System.Guid
    Private _extensionName, _extensionPath, _connectionString As String
    Private _converter As System.Drawing.ImageConverter

    Public Sub New(ByVal view As DalraBex.Extensions.SDK.TrackingView)
        _view = view
        _converter = New System.Drawing.ImageConverter
    End Sub

    ''' <summary>
    ''' Unlike the billing and independent adapters, this overload also takes an extension path,
    ''' which is stored and forwarded with the other values. InitializeInternal runs first, so the
    ''' view's Initialize sees all four values.
    ''' </summary>
    Public Sub Initialize(ByVal extensionName As String, ByVal extensionID As [Guid], ByVal extensionPath As String, ByVal connectionString As String) Implements ITrackingContract.Initialize
        _connectionString = connectionString
        _extensionName = extensionName
        _extensionID = extensionID
        _extensionPath = extensionPath

        _view.InitializeInternal(extensionName, extensionID, extensionPath, connectionString)
        _view.Initialize()
    End Sub

    ''' <summary>
    ''' Same steps, plus webServiceURL, which goes only to the view.
    ''' </summary>
    Public Sub Initialize(ByVal extensionName As String, ByVal extensionID As System.Guid, ByVal extensionPath As String, ByVal connectionString As String, ByVal webServiceURL As String) Implements ITrackingContract.Initialize
        _connectionString = connectionString
        _extensionName = extensionName
        _extensionID = extensionID
        _extensionPath = extensionPath

        _view.InitializeInternal(extensionName, extensionID, extensionPath, connectionString, webServiceURL)
        _view.Initialize()
    End Sub

    Public Property NumberGenerator As Contracts.INumberGeneratorContract Implements Contracts.ITrackingContract.NumberGenerator
        Get
            ' When the view has no generator, the host gets Nothing rather than an adapter around
            ' Nothing.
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

    Public ReadOnly Property ContextMenuButton As Contracts.IContextMenuButtonContract Implements Contracts.ITrackingContract.ContextMenuButton
        Get
            ' The context-menu button is read-only from the host side and is adapted only when the
            ' view defines one.
            If _view.ContextMenuButton IsNot Nothing Then
                Return Extensions.AddInAdapters.ContextMenuButtonExtensionAdapter.ViewToContractAdapter(_view.ContextMenuButton)
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Reads the view's Buttons list and converts it to an IListContract on every access.
    ''' </summary>
    Public ReadOnly Property RibbonButtons() As System.AddIn.Contract.IListContract(Of DalraBex.Extensions.Contracts.IRibbonButtonContract) Implements DalraBex.Extensions.Contracts.ITrackingContract.RibbonButtons
        Get
            Return DalraBex.Extensions.AddInAdapters.CollectionExtensionAdapterUtilities.RibbonButtonIListToIListContract(_view.Buttons)
        End Get
    End Property

    Public ReadOnly Property RibbonPageGroupDescription() As String Implements Contracts.ITrackingContract.RibbonPageGroupDescription
        Get
            Return _view.RibbonPageGroupDescription
        End Get
    End Property

    Public ReadOnly Property RibbonPageGroupCaption() As String Implements Contracts.ITrackingContract.RibbonPageGroupCaption
        Get
            Return _view.RibbonPageGroupCaption
        End Get
    End Property

    ''' <summary>
    ''' ToIListContract exposes the view's order Guids to the host. The setter turns the host's
    ''' contract list back into an IList for SelectedOrderGuids.
    ''' </summary>
    Public Property SelectedOrders() As System.AddIn.Contract.IListContract(Of System.Guid) Implements Contracts.ITrackingContract.SelectedOrders
        Get
            Return CollectionAdapters.ToIListContract(Me._view.SelectedOrderGuids)
        End Get
        Set(ByVal value As System.AddIn.Contract.IListContract(Of System.Guid))
            Me._view.SelectedOrderGuids = CollectionAdapters.ToIList(value)
        End Set
    End Property

    Public Property ServerFunctions() As Contracts.IServerFunctionsContract Implements Contracts.ITrackingContract.ServerFunctions
        Get
            ' Follows the same Nothing-or-adapt rule as the other server-function properties.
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
