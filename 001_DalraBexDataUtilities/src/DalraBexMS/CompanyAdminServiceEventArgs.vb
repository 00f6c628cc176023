Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data

Namespace DalraBex.DataUtilities.DalraBexMS
    
    ''' <summary>
    ''' Handler of CompanyAdminService's Shared Unauthorized event.
    ''' </summary>
    Public Delegate Sub UnauthorizedEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
    
    ''' <summary>
    ''' Handler of CompanyAdminService's Shared TokenRegenerated event.
    ''' </summary>
    Public Delegate Sub TokenRegeneratedEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
    
    ''' <summary>
    ''' Base of the event arguments of every CompanyAdminService and OTCD Service operation that returns a value:
    ''' Result is the value from the reply, or throws the call's error (InvalidOperationException
    ''' when the call was cancelled) instead of returning it.
    ''' </summary>
    Public MustInherit Class ResultCompletedEventArgs(Of T)
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' The values of the reply as handed to the constructor, stored as given and not copied, so
        ''' the array stays shared with whoever built this object. Result reads only element 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Protected, so only derived classes such as GetOrderFileCompletedEventArgs create
        ''' instances. exception, cancelled and userState become the Error, Cancelled and UserState
        ''' properties of AsyncCompletedEventArgs, which Result consults before it touches results.
        ''' </summary>
        Protected Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Arguments go in the order AsyncCompletedEventArgs expects. userState comes back
            ' unchanged as UserState, which lets one handler tell which of several concurrent
            ' calls has finished.
            MyBase.New(exception, cancelled, userState)
            ' The array is stored even when exception is set or cancelled is True. In those cases
            ' it is never read, because Result throws first.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As T
            Get
                ' When Error is set this throws a TargetInvocationException with the call's error
                ' as InnerException, and it checks Error before Cancelled. The check runs on every
                ' read of Result, not once, so a failed call throws again each time.
                Me.RaiseExceptionIfNecessary
                ' On success results must hold at least one element. Element 0 is converted to T
                ' on each read, so a value type comes back as a fresh value and a reference type
                ' as the same shared object.
                Return CType(Me.results(0),T)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    Public Delegate Sub RemoveEventFromProcessingCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub RemoveAllEventsFromProcessingCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub SendEmailMessageWithPDFAttachmentCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub SendEmailMessageCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub SubmitShipmentForProcessingCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub GetArchivedRowInfoCompletedEventHandler(ByVal sender As Object, ByVal e As GetArchivedRowInfoCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetArchivedRowInfoCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Integer)
        
        ''' <summary>
        ''' Friend limits construction to this assembly, so handlers of
        ''' GetArchivedRowInfoCompletedEventHandler only receive and read it. Result converts
        ''' results(0) to Integer after the base class has checked for an error and for
        ''' cancellation.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub PurgeArchivedRowsCompletedEventHandler(ByVal sender As Object, ByVal e As PurgeArchivedRowsCompletedEventArgs)
    
    '''<remarks/>
    Public Class PurgeArchivedRowsCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Integer)
        
        ''' <summary>
        ''' Carries the reply of PurgeArchivedRows. The Integer Result is available only when Error
        ''' is Nothing and Cancelled is False; otherwise reading Result throws, so handlers test
        ''' those two properties first.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub NormalizeDuplicateRowsCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub UpdateTrackingDriverSortOrderCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub ComputeElegantPairForServerTablesCompletedEventHandler(ByVal sender As Object, ByVal e As ComputeElegantPairForServerTablesCompletedEventArgs)
    
    '''<remarks/>
    Public Class ComputeElegantPairForServerTablesCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of String())
        
        ''' <summary>
        ''' Result is the String() array held in results(0). Because it is a reference, every read
        ''' returns the same array, and changes a handler makes to its elements are seen by later
        ''' reads.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GetAccountActivityCompletedEventHandler(ByVal sender As Object, ByVal e As GetAccountActivityCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetAccountActivityCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of System.Data.DataSet)
        
        ''' <summary>
        ''' Result hands out the DataSet stored in results(0) itself, not a copy. A handler that
        ''' edits its tables changes what any later reader of Result sees.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub Get12MonthsAccountActivityCompletedEventHandler(ByVal sender As Object, ByVal e As Get12MonthsAccountActivityCompletedEventArgs)
    
    '''<remarks/>
    Public Class Get12MonthsAccountActivityCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of System.Data.DataSet)
        
        ''' <summary>
        ''' Same shape as GetAccountActivityCompletedEventArgs, with a DataSet Result. userState
        ''' passes through to the base class, so a handler can tell apart several calls started with
        ''' different states.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub AccountSubscriptionLevelCompletedEventHandler(ByVal sender As Object, ByVal e As AccountSubscriptionLevelCompletedEventArgs)
    
    '''<remarks/>
    Public Class AccountSubscriptionLevelCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Integer)
        
        ''' <summary>
        ''' The Integer Result sits boxed inside results(0) and is converted on each read. Each read
        ''' also repeats the base-class check, so a failed call throws every time Result is read.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GetInvoiceNumberCompletedEventHandler(ByVal sender As Object, ByVal e As GetInvoiceNumberCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetInvoiceNumberCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Long)
        
        ''' <summary>
        ''' Result is a Long, a 64-bit value. The conversion in ResultCompletedEventArgs.Result
        ''' turns the boxed reply value back into Long for GetInvoiceNumberCompletedEventHandler.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub SetInvoiceNumberCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub GetOrderFileListCompletedEventHandler(ByVal sender As Object, ByVal e As GetOrderFileListCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetOrderFileListCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of System.Data.DataSet)
        
        ''' <summary>
        ''' Arguments arrive as the reply array, the call's Exception, the cancellation flag and the
        ''' caller's state, in that order. ResultCompletedEventArgs forwards all but the first to
        ''' AsyncCompletedEventArgs in the same order.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GetUserFileListCompletedEventHandler(ByVal sender As Object, ByVal e As GetUserFileListCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetUserFileListCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of System.Data.DataSet)
        
        ''' <summary>
        ''' The DataSet Result of the user file list. When the call failed, Result does not return
        ''' Nothing but throws, so code that reads it without testing Error needs a Try block.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GetOrderFileCompletedEventHandler(ByVal sender As Object, ByVal e As GetOrderFileCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetOrderFileCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Byte())
        
        ''' <summary>
        ''' Result is the Byte() array from results(0). As an array reference it is shared, so a
        ''' handler that must keep the original bytes while changing them works on a copy.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GetUserFileCompletedEventHandler(ByVal sender As Object, ByVal e As GetUserFileCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetUserFileCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Byte())
        
        ''' <summary>
        ''' A Byte() Result like that of GetOrderFileCompletedEventArgs. Result performs no length
        ''' or Nothing check on the array it returns.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub SetOrderFileCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub SetUserFileCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub DeleteOrderFileCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub DeleteUserFileCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub GetOrderSignaturesCompletedEventHandler(ByVal sender As Object, ByVal e As GetOrderSignaturesCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetOrderSignaturesCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Byte()())
        
        ''' <summary>
        ''' Result is Byte()(), a jagged array with one Byte() per element, each of its own length.
        ''' Both the outer array and every inner array are the references held in results(0).
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub UpdateOrderSignatureCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateOrderSignatureCompletedEventArgs)
    
    '''<remarks/>
    Public Class UpdateOrderSignatureCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Boolean)
        
        ''' <summary>
        ''' A Boolean Result. False is a value the reply carried, while a failed or cancelled call
        ''' throws on reading Result instead of giving False, so the two cases never look alike.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GetClientReportTemplatesCompletedEventHandler(ByVal sender As Object, ByVal e As GetClientReportTemplatesCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetClientReportTemplatesCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of System.Data.DataSet)
        
        ''' <summary>
        ''' Result gives the DataSet of the reply. The constructor only stores the reply array, and
        ''' nothing reads it until Result is first called.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GetClientReportTemplatesLastPublishedCompletedEventHandler(ByVal sender As Object, ByVal e As GetClientReportTemplatesLastPublishedCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetClientReportTemplatesLastPublishedCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of System.Data.DataSet)
        
        ''' <summary>
        ''' Another DataSet Result. The class adds nothing to ResultCompletedEventArgs(Of DataSet)
        ''' except a name of its own, which the matching handler delegate's signature names.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub PublishClientReportTemplateCompletedEventHandler(ByVal sender As Object, ByVal e As PublishClientReportTemplateCompletedEventArgs)
    
    '''<remarks/>
    Public Class PublishClientReportTemplateCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of System.Data.DataSet)
        
        ''' <summary>
        ''' Result is the DataSet from PublishClientReportTemplate. When the call was cancelled,
        ''' handlers see Cancelled as True, and reading Result then throws
        ''' InvalidOperationException.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub SetReportTemplateCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub GetAPIKeysCompletedEventHandler(ByVal sender As Object, ByVal e As GetAPIKeysCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetAPIKeysCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of System.Data.DataSet)
        
        ''' <summary>
        ''' Carries the DataSet reply of GetAPIKeys to GetAPIKeysCompletedEventHandler. The base
        ''' class keeps the reply array private and exposes it only through the checked Result
        ''' property.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub UpdateAPIKeyCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub DeleteAPIKeyCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub AddressLoggedAsGeocodingFailureCompletedEventHandler(ByVal sender As Object, ByVal e As AddressLoggedAsGeocodingFailureCompletedEventArgs)
    
    '''<remarks/>
    Public Class AddressLoggedAsGeocodingFailureCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Boolean)
        
        ''' <summary>
        ''' A Boolean Result, readable only once the base class finds no Error and no cancellation.
        ''' That check always comes before results(0) is converted.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub AddGeocodingFailureCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub SubmitClientDiagnosticsCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub SubmitClientDiagnosticsCompressedCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub GetPartnershipsCompletedEventHandler(ByVal sender As Object, ByVal e As GetPartnershipsCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetPartnershipsCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of System.Data.DataSet)
        
        ''' <summary>
        ''' A DataSet Result. Only element 0 of the reply array is ever read, so any further values
        ''' in the array are held but unreachable through this class.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub UpdatePartnershipCompletedEventHandler(ByVal sender As Object, ByVal e As UpdatePartnershipCompletedEventArgs)
    
    '''<remarks/>
    Public Class UpdatePartnershipCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Integer)
        
        ''' <summary>
        ''' An Integer Result boxed in results(0). Because the constructor is Friend, instances come
        ''' only from this assembly, and handlers elsewhere receive them ready made.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub DeletePartnershipCompletedEventHandler(ByVal sender As Object, ByVal e As DeletePartnershipCompletedEventArgs)
    
    '''<remarks/>
    Public Class DeletePartnershipCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Integer)
        
        ''' <summary>
        ''' An Integer Result like that of UpdatePartnershipCompletedEventArgs. If Error is set,
        ''' Result throws a TargetInvocationException whose InnerException is that error, and no
        ''' number is returned.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GetPendingPartnerUpdateQueueItemsCountCompletedEventHandler(ByVal sender As Object, ByVal e As GetPendingPartnerUpdateQueueItemsCountCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetPendingPartnerUpdateQueueItemsCountCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Integer)
        
        ''' <summary>
        ''' An Integer Result. A handler that wants a fallback when the call fails reads Error and
        ''' Cancelled first and supplies its own default, since Result never returns one.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GetPendingPartnerUpdateQueueItemsCompletedEventHandler(ByVal sender As Object, ByVal e As GetPendingPartnerUpdateQueueItemsCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetPendingPartnerUpdateQueueItemsCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of System.Data.DataSet)
        
        ''' <summary>
        ''' A DataSet Result. The object returned is the one in results(0), shared by every reader
        ''' of this event argument.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub ProcessPendingPartnerUpdateQueueItemsCompletedEventHandler(ByVal sender As Object, ByVal e As ProcessPendingPartnerUpdateQueueItemsCompletedEventArgs)
    
    '''<remarks/>
    Public Class ProcessPendingPartnerUpdateQueueItemsCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Integer)
        
        ''' <summary>
        ''' An Integer Result for ProcessPendingPartnerUpdateQueueItems. Its error and cancellation
        ''' handling is the base class's, unchanged, so Error is the place to look when the call did
        ''' not complete.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub DeletePendingPartnerUpdateQueueItemsCompletedEventHandler(ByVal sender As Object, ByVal e As DeletePendingPartnerUpdateQueueItemsCompletedEventArgs)
    
    '''<remarks/>
    Public Class DeletePendingPartnerUpdateQueueItemsCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Integer)
        
        ''' <summary>
        ''' An Integer Result for DeletePendingPartnerUpdateQueueItems, built the same way as its
        ''' two queue siblings above. Reading Result on a failed call throws rather than giving 0.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub SendDataCompletedEventHandler(ByVal sender As Object, ByVal e As SendDataCompletedEventArgs)
    
    '''<remarks/>
    Public Class SendDataCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of DataExchangeResult)
        
        ''' <summary>
        ''' Result is a DataExchangeResult. The conversion from results(0) to that class happens in
        ''' the base class on each read, and an object of another type there makes the read throw
        ''' InvalidCastException.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub SendStatusUpdateCompletedEventHandler(ByVal sender As Object, ByVal e As SendStatusUpdateCompletedEventArgs)
    
    '''<remarks/>
    Public Class SendStatusUpdateCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of DataExchangeResult)
        
        ''' <summary>
        ''' A DataExchangeResult Result, as for SendData. The same object is returned on each read,
        ''' so several handlers on one event share it.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub ReceiveDataCompletedEventHandler(ByVal sender As Object, ByVal e As ReceiveDataCompletedEventArgs)
    
    '''<remarks/>
    Public Class ReceiveDataCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of DataExchangeResult)
        
        ''' <summary>
        ''' ReceiveData's reply as a DataExchangeResult Result. The constructor does no checks of
        ''' its own; any problem with the reply shows up only when Result is read.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub ReceiveStatusUpdateCompletedEventHandler(ByVal sender As Object, ByVal e As ReceiveStatusUpdateCompletedEventArgs)
    
    '''<remarks/>
    Public Class ReceiveStatusUpdateCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of DataExchangeResult)
        
        ''' <summary>
        ''' The fourth operation here whose Result is a DataExchangeResult. The class differs from
        ''' the other three only in name, which ties it to ReceiveStatusUpdateCompletedEventHandler.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub ErrorLogEntryCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub UpdateDatabaseSchemaCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateDatabaseSchemaCompletedEventArgs)
    
    '''<remarks/>
    Public Class UpdateDatabaseSchemaCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of String)
        
        ''' <summary>
        ''' A String Result. Reading it goes through the same error check as the other Results, and
        ''' the string is returned exactly as the reply carried it, with no trimming or parsing
        ''' here.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GetAdjustmentCompletedEventHandler(ByVal sender As Object, ByVal e As GetAdjustmentCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetAdjustmentCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Decimal)
        
        ''' <summary>
        ''' A Decimal Result. Decimal is a value type, so each read of Result yields its own copy of
        ''' the number held in results(0).
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GetNameFromEmailCompletedEventHandler(ByVal sender As Object, ByVal e As GetNameFromEmailCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetNameFromEmailCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of String)
        
        ''' <summary>
        ''' A String Result for GetNameFromEmail. Whether the reply holds an empty string or
        ''' Nothing, Result passes it on unchanged, so callers test for both.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GetCustomerCompletedEventHandler(ByVal sender As Object, ByVal e As GetCustomerCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetCustomerCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of DataSet)
        
        ''' <summary>
        ''' DataSet here is System.Data.DataSet through the file's Imports, the same type that other
        ''' classes in this file write out in full.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GetBillingScheduleCompletedEventHandler(ByVal sender As Object, ByVal e As GetBillingScheduleCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetBillingScheduleCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of DataSet)
        
        ''' <summary>
        ''' A DataSet Result for GetBillingSchedule. Like the other DataSet results, it is handed
        ''' out by reference, with no copy made per reader.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub CustomerExistsCompletedEventHandler(ByVal sender As Object, ByVal e As CustomerExistsCompletedEventArgs)
    
    '''<remarks/>
    Public Class CustomerExistsCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Boolean)
        
        ''' <summary>
        ''' A Boolean Result. A True or False from the reply is told apart from a failed call only
        ''' by Error, which makes Result throw instead of answering.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub EmailExistsCompletedEventHandler(ByVal sender As Object, ByVal e As EmailExistsCompletedEventArgs)
    
    '''<remarks/>
    Public Class EmailExistsCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Boolean)
        
        ''' <summary>
        ''' A Boolean Result, like that of CustomerExistsCompletedEventArgs. Check Error or
        ''' Cancelled before reading Result so that a failed check is not mistaken for an answer.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GetCustomerNameCompletedEventHandler(ByVal sender As Object, ByVal e As GetCustomerNameCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetCustomerNameCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of String)
        
        ''' <summary>
        ''' A String Result for GetCustomerName. As with every class here, the constructor only
        ''' forwards its four arguments unchanged to the generic base.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GetCompanyNameCompletedEventHandler(ByVal sender As Object, ByVal e As GetCompanyNameCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetCompanyNameCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of String)
        
        ''' <summary>
        ''' A String Result for GetCompanyName. This class and GetCustomerNameCompletedEventArgs
        ''' differ only in name and in the handler delegate that takes them.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub LoadCustomersCompletedEventHandler(ByVal sender As Object, ByVal e As LoadCustomersCompletedEventArgs)
    
    '''<remarks/>
    Public Class LoadCustomersCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of DataSet)
        
        ''' <summary>
        ''' A DataSet Result for LoadCustomers. The DataSet returned is the object in results(0), so
        ''' handlers that bind it to controls share that one instance.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub LoadCustomerSchemaCompletedEventHandler(ByVal sender As Object, ByVal e As LoadCustomerSchemaCompletedEventArgs)
    
    '''<remarks/>
    Public Class LoadCustomerSchemaCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of DataSet)
        
        ''' <summary>
        ''' A DataSet Result for LoadCustomerSchema. Its type is the same as
        ''' LoadCustomersCompletedEventArgs's; only the operation it reports on differs.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub UpdateCustomersCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub DeleteCompanyNameCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub MarkOrderAsBilledCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub MarkCycleAsRanCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub MarkCycleAsBilledCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub GetDriverPositionHistoryCompletedEventHandler(ByVal sender As Object, ByVal e As GetDriverPositionHistoryCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetDriverPositionHistoryCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Position())
        
        ''' <summary>
        ''' Result is a Position() array. The array itself is shared by reference, and whether its
        ''' elements are copied on access depends on Position, whose definition is elsewhere.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GetDriverCompletedEventHandler(ByVal sender As Object, ByVal e As GetDriverCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetDriverCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of System.Data.DataSet)
        
        ''' <summary>
        ''' A DataSet Result for GetDriver. Reading Result on a cancelled call throws
        ''' InvalidOperationException, even when results happens to hold a value.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GetDriverNameCompletedEventHandler(ByVal sender As Object, ByVal e As GetDriverNameCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetDriverNameCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of String)
        
        ''' <summary>
        ''' A String Result for GetDriverName. Result is resolved on each read, so its cost is the
        ''' error check plus one array access and a conversion.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GetNotificationLogCompletedEventHandler(ByVal sender As Object, ByVal e As GetNotificationLogCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetNotificationLogCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of System.Data.DataSet)
        
        ''' <summary>
        ''' A DataSet Result for GetNotificationLog, returned as the single shared instance from
        ''' results(0).
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GetDestinationCompletedEventHandler(ByVal sender As Object, ByVal e As GetDestinationCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetDestinationCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of System.Data.DataSet)
        
        ''' <summary>
        ''' A DataSet Result for GetDestination. When exception is Nothing and cancelled is False,
        ''' Result is whatever sits in results(0), even if that is Nothing.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub ScheduleDeliveriesCompletedEventHandler(ByVal sender As Object, ByVal e As ScheduleDeliveriesCompletedEventArgs)
    
    '''<remarks/>
    Public Class ScheduleDeliveriesCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Integer)
        
        ''' <summary>
        ''' An Integer Result for ScheduleDeliveries. The number arrives boxed in results(0) and is
        ''' converted back on every read.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub ScheduleRouteStopCompletedEventHandler(ByVal sender As Object, ByVal e As ScheduleRouteStopCompletedEventArgs)
    
    '''<remarks/>
    Public Class ScheduleRouteStopCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Boolean)
        
        ''' <summary>
        ''' A Boolean Result for ScheduleRouteStop. Failure of the call itself shows up as a thrown
        ''' exception on reading Result, separate from a False in the reply.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub ScheduleAllRouteStopsCompletedEventHandler(ByVal sender As Object, ByVal e As ScheduleAllRouteStopsCompletedEventArgs)
    
    '''<remarks/>
    Public Class ScheduleAllRouteStopsCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Integer)
        
        ''' <summary>
        ''' An Integer Result for ScheduleAllRouteStops. Its construction matches
        ''' ScheduleDeliveriesCompletedEventArgs exactly, with only the name differing.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub ScheduleSingleRouteStop2CompletedEventHandler(ByVal sender As Object, ByVal e As ScheduleSingleRouteStop2CompletedEventArgs)
    
    '''<remarks/>
    Public Class ScheduleSingleRouteStop2CompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Boolean)
        
        ''' <summary>
        ''' A Boolean Result for ScheduleSingleRouteStop2, a separate operation with its own handler
        ''' type, though shaped exactly like ScheduleSingleRouteStopCompletedEventArgs.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub ScheduleSingleRouteStopCompletedEventHandler(ByVal sender As Object, ByVal e As ScheduleSingleRouteStopCompletedEventArgs)
    
    '''<remarks/>
    Public Class ScheduleSingleRouteStopCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Boolean)
        
        ''' <summary>
        ''' A Boolean Result for ScheduleSingleRouteStop. Its reply values go through the base class
        ''' exactly as ScheduleSingleRouteStop2's do.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub ScheduleSingleRouteStopOnDateCompletedEventHandler(ByVal sender As Object, ByVal e As ScheduleSingleRouteStopOnDateCompletedEventArgs)
    
    '''<remarks/>
    Public Class ScheduleSingleRouteStopOnDateCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Boolean)
        
        ''' <summary>
        ''' A Boolean Result for ScheduleSingleRouteStopOnDate. The class holds no date or other
        ''' argument of the call, only the reply and the completion state.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GenerateTrackingNumberCompletedEventHandler(ByVal sender As Object, ByVal e As GenerateTrackingNumberCompletedEventArgs)
    
    '''<remarks/>
    Public Class GenerateTrackingNumberCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of String)
        
        ''' <summary>
        ''' A String Result for GenerateTrackingNumber. The string is passed through as received,
        ''' with no format check here.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GenerateTrackingNumberWithContextCompletedEventHandler(ByVal sender As Object, ByVal e As GenerateTrackingNumberWithContextCompletedEventArgs)
    
    '''<remarks/>
    Public Class GenerateTrackingNumberWithContextCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of String)
        
        ''' <summary>
        ''' A String Result for GenerateTrackingNumberWithContext. Its Result type and handling are
        ''' those of GenerateTrackingNumberCompletedEventArgs.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GetSequentialTrackingNumberCompletedEventHandler(ByVal sender As Object, ByVal e As GetSequentialTrackingNumberCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetSequentialTrackingNumberCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Long)
        
        ''' <summary>
        ''' A Long Result for GetSequentialTrackingNumber. The 64-bit value is converted from the
        ''' boxed results(0) on each read.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GetCommittedSequentialTrackingNumberCompletedEventHandler(ByVal sender As Object, ByVal e As GetCommittedSequentialTrackingNumberCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetCommittedSequentialTrackingNumberCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Long)
        
        ''' <summary>
        ''' A Long Result for GetCommittedSequentialTrackingNumber. It is built the same way as
        ''' GetSequentialTrackingNumberCompletedEventArgs but belongs to its own handler delegate.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub SetSequentialTrackingNumberCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub GenerateRandomCustomerAccountNumberCompletedEventHandler(ByVal sender As Object, ByVal e As GenerateRandomCustomerAccountNumberCompletedEventArgs)
    
    '''<remarks/>
    Public Class GenerateRandomCustomerAccountNumberCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of String)
        
        ''' <summary>
        ''' A String Result for GenerateRandomCustomerAccountNumber. Each read of Result returns the
        ''' same string from results(0), not a newly generated one.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GeneratePriceSetAutoNumberIDCompletedEventHandler(ByVal sender As Object, ByVal e As GeneratePriceSetAutoNumberIDCompletedEventArgs)
    
    '''<remarks/>
    Public Class GeneratePriceSetAutoNumberIDCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Integer)
        
        ''' <summary>
        ''' An Integer Result for GeneratePriceSetAutoNumberID. Reading it again returns the same
        ''' number, since it comes from the stored reply and not from a new call.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub CountScheduledDeliveriesCompletedEventHandler(ByVal sender As Object, ByVal e As CountScheduledDeliveriesCompletedEventArgs)
    
    '''<remarks/>
    Public Class CountScheduledDeliveriesCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Integer)
        
        ''' <summary>
        ''' An Integer Result for CountScheduledDeliveries. A cancelled or failed call gives no
        ''' count at all, because Result throws.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GetScheduledStopsCompletedEventHandler(ByVal sender As Object, ByVal e As GetScheduledStopsCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetScheduledStopsCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of System.Data.DataSet)
        
        ''' <summary>
        ''' A DataSet Result for GetScheduledStops. Because it is returned by reference, changes to
        ''' it are visible to every handler sharing this argument.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GetScheduledRouteStopsCompletedEventHandler(ByVal sender As Object, ByVal e As GetScheduledRouteStopsCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetScheduledRouteStopsCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of System.Data.DataSet)
        
        ''' <summary>
        ''' A DataSet Result for GetScheduledRouteStops. Only the reply's first value is ever
        ''' exposed, through Result.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GetRouteStopLastRunDateCompletedEventHandler(ByVal sender As Object, ByVal e As GetRouteStopLastRunDateCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetRouteStopLastRunDateCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Date)
        
        ''' <summary>
        ''' Result is a Date, a value type. Each read yields a copy converted from results(0) after
        ''' the base-class error check.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GetRouteStopLastRunDateListCompletedEventHandler(ByVal sender As Object, ByVal e As GetRouteStopLastRunDateListCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetRouteStopLastRunDateListCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of String())
        
        ''' <summary>
        ''' A String() Result for GetRouteStopLastRunDateList. The array comes back as strings, and
        ''' any dates in them are left for the caller to parse.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GetRouteStopSchedulingLogCompletedEventHandler(ByVal sender As Object, ByVal e As GetRouteStopSchedulingLogCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetRouteStopSchedulingLogCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of System.Data.DataSet)
        
        ''' <summary>
        ''' A DataSet Result for GetRouteStopSchedulingLog, handed back as the same instance on
        ''' every read.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub LoadDriversZonesCompletedEventHandler(ByVal sender As Object, ByVal e As LoadDriversZonesCompletedEventArgs)
    
    '''<remarks/>
    Public Class LoadDriversZonesCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of System.Data.DataSet)
        
        ''' <summary>
        ''' A DataSet Result for LoadDriversZones. Like every class here, it has a Friend
        ''' constructor and no members beyond those it inherits.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub LoadDriversLastDestCompletedEventHandler(ByVal sender As Object, ByVal e As LoadDriversLastDestCompletedEventArgs)
    
    '''<remarks/>
    Public Class LoadDriversLastDestCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of System.Data.DataSet)
        
        ''' <summary>
        ''' A DataSet Result for LoadDriversLastDest. Its handler's e parameter is this type, so
        ''' Result is read without a cast.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GetOrdersCompletedEventHandler(ByVal sender As Object, ByVal e As GetOrdersCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetOrdersCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of System.Data.DataSet)
        
        ''' <summary>
        ''' A DataSet Result for GetOrders. A failed call throws on reading Result rather than
        ''' giving an empty DataSet.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GetTotalCostByGroupCompletedEventHandler(ByVal sender As Object, ByVal e As GetTotalCostByGroupCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetTotalCostByGroupCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Decimal())
        
        ''' <summary>
        ''' Result is a Decimal() array. The array is shared by reference while its Decimal elements
        ''' are values, so changing an element changes what later readers of Result see.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GetTotalCostCompletedEventHandler(ByVal sender As Object, ByVal e As GetTotalCostCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetTotalCostCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Decimal)
        
        ''' <summary>
        ''' A single Decimal Result for GetTotalCost, as opposed to the Decimal() array of
        ''' GetTotalCostByGroupCompletedEventArgs.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GetCustomerCurrentBalanceCompletedEventHandler(ByVal sender As Object, ByVal e As GetCustomerCurrentBalanceCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetCustomerCurrentBalanceCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Decimal)
        
        ''' <summary>
        ''' A Decimal Result for GetCustomerCurrentBalance. Each read returns a copy of the value
        ''' converted from results(0).
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub UnassignedOrderIDsCompletedEventHandler(ByVal sender As Object, ByVal e As UnassignedOrderIDsCompletedEventArgs)
    
    '''<remarks/>
    Public Class UnassignedOrderIDsCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of System.Guid())
        
        ''' <summary>
        ''' Result is a Guid() array. Guid is a value type, so reading an element copies it, but the
        ''' array itself is the single shared reference in results(0).
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub UnassignedOrderForDispatchingViewCompletedEventHandler(ByVal sender As Object, ByVal e As UnassignedOrderForDispatchingViewCompletedEventArgs)
    
    '''<remarks/>
    Public Class UnassignedOrderForDispatchingViewCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of System.Data.DataSet)
        
        ''' <summary>
        ''' A DataSet Result for UnassignedOrderForDispatchingView, while
        ''' UnassignedOrderIDsCompletedEventArgs carries only a Guid() array.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub LoadDriversListViewCompletedEventHandler(ByVal sender As Object, ByVal e As LoadDriversListViewCompletedEventArgs)
    
    '''<remarks/>
    Public Class LoadDriversListViewCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of System.Data.DataSet)
        
        ''' <summary>
        ''' A DataSet Result for LoadDriversListView. Its construction matches the other DataSet
        ''' classes exactly.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GetTableHistoryCompletedEventHandler(ByVal sender As Object, ByVal e As GetTableHistoryCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetTableHistoryCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of System.Data.DataSet)
        
        ''' <summary>
        ''' A DataSet Result for GetTableHistory. The reply's DataSet is returned unchanged through
        ''' Result.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GetTableHistoryRowCountCompletedEventHandler(ByVal sender As Object, ByVal e As GetTableHistoryRowCountCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetTableHistoryRowCountCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Integer)
        
        ''' <summary>
        ''' An Integer Result for GetTableHistoryRowCount, the single number in results(0),
        ''' converted on each read.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub OrderHistoryCompletedEventHandler(ByVal sender As Object, ByVal e As OrderHistoryCompletedEventArgs)
    
    '''<remarks/>
    Public Class OrderHistoryCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of System.Data.DataSet)
        
        ''' <summary>
        ''' A DataSet Result for OrderHistory. A cancelled call throws on reading Result, so check
        ''' Cancelled before binding the result.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GetTableIDSubsetCompletedEventHandler(ByVal sender As Object, ByVal e As GetTableIDSubsetCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetTableIDSubsetCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of TableIDSubset)
        
        ''' <summary>
        ''' Result is a TableIDSubset, a type defined elsewhere. The base class converts results(0)
        ''' to it on every read and hands back the same object each time.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub ValidUserCompletedEventHandler(ByVal sender As Object, ByVal e As ValidUserCompletedEventArgs)
    
    '''<remarks/>
    Public Class ValidUserCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Boolean)
        
        ''' <summary>
        ''' A Boolean Result for ValidUser. A False from the reply and a failed call are told apart
        ''' by Error, not by the value.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub LogInCompletedEventHandler(ByVal sender As Object, ByVal e As LogInCompletedEventArgs)
    
    '''<remarks/>
    Public Class LogInCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of String)
        
        ''' <summary>
        ''' A String Result for LogIn. The string is returned exactly as the reply holds it.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub LogInReturnTokenCompletedEventHandler(ByVal sender As Object, ByVal e As LogInReturnTokenCompletedEventArgs)
    
    '''<remarks/>
    Public Class LogInReturnTokenCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of String())
        
        ''' <summary>
        ''' A String() Result for LogInReturnToken, where LogIn returns a single String. The array
        ''' is shared by reference.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub UsersOnlineCompletedEventHandler(ByVal sender As Object, ByVal e As UsersOnlineCompletedEventArgs)
    
    '''<remarks/>
    Public Class UsersOnlineCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of System.Data.DataSet)
        
        ''' <summary>
        ''' A DataSet Result for UsersOnline, returned by reference and reflecting only the moment
        ''' the reply was built.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GetUserTimeDataCompletedEventHandler(ByVal sender As Object, ByVal e As GetUserTimeDataCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetUserTimeDataCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of System.Data.DataSet)
        
        ''' <summary>
        ''' A DataSet Result for GetUserTimeData. Repeated reads return the same DataSet, not fresh
        ''' data.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub UpdateUserSessionsCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub GetCurrentUserPositionCompletedEventHandler(ByVal sender As Object, ByVal e As GetCurrentUserPositionCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetCurrentUserPositionCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Position)
        
        ''' <summary>
        ''' Result is a single Position, where GetUserPositionsCompletedEventArgs carries a
        ''' Position() array.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GetUserPositionsCompletedEventHandler(ByVal sender As Object, ByVal e As GetUserPositionsCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetUserPositionsCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Position())
        
        ''' <summary>
        ''' Result is a Position() array. The outer array is shared by reference, and what reading
        ''' an element does depends on Position's own definition.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub UpdateUserPositionCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateUserPositionCompletedEventArgs)
    
    '''<remarks/>
    Public Class UpdateUserPositionCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Boolean)
        
        ''' <summary>
        ''' A Boolean Result for UpdateUserPosition. A failed call throws on reading Result, as
        ''' opposed to a reply of False.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GetUserAvailabilityCompletedEventHandler(ByVal sender As Object, ByVal e As GetUserAvailabilityCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetUserAvailabilityCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Availability)
        
        ''' <summary>
        ''' Result is an Availability, a type defined elsewhere. Converting results(0) to it throws
        ''' InvalidCastException if the reply holds an object of another class.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub UpdateUserAvailabilityCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateUserAvailabilityCompletedEventArgs)
    
    '''<remarks/>
    Public Class UpdateUserAvailabilityCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Boolean)
        
        ''' <summary>
        ''' A Boolean Result for UpdateUserAvailability. It reports on the update call as
        ''' GetUserAvailabilityCompletedEventArgs does for the read.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub TrimHistoryTablesCompletedEventHandler(ByVal sender As Object, ByVal e As TrimHistoryTablesCompletedEventArgs)
    
    '''<remarks/>
    Public Class TrimHistoryTablesCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Integer)
        
        ''' <summary>
        ''' An Integer Result for TrimHistoryTables. It is taken from results(0) only after the
        ''' error and cancellation checks pass.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub ReorganizeIndexesCompletedEventHandler(ByVal sender As Object, ByVal e As ReorganizeIndexesCompletedEventArgs)
    
    '''<remarks/>
    Public Class ReorganizeIndexesCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of String)
        
        ''' <summary>
        ''' A String Result for ReorganizeIndexes, passed through from the reply unchanged.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub CheckDatabaseIntegrityCompletedEventHandler(ByVal sender As Object, ByVal e As CheckDatabaseIntegrityCompletedEventArgs)
    
    '''<remarks/>
    Public Class CheckDatabaseIntegrityCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of String)
        
        ''' <summary>
        ''' A String Result for CheckDatabaseIntegrity. Any report text is returned as is, with no
        ''' parsing in this class.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub ShrinkDatabaseCompletedEventHandler(ByVal sender As Object, ByVal e As ShrinkDatabaseCompletedEventArgs)
    
    '''<remarks/>
    Public Class ShrinkDatabaseCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of String)
        
        ''' <summary>
        ''' A String Result for ShrinkDatabase. It shares its shape with the other database
        ''' maintenance results around it.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub UpdateDatabaseStatisticsCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateDatabaseStatisticsCompletedEventArgs)
    
    '''<remarks/>
    Public Class UpdateDatabaseStatisticsCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of String)
        
        ''' <summary>
        ''' A String Result for UpdateDatabaseStatistics. Reading Result on a failed call throws
        ''' TargetInvocationException.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub UpdateSyncNullsCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateSyncNullsCompletedEventArgs)
    
    '''<remarks/>
    Public Class UpdateSyncNullsCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Integer)
        
        ''' <summary>
        ''' An Integer Result for UpdateSyncNulls, while the WithDetails variant below returns an
        ''' UpdateSyncNullsResult object.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub UpdateSyncNullsWithDetailsCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateSyncNullsWithDetailsCompletedEventArgs)
    
    '''<remarks/>
    Public Class UpdateSyncNullsWithDetailsCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of UpdateSyncNullsResult)
        
        ''' <summary>
        ''' Result is an UpdateSyncNullsResult, a class defined elsewhere. It is the same object on
        ''' each read of Result.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub CurrentSchemaCompletedEventHandler(ByVal sender As Object, ByVal e As CurrentSchemaCompletedEventArgs)
    
    '''<remarks/>
    Public Class CurrentSchemaCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of System.Data.DataSet)
        
        ''' <summary>
        ''' A DataSet Result for CurrentSchema, where CurrentSchemaXMLCompletedEventArgs carries a
        ''' String.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub CurrentSchemaXMLCompletedEventHandler(ByVal sender As Object, ByVal e As CurrentSchemaXMLCompletedEventArgs)
    
    '''<remarks/>
    Public Class CurrentSchemaXMLCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of String)
        
        ''' <summary>
        ''' A String Result for CurrentSchemaXML. The text is left unparsed here; a caller wanting a
        ''' DataSet uses CurrentSchema instead.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub UpdateTableDataCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateTableDataCompletedEventArgs)
    
    '''<remarks/>
    Public Class UpdateTableDataCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of System.Data.DataSet)
        
        ''' <summary>
        ''' A DataSet Result for UpdateTableData, while the Compressed variant below carries a
        ''' Byte().
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub UpdateTableDataCompressedCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateTableDataCompressedCompletedEventArgs)
    
    '''<remarks/>
    Public Class UpdateTableDataCompressedCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Byte())
        
        ''' <summary>
        ''' A Byte() Result for UpdateTableDataCompressed. This class does no decompression and
        ''' hands the bytes on exactly as received.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub ArchiveOneToOneRelationshipViolationsCompletedEventHandler(ByVal sender As Object, ByVal e As ArchiveOneToOneRelationshipViolationsCompletedEventArgs)
    
    '''<remarks/>
    Public Class ArchiveOneToOneRelationshipViolationsCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Integer)
        
        ''' <summary>
        ''' An Integer Result for ArchiveOneToOneRelationshipViolations. It comes from results(0)
        ''' after the base class checks for an error and for cancellation.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GetTableDataCompressedCompletedEventHandler(ByVal sender As Object, ByVal e As GetTableDataCompressedCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetTableDataCompressedCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Byte())
        
        ''' <summary>
        ''' A Byte() Result for GetTableDataCompressed. The bytes are not decoded here, while
        ''' GetTableDataCompletedEventArgs delivers a DataSet directly.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GetTableDataCompletedEventHandler(ByVal sender As Object, ByVal e As GetTableDataCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetTableDataCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of System.Data.DataSet)
        
        ''' <summary>
        ''' A DataSet Result for GetTableData. The object is shared by reference among all readers.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GetColumnDataCompletedEventHandler(ByVal sender As Object, ByVal e As GetColumnDataCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetColumnDataCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of System.Data.DataTable)
        
        ''' <summary>
        ''' Result is a DataTable, not a DataSet. A handler that needs a DataSet adds the table to
        ''' one.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GetDataRowCompletedEventHandler(ByVal sender As Object, ByVal e As GetDataRowCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetDataRowCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of System.Data.DataTable)
        
        ''' <summary>
        ''' A DataTable Result for GetDataRow. The return is a whole table, not a single DataRow,
        ''' even though the name is singular.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GetDataRowsCompletedEventHandler(ByVal sender As Object, ByVal e As GetDataRowsCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetDataRowsCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of System.Data.DataTable)
        
        ''' <summary>
        ''' A DataTable Result for GetDataRows, the same type as GetDataRowCompletedEventArgs.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub TablesToSyncCompletedEventHandler(ByVal sender As Object, ByVal e As TablesToSyncCompletedEventArgs)
    
    '''<remarks/>
    Public Class TablesToSyncCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of String())
        
        ''' <summary>
        ''' A String() Result for TablesToSync. The array is shared, so a handler that reorders it
        ''' changes what later readers of Result see.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GetTableMarkersCompletedEventHandler(ByVal sender As Object, ByVal e As GetTableMarkersCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetTableMarkersCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of String)
        
        ''' <summary>
        ''' A String Result for GetTableMarkers. Any structure inside the string is left for the
        ''' caller to parse.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub RaiseServerDataChangeEventWithClientIDCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub RaiseServerDataChangeEventCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub ServerDataChangedReleaseLockCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub ServerDataChangedCompletedEventHandler(ByVal sender As Object, ByVal e As ServerDataChangedCompletedEventArgs)
    
    '''<remarks/>
    Public Class ServerDataChangedCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Boolean)
        
        ''' <summary>
        ''' A Boolean Result for ServerDataChanged. A failed call throws on reading Result instead
        ''' of answering False.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub SyncClientStillRegisteredCompletedEventHandler(ByVal sender As Object, ByVal e As SyncClientStillRegisteredCompletedEventArgs)
    
    '''<remarks/>
    Public Class SyncClientStillRegisteredCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Boolean)
        
        ''' <summary>
        ''' A Boolean Result for SyncClientStillRegistered. Only an answer the reply carried comes
        ''' back as True or False; a failed call raises instead.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub TestConnectionCompletedEventHandler(ByVal sender As Object, ByVal e As TestConnectionCompletedEventArgs)
    
    '''<remarks/>
    Public Class TestConnectionCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Boolean)
        
        ''' <summary>
        ''' A Boolean Result for TestConnection. If the call cannot reach the service, Error is set
        ''' and reading Result throws rather than returning False.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub TestConnectionFullCompletedEventHandler(ByVal sender As Object, ByVal e As TestConnectionFullCompletedEventArgs)
    
    '''<remarks/>
    Public Class TestConnectionFullCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Boolean)
        
        ''' <summary>
        ''' A Boolean Result for TestConnectionFull, shaped exactly like
        ''' TestConnectionCompletedEventArgs.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub PendingEventsToProcessCountCompletedEventHandler(ByVal sender As Object, ByVal e As PendingEventsToProcessCountCompletedEventArgs)
    
    '''<remarks/>
    Public Class PendingEventsToProcessCountCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Integer)
        
        ''' <summary>
        ''' An Integer Result for PendingEventsToProcessCount, taken from the boxed value in
        ''' results(0).
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub PendingEventsToProcessTotalsCompletedEventHandler(ByVal sender As Object, ByVal e As PendingEventsToProcessTotalsCompletedEventArgs)
    
    '''<remarks/>
    Public Class PendingEventsToProcessTotalsCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of String)
        
        ''' <summary>
        ''' A String Result for PendingEventsToProcessTotals. It is not a number, so any totals in
        ''' it are left for the caller to parse.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub PendingEventsToProcessCompletedEventHandler(ByVal sender As Object, ByVal e As PendingEventsToProcessCompletedEventArgs)
    
    '''<remarks/>
    Public Class PendingEventsToProcessCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of System.Data.DataSet)
        
        ''' <summary>
        ''' A DataSet Result for PendingEventsToProcess, returned as the shared instance from
        ''' results(0) after the base-class checks.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub ProcessPendingEventsSynchronousCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub ProcessPendingEventsCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
End Namespace
