Imports DalraBex.DataUtilities
Imports DalraBex.DataUtilities.PaymentProcessor
Imports DalraBex.Framework.CompilerExtensions
Imports nsoftware.InPay
Imports Xunit

''' <summary>
''' Card payments through PaymentProcessor. The gateway stand-in declines every sale unless a
''' test sets it to approve.
''' </summary>
Public Class PaymentTests

    ''' <summary>
    ''' Expiry is December of next year, so the card is still in date whenever the tests run; each
    ''' call builds a new Card from the same values.
    ''' </summary>
    Private Shared Function ValidCard() As Card
        Return New Card("4111111111111111".ToSecureString, 12, Date.Today.Year + 1, "123")
    End Function

    <Fact>
    Public Sub CardSaleIsDeclinedUnlessTheGatewayApproves()
        ' Environments.None keeps nothing in company settings, so the call runs without a data file.
        Dim gateway As New Gateway(Gateway.Types.AuthorizeNet, Environments.None)
        ' The amount is given as text with a dollar sign, yet the approved response reports
        ' "25.50", so the sign does not carry through to ApprovedAmount.
        Dim sale As New Transaction(gateway, ValidCard()) With {.InvoiceNumber = "1001", .TransactionAmount = "$25.50"}

        ' With ApproveSales at its default the sale is declined, which is the baseline before
        ' approval is switched on.
        Assert.False(sale.Process("merchant", "secret").Approved)

        ' ApproveSales is shared state; the Finally block puts it back to False even when an
        ' assertion fails, so later tests still see declines.
        Icharge.ApproveSales = True
        Try
            Dim response As Response = sale.Process("merchant", "secret")
            Assert.True(response.Approved)
            Assert.Equal("25.50", response.ApprovedAmount)
            Assert.Equal("1001", response.InvoiceNumber)
        Finally
            Icharge.ApproveSales = False
        End Try
    End Sub

    <Fact>
    Public Sub GatewayWithoutStoredCredentialsRefusesTheTransaction()
        Dim gateway As New Gateway(Gateway.Types.AuthorizeNet, Environments.None)
        Dim sale As New Transaction(gateway, ValidCard()) With {.TransactionAmount = "10.00"}

        ' Without stored credentials the gateway throws GatewayException from validation instead
        ' of returning a declined response.
        Assert.Throws(Of GatewayException)(Function() gateway.ValidateTransaction(sale))
    End Sub

    <Fact>
    Public Sub LibraryCardWithCvvKeepsItsTypeWhenConverted()
        Dim libraryCard As New EPCard With {.Number = "5500000000000004", .ExpMonth = 12, .ExpYear = Date.Today.Year + 1, .CVVData = "123", .CardType = TCardTypes.ctMasterCard}

        ' The library's ctMasterCard comes back as Card.Types.MasterCard, so a library card that
        ' carries a CVV keeps its type through ToCard.
        Assert.Equal(Card.Types.MasterCard, PaymentProcessorUtilities.ToCard(libraryCard).Type)
    End Sub

End Class
