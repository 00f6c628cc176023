' Declares the completion events of a SOAP web-service client proxy, which inherits
' SoapHttpClientProtocol, with one event per asynchronous operation. The operations cover
' geocoding, routing, faxing, credit balances, sample lists and activity logging. Callers
' subscribe a handler to the event that matches the operation they start, and the delegate type
' fixes what that handler receives.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace DalraBex.DataUtilities.OTCDService

    Partial Public Class Service
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        Public Event DemoRegistrationKeyValidCompleted As DemoRegistrationKeyValidCompletedEventHandler

        ''' <summary>
        ''' Each geocoding variant has its own event, so a handler subscribed to one variant is not
        ''' called for another's completions.
        ''' </summary>
        Public Event GeocodeAddressWithBingCompleted As GeocodeAddressWithBingCompletedEventHandler

        Public Event GeocodeAddressCompleted As GeocodeAddressCompletedEventHandler

        Public Event FindMiscCompleted As FindMiscCompletedEventHandler

        Public Event GeocodePostalCodeCompleted As GeocodePostalCodeCompletedEventHandler

        ''' <summary>
        ''' The three route calculations and the postal-code distance call each complete through a
        ''' separate event.
        ''' </summary>
        Public Event CalculateRouteCompleted As CalculateRouteCompletedEventHandler

        Public Event CalculateRouteWithBingCompleted As CalculateRouteWithBingCompletedEventHandler

        Public Event CalculateRouteWithGoogleCompleted As CalculateRouteWithGoogleCompletedEventHandler

        Public Event CalculatePostalCodeRouteDistanceCompleted As CalculatePostalCodeRouteDistanceCompletedEventHandler

        ''' <summary>
        ''' Fax sending and fax page balance, credit and price are separate events.
        ''' </summary>
        Public Event SendFaxCompleted As SendFaxCompletedEventHandler

        Public Event FaxPageBalanceCompleted As FaxPageBalanceCompletedEventHandler

        Public Event CreditFaxPageBalanceCompleted As CreditFaxPageBalanceCompletedEventHandler

        Public Event CurrentFaxPagePriceCompleted As CurrentFaxPagePriceCompletedEventHandler

        Public Event RouteOptimizationCreditBalanceCompleted As RouteOptimizationCreditBalanceCompletedEventHandler

        Public Event CreditRouteOptimizationCreditBalanceCompleted As CreditRouteOptimizationCreditBalanceCompletedEventHandler

        Public Event RouteOptimizationCreditPricesCompleted As RouteOptimizationCreditPricesCompletedEventHandler

        ''' <summary>
        ''' The sample list and single-item lookups each have their own event.
        ''' </summary>
        Public Event SamplePriceModifiersListCompleted As SamplePriceModifiersListCompletedEventHandler

        Public Event SamplePriceModifiersGetItemCompleted As SamplePriceModifiersGetItemCompletedEventHandler

        Public Event SampleWorkflowListCompleted As SampleWorkflowListCompletedEventHandler

        Public Event SampleWorkflowGetItemCompleted As SampleWorkflowGetItemCompletedEventHandler

        Public Event LogActivityCompleted As LogActivityCompletedEventHandler

    End Class

End Namespace
