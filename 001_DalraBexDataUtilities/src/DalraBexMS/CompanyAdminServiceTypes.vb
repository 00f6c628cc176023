Option Strict Off
Option Explicit On

Imports System
Imports System.Xml.Serialization

Namespace DalraBex.DataUtilities.DalraBexMS
    
    ''' <summary>
    ''' Kind of record sent to or received from a partner company. Sent by name; the numbers agree
    ''' with DalraBex.Framework.DataExchange.RecordType, which callers pass in its place.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/Delivery_System/CompanyAdminService")>  _
    Public Enum RecordType
        None
        Order
    End Enum
    
    ''' <summary>
    ''' Outcome of a partner data exchange. Sent by name; the numbers agree with
    ''' DalraBex.Framework.DataExchange.ExchangeResult, into which results are stored by number.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/Delivery_System/CompanyAdminService")>  _
    Public Enum ExchangeResult
        Success
        Failure
        Unauthorized
        NoPermission
        NotFound
        Conflict
        FeatureNotAvailable
        NotSupported
        NoRecipient
        [Error]
    End Enum
    
    ''' <summary>
    ''' Reply of SendData, SendStatusUpdate, ReceiveData and ReceiveStatusUpdate. For sent orders,
    ''' SharedIDs holds the shared ID of each order and Data, at the same index, the tracking
    ''' number the partner gave it.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/Delivery_System/CompanyAdminService")>  _
    Public Class DataExchangeResult
        
        Public Property Result() As ExchangeResult
        
        Public Property SharedIDs() As System.Guid()
        
        Public Property Data() As String()
    End Class
    
    ''' <summary>
    ''' A user's (driver's) position at a point in time, as UpdateUserPosition stores it.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/Delivery_System/CompanyAdminService"),  _
     System.SerializableAttribute()>  _
    Public Class Position
        
        Public Property UserID() As System.Guid
        
        Public Property Latitude() As Decimal
        
        Public Property Longitude() As Decimal
        
        Public Property Timestamp() As Date
    End Class
    
    ''' <summary>
    ''' A user's (driver's) availability, read by GetUserAvailability and written by
    ''' UpdateUserAvailability.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/Delivery_System/CompanyAdminService"),  _
     System.SerializableAttribute()>  _
    Public Class Availability
        
        Public Property ID() As System.Guid
        
        Public Property UserID() As System.Guid
        
        Public Property IsAvailable() As Boolean
        
        Public Property CurrentStatus() As String
        
        Public Property LastStatusChange() As Date
        
        Public Property NextAvailabilityChange() As Date
        
        Public Property Latitude() As Decimal
        
        Public Property Longitude() As Decimal
    End Class
    
    ''' <summary>
    ''' Workflow event that SubmitShipmentForProcessing queues an order for. Sent by name; the
    ''' names and numbers are those of the client's Workflow.Events.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/Delivery_System/CompanyAdminService")>  _
    Public Enum Events
        Submitted = 1
        AssignedToDriver = 2
        PickedUp = 3
        Delivered = 4
        PlacedInUnassignedQueue = 5
        UnassignedFromDriver = 6
        Canceled_Legacy = 7
        Stored = 8
        Canceled = 9
        CanceledBillable = 10
        CustomerCreatedFromCWP = 20
        SubmittedFromCWP = 21
        TransferredToDriver = 22
        SubmittedFromRouteScheduler = 23
        ManualNoEvent = 1000
    End Enum
    
    ''' <summary>
    ''' Sent to GenerateTrackingNumberWithContext. Nothing in this part fills it, so it declares no
    ''' members; it goes over the wire as an empty element.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/Delivery_System/CompanyAdminService")>  _
    Public Class TrackingNumberGenerationContext
    End Class
    
    ''' <summary>
    ''' Reply of UpdateSyncNullsWithDetails. Nothing in this part reads its members, so it declares
    ''' none; the elements of the reply are skipped when it is read.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/Delivery_System/CompanyAdminService")>  _
    Public Class UpdateSyncNullsResult
    End Class
    
    ''' <summary>
    ''' Reply of GetTableIDSubset. Nothing in this part reads its members, so it declares none; the
    ''' elements of the reply are skipped when it is read.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/Delivery_System/CompanyAdminService")>  _
    Public Class TableIDSubset
    End Class
    
End Namespace
