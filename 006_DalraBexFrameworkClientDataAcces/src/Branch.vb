Imports System.Drawing

''' <summary>
''' A branch of the company that customers, locations, orders, users and vehicles can be assigned
''' to. Two branches are built in and never stored: Global (every branch) and Unclassified (records
''' with no live link to a branch). Branches compare equal by ID.
''' </summary>
<Serializable()>
Public Class Branch

#Region " Classes and Enums "

    ''' <summary>
    ''' The kinds of record that have a branch linking table. The mixed-case names are aliases of
    ''' the upper-case ones.
    ''' </summary>
    Public Enum RecordType
        None = 0
        CUSTOMERS = 1
        DESTINATIONS = 2
        TRACKING = 3
        USERS = 4
        VEHICLES = 5
        Customer = CUSTOMERS
        Location = DESTINATIONS
        User = USERS
        Vehicle = VEHICLES
    End Enum

#End Region

#Region " Properties "

    ''' <summary>
    ''' Unclassified has the empty ID, so an empty branch ID stands for it.
    ''' </summary>
    Public Shared ReadOnly Property Unclassified As New Branch With {.ID = Guid.Empty, .Name = "Unclassified", .Color = Color.Empty}

    Public Shared ReadOnly Property [Global] As New Branch With {.ID = New Guid("ffffffff-ffff-ffff-ffff-ffffffffffff"), .Name = "Global", .Color = Color.Empty}

    Public Property ID As Guid
    Public Property Name As String
    ''' <summary>
    ''' Stored as HTML colour text (ColorTranslator.ToHtml/FromHtml).
    ''' </summary>
    Public Property Color As Color
    Public Property LastModified As DateTime
    Public Property LastModifiedBy As Guid
    Public Property SyncVersion As Long
    Public Property Archived As Boolean

    Public ReadOnly Property IsGlobal As Boolean
        Get
            Return Me.ID = [Global].ID
        End Get
    End Property

    Public ReadOnly Property IsUnclassified As Boolean
        Get
            Return Me.ID = Unclassified.ID
        End Get
    End Property

#End Region

#Region " Methods "

    Public Overrides Function Equals(obj As Object) As Boolean
        Dim other As Branch = TryCast(obj, Branch)
        Return other IsNot Nothing AndAlso other.ID = Me.ID
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return Me.ID.GetHashCode()
    End Function

    Public Overrides Function ToString() As String
        Return Me.Name
    End Function

#End Region

End Class
