' Declares what a host must provide: orders, order cost totals and a customer's current balance,
' all looked up by Guid identifiers.
Imports System.Collections.Generic
Imports DalraBex.Framework

Public Interface IMissingDataHost
    ''' <summary>
    ''' ParamArray lets callers pass the ids one by one or as a single array.
    ''' </summary>
    Function GetMissingOrders(ByVal ParamArray orderIds() As Guid) As List(Of Order)
    Function GetOrderTotalCost(ByVal ParamArray orderIds() As Guid) As Decimal
    Function GetOrderTotalCostByGroup(ByVal ParamArray orderIdGroups As Guid()()) As Decimal()
    Function GetCustomerCurrentBalance(ByVal customerID As Guid) As Decimal
End Interface
