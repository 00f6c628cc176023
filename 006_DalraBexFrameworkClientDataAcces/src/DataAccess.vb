' An abstract base that a concrete data layer subclasses to supply ColumnMaxLengths, and that
' hands out one helper object per kind of record. Most helpers are created on first read of their
' property and then reused for the life of the DataAccess instance, but Modifiers and Users build
' a fresh object on every read. The IMissingDataHost contract is met by GetMissingOrders and its
' forwarding siblings, and GetConnection gives instance callers such as GetTemplateDataSet their
' connection.
Imports DalraBex.Framework.ClientDataAccess.DataReaderExtensions
Imports DalraBex.Framework.ClientDataAccess.DataFormatExtensions
Imports DalraBex.Framework.ClientDataAccess.Connection
Imports System.Data.SQLite

''' <summary>
''' MustInherit goes with ColumnMaxLengths having no body here, so only a subclass that supplies it
''' can be created.
''' </summary>
Public MustInherit Class DataAccess
    Implements IMissingDataHost

#Region " Properties & Ctor "

    ''' <summary>
    ''' These are instance fields, so each DataAccess instance holds its own set. Each stays
    ''' Nothing until its property is first read.
    ''' </summary>
    Private _customers As Customers
    Private _invoices As Invoices
    Private _locations As Locations
    Private _modifiers As Modifiers
    Private _orders As Orders
    Private _packageTypes As PackageTypes
    Private _payments As Payments
    Private _priceSets As PriceSets
    Private _routes As Routes
    Private _statuses As Statuses
    Private _userDefinedFields As UserDefinedFields
    Private _users As Users
    Private _vehicles As Vehicles
    Private _vehicleMaintenanceItems As VehicleMaintenanceItems
    Private _vehicleTypes As VehicleTypes
    Private _workflow As Workflow
    Private _zones As Zones

    ''' <summary>
    ''' Keyed by column name without the leading @; ValidateMaxLengths looks parameter names up
    ''' here, and a column absent from this map is never length-checked.
    ''' </summary>
    Public MustOverride ReadOnly Property ColumnMaxLengths As Dictionary(Of String, Integer)

    ''' <summary>
    ''' Created on first read and kept in _customers, so later reads return the same object along
    ''' with any state it holds.
    ''' </summary>
    Protected Friend ReadOnly Property Customers As Customers
        Get
            If _customers Is Nothing Then
                _customers = New Customers()
            End If

            Return _customers
        End Get
    End Property

    Protected Friend ReadOnly Property Invoices As Invoices
        Get
            If _invoices Is Nothing Then
                _invoices = New Invoices()
            End If

            Return _invoices
        End Get
    End Property

    Protected Friend ReadOnly Property Locations As Locations
        Get
            If _locations Is Nothing Then
                _locations = New Locations()
            End If

            Return _locations
        End Get
    End Property

    Protected Friend ReadOnly Property Modifiers As Modifiers
        Get
            ' Unlike its neighbours this builds a new Modifiers on every read, so nothing set on
            ' one result carries over to the next read.
            Return New Modifiers()
        End Get
    End Property

    Protected Friend ReadOnly Property Orders As Orders
        Get
            If _orders Is Nothing Then
                _orders = New Orders()
            End If

            Return _orders
        End Get
    End Property

    Protected Friend ReadOnly Property PackageTypes As PackageTypes
        Get
            If _packageTypes Is Nothing Then
                _packageTypes = New PackageTypes()
            End If

            Return _packageTypes
        End Get
    End Property

    Protected Friend ReadOnly Property Payments As Payments
        Get
            If _payments Is Nothing Then
                _payments = New Payments()
            End If

            Return _payments
        End Get
    End Property

    Protected Friend ReadOnly Property PriceSets As PriceSets
        Get
            If _priceSets Is Nothing Then
                _priceSets = New PriceSets()
            End If

            Return _priceSets
        End Get
    End Property

    Protected Friend ReadOnly Property Routes As Routes
        Get
            If _routes Is Nothing Then
                _routes = New Routes()
            End If

            Return _routes
        End Get
    End Property

    Protected Friend ReadOnly Property Statuses As Statuses
        Get
            If _statuses Is Nothing Then
                _statuses = New Statuses()
            End If

            Return _statuses
        End Get
    End Property

    Protected Friend ReadOnly Property UserDefinedFields As UserDefinedFields
        Get
            If _userDefinedFields Is Nothing Then
                _userDefinedFields = New UserDefinedFields()
            End If

            Return _userDefinedFields
        End Get
    End Property

    Protected Friend ReadOnly Property Users As Users
        Get
            ' Like Modifiers, each read returns a separate Users object rather than a cached one.
            Return New Users()
        End Get
    End Property

    Protected Friend ReadOnly Property Vehicles As Vehicles
        Get
            If _vehicles Is Nothing Then
                _vehicles = New Vehicles()
            End If

            Return _vehicles
        End Get
    End Property

    Protected Friend ReadOnly Property VehicleTypes As VehicleTypes
        Get
            If _vehicleTypes Is Nothing Then
                _vehicleTypes = New VehicleTypes()
            End If

            Return _vehicleTypes
        End Get
    End Property

    Protected Friend ReadOnly Property VehicleMaintenanceItems As VehicleMaintenanceItems
        Get
            If _vehicleMaintenanceItems Is Nothing Then
                _vehicleMaintenanceItems = New VehicleMaintenanceItems()
            End If

            Return _vehicleMaintenanceItems
        End Get
    End Property

    ''' <summary>
    ''' Cached in the same way, so every caller going through this DataAccess instance shares one
    ''' Workflow.
    ''' </summary>
    Protected Friend ReadOnly Property Workflow As Workflow
        Get
            If _workflow Is Nothing Then
                _workflow = New Workflow()
            End If

            Return _workflow
        End Get
    End Property

    Protected Friend ReadOnly Property Zones As Zones
        Get
            If _zones Is Nothing Then
                _zones = New Zones()
            End If

            Return _zones
        End Get
    End Property

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Wraps Connection.GetConnection for instance callers; GetTemplateDataSet(tableName) takes the
    ''' result inside Using, so the caller owns and disposes the returned connection.
    ''' </summary>
    Public Function GetConnection() As SQLiteConnection
        Return Connection.GetConnection()
    End Function

#End Region

End Class
