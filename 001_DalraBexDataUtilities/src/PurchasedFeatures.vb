Namespace DalraBex.DataUtilities

''' <summary>
''' The features a company has bought, one bit each, so a company's purchases combine into one
''' value (see Features.AvailableFeatures). Everything has every bit set.
''' </summary>
<Flags()>
Public Enum PurchasedFeatures As Integer
	None = 0
	DataAccess = 1
	Mobile = 2
	CustomerWebPortal_Legacy = 4
	VehicleMaintenance = 8
	DirectoryScheduling = 16
	EmployeeActivity = 32
	EmployeePay = 64
	Billing = 128
	UnlimitedUsers = 256
	DynamicDataDownload = 512
	Extensions = 1024
	DriverPositionHistory = 2048
	WhiteLabeling = 4096
	SoapAndRestAPI = 8192
	CustomerWebPortal1 = 16384
	CustomerWebPortal2 = 32768
	CustomerWebPortal3 = 65536
	PartnerAccountDataExchange = 131072
	Branching = 262144
	AutomaticRouteOptimization = 524288
	RouteOptimizationFromMobileApp = 1048576
	PerformanceDashboard = 2097152
	PublishedReportCustomizations = 4194304
	SynchronizedQuickViews = 8388608
	Everything = -1
End Enum

End Namespace
