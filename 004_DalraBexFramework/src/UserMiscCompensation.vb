''' <summary>
''' Records one extra compensation entry for a user on an order. It holds the user's role there as
''' dispatcher or driver, a description, and a Value tagged by Type as money or time. It also
''' carries an archive flag, a creation date and change-tracking fields.
''' </summary>
<Serializable> Public Class UserMiscCompensation

    Public Enum UserRoles
        None = 0
        Dispatcher = 1
        Driver = 2
    End Enum

    Public Enum TypesOfCompensation
        None = 0
        Money = 1
        Time = 2
    End Enum

#Region "  Construction and private stuff  "
    Public Sub New()

    End Sub
#End Region

#Region "  Public interface  "

    Public Property ID As Guid
    Public Property OrderID As Guid
    Public Property UserID As Guid
    Public Property UserRole As UserRoles
    Public Property Description As String
    Public Property Value As Double
    Public Property Type As TypesOfCompensation
    Public Property LastModified As Date
    Public Property LastModifiedBy As Guid
    Public Property CreationDate As DateTime
    Public Property Archived As Boolean
    Public Property SyncVersion As Long

#End Region

End Class
