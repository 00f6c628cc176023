' Holds the per-gateway configuration tables and the helpers that connect the application's card,
' response and gateway types to the InPay components and to the Square and Intuit OAuth and REST
' endpoints. Every table is keyed by Gateway.Types and is read by the conversion, OAuth,
' field-storage and Square methods below. The OAuth methods write tokens and expiry dates back
' onto the Gateway object passed in. A failed authorization-code request, or an
' InPayOAuthException during refresh, ends in RequestOAuthRevoke, which always finishes with
' ClearFields. Persistent fields round-trip through GetFieldValue and SaveFieldValue, which keep
' them encrypted in company settings. Option Compare Text makes every = and <> between strings in
' this module case-insensitive.
Option Compare Text

Imports System.Globalization
Imports System.Net
Imports System.Security
Imports Newtonsoft.Json.Linq
Imports nsoftware.InPay
Imports DalraBex.DataUtilities.PaymentProcessor
Imports DalraBex.Framework
Imports DalraBex.Framework.ClientDataAccess
Imports DalraBex.Framework.CompilerExtensions

Namespace DalraBex.DataUtilities
    Public Module PaymentProcessorUtilities

        ''' <summary>
        ''' License string assigned to each Oauth component this module creates itself; the
        ''' component passed into RequestOAuthTokens is used as supplied and is not given this
        ''' license here.
        ''' </summary>
        Private Const RuntimeLic As String = "<INPAY_RUNTIME_LICENSE>"

#Region "Payment Gateway Settings"

        ''' <summary>
        ''' User-facing names per gateway type. Every table in this region has exactly one entry for
        ''' each of the three Gateway.Types members, so indexing one with any other value throws
        ''' KeyNotFoundException.
        ''' </summary>
        Public ReadOnly Property GatewayDisplayNames As New Dictionary(Of Gateway.Types, String) From {
            {Gateway.Types.AuthorizeNet, "Authorize.Net"},
            {Gateway.Types.Square, "Square"},
            {Gateway.Types.IntuitQuickBooks, "Intuit QuickBooks Payments"}
        }

        ''' <summary>
        ''' Fields a transaction needs for each gateway. Unlike most tables here, this one and the
        ''' next two are settable properties, so a caller can replace a whole table; the
        ''' field-storage methods below read GatewayPersistentFields at call time.
        ''' </summary>
        Public Property GatewayRequiredFields As New Dictionary(Of Gateway.Types, Gateway.Fields()) From {
            {Gateway.Types.AuthorizeNet, {
                Gateway.Fields.CardNumber,
                Gateway.Fields.CardExpMonth,
                Gateway.Fields.CardExpYear,
                Gateway.Fields.MerchantLogin,
                Gateway.Fields.MerchantPassword,
                Gateway.Fields.TransactionAmount
                }},
            {Gateway.Types.Square, {
                Gateway.Fields.MerchantLogin,
                Gateway.Fields.CardToken,
                Gateway.Fields.TransactionAmount
                }},
            {Gateway.Types.IntuitQuickBooks, {
                Gateway.Fields.CardNumber,
                Gateway.Fields.CardExpMonth,
                Gateway.Fields.CardExpYear,
                Gateway.Fields.CurrencyCode
                }}
        }

        ''' <summary>
        ''' Fields per gateway that go beyond the shared card and merchant inputs, such as Square's
        ''' idempotency key and location id; Authorize.Net gets an empty array rather than no entry,
        ''' so lookups for it do not throw.
        ''' </summary>
        Public Property GatewayRequiredSpecialFields As New Dictionary(Of Gateway.Types, Gateway.Fields()) From {
            {Gateway.Types.AuthorizeNet, {}},
            {Gateway.Types.Square, {
                Gateway.Fields.CardToken,
                Gateway.Fields.SquareIdempotencyKey,
                Gateway.Fields.SquareLocationId
                }},
            {Gateway.Types.IntuitQuickBooks, {
                Gateway.Fields.CurrencyCode
                }}
        }

        ''' <summary>
        ''' Fields stored encrypted in company settings. GetFieldValue and SaveFieldValue only touch
        ''' storage for fields listed here, and ClearFields blanks exactly these; Intuit lists none,
        ''' so none of its fields are stored and ClearFields writes nothing for it.
        ''' </summary>
        Public Property GatewayPersistentFields As New Dictionary(Of Gateway.Types, Gateway.Fields()) From {
            {Gateway.Types.AuthorizeNet, {
                Gateway.Fields.MerchantLogin,
                Gateway.Fields.MerchantPassword
                }},
            {Gateway.Types.Square, {
                Gateway.Fields.MerchantLogin,
                Gateway.Fields.SquareLocationId
                }},
            {Gateway.Types.IntuitQuickBooks, {
                }}
        }

        ''' <summary>
        ''' Whether each gateway authenticates with OAuth tokens; Authorize.Net instead relies on
        ''' the stored merchant login and password.
        ''' </summary>
        Public ReadOnly Property GatewayRequiresOAuth As New Dictionary(Of Gateway.Types, Boolean) From {
            {Gateway.Types.AuthorizeNet, False},
            {Gateway.Types.Square, True},
            {Gateway.Types.IntuitQuickBooks, True}
        }

        Private ReadOnly Property GatewayOAuthAccessTokens As New Dictionary(Of Gateway.Types, String) From {
            {Gateway.Types.AuthorizeNet, String.Empty},
            {Gateway.Types.Square, "<SQUARE_ACCESS_TOKEN>"},
            {Gateway.Types.IntuitQuickBooks, String.Empty}
        }

        ''' <summary>
        ''' OAuth client credentials per gateway, read by the authorization-code, refresh and revoke
        ''' requests below; entries for gateways without OAuth stay empty.
        ''' </summary>
        Private ReadOnly Property GatewayOAuthClientIDs As New Dictionary(Of Gateway.Types, String) From {
            {Gateway.Types.AuthorizeNet, String.Empty},
            {Gateway.Types.Square, "<SQUARE_CLIENT_ID>"},
            {Gateway.Types.IntuitQuickBooks, "<INTUIT_CLIENT_ID>"}
        }

        Private ReadOnly Property GatewayOAuthClientSecrets As New Dictionary(Of Gateway.Types, String) From {
            {Gateway.Types.AuthorizeNet, String.Empty},
            {Gateway.Types.Square, "<SQUARE_CLIENT_SECRET>"},
            {Gateway.Types.IntuitQuickBooks, "<INTUIT_CLIENT_SECRET>"}
        }

        ''' <summary>
        ''' GetWebClientBaseUrl compares a gateway's current access token with this table's entry to
        ''' decide whether REST requests go to the sandbox root.
        ''' </summary>
        Private ReadOnly Property GatewayOAuthTestAccessTokens As New Dictionary(Of Gateway.Types, String) From {
            {Gateway.Types.AuthorizeNet, String.Empty},
            {Gateway.Types.Square, "<SQUARE_SANDBOX_ACCESS_TOKEN>"},
            {Gateway.Types.IntuitQuickBooks, String.Empty}
        }

        Private ReadOnly Property GatewayOAuthTestClientIDs As New Dictionary(Of Gateway.Types, String) From {
            {Gateway.Types.AuthorizeNet, String.Empty},
            {Gateway.Types.Square, "<SQUARE_SANDBOX_CLIENT_ID>"},
            {Gateway.Types.IntuitQuickBooks, "<INTUIT_CLIENT_ID>"}
        }

        Private ReadOnly Property GatewayOAuthTestClientSecrets As New Dictionary(Of Gateway.Types, String) From {
            {Gateway.Types.AuthorizeNet, String.Empty},
            {Gateway.Types.Square, "<SQUARE_SANDBOX_CLIENT_SECRET>"},
            {Gateway.Types.IntuitQuickBooks, "<INTUIT_CLIENT_SECRET>"}
        }

        ''' <summary>
        ''' Space-separated scope list handed to the OAuth component as AuthorizationScope during
        ''' the authorization-code flow.
        ''' </summary>
        Private ReadOnly Property GatewayOAuthAuthorizationScope As New Dictionary(Of Gateway.Types, String) From {
            {Gateway.Types.AuthorizeNet, String.Empty},
            {Gateway.Types.Square, "MERCHANT_PROFILE_READ CUSTOMERS_READ CUSTOMERS_WRITE ORDERS_WRITE PAYMENTS_WRITE"},
            {Gateway.Types.IntuitQuickBooks, "com.intuit.quickbooks.payment"}
        }

#Region "Access Tokens"

        ''' <summary>
        ''' Extra parameters added to the authorization-code request; Square sends
        ''' grant_type=authorization_code, while the other gateways add nothing.
        ''' </summary>
        Private ReadOnly Property GatewayOAuthAccessTokenParameters As New Dictionary(Of Gateway.Types, List(Of KeyValuePair(Of String, String))) From {
            {Gateway.Types.AuthorizeNet, New List(Of KeyValuePair(Of String, String))},
            {Gateway.Types.Square, New List(Of KeyValuePair(Of String, String))({
                New KeyValuePair(Of String, String)("grant_type", "authorization_code")
                })},
            {Gateway.Types.IntuitQuickBooks, New List(Of KeyValuePair(Of String, String))}
        }

        ''' <summary>
        ''' Extra parameters that RequestOAuthRefresh adds to each refresh request, keyed the same
        ''' way; Authorize.Net gets none.
        ''' </summary>
        Private ReadOnly Property GatewayOAuthRefreshTokenParameters As New Dictionary(Of Gateway.Types, List(Of KeyValuePair(Of String, String))) From {
            {Gateway.Types.AuthorizeNet, New List(Of KeyValuePair(Of String, String))},
            {Gateway.Types.Square, New List(Of KeyValuePair(Of String, String))({
                New KeyValuePair(Of String, String)("grant_type", "refresh_token")
                })},
            {Gateway.Types.IntuitQuickBooks, New List(Of KeyValuePair(Of String, String))({
                New KeyValuePair(Of String, String)("grant_type", "authorization_code")
                })}
        }

#End Region '/ Access Tokens

        ''' <summary>
        ''' Return address given to the OAuth component after its local web server has been started
        ''' in the authorization-code flow.
        ''' </summary>
        Private ReadOnly Property GatewayOAuthRedirectUrls As New Dictionary(Of Gateway.Types, String) From {
            {Gateway.Types.AuthorizeNet, String.Empty},
            {Gateway.Types.Square, "https://www.app.example/"},
            {Gateway.Types.IntuitQuickBooks, "https://www.relay.example/oauth-relay/default.aspx"}
        }

        ''' <summary>
        ''' Production authorization, token and revoke endpoints; these three tables are the ones
        ''' the OAuth methods below read, whatever environment the gateway is in.
        ''' </summary>
        Public ReadOnly Property GatewayOAuthAuthUrls As New Dictionary(Of Gateway.Types, String) From {
            {Gateway.Types.AuthorizeNet, String.Empty},
            {Gateway.Types.Square, "https://connect.squareup.com/oauth2/authorize"},
            {Gateway.Types.IntuitQuickBooks, "https://appcenter.intuit.com/connect/oauth2"}
        }

        Public ReadOnly Property GatewayOAuthTokenUrls As New Dictionary(Of Gateway.Types, String) From {
            {Gateway.Types.AuthorizeNet, String.Empty},
            {Gateway.Types.Square, "https://connect.squareup.com/oauth2/token"},
            {Gateway.Types.IntuitQuickBooks, "https://oauth.platform.intuit.com/oauth2/v1/tokens/bearer"}
        }

        Public ReadOnly Property GatewayOAuthRevokeUrls As New Dictionary(Of Gateway.Types, String) From {
            {Gateway.Types.AuthorizeNet, String.Empty},
            {Gateway.Types.Square, "https://connect.squareup.com/oauth2/revoke"},
            {Gateway.Types.IntuitQuickBooks, "https://developer.api.intuit.com/v2/oauth2/tokens/revoke"}
        }

        Public ReadOnly Property GatewayOAuthTestAuthUrls As New Dictionary(Of Gateway.Types, String) From {
            {Gateway.Types.AuthorizeNet, String.Empty},
            {Gateway.Types.Square, "https://connect.squareupsandbox.com/oauth2/authorize"},
            {Gateway.Types.IntuitQuickBooks, "https://appcenter.intuit.com/connect/oauth2"}
        }

        Public ReadOnly Property GatewayOAuthTestTokenUrls As New Dictionary(Of Gateway.Types, String) From {
            {Gateway.Types.AuthorizeNet, String.Empty},
            {Gateway.Types.Square, "https://connect.squareupsandbox.com/oauth2/token"},
            {Gateway.Types.IntuitQuickBooks, "https://oauth.platform.intuit.com/oauth2/v1/tokens/bearer"}
        }

        Public ReadOnly Property GatewayOAuthTestRevokeUrls As New Dictionary(Of Gateway.Types, String) From {
            {Gateway.Types.AuthorizeNet, String.Empty},
            {Gateway.Types.Square, "https://connect.squareupsandbox.com/oauth2/revoke"},
            {Gateway.Types.IntuitQuickBooks, "https://developer.API.intuit.com/v2/oauth2/tokens/revoke"}
        }

        Public ReadOnly Property GatewayOAuthSandboxAuthUrls As New Dictionary(Of Gateway.Types, String) From {
            {Gateway.Types.AuthorizeNet, String.Empty},
            {Gateway.Types.Square, "https://connect.squareupsandbox.com/oauth2/authorize"},
            {Gateway.Types.IntuitQuickBooks, String.Empty}
        }

        Public ReadOnly Property GatewayOAuthSandboxTokenUrls As New Dictionary(Of Gateway.Types, String) From {
            {Gateway.Types.AuthorizeNet, String.Empty},
            {Gateway.Types.Square, "https://connect.squareupsandbox.com/oauth2/token"},
            {Gateway.Types.IntuitQuickBooks, String.Empty}
        }

        ''' <summary>
        ''' Sandbox REST roots chosen by GetWebClientBaseUrl when the access token matches the test
        ''' token. The Square entry ends in a slash, so relative paths such as locations resolve
        ''' beneath the versioned segment instead of replacing it.
        ''' </summary>
        Public ReadOnly Property GatewayTestUrls As New Dictionary(Of Gateway.Types, String) From {
            {Gateway.Types.AuthorizeNet, "https://test.authorize.net/gateway/transact.dll"},
            {Gateway.Types.Square, "https://connect.squareupsandbox.com/v2/"},
            {Gateway.Types.IntuitQuickBooks, "https://sandbox.api.intuit.com"}
        }

        ''' <summary>
        ''' Production REST roots, which GetWebClientBaseUrl uses in every other case, including
        ''' every gateway that does not use OAuth.
        ''' </summary>
        Public ReadOnly Property GatewayBaseUrls As New Dictionary(Of Gateway.Types, String) From {
            {Gateway.Types.AuthorizeNet, "https://authorize.net/gateway/transact.dll"},
            {Gateway.Types.Square, "https://connect.squareup.com/v2/"},
            {Gateway.Types.IntuitQuickBooks, "https://api.intuit.com"}
        }

        Public ReadOnly Property GatewayRedirectUrls As New Dictionary(Of Gateway.Types, String) From {
            {Gateway.Types.AuthorizeNet, String.Empty},
            {Gateway.Types.Square, "https://www.app.example/"},
            {Gateway.Types.IntuitQuickBooks, String.Empty}
        }

        Public ReadOnly Property GatewaySupportsTestMode As New Dictionary(Of Gateway.Types, Boolean) From {
            {Gateway.Types.AuthorizeNet, True},
            {Gateway.Types.Square, False},
            {Gateway.Types.IntuitQuickBooks, False}
        }

#End Region '/ Payment Gateway Settings

#Region "Type Conversion Methods"
        ''' <summary>
        ''' Maps an application Card to an InPay EPCard, with Nothing mapping to Nothing. Expiry and
        ''' number are copied, and CVVData is assigned only when present, so a card without one
        ''' leaves the EPCard's own default in place.
        ''' </summary>
        <Runtime.CompilerServices.Extension()>
        Public Function ToEPCard(value As Card) As EPCard
            If value Is Nothing Then
                Return Nothing
            Else
                Dim otInPayCard As New EPCard With {
                    .ExpMonth = value.ExpMonth,
                    .ExpYear = value.ExpYear,
                    .Number = value.Number.ToPlainTextString
                }
                If value.CVVData IsNot Nothing Then
                    otInPayCard.CVVData = value.CVVData
                End If
                Return otInPayCard
            End If
        End Function
        ''' <summary>
        ''' Reverse of ToEPCard. It picks the Card constructor with or without CVV data depending on
        ''' whether the EPCard carries one, and maps the InPay card type through ToCardType; Nothing
        ''' maps to Nothing.
        ''' </summary>
        Public Function ToCard(value As EPCard) As Card
            If value Is Nothing Then
                Return Nothing
            ElseIf value.CVVData IsNot Nothing Then
                Return New Card(value.Number.ToSecureString, value.ExpMonth, value.ExpYear, value.CVVData) With {
                    .Type = PaymentProcessorUtilities.ToCardType(value.CardType)
                }
            Else
                Return New Card(value.Number.ToSecureString, value.ExpMonth, value.ExpYear) With {
                    .Type = PaymentProcessorUtilities.ToCardType(value.CardType)
                }
            End If
        End Function
        ''' <summary>
        ''' Copies each InPay response field into the application's Response one to one; value must
        ''' not be Nothing, because it is dereferenced without a check.
        ''' </summary>
        <Runtime.CompilerServices.Extension()>
        Public Function ToResponse(value As EPResponse) As Response
            Return New Response With {
                .ApprovalCode = value.ApprovalCode,
                .Approved = value.Approved,
                .ApprovedAmount = value.ApprovedAmount,
                .AVSResult = value.AVSResult,
                .Code = value.Code,
                .CVVResult = value.CVVResult,
                .Data = value.Data,
                .ErrorCode = value.ErrorCode,
                .ErrorText = value.ErrorText,
                .InvoiceNumber = value.InvoiceNumber,
                .ProcessorCode = value.ProcessorCode,
                .Text = value.Text,
                .TransactionId = value.TransactionId
            }
        End Function
        ''' <summary>
        ''' Maps the application card type to the InPay enum; any value without its own case falls
        ''' back to ctUnknown.
        ''' </summary>
        Public Function ToTCardType(value As Card.Types) As TCardTypes
            Select Case value
                Case Card.Types.AMEX : Return TCardTypes.ctAMEX
                Case Card.Types.Diners : Return TCardTypes.ctDiners
                Case Card.Types.Discover : Return TCardTypes.ctDiscover
                Case Card.Types.JCB : Return TCardTypes.ctJCB
                Case Card.Types.Laser : Return TCardTypes.ctLaser
                Case Card.Types.Maestro : Return TCardTypes.ctMaestro
                Case Card.Types.MasterCard : Return TCardTypes.ctMasterCard
                Case Card.Types.Unknown : Return TCardTypes.ctUnknown
                Case Card.Types.Visa : Return TCardTypes.ctVisa
                Case Card.Types.VisaElectron : Return TCardTypes.ctVisaElectron
                Case Else : Return TCardTypes.ctUnknown
            End Select
        End Function
        ''' <summary>
        ''' Inverse of ToTCardType with the same Unknown fallback, so a round trip keeps every
        ''' listed card type.
        ''' </summary>
        <Runtime.CompilerServices.Extension()>
        Public Function ToCardType(value As TCardTypes) As Card.Types
            Select Case value
                Case TCardTypes.ctAMEX : Return Card.Types.AMEX
                Case TCardTypes.ctDiners : Return Card.Types.Diners
                Case TCardTypes.ctDiscover : Return Card.Types.Discover
                Case TCardTypes.ctJCB : Return Card.Types.JCB
                Case TCardTypes.ctLaser : Return Card.Types.Laser
                Case TCardTypes.ctMaestro : Return Card.Types.Maestro
                Case TCardTypes.ctMasterCard : Return Card.Types.MasterCard
                Case TCardTypes.ctUnknown : Return Card.Types.Unknown
                Case TCardTypes.ctVisa : Return Card.Types.Visa
                Case TCardTypes.ctVisaElectron : Return Card.Types.VisaElectron
                Case Else : Return Card.Types.Unknown
            End Select
        End Function
        ''' <summary>
        ''' Maps CVV presence to InPay; any value not listed becomes cvpNotProvided, the same result
        ''' as NotProvided itself.
        ''' </summary>
        Public Function ToCCCVVPresence(value As Card.CVVPresences) As CCCVVPresences
            Select Case value
                Case Card.CVVPresences.Illegible : Return CCCVVPresences.cvpIllegible
                Case Card.CVVPresences.NotOnCard : Return CCCVVPresences.cvpNotOnCard
                Case Card.CVVPresences.NotProvided : Return CCCVVPresences.cvpNotProvided
                Case Card.CVVPresences.Provided : Return CCCVVPresences.cvpProvided
                Case Else : Return CCCVVPresences.cvpNotProvided
            End Select
        End Function
        ''' <summary>
        ''' Inverse mapping, where unlisted InPay values are read as NotProvided.
        ''' </summary>
        <Runtime.CompilerServices.Extension()>
        Public Function ToCVVPresence(value As CCCVVPresences) As Card.CVVPresences
            Select Case value
                Case CCCVVPresences.cvpIllegible : Return Card.CVVPresences.Illegible
                Case CCCVVPresences.cvpNotOnCard : Return Card.CVVPresences.NotOnCard
                Case CCCVVPresences.cvpNotProvided : Return Card.CVVPresences.NotProvided
                Case CCCVVPresences.cvpProvided : Return Card.CVVPresences.Provided
                Case Else : Return Card.CVVPresences.NotProvided
            End Select
        End Function
        ''' <summary>
        ''' Translates the gateway type to the InPay gateway enum. A value outside the three cases
        ''' leaves otGateway at its default value, which is returned as is.
        ''' </summary>
        <Runtime.CompilerServices.Extension()>
        Public Function ToIChargeGateway(value As Gateway.Types) As IchargeGateways
            Dim otGateway As IchargeGateways
            Select Case value
                Case Gateway.Types.AuthorizeNet : otGateway = IchargeGateways.gwAuthorizeNet
                Case Gateway.Types.Square : otGateway = IchargeGateways.gwSquare
                Case Gateway.Types.IntuitQuickBooks : otGateway = IchargeGateways.gwIntuitQuickBooks
            End Select
            Return otGateway
        End Function
        ''' <summary>
        ''' Inverse of ToIChargeGateway for the three supported InPay gateways, with the same
        ''' default-value result for anything else.
        ''' </summary>
        Public Function ToGatewayType(value As IchargeGateways) As Gateway.Types
            Dim otGateway As Gateway.Types
            Select Case value
                Case IchargeGateways.gwAuthorizeNet : otGateway = Gateway.Types.AuthorizeNet
                Case IchargeGateways.gwSquare : otGateway = Gateway.Types.Square
                Case IchargeGateways.gwIntuitQuickBooks : otGateway = Gateway.Types.IntuitQuickBooks
            End Select
            Return otGateway
        End Function
        ''' <summary>
        ''' Splits a combined Gateway.Fields value into its members by testing every defined member
        ''' with HasFlag. A value combining two fields yields both, in the ascending order that
        ''' Enum.GetValues returns. Because HasFlag with a zero flag is always true, a member whose
        ''' value is zero would appear in every result.
        ''' </summary>
        Public Function ToEnumerable(value As Gateway.Fields) As IEnumerable(Of Gateway.Fields)
            Dim result As New List(Of Gateway.Fields)
            For Each field As [Enum] In [Enum].GetValues(GetType(Gateway.Fields))
                If value.HasFlag(field) Then
                    result.Add(CType(field, Gateway.Fields))
                End If
            Next
            Return result
        End Function
#End Region '/ Type Conversion Methods

#Region "Gateway Methods"

#Region "OAuth Methods"

        ''' <summary>
        ''' Obtains OAuth tokens and returns whether the gateway then reports valid OAuth state. On
        ''' the client, when an Oauth component is supplied, it runs the interactive
        ''' authorization-code flow. On the client without a component, and always on the server, it
        ''' falls back to RequestOAuthRefresh, whose exceptions propagate. Any other environment
        ''' throws InvalidOperationException, and a gateway that does not require OAuth returns
        ''' False before anything is touched.
        ''' </summary>
        Public Function RequestOAuthTokens(ByRef gateway As Gateway, Optional ByVal oauthClient As nsoftware.IPWorksAuth.Oauth = Nothing) As Boolean
            If Not gateway.RequiresOAuth Then Return False

            Dim redirectCode As String = String.Empty

            ' (if gateway environment is Client, try to get new tokens using auth code flow)
            Select Case gateway.Environment

                Case Environments.Client
                    If oauthClient IsNot Nothing Then
                        Try
                            ' Application profile with the authorization-code grant; the
                            ' component's web server is started below on a TCP port found free at
                            ' call time.
                            oauthClient.ClientProfile = nsoftware.IPWorksAuth.OauthClientProfiles.cpApplication
                            oauthClient.GrantType = nsoftware.IPWorksAuth.OauthGrantTypes.gtAuthorizationCode
                            oauthClient.ClientId = GatewayOAuthClientIDs(gateway.Type)
                            oauthClient.ClientSecret = GatewayOAuthClientSecrets(gateway.Type)
                            oauthClient.ServerAuthURL = GatewayOAuthAuthUrls(gateway.Type)
                            oauthClient.ServerTokenURL = GatewayOAuthTokenUrls(gateway.Type)
                            oauthClient.AuthorizationScope = GatewayOAuthAuthorizationScope(gateway.Type)
                            oauthClient.WebServerPort = Utility.GetFreeTcpPort()
                            oauthClient.Timeout = 300
                            ' The state parameter is the Base64 of the ASCII local listener
                            ' address built from WebServerPort, so it must be added after the port
                            ' is chosen; changing the port later would leave state naming the old
                            ' port.
                            oauthClient.AddParam("state", Convert.ToBase64String(Text.Encoding.ASCII.GetBytes("http://localhost:" & oauthClient.WebServerPort.ToString)))
                            ' Gateway-specific extras such as grant_type are added before the web
                            ' server starts and before authorization is requested.
                            GatewayOAuthAccessTokenParameters(gateway.Type).ToList.ForEach(Sub(kvp) oauthClient.AddParam(kvp.Key, kvp.Value))
                            oauthClient.StartWebServer()
                            ' ReturnURL is set only after StartWebServer. GetAuthorization then
                            ' completes the flow and leaves AccessToken and RefreshToken on the
                            ' component, and the next two lines copy them onto the gateway.
                            oauthClient.ReturnURL = GatewayOAuthRedirectUrls(gateway.Type)
                            oauthClient.GetAuthorization()
                            gateway.OAuthAccessToken = oauthClient.AccessToken
                            gateway.OAuthRefreshToken = oauthClient.RefreshToken

                            ' (get gateway specific data)
                            Select Case gateway.Type

                                ' This flow reads no Square-specific data and sets no Square
                                ' expiry dates.
                                Case Gateway.Types.Square

                                Case Gateway.Types.IntuitQuickBooks
                                    gateway.OAuthAccessTokenExpireDate = DateTime.UtcNow.AddHours(TimeSpan.FromSeconds(oauthClient.AccessTokenExp).Hours)
                                    ' The refresh token is given a fixed lifetime of 100 days from
                                    ' the current UTC time rather than a value from the response.
                                    gateway.OAuthRefreshTokenExpireDate = DateTime.UtcNow.AddDays(100)

                            End Select

                        Catch ex As Exception
                            ' A failure anywhere in the interactive flow is swallowed after
                            ' revoking, which clears the tokens and persistent fields, so the
                            ' caller learns the outcome only from the IsOAuthValid result.
                            RequestOAuthRevoke(gateway)
                        End Try
                    Else
                        Try
                            ' Without an Oauth component the client cannot run the interactive
                            ' flow, so it only tries the stored refresh token.
                            RequestOAuthRefresh(gateway)
                        Catch ex As Exception
                            Throw ex
                        End Try
                    End If

                Case Environments.Server
                    Try
                        RequestOAuthRefresh(gateway)
                    Catch ex As Exception
                        Throw ex
                    End Try

                Case Else
                    Throw New InvalidOperationException("RequestAuthTokens must be called in either a Client or Server gateway environment.")
            End Select

            ' The result reflects the gateway's state after whichever path ran, not whether any
            ' request was sent.
            Return gateway.IsOAuthValid
        End Function

        ''' <summary>
        ''' Exchanges the stored refresh token for new tokens through a fresh Oauth component and
        ''' writes them back onto the gateway. It returns False without a request when OAuth is not
        ''' required or no refresh token is held. An InPayOAuthException from the token endpoint
        ''' revokes and clears the gateway; other exceptions propagate. The Square helpers call this
        ''' before each API request whenever IsOAuthValid is false.
        ''' </summary>
        Public Function RequestOAuthRefresh(ByRef gateway As Gateway) As Boolean
            If Not gateway.RequiresOAuth OrElse Not gateway.HasOAuthRefreshToken Then Return False

            ' (try to get new tokens using refresh token flow)
            Dim otOAuthClient As New Oauth With {
                .RuntimeLicense = PaymentProcessorUtilities.RuntimeLic
            }
            ' Client runs use the application profile and every other environment uses the browser
            ' profile; GetAuthorization is then called with RefreshToken set.
            If gateway.Environment = Environments.Client Then
                otOAuthClient.ClientProfile = OauthClientProfiles.cpApplication
            Else
                otOAuthClient.ClientProfile = OauthClientProfiles.cpBrowser
            End If
            otOAuthClient.ClientId = GatewayOAuthClientIDs(gateway.Type)
            otOAuthClient.ClientSecret = GatewayOAuthClientSecrets(gateway.Type)
            otOAuthClient.ServerAuthURL = GatewayOAuthAuthUrls(gateway.Type)
            otOAuthClient.ServerTokenURL = GatewayOAuthTokenUrls(gateway.Type)
            otOAuthClient.RefreshToken = gateway.OAuthRefreshToken
            ' Gateway-specific extras from GatewayOAuthRefreshTokenParameters are added before the
            ' request is sent.
            GatewayOAuthRefreshTokenParameters(gateway.Type).ToList.ForEach(Sub(kvp) otOAuthClient.AddParam(kvp.Key, kvp.Value))

            Try
                ' (get tokens from service)
                otOAuthClient.GetAuthorization()
                ' TransferredData holds the raw body returned by the token endpoint; an empty body
                ' leaves the gateway unchanged.
                Dim tjTokenResponse As String = otOAuthClient.TransferredData
                If tjTokenResponse.Length > 0 Then
                    ' JObject.Parse throws on a body that is not a JSON object, and only
                    ' InPayOAuthException is caught below, so that exception reaches the caller.
                    Dim jAuthTokens As JObject = JObject.Parse(tjTokenResponse)
                    If jAuthTokens IsNot Nothing Then
                        ' (extract tokens)
                        Select Case gateway.Type

                            Case Gateway.Types.Square
                                ' Square tokens are accepted only when token_type is exactly
                                ' bearer. String.Equals compares ordinally, so Option Compare Text
                                ' does not apply and Bearer would be skipped.
                                If jAuthTokens("token_type")?.ToString.Equals("bearer") Then
                                    gateway.OAuthAccessToken = jAuthTokens("access_token")?.ToString
                                    gateway.OAuthRefreshToken = jAuthTokens("refresh_token")?.ToString
                                    ' expires_at is parsed with CDate, which follows the current
                                    ' culture's date rules.
                                    gateway.OAuthAccessTokenExpireDate = CDate(jAuthTokens("expires_at")?.ToString)

                                    ' (get gateway specific data)
                                    Select Case gateway.Type
                                        ' Square returns the merchant id along with the tokens. It
                                        ' is stored as the persistent MerchantLogin field, which
                                        ' SaveFieldValue writes only when it differs from the
                                        ' stored value.
                                        Case Gateway.Types.Square
                                            ' (get user's Square merchant ID)
                                            SaveFieldValue(gateway, Gateway.Fields.MerchantLogin, jAuthTokens("merchant_id")?.ToString)
                                    End Select
                                End If

                            Case Gateway.Types.IntuitQuickBooks
                                ' Intuit tokens are accepted whenever access_token is present. The
                                ' JToken values convert implicitly to String, and the refresh
                                ' token again gets a fixed 100-day lifetime.
                                If jAuthTokens.ContainsKey("access_token") Then
                                    gateway.OAuthAccessToken = jAuthTokens("access_token")
                                    gateway.OAuthRefreshToken = jAuthTokens("refresh_token")
                                    gateway.OAuthAccessTokenExpireDate = DateTime.UtcNow.AddHours(TimeSpan.FromSeconds(jAuthTokens("expires_in")).Hours)
                                    gateway.OAuthRefreshTokenExpireDate = DateTime.UtcNow.AddDays(100)
                                End If

                        End Select
                    End If
                End If

            Catch ex As InPayOAuthException
                ' (reset tokens)
                RequestOAuthRevoke(gateway)
            End Try

            Return gateway.IsOAuthValid
        End Function

        ''' <summary>
        ''' Asks the revoke endpoint to revoke the current access token, then clears the gateway's
        ''' tokens and persistent fields in the Finally block, even when the request throws. A
        ''' WebException is absorbed and yields False; other exceptions, such as a reply that is not
        ''' JSON, propagate after the clearing. Square success is read from the success flag in the
        ''' reply, while for Intuit any reply without a WebException counts as revoked.
        ''' </summary>
        Public Function RequestOAuthRevoke(ByRef gateway As Gateway) As Boolean
            If Not gateway.RequiresOAuth Then Return False

            Dim revoked As Boolean
            Using wc As New WebClient
                ' (set revoke url)
                wc.BaseAddress = GatewayOAuthRevokeUrls(gateway.Type)

                ' (prepare revoke request)
                Dim jRevokeRequest As New JObject
                Select Case gateway.Type

                    Case Gateway.Types.Square
                        ' Square authenticates the revoke call with the client secret under the
                        ' Client scheme and names the token and the client id in the JSON body.
                        wc.Headers.Add("Authorization", String.Format("Client {0}", GatewayOAuthClientSecrets(gateway.Type)))
                        wc.Headers.Add("Content-Type", "application/json")
                        With jRevokeRequest
                            .Add(New JProperty("access_token", gateway.OAuthAccessToken))
                            .Add(New JProperty("client_id", GatewayOAuthClientIDs(gateway.Type)))
                        End With

                    Case Gateway.Types.IntuitQuickBooks
                        ' (set authorization header - base64 encoded client Id and secret, pass access token in the request body)
                        Dim AuthString As String = Convert.ToBase64String(Text.Encoding.ASCII.GetBytes(String.Format("{0}:{1}", GatewayOAuthClientIDs(gateway.Type), GatewayOAuthClientSecrets(gateway.Type))))
                        wc.Headers.Add("Authorization", "Basic " & AuthString)
                        wc.Headers.Add("Content-Type", "application/json")
                        With jRevokeRequest
                            .Add(New JProperty("token", gateway.OAuthAccessToken))
                        End With

                End Select

                ' UploadString with an empty address posts the JSON to BaseAddress itself, since
                ' WebClient uploads with POST by default.
                Try
                    ' (revoke tokens)
                    Dim tjRevokeResponse As String = wc.UploadString(String.Empty, jRevokeRequest.ToString)

                    ' (read revoke response)
                    Select Case gateway.Type

                        Case Gateway.Types.Square
                            ' An empty or missing reply leaves revoked False, and TryParse also
                            ' leaves it False when success is absent or is not a Boolean.
                            If tjRevokeResponse?.Length > 0 Then
                                Dim jRevokeResponse As JObject = JObject.Parse(tjRevokeResponse)
                                If jRevokeResponse IsNot Nothing Then Boolean.TryParse(jRevokeResponse("success")?.ToString, revoked)
                            End If

                        Case Gateway.Types.IntuitQuickBooks
                            revoked = True

                    End Select

                Catch ex As WebException
                Finally
                    ' (clear current fields)
                    ClearFields(gateway)
                End Try

            End Using

            ' Both conditions are needed: a reported success does not count if the gateway still
            ' reports valid OAuth state after ClearFields.
            Return revoked AndAlso Not gateway.IsOAuthValid
        End Function

#End Region '/ OAuth Methods

#Region "Field Value Methods"

        ''' <summary>
        ''' Returns a field's value for the gateway. Persistent fields are read from company
        ''' settings and decrypted, and a few non-persistent fields get values generated at runtime.
        ''' The setting key is the gateway type name followed by the field name, so Square and
        ''' MerchantLogin give SquareMerchantLogin. Every other combination, including unknown
        ''' environments, returns an empty string.
        ''' </summary>
        <Runtime.CompilerServices.Extension()>
        Public Function GetFieldValue(ByRef gateway As Gateway, ByVal field As Gateway.Fields) As String
            ' (get encrypted values for gateway/field stored in database, return decrypted value)
            If GatewayPersistentFields(gateway.Type).Contains(field) Then
                Select Case gateway.Environment
                    ' Client reads go through CompanySettings and server reads go through
                    ' ServerDataAccess with the local connection string. Both decrypt with the
                    ' same key that SaveFieldValue encrypts with, so changing either side makes
                    ' stored values unreadable.
                    Case Environments.Client : Return Crypto.DecryptAES(CompanySettings.LoadSetting(gateway.Type.ToString & field.ToString), "<SETTINGS_ENCRYPTION_KEY>")
                    Case Environments.Server : Return Crypto.DecryptAES(ServerDataAccess.CompanySettings.LoadSetting(gateway.Type.ToString & field.ToString, Properties.LocalDataConnectionString, False), "<SETTINGS_ENCRYPTION_KEY>")
                    Case Else ' n/a
                End Select

            Else
                ' (get runtime generated values, if applicable)
                Select Case gateway.Type
                    Case Gateway.Types.Square
                        Select Case field
                            ' A new GUID is returned on every call, so each read of the
                            ' idempotency key gives a different value; a caller that needs the
                            ' same key twice must keep the first result.
                            Case Gateway.Fields.SquareIdempotencyKey : Return Guid.NewGuid.ToString
                        End Select

                    Case Gateway.Types.IntuitQuickBooks
                        Select Case field
                            ' Intuit transaction ids are likewise a fresh GUID on every call.
                            Case Gateway.Fields.TransactionId : Return Guid.NewGuid.ToString
                            ' The currency code comes from the region of the current UI culture,
                            ' so en-US gives USD.
                            Case Gateway.Fields.CurrencyCode : Return New RegionInfo(CultureInfo.CurrentUICulture.LCID).ISOCurrencySymbol
                        End Select

                End Select
            End If

            Return String.Empty
        End Function

        ''' <summary>
        ''' Encrypts and stores a persistent field, and skips both non-persistent fields and values
        ''' equal to the stored one. The check first reads and decrypts the current setting. Under
        ''' Option Compare Text that comparison ignores letter case, so a value that differs only in
        ''' case is not written. Writes go to the same key and store that GetFieldValue reads; other
        ''' environments write nothing.
        ''' </summary>
        Public Sub SaveFieldValue(ByRef gateway As Gateway, ByVal field As Gateway.Fields, ByVal value As String)
            ' (save encrypted field value to database)
            If GatewayPersistentFields(gateway.Type).Contains(field) Then
                If GetFieldValue(gateway, field) <> value Then
                    Dim encryptedValue As String = Crypto.EncryptAES(value, "<SETTINGS_ENCRYPTION_KEY>")
                    Select Case gateway.Environment
                        Case Environments.Client : CompanySettings.SaveSetting(gateway.Type.ToString & field.ToString, encryptedValue, False)
                        Case Environments.Server : ServerDataAccess.CompanySettings.SaveSetting(gateway.Type.ToString & field.ToString, encryptedValue, Properties.LocalDataConnectionString, False)
                        Case Else ' n/a
                    End Select
                End If
            End If
        End Sub

        ''' <summary>
        ''' Empties the gateway's in-memory OAuth tokens and expiry dates when it uses OAuth, then
        ''' writes an empty string to every persistent field for its type. SaveFieldValue skips any
        ''' field whose stored value already decrypts to empty.
        ''' </summary>
        Public Sub ClearFields(ByRef gateway As Gateway)
            ' (clear the settings in the database that are specific to this gateway type)
            If gateway.RequiresOAuth Then
                gateway.OAuthAccessToken = String.Empty
                gateway.OAuthRefreshToken = String.Empty
                gateway.OAuthAccessTokenExpireDate = Nothing
                gateway.OAuthRefreshTokenExpireDate = Nothing
            End If

            For Each field In GatewayPersistentFields(gateway.Type)
                SaveFieldValue(gateway, field, String.Empty)
            Next
        End Sub

#End Region '/ Field Value Methods

#Region "Transaction Methods"

        ''' <summary>
        ''' Checks that the gateway's stored settings work and reports any problem by throwing an
        ''' Exception with a readable message; a Nothing gateway returns silently. Authorize.Net and
        ''' Intuit process a 1.00 dummy transaction and require approval. Square only checks that it
        ''' is authenticated, that the merchant id and location are stored, and that at least one
        ''' card-capable location can be fetched, and it never processes its prepared transaction.
        ''' The optional username and password reach only the Authorize.Net transaction.
        ''' </summary>
        Public Sub TestConnection(ByRef gateway As Gateway, Optional ByVal username As String = Nothing, Optional ByVal password As String = Nothing)
            If gateway Is Nothing Then Return

            Try
                gateway.TestMode = False

                ' (get dummy customer data from the CRM account, if no customer or transaction is included in the payment request then the gateway will just test the connection details)
                Dim otDummyCustomer As Customer = (New Customers).GetCustomer(New Guid("bf49c3d8-b3dc-48a0-8f58-60562e50d692"))

                ' (process transaction to test connection)
                Dim otDummyCard As Card
                Dim otDummyTransaction As New Transaction(gateway, Nothing)
                Dim otResponse As Response
                Select Case gateway.Type

                    Case Gateway.Types.AuthorizeNet
                        ' The dummy card expires in the current UTC month and year and carries CVV
                        ' 123.
                        otDummyCard = New Card("4444333322221111".ToSecureString, DateTime.UtcNow.Month, DateTime.UtcNow.Year, 123)

                        ' (prepare payment request)
                        With otDummyTransaction
                            .Card = otDummyCard
                            .InvoiceNumber = "1234"
                            .TransactionAmount = "$1.00"
                        End With

                        ' (use merchant credentials to validate gateway settings)
                        If String.IsNullOrWhiteSpace(GetFieldValue(gateway, Gateway.Fields.MerchantLogin)) Then
                            Throw New Exception("Authorize.NET username not found. Please enter a valid username and try again.")
                        ElseIf String.IsNullOrWhiteSpace(GetFieldValue(gateway, Gateway.Fields.MerchantPassword)) Then
                            Throw New Exception("Authorize.NET password not found. Please enter a valid password and try again.")
                        End If

                        ' Stored credentials are checked first, so a missing login or password
                        ' fails with a specific message instead of a gateway error; the
                        ' transaction then receives the username and password arguments as given.
                        otResponse = otDummyTransaction.Process(username, password)

                        ' (evaluate response, abort if failed)
                        If Not otResponse.Approved Then
                            ' A decline becomes an exception that carries the gateway's text and
                            ' code, so text Declined with code 2 gives Declined (Code 2).
                            Throw New Exception(String.Format("{0} (Code {1})", otResponse.Text, otResponse.Code))
                        End If

                    Case Gateway.Types.Square
                        ' (make sure gateway has been authenticated)
                        If Not gateway.IsOAuthValid Then Throw New Exception("Not logged in.")

                        otDummyCard = New Card("4111111111111111".ToSecureString, DateTime.UtcNow.Month, DateTime.UtcNow.Year, 123)

                        ' (prepare payment request)
                        With otDummyTransaction
                            .Card = otDummyCard
                            .InvoiceNumber = "1234"
                            .TransactionAmount = "$1.00"
                        End With

                        ' (use merchant credentials to validate gateway settings)
                        If String.IsNullOrWhiteSpace(GetFieldValue(gateway, Gateway.Fields.MerchantLogin)) Then
                            Throw New Exception("Square merchant ID not found. Please log-in and try again.")
                        ElseIf String.IsNullOrWhiteSpace(GetFieldValue(gateway, Gateway.Fields.SquareLocationId)) Then
                            Throw New Exception("Square location not found. Select a valid location and try again.")
                        End If

                        ' (get square locations)
                        Dim sqLocations As List(Of Tuple(Of String, String)) = GetSquareLocations(gateway)
                        ' GetSquareLocations returns an empty list when the request fails or no
                        ' active card-processing location exists, and Nothing only for a
                        ' non-Square or non-OAuth gateway; both count as failure here.
                        If sqLocations Is Nothing OrElse sqLocations.Count = 0 Then
                            Throw New Exception("Square locations could not be retrieved. Please log-in and try again.")
                        End If

                    Case Gateway.Types.IntuitQuickBooks
                        ' (make sure gateway has been authenticated)
                        If Not gateway.IsOAuthValid Then Throw New Exception("Not logged in.")

                        ' (use test tokens to process a test transaction)
                        otDummyCard = New Card("4112344112344113".ToSecureString, DateTime.UtcNow.Month, DateTime.UtcNow.Year, 123)

                        ' (prepare payment request)
                        With otDummyTransaction
                            .Card = otDummyCard
                            .InvoiceNumber = "1234"
                            .TransactionAmount = "$1.00"
                        End With

                        ' (validate gateway settings)
                        If String.IsNullOrWhiteSpace(gateway.OAuthAccessToken) Then
                            Throw New Exception("You are not logged into Intuit QuickBooks Payments. Please log-in and try again.")
                        End If

                        ' Intuit relies on the gateway's OAuth token, so no username or password
                        ' is passed.
                        otResponse = otDummyTransaction.Process(Nothing, Nothing)

                        ' (evaluate response, abort if failed)
                        If Not otResponse.Approved Then
                            Throw New Exception(String.Format("{0} (Code {1})", otResponse.Text, otResponse.Code))
                        End If

                End Select

            Catch ex As Exception
                Throw ex

            Finally
                gateway.TestMode = False

            End Try

        End Sub

        ''' <summary>
        ''' Chooses the REST root for the gateway. An OAuth gateway whose current access token
        ''' equals its entry in GatewayOAuthTestAccessTokens, compared without case under Option
        ''' Compare Text, goes to GatewayTestUrls; every other gateway goes to GatewayBaseUrls. The
        ''' Square helpers set the result as WebClient.BaseAddress before appending relative paths.
        ''' </summary>
        Public Function GetWebClientBaseUrl(ByRef gateway As Gateway) As String
            ' (get base api url for gateway)
            If gateway.RequiresOAuth Then
                If gateway.OAuthAccessToken = GatewayOAuthTestAccessTokens(gateway.Type) Then
                    Return GatewayTestUrls(gateway.Type)
                Else
                    Return GatewayBaseUrls(gateway.Type)
                End If
            Else
                Return GatewayBaseUrls(gateway.Type)
            End If
        End Function

        ''' <summary>
        ''' Parses a currency-formatted amount with the current UI culture and rewrites it in the
        ''' form each gateway expects; text that does not parse throws FormatException, and Nothing
        ''' fails at Trim. With a culture whose currency symbol is $, the input $12.5 parses as
        ''' 12.5, which gives 12.50 for Authorize.Net and Intuit and 1250 for Square.
        ''' </summary>
        <Runtime.CompilerServices.Extension()>
        Public Function FormatTransactionAmount(ByRef gateway As Gateway, ByVal transactionAmountString As String) As String
            Dim result As String = transactionAmountString.Trim

            Dim result_decimal As Decimal
            If Decimal.TryParse(result, Globalization.NumberStyles.Currency, CultureInfo.CurrentUICulture, result_decimal) Then
                ' (format value according to gateway type)
                Select Case gateway.Type

                    Case Gateway.Types.AuthorizeNet
                        ' (transaction amount format: 2 decimal places, unformatted)
                        result = result_decimal.ToString("F2", CultureInfo.InvariantCulture)

                    ' Square amounts are in the smallest unit: formatting to two decimals and
                    ' removing the point turns 1.00 into 100 and 0.05 into 005, which a later CInt
                    ' reads as 5.
                    Case Gateway.Types.Square
                        ' (transaction amounts represent smallest denomination, for USD they involve cent values)
                        result = result_decimal.ToString("F2", CultureInfo.InvariantCulture).Replace(".", "")

                    Case Gateway.Types.IntuitQuickBooks
                        ' (transaction amount format: 2 decimal places, unformatted)
                        result = result_decimal.ToString("F2", CultureInfo.InvariantCulture)

                End Select
            Else
                Throw New FormatException("Transaction amount was incorrectly formatted.")
            End If

            Return result
        End Function

#End Region '/ Transaction Methods

#Region "Square Methods"

        ''' <summary>
        ''' Fetches the merchant's Square locations and returns (name, id) pairs for those that are
        ''' active and can process credit cards. Tokens are refreshed first when not valid. If they
        ''' are still not valid, or the request throws a WebException, no reply is read and an empty
        ''' list is returned. Nothing is returned only for gateways that are not Square or do not
        ''' use OAuth.
        ''' </summary>
        Public Function GetSquareLocations(ByRef gateway As Gateway) As List(Of Tuple(Of String, String))
            If Not gateway.RequiresOAuth OrElse gateway.Type <> Gateway.Types.Square Then Return Nothing

            Dim wc As New WebClient
            Dim locationList As String = Nothing

            ' (get gateway web client url)
            wc.BaseAddress = GetWebClientBaseUrl(gateway)

            ' (prepare square locations request)
            wc.Headers.Add("Authorization", String.Format("Bearer {0}", gateway.OAuthAccessToken))
            wc.Headers.Add("Content-Type", "application/json")

            Try
                ' (get square locations)
                If Not gateway.IsOAuthValid Then RequestOAuthRefresh(gateway)
                If gateway.IsOAuthValid Then
                    ' The header is set again after the possible refresh, because
                    ' RequestOAuthRefresh may have replaced the access token that was placed in
                    ' the header above.
                    wc.Headers("Authorization") = String.Format("Bearer {0}", gateway.OAuthAccessToken)
                    locationList = wc.DownloadString("locations")
                End If

            Catch ex As WebException
                ' A WebException, including an Unauthorized reply, is absorbed here, which leaves
                ' locationList Nothing, so an empty list is returned.
                If TryCast(ex.Response, HttpWebResponse)?.StatusCode = HttpStatusCode.Unauthorized Then
                    ' (square: invalid authorization, trigger logout)
                    ' n/a
                End If

            End Try

            ' (read square locations)
            Dim availableLocations As New List(Of Tuple(Of String, String))
            ' A reply without a locations array also yields the empty list.
            If locationList?.Length > 0 Then
                Dim jLocationList As JObject = JObject.Parse(locationList)
                If jLocationList("locations") IsNot Nothing Then
                    For Each location In JArray.Parse(jLocationList("locations")?.ToString)
                        ' (skip inactive locations)
                        If location("status")?.ToString.Equals("ACTIVE") Then
                            ' Status must equal ACTIVE exactly, because Equals is ordinal here.
                            ' Capabilities may be missing, and the <> Nothing test also skips an
                            ' empty string, because VB compares Nothing as an empty string.
                            Dim capabilitiesArray As String = location("capabilities")?.ToString
                            If capabilitiesArray <> Nothing Then
                                For Each capability In JArray.Parse(capabilitiesArray)
                                    ' (store only locations that can process credit cards)
                                    If capability?.ToString.Equals("CREDIT_CARD_PROCESSING", StringComparison.InvariantCultureIgnoreCase) Then
                                        availableLocations.Add(New Tuple(Of String, String)(location("name"), location("id")))
                                        ' Exit For stops at the first matching capability, so each
                                        ' location is added at most once; an active location
                                        ' listing CREDIT_CARD_PROCESSING yields one tuple with
                                        ' Item1 as its name and Item2 as its id.
                                        Exit For
                                    End If
                                Next
                            End If
                        End If
                    Next
                End If
            End If

            Return availableLocations
        End Function

        ''' <summary>
        ''' Finds the Square customer that corresponds to the application customer by listing Square
        ''' customers. A customer matches on email, company name, or a reference_id equal to the
        ''' customer's ID, each trimmed and compared without case. A Square customer missing one of
        ''' those fields simply fails that test, because the null-conditional chain yields Nothing
        ''' and If(..., False) turns it into False. No match, a failed request or invalid tokens
        ''' give Nothing.
        ''' </summary>
        Public Function GetSquareCustomerId(ByRef gateway As Gateway, otCustomer As Customer) As String
            ' (customer details are propagated in Customer object)
            If Not gateway.RequiresOAuth OrElse gateway.Type <> Gateway.Types.Square OrElse otCustomer Is Nothing Then Return Nothing

            Dim wc As New WebClient
            Dim returnedCustomers As String = Nothing

            ' (get gateway web client url)
            wc.BaseAddress = GetWebClientBaseUrl(gateway)

            ' (prepare square customers request)
            wc.Headers.Add("Authorization", String.Format("Bearer {0}", gateway.OAuthAccessToken))
            wc.Headers.Add("Content-Type", "application/json")

            Try
                ' (search existing square customers)
                If Not gateway.IsOAuthValid Then RequestOAuthRefresh(gateway)
                If gateway.IsOAuthValid Then
                    returnedCustomers = wc.DownloadString("customers")
                End If

            Catch ex As WebException
                If CType(ex.Response, HttpWebResponse).StatusCode = HttpStatusCode.Unauthorized Then
                    ' (square: invalid authorization, trigger logout)
                    ' n/a
                End If

            End Try

            ' (read square customers)
            Dim validCustomers As New List(Of String)
            If returnedCustomers?.Length > 0 Then
                Dim jReturnedCustomers As JObject = JObject.Parse(returnedCustomers)
                If jReturnedCustomers("customers") IsNot Nothing Then
                    For Each customer In JArray.Parse(jReturnedCustomers("customers")?.ToString)
                        ' (match on email address, company name or reference id)
                        Dim isMatch As Boolean =
                            If(customer("email_address")?.ToString.Trim.Equals(otCustomer.Email.Trim, StringComparison.InvariantCultureIgnoreCase), False) OrElse
                            If(customer("company_name")?.ToString.Trim.Equals(otCustomer.Company.Trim, StringComparison.InvariantCultureIgnoreCase), False) OrElse
                            If(customer("reference_id")?.ToString.Trim.Equals(otCustomer.ID.ToString.Trim, StringComparison.InvariantCultureIgnoreCase), False)

                        ' (select first valid customer)
                        If isMatch Then
                            ' Matches are collected in reply order, and FirstOrDefault picks the
                            ' first one, or Nothing when the list is empty.
                            validCustomers.Add(customer("id").ToString)
                        End If
                    Next
                End If
            End If

            ' (return selected customer id)
            Return validCustomers.FirstOrDefault
        End Function

        ''' <summary>
        ''' Retrieves one Square customer by id and returns its customer object. The guard returns
        ''' Nothing for non-Square or non-OAuth gateways and for blank ids. Past the guard the
        ''' result is never Nothing: a failed request, invalid tokens or a reply without customer
        ''' all return an empty JObject, which callers see as a customer without cards.
        ''' </summary>
        Public Function GetSquareCustomer(ByRef gateway As Gateway, sqCustomerId As String) As JObject
            If Not gateway.RequiresOAuth OrElse gateway.Type <> Gateway.Types.Square OrElse String.IsNullOrWhiteSpace(sqCustomerId) Then Return Nothing

            Dim wc As New WebClient
            Dim returnedCustomer As String = Nothing

            ' (get gateway web client url)
            wc.BaseAddress = GetWebClientBaseUrl(gateway)

            ' (prepare square customers/:id request)
            wc.Headers.Add("Authorization", String.Format("Bearer {0}", gateway.OAuthAccessToken))
            wc.Headers.Add("Content-Type", "application/json")

            Try
                ' (retrieve specified customer by id)
                If Not gateway.IsOAuthValid Then RequestOAuthRefresh(gateway)
                If gateway.IsOAuthValid Then
                    returnedCustomer = wc.DownloadString(String.Format("customers/{0}", sqCustomerId))
                End If

            Catch ex As WebException
                If CType(ex.Response, HttpWebResponse).StatusCode = HttpStatusCode.Unauthorized Then
                    ' (square: invalid authorization, trigger logout)
                    ' n/a
                End If

            End Try

            ' (read square customer data)
            Dim sqCustomer As JObject = New JObject
            If returnedCustomer?.Length > 0 Then
                Dim jReturnedCustomer As JObject = JObject.Parse(returnedCustomer)
                If jReturnedCustomer("customer") IsNot Nothing Then
                    sqCustomer = jReturnedCustomer("customer")
                End If
            End If

            ' (return selected customer)
            Return sqCustomer
        End Function

        ''' <summary>
        ''' Convenience overload that resolves the Square customer id from the application customer
        ''' and delegates; when no Square customer matches, the delegate's blank-id guard returns
        ''' Nothing.
        ''' </summary>
        Public Function GetSquareCustomerCardId(ByRef gateway As Gateway, otCustomer As Customer, otCard As Card) As String
            If Not gateway.RequiresOAuth OrElse gateway.Type <> Gateway.Types.Square OrElse otCustomer Is Nothing OrElse otCard Is Nothing Then Return Nothing

            ' (get customer's SQ Customer Id)
            Dim customerId As String = GetSquareCustomerId(gateway, otCustomer)

            ' (get customer's card Id)
            Return GetSquareCustomerCardId(gateway, customerId, otCard)
        End Function

        ''' <summary>
        ''' Looks for a card already saved on the Square customer with the same last four digits and
        ''' expiry as otCard, and returns its Square card id. Only the last four characters of the
        ''' plain-text number are kept, and Math.Max lets a number shorter than four characters be
        ''' used whole. No match returns an empty string rather than Nothing.
        ''' </summary>
        Public Function GetSquareCustomerCardId(ByRef gateway As Gateway, sqCustomerId As String, otCard As Card) As String
            If Not gateway.RequiresOAuth OrElse gateway.Type <> Gateway.Types.Square OrElse String.IsNullOrWhiteSpace(sqCustomerId) OrElse otCard Is Nothing Then Return Nothing

            ' (select existing card id)
            Dim last4 As String = otCard.Number.ToPlainTextString.Substring(Math.Max(0, otCard.Number.ToPlainTextString.Length - 4))
            Dim expMonth As Integer = otCard.ExpMonth
            Dim expYear As Integer = otCard.ExpYear
            Dim cardIdMatch As String = String.Empty
            Dim sqCustomer As JObject = GetSquareCustomer(gateway, sqCustomerId)
            If sqCustomer IsNot Nothing Then
                If sqCustomer("cards") IsNot Nothing Then
                    Dim sqCards As JArray = JArray.Parse(sqCustomer("cards"))
                    For Each sqCard As JToken In sqCards
                        ' (search for existing card)
                        Dim cardId_ As String = sqCard("id")?.ToString
                        Dim last4_ As String = sqCard("last_4")?.ToString
                        Dim expMonth_ As String = sqCard("exp_month")?.ToString
                        Dim expYear_ As String = sqCard("exp_year")?.ToString

                        ' (compare card information to validate selected card)
                        If last4_ = last4 AndAlso expMonth_ = expMonth AndAlso expYear_ = expYear Then
                            ' The last four digits compare as text under Option Compare Text. The
                            ' expiry strings are compared with Integer fields, so VB converts the
                            ' text to a number, and exp_month text 7 equals ExpMonth 7. The first
                            ' matching card wins.
                            cardIdMatch = cardId_
                            Exit For
                        End If
                    Next
                End If
            End If

            ' (return encrypted token id)
            Return cardIdMatch
        End Function

        ''' <summary>
        ''' Creates a Square customer from the application customer's name, email, address, phone,
        ''' ID and comments, and returns the new Square customer id, or Nothing when tokens stay
        ''' invalid or the reply lacks customer.id. The customer's ID is sent as reference_id, one
        ''' of the keys GetSquareCustomerId later matches on.
        ''' </summary>
        Public Function CreateSquareCustomer(ByRef gateway As Gateway, otCustomer As Customer) As String
            ' (customer details are propagated in Customer object)
            If Not gateway.RequiresOAuth OrElse gateway.Type <> Gateway.Types.Square OrElse otCustomer Is Nothing Then Return Nothing

            Dim wc As New WebClient

            ' (get gateway web client url)
            wc.BaseAddress = GetWebClientBaseUrl(gateway)

            ' (prepare square customers create request)
            wc.Headers.Add("Authorization", String.Format("Bearer {0}", gateway.OAuthAccessToken))
            wc.Headers.Add("Content-Type", "application/json")

            ' (prepare square customer request data)
            Dim firstName As String = otCustomer.Name.Split(" "c).FirstOrDefault
            Dim lastName As String = If(otCustomer.Name.Split(" "c).Count > 1, otCustomer.Name.Split(" "c).LastOrDefault, String.Empty)

            Dim lineItem_name As _
                New JProperty("given_name", firstName)
            Dim lineItem_familyName As _
                New JProperty("family_name", lastName)
            Dim lineItem_email As _
                New JProperty("email_address", otCustomer.Email)
            Dim lineItem_address1 As _
                New JProperty("address_line_1", otCustomer.Address1)
            Dim lineItem_address2 As _
                New JProperty("address_line_2", otCustomer.Address2)
            Dim lineItem_city As _
                New JProperty("locality", otCustomer.City)
            Dim lineItem_state As _
                New JProperty("administrative_district_level_1", otCustomer.State)
            Dim lineItem_postalCode As _
                New JProperty("postal_code", otCustomer.PostalCode)
            Dim lineItem_country As _
                New JProperty("country", otCustomer.Country)
            Dim objectAddress As JObject = New JObject(
                lineItem_address1,
                lineItem_address2,
                lineItem_city,
                lineItem_state,
                lineItem_postalCode,
                lineItem_country
            )

            Dim lineItem_phone As _
                New JProperty("phone_number", otCustomer.Phone)
            Dim lineItem_referenceId As _
                New JProperty("reference_id", otCustomer.ID.ToString)
            Dim lineItem_note As _
                New JProperty("note", otCustomer.Comments)

            Dim objectCustomer As JObject = New JObject(
                lineItem_name,
                lineItem_familyName,
                lineItem_email,
                New JProperty("address", objectAddress),
                lineItem_phone,
                lineItem_referenceId,
                lineItem_note
            )

            Dim sqCustomerId As String = Nothing
            Try
                ' (create square customer)
                If Not gateway.IsOAuthValid Then RequestOAuthRefresh(gateway)
                If gateway.IsOAuthValid Then
                    ' The JSON body is posted to the customers path under the base address, and
                    ' the new id is read from customer.id in the reply.
                    Dim newCustomerString As String = wc.UploadString("customers", objectCustomer.ToString)
                    If newCustomerString?.Length > 0 Then
                        Select Case gateway.Type
                            Case Gateway.Types.Square
                                ' (parse response for returned customer id)
                                Dim jNewCustomer As JObject = JObject.Parse(newCustomerString)
                                If jNewCustomer?("customer") IsNot Nothing Then
                                    If jNewCustomer("customer")("id") IsNot Nothing Then
                                        sqCustomerId = jNewCustomer("customer")("id").ToString
                                    End If
                                End If

                        End Select
                    End If
                End If

            Catch ex As Exception
                Throw ex
            End Try

            ' (return result)
            Return sqCustomerId
        End Function

        ''' <summary>
        ''' Resolves the Square customer id the same way the matching GetSquareCustomerCardId
        ''' overload does, then delegates card creation; when no Square customer matches, the result
        ''' is Nothing.
        ''' </summary>
        Public Function CreateSquareCustomerCard(ByRef gateway As Gateway, otCustomer As Customer, otCard As Card) As String
            If Not gateway.RequiresOAuth OrElse gateway.Type <> Gateway.Types.Square OrElse otCustomer Is Nothing OrElse otCard Is Nothing Then Return Nothing

            ' (get customer's SQ Customer Id)
            Dim customerId As String = GetSquareCustomerId(gateway, otCustomer)

            ' (create customer's card)
            Return CreateSquareCustomerCard(gateway, customerId, otCard)
        End Function

        ''' <summary>
        ''' Posts to the customer's cards collection and returns the new card's id from card.id in
        ''' the reply, or Nothing when tokens stay invalid or the reply lacks it. It returns Nothing
        ''' at once for non-Square or non-OAuth gateways or a blank customer id.
        ''' </summary>
        Public Function CreateSquareCustomerCard(ByRef gateway As Gateway, sqCustomerId As String, otCard As Card) As String
            If Not gateway.RequiresOAuth OrElse gateway.Type <> Gateway.Types.Square OrElse String.IsNullOrWhiteSpace(sqCustomerId) Then Return Nothing

            Dim wc As New WebClient

            ' (get gateway web client url)
            wc.BaseAddress = GetWebClientBaseUrl(gateway)

            ' (prepare square customers card create request)
            wc.Headers.Add("Authorization", String.Format("Bearer {0}", gateway.OAuthAccessToken))
            wc.Headers.Add("Content-Type", "application/json")

            ' (prepare square customer request data)
            Dim objectCustomer As JObject = New JObject

            ' (create new square card)
            Dim cardId As String = Nothing
            Try
                If Not gateway.IsOAuthValid Then RequestOAuthRefresh(gateway)
                If gateway.IsOAuthValid Then
                    ' (submit request to gateway service)
                    Dim newCustomerCardString As String = wc.UploadString(String.Format("customers/{0}/cards", sqCustomerId), objectCustomer.ToString)

                    ' (handle response)
                    If newCustomerCardString?.Length > 0 Then
                        Select Case gateway.Type
                            Case Gateway.Types.Square
                                '(parse response for returned card id)
                                Dim jNewCustomer As JObject = JObject.Parse(newCustomerCardString)
                                If jNewCustomer?("card") IsNot Nothing Then
                                    If jNewCustomer("card")("id") IsNot Nothing Then
                                        cardId = jNewCustomer("card")("id").ToString
                                    End If
                                End If

                        End Select
                    End If
                End If

            Catch ex As Exception
                Throw ex
            End Try

            ' (return result)
            Return cardId
        End Function

        ''' <summary>
        ''' Creates a Square Checkout for the transaction at the stored location and returns the
        ''' hosted checkout page URL for the payer to open, or an empty string when tokens stay
        ''' invalid or the reply has no checkout_page_url. The order has one line item named after
        ''' the invoice, with quantity 1 and the amount in the smallest currency unit, and the
        ''' customer's address is pre-filled as the shipping address. A non-Square or non-OAuth
        ''' gateway gets Nothing.
        ''' </summary>
        Public Function GetSquareCheckoutUrl(ByRef gateway As Gateway, otTransaction As Transaction, otCustomer As Customer, Optional ByVal redirectUrl As String = Nothing) As String
            If Not gateway.RequiresOAuth OrElse gateway.Type <> Gateway.Types.Square Then Return Nothing

            ' (gateway: open the Square Checkout url in a browser in order for the user to process the payment)
            Dim chkUrl As String = String.Empty

            Dim wc As New WebClient

            ' (get gateway web client url)
            wc.BaseAddress = GetWebClientBaseUrl(gateway)

            ' (prepare square request)
            wc.Headers.Add("Authorization", String.Format("Bearer {0}", gateway.OAuthAccessToken))
            wc.Headers.Add("Content-Type", "application/json")

            ' (square location id, selected when token/account is set up)
            Dim sqLocation As String = GetFieldValue(gateway, Gateway.Fields.SquareLocationId)

            ' (prepare square request)
            Dim lineItem_name As _
                New JProperty("name", String.Format("Payment for Invoice #{0}", otTransaction.InvoiceNumber))
            Dim lineItem_quantity As _
                New JProperty("quantity", 1.ToString)
            ' The amount goes through FormatTransactionAmount's Square branch and then CInt, so
            ' $1.00 becomes 100; an amount whose minor-unit count exceeds Int32.MaxValue makes
            ' CInt throw OverflowException.
            Dim lineItem_amount As _
                New JProperty("amount", CInt(FormatTransactionAmount(gateway, otTransaction.TransactionAmount)))
            ' The currency comes from the machine's current region, so a US region gives USD, and
            ' the country in the address below uses the same region's two-letter code.
            Dim lineItem_currency As _
                New JProperty("currency", RegionInfo.CurrentRegion.ISOCurrencySymbol)
            Dim lineItem_price As _
                New JProperty("base_price_money", New JObject(lineItem_amount, lineItem_currency))
            Dim objectSingleLineItem As JObject = New JObject(
                lineItem_name,
                lineItem_quantity,
                lineItem_price
            )
            Dim arrayLineItems As JArray = New JArray(objectSingleLineItem)
            ' reference_id and the idempotency key below are fresh GUIDs on every call, so
            ' repeating the call never reuses the keys of an earlier request.
            Dim lineItem_UniqueKey As _
                New JProperty("reference_id", Guid.NewGuid)
            Dim lineItem_LineItems As _
                New JProperty("line_items", arrayLineItems)
            Dim objectDiscounts As _
                New JProperty("discounts", New JArray)
            Dim objectTaxes As _
                New JProperty("taxes", New JArray)
            Dim objectOrder As JObject = New JObject(
                lineItem_UniqueKey,
                lineItem_LineItems,
                objectDiscounts,
                objectTaxes
            )

            Dim lineItem_address1 As _
                New JProperty("address_line_1", otCustomer.Address1)
            Dim lineItem_address2 As _
                New JProperty("address_line_2", otCustomer.Address2)
            Dim lineItem_city As _
                New JProperty("locality", otCustomer.City)
            Dim lineItem_state As _
                New JProperty("administrative_district_level_1", otCustomer.State)
            Dim lineItem_postalCode As _
                New JProperty("postal_code", otCustomer.PostalCode)
            Dim lineItem_country As _
                New JProperty("country", RegionInfo.CurrentRegion.TwoLetterISORegionName)
            Dim objectAddress As JObject = New JObject(
                lineItem_address1,
                lineItem_address2,
                lineItem_city,
                lineItem_state,
                lineItem_postalCode,
                lineItem_country
            )
            Dim lineItem_idempotency_key As _
                New JProperty("idempotency_key", Guid.NewGuid)
            Dim lineItem_order As _
                New JProperty("order", objectOrder)
            Dim lineItem_ask_for_shipping As _
                New JProperty("ask_for_shipping_address", True)
            Dim lineItem_email As _
                New JProperty("pre_populate_buyer_email", otCustomer.Email)
            Dim lineItem_prepop_shipping_address As _
                New JProperty("pre_populate_shipping_address", New JObject(objectAddress))
            Dim lineItem_redirect_url As _
                New JProperty("redirect_url", redirectUrl)
            Dim lineItem_note As _
                New JProperty("note", If(otTransaction.Memo = Nothing, String.Empty, otTransaction.Memo))

            Dim objectCheckout As JObject = New JObject(
                lineItem_idempotency_key,
                lineItem_order,
                lineItem_ask_for_shipping,
                lineItem_email,
                lineItem_prepop_shipping_address,
                lineItem_redirect_url,
                lineItem_note
            )
            ' An absent redirect URL drops the property entirely instead of sending a null value;
            ' under Option Compare Text an empty string also equals Nothing and is dropped as
            ' well.
            If redirectUrl = Nothing Then objectCheckout.Remove("redirect_url")
            Dim requestBody As String = objectCheckout.ToString

            ' (process transaction through square checkout)
            Dim requestResult As String
            Dim requestValid As Boolean = False
            Try
                If Not gateway.IsOAuthValid Then RequestOAuthRefresh(gateway)
                If gateway.IsOAuthValid Then
                    ' (submit request to Checkout url)
                    requestResult = wc.UploadString(String.Format("locations/{0}/checkouts", sqLocation), requestBody)

                    ' (handle response, if applicable)
                    If requestResult?.Length > 0 Then
                        ' (retrieve checkout url to be opened in a browser)
                        Dim jRequestResponse As JObject = JObject.Parse(requestResult)
                        ' Both levels are null-conditional, so a reply without checkout, or
                        ' without the page URL, leaves chkUrl empty.
                        If jRequestResponse?("checkout")?("checkout_page_url") IsNot Nothing Then
                            chkUrl = jRequestResponse("checkout")("checkout_page_url").ToString
                        End If
                    End If
                End If

            Catch ex As Exception
                Throw ex
            End Try

            Return chkUrl
        End Function

        ''' <summary>
        ''' Charges the transaction through Square. When the application customer maps to a Square
        ''' customer holding a card with the same last four digits and expiry, it posts a payment
        ''' with that card as source and returns the id value from the reply. Otherwise it falls
        ''' back to Square Checkout. On the client it shows frmSquareCheckout modally and returns
        ''' Nothing whatever the dialog result; on the server it returns the checkout URL for the
        ''' caller to present. Non-Square or non-OAuth gateways get Nothing.
        ''' </summary>
        Public Function CreateSquarePayment(ByRef gateway As Gateway, otTransaction As Transaction, otCustomer As Customer) As String
            If Not gateway.RequiresOAuth OrElse gateway.Type <> Gateway.Types.Square Then Return Nothing

            Dim wc As New WebClient

            ' (get gateway web client url)
            wc.BaseAddress = GetWebClientBaseUrl(gateway)

            ' (prepare create payment request)
            wc.Headers.Add("Authorization", String.Format("Bearer {0}", gateway.OAuthAccessToken))
            wc.Headers.Add("Content-Type", "application/json")

            ' (SQ Customer Id and Card Id, if applicable)
            Dim sqCustomerId As String = GetSquareCustomerId(gateway, otCustomer)
            Dim sqCardId As String = Nothing
            ' GetSquareCustomerId returns Nothing when no Square customer matches, which skips the
            ' stored-card payment and leads straight to the checkout fallback.
            If Not String.IsNullOrEmpty(sqCustomerId) Then
                sqCardId = GetSquareCustomerCardId(gateway, sqCustomerId, otTransaction.Card)
                If Not String.IsNullOrEmpty(sqCardId) Then

                    ' (prepare new square payment request)
                    Dim paymentIdempotencyKey As _
                        New JProperty("idempotency_key", Guid.NewGuid)
                    ' An autocomplete value of true asks Square to capture the payment immediately
                    ' instead of only authorizing it.
                    Dim paymentAutoComplete As _
                        New JProperty("autocomplete", True)

                    Dim lineItem_amount As _
                        New JProperty("amount", CInt(FormatTransactionAmount(gateway, otTransaction.TransactionAmount)))
                    Dim lineItem_currency As _
                        New JProperty("currency", RegionInfo.CurrentRegion.ISOCurrencySymbol)
                    Dim paymentAmount As _
                        New JProperty("amount_money", New JObject(lineItem_amount, lineItem_currency))
                    Dim paymentSourceId As _
                        New JProperty("source_id", sqCardId)
                    Dim paymentCustomerId As _
                        New JProperty("customer_id", sqCustomerId)

                    Dim squarePayment As JObject = New JObject(
                        paymentIdempotencyKey,
                        paymentAutoComplete,
                        paymentAmount,
                        paymentSourceId,
                        paymentCustomerId
                    )
                    Dim requestBody As String = squarePayment.ToString

                    ' (process transaction through square customer payments)
                    Dim requestResult As String
                    Dim requestValid As Boolean = False
                    Try
                        If Not gateway.IsOAuthValid Then RequestOAuthRefresh(gateway)
                        If gateway.IsOAuthValid Then
                            ' (submit request to payments url)
                            requestResult = wc.UploadString("payments", requestBody)

                            ' (handle response, if applicable)
                            If requestResult?.Length > 0 Then
                                ' (parse response)
                                Dim jRequestResponse As JObject = JObject.Parse(requestResult)
                                Return jRequestResponse?("id")
                            End If
                        End If

                    Catch ex As Exception
                        Throw ex
                    End Try
                End If
            End If

            ' The checkout fallback runs only when no stored card was found. If a card was found
            ' but the payment request was skipped or returned nothing, the method ends with
            ' Nothing below.
            If String.IsNullOrEmpty(sqCardId) Then
                ' (client: open the Square Checkout url in a browser in order for the user to process the payment)
                Dim sqCheckoutUrl As String = GetSquareCheckoutUrl(gateway, otTransaction, otCustomer, Nothing)
                Select Case gateway.Environment
                    Case Environments.Client
                        ' frmSquareCheckout receives the checkout URL and is shown modally, and it
                        ' is disposed when the Using block ends.
                        Using wb As New frmSquareCheckout(sqCheckoutUrl)
                            If wb.ShowDialog = Windows.Forms.DialogResult.OK Then
                                ' (payment successful)

                            Else
                                ' (payment canceled)

                            End If
                        End Using

                    Case Environments.Server
                        Return sqCheckoutUrl

                End Select
            End If

            Return Nothing
        End Function

#End Region '/ Square Methods

#End Region '/ Gateway Methods

    End Module
End Namespace
