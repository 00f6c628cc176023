Option Strict Off
Option Explicit On

Imports System
Imports System.Xml.Serialization

Namespace DalraBex.DataUtilities.OTCDService
    
    ''' <summary>
    ''' Replies of the PayPal operations, named in AbstractResponseType's XmlInclude list. Nothing
    ''' in this part reads fields of their own; DoExpressCheckoutPaymentResponseType carries its
    ''' payment details.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ebay:api:PayPalAPI"),  _
     System.Serializable()>  _
    Partial Public Class DoVoidResponseType
        Inherits AbstractResponseType
    End Class
    
    '''<remarks/>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ebay:api:PayPalAPI"),  _
     System.Serializable()>  _
    Partial Public Class DoExpressCheckoutPaymentResponseType
        Inherits AbstractResponseType
        
        ''' <summary>
        ''' The element is matched in the eBLBaseComponents namespace although the class is typed in
        ''' PayPalAPI. If this namespace stops matching the reply, XmlSerializer skips the element
        ''' as unknown and the property stays Nothing instead of failing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute([Namespace]:="urn:ebay:apis:eBLBaseComponents")>  _
        Public Property DoExpressCheckoutPaymentResponseDetails() As DoExpressCheckoutPaymentResponseDetailsType
    End Class
    
    '''<remarks/>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ebay:api:PayPalAPI"),  _
     System.Serializable()>  _
    Partial Public Class TransactionSearchResponseType
        Inherits AbstractResponseType
    End Class
    
    '''<remarks/>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ebay:api:PayPalAPI"),  _
     System.Serializable()>  _
    Partial Public Class RefundTransactionResponseType
        Inherits AbstractResponseType
    End Class
    
    '''<remarks/>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ebay:api:PayPalAPI"),  _
     System.Serializable()>  _
    Partial Public Class GetExpressCheckoutDetailsResponseType
        Inherits AbstractResponseType
    End Class
    
    '''<remarks/>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ebay:api:PayPalAPI"),  _
     System.Serializable()>  _
    Partial Public Class GetBoardingDetailsResponseType
        Inherits AbstractResponseType
    End Class
    
    '''<remarks/>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ebay:api:PayPalAPI"),  _
     System.Serializable()>  _
    Partial Public Class DoReauthorizationResponseType
        Inherits AbstractResponseType
    End Class
    
    '''<remarks/>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ebay:api:PayPalAPI"),  _
     System.Serializable()>  _
    Partial Public Class BAUpdateResponseType
        Inherits AbstractResponseType
    End Class
    
    '''<remarks/>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ebay:api:PayPalAPI"),  _
     System.Serializable()>  _
    Partial Public Class BillUserResponseType
        Inherits AbstractResponseType
    End Class
    
    '''<remarks/>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ebay:api:PayPalAPI"),  _
     System.Serializable()>  _
    Partial Public Class DoCaptureResponseType
        Inherits AbstractResponseType
    End Class
    
    '''<remarks/>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ebay:api:PayPalAPI"),  _
     System.Serializable()>  _
    Partial Public Class EnterBoardingResponseType
        Inherits AbstractResponseType
    End Class
    
    '''<remarks/>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ebay:api:PayPalAPI"),  _
     System.Serializable()>  _
    Partial Public Class AddressVerifyResponseType
        Inherits AbstractResponseType
    End Class
    
    '''<remarks/>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ebay:api:PayPalAPI"),  _
     System.Serializable()>  _
    Partial Public Class DoAuthorizationResponseType
        Inherits AbstractResponseType
    End Class
    
    '''<remarks/>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ebay:api:PayPalAPI"),  _
     System.Serializable()>  _
    Partial Public Class DoDirectPaymentResponseType
        Inherits AbstractResponseType
    End Class
    
    '''<remarks/>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ebay:api:PayPalAPI"),  _
     System.Serializable()>  _
    Partial Public Class GetTransactionDetailsResponseType
        Inherits AbstractResponseType
    End Class
    
    '''<remarks/>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ebay:api:PayPalAPI"),  _
     System.Serializable()>  _
    Partial Public Class MassPayResponseType
        Inherits AbstractResponseType
    End Class
    
    ''' <summary>
    ''' An amount of money as PayPal sends it: the amount as text and its currency code.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ebay:apis:eBLBaseComponents"),  _
     System.Serializable()>  _
    Partial Public Class BasicAmountType
        
        ''' <summary>
        ''' Read from an attribute of the amount element rather than from a child element, so an
        ''' element without currencyID leaves this Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property currencyID() As String
        
        ''' <summary>
        ''' The element's text content. For an element written as &lt;Amount
        ''' currencyID="USD"&gt;12.50&lt;/Amount&gt;, this gets "12.50" and currencyID gets "USD".
        ''' Because the amount stays a String, no number parsing or rounding happens during
        ''' serialization.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As String
    End Class
    
    ''' <summary>
    ''' The PayPal API's code lists, sent by name (the text in XmlEnum where it differs).
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ebay:apis:eBLBaseComponents"),  _
     System.Serializable()>  _
    Public Enum AckCodeType
        ''' <summary>
        ''' No member has an explicit value, so they count from 0 in declaration order: Success is 0
        ''' and CustomCode is 6. Reordering them changes only the numbers seen in code.
        ''' </summary>
        Success
        Failure
        Warning
        SuccessWithWarning
        FailureWithWarning
        PartialSuccess
        CustomCode
    End Enum
    
    '''<remarks/>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ebay:apis:eBLBaseComponents"),  _
     System.Serializable()>  _
    Public Enum SeverityCodeType
        ''' <summary>
        ''' Brackets are required because Error is a Visual Basic keyword; the serialized text is
        ''' still Error.
        ''' </summary>
        [Error]
        Warning
        PartialSuccess
        CustomCode
    End Enum
    
    '''<remarks/>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ebay:apis:eBLBaseComponents"),  _
     System.Serializable()>  _
    Public Enum PaymentCodeType
        ''' <summary>
        ''' These lowercase names are written exactly as spelled. XmlSerializer matches enum text
        ''' case-sensitively, so any reply text not listed here makes deserialization throw.
        ''' </summary>
        none
        echeck
        instant
    End Enum
    
    '''<remarks/>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ebay:apis:eBLBaseComponents"),  _
     System.Serializable()>  _
    Public Enum PaymentTransactionCodeType
        none
        cart
        ''' <summary>
        ''' Hyphens are not allowed in identifiers, so XmlEnumAttribute supplies the text
        ''' express-checkout. Renaming the member leaves the XML unchanged, but removing the
        ''' attribute changes it.
        ''' </summary>
        <System.Xml.Serialization.XmlEnumAttribute("express-checkout")>  _
        expresscheckout
        <System.Xml.Serialization.XmlEnumAttribute("send-money")>  _
        sendmoney
        <System.Xml.Serialization.XmlEnumAttribute("virtual-terminal")>  _
        virtualterminal
        <System.Xml.Serialization.XmlEnumAttribute("web-accept")>  _
        webaccept
        <System.Xml.Serialization.XmlEnumAttribute("mass-pay")>  _
        masspay
    End Enum
    
    '''<remarks/>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ebay:apis:eBLBaseComponents"),  _
     System.Serializable()>  _
    Public Enum PaymentStatusCodeType
        ''' <summary>
        ''' Capitalised here, unlike the lowercase none in the neighbouring lists; each list is
        ''' matched only against its own spelling.
        ''' </summary>
        None
        Completed
        Failed
        Pending
        Denied
        Refunded
        Reversed
        <System.Xml.Serialization.XmlEnumAttribute("Canceled-Reversal")>  _
        CanceledReversal
        Processed
        <System.Xml.Serialization.XmlEnumAttribute("Partially-Refunded")>  _
        PartiallyRefunded
        Voided
        Expired
        <System.Xml.Serialization.XmlEnumAttribute("In-Progress")>  _
        InProgress
        Created
        <System.Xml.Serialization.XmlEnumAttribute("Completed-Funds-Held")>  _
        CompletedFundsHeld
    End Enum
    
    '''<remarks/>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ebay:apis:eBLBaseComponents"),  _
     System.Serializable()>  _
    Public Enum PendingStatusCodeType
        ''' <summary>
        ''' none is member 0, so a field of this type that is never set reads as none, the same as
        ''' an explicit none.
        ''' </summary>
        none
        echeck
        intl
        verify
        address
        authorization
        upgrade
        unilateral
        <System.Xml.Serialization.XmlEnumAttribute("multi-currency")>  _
        multicurrency
        order
        <System.Xml.Serialization.XmlEnumAttribute("payment-review")>  _
        paymentreview
        <System.Xml.Serialization.XmlEnumAttribute("regulatory-review")>  _
        regulatoryreview
        ''' <summary>
        ''' other is the last of thirteen members, with value 12. The unnumbered order member sits
        ''' between multicurrency and paymentreview and has value 9.
        ''' </summary>
        other
    End Enum
    
    '''<remarks/>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ebay:apis:eBLBaseComponents"),  _
     System.Serializable()>  _
    Public Enum ReversalReasonCodeType
        ''' <summary>
        ''' none is 0 here as well, so an unassigned reversal reason equals none.
        ''' </summary>
        none
        chargeback
        guarantee
        <System.Xml.Serialization.XmlEnumAttribute("buyer-complaint")>  _
        buyercomplaint
        refund
        other
    End Enum
    
    ''' <summary>
    ''' Whether a route is planned for the least driving time or the least distance.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://dratelor.com/dalrabex/webservices/"),  _
     System.Serializable()>  _
    Public Enum SegmentPreference
        ''' <summary>
        ''' Quickest is member 0 and is therefore the value of any field of this type that is never
        ''' assigned. This enum and RouteStopLocationType are typed in the service's own XML
        ''' namespace, not in PayPal's.
        ''' </summary>
        Quickest
        Shortest
    End Enum
    
    ''' <summary>
    ''' Whether a stop of a route to optimise picks up or delivers.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://dratelor.com/dalrabex/webservices/"),  _
     System.Serializable()>  _
    Public Enum RouteStopLocationType
        ''' <summary>
        ''' Pickup is 0, so a stop whose type is never set counts as a pickup.
        ''' </summary>
        Pickup
        Delivery
    End Enum
    
End Namespace
