' Holds one price between a from-zone and a to-zone inside the price set named by PriceSetID, with
' an Archived flag. PriceSet keeps a list of these in PriceSetDetailList.
Imports System.Data.SqlServerCe, System.Data.SqlClient, System.Data.SQLite, System.Data

<Serializable> Public Class PriceSetDetail

#Region "  Construction and private stuff  "

    Public Sub New()
    End Sub

#End Region

#Region "  Public interface  "

    Public Property ID As Guid
    Public Property FromPriceSetLocation As Zone
    Public Property ToPriceSetLocation As Zone
    Public Property Price As Double
    Public Property PriceSetID As Guid
    Public Property Archived As Boolean

#End Region

End Class
