Imports DalraBex.Framework.ClientDataAccess.DataReaderExtensions
Imports DalraBex.Framework.ClientDataAccess.DataFormatExtensions
Imports DalraBex.Framework.ClientDataAccess.Connection
Imports System.Data.SQLite

''' <summary>
''' Base for data access. Subclasses supply ColumnMaxLengths. Each instance creates its
''' table-access objects on first use and keeps them, except Modifiers and Users.
''' </summary>
Public MustInherit Class DataAccess
    Implements IMissingDataHost

#Region " Properties & Ctor "

    ''' <summary>
    ''' These are instance fields despite the s_ prefix, so each DataAccess instance holds its
    ''' own set. Each stays Nothing until its property is first read.
    ''' </summary>
    Private s_customers As Customers
    Private s_invoices As Invoices
    Private s_locations As Locations
    Private s_modifiers As Modifiers
    Private s_orders As Orders
    Private s_packageTypes As PackageTypes
    Private s_payments As Payments
    Private s_priceSets As PriceSets
    Private s_routes As Routes
    Private s_statuses As Statuses
    Private s_userDefinedFields As UserDefinedFields
    Private s_users As Users
    Private s_vehicles As Vehicles
    Private s_vehicleMaintenanceItems As VehicleMaintenanceItems
    Private s_vehicleTypes As VehicleTypes
    Private s_workflow As Workflow
    Private s_zones As Zones

    ''' <summary>
    ''' Keys are column names without "@". ValidateMaxLengths strips "@" from parameter names
    ''' before looking them up here.
    ''' </summary>
    Public MustOverride ReadOnly Property ColumnMaxLengths As Dictionary(Of String, Integer)

    Protected Friend ReadOnly Property Customers As Customers
        Get
            ' Created on the first read, then the same object is returned to every later
            ' caller on this instance.
            If s_customers Is Nothing Then
                s_customers = New Customers()
            End If

            Return s_customers
        End Get
    End Property

    Protected Friend ReadOnly Property Invoices As Invoices
        Get
            If s_invoices Is Nothing Then
                s_invoices = New Invoices()
            End If

            Return s_invoices
        End Get
    End Property

    Protected Friend ReadOnly Property Locations As Locations
        Get
            If s_locations Is Nothing Then
                s_locations = New Locations()
            End If

            Return s_locations
        End Get
    End Property

    Protected Friend ReadOnly Property Modifiers As Modifiers
        Get
            ' A new Modifiers object is built on every read, so callers never share one.
            Return New Modifiers()
        End Get
    End Property

    Protected Friend ReadOnly Property Orders As Orders
        Get
            If s_orders Is Nothing Then
                s_orders = New Orders()
            End If

            Return s_orders
        End Get
    End Property

    Protected Friend ReadOnly Property PackageTypes As PackageTypes
        Get
            If s_packageTypes Is Nothing Then
                s_packageTypes = New PackageTypes()
            End If

            Return s_packageTypes
        End Get
    End Property

    Protected Friend ReadOnly Property Payments As Payments
        Get
            If s_payments Is Nothing Then
                s_payments = New Payments()
            End If

            Return s_payments
        End Get
    End Property

    Protected Friend ReadOnly Property PriceSets As PriceSets
        Get
            If s_priceSets Is Nothing Then
                s_priceSets = New PriceSets()
            End If

            Return s_priceSets
        End Get
    End Property

    Protected Friend ReadOnly Property Routes As Routes
        Get
            If s_routes Is Nothing Then
                s_routes = New Routes()
            End If

            Return s_routes
        End Get
    End Property

    Protected Friend ReadOnly Property Statuses As Statuses
        Get
            If s_statuses Is Nothing Then
                s_statuses = New Statuses()
            End If

            Return s_statuses
        End Get
    End Property

    Protected Friend ReadOnly Property UserDefinedFields As UserDefinedFields
        Get
            If s_userDefinedFields Is Nothing Then
                s_userDefinedFields = New UserDefinedFields()
            End If

            Return s_userDefinedFields
        End Get
    End Property

    Protected Friend ReadOnly Property Users As Users
        Get
            ' A new Users object is built on every read, so callers never share one.
            Return New Users()
        End Get
    End Property

    Protected Friend ReadOnly Property Vehicles As Vehicles
        Get
            If s_vehicles Is Nothing Then
                s_vehicles = New Vehicles()
            End If

            Return s_vehicles
        End Get
    End Property

    Protected Friend ReadOnly Property VehicleTypes As VehicleTypes
        Get
            If s_vehicleTypes Is Nothing Then
                s_vehicleTypes = New VehicleTypes()
            End If

            Return s_vehicleTypes
        End Get
    End Property

    Protected Friend ReadOnly Property VehicleMaintenanceItems As VehicleMaintenanceItems
        Get
            If s_vehicleMaintenanceItems Is Nothing Then
                s_vehicleMaintenanceItems = New VehicleMaintenanceItems()
            End If

            Return s_vehicleMaintenanceItems
        End Get
    End Property

    Protected Friend ReadOnly Property Workflow As Workflow
        Get
            If s_workflow Is Nothing Then
                s_workflow = New Workflow()
            End If

            Return s_workflow
        End Get
    End Property

    Protected Friend ReadOnly Property Zones As Zones
        Get
            If s_zones Is Nothing Then
                s_zones = New Zones()
            End If

            Return s_zones
        End Get
    End Property

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' The caller owns the returned connection and disposes it, as the one-argument
    ''' GetTemplateDataSet does with Using.
    ''' </summary>
    Public Function GetConnection() As SQLiteConnection
        Return Connection.GetConnection()
    End Function

#End Region

End Class
