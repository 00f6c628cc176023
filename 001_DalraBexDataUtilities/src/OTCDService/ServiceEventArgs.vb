Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports DalraBex.DataUtilities.DalraBexMS

Namespace DalraBex.DataUtilities.OTCDService
    
    '''<remarks/>
    Public Delegate Sub AddGeocodingFailureCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub AddSystemDiagnosticsPackageCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub AccountCenter_GetProfileDataCompletedEventHandler(ByVal sender As Object, ByVal e As AccountCenter_GetProfileDataCompletedEventArgs)
    
    '''<remarks/>
    Public Class AccountCenter_GetProfileDataCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of System.Data.DataTable)
        
        ''' <summary>
        ''' Friend, so only code in this assembly can create one; code elsewhere only receives it as
        ''' the e argument of AccountCenter_GetProfileDataCompletedEventHandler. The base type
        ''' argument is a single DataTable, not the DataSet used by the account-information and
        ''' summary classes further down.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The four arguments reach the base in the order received, with no check of the
            ' results array's length and none of exception. This constructor adds no state, so how
            ' the result is read is decided entirely by ResultCompletedEventArgs(Of T).
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub AccountCenter_SetProfileDataCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub GetWebServiceAddressCompletedEventHandler(ByVal sender As Object, ByVal e As GetWebServiceAddressCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetWebServiceAddressCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of String)
        
        ''' <summary>
        ''' A String reply, like several classes here. The separate class still matters because the
        ''' delegate above names it: a method typed on another String args class will not match this
        ''' event unless it takes the shared base type.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub ValidateTokenCompletedEventHandler(ByVal sender As Object, ByVal e As ValidateTokenCompletedEventArgs)
    
    '''<remarks/>
    Public Class ValidateTokenCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Boolean)
        
        ''' <summary>
        ''' A Boolean reply. The only constructor is Friend, so no class outside this assembly can
        ''' derive from this Public class: a derived constructor must call a base constructor it can
        ''' reach.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub ValidateTokenWithAccountCompletedEventHandler(ByVal sender As Object, ByVal e As ValidateTokenWithAccountCompletedEventArgs)
    
    '''<remarks/>
    Public Class ValidateTokenWithAccountCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Boolean)
        
        ''' <summary>
        ''' Same shape as ValidateTokenCompletedEventArgs but a distinct type. Handlers for the two
        ''' token checks cannot be swapped unless their parameter is widened to
        ''' ResultCompletedEventArgs(Of Boolean), which Visual Basic relaxed delegate conversion
        ''' accepts.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GenerateTokenCompletedEventHandler(ByVal sender As Object, ByVal e As GenerateTokenCompletedEventArgs)
    
    '''<remarks/>
    Public Class GenerateTokenCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of String)
        
        ''' <summary>
        ''' userState is passed through untouched. Under the .NET event-based async pattern it is
        ''' the caller's own object for matching a completion with the call that started it, so two
        ''' overlapping requests of this kind can be told apart.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GetAccountInformationCompletedEventHandler(ByVal sender As Object, ByVal e As GetAccountInformationCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetAccountInformationCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of System.Data.DataSet)
        
        ''' <summary>
        ''' A DataSet reply, unlike the single DataTable of the profile-data class. The same DataSet
        ''' base also backs the syndication, account-summary, sample-list and ticket classes.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GetMSSyndicationCompletedEventHandler(ByVal sender As Object, ByVal e As GetMSSyndicationCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetMSSyndicationCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of System.Data.DataSet)
        
        ''' <summary>
        ''' Nothing here inspects the results array. An empty array, or one holding Nothing, reaches
        ''' the base unchanged, so any guard for such replies belongs where the result is read.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub CheckForUpdateCompletedEventHandler(ByVal sender As Object, ByVal e As CheckForUpdateCompletedEventArgs)
    
    '''<remarks/>
    Public Class CheckForUpdateCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Boolean)
        
        ''' <summary>
        ''' cancelled and exception are forwarded without being reconciled with each other. This
        ''' constructor therefore never decides by itself whether the call succeeded, failed or was
        ''' cancelled.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub CurrentVersionNumberCompletedEventHandler(ByVal sender As Object, ByVal e As CurrentVersionNumberCompletedEventArgs)
    
    '''<remarks/>
    Public Class CurrentVersionNumberCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Decimal)
        
        ''' <summary>
        ''' A Decimal reply; CurrentFaxPagePriceCompletedEventArgs uses the same base type argument,
        ''' so one handler typed on ResultCompletedEventArgs(Of Decimal) could serve both events.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GetSetupFileURLCompletedEventHandler(ByVal sender As Object, ByVal e As GetSetupFileURLCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetSetupFileURLCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of String)
        
        ''' <summary>
        ''' The four-parameter signature is the same for every class in this file. Code that raises
        ''' these events can build any of them in the same way, changing only the type name.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub AvailableApplicationFeaturesCompletedEventHandler(ByVal sender As Object, ByVal e As AvailableApplicationFeaturesCompletedEventArgs)
    
    '''<remarks/>
    Public Class AvailableApplicationFeaturesCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Long)
        
        ''' <summary>
        ''' A Long reply, like SendFax and GetServerUTCTime. Keep it Long in handlers: with Option
        ''' Strict Off, assigning it to an Integer compiles silently and throws OverflowException at
        ''' run time for any value above 2,147,483,647.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub AccountSubscriptionPlanCompletedEventHandler(ByVal sender As Object, ByVal e As AccountSubscriptionPlanCompletedEventArgs)
    
    '''<remarks/>
    Public Class AccountSubscriptionPlanCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Integer)
        
        ''' <summary>
        ''' An Integer reply. The by-company-ID class below has the identical base, so one method
        ''' taking ResultCompletedEventArgs(Of Integer) can handle both events.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub AccountSubscriptionPlanByCompanyIDCompletedEventHandler(ByVal sender As Object, ByVal e As AccountSubscriptionPlanByCompanyIDCompletedEventArgs)
    
    '''<remarks/>
    Public Class AccountSubscriptionPlanByCompanyIDCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Integer)
        
        ''' <summary>
        ''' MyBase.New must stay the first statement of this constructor, as Visual Basic requires
        ''' whenever a constructor calls its base explicitly.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub AccountIsTrialCompletedEventHandler(ByVal sender As Object, ByVal e As AccountIsTrialCompletedEventArgs)
    
    '''<remarks/>
    Public Class AccountIsTrialCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Boolean)
        
        ''' <summary>
        ''' userState may be Nothing when the caller supplied no state object; it is forwarded as
        ''' is, with no substitute value.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub AccountAPILimitsCompletedEventHandler(ByVal sender As Object, ByVal e As AccountAPILimitsCompletedEventArgs)
    
    '''<remarks/>
    Public Class AccountAPILimitsCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of String)
        
        ''' <summary>
        ''' The result is plain text rather than a number or a structured type, so any splitting or
        ''' parsing of it is left to the handler.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub AccountSummaryCompletedEventHandler(ByVal sender As Object, ByVal e As AccountSummaryCompletedEventArgs)
    
    '''<remarks/>
    Public Class AccountSummaryCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of System.Data.DataSet)
        
        ''' <summary>
        ''' The DataSet reply is neither copied nor validated here, and the class keeps no field of
        ''' its own beyond what the base holds.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub AccountBalanceCompletedEventHandler(ByVal sender As Object, ByVal e As AccountBalanceCompletedEventArgs)
    
    '''<remarks/>
    Public Class AccountBalanceCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of String)
        
        ''' <summary>
        ''' The balance arrives as a String, not as the Decimal used by the version-number and
        ''' fax-price classes, so any arithmetic needs an explicit conversion in the handler.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub CreateChangeOrder2CompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub CreateChangeOrderCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub InsertInvoiceCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub CaptureExpressCheckoutPaymentCompletedEventHandler(ByVal sender As Object, ByVal e As CaptureExpressCheckoutPaymentCompletedEventArgs)
    
    '''<remarks/>
    Public Class CaptureExpressCheckoutPaymentCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of SetExpressCheckoutResponseType)
        
        ''' <summary>
        ''' Unlike the CreateChangeOrder, CreateChangeOrder2 and InsertInvoice events just above,
        ''' which use AsyncCompletedEventArgs directly and carry no result, this reply brings a
        ''' typed SetExpressCheckoutResponseType payload through the generic base.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GetExpressCheckoutDetailsCompletedEventHandler(ByVal sender As Object, ByVal e As GetExpressCheckoutDetailsCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetExpressCheckoutDetailsCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of GetExpressCheckoutDetailsResponseType)
        
        ''' <summary>
        ''' The payload type derives from AbstractResponseType and is serialized in the
        ''' urn:ebay:api:PayPalAPI namespace, as ServiceTypes.vb declares.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub DoExpressCheckoutPaymentCompletedEventHandler(ByVal sender As Object, ByVal e As DoExpressCheckoutPaymentCompletedEventArgs)
    
    '''<remarks/>
    Public Class DoExpressCheckoutPaymentCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of DoExpressCheckoutPaymentResponseType)
        
        ''' <summary>
        ''' The payload exposes DoExpressCheckoutPaymentResponseDetails, an element matched in the
        ''' eBLBaseComponents namespace; handlers reach the payment details through that property.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub CapturePaymentCompletedEventHandler(ByVal sender As Object, ByVal e As CapturePaymentCompletedEventArgs)
    
    '''<remarks/>
    Public Class CapturePaymentCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of DoDirectPaymentResponseType)
        
        ''' <summary>
        ''' The base type argument is DoDirectPaymentResponseType; no other event in this file uses
        ''' that payload class.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub SubmitPaymentCompletedEventHandler(ByVal sender As Object, ByVal e As SubmitPaymentCompletedEventArgs)
    
    '''<remarks/>
    Public Class SubmitPaymentCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Boolean)
        
        ''' <summary>
        ''' A Boolean reply. SubmitPayment_PayPalCompletedEventArgs below has the identical base,
        ''' yet each event keeps its own delegate and args type.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub SubmitPayment_PayPalCompletedEventHandler(ByVal sender As Object, ByVal e As SubmitPayment_PayPalCompletedEventArgs)
    
    '''<remarks/>
    Public Class SubmitPayment_PayPalCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Boolean)
        
        ''' <summary>
        ''' Distinct from SubmitPaymentCompletedEventArgs only by type; a handler for both must be
        ''' typed on ResultCompletedEventArgs(Of Boolean).
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub SaveCCInformationCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub DemoRegistrationKeyValidCompletedEventHandler(ByVal sender As Object, ByVal e As DemoRegistrationKeyValidCompletedEventArgs)
    
    '''<remarks/>
    Public Class DemoRegistrationKeyValidCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Integer)
        
        ''' <summary>
        ''' An Integer reply that the constructor does not interpret; its range and meaning are
        ''' whatever the service returns.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GeocodeAddressWithBingCompletedEventHandler(ByVal sender As Object, ByVal e As GeocodeAddressWithBingCompletedEventArgs)
    
    '''<remarks/>
    Public Class GeocodeAddressWithBingCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of String)
        
        ''' <summary>
        ''' With Option Strict Off, swapping cancelled and userState in this call would still
        ''' compile, because Object narrows to Boolean implicitly. It would go wrong only at run
        ''' time, so the argument order must stay exactly as it is.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GeocodeAddressCompletedEventHandler(ByVal sender As Object, ByVal e As GeocodeAddressCompletedEventArgs)
    
    '''<remarks/>
    Public Class GeocodeAddressCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of FindResults)
        
        ''' <summary>
        ''' A structured FindResults reply, rather than the text returned by the neighbouring
        ''' geocoding and lookup classes.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub FindMiscCompletedEventHandler(ByVal sender As Object, ByVal e As FindMiscCompletedEventArgs)
    
    '''<remarks/>
    Public Class FindMiscCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of String)
        
        ''' <summary>
        ''' A String reply, passed to the base unchanged; nothing here trims or checks the text.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GeocodePostalCodeCompletedEventHandler(ByVal sender As Object, ByVal e As GeocodePostalCodeCompletedEventArgs)
    
    '''<remarks/>
    Public Class GeocodePostalCodeCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of String)
        
        ''' <summary>
        ''' Like GeocodeAddressWithBingCompletedEventArgs, the reply is text, so both events can
        ''' share a handler typed on ResultCompletedEventArgs(Of String).
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub CalculateRouteCompletedEventHandler(ByVal sender As Object, ByVal e As CalculateRouteCompletedEventArgs)
    
    '''<remarks/>
    Public Class CalculateRouteCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Route)
        
        ''' <summary>
        ''' A Route reply, whereas the three route-distance classes below return only a Double.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub CalculateRouteWithBingCompletedEventHandler(ByVal sender As Object, ByVal e As CalculateRouteWithBingCompletedEventArgs)
    
    '''<remarks/>
    Public Class CalculateRouteWithBingCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Double)
        
        ''' <summary>
        ''' This class and the next two all extend ResultCompletedEventArgs(Of Double). One method
        ''' typed on that base can handle all three events through Visual Basic relaxed delegate
        ''' conversion.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub CalculateRouteWithGoogleCompletedEventHandler(ByVal sender As Object, ByVal e As CalculateRouteWithGoogleCompletedEventArgs)
    
    '''<remarks/>
    Public Class CalculateRouteWithGoogleCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Double)
        
        ''' <summary>
        ''' The same base as the class above. The only thing telling the two results apart is which
        ''' event delivered them.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub CalculatePostalCodeRouteDistanceCompletedEventHandler(ByVal sender As Object, ByVal e As CalculatePostalCodeRouteDistanceCompletedEventArgs)
    
    '''<remarks/>
    Public Class CalculatePostalCodeRouteDistanceCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Double)
        
        ''' <summary>
        ''' The Double is not checked for sign, infinity or NaN here; any such check belongs in the
        ''' handler.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub SendFaxCompletedEventHandler(ByVal sender As Object, ByVal e As SendFaxCompletedEventArgs)
    
    '''<remarks/>
    Public Class SendFaxCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Long)
        
        ''' <summary>
        ''' A Long reply; as with the other Long classes, narrowing it in a handler under Option
        ''' Strict Off compiles silently and can overflow at run time.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub FaxPageBalanceCompletedEventHandler(ByVal sender As Object, ByVal e As FaxPageBalanceCompletedEventArgs)
    
    '''<remarks/>
    Public Class FaxPageBalanceCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Integer)
        
        ''' <summary>
        ''' An Integer reply, forwarded without any range check, so a negative count would reach
        ''' handlers unchanged.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub CreditFaxPageBalanceCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub CurrentFaxPagePriceCompletedEventHandler(ByVal sender As Object, ByVal e As CurrentFaxPagePriceCompletedEventArgs)
    
    '''<remarks/>
    Public Class CurrentFaxPagePriceCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Decimal)
        
        ''' <summary>
        ''' A Decimal reply. Decimal keeps base-10 digits exactly, so a price such as 0.07 is not
        ''' turned into the nearest binary fraction the way a Double would store it.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub RouteOptimizationCreditBalanceCompletedEventHandler(ByVal sender As Object, ByVal e As RouteOptimizationCreditBalanceCompletedEventArgs)
    
    '''<remarks/>
    Public Class RouteOptimizationCreditBalanceCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Integer)
        
        ''' <summary>
        ''' An Integer reply. Its paired credit operation, CreditRouteOptimizationCreditBalance,
        ''' carries no result and uses AsyncCompletedEventArgs directly.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub CreditRouteOptimizationCreditBalanceCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub RouteOptimizationCreditPricesCompletedEventHandler(ByVal sender As Object, ByVal e As RouteOptimizationCreditPricesCompletedEventArgs)
    
    '''<remarks/>
    Public Class RouteOptimizationCreditPricesCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of String())
        
        ''' <summary>
        ''' A String() reply. Handlers receive an array, and nothing here checks it for being empty
        ''' or Nothing.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub SamplePriceModifiersListCompletedEventHandler(ByVal sender As Object, ByVal e As SamplePriceModifiersListCompletedEventArgs)
    
    '''<remarks/>
    Public Class SamplePriceModifiersListCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of System.Data.DataSet)
        
        ''' <summary>
        ''' A DataSet reply, shared in type with the workflow list below; the two differ only by
        ''' event.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub SamplePriceModifiersGetItemCompletedEventHandler(ByVal sender As Object, ByVal e As SamplePriceModifiersGetItemCompletedEventArgs)
    
    '''<remarks/>
    Public Class SamplePriceModifiersGetItemCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Byte())
        
        ''' <summary>
        ''' A Byte() reply. The raw bytes are neither decoded nor length-checked here.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub SampleWorkflowListCompletedEventHandler(ByVal sender As Object, ByVal e As SampleWorkflowListCompletedEventArgs)
    
    '''<remarks/>
    Public Class SampleWorkflowListCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of System.Data.DataSet)
        
        ''' <summary>
        ''' A DataSet reply, forwarded with the same four arguments as every other class here.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub SampleWorkflowGetItemCompletedEventHandler(ByVal sender As Object, ByVal e As SampleWorkflowGetItemCompletedEventArgs)
    
    '''<remarks/>
    Public Class SampleWorkflowGetItemCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Byte())
        
        ''' <summary>
        ''' A Byte() reply, the same shape as SamplePriceModifiersGetItemCompletedEventArgs.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub LogActivityCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub LogActivityByClientCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub IncrementDownloadCountCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub TicketListCompletedEventHandler(ByVal sender As Object, ByVal e As TicketListCompletedEventArgs)
    
    '''<remarks/>
    Public Class TicketListCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of System.Data.DataSet)
        
        ''' <summary>
        ''' The first of three DataSet-returning ticket classes. TicketAdd and TicketAddDetail,
        ''' further down, carry no result.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub TicketSchemaCompletedEventHandler(ByVal sender As Object, ByVal e As TicketSchemaCompletedEventArgs)
    
    '''<remarks/>
    Public Class TicketSchemaCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of System.Data.DataSet)
        
        ''' <summary>
        ''' A DataSet reply. The constructor does not look at the tables it contains.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub TicketDetailCompletedEventHandler(ByVal sender As Object, ByVal e As TicketDetailCompletedEventArgs)
    
    '''<remarks/>
    Public Class TicketDetailCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of System.Data.DataSet)
        
        ''' <summary>
        ''' A DataSet reply, distinct in type from the list and schema classes above so that each
        ''' event keeps its own handler type.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub TicketAddCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub TicketAddDetailCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub GetServerUTCTimeCompletedEventHandler(ByVal sender As Object, ByVal e As GetServerUTCTimeCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetServerUTCTimeCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Long)
        
        ''' <summary>
        ''' A Long reply. No conversion to a DateTime happens here, so any such interpretation is
        ''' the handler's job.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub SendCancellationRequestCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub WithdrawAccountCancellationCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub RouteOptimizationCompletedEventHandler(ByVal sender As Object, ByVal e As RouteOptimizationCompletedEventArgs)
    
    '''<remarks/>
    Public Class RouteOptimizationCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of RouteStopOptimized)
        
        ''' <summary>
        ''' A single RouteStopOptimized reply; the base type argument is not an array type.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GetRouteCompletedEventHandler(ByVal sender As Object, ByVal e As GetRouteCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetRouteCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of String)
        
        ''' <summary>
        ''' A String reply, delivered to the base unchanged.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub GetWebPortalDefaultFilesCompletedEventHandler(ByVal sender As Object, ByVal e As GetWebPortalDefaultFilesCompletedEventArgs)
    
    '''<remarks/>
    Public Class GetWebPortalDefaultFilesCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of String())
        
        ''' <summary>
        ''' A String() reply, the same shape as RouteOptimizationCreditPricesCompletedEventArgs.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub SetWebPortalFilesCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub CompanyIDFromDBNameCompletedEventHandler(ByVal sender As Object, ByVal e As CompanyIDFromDBNameCompletedEventArgs)
    
    '''<remarks/>
    Public Class CompanyIDFromDBNameCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of String)
        
        ''' <summary>
        ''' The result is a String, so comparing it with a numeric ID needs an explicit conversion
        ''' in the handler.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    '''<remarks/>
    Public Delegate Sub AddressLoggedAsGeocodingFailureCompletedEventHandler(ByVal sender As Object, ByVal e As AddressLoggedAsGeocodingFailureCompletedEventArgs)
    
    '''<remarks/>
    Public Class AddressLoggedAsGeocodingFailureCompletedEventArgs
        Inherits ResultCompletedEventArgs(Of Boolean)
        
        ''' <summary>
        ''' A Boolean reply, while AddGeocodingFailure at the top of the file uses plain
        ''' AsyncCompletedEventArgs because that event carries no result.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
End Namespace
