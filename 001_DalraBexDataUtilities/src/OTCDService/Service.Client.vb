Option Strict Off
Option Explicit On

Imports System
Imports System.Web.Services
Imports System.Web.Services.Protocols

Namespace DalraBex.DataUtilities.OTCDService
    
    Partial Public Class Service
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' The completion callback of each asynchronous operation, created on its first call (the
        ''' rest are in Reference.vb).
        ''' </summary>
        Private GetWebServiceAddressOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Each field here is a System.Threading.SendOrPostCallback, a delegate with one Object
        ''' parameter. A finished call's completion data reaches the delegate through that parameter
        ''' and is not stored in the field, so one delegate can serve every asynchronous call of its
        ''' operation.
        ''' </summary>
        Private ValidateTokenOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' These are instance fields, not Shared, so each Service object creates and keeps its own
        ''' callbacks rather than sharing them with other instances.
        ''' </summary>
        Private ValidateTokenWithAccountOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The callback is run through the SynchronizationContext captured when an asynchronous
        ''' call starts. In a Windows Forms program the matching Completed event therefore arrives
        ''' on the UI thread, and its handler may update controls directly.
        ''' </summary>
        Private GenerateTokenOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetAccountInformationOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetMSSyndicationOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CheckForUpdateOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CurrentVersionNumberOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetSetupFileURLOperationCompleted As System.Threading.SendOrPostCallback
        
        Private AvailableApplicationFeaturesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private AccountSubscriptionPlanOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Operations whose names differ only by a suffix, such as this one and
        ''' AccountSubscriptionPlan, or CreateChangeOrder2 and CreateChangeOrder below, are separate
        ''' operations. Each keeps a separate callback field.
        ''' </summary>
        Private AccountSubscriptionPlanByCompanyIDOperationCompleted As System.Threading.SendOrPostCallback
        
        Private AccountIsTrialOperationCompleted As System.Threading.SendOrPostCallback
        
        Private AccountAPILimitsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private AccountSummaryOperationCompleted As System.Threading.SendOrPostCallback
        
        Private AccountBalanceOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CreateChangeOrder2OperationCompleted As System.Threading.SendOrPostCallback
        
        Private CreateChangeOrderOperationCompleted As System.Threading.SendOrPostCallback
        
        Private InsertInvoiceOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Being private, these callbacks are reachable only inside Service. Outside code follows
        ''' an asynchronous call through the public Completed events, such as
        ''' GetWebServiceAddressCompleted, not through these fields.
        ''' </summary>
        Private CaptureExpressCheckoutPaymentOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetExpressCheckoutDetailsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DoExpressCheckoutPaymentOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CapturePaymentOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SubmitPaymentOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SubmitPayment_PayPalOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SaveCCInformationOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DemoRegistrationKeyValidOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' GeocodeAddressWithBing and GeocodeAddress, like the CalculateRoute variants below, are
        ''' distinct operations, and each has its own callback field.
        ''' </summary>
        Private GeocodeAddressWithBingOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GeocodeAddressOperationCompleted As System.Threading.SendOrPostCallback
        
        Private FindMiscOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GeocodePostalCodeOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CalculateRouteOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CalculateRouteWithBingOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CalculateRouteWithGoogleOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CalculatePostalCodeRouteDistanceOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' A field that is never used stays Nothing and costs only its reference. The delegate is
        ''' needed only by the asynchronous form of its operation.
        ''' </summary>
        Private SendFaxOperationCompleted As System.Threading.SendOrPostCallback
        
        Private FaxPageBalanceOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CreditFaxPageBalanceOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CurrentFaxPagePriceOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RouteOptimizationCreditBalanceOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CreditRouteOptimizationCreditBalanceOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RouteOptimizationCreditPricesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SamplePriceModifiersListOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SamplePriceModifiersGetItemOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SampleWorkflowListOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SampleWorkflowGetItemOperationCompleted As System.Threading.SendOrPostCallback
        
        Private LogActivityOperationCompleted As System.Threading.SendOrPostCallback
        
        Private LogActivityByClientOperationCompleted As System.Threading.SendOrPostCallback
        
        Private IncrementDownloadCountOperationCompleted As System.Threading.SendOrPostCallback
        
        Private TicketListOperationCompleted As System.Threading.SendOrPostCallback
        
        Private TicketSchemaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private TicketDetailOperationCompleted As System.Threading.SendOrPostCallback
        
        Private TicketAddOperationCompleted As System.Threading.SendOrPostCallback
        
        Private TicketAddDetailOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetServerUTCTimeOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SendCancellationRequestOperationCompleted As System.Threading.SendOrPostCallback
        
        Private WithdrawAccountCancellationOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RouteOptimizationOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetRouteOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetWebPortalDefaultFilesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SetWebPortalFilesOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This is the last callback field. An operation added to the service needs a field here,
        ''' named like the others with OperationCompleted appended, alongside its Completed event
        ''' below.
        ''' </summary>
        Private CompanyIDFromDBNameOperationCompleted As System.Threading.SendOrPostCallback
        
        '''<remarks/>
        Public Event GetWebServiceAddressCompleted As GetWebServiceAddressCompletedEventHandler
        
        '''<remarks/>
        Public Event ValidateTokenCompleted As ValidateTokenCompletedEventHandler
        
        '''<remarks/>
        Public Event ValidateTokenWithAccountCompleted As ValidateTokenWithAccountCompletedEventHandler
        
        '''<remarks/>
        Public Event GenerateTokenCompleted As GenerateTokenCompletedEventHandler
        
        ''' <summary>
        ''' Reaches the service at the address given by the setting
        ''' DalraBex_DataUtilities_OTCDService_Service.
        ''' </summary>
        Public Sub New()
            ' The base constructor runs first and sets up the protocol's defaults. The Url
            ' assignment on the next line then replaces the default address.
            MyBase.New
            ' The address is read once, when the object is built. Changing the setting later does
            ' not move an existing instance, which keeps this Url until it is assigned again.
            Me.Url = Global.My.MySettings.Default.DalraBex_DataUtilities_OTCDService_Service
        End Sub
        
    End Class
    
End Namespace
