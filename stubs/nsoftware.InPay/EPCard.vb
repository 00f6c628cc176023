' Stands in for the card and response types of /n software InPay (EPCard, EPResponse and their
' enumerations): plain holders of the values the caller sets or the gateway answers.
Namespace nsoftware.InPay

    Public Enum TCardTypes
        ctUnknown = 0
        ctVisa
        ctMasterCard
        ctAMEX
        ctDiscover
        ctDiners
        ctJCB
        ctVisaElectron
        ctMaestro
        ctLaser
    End Enum

    Public Enum CCCVVPresences
        cvpNotProvided = 0
        cvpProvided
        cvpIllegible
        cvpNotOnCard
    End Enum

    Public Class EPCard
        Public Property Number As String = String.Empty
        Public Property ExpMonth As Integer
        Public Property ExpYear As Integer
        Public Property CVVData As String = String.Empty
        Public Property CardType As TCardTypes = TCardTypes.ctUnknown
        Public Property CVVPresence As CCCVVPresences = CCCVVPresences.cvpNotProvided
    End Class

    Public Class EPResponse
        Public Property ApprovalCode As String = String.Empty
        Public Property Approved As Boolean
        Public Property ApprovedAmount As String = String.Empty
        Public Property AVSResult As String = String.Empty
        Public Property Code As String = String.Empty
        Public Property CVVResult As String = String.Empty
        Public Property Data As String = String.Empty
        Public Property ErrorCode As String = String.Empty
        Public Property ErrorText As String = String.Empty
        Public Property InvoiceNumber As String = String.Empty
        Public Property ProcessorCode As String = String.Empty
        Public Property Text As String = String.Empty
        Public Property TransactionId As String = String.Empty
    End Class

End Namespace
