Imports nsoftware.InPay
Imports DalraBex.Framework
Imports DalraBex.Framework.CompilerExtensions

Namespace DalraBex.DataUtilities
	''' <summary>
	''' Provides an interface to perform credit card or ACH processing.
	''' </summary>
	Public Class PaymentProcessor

		Private Const RuntimeLic As String = "YOUR_INPAY_RUNTIME_LICENSE"
		Public Shared SupportedGateways As New List(Of Gateway.Types) From {Gateway.Types.AuthorizeNet, Gateway.Types.IntuitQuickBooks}

		''' <summary>
		''' Represents a related group of payment processing gateways. Used when saving gateway credentials to determine whether they are stored in local data or company data
		''' </summary>
		Public Enum Environments
			None
			Client
			Server
		End Enum

		''' <summary>
		''' Represents the response of a transaction that occurs via a payment processing gateway
		''' </summary>
		Public Class Response
			Property ApprovalCode As String
			Property Approved As Boolean
			Property ApprovedAmount As String
			Property AVSResult As String
			Property Code As String
			Property CVVResult As String
			Property Data As String
			Property ErrorCode As String
			Property ErrorText As String
			Property InvoiceNumber As String
			Property ProcessorCode As String
			Property Text As String
			Property TransactionId As String
		End Class


		''' <summary>
		''' Represents a transaction that directly charges a credit card via a payment processing gateway
		''' </summary>
		Public Class Transaction

			''' <param name="gateway">The gateway through which to process the transaction</param>
			Public Sub New(gateway As Gateway, Optional card As Card = Nothing)
				_Gateway = gateway
				Me.Card = card
			End Sub

			''' <summary>
			''' The card that the payment will be charged against
			''' </summary>
			Protected Friend Property Card As Card

			''' <summary>
			''' The gateway through which to process the transaction
			''' </summary>
			Public ReadOnly Property Gateway As Gateway

			''' <summary>
			''' A unique invoice number associated with the transaction. The invoice number must be unique for every transaction to avoid problems communicating with the servers.
			''' </summary>
			Public Property InvoiceNumber As String

			''' <summary>
			''' The memo associated with the transaction. This is a description of the transaction which is ignored by the transaction processor. This will only be stored on our servers.
			''' </summary>
			Public Property Memo As String

			''' <summary>
			''' The amount that is being processed as a decimal amount. Currency.Symbol should not be included in the text.
			''' </summary>
			Public Property TransactionAmount As String

			''' <summary>
			''' Processes the transaction using the information specified. Any sensitive data will not be stored over the channel and should be entered.
			''' </summary>
			''' <param name="username">The name used to log in to the gateway provided. This should be left blank if and only if the Gateway has already been configured.</param>
			''' <param name="password">The password associated with the username. This should be left blank if and only if the Gateway has already been configured.</param>
			Public Function Process(Optional username As String = Nothing, Optional password As String = Nothing) As Response
				If Me.Gateway Is Nothing Then Throw New ArgumentNullException("A gateway must be specified before processing a transaction.")

				Dim processor = New Icharge() With
				{
					.RuntimeLicense = RuntimeLic,
					.InvoiceNumber = Me.InvoiceNumber,
					.Gateway = Me.Gateway.Type.ToIChargeGateway,
					.TestMode = Me.Gateway.TestMode AndAlso PaymentProcessorUtilities.GatewaySupportsTestMode(Me.Gateway.Type),
					.TransactionAmount = Me.Gateway.FormatTransactionAmount(Me.TransactionAmount)
				}

				If Me.Gateway.TestMode AndAlso Not String.IsNullOrWhiteSpace(PaymentProcessorUtilities.GatewayTestUrls(Me.Gateway.Type)) Then
					processor.GatewayURL = PaymentProcessorUtilities.GatewayTestUrls(Me.Gateway.Type)
				End If

				Select Case Me.Gateway.Type
					Case Gateway.Types.AuthorizeNet
						processor.MerchantLogin = If(Not String.IsNullOrEmpty(username), username, Me.Gateway.GetFieldValue(Gateway.Fields.MerchantLogin))
						processor.MerchantPassword = If(Not String.IsNullOrEmpty(password), password, Me.Gateway.GetFieldValue(Gateway.Fields.MerchantPassword))
					Case Gateway.Types.IntuitQuickBooks
						If Not Me.Gateway.IsOAuthValid Then PaymentProcessorUtilities.RequestOAuthRefresh(Me.Gateway)
						processor.MerchantLogin = "Bearer " & Me.Gateway.OAuthAccessToken
						processor.TransactionId = Guid.NewGuid().ToString() ' requires this for the request to be unique
				End Select

				Select Case Me.Gateway.CardType
					Case Gateway.CardTypes.CardToken
						If Me.Card Is Nothing OrElse String.IsNullOrWhiteSpace(Me.Card.CardToken) Then Throw New Exception($"Required CardToken value for gateway {Me.Gateway.DisplayName} was not provided. Transaction has been canceled.")
						processor.AddSpecialField(Gateway.Fields.CardToken.ToString, Me.Card.CardToken)
					Case Gateway.CardTypes.EPCard
						If Me.Card Is Nothing Then Throw New Exception($"Required EPCard reference for gateway {Me.Gateway.DisplayName} was not provided. Transaction has been canceled.")
						processor.Card = Me.Card.ToEPCard
				End Select

				For Each requiredField In Me.Gateway.RequiredSpecialFields
					Dim value = Me.Gateway.GetFieldValue(requiredField)

					If Not String.IsNullOrWhiteSpace(value) Then processor.Config($"{requiredField}={value}")
				Next

				Try
					processor.Sale()

				Catch exception As Exception
					Throw
				End Try

				Return processor.Response.ToResponse
			End Function

			''' <summary>
			''' Validate the card data, if the card is provided.
			''' </summary>
			''' <returns>Returns false, if no card is provided; throws an exception, if the card data was invalid.</returns>
			Public Function ValidateCard() As Boolean
				If Me.Card IsNot Nothing Then
					Return Me.Card.Validate()
				End If

			End Function
		End Class

		''' <summary>
		''' Represents a credit card
		''' </summary>
		Public Class Card

			Public Enum Types
				AMEX
				Diners
				Discover
				JCB
				Laser
				Maestro
				MasterCard
				Unknown
				Visa
				VisaElectron
			End Enum

			Public Enum CVVPresences
				Illegible
				NotOnCard
				NotProvided
				Provided
			End Enum

			''' <summary>
			''' The type of card
			''' </summary>
			Public Property Type As Types

			''' <summary>
			''' The Card Verification Value. This is usually a three or four digit number.
			''' </summary>
			Public Property CVVData As String

			''' <summary>
			''' The presence of CVV data
			''' </summary>
			Public Property CVVPresence As CVVPresences

			''' <summary>
			''' The month that the card expires represented as an integer between 0 and 11, where 0 is January
			''' </summary>
			Public Property ExpMonth As Integer

			''' <summary>
			''' The year in which the card expires
			''' </summary>
			Public Property ExpYear As Integer

			''' <summary>
			''' The card's number
			''' </summary>
			Public Property Number As Security.SecureString

			''' <summary>
			''' The name of the card's owner
			''' </summary>
			Public Property NameOnCard As String

			''' <summary>
			''' The address of the card's owner
			''' </summary>
			Public Property Address As String

			''' <summary>
			''' The postal code of the card's owner
			''' </summary>
			Public Property PostalCode As String

			Public Property CardToken As String

			''' <param name="number">The card's identification number</param>
			''' <param name="expMonth">The month in which the card's expiration will occur</param>
			''' <param name="expYear">The year in which the card's expiration will occur</param>
			Public Sub New(number As Security.SecureString, expMonth As Integer, expYear As Integer)
				Dim credentials = New EPCard() With
				{
					.Number = number.ToPlainTextString(),
					.ExpMonth = expMonth,
					.ExpYear = expYear
				}

				Me.Number = credentials.Number.ToSecureString()
				Me.Type = credentials.CardType.ToCardType()
				Me.CVVData = credentials.CVVData
				Me.CVVPresence = credentials.CVVPresence.ToCVVPresence()
				Me.ExpMonth = expMonth
				Me.ExpYear = expYear
			End Sub

			''' <param name="number">The card's identification number</param>
			''' <param name="expMonth">The month in which the card's expiration will occur</param>
			''' <param name="expYear">The year in which the card's expiration will occur</param>
			''' <param name="cvvData">The card's CVV data three or four digit code found on the back of the card</param>
			Public Sub New(number As Security.SecureString, expMonth As Integer, expYear As Integer, cvvData As String)
				Dim credentials = New EPCard() With
				{
					.Number = number.ToPlainTextString(),
					.ExpMonth = expMonth,
					.ExpYear = expYear,
					.CVVData = cvvData
				}

				Me.Number = credentials.Number.ToSecureString()
				Me.Type = credentials.CardType.ToCardType()
				Me.CVVData = credentials.CVVData
				Me.CVVPresence = credentials.CVVPresence.ToCVVPresence()
				Me.ExpMonth = credentials.ExpMonth
				Me.ExpYear = credentials.ExpYear
			End Sub

			Public Function Validate() As Boolean
				Try
					Dim validator = New Cardvalidator() With
					{
						.RuntimeLicense = RuntimeLic,
						.CardNumber = Me.Number.ToPlainTextString(),
						.CardExpMonth = Me.ExpMonth,
						.CardExpYear = Me.ExpYear
					}

					validator.ValidateCard()
				Catch exception As InPayCardvalidatorException
					Select Case exception.Code
						Case 504
							Throw New CardException("Invalid credit card number.")
						Case 505
							Throw New CardException("Invalid credit card expiration date.")
						Case 506
							Throw New CardException("Credit card has expired.")
						Case 703
							Throw New CardException("Credit card number contains invalid characters.")
						Case 704
							Throw New CardException("Unable to determine type of credit card provided.")
						Case 705
							Throw New NotImplementedException
						Case Else
							Throw
					End Select
				End Try

				Return True
			End Function
		End Class

		''' <summary>
		''' Represents the login and password combination for a given service
		''' </summary>
		Class AccountInfo
			Property Login As String
			Property Password As String
		End Class

		''' <summary>
		''' Represents a payment processing gateway configured for the company
		''' </summary>
		Public Class Gateway

			Public Enum Types
				AuthorizeNet
				Square
				IntuitQuickBooks
			End Enum

			Public Enum Fields
				' ePCard/Icharge generic fields
				CardExpMonth = 100
				CardExpYear
				CardNumber
				CardToken
				MerchantLogin
				MerchantPassword
				TransactionAmount
				TransactionId
				CurrencyCode

				' Square specific fields
				SquareIdempotencyKey = 1000
				SquareLocationId
				SquareCustomerCardId

				' QuickBooks Payments specific fields
				QBPaymentsMobile = 2000
			End Enum

			Public Enum CardTypes
				EPCard
				CardToken
			End Enum

			Private _TestMode As Boolean

			Public Sub New()
			End Sub

			Public Sub New(type As Gateway.Types, environment As Environments)
				Me.Type = type
				Me.Environment = environment
			End Sub

			Public ReadOnly Property CardType As CardTypes

			''' <summary>
			''' Indicates whether or not the Gateway modifies client information that is stored locally or server data
			''' </summary>
			Public Property Environment As Environments

			Public Property TestMode As Boolean
				Get
					Return _TestMode
				End Get
				Set(value As Boolean)
					_TestMode = value
				End Set
			End Property

			Public ReadOnly Property HasOAuthAccessToken As Boolean
				Get
					Return Not String.IsNullOrEmpty(Me.OAuthAccessToken)
				End Get
			End Property

			Public ReadOnly Property HasOAuthRefreshToken As Boolean
				Get
					Return Not String.IsNullOrEmpty(Me.OAuthRefreshToken) AndAlso DateTime.UtcNow < Me.OAuthRefreshTokenExpireDate
				End Get
			End Property

			Public ReadOnly Property IsOAuthValid As Boolean
				Get
					Return Me.HasOAuthAccessToken AndAlso Me.HasOAuthRefreshToken AndAlso DateTime.UtcNow < Me.OAuthAccessTokenExpireDate
				End Get
			End Property

			''' <summary>
			''' The reference names of the fields required for the specific gateway
			''' </summary>
			Public ReadOnly Property RequiredFields As Gateway.Fields()
				Get
					Return PaymentProcessorUtilities.GatewayRequiredFields(Me.Type)
				End Get
			End Property

			''' <summary>
			''' The reference names of the fields as indicated by ePCharge documentation that are required for the specific gateway
			''' </summary>
			Public ReadOnly Property RequiredSpecialFields As Gateway.Fields()
				Get
					Return PaymentProcessorUtilities.GatewayRequiredSpecialFields(Me.Type)
				End Get
			End Property

			''' <summary>
			''' The name of the service used for payment processing
			''' </summary>
			Public ReadOnly Property DisplayName As String
				Get
					Return PaymentProcessorUtilities.GatewayDisplayNames(Me.Type)
				End Get
			End Property

			''' <summary>
			''' The type of gateway to process the transaction through
			''' </summary>
			Public ReadOnly Property Type As Gateway.Types

			''' <summary>
			''' Indicates if the gateway requires authorization through OAuth
			''' </summary>
			Public ReadOnly Property RequiresOAuth As Boolean
				Get
					Return PaymentProcessorUtilities.GatewayRequiresOAuth(Me.Type)
				End Get
			End Property

			''' <summary>
			''' The token received from the OAuth dialog for authorization requests
			''' </summary>
			Protected Friend Property OAuthAccessToken As String
				Get
					If Me.RequiresOAuth Then
						Select Case Me.Environment
							Case Environments.Client
								Return ClientDataAccess.CompanySettings.LoadSetting($"{Me.Type}OAuthAccessToken")
							Case Environments.Server
								Return ServerDataAccess.CompanySettings.LoadSetting($"{Me.Type}OAuthAccessToken", Properties.LocalDataConnectionString, True)
						End Select
					End If

					Return Nothing
				End Get
				Set(value As String)
					If Me.RequiresOAuth Then
						Select Case Me.Environment
							Case Environments.Client
								ClientDataAccess.CompanySettings.SaveSetting($"{Me.Type}OAuthAccessToken", value, True)
							Case Environments.Server
								ServerDataAccess.CompanySettings.SaveSetting($"{Me.Type}OAuthAccessToken", value, Properties.LocalDataConnectionString, True)
						End Select
					End If
				End Set
			End Property

			''' <summary>
			''' The token received from the OAuth dialog for OAuth refresh access
			''' </summary>
			Protected Friend Property OAuthRefreshToken As String
				Get
					If Me.RequiresOAuth Then
						Select Case Me.Environment
							Case Environments.Client
								Return ClientDataAccess.CompanySettings.LoadSetting($"{Me.Type}OAuthRefreshToken")
							Case Environments.Server
								Return ServerDataAccess.CompanySettings.LoadSetting($"{Me.Type}OAuthRefreshToken", Properties.LocalDataConnectionString, False)
						End Select
					End If

					Return Nothing
				End Get
				Set(value As String)
					If Me.RequiresOAuth Then
						Select Case Me.Environment
							Case Environments.Client
								ClientDataAccess.CompanySettings.SaveSetting($"{Me.Type}OAuthRefreshToken", value, False)
							Case Environments.Server
								ServerDataAccess.CompanySettings.SaveSetting($"{Me.Type}OAuthRefreshToken", value, Properties.LocalDataConnectionString, False)
						End Select
					End If
				End Set
			End Property

			Protected Friend Property OAuthAccessTokenExpireDate As DateTime
				Get
					If Me.RequiresOAuth Then
						Select Case Me.Environment
							Case Environments.Client
								Return DateTime.Parse(ClientDataAccess.CompanySettings.LoadSetting($"{Me.Type}OAuthAccessTokenExpireDate"))
							Case Environments.Server
								Return DateTime.Parse(ServerDataAccess.CompanySettings.LoadSetting($"{Me.Type}OAuthAccessTokenExpireDate", Properties.LocalDataConnectionString, False))
						End Select
					End If

					Return Nothing
				End Get
				Set(value As DateTime)
					If Me.RequiresOAuth Then
						Select Case Me.Environment
							Case Environments.Client
								ClientDataAccess.CompanySettings.SaveSetting($"{Me.Type}OAuthAccessTokenExpireDate", CStr(value), False)
							Case Environments.Server
								ServerDataAccess.CompanySettings.SaveSetting($"{Me.Type}OAuthAccessTokenExpireDate", CStr(value), Properties.LocalDataConnectionString, False)
						End Select
					End If
				End Set
			End Property

			Protected Friend Property OAuthRefreshTokenExpireDate As DateTime
				Get
					If Me.RequiresOAuth Then
						Select Case Me.Environment
							Case Environments.Client
								Return DateTime.Parse(ClientDataAccess.CompanySettings.LoadSetting($"{Me.Type}OAuthRefreshTokenExpireDate"))
							Case Environments.Server
								Return DateTime.Parse(ServerDataAccess.CompanySettings.LoadSetting($"{Me.Type}OAuthRefreshTokenExpireDate", Properties.LocalDataConnectionString, False))
						End Select
					End If

					Return Nothing
				End Get
				Set(value As DateTime)
					If Me.RequiresOAuth Then
						Select Case Me.Environment
							Case Environments.Client
								ClientDataAccess.CompanySettings.SaveSetting($"{Me.Type}OAuthRefreshTokenExpireDate", CStr(value), False)
							Case Environments.Server
								ServerDataAccess.CompanySettings.SaveSetting($"{Me.Type}OAuthRefreshTokenExpireDate", CStr(value), Properties.LocalDataConnectionString, False)
						End Select
					End If
				End Set
			End Property

			''' <summary>
			''' Validates that the transaction can be processed through the gateway
			''' </summary>
			Public Function ValidateTransaction(transaction As PaymentProcessor.Transaction) As Boolean
				For Each requiredField In Me.RequiredFields
					Select Case requiredField
						Case Gateway.Fields.CardExpMonth, Gateway.Fields.CardExpYear, Gateway.Fields.CardNumber
							If transaction.Card Is Nothing Then Throw New CardException("A credit card was not provided.")
							transaction.Card.Validate()

						Case Gateway.Fields.MerchantLogin
							If String.IsNullOrWhiteSpace(transaction.Gateway.GetFieldValue(Gateway.Fields.MerchantLogin)) Then
								Throw New GatewayException("The credentials for the payment gateway were not found. Please ensure that the account information for your payment gateway is setup correctly in the General Options > Connections window.")
							End If

						Case Gateway.Fields.MerchantPassword
							If String.IsNullOrWhiteSpace(transaction.Gateway.GetFieldValue(Gateway.Fields.MerchantPassword)) Then
								Throw New GatewayException("The credentials for the payment gateway were not found. Please ensure that the account information for your payment gateway is setup correctly in the General Options > Connections window.")
							End If

						Case Gateway.Fields.TransactionAmount
							Dim paymentAmount = 0D

							If Not Decimal.TryParse(transaction.TransactionAmount, Globalization.NumberStyles.Currency, Globalization.CultureInfo.InvariantCulture, paymentAmount) Then
								Throw New TransactionException("The payment amount was not formatted correctly.")
							End If

							If paymentAmount <= 0.0 Then
								Throw New TransactionException("The payment amount must be greater than 0.")
							End If

						Case Gateway.Fields.SquareLocationId
							If String.IsNullOrWhiteSpace(transaction.Gateway.GetFieldValue(Gateway.Fields.SquareLocationId)) Then
								Throw New GatewayException("A location ID was not specified for the payment gateway. Please ensure that a location ID is specified in the General Options > Connections window.")
							End If
					End Select
				Next

				If transaction.Gateway.RequiresOAuth AndAlso Not transaction.Gateway.IsOAuthValid AndAlso Not PaymentProcessorUtilities.RequestOAuthRefresh(transaction.Gateway) Then
					Throw New GatewayException("The credentials for the payment gateway were not found. Please ensure that the account information for your payment gateway is setup correctly in the General Options > Connections window.")
				End If

				Return True
			End Function
		End Class
	End Class
End Namespace
