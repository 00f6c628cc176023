' Declares the completion events of a client that sends SOAP requests over HTTP, inheriting its
' request handling, Url and Timeout from SoapHttpClientProtocol. Each event has its own handler
' delegate type, so a subscriber to one operation never receives another's results. By Visual
' Basic rules, only code inside this class, in any of its partial parts, can raise these events;
' callers can only attach handlers with AddHandler or WithEvents.
Option Strict Off
Option Explicit On

Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace DalraBex.DataUtilities.OTCDService
    
    Partial Public Class Service
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Raising an event with no handler attached does nothing, so a caller must subscribe
        ''' before the matching asynchronous work finishes or its result goes unseen.
        ''' </summary>
        Public Event GetAccountInformationCompleted As GetAccountInformationCompletedEventHandler
        
        Public Event GetMSSyndicationCompleted As GetMSSyndicationCompletedEventHandler
        
        Public Event CheckForUpdateCompleted As CheckForUpdateCompletedEventHandler
        
        Public Event CurrentVersionNumberCompleted As CurrentVersionNumberCompletedEventHandler
        
        Public Event GetSetupFileURLCompleted As GetSetupFileURLCompletedEventHandler
        
        Public Event AvailableApplicationFeaturesCompleted As AvailableApplicationFeaturesCompletedEventHandler
        
        Public Event AccountSubscriptionPlanCompleted As AccountSubscriptionPlanCompletedEventHandler
        
        Public Event AccountSubscriptionPlanByCompanyIDCompleted As AccountSubscriptionPlanByCompanyIDCompletedEventHandler
        
        Public Event AccountIsTrialCompleted As AccountIsTrialCompletedEventHandler
        
        Public Event AccountAPILimitsCompleted As AccountAPILimitsCompletedEventHandler
        
        Public Event AccountSummaryCompleted As AccountSummaryCompletedEventHandler
        
        Public Event AccountBalanceCompleted As AccountBalanceCompletedEventHandler
        
        ''' <summary>
        ''' CreateChangeOrder2Completed and CreateChangeOrderCompleted are separate events with
        ''' separate delegates, so a handler on one is not called for the other.
        ''' </summary>
        Public Event CreateChangeOrder2Completed As CreateChangeOrder2CompletedEventHandler
        
        Public Event CreateChangeOrderCompleted As CreateChangeOrderCompletedEventHandler
        
        Public Event InsertInvoiceCompleted As InsertInvoiceCompletedEventHandler
        
        Public Event CaptureExpressCheckoutPaymentCompleted As CaptureExpressCheckoutPaymentCompletedEventHandler
        
        Public Event GetExpressCheckoutDetailsCompleted As GetExpressCheckoutDetailsCompletedEventHandler
        
        Public Event DoExpressCheckoutPaymentCompleted As DoExpressCheckoutPaymentCompletedEventHandler
        
        Public Event CapturePaymentCompleted As CapturePaymentCompletedEventHandler
        
        Public Event SubmitPaymentCompleted As SubmitPaymentCompletedEventHandler
        
        ''' <summary>
        ''' This event is distinct from SubmitPaymentCompleted, so code that must see every payment
        ''' submission has to subscribe to both.
        ''' </summary>
        Public Event SubmitPayment_PayPalCompleted As SubmitPayment_PayPalCompletedEventHandler
        
        Public Event SaveCCInformationCompleted As SaveCCInformationCompletedEventHandler
        
    End Class
    
End Namespace
