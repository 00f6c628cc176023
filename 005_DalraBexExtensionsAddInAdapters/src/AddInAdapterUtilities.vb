' Adapts add-in views to contracts on the add-in side of a System.AddIn pipeline, so that a host
' can reach an IndependentView or TrackingView across the isolation boundary. The host builds each
' adapter around a view, then calls one of its Initialize overloads. Initialize stores the
' identity and connection settings, hands them to the view's InitializeInternal, and only then
' calls the view's own Initialize. Once set up, the properties pass through to the view. Nested
' objects, button lists and order lists are turned into their contract forms through helper
' adapters each time they are read or written.
Imports System.AddIn
Imports System.AddIn.Contract
Imports System.AddIn.Pipeline
Imports DalraBex.Extensions.Contracts
Imports DalraBex.Extensions.SDK

#Region "IndependentView"

''' <summary>
''' The AddInAdapter attribute lets the pipeline find this class as the add-in-side adapter, and
''' ContractBase supplies the IContract lifetime handling that a contract crossing the boundary
''' needs.
''' </summary>
<AddInAdapter()>
Public Class IndependentViewToContract : Inherits ContractBase : Implements IIndependentContract

    Private _connectionString As String
    Private _extensionID As Guid
    Private _extensionName As String
    Private _view As IndependentView

    Public ReadOnly Property Buttons() As IListContract(Of IRibbonButtonContract) Implements IIndependentContract.Buttons
        Get
            ' The view's button list is exposed through CollectionExtensionAdapterUtilities, so
            ' the host sees ribbon buttons only as IRibbonButtonContract items.
            Return CollectionExtensionAdapterUtilities.RibbonButtonIListToIListContract(Me._view.Buttons)
        End Get
    End Property

    Public Property NumberGenerator() As INumberGeneratorContract Implements IIndependentContract.NumberGenerator
        Get
            ' A missing number generator on the view is reported as Nothing rather than being
            ' passed to the adapter, so the host can test for absence.
            If Not (Me._view.NumberGenerator Is Nothing) Then
                Return NumberGeneratorExtensionAdapter.ViewToContractAdapter(Me._view.NumberGenerator)
            End If
            Return Nothing
        End Get
        Set(value As INumberGeneratorContract)
            ' The setter has no Nothing check of its own; what a Nothing value becomes is left to
            ' ContractToViewAdapter.
            Me._view.NumberGenerator = NumberGeneratorExtensionAdapter.ContractToViewAdapter(value)
        End Set
    End Property

#Region "Ribbon props"

    Public ReadOnly Property RibbonPageGroupCaption() As String Implements IIndependentContract.RibbonPageGroupCaption
        Get
            Return Me._view.RibbonPageGroupCaption
        End Get
    End Property

    Public ReadOnly Property RibbonPageGroupDescription() As String Implements IIndependentContract.RibbonPageGroupDescription
        Get
            Return Me._view.RibbonPageGroupDescription
        End Get
    End Property

#End Region

    Public Property ClientFunctions() As IClientFunctionsContract Implements IIndependentContract.ClientFunctions
        Get
            ' Nothing here means the view offers no client functions, and the host gets Nothing
            ' back.
            If Not Me._view.ClientFunctions Is Nothing Then
                Return ClientFunctionsExtensionAdapter.ViewToContractAdapter(Me._view.ClientFunctions)
            End If
            Return Nothing
        End Get
        Set(value As IClientFunctionsContract)
            Me._view.ClientFunctions = ClientFunctionsExtensionAdapter.ContractToViewAdapter(value)
        End Set
    End Property

    Public Property ServerFunctions() As IServerFunctionsContract Implements IIndependentContract.ServerFunctions
        Get
            If Not Me._view.ServerFunctions Is Nothing Then
                Return ServerFunctionsExtensionAdapter.ViewToContractAdapter(Me._view.ServerFunctions)
            End If
            Return Nothing
        End Get
        Set(value As IServerFunctionsContract)
            Me._view.ServerFunctions = ServerFunctionsExtensionAdapter.ContractToViewAdapter(value)
        End Set
    End Property

    ''' <summary>
    ''' Only the view is stored at construction; the identity and connection fields stay unset until
    ''' the host calls Initialize.
    ''' </summary>
    Public Sub New(view As IndependentView)

        ' Top level Adapter. First instantiated.
        Me._view = view
    End Sub

    ''' <summary>
    ''' InitializeInternal must run before Initialize so that the name, ID and connection string are
    ''' already on the view when its own start-up code runs.
    ''' </summary>
    Public Sub Initialize(extensionName As String, extensionID As Guid, connectionString As String) Implements IIndependentContract.Initialize
        Me._connectionString = connectionString
        Me._extensionName = extensionName
        Me._extensionID = extensionID
        ' Initialize data members of view that are needed for this view of an add-in with Contract definitions.
        Me._view.InitializeInternal(extensionName, extensionID, connectionString)
        Me._view.Initialize()
    End Sub

    ''' <summary>
    ''' This overload matches the one above, but also forwards a web service URL to the view; the
    ''' URL is not kept in a field here.
    ''' </summary>
    Public Sub Initialize(extensionName As String, extensionID As Guid, connectionString As String, webServiceURL As String) Implements IIndependentContract.Initialize
        Me._connectionString = connectionString
        Me._extensionName = extensionName
        Me._extensionID = extensionID
        ' Initialize data members of view that are needed for this view of an add-in with Contract definitions.
        Me._view.InitializeInternal(extensionName, extensionID, connectionString, webServiceURL)
        Me._view.Initialize()
    End Sub

End Class

#End Region

#Region "TrackingView"

''' <summary>
''' This is the tracking counterpart of IndependentViewToContract. In addition, it carries an
''' extension path, a context menu button and the selected orders.
''' </summary>
<AddInAdapter()>
Public Class TrackingViewToContract : Inherits ContractBase : Implements ITrackingContract

    Private _connectionString As String
    Private _converter As System.Drawing.ImageConverter
    Private _extensionID As Guid
    Private _extensionName As String
    Private _extensionPath As String
    Private _view As TrackingView

#Region "ConText Menu"

    Public ReadOnly Property ContextMenuButton() As IContextMenuButtonContract Implements ITrackingContract.ContextMenuButton
        Get
            ' Without a context menu button on the view, the host gets Nothing, and no adapter is
            ' built.
            If Not (Me._view.ContextMenuButton Is Nothing) Then
                Return ContextMenuButtonExtensionAdapter.ViewToContractAdapter(Me._view.ContextMenuButton)
            End If
            Return Nothing
        End Get
    End Property

    Public Property NumberGenerator() As INumberGeneratorContract Implements ITrackingContract.NumberGenerator
        Get
            If Not (Me._view.NumberGenerator Is Nothing) Then
                Return NumberGeneratorExtensionAdapter.ViewToContractAdapter(Me._view.NumberGenerator)
            End If
            Return Nothing
        End Get
        Set(value As INumberGeneratorContract)
            Me._view.NumberGenerator = NumberGeneratorExtensionAdapter.ContractToViewAdapter(value)
        End Set
    End Property

#End Region

#Region "Ribbon Ext"

    Public ReadOnly Property RibbonButtons() As IListContract(Of IRibbonButtonContract) Implements ITrackingContract.RibbonButtons
        Get
            ' The contract calls this RibbonButtons, but it reads the view's Buttons property
            ' through the same list helper that the independent adapter uses.
            Return CollectionExtensionAdapterUtilities.RibbonButtonIListToIListContract(Me._view.Buttons)
        End Get
    End Property

    Public ReadOnly Property RibbonPageGroupCaption() As String Implements ITrackingContract.RibbonPageGroupCaption
        Get
            Return Me._view.RibbonPageGroupCaption
        End Get
    End Property

    Public ReadOnly Property RibbonPageGroupDescription() As String Implements ITrackingContract.RibbonPageGroupDescription
        Get
            Return Me._view.RibbonPageGroupDescription
        End Get
    End Property

#End Region

    Public Property SelectedOrders() As IListContract(Of Guid) Implements ITrackingContract.SelectedOrders
        Get
            ' Order selections cross the boundary as Guids through the pipeline's
            ' CollectionAdapters, which turns the view's IList into an IListContract for the host.
            Return CollectionAdapters.ToIListContract(Of Guid)(Me._view.SelectedOrderGuids)
        End Get
        Set(value As IListContract(Of Guid))
            ' The reverse conversion goes through CollectionAdapters.ToIList, so the view works
            ' with an IList of Guid and never with the contract type.
            Me._view.SelectedOrderGuids = CollectionAdapters.ToIList(Of Guid)(value)
        End Set
    End Property

    Public Property ClientFunctions() As IClientFunctionsContract Implements ITrackingContract.ClientFunctions
        Get
            If Not Me._view.ClientFunctions Is Nothing Then
                Return ClientFunctionsExtensionAdapter.ViewToContractAdapter(Me._view.ClientFunctions)
            End If
            Return Nothing
        End Get
        Set(value As IClientFunctionsContract)
            Me._view.ClientFunctions = ClientFunctionsExtensionAdapter.ContractToViewAdapter(value)
        End Set
    End Property

    Public Property ServerFunctions() As IServerFunctionsContract Implements ITrackingContract.ServerFunctions
        Get
            If Not Me._view.ServerFunctions Is Nothing Then
                Return ServerFunctionsExtensionAdapter.ViewToContractAdapter(Me._view.ServerFunctions)
            End If
            Return Nothing
        End Get
        Set(value As IServerFunctionsContract)
            Me._view.ServerFunctions = ServerFunctionsExtensionAdapter.ContractToViewAdapter(value)
        End Set
    End Property

    ''' <summary>
    ''' The ImageConverter is made once per adapter, at construction, before any Initialize call.
    ''' </summary>
    Public Sub New(view As TrackingView)
        ' Top level Adapter. First instantiated.
        Me._view = view
        Me._converter = New System.Drawing.ImageConverter
    End Sub

    ''' <summary>
    ''' The extension path is stored and forwarded along with the other settings. As with the
    ''' independent adapter, InitializeInternal fills the view's data before the view's Initialize
    ''' runs.
    ''' </summary>
    Public Sub Initialize(extensionName As String, extensionID As Guid, extensionPath As String, connectionString As String) Implements ITrackingContract.Initialize
        Me._connectionString = connectionString
        Me._extensionName = extensionName
        Me._extensionID = extensionID
        Me._extensionPath = extensionPath
        ' Initialize data members of view that are needed for this view of an add-in with Contract definitions.
        Me._view.InitializeInternal(extensionName, extensionID, extensionPath, connectionString)
        Me._view.Initialize()
    End Sub

    ''' <summary>
    ''' This overload also passes a web service URL through to the view's InitializeInternal,
    ''' keeping the same order of calls as the overload above.
    ''' </summary>
    Public Sub Initialize(extensionName As String, extensionID As Guid, extensionPath As String, connectionString As String, webServiceURL As String) Implements ITrackingContract.Initialize
        Me._connectionString = connectionString
        Me._extensionName = extensionName
        Me._extensionID = extensionID
        Me._extensionPath = extensionPath
        ' Initialize data members of view that are needed for this view of an add-in with Contract definitions.
        Me._view.InitializeInternal(extensionName, extensionID, extensionPath, connectionString, webServiceURL)
        Me._view.Initialize()
    End Sub

End Class

#End Region
