Imports DalraBex.Security.Authorization
Imports DalraBex.DataUtilities
Imports DalraBex.Framework.CompilerExtensions
Imports Extensions = DalraBex.DataUtilities.DalraBexExtensionDirectory.Extensions

Namespace DalraBex.DataUtilities
''' <summary>
''' Holds the purchased feature flags in one shared property and answers whether a given feature is
''' licensed.
''' </summary>
Public Module Features
	''' <summary>
	''' Starts as None, so Available returns False for every feature until this is assigned.
	''' </summary>
	Public Property AvailableFeatures As PurchasedFeatures = PurchasedFeatures.None

	Public Function Available(ByVal feature As PurchasedFeatures) As Boolean
		' None is never reported as available, even when everything is purchased.
		If feature = PurchasedFeatures.None Then
			Return False
		ElseIf AvailableFeatures = PurchasedFeatures.Everything Then
			Return True
		ElseIf (AvailableFeatures And feature) = feature Then
			Return True
		Else
			Return False
		End If
	End Function

	''' <summary>
	''' Maps a single feature value to the text shown to users; only the exact values listed here
	''' have a name.
	''' </summary>
	Public Function FeatureDisplayName(item As PurchasedFeatures) As String
		Select Case item
			Case PurchasedFeatures.None
				Return "Additional features are unavailable"
			Case PurchasedFeatures.Everything
				Return "Access to all available features"
			Case PurchasedFeatures.DataAccess
				Return "Reporting and external database tools"
			Case PurchasedFeatures.DirectoryScheduling
				Return "Route stop and driver scheduling"
			Case PurchasedFeatures.Mobile
				Return "DalraBex Mobile for Windows Mobile (Legacy)"
			Case PurchasedFeatures.VehicleMaintenance
				Return "Vehicle maintenance tracking"
			Case PurchasedFeatures.EmployeePay
				Return "Employee and contractor compensation"
			Case PurchasedFeatures.EmployeeActivity
				Return "Employee and contractor activity tracking"
			Case PurchasedFeatures.CustomerWebPortal_Legacy
				Return "Customer Web Portal & API (Legacy)"
			Case PurchasedFeatures.Billing
				Return "Customer billing, invoices, and payments"
			Case PurchasedFeatures.UnlimitedUsers
				Return "User account creation"
			Case PurchasedFeatures.DynamicDataDownload
				Return "Premium mapping and lookup services"
			Case PurchasedFeatures.Extensions
				Return "DalraBex Extensions"
			Case PurchasedFeatures.DriverPositionHistory
				Return "Driver position history"
			Case PurchasedFeatures.WhiteLabeling
				Return "White labeling"
			Case PurchasedFeatures.SoapAndRestAPI
				Return "DalraBex REST & SOAP API"
			Case PurchasedFeatures.CustomerWebPortal1
				Return "Basic Customer Web Portal"
			Case PurchasedFeatures.CustomerWebPortal2
				Return "Standard Customer Web Portal"
			Case PurchasedFeatures.CustomerWebPortal3
				Return "Advanced Customer Web Portal"
			Case PurchasedFeatures.PartnerAccountDataExchange
				Return "Partner Data Exchange"
			Case PurchasedFeatures.Branching
				Return "Branch management"
			Case PurchasedFeatures.AutomaticRouteOptimization
				Return "Automatic route optimization"
			Case PurchasedFeatures.RouteOptimizationFromMobileApp
				Return "DalraBex Mobile route optimization"
			Case PurchasedFeatures.PerformanceDashboard
				Return "Company performance dashboard"
			Case PurchasedFeatures.PublishedReportCustomizations
				Return "Publish report customizations"
			Case PurchasedFeatures.SynchronizedQuickViews
				Return "Global Quick Views"
			' Any other value, including a combination of several flags, gets an empty string
			' rather than an exception.
			Case Else
				Return ""
		End Select
	End Function
End Module
End Namespace
