/*
 * Wraps a remote SOAP service as ordinary C# calls. Each operation has a blocking method that
 * sends its arguments through the inherited Invoke and turns the first returned element into the
 * declared return type. Async overloads send the same request through InvokeAsync and return at
 * once. When an asynchronous call finishes, the matching On...OperationCompleted method repackages
 * the InvokeCompletedEventArgs and raises that operation's completed event. The shared state is
 * one cached callback delegate and one completed event per operation, used by every call on the
 * instance, and the short Async overloads only forward a null user state to the userState
 * overloads.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Runtime.CompilerServices;
using System.Web.Services;
using System.Web.Services.Description;
using System.Web.Services.Protocols;
using System.Xml.Serialization;
using Microsoft.VisualBasic.CompilerServices;
namespace DalraBex.DataUtilities.DalraBexMS
{
	public partial class CompanyAdminService : SoapHttpClientProtocol
	{
		/// <summary>
		/// Queues the ErrorLogEntry request without waiting for it. The five arguments travel in
		/// the order given, and that order must match the server method's parameters because the
		/// request body is built by position from this array. userState comes back unchanged in the
		/// completion args, so a caller with several requests in flight can tell them apart.
		/// </summary>
		public void ErrorLogEntryAsync(string Name, string ErrorType, string ErrorMessage, string ErrorStack, string VersionNo, object userState)
		{
			// The completion delegate is created on the first asynchronous call and reused
			// afterwards, so repeated calls don't allocate a new delegate. Once set, nothing here
			// resets it to null.
			if (ErrorLogEntryOperationCompleted == null)
			{
				ErrorLogEntryOperationCompleted = OnErrorLogEntryOperationCompleted;
			}
			// The string must equal the name of a method of this class that carries a
			// SoapDocumentMethod attribute. InvokeAsync reads the SOAP action and namespaces from
			// that method's metadata, so renaming one without the other breaks the call at run
			// time. GetObjectValue passes references through as they are and gives a boxed value
			// type as a fresh box.
			InvokeAsync("ErrorLogEntry", new object[5] { Name, ErrorType, ErrorMessage, ErrorStack, VersionNo }, ErrorLogEntryOperationCompleted, RuntimeHelpers.GetObjectValue(userState));
		}

		/// <summary>
		/// Runs when the asynchronous ErrorLogEntry request finishes, whether it succeeded, faulted
		/// or was cancelled. arg is the InvokeCompletedEventArgs that InvokeAsync produces, which
		/// is why the unchecked cast below holds.
		/// </summary>
		private void OnErrorLogEntryOperationCompleted(object arg)
		{
			// With no subscriber, the outcome, including any Error, is dropped and reported
			// nowhere. Handlers must be attached before the call completes.
			if (ErrorLogEntryCompletedEvent != null)
			{
				InvokeCompletedEventArgs invokeCompletedEventArgs = (InvokeCompletedEventArgs)arg;
				// ErrorLogEntry returns nothing, so plain AsyncCompletedEventArgs is enough. A
				// handler should check Error and Cancelled, because a failed request arrives here
				// instead of throwing.
				ErrorLogEntryCompletedEvent(this, new AsyncCompletedEventArgs(invokeCompletedEventArgs.Error, invokeCompletedEventArgs.Cancelled, RuntimeHelpers.GetObjectValue(invokeCompletedEventArgs.UserState)));
			}
		}

		/// <summary>
		/// Literal use with the Wrapped style puts the request in an element named after the
		/// operation, with one child element per C# parameter named after that parameter. Renaming
		/// createIndexes or key therefore changes the XML sent, and the server would no longer
		/// match them.
		/// </summary>
		[SoapDocumentMethod("http://tempuri.org/Delivery_System/CompanyAdminService/UpdateDatabaseSchema", RequestNamespace = "http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace = "http://tempuri.org/Delivery_System/CompanyAdminService", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
		public string UpdateDatabaseSchema(bool createIndexes, string key)
		{
			// Blocks the calling thread until the response arrives. A SOAP fault or a transport
			// failure surfaces as an exception here, not as a return value.
			object[] array = Invoke("UpdateDatabaseSchema", new object[2] { createIndexes, key });
			// The operation's return value is the first element of the result array.
			// Conversions.ToString applies Visual Basic conversion rules rather than a cast, so a
			// non-string value is turned into text instead of raising InvalidCastException.
			return Conversions.ToString(array[0]);
		}

		public void UpdateDatabaseSchemaAsync(bool createIndexes, string key)
		{
			// Equal to calling the userState overload with null, so completion handlers can't tell
			// apart concurrent calls made through this form.
			UpdateDatabaseSchemaAsync(createIndexes, key, null);
		}

		public void UpdateDatabaseSchemaAsync(bool createIndexes, string key, object userState)
		{
			// Each operation keeps its own cached delegate, so a completion is routed only to the
			// handler method for the operation that was started.
			if (UpdateDatabaseSchemaOperationCompleted == null)
			{
				UpdateDatabaseSchemaOperationCompleted = OnUpdateDatabaseSchemaOperationCompleted;
			}
			// Carries the same argument array and order as the blocking UpdateDatabaseSchema; the
			// two must stay in step, because both use that method's attribute metadata.
			InvokeAsync("UpdateDatabaseSchema", new object[2] { createIndexes, key }, UpdateDatabaseSchemaOperationCompleted, RuntimeHelpers.GetObjectValue(userState));
		}

		private void OnUpdateDatabaseSchemaOperationCompleted(object arg)
		{
			if (UpdateDatabaseSchemaCompletedEvent != null)
			{
				InvokeCompletedEventArgs invokeCompletedEventArgs = (InvokeCompletedEventArgs)arg;
				// Unlike the void operations, the whole Results array is handed to the typed event
				// args, because this operation returns a value. When Error is set, a handler
				// should not rely on Results.
				UpdateDatabaseSchemaCompletedEvent(this, new UpdateDatabaseSchemaCompletedEventArgs(invokeCompletedEventArgs.Results, invokeCompletedEventArgs.Error, invokeCompletedEventArgs.Cancelled, RuntimeHelpers.GetObjectValue(invokeCompletedEventArgs.UserState)));
			}
		}

		/// <summary>
		/// Takes CustomerID as an int, while GetBillingSchedule and EmailExists take a Guid and
		/// MarkCycleAsBilled a string under the same parameter name. The declared type here fixes
		/// what goes on the wire.
		/// </summary>
		[SoapDocumentMethod("http://tempuri.org/Delivery_System/CompanyAdminService/GetAdjustment", RequestNamespace = "http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace = "http://tempuri.org/Delivery_System/CompanyAdminService", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
		public decimal GetAdjustment(int CustomerID)
		{
			object[] array = Invoke("GetAdjustment", new object[1] { CustomerID });
			// Conversions.ToDecimal also accepts numeric or string results: a returned double 12.5
			// becomes 12.5m, where a plain unboxing cast from object to decimal would throw.
			return Conversions.ToDecimal(array[0]);
		}

		public void GetAdjustmentAsync(int CustomerID)
		{
			// Forwards with a null user state; the result is delivered only through
			// GetAdjustmentCompletedEvent, never as a return value.
			GetAdjustmentAsync(CustomerID, null);
		}

		public void GetAdjustmentAsync(int CustomerID, object userState)
		{
			if (GetAdjustmentOperationCompleted == null)
			{
				GetAdjustmentOperationCompleted = OnGetAdjustmentOperationCompleted;
			}
			InvokeAsync("GetAdjustment", new object[1] { CustomerID }, GetAdjustmentOperationCompleted, RuntimeHelpers.GetObjectValue(userState));
		}

		private void OnGetAdjustmentOperationCompleted(object arg)
		{
			if (GetAdjustmentCompletedEvent != null)
			{
				InvokeCompletedEventArgs invokeCompletedEventArgs = (InvokeCompletedEventArgs)arg;
				// Builds GetAdjustmentCompletedEventArgs from the raw completion data. The handler
				// runs from the completion callback, not on the thread that started the call.
				GetAdjustmentCompletedEvent(this, new GetAdjustmentCompletedEventArgs(invokeCompletedEventArgs.Results, invokeCompletedEventArgs.Error, invokeCompletedEventArgs.Cancelled, RuntimeHelpers.GetObjectValue(invokeCompletedEventArgs.UserState)));
			}
		}

		[SoapDocumentMethod("http://tempuri.org/Delivery_System/CompanyAdminService/GetNameFromEmail", RequestNamespace = "http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace = "http://tempuri.org/Delivery_System/CompanyAdminService", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
		public string GetNameFromEmail(string EmailAddress)
		{
			// A one-element argument array. Its length and order must match the parameters of this
			// attributed method, because the serializer pairs values with parameter elements by
			// position.
			object[] array = Invoke("GetNameFromEmail", new object[1] { EmailAddress });
			return Conversions.ToString(array[0]);
		}

		public void GetNameFromEmailAsync(string EmailAddress)
		{
			GetNameFromEmailAsync(EmailAddress, null);
		}

		public void GetNameFromEmailAsync(string EmailAddress, object userState)
		{
			if (GetNameFromEmailOperationCompleted == null)
			{
				GetNameFromEmailOperationCompleted = OnGetNameFromEmailOperationCompleted;
			}
			// Sends EmailAddress exactly as passed. Any check on its format is left to the caller
			// or the server.
			InvokeAsync("GetNameFromEmail", new object[1] { EmailAddress }, GetNameFromEmailOperationCompleted, RuntimeHelpers.GetObjectValue(userState));
		}

		private void OnGetNameFromEmailOperationCompleted(object arg)
		{
			if (GetNameFromEmailCompletedEvent != null)
			{
				InvokeCompletedEventArgs invokeCompletedEventArgs = (InvokeCompletedEventArgs)arg;
				GetNameFromEmailCompletedEvent(this, new GetNameFromEmailCompletedEventArgs(invokeCompletedEventArgs.Results, invokeCompletedEventArgs.Error, invokeCompletedEventArgs.Cancelled, RuntimeHelpers.GetObjectValue(invokeCompletedEventArgs.UserState)));
			}
		}

		/// <summary>
		/// GetCustomer identifies the record by an int, whereas GetCustomerName below uses a Guid.
		/// Callers must pass the key type each operation declares.
		/// </summary>
		[SoapDocumentMethod("http://tempuri.org/Delivery_System/CompanyAdminService/GetCustomer", RequestNamespace = "http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace = "http://tempuri.org/Delivery_System/CompanyAdminService", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
		public DataSet GetCustomer(int ID)
		{
			object[] array = Invoke("GetCustomer", new object[1] { ID });
			// A direct cast, unlike the Conversions calls used for scalar results. A null result
			// stays null, and a value that isn't a DataSet throws InvalidCastException.
			return (DataSet)array[0];
		}

		public void GetCustomerAsync(int ID)
		{
			GetCustomerAsync(ID, null);
		}

		public void GetCustomerAsync(int ID, object userState)
		{
			if (GetCustomerOperationCompleted == null)
			{
				GetCustomerOperationCompleted = OnGetCustomerOperationCompleted;
			}
			InvokeAsync("GetCustomer", new object[1] { ID }, GetCustomerOperationCompleted, RuntimeHelpers.GetObjectValue(userState));
		}

		private void OnGetCustomerOperationCompleted(object arg)
		{
			if (GetCustomerCompletedEvent != null)
			{
				InvokeCompletedEventArgs invokeCompletedEventArgs = (InvokeCompletedEventArgs)arg;
				GetCustomerCompletedEvent(this, new GetCustomerCompletedEventArgs(invokeCompletedEventArgs.Results, invokeCompletedEventArgs.Error, invokeCompletedEventArgs.Cancelled, RuntimeHelpers.GetObjectValue(invokeCompletedEventArgs.UserState)));
			}
		}

		[SoapDocumentMethod("http://tempuri.org/Delivery_System/CompanyAdminService/GetBillingSchedule", RequestNamespace = "http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace = "http://tempuri.org/Delivery_System/CompanyAdminService", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
		public DataSet GetBillingSchedule(Guid CustomerID)
		{
			// The Guid is serialized as its string form inside the request element named after the
			// parameter.
			object[] array = Invoke("GetBillingSchedule", new object[1] { CustomerID });
			return (DataSet)array[0];
		}

		public void GetBillingScheduleAsync(Guid CustomerID)
		{
			GetBillingScheduleAsync(CustomerID, null);
		}

		public void GetBillingScheduleAsync(Guid CustomerID, object userState)
		{
			if (GetBillingScheduleOperationCompleted == null)
			{
				GetBillingScheduleOperationCompleted = OnGetBillingScheduleOperationCompleted;
			}
			InvokeAsync("GetBillingSchedule", new object[1] { CustomerID }, GetBillingScheduleOperationCompleted, RuntimeHelpers.GetObjectValue(userState));
		}

		private void OnGetBillingScheduleOperationCompleted(object arg)
		{
			if (GetBillingScheduleCompletedEvent != null)
			{
				InvokeCompletedEventArgs invokeCompletedEventArgs = (InvokeCompletedEventArgs)arg;
				// The typed args receive the raw Results. A handler must check Error before
				// reading the DataSet, since a failed call still reaches here.
				GetBillingScheduleCompletedEvent(this, new GetBillingScheduleCompletedEventArgs(invokeCompletedEventArgs.Results, invokeCompletedEventArgs.Error, invokeCompletedEventArgs.Cancelled, RuntimeHelpers.GetObjectValue(invokeCompletedEventArgs.UserState)));
			}
		}

		[SoapDocumentMethod("http://tempuri.org/Delivery_System/CompanyAdminService/CustomerExists", RequestNamespace = "http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace = "http://tempuri.org/Delivery_System/CompanyAdminService", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
		public bool CustomerExists(string Name)
		{
			object[] array = Invoke("CustomerExists", new object[1] { Name });
			// Conversions.ToBoolean converts by Visual Basic rules, so a string result such as
			// "True" becomes true rather than causing a cast failure.
			return Conversions.ToBoolean(array[0]);
		}

		public void CustomerExistsAsync(string Name)
		{
			CustomerExistsAsync(Name, null);
		}

		public void CustomerExistsAsync(string Name, object userState)
		{
			if (CustomerExistsOperationCompleted == null)
			{
				CustomerExistsOperationCompleted = OnCustomerExistsOperationCompleted;
			}
			InvokeAsync("CustomerExists", new object[1] { Name }, CustomerExistsOperationCompleted, RuntimeHelpers.GetObjectValue(userState));
		}

		private void OnCustomerExistsOperationCompleted(object arg)
		{
			if (CustomerExistsCompletedEvent != null)
			{
				InvokeCompletedEventArgs invokeCompletedEventArgs = (InvokeCompletedEventArgs)arg;
				CustomerExistsCompletedEvent(this, new CustomerExistsCompletedEventArgs(invokeCompletedEventArgs.Results, invokeCompletedEventArgs.Error, invokeCompletedEventArgs.Cancelled, RuntimeHelpers.GetObjectValue(invokeCompletedEventArgs.UserState)));
			}
		}

		[SoapDocumentMethod("http://tempuri.org/Delivery_System/CompanyAdminService/EmailExists", RequestNamespace = "http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace = "http://tempuri.org/Delivery_System/CompanyAdminService", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
		public bool EmailExists(string EmailAddress, Guid CustomerID)
		{
			// EmailAddress goes first and CustomerID second, matching the method's parameter
			// order. Swapping them in the array would pair each value with the wrong parameter
			// element.
			object[] array = Invoke("EmailExists", new object[2] { EmailAddress, CustomerID });
			return Conversions.ToBoolean(array[0]);
		}

		public void EmailExistsAsync(string EmailAddress, Guid CustomerID)
		{
			EmailExistsAsync(EmailAddress, CustomerID, null);
		}

		public void EmailExistsAsync(string EmailAddress, Guid CustomerID, object userState)
		{
			if (EmailExistsOperationCompleted == null)
			{
				EmailExistsOperationCompleted = OnEmailExistsOperationCompleted;
			}
			// Uses the same two-element array as the blocking call, so both paths send identical
			// requests.
			InvokeAsync("EmailExists", new object[2] { EmailAddress, CustomerID }, EmailExistsOperationCompleted, RuntimeHelpers.GetObjectValue(userState));
		}

		private void OnEmailExistsOperationCompleted(object arg)
		{
			if (EmailExistsCompletedEvent != null)
			{
				InvokeCompletedEventArgs invokeCompletedEventArgs = (InvokeCompletedEventArgs)arg;
				EmailExistsCompletedEvent(this, new EmailExistsCompletedEventArgs(invokeCompletedEventArgs.Results, invokeCompletedEventArgs.Error, invokeCompletedEventArgs.Cancelled, RuntimeHelpers.GetObjectValue(invokeCompletedEventArgs.UserState)));
			}
		}

		[SoapDocumentMethod("http://tempuri.org/Delivery_System/CompanyAdminService/GetCustomerName", RequestNamespace = "http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace = "http://tempuri.org/Delivery_System/CompanyAdminService", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
		public string GetCustomerName(Guid ID)
		{
			// GetCustomerName keys by Guid and returns text through the same string conversion as
			// the other string operations.
			object[] array = Invoke("GetCustomerName", new object[1] { ID });
			return Conversions.ToString(array[0]);
		}

		public void GetCustomerNameAsync(Guid ID)
		{
			GetCustomerNameAsync(ID, null);
		}

		public void GetCustomerNameAsync(Guid ID, object userState)
		{
			if (GetCustomerNameOperationCompleted == null)
			{
				GetCustomerNameOperationCompleted = OnGetCustomerNameOperationCompleted;
			}
			InvokeAsync("GetCustomerName", new object[1] { ID }, GetCustomerNameOperationCompleted, RuntimeHelpers.GetObjectValue(userState));
		}

		private void OnGetCustomerNameOperationCompleted(object arg)
		{
			if (GetCustomerNameCompletedEvent != null)
			{
				InvokeCompletedEventArgs invokeCompletedEventArgs = (InvokeCompletedEventArgs)arg;
				GetCustomerNameCompletedEvent(this, new GetCustomerNameCompletedEventArgs(invokeCompletedEventArgs.Results, invokeCompletedEventArgs.Error, invokeCompletedEventArgs.Cancelled, RuntimeHelpers.GetObjectValue(invokeCompletedEventArgs.UserState)));
			}
		}

		[SoapDocumentMethod("http://tempuri.org/Delivery_System/CompanyAdminService/GetCompanyName", RequestNamespace = "http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace = "http://tempuri.org/Delivery_System/CompanyAdminService", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
		public string GetCompanyName(string ID)
		{
			// GetCompanyName takes its ID as a string, so no numeric or Guid parsing happens on
			// this side.
			object[] array = Invoke("GetCompanyName", new object[1] { ID });
			return Conversions.ToString(array[0]);
		}

		public void GetCompanyNameAsync(string ID)
		{
			GetCompanyNameAsync(ID, null);
		}

		public void GetCompanyNameAsync(string ID, object userState)
		{
			if (GetCompanyNameOperationCompleted == null)
			{
				GetCompanyNameOperationCompleted = OnGetCompanyNameOperationCompleted;
			}
			InvokeAsync("GetCompanyName", new object[1] { ID }, GetCompanyNameOperationCompleted, RuntimeHelpers.GetObjectValue(userState));
		}

		private void OnGetCompanyNameOperationCompleted(object arg)
		{
			if (GetCompanyNameCompletedEvent != null)
			{
				InvokeCompletedEventArgs invokeCompletedEventArgs = (InvokeCompletedEventArgs)arg;
				GetCompanyNameCompletedEvent(this, new GetCompanyNameCompletedEventArgs(invokeCompletedEventArgs.Results, invokeCompletedEventArgs.Error, invokeCompletedEventArgs.Cancelled, RuntimeHelpers.GetObjectValue(invokeCompletedEventArgs.UserState)));
			}
		}

		[SoapDocumentMethod("http://tempuri.org/Delivery_System/CompanyAdminService/LoadCustomers", RequestNamespace = "http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace = "http://tempuri.org/Delivery_System/CompanyAdminService", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
		public DataSet LoadCustomers()
		{
			// The operation takes no arguments, so an empty array is passed rather than null,
			// keeping the argument count equal to the method's zero parameters.
			object[] array = Invoke("LoadCustomers", new object[0]);
			return (DataSet)array[0];
		}

		public void LoadCustomersAsync()
		{
			LoadCustomersAsync(null);
		}

		public void LoadCustomersAsync(object userState)
		{
			if (LoadCustomersOperationCompleted == null)
			{
				LoadCustomersOperationCompleted = OnLoadCustomersOperationCompleted;
			}
			// The user state is still passed even with no arguments, so concurrent LoadCustomers
			// calls stay distinguishable in the completed event.
			InvokeAsync("LoadCustomers", new object[0], LoadCustomersOperationCompleted, RuntimeHelpers.GetObjectValue(userState));
		}

		private void OnLoadCustomersOperationCompleted(object arg)
		{
			if (LoadCustomersCompletedEvent != null)
			{
				InvokeCompletedEventArgs invokeCompletedEventArgs = (InvokeCompletedEventArgs)arg;
				LoadCustomersCompletedEvent(this, new LoadCustomersCompletedEventArgs(invokeCompletedEventArgs.Results, invokeCompletedEventArgs.Error, invokeCompletedEventArgs.Cancelled, RuntimeHelpers.GetObjectValue(invokeCompletedEventArgs.UserState)));
			}
		}

		[SoapDocumentMethod("http://tempuri.org/Delivery_System/CompanyAdminService/LoadCustomerSchema", RequestNamespace = "http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace = "http://tempuri.org/Delivery_System/CompanyAdminService", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
		public DataSet LoadCustomerSchema()
		{
			// Returns the DataSet with the same direct cast as LoadCustomers. The caller gets
			// whatever tables the server placed in the response.
			object[] array = Invoke("LoadCustomerSchema", new object[0]);
			return (DataSet)array[0];
		}

		public void LoadCustomerSchemaAsync()
		{
			LoadCustomerSchemaAsync(null);
		}

		public void LoadCustomerSchemaAsync(object userState)
		{
			if (LoadCustomerSchemaOperationCompleted == null)
			{
				LoadCustomerSchemaOperationCompleted = OnLoadCustomerSchemaOperationCompleted;
			}
			InvokeAsync("LoadCustomerSchema", new object[0], LoadCustomerSchemaOperationCompleted, RuntimeHelpers.GetObjectValue(userState));
		}

		private void OnLoadCustomerSchemaOperationCompleted(object arg)
		{
			if (LoadCustomerSchemaCompletedEvent != null)
			{
				InvokeCompletedEventArgs invokeCompletedEventArgs = (InvokeCompletedEventArgs)arg;
				LoadCustomerSchemaCompletedEvent(this, new LoadCustomerSchemaCompletedEventArgs(invokeCompletedEventArgs.Results, invokeCompletedEventArgs.Error, invokeCompletedEventArgs.Cancelled, RuntimeHelpers.GetObjectValue(invokeCompletedEventArgs.UserState)));
			}
		}

		[SoapDocumentMethod("http://tempuri.org/Delivery_System/CompanyAdminService/UpdateCustomers", RequestNamespace = "http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace = "http://tempuri.org/Delivery_System/CompanyAdminService", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
		public void UpdateCustomers(DataSet CustomerData, bool ForceUpdate)
		{
			// The result array is ignored because the operation returns nothing. Returning without
			// an exception is the only sign of success, and the whole DataSet is serialized into
			// the request.
			Invoke("UpdateCustomers", new object[2] { CustomerData, ForceUpdate });
		}

		public void UpdateCustomersAsync(DataSet CustomerData, bool ForceUpdate)
		{
			UpdateCustomersAsync(CustomerData, ForceUpdate, null);
		}

		public void UpdateCustomersAsync(DataSet CustomerData, bool ForceUpdate, object userState)
		{
			if (UpdateCustomersOperationCompleted == null)
			{
				UpdateCustomersOperationCompleted = OnUpdateCustomersOperationCompleted;
			}
			// CustomerData is referenced from the argument array until the request is sent.
			// Changing the DataSet right after this call may affect what is serialized.
			InvokeAsync("UpdateCustomers", new object[2] { CustomerData, ForceUpdate }, UpdateCustomersOperationCompleted, RuntimeHelpers.GetObjectValue(userState));
		}

		private void OnUpdateCustomersOperationCompleted(object arg)
		{
			if (UpdateCustomersCompletedEvent != null)
			{
				InvokeCompletedEventArgs invokeCompletedEventArgs = (InvokeCompletedEventArgs)arg;
				// A void operation, so only Error, Cancelled and the user state reach the handler.
				UpdateCustomersCompletedEvent(this, new AsyncCompletedEventArgs(invokeCompletedEventArgs.Error, invokeCompletedEventArgs.Cancelled, RuntimeHelpers.GetObjectValue(invokeCompletedEventArgs.UserState)));
			}
		}

		[SoapDocumentMethod("http://tempuri.org/Delivery_System/CompanyAdminService/DeleteCompanyName", RequestNamespace = "http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace = "http://tempuri.org/Delivery_System/CompanyAdminService", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
		public void DeleteCompanyName(int CompanyNameID)
		{
			// A blocking delete by int key; a server-side failure arrives as an exception, not as
			// a status value.
			Invoke("DeleteCompanyName", new object[1] { CompanyNameID });
		}

		public void DeleteCompanyNameAsync(int CompanyNameID)
		{
			DeleteCompanyNameAsync(CompanyNameID, null);
		}

		public void DeleteCompanyNameAsync(int CompanyNameID, object userState)
		{
			if (DeleteCompanyNameOperationCompleted == null)
			{
				DeleteCompanyNameOperationCompleted = OnDeleteCompanyNameOperationCompleted;
			}
			InvokeAsync("DeleteCompanyName", new object[1] { CompanyNameID }, DeleteCompanyNameOperationCompleted, RuntimeHelpers.GetObjectValue(userState));
		}

		private void OnDeleteCompanyNameOperationCompleted(object arg)
		{
			if (DeleteCompanyNameCompletedEvent != null)
			{
				InvokeCompletedEventArgs invokeCompletedEventArgs = (InvokeCompletedEventArgs)arg;
				DeleteCompanyNameCompletedEvent(this, new AsyncCompletedEventArgs(invokeCompletedEventArgs.Error, invokeCompletedEventArgs.Cancelled, RuntimeHelpers.GetObjectValue(invokeCompletedEventArgs.UserState)));
			}
		}

		[SoapDocumentMethod("http://tempuri.org/Delivery_System/CompanyAdminService/MarkOrderAsBilled", RequestNamespace = "http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace = "http://tempuri.org/Delivery_System/CompanyAdminService", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
		public void MarkOrderAsBilled(Guid TrackingID)
		{
			// Sends only the Guid; nothing is returned, so the effect can be observed only through
			// later queries.
			Invoke("MarkOrderAsBilled", new object[1] { TrackingID });
		}

		public void MarkOrderAsBilledAsync(Guid TrackingID)
		{
			MarkOrderAsBilledAsync(TrackingID, null);
		}

		public void MarkOrderAsBilledAsync(Guid TrackingID, object userState)
		{
			if (MarkOrderAsBilledOperationCompleted == null)
			{
				MarkOrderAsBilledOperationCompleted = OnMarkOrderAsBilledOperationCompleted;
			}
			InvokeAsync("MarkOrderAsBilled", new object[1] { TrackingID }, MarkOrderAsBilledOperationCompleted, RuntimeHelpers.GetObjectValue(userState));
		}

		private void OnMarkOrderAsBilledOperationCompleted(object arg)
		{
			if (MarkOrderAsBilledCompletedEvent != null)
			{
				InvokeCompletedEventArgs invokeCompletedEventArgs = (InvokeCompletedEventArgs)arg;
				MarkOrderAsBilledCompletedEvent(this, new AsyncCompletedEventArgs(invokeCompletedEventArgs.Error, invokeCompletedEventArgs.Cancelled, RuntimeHelpers.GetObjectValue(invokeCompletedEventArgs.UserState)));
			}
		}

		[SoapDocumentMethod("http://tempuri.org/Delivery_System/CompanyAdminService/MarkCycleAsRan", RequestNamespace = "http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace = "http://tempuri.org/Delivery_System/CompanyAdminService", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
		public void MarkCycleAsRan(string BillingScheduleID, DateTime lastCycleDate)
		{
			// BillingScheduleID is a string and lastCycleDate a DateTime, in that order. The
			// DateTime is written as an XML date-time value in the request.
			Invoke("MarkCycleAsRan", new object[2] { BillingScheduleID, lastCycleDate });
		}

		public void MarkCycleAsRanAsync(string BillingScheduleID, DateTime lastCycleDate)
		{
			MarkCycleAsRanAsync(BillingScheduleID, lastCycleDate, null);
		}

		public void MarkCycleAsRanAsync(string BillingScheduleID, DateTime lastCycleDate, object userState)
		{
			if (MarkCycleAsRanOperationCompleted == null)
			{
				MarkCycleAsRanOperationCompleted = OnMarkCycleAsRanOperationCompleted;
			}
			// Uses the same argument order as the blocking MarkCycleAsRan. Completion goes through
			// MarkCycleAsRanCompletedEvent with plain AsyncCompletedEventArgs.
			InvokeAsync("MarkCycleAsRan", new object[2] { BillingScheduleID, lastCycleDate }, MarkCycleAsRanOperationCompleted, RuntimeHelpers.GetObjectValue(userState));
		}

		private void OnMarkCycleAsRanOperationCompleted(object arg)
		{
			if (MarkCycleAsRanCompletedEvent != null)
			{
				InvokeCompletedEventArgs invokeCompletedEventArgs = (InvokeCompletedEventArgs)arg;
				MarkCycleAsRanCompletedEvent(this, new AsyncCompletedEventArgs(invokeCompletedEventArgs.Error, invokeCompletedEventArgs.Cancelled, RuntimeHelpers.GetObjectValue(invokeCompletedEventArgs.UserState)));
			}
		}

		[SoapDocumentMethod("http://tempuri.org/Delivery_System/CompanyAdminService/MarkCycleAsBilled", RequestNamespace = "http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace = "http://tempuri.org/Delivery_System/CompanyAdminService", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
		public void MarkCycleAsBilled(string CustomerID, DateTime EndingDate)
		{
			// CustomerID is a string here, so a Guid or int key from another operation must be
			// turned into text by the caller before this call.
			Invoke("MarkCycleAsBilled", new object[2] { CustomerID, EndingDate });
		}

		public void MarkCycleAsBilledAsync(string CustomerID, DateTime EndingDate)
		{
			MarkCycleAsBilledAsync(CustomerID, EndingDate, null);
		}

		public void MarkCycleAsBilledAsync(string CustomerID, DateTime EndingDate, object userState)
		{
			if (MarkCycleAsBilledOperationCompleted == null)
			{
				MarkCycleAsBilledOperationCompleted = OnMarkCycleAsBilledOperationCompleted;
			}
			// Follows the same pattern as the other operations: the delegate is cached on first
			// use, and the request is queued with the caller's user state so the completion can be
			// matched to it.
			InvokeAsync("MarkCycleAsBilled", new object[2] { CustomerID, EndingDate }, MarkCycleAsBilledOperationCompleted, RuntimeHelpers.GetObjectValue(userState));
		}
	}
}
