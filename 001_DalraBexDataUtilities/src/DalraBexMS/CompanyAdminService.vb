' Declares CompanyAdminService, a SOAP client proxy class built on SoapHttpClientProtocol. The
' class holds the state and hooks that its remote operations share. Session and login data are
' Shared properties, so every proxy instance in the application domain reads and writes the same
' values. Two Shared events report authorization failures and token renewal to listeners for all
' instances at once. For each remote operation the class keeps a private SendOrPostCallback field
' and a public per-instance Completed event of the matching name, which matches the
' callback-plus-event shape of SoapHttpClientProtocol.InvokeAsync. Option Strict Off allows late
' binding and implicit narrowing conversions anywhere in the file.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace DalraBex.DataUtilities.DalraBexMS
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="CompanyAdminServiceSoap", [Namespace]:="http://tempuri.org/Delivery_System/CompanyAdminService")>  _
    Partial Public Class CompanyAdminService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Per-instance Boolean, False until assigned. Unlike the Shared session properties below,
        ''' each proxy object has its own copy, so setting it on one instance leaves every other
        ''' instance unchanged.
        ''' </summary>
        Private _regenerating As Boolean
        
        ''' <summary>
        ''' Per-instance String, Nothing until assigned. It is a separate field from the Url
        ''' property inherited from SoapHttpClientProtocol, so assigning one never changes the
        ''' other.
        ''' </summary>
        Private _baseURL As String
        
        ''' <summary>
        ''' Shared auto-property: there is one value per application domain, seen by every instance
        ''' and every thread. It reads Nothing until something assigns it, and a later assignment
        ''' replaces it for all proxies at once.
        ''' </summary>
        Public Shared Property AccessToken() As String
        
        ''' <summary>
        ''' Shared String that is Nothing until set. Like the other Shared members here, one
        ''' assignment reaches every CompanyAdminService object, including instances created before
        ''' the assignment.
        ''' </summary>
        Public Shared Property ClientID() As String
        
        ''' <summary>
        ''' Guid is a value type, so before any assignment this reads as Guid.Empty rather than
        ''' Nothing. An IsNothing or "Is Nothing" test therefore never detects an unset UserID.
        ''' </summary>
        Public Shared Property UserID() As System.Guid
        
        ''' <summary>
        ''' Held as a String, while UserID beside it is a Guid. Code that relates the two must
        ''' convert between the types, which Option Strict Off lets happen implicitly at run time,
        ''' where a failure surfaces as an exception.
        ''' </summary>
        Public Shared Property CompanyID() As String
        
        ''' <summary>
        ''' Shared String, Nothing until assigned, and shared by all instances in the same way as
        ''' CompanyID.
        ''' </summary>
        Public Shared Property ProgramID() As String
        
        ''' <summary>
        ''' Date is a value type. Unset, it holds Date.MinValue, the earliest representable Date, so
        ''' comparing an unset Expiration against Now treats it as long past, never as still valid.
        ''' </summary>
        Public Shared Property Expiration() As Date
        
        ''' <summary>
        ''' Shared across every instance, so a single assignment supplies the value to all proxies
        ''' in the application domain until it is reassigned.
        ''' </summary>
        Public Shared Property Username() As String
        
        ''' <summary>
        ''' Shared like Username. Reassigning it changes the value for every instance, including any
        ''' that are already in use on other threads.
        ''' </summary>
        Public Shared Property Password() As String
        
        ''' <summary>
        ''' Shared String, Nothing until assigned. Its value is the same for every proxy object,
        ''' whichever instance was used to set it.
        ''' </summary>
        Public Shared Property AppNameVersion() As String
        
        ''' <summary>
        ''' Shared event: handlers attach to the type (AddHandler CompanyAdminService.Unauthorized,
        ''' …) instead of to an instance. The type's static delegate keeps each subscriber reachable
        ''' until RemoveHandler detaches it, so short-lived listeners should unsubscribe.
        ''' </summary>
        Public Shared Event Unauthorized As UnauthorizedEventHandler
        
        ''' <summary>
        ''' Also Shared, so one subscription hears this event whichever instance raises it.
        ''' RaiseEvent runs handlers synchronously on the raising thread, so a UI subscriber must
        ''' marshal to its own thread itself.
        ''' </summary>
        Public Shared Event TokenRegenerated As TokenRegeneratedEventHandler
        
        ''' <summary>
        ''' Each field from here down to ProcessPendingEventsOperationCompleted holds one
        ''' SendOrPostCallback. This delegate type takes a single Object state argument and returns
        ''' nothing, and it is the callback type that SoapHttpClientProtocol.InvokeAsync and
        ''' SynchronizationContext.Post accept. Every field is Nothing until assigned.
        ''' </summary>
        Private RemoveEventFromProcessingOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Kept apart from the single-event removal callback above, so completion of the remove-all
        ''' operation is never routed through RemoveEventFromProcessing's delegate.
        ''' </summary>
        Private RemoveAllEventsFromProcessingOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The PDF-attachment email and the plain email below each have their own callback, so the
        ''' two sends complete independently even when both are in flight.
        ''' </summary>
        Private SendEmailMessageWithPDFAttachmentOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SendEmailMessageOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Each callback is private to the instance. Two proxy objects running the same operation
        ''' at the same time therefore hold separate delegates.
        ''' </summary>
        Private SubmitShipmentForProcessingOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetArchivedRowInfoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Sits alongside GetArchivedRowInfo's callback. Reading archive information and purging
        ''' rows are separate operations with separate completion paths.
        ''' </summary>
        Private PurgeArchivedRowsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private NormalizeDuplicateRowsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UpdateTrackingDriverSortOrderOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ComputeElegantPairForServerTablesOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The single-period and twelve-month account activity queries below use distinct
        ''' callbacks, so a handler waiting on one is never triggered by the other.
        ''' </summary>
        Private GetAccountActivityOperationCompleted As System.Threading.SendOrPostCallback
        
        Private Get12MonthsAccountActivityOperationCompleted As System.Threading.SendOrPostCallback
        
        Private AccountSubscriptionLevelOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The getter and setter for the invoice number each have a callback, which mirrors the
        ''' paired Completed events further down.
        ''' </summary>
        Private GetInvoiceNumberOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SetInvoiceNumberOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The order-file and user-file operations from here through DeleteUserFile come in
        ''' matching order and user pairs: list, get, set and delete. Each of the eight has its own
        ''' callback.
        ''' </summary>
        Private GetOrderFileListOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetUserFileListOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetOrderFileOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetUserFileOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SetOrderFileOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SetUserFileOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DeleteOrderFileOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DeleteUserFileOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The signature read and the signature update are separate operations, each with its own
        ''' callback.
        ''' </summary>
        Private GetOrderSignaturesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UpdateOrderSignatureOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Fetching templates, fetching the last-published marker, publishing and setting a
        ''' template are four distinct remote operations with four distinct callbacks.
        ''' </summary>
        Private GetClientReportTemplatesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetClientReportTemplatesLastPublishedOperationCompleted As System.Threading.SendOrPostCallback
        
        Private PublishClientReportTemplateOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SetReportTemplateOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The API key operations (get, update, delete) follow the same one-field-per-operation
        ''' layout as every other group in the class.
        ''' </summary>
        Private GetAPIKeysOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UpdateAPIKeyOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DeleteAPIKeyOperationCompleted As System.Threading.SendOrPostCallback
        
        Private AddressLoggedAsGeocodingFailureOperationCompleted As System.Threading.SendOrPostCallback
        
        Private AddGeocodingFailureOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The plain and compressed diagnostics submissions are separate operations. Choosing one
        ''' over the other selects a different callback and a different Completed event.
        ''' </summary>
        Private SubmitClientDiagnosticsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SubmitClientDiagnosticsCompressedOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetPartnershipsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UpdatePartnershipOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DeletePartnershipOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The count, fetch, process and delete operations on the pending partner update queue each
        ''' have their own callback, so their completions can be told apart.
        ''' </summary>
        Private GetPendingPartnerUpdateQueueItemsCountOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetPendingPartnerUpdateQueueItemsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ProcessPendingPartnerUpdateQueueItemsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DeletePendingPartnerUpdateQueueItemsOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Send and receive, for both data and status updates, are four separate operations with
        ''' four callbacks.
        ''' </summary>
        Private SendDataOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SendStatusUpdateOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ReceiveDataOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ReceiveStatusUpdateOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ErrorLogEntryOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UpdateDatabaseSchemaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetAdjustmentOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetNameFromEmailOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The customer lookups from here through DeleteCompanyName each have their own callback;
        ''' none is shared among the customer operations.
        ''' </summary>
        Private GetCustomerOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetBillingScheduleOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CustomerExistsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private EmailExistsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetCustomerNameOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetCompanyNameOperationCompleted As System.Threading.SendOrPostCallback
        
        Private LoadCustomersOperationCompleted As System.Threading.SendOrPostCallback
        
        Private LoadCustomerSchemaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UpdateCustomersOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DeleteCompanyNameOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Marking an order as billed, a cycle as ran and a cycle as billed are three distinct
        ''' operations with three callbacks.
        ''' </summary>
        Private MarkOrderAsBilledOperationCompleted As System.Threading.SendOrPostCallback
        
        Private MarkCycleAsRanOperationCompleted As System.Threading.SendOrPostCallback
        
        Private MarkCycleAsBilledOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetDriverPositionHistoryOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetDriverOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetDriverNameOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetNotificationLogOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetDestinationOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The scheduling operations from here through ScheduleSingleRouteStopOnDate each have a
        ''' separate callback. ScheduleSingleRouteStop2 is its own operation with its own field, not
        ''' an alias of ScheduleSingleRouteStop.
        ''' </summary>
        Private ScheduleDeliveriesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ScheduleRouteStopOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ScheduleAllRouteStopsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ScheduleSingleRouteStop2OperationCompleted As System.Threading.SendOrPostCallback
        
        Private ScheduleSingleRouteStopOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ScheduleSingleRouteStopOnDateOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Tracking-number generation with and without context are two operations. The
        ''' sequential-number get, committed-get and set operations below each add their own
        ''' callback.
        ''' </summary>
        Private GenerateTrackingNumberOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GenerateTrackingNumberWithContextOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetSequentialTrackingNumberOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetCommittedSequentialTrackingNumberOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SetSequentialTrackingNumberOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GenerateRandomCustomerAccountNumberOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GeneratePriceSetAutoNumberIDOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CountScheduledDeliveriesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetScheduledStopsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetScheduledRouteStopsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetRouteStopLastRunDateOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetRouteStopLastRunDateListOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetRouteStopSchedulingLogOperationCompleted As System.Threading.SendOrPostCallback
        
        Private LoadDriversZonesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private LoadDriversLastDestOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' GetTotalCostByGroup and GetTotalCost are distinct operations with separate callbacks, so
        ''' a grouped result and a single total never arrive through the same delegate.
        ''' </summary>
        Private GetOrdersOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetTotalCostByGroupOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetTotalCostOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetCustomerCurrentBalanceOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UnassignedOrderIDsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UnassignedOrderForDispatchingViewOperationCompleted As System.Threading.SendOrPostCallback
        
        Private LoadDriversListViewOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The history fetch and the history row count are separate calls with separate callbacks.
        ''' </summary>
        Private GetTableHistoryOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetTableHistoryRowCountOperationCompleted As System.Threading.SendOrPostCallback
        
        Private OrderHistoryOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetTableIDSubsetOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' ValidUser, LogIn and LogInReturnToken are three different operations, each with its own
        ''' callback and its own Completed event.
        ''' </summary>
        Private ValidUserOperationCompleted As System.Threading.SendOrPostCallback
        
        Private LogInOperationCompleted As System.Threading.SendOrPostCallback
        
        Private LogInReturnTokenOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UsersOnlineOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetUserTimeDataOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UpdateUserSessionsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetCurrentUserPositionOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetUserPositionsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UpdateUserPositionOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetUserAvailabilityOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UpdateUserAvailabilityOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The database maintenance operations from here through UpdateDatabaseStatistics each have
        ''' their own callback.
        ''' </summary>
        Private TrimHistoryTablesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ReorganizeIndexesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CheckDatabaseIntegrityOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ShrinkDatabaseOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UpdateDatabaseStatisticsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UpdateSyncNullsOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' UpdateSyncNulls and UpdateSyncNullsWithDetails are two operations, not one operation
        ''' with an option, so each has its own completion path.
        ''' </summary>
        Private UpdateSyncNullsWithDetailsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CurrentSchemaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CurrentSchemaXMLOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UpdateTableDataOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The compressed table-data update and the uncompressed one above follow the same
        ''' plain/compressed split as GetTableData and GetTableDataCompressed further down.
        ''' </summary>
        Private UpdateTableDataCompressedOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ArchiveOneToOneRelationshipViolationsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetTableDataCompressedOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetTableDataOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetColumnDataOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetDataRowOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetDataRowsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private TablesToSyncOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetTableMarkersOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Raising a server data-change event with a client ID and without one are separate
        ''' operations with separate callbacks.
        ''' </summary>
        Private RaiseServerDataChangeEventWithClientIDOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RaiseServerDataChangeEventOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ServerDataChangedReleaseLockOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ServerDataChangedOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SyncClientStillRegisteredOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' TestConnection and TestConnectionFull have separate callbacks, so the two probes can run
        ''' side by side without sharing a completion delegate.
        ''' </summary>
        Private TestConnectionOperationCompleted As System.Threading.SendOrPostCallback
        
        Private TestConnectionFullOperationCompleted As System.Threading.SendOrPostCallback
        
        Private PendingEventsToProcessCountOperationCompleted As System.Threading.SendOrPostCallback
        
        Private PendingEventsToProcessTotalsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private PendingEventsToProcessOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' ProcessPendingEvents and ProcessPendingEventsSynchronous are two distinct operations.
        ''' Each keeps its own callback even though the name of one suggests a synchronous run.
        ''' </summary>
        Private ProcessPendingEventsSynchronousOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ProcessPendingEventsOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Per-instance Boolean, False until assigned. It is a separate field from the
        ''' UseDefaultCredentials property inherited from SoapHttpClientProtocol, so its value and
        ''' that property's value can differ.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' The public events from here to the end of the class are per-instance, one for each
        ''' callback field above and in the same order. A handler attached to one proxy object never
        ''' fires for another object's calls, unlike the Shared Unauthorized and TokenRegenerated
        ''' events.
        ''' </summary>
        Public Event RemoveEventFromProcessingCompleted As RemoveEventFromProcessingCompletedEventHandler
        
        ''' <summary>
        ''' Raised only for the remove-all operation. Subscribers to
        ''' RemoveEventFromProcessingCompleted are not notified when it fires.
        ''' </summary>
        Public Event RemoveAllEventsFromProcessingCompleted As RemoveAllEventsFromProcessingCompletedEventHandler
        
        Public Event SendEmailMessageWithPDFAttachmentCompleted As SendEmailMessageWithPDFAttachmentCompletedEventHandler
        
        Public Event SendEmailMessageCompleted As SendEmailMessageCompletedEventHandler
        
        ''' <summary>
        ''' Each Completed event has its own delegate type named after the operation, so a handler
        ''' written for one operation cannot be attached to a different operation's event without
        ''' matching that type.
        ''' </summary>
        Public Event SubmitShipmentForProcessingCompleted As SubmitShipmentForProcessingCompletedEventHandler
        
        Public Event GetArchivedRowInfoCompleted As GetArchivedRowInfoCompletedEventHandler
        
        Public Event PurgeArchivedRowsCompleted As PurgeArchivedRowsCompletedEventHandler
        
        Public Event NormalizeDuplicateRowsCompleted As NormalizeDuplicateRowsCompletedEventHandler
        
        Public Event UpdateTrackingDriverSortOrderCompleted As UpdateTrackingDriverSortOrderCompletedEventHandler
        
        Public Event ComputeElegantPairForServerTablesCompleted As ComputeElegantPairForServerTablesCompletedEventHandler
        
        Public Event GetAccountActivityCompleted As GetAccountActivityCompletedEventHandler
        
        Public Event Get12MonthsAccountActivityCompleted As Get12MonthsAccountActivityCompletedEventHandler
        
        Public Event AccountSubscriptionLevelCompleted As AccountSubscriptionLevelCompletedEventHandler
        
        ''' <summary>
        ''' The invoice-number get and set each have their own event, matching their separate
        ''' callbacks.
        ''' </summary>
        Public Event GetInvoiceNumberCompleted As GetInvoiceNumberCompletedEventHandler
        
        Public Event SetInvoiceNumberCompleted As SetInvoiceNumberCompletedEventHandler
        
        ''' <summary>
        ''' The file events from here through DeleteUserFileCompleted follow the same order and user
        ''' pairing as their callback fields.
        ''' </summary>
        Public Event GetOrderFileListCompleted As GetOrderFileListCompletedEventHandler
        
        Public Event GetUserFileListCompleted As GetUserFileListCompletedEventHandler
        
        Public Event GetOrderFileCompleted As GetOrderFileCompletedEventHandler
        
        Public Event GetUserFileCompleted As GetUserFileCompletedEventHandler
        
        Public Event SetOrderFileCompleted As SetOrderFileCompletedEventHandler
        
        Public Event SetUserFileCompleted As SetUserFileCompletedEventHandler
        
        Public Event DeleteOrderFileCompleted As DeleteOrderFileCompletedEventHandler
        
        Public Event DeleteUserFileCompleted As DeleteUserFileCompletedEventHandler
        
        Public Event GetOrderSignaturesCompleted As GetOrderSignaturesCompletedEventHandler
        
        Public Event UpdateOrderSignatureCompleted As UpdateOrderSignatureCompletedEventHandler
        
        Public Event GetClientReportTemplatesCompleted As GetClientReportTemplatesCompletedEventHandler
        
        Public Event GetClientReportTemplatesLastPublishedCompleted As GetClientReportTemplatesLastPublishedCompletedEventHandler
        
        Public Event PublishClientReportTemplateCompleted As PublishClientReportTemplateCompletedEventHandler
        
        Public Event SetReportTemplateCompleted As SetReportTemplateCompletedEventHandler
        
        Public Event GetAPIKeysCompleted As GetAPIKeysCompletedEventHandler
        
        Public Event UpdateAPIKeyCompleted As UpdateAPIKeyCompletedEventHandler
        
        Public Event DeleteAPIKeyCompleted As DeleteAPIKeyCompletedEventHandler
        
        Public Event AddressLoggedAsGeocodingFailureCompleted As AddressLoggedAsGeocodingFailureCompletedEventHandler
        
        Public Event AddGeocodingFailureCompleted As AddGeocodingFailureCompletedEventHandler
        
        Public Event SubmitClientDiagnosticsCompleted As SubmitClientDiagnosticsCompletedEventHandler
        
        ''' <summary>
        ''' The compressed diagnostics submission signals through this event, separate from
        ''' SubmitClientDiagnosticsCompleted, so a caller must subscribe to whichever variant it
        ''' invokes.
        ''' </summary>
        Public Event SubmitClientDiagnosticsCompressedCompleted As SubmitClientDiagnosticsCompressedCompletedEventHandler
        
        Public Event GetPartnershipsCompleted As GetPartnershipsCompletedEventHandler
        
        Public Event UpdatePartnershipCompleted As UpdatePartnershipCompletedEventHandler
        
        Public Event DeletePartnershipCompleted As DeletePartnershipCompletedEventHandler
        
        Public Event GetPendingPartnerUpdateQueueItemsCountCompleted As GetPendingPartnerUpdateQueueItemsCountCompletedEventHandler
        
        Public Event GetPendingPartnerUpdateQueueItemsCompleted As GetPendingPartnerUpdateQueueItemsCompletedEventHandler
        
        Public Event ProcessPendingPartnerUpdateQueueItemsCompleted As ProcessPendingPartnerUpdateQueueItemsCompletedEventHandler
        
        Public Event DeletePendingPartnerUpdateQueueItemsCompleted As DeletePendingPartnerUpdateQueueItemsCompletedEventHandler
        
        ''' <summary>
        ''' The send and receive events for data and status updates are four separate events, each
        ''' tied to its own operation.
        ''' </summary>
        Public Event SendDataCompleted As SendDataCompletedEventHandler
        
        Public Event SendStatusUpdateCompleted As SendStatusUpdateCompletedEventHandler
        
        Public Event ReceiveDataCompleted As ReceiveDataCompletedEventHandler
        
        Public Event ReceiveStatusUpdateCompleted As ReceiveStatusUpdateCompletedEventHandler
        
        Public Event ErrorLogEntryCompleted As ErrorLogEntryCompletedEventHandler
        
        Public Event UpdateDatabaseSchemaCompleted As UpdateDatabaseSchemaCompletedEventHandler
        
        Public Event GetAdjustmentCompleted As GetAdjustmentCompletedEventHandler
        
        Public Event GetNameFromEmailCompleted As GetNameFromEmailCompletedEventHandler
        
        Public Event GetCustomerCompleted As GetCustomerCompletedEventHandler
        
        Public Event GetBillingScheduleCompleted As GetBillingScheduleCompletedEventHandler
        
        Public Event CustomerExistsCompleted As CustomerExistsCompletedEventHandler
        
        Public Event EmailExistsCompleted As EmailExistsCompletedEventHandler
        
        Public Event GetCustomerNameCompleted As GetCustomerNameCompletedEventHandler
        
        Public Event GetCompanyNameCompleted As GetCompanyNameCompletedEventHandler
        
        Public Event LoadCustomersCompleted As LoadCustomersCompletedEventHandler
        
        Public Event LoadCustomerSchemaCompleted As LoadCustomerSchemaCompletedEventHandler
        
        Public Event UpdateCustomersCompleted As UpdateCustomersCompletedEventHandler
        
        Public Event DeleteCompanyNameCompleted As DeleteCompanyNameCompletedEventHandler
        
        Public Event MarkOrderAsBilledCompleted As MarkOrderAsBilledCompletedEventHandler
        
        Public Event MarkCycleAsRanCompleted As MarkCycleAsRanCompletedEventHandler
        
        Public Event MarkCycleAsBilledCompleted As MarkCycleAsBilledCompletedEventHandler
        
        Public Event GetDriverPositionHistoryCompleted As GetDriverPositionHistoryCompletedEventHandler
        
        Public Event GetDriverCompleted As GetDriverCompletedEventHandler
        
        Public Event GetDriverNameCompleted As GetDriverNameCompletedEventHandler
        
        Public Event GetNotificationLogCompleted As GetNotificationLogCompletedEventHandler
        
        Public Event GetDestinationCompleted As GetDestinationCompletedEventHandler
        
        Public Event ScheduleDeliveriesCompleted As ScheduleDeliveriesCompletedEventHandler
        
        Public Event ScheduleRouteStopCompleted As ScheduleRouteStopCompletedEventHandler
        
        Public Event ScheduleAllRouteStopsCompleted As ScheduleAllRouteStopsCompletedEventHandler
        
        ''' <summary>
        ''' ScheduleSingleRouteStop2Completed is distinct from ScheduleSingleRouteStopCompleted, and
        ''' subscribing to one does not deliver the other.
        ''' </summary>
        Public Event ScheduleSingleRouteStop2Completed As ScheduleSingleRouteStop2CompletedEventHandler
        
        Public Event ScheduleSingleRouteStopCompleted As ScheduleSingleRouteStopCompletedEventHandler
        
        Public Event ScheduleSingleRouteStopOnDateCompleted As ScheduleSingleRouteStopOnDateCompletedEventHandler
        
        Public Event GenerateTrackingNumberCompleted As GenerateTrackingNumberCompletedEventHandler
        
        Public Event GenerateTrackingNumberWithContextCompleted As GenerateTrackingNumberWithContextCompletedEventHandler
        
        Public Event GetSequentialTrackingNumberCompleted As GetSequentialTrackingNumberCompletedEventHandler
        
        Public Event GetCommittedSequentialTrackingNumberCompleted As GetCommittedSequentialTrackingNumberCompletedEventHandler
        
        Public Event SetSequentialTrackingNumberCompleted As SetSequentialTrackingNumberCompletedEventHandler
        
        Public Event GenerateRandomCustomerAccountNumberCompleted As GenerateRandomCustomerAccountNumberCompletedEventHandler
        
        Public Event GeneratePriceSetAutoNumberIDCompleted As GeneratePriceSetAutoNumberIDCompletedEventHandler
        
        Public Event CountScheduledDeliveriesCompleted As CountScheduledDeliveriesCompletedEventHandler
        
        Public Event GetScheduledStopsCompleted As GetScheduledStopsCompletedEventHandler
        
        Public Event GetScheduledRouteStopsCompleted As GetScheduledRouteStopsCompletedEventHandler
        
        Public Event GetRouteStopLastRunDateCompleted As GetRouteStopLastRunDateCompletedEventHandler
        
        Public Event GetRouteStopLastRunDateListCompleted As GetRouteStopLastRunDateListCompletedEventHandler
        
        Public Event GetRouteStopSchedulingLogCompleted As GetRouteStopSchedulingLogCompletedEventHandler
        
        Public Event LoadDriversZonesCompleted As LoadDriversZonesCompletedEventHandler
        
        Public Event LoadDriversLastDestCompleted As LoadDriversLastDestCompletedEventHandler
        
        Public Event GetOrdersCompleted As GetOrdersCompletedEventHandler
        
        Public Event GetTotalCostByGroupCompleted As GetTotalCostByGroupCompletedEventHandler
        
        Public Event GetTotalCostCompleted As GetTotalCostCompletedEventHandler
        
        Public Event GetCustomerCurrentBalanceCompleted As GetCustomerCurrentBalanceCompletedEventHandler
        
        Public Event UnassignedOrderIDsCompleted As UnassignedOrderIDsCompletedEventHandler
        
        Public Event UnassignedOrderForDispatchingViewCompleted As UnassignedOrderForDispatchingViewCompletedEventHandler
        
        Public Event LoadDriversListViewCompleted As LoadDriversListViewCompletedEventHandler
        
        Public Event GetTableHistoryCompleted As GetTableHistoryCompletedEventHandler
        
        Public Event GetTableHistoryRowCountCompleted As GetTableHistoryRowCountCompletedEventHandler
        
        Public Event OrderHistoryCompleted As OrderHistoryCompletedEventHandler
        
        Public Event GetTableIDSubsetCompleted As GetTableIDSubsetCompletedEventHandler
        
        Public Event ValidUserCompleted As ValidUserCompletedEventHandler
        
        ''' <summary>
        ''' The login-with-token variant below has its own event, so a handler on LogInCompleted
        ''' does not see LogInReturnToken results.
        ''' </summary>
        Public Event LogInCompleted As LogInCompletedEventHandler
        
        Public Event LogInReturnTokenCompleted As LogInReturnTokenCompletedEventHandler
        
        Public Event UsersOnlineCompleted As UsersOnlineCompletedEventHandler
        
        Public Event GetUserTimeDataCompleted As GetUserTimeDataCompletedEventHandler
        
        Public Event UpdateUserSessionsCompleted As UpdateUserSessionsCompletedEventHandler
        
        Public Event GetCurrentUserPositionCompleted As GetCurrentUserPositionCompletedEventHandler
        
        Public Event GetUserPositionsCompleted As GetUserPositionsCompletedEventHandler
        
        Public Event UpdateUserPositionCompleted As UpdateUserPositionCompletedEventHandler
        
        Public Event GetUserAvailabilityCompleted As GetUserAvailabilityCompletedEventHandler
        
        Public Event UpdateUserAvailabilityCompleted As UpdateUserAvailabilityCompletedEventHandler
        
        Public Event TrimHistoryTablesCompleted As TrimHistoryTablesCompletedEventHandler
        
        Public Event ReorganizeIndexesCompleted As ReorganizeIndexesCompletedEventHandler
        
        Public Event CheckDatabaseIntegrityCompleted As CheckDatabaseIntegrityCompletedEventHandler
        
        Public Event ShrinkDatabaseCompleted As ShrinkDatabaseCompletedEventHandler
        
        Public Event UpdateDatabaseStatisticsCompleted As UpdateDatabaseStatisticsCompletedEventHandler
        
        Public Event UpdateSyncNullsCompleted As UpdateSyncNullsCompletedEventHandler
        
        Public Event UpdateSyncNullsWithDetailsCompleted As UpdateSyncNullsWithDetailsCompletedEventHandler
        
        Public Event CurrentSchemaCompleted As CurrentSchemaCompletedEventHandler
        
        Public Event CurrentSchemaXMLCompleted As CurrentSchemaXMLCompletedEventHandler
        
        ''' <summary>
        ''' The uncompressed and compressed table-data updates have separate Completed events,
        ''' matching their separate callbacks.
        ''' </summary>
        Public Event UpdateTableDataCompleted As UpdateTableDataCompletedEventHandler
        
        Public Event UpdateTableDataCompressedCompleted As UpdateTableDataCompressedCompletedEventHandler
        
        Public Event ArchiveOneToOneRelationshipViolationsCompleted As ArchiveOneToOneRelationshipViolationsCompletedEventHandler
        
        ''' <summary>
        ''' The compressed and plain table-data reads likewise signal through two different events.
        ''' </summary>
        Public Event GetTableDataCompressedCompleted As GetTableDataCompressedCompletedEventHandler
        
        Public Event GetTableDataCompleted As GetTableDataCompletedEventHandler
        
        Public Event GetColumnDataCompleted As GetColumnDataCompletedEventHandler
        
        Public Event GetDataRowCompleted As GetDataRowCompletedEventHandler
        
        Public Event GetDataRowsCompleted As GetDataRowsCompletedEventHandler
        
        Public Event TablesToSyncCompleted As TablesToSyncCompletedEventHandler
        
        Public Event GetTableMarkersCompleted As GetTableMarkersCompletedEventHandler
        
        Public Event RaiseServerDataChangeEventWithClientIDCompleted As RaiseServerDataChangeEventWithClientIDCompletedEventHandler
        
        Public Event RaiseServerDataChangeEventCompleted As RaiseServerDataChangeEventCompletedEventHandler
        
        Public Event ServerDataChangedReleaseLockCompleted As ServerDataChangedReleaseLockCompletedEventHandler
        
        Public Event ServerDataChangedCompleted As ServerDataChangedCompletedEventHandler
        
        Public Event SyncClientStillRegisteredCompleted As SyncClientStillRegisteredCompletedEventHandler
        
        ''' <summary>
        ''' TestConnectionCompleted and TestConnectionFullCompleted are separate, so a handler
        ''' subscribed to one probe is not called when the other finishes.
        ''' </summary>
        Public Event TestConnectionCompleted As TestConnectionCompletedEventHandler
        
        Public Event TestConnectionFullCompleted As TestConnectionFullCompletedEventHandler
        
        Public Event PendingEventsToProcessCountCompleted As PendingEventsToProcessCountCompletedEventHandler
        
        Public Event PendingEventsToProcessTotalsCompleted As PendingEventsToProcessTotalsCompletedEventHandler
        
        Public Event PendingEventsToProcessCompleted As PendingEventsToProcessCompletedEventHandler
        
        ''' <summary>
        ''' The synchronous and non-synchronous pending-event processing operations each have their
        ''' own Completed event. Subscribing to one does not deliver the other's completion.
        ''' </summary>
        Public Event ProcessPendingEventsSynchronousCompleted As ProcessPendingEventsSynchronousCompletedEventHandler
        
        ''' <summary>
        ''' The last per-instance event, paired with ProcessPendingEventsOperationCompleted, closing
        ''' the one-to-one pairing of callback fields and events.
        ''' </summary>
        Public Event ProcessPendingEventsCompleted As ProcessPendingEventsCompletedEventHandler
        
    End Class
    
End Namespace
