/*
 * Holds per-gateway lookup tables and two-way converters between the application's
 * PaymentProcessor card, response, card-type, CVV-presence and gateway types and the InPay
 * library's types. The tables are public static dictionaries keyed by gateway type, and not every
 * table lists every gateway, so callers must check for a key before indexing. The enum converters
 * are switch maps that return an Unknown, NotProvided or zero default for unmatched input instead
 * of throwing. GetFields splits a combined Fields value, such as a required-fields entry, into its
 * single members.
 */
using System;
using System.Collections.Generic;

using nsoftware.InPay;

using DalraBex.Framework.CompilerExtensions;

namespace DalraBex.DataUtilities
{
	[global::Microsoft.VisualBasic.CompilerServices.StandardModule]
	public sealed class PaymentProcessorUtilities
	{
		/// <summary>
		/// Both gateway types have an entry, so indexing by either one finds a name; the dictionary
		/// is a mutable public field shared by every caller.
		/// </summary>
		public static Dictionary<PaymentProcessor.Gateway.Types, string> GatewayDisplayNames = new Dictionary<PaymentProcessor.Gateway.Types, string>
		{
			{ PaymentProcessor.Gateway.Types.NoGateway, "No Gateway" },
			{ PaymentProcessor.Gateway.Types.AuthorizeNet, "Authorize.NET" }
		};

		/// <summary>
		/// NoGateway gets an empty array rather than no entry, so a lookup for it succeeds and any
		/// Contains test on the result is simply false.
		/// </summary>
		public static Dictionary<PaymentProcessor.Gateway.Types, string[]> GatewayInvalidCredentialsErrorCodes = new Dictionary<PaymentProcessor.Gateway.Types, string[]>
		{
			{ PaymentProcessor.Gateway.Types.NoGateway, new string[] { } },
			{ PaymentProcessor.Gateway.Types.AuthorizeNet, new string[] { "3" } }
		};

		/// <summary>
		/// Values are flag combinations built with bitwise OR. Only AuthorizeNet has an entry, so
		/// indexing with NoGateway throws KeyNotFoundException and TryGetValue is needed; GetFields
		/// turns an entry back into separate fields.
		/// </summary>
		public static Dictionary<PaymentProcessor.Gateway.Types, PaymentProcessor.Gateway.Fields> GatewayRequiredFields = new Dictionary<PaymentProcessor.Gateway.Types, PaymentProcessor.Gateway.Fields>
		{
			{ PaymentProcessor.Gateway.Types.AuthorizeNet, PaymentProcessor.Gateway.Fields.CardExpMonth | PaymentProcessor.Gateway.Fields.CardExpYear | PaymentProcessor.Gateway.Fields.MerchantPassword }
		};

		/// <summary>
		/// Only AuthorizeNet has an entry, so other gateway types must be looked up with
		/// TryGetValue.
		/// </summary>
		public static Dictionary<PaymentProcessor.Gateway.Types, string> GatewayTestUrls = new Dictionary<PaymentProcessor.Gateway.Types, string>
		{
			{ PaymentProcessor.Gateway.Types.AuthorizeNet, "https://test.authorize.net/gateway/transact.dll" }
		};

		#region " Conversion "
		/// <summary>
		/// Copies the expiry month and year, and converts the card number with ToPlainTextString,
		/// so the library card holds the number as readable text.
		/// </summary>
		public static EPCard ToEPCard(PaymentProcessor.Card value)
		{
			// Build the out variable
			EPCard instance = new EPCard
			{
				ExpMonth = value.ExpMonth,
				ExpYear = value.ExpYear,
				Number = value.Number.ToPlainTextString()
			};

			// CVV data is copied only when present; otherwise the library card keeps its own
			// value.
			if (value.CVVData != null) instance.CVVData = value.CVVData;

			// Return the out variable
			return instance;
		}

		/// <summary>
		/// Card type is copied on both branches, whether or not CVV data is present.
		/// </summary>
		public static PaymentProcessor.Card ToCard(EPCard value)
		{
			// The constructor that takes CVV data is used only when the library card has some;
			// otherwise the three-argument overload builds the card. Either way the number is
			// wrapped back with ToSecureString.
			if (value.CVVData != null) return new PaymentProcessor.Card(value.Number.ToSecureString(), value.ExpMonth, value.ExpYear, value.CVVData) { Type = ToCardType(value.CardType) };
			return new PaymentProcessor.Card(value.Number.ToSecureString(), value.ExpMonth, value.ExpYear)
			{
				Type = ToCardType(value.CardType)
			};
		}

		public static PaymentProcessor.Response ToResponse(EPResponse value)
		{
			// Copies each listed result field one to one, so codes and texts keep the library's
			// own values.
			PaymentProcessor.Response instance = new PaymentProcessor.Response
			{
				ApprovalCode = value.ApprovalCode,
				Approved = value.Approved,
				ApprovedAmount = value.ApprovedAmount,
				AVSResult = value.AVSResult,
				Code = value.Code,
				CVVResult = value.CVVResult,
				Data = value.Data,
				ErrorCode = value.ErrorCode,
				ErrorText = value.ErrorText,
				InvoiceNumber = value.InvoiceNumber,
				ProcessorCode = value.ProcessorCode,
				Text = value.Text,
				TransactionId = value.TransactionId
			};

			return instance;
		}

		public static TCardTypes ToTCardType(PaymentProcessor.Card.Types value)
		{
			// Any value outside the listed cases returns ctUnknown rather than throwing.
			switch (value)
			{
				case PaymentProcessor.Card.Types.AMEX: return TCardTypes.ctAMEX;
				case PaymentProcessor.Card.Types.Diners: return TCardTypes.ctDiners;
				case PaymentProcessor.Card.Types.Discover: return TCardTypes.ctDiscover;
				case PaymentProcessor.Card.Types.JCB: return TCardTypes.ctJCB;
				case PaymentProcessor.Card.Types.Laser: return TCardTypes.ctLaser;
				case PaymentProcessor.Card.Types.Maestro: return TCardTypes.ctMaestro;
				case PaymentProcessor.Card.Types.MasterCard: return TCardTypes.ctMasterCard;
				case PaymentProcessor.Card.Types.Unknown: return TCardTypes.ctUnknown;
				case PaymentProcessor.Card.Types.Visa: return TCardTypes.ctVisa;
				case PaymentProcessor.Card.Types.VisaElectron: return TCardTypes.ctVisaElectron;
				default: return TCardTypes.ctUnknown;
			}
		}

		public static PaymentProcessor.Card.Types ToCardType(TCardTypes value)
		{
			// Reverses ToTCardType, so each listed type survives a round trip; unlisted library
			// values become Unknown.
			switch (value)
			{
				case TCardTypes.ctAMEX: return PaymentProcessor.Card.Types.AMEX;
				case TCardTypes.ctDiners: return PaymentProcessor.Card.Types.Diners;
				case TCardTypes.ctDiscover: return PaymentProcessor.Card.Types.Discover;
				case TCardTypes.ctJCB: return PaymentProcessor.Card.Types.JCB;
				case TCardTypes.ctLaser: return PaymentProcessor.Card.Types.Laser;
				case TCardTypes.ctMaestro: return PaymentProcessor.Card.Types.Maestro;
				case TCardTypes.ctMasterCard: return PaymentProcessor.Card.Types.MasterCard;
				case TCardTypes.ctUnknown: return PaymentProcessor.Card.Types.Unknown;
				case TCardTypes.ctVisa: return PaymentProcessor.Card.Types.Visa;
				case TCardTypes.ctVisaElectron: return PaymentProcessor.Card.Types.VisaElectron;
				default: return PaymentProcessor.Card.Types.Unknown;
			}
		}

		public static CCCVVPresences ToCCCVVPresence(PaymentProcessor.Card.CVVPresences value)
		{
			// Unlisted values fall back to cvpNotProvided, the same result that NotProvided gives.
			switch (value)
			{
				case PaymentProcessor.Card.CVVPresences.Illegible: return CCCVVPresences.cvpIllegible;
				case PaymentProcessor.Card.CVVPresences.NotOnCard: return CCCVVPresences.cvpNotOnCard;
				case PaymentProcessor.Card.CVVPresences.NotProvided: return CCCVVPresences.cvpNotProvided;
				case PaymentProcessor.Card.CVVPresences.Provided: return CCCVVPresences.cvpProvided;
				default: return CCCVVPresences.cvpNotProvided;
			}
		}

		public static PaymentProcessor.Card.CVVPresences ToCVVPresence(CCCVVPresences value)
		{
			switch (value)
			{
				case CCCVVPresences.cvpIllegible: return PaymentProcessor.Card.CVVPresences.Illegible;
				case CCCVVPresences.cvpNotOnCard: return PaymentProcessor.Card.CVVPresences.NotOnCard;
				case CCCVVPresences.cvpNotProvided: return PaymentProcessor.Card.CVVPresences.NotProvided;
				case CCCVVPresences.cvpProvided: return PaymentProcessor.Card.CVVPresences.Provided;
				default: return PaymentProcessor.Card.CVVPresences.NotProvided;
			}
		}

		public static IchargeGateways ToIChargeGateway(PaymentProcessor.Gateway.Types value)
		{
			// Starts from the library enum's zero value, so a gateway type with no case returns
			// that default instead of throwing.
			IchargeGateways result = default(IchargeGateways);
			switch (value)
			{
				case PaymentProcessor.Gateway.Types.NoGateway: result = IchargeGateways.gwNoGateway; break;
				case PaymentProcessor.Gateway.Types.AuthorizeNet: result = IchargeGateways.gwAuthorizeNet; break;
			}
			return result;
		}

		public static PaymentProcessor.Gateway.Types ToGatewayType(IchargeGateways value)
		{
			// Uses the same rule in reverse: an unmatched library gateway yields the zero value of
			// Gateway.Types.
			PaymentProcessor.Gateway.Types result = default(PaymentProcessor.Gateway.Types);
			switch (value)
			{
				case IchargeGateways.gwNoGateway: result = PaymentProcessor.Gateway.Types.NoGateway; break;
				case IchargeGateways.gwAuthorizeNet: result = PaymentProcessor.Gateway.Types.AuthorizeNet; break;
			}
			return result;
		}

		public static IEnumerable<PaymentProcessor.Gateway.Fields> GetFields(PaymentProcessor.Gateway.Fields value)
		{
			List<PaymentProcessor.Gateway.Fields> result = new List<PaymentProcessor.Gateway.Fields>();
			// Tests each defined Fields member with HasFlag, in Enum.GetValues order (ascending
			// unsigned value). For the AuthorizeNet entry the result is CardExpMonth, CardExpYear
			// and MerchantPassword. A member equal to zero, if one is defined, is always added
			// too, since HasFlag of zero is true.
			foreach (Enum obj in Enum.GetValues(typeof(PaymentProcessor.Gateway.Fields)))
			{
				if (value.HasFlag(obj)) result.Add((PaymentProcessor.Gateway.Fields)obj);
			}
			return result;
		}
		#endregion
	}
}
