Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace DalraBex.DataUtilities.OTCDService
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ServiceSoap", [Namespace]:="http://dratelor.com/dalrabex/webservices/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ScheduledRoute)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(AbstractResponseType))>  _
    Partial Public Class Service
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Runs when an asynchronous ValidateToken call finishes. ValidateTokenCompletedEvent is
        ''' the backing delegate Visual Basic keeps for the ValidateTokenCompleted event. It is
        ''' Nothing when no handler is attached, and then the result is dropped without notice,
        ''' including any error. Every OperationCompleted method in this class follows the same
        ''' rule.
        ''' </summary>
        Private Sub OnValidateTokenOperationCompleted(ByVal arg As Object)
            ' Reading the hidden backing field instead of raising the event straight away means no
            ' cast and no EventArgs object is built when no handler is attached.
            If (Not (Me.ValidateTokenCompletedEvent) Is Nothing) Then
                ' The framework always hands this callback an InvokeCompletedEventArgs. Its
                ' Results are only meaningful when Error is Nothing and Cancelled is False.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' RaiseEvent checks the handler list again, so a handler removed between the test
                ' above and this line is not called. The four values are copied unchanged from the
                ' framework's arguments.
                RaiseEvent ValidateTokenCompleted(Me, New ValidateTokenCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Invoke looks up the calling method by the name passed to it and reads this attribute for
        ''' the SOAP action and namespaces. The method name, the string given to Invoke and the
        ''' attribute must stay in step, or the call fails. The same holds for every operation in
        ''' this class.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/ValidateTokenWithAccount", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidateTokenWithAccount(ByVal Token As String, ByVal CompanyID As String) As <System.Xml.Serialization.XmlElementAttribute("ValidateTokenWithAccountResult")> Boolean
            ' Invoke blocks the calling thread until the reply arrives or Timeout elapses. A SOAP
            ' fault surfaces as a SoapException and a transport failure as a WebException. The
            ' array order must match this method's parameter order, because values are bound to
            ' parameters by position.
            Dim results() As Object = Me.Invoke("ValidateTokenWithAccount", New Object() {Token, CompanyID})
            ' For a wrapped response, element 0 of the returned array holds the return value. This
            ' operation has no out or ByRef parameters to follow it.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as userState. userState is what identifies a call in the completed event
        ''' and in CancelAsync, so callers running several calls at once should use the overload
        ''' that takes a distinct state object.
        ''' </summary>
        Public Overloads Sub ValidateTokenWithAccountAsync(ByVal Token As String, ByVal CompanyID As String)
            ' This overload only forwards, so the callback setup and the InvokeAsync call live in
            ' one place, the three-argument overload below.
            Me.ValidateTokenWithAccountAsync(Token, CompanyID, Nothing)
        End Sub
        
        ''' <summary>
        ''' Every async start for this operation passes through here. userState goes unchanged to
        ''' InvokeAsync, comes back in the completed event's UserState, and is the key that
        ''' CancelAsync(userState) uses to find a pending call.
        ''' </summary>
        Public Overloads Sub ValidateTokenWithAccountAsync(ByVal Token As String, ByVal CompanyID As String, ByVal userState As Object)
            ' The callback delegate is created on first use and then reused by every later call of
            ' this operation.
            If (Me.ValidateTokenWithAccountOperationCompleted Is Nothing) Then
                ' AddressOf binds the delegate to this instance, so the completion runs against
                ' the same proxy, and reads its event field, that started the call.
                Me.ValidateTokenWithAccountOperationCompleted = AddressOf Me.OnValidateTokenWithAccountOperationCompleted
            End If
            ' Returns at once. The completed handler runs later on the synchronization context
            ' captured here, so a call started on a UI thread reports back on that thread.
            Me.InvokeAsync("ValidateTokenWithAccount", New Object() {Token, CompanyID}, Me.ValidateTokenWithAccountOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' The callback InvokeAsync runs when a ValidateTokenWithAccount call ends, whether it
        ''' ended by reply, by fault, by transport error or by cancellation.
        ''' </summary>
        Private Sub OnValidateTokenWithAccountOperationCompleted(ByVal arg As Object)
            ' When no handler is attached, the Boolean reply and any Error or Cancelled flag are
            ' dropped here.
            If (Not (Me.ValidateTokenWithAccountCompletedEvent) Is Nothing) Then
                ' arg is typed Object because the callback signature fixes it. The cast only
                ' recovers the InvokeCompletedEventArgs that the framework passes in.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results holds the reply array in the same layout Invoke returns, element 0 being
                ' the Boolean. The typed EventArgs class is what exposes it to handlers.
                RaiseEvent ValidateTokenWithAccountCompleted(Me, New ValidateTokenWithAccountCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' UserID is a Guid, a value type, so it cannot be Nothing and a value is always sent.
        ''' ProgramType travels as a plain integer.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/GenerateToken", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GenerateToken(ByVal ClientID As String, ByVal IPAddress As String, ByVal CompanyID As String, ByVal ProgramType As Integer, ByVal UserID As System.Guid) As <System.Xml.Serialization.XmlElementAttribute("GenerateTokenResult")> String
            ' Five values go out in signature order, with UserID last. ProgramType and UserID are
            ' value types and are boxed into the Object array. The Guid goes into the XML in its
            ' string form.
            Dim results() As Object = Me.Invoke("GenerateToken", New Object() {ClientID, IPAddress, CompanyID, ProgramType, UserID})
            ' results(0) is the deserialized GenerateTokenResult. If it is Nothing, CType to
            ' String leaves it Nothing rather than turning it into an empty string, so callers
            ' must handle both.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with a Nothing userState. This call cannot be told apart from any other
        ''' Nothing-state GenerateToken call in the completed event.
        ''' </summary>
        Public Overloads Sub GenerateTokenAsync(ByVal ClientID As String, ByVal IPAddress As String, ByVal CompanyID As String, ByVal ProgramType As Integer, ByVal UserID As System.Guid)
            Me.GenerateTokenAsync(ClientID, IPAddress, CompanyID, ProgramType, UserID, Nothing)
        End Sub
        
        ''' <summary>
        ''' The argument array built here must match the one in the synchronous GenerateToken in
        ''' order and count, because both are bound to the same SOAP message by position.
        ''' </summary>
        Public Overloads Sub GenerateTokenAsync(ByVal ClientID As String, ByVal IPAddress As String, ByVal CompanyID As String, ByVal ProgramType As Integer, ByVal UserID As System.Guid, ByVal userState As Object)
            ' The field is Nothing only before the first async GenerateToken call on this
            ' instance.
            If (Me.GenerateTokenOperationCompleted Is Nothing) Then
                ' The delegate is stored in a field and not created inline, so each later call
                ' reuses the same object.
                Me.GenerateTokenOperationCompleted = AddressOf Me.OnGenerateTokenOperationCompleted
            End If
            ' Returns before any network traffic completes. The token string reaches callers only
            ' through GenerateTokenCompleted.
            Me.InvokeAsync("GenerateToken", New Object() {ClientID, IPAddress, CompanyID, ProgramType, UserID}, Me.GenerateTokenOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion for GenerateToken. It runs on the synchronization context captured when the
        ''' call started.
        ''' </summary>
        Private Sub OnGenerateTokenOperationCompleted(ByVal arg As Object)
            ' No listener means the generated token is discarded.
            If (Not (Me.GenerateTokenCompletedEvent) Is Nothing) Then
                ' The cast fails only if something other than the framework calls this method with
                ' another argument type.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' GenerateTokenCompletedEventArgs takes the raw Results array. Element 0 there is
                ' the token String.
                RaiseEvent GenerateTokenCompleted(Me, New GenerateTokenCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The result is a DataSet rebuilt from the XML the service returns. Which tables and
        ''' columns it holds is decided by the service, not by this client.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/GetAccountInformation", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAccountInformation(ByVal CompanyID As String) As <System.Xml.Serialization.XmlElementAttribute("GetAccountInformationResult")> System.Data.DataSet
            ' A one-element array. The CompanyID string is sent as given, and Nothing is passed on
            ' as Nothing.
            Dim results() As Object = Me.Invoke("GetAccountInformation", New Object() {CompanyID})
            ' The cast does not copy. The caller receives the DataSet object that deserialization
            ' built for this reply.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' Forwards to the two-argument overload with no state object.
        ''' </summary>
        Public Overloads Sub GetAccountInformationAsync(ByVal CompanyID As String)
            ' Passing Nothing keeps this call on the same code path as a caller-supplied state.
            Me.GetAccountInformationAsync(CompanyID, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same pattern as the other async starters: lazy callback, then InvokeAsync with the same
        ''' argument array as the blocking call.
        ''' </summary>
        Public Overloads Sub GetAccountInformationAsync(ByVal CompanyID As String, ByVal userState As Object)
            ' Checked on every call. It is assigned only once per instance.
            If (Me.GetAccountInformationOperationCompleted Is Nothing) Then
                ' The bound delegate refers to OnGetAccountInformationOperationCompleted on this
                ' proxy.
                Me.GetAccountInformationOperationCompleted = AddressOf Me.OnGetAccountInformationOperationCompleted
            End If
            ' The DataSet arrives later through GetAccountInformationCompleted. It is never the
            ' return value of this Sub.
            Me.InvokeAsync("GetAccountInformation", New Object() {CompanyID}, Me.GetAccountInformationOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once per finished GetAccountInformation async call.
        ''' </summary>
        Private Sub OnGetAccountInformationOperationCompleted(ByVal arg As Object)
            ' With no handler, the deserialized DataSet is built and then discarded.
            If (Not (Me.GetAccountInformationCompletedEvent) Is Nothing) Then
                ' The framework stores the outcome in InvokeCompletedEventArgs. This line only
                ' retypes it.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results(0) inside the new EventArgs is the DataSet, or Nothing when Error is
                ' set.
                RaiseEvent GetAccountInformationCompleted(Me, New GetAccountInformationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The attribute's action string must match the one the service expects for
        ''' GetMSSyndication. The call is routed by it, not by the method name.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/GetMSSyndication", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetMSSyndication() As <System.Xml.Serialization.XmlElementAttribute("GetMSSyndicationResult")> System.Data.DataSet
            ' New Object(-1) {} is an empty array, because an upper bound of -1 gives zero
            ' elements. The operation takes no arguments, but Invoke still needs an array.
            Dim results() As Object = Me.Invoke("GetMSSyndication", New Object(-1) {})
            ' The single return element is the DataSet. There are no parameters, so nothing else
            ' comes back.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' The shortest entry point in the class. It has no operation arguments and no state.
        ''' </summary>
        Public Overloads Sub GetMSSyndicationAsync()
            ' The argument is the userState. There are no operation parameters to forward.
            Me.GetMSSyndicationAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' userState is the only parameter because the operation itself takes none.
        ''' </summary>
        Public Overloads Sub GetMSSyndicationAsync(ByVal userState As Object)
            ' First call on this instance creates the callback. Later calls skip this.
            If (Me.GetMSSyndicationOperationCompleted Is Nothing) Then
                ' The callback points at this proxy's GetMSSyndication completion handler.
                Me.GetMSSyndicationOperationCompleted = AddressOf Me.OnGetMSSyndicationOperationCompleted
            End If
            ' The same zero-length array as in the synchronous call. InvokeAsync also needs a
            ' non-null parameter array even when the operation has no inputs.
            Me.InvokeAsync("GetMSSyndication", New Object(-1) {}, Me.GetMSSyndicationOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion for GetMSSyndication. Its outcome is visible only through the event.
        ''' </summary>
        Private Sub OnGetMSSyndicationOperationCompleted(ByVal arg As Object)
            ' No handler, no event, and the result is lost.
            If (Not (Me.GetMSSyndicationCompletedEvent) Is Nothing) Then
                ' Recovers the framework's completion data from the Object argument.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed EventArgs receives Results, whose element 0 is the syndication
                ' DataSet.
                RaiseEvent GetMSSyndicationCompleted(Me, New GetMSSyndicationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' UsersVersion is a Decimal, so a version such as 2.15 is sent exactly. A Double would
        ''' carry a binary approximation of that value instead.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/CheckForUpdate", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckForUpdate(ByVal ProgramType As Integer, ByVal UsersVersion As Decimal) As <System.Xml.Serialization.XmlElementAttribute("CheckForUpdateResult")> Boolean
            ' ProgramType and UsersVersion are boxed in signature order. The Decimal keeps its
            ' exact digits in the XML.
            Dim results() As Object = Me.Invoke("CheckForUpdate", New Object() {ProgramType, UsersVersion})
            ' Boolean answer from the service. The comparison itself happens on the server, and
            ' this client only unpacks it.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Forwards with no state. Callers that check several program types at once need the
        ''' overload that takes a state object to tell replies apart.
        ''' </summary>
        Public Overloads Sub CheckForUpdateAsync(ByVal ProgramType As Integer, ByVal UsersVersion As Decimal)
            ' Nothing here becomes the UserState seen in CheckForUpdateCompleted.
            Me.CheckForUpdateAsync(ProgramType, UsersVersion, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same argument order as CheckForUpdate. Swapping the Integer and the Decimal would not
        ''' compile here, but it would in an Object array built by hand.
        ''' </summary>
        Public Overloads Sub CheckForUpdateAsync(ByVal ProgramType As Integer, ByVal UsersVersion As Decimal, ByVal userState As Object)
            ' Lazily set, once per proxy instance.
            If (Me.CheckForUpdateOperationCompleted Is Nothing) Then
                ' Binds the CheckForUpdate completion handler to this instance.
                Me.CheckForUpdateOperationCompleted = AddressOf Me.OnCheckForUpdateOperationCompleted
            End If
            ' Starts the version check without blocking. The Boolean is delivered in
            ' CheckForUpdateCompleted.
            Me.InvokeAsync("CheckForUpdate", New Object() {ProgramType, UsersVersion}, Me.CheckForUpdateOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Called by the framework when an async CheckForUpdate ends, whatever the outcome.
        ''' </summary>
        Private Sub OnCheckForUpdateOperationCompleted(ByVal arg As Object)
            ' The update answer is dropped when no handler is attached.
            If (Not (Me.CheckForUpdateCompletedEvent) Is Nothing) Then
                ' This is always the framework's InvokeCompletedEventArgs for this call.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results(0) in the event is the boxed Boolean from the reply.
                RaiseEvent CheckForUpdateCompleted(Me, New CheckForUpdateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Returns the same Decimal form that CheckForUpdate and GetSetupFileURL take, so its
        ''' result can be passed back to them unchanged.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/CurrentVersionNumber", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CurrentVersionNumber(ByVal ProgramType As Integer) As <System.Xml.Serialization.XmlElementAttribute("CurrentVersionNumberResult")> Decimal
            ' A single Integer argument, boxed into the array.
            Dim results() As Object = Me.Invoke("CurrentVersionNumber", New Object() {ProgramType})
            ' Unboxes the Decimal reply. CType from Object goes through the runtime conversion
            ' helpers, so a boxed Decimal comes back exactly as it was.
            Return CType(results(0),Decimal)
        End Function
        
        ''' <summary>
        ''' No-state form of the version query.
        ''' </summary>
        Public Overloads Sub CurrentVersionNumberAsync(ByVal ProgramType As Integer)
            ' Forwards to the overload that owns the callback setup.
            Me.CurrentVersionNumberAsync(ProgramType, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same structure as the other async starters. Only the operation name and arguments
        ''' differ.
        ''' </summary>
        Public Overloads Sub CurrentVersionNumberAsync(ByVal ProgramType As Integer, ByVal userState As Object)
            ' Set on first use and then kept for the life of the proxy.
            If (Me.CurrentVersionNumberOperationCompleted Is Nothing) Then
                ' The delegate targets this instance's CurrentVersionNumber completion.
                Me.CurrentVersionNumberOperationCompleted = AddressOf Me.OnCurrentVersionNumberOperationCompleted
            End If
            ' The Decimal version arrives only through CurrentVersionNumberCompleted.
            Me.InvokeAsync("CurrentVersionNumber", New Object() {ProgramType}, Me.CurrentVersionNumberOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion for CurrentVersionNumber.
        ''' </summary>
        Private Sub OnCurrentVersionNumberOperationCompleted(ByVal arg As Object)
            ' No handler means the version number is lost.
            If (Not (Me.CurrentVersionNumberCompletedEvent) Is Nothing) Then
                ' Recovers the completion data passed as Object.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results(0) in the event holds the Decimal version.
                RaiseEvent CurrentVersionNumberCompleted(Me, New CurrentVersionNumberCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The SOAP action names GetSetupFileURL exactly as spelled. Renaming the method without
        ''' changing both the attribute and the Invoke string would break the call.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/GetSetupFileURL", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSetupFileURL(ByVal ProgramType As Integer, ByVal version As Decimal) As <System.Xml.Serialization.XmlElementAttribute("GetSetupFileURLResult")> String
            ' ProgramType first, then version, matching the signature. version is the same Decimal
            ' form that CurrentVersionNumber returns.
            Dim results() As Object = Me.Invoke("GetSetupFileURL", New Object() {ProgramType, version})
            ' The URL comes back as a plain String. If results(0) is Nothing, it stays Nothing.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with no state object.
        ''' </summary>
        Public Overloads Sub GetSetupFileURLAsync(ByVal ProgramType As Integer, ByVal version As Decimal)
            ' Passes both operation arguments through unchanged.
            Me.GetSetupFileURLAsync(ProgramType, version, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same argument array as the synchronous GetSetupFileURL.
        ''' </summary>
        Public Overloads Sub GetSetupFileURLAsync(ByVal ProgramType As Integer, ByVal version As Decimal, ByVal userState As Object)
            ' Created on first use.
            If (Me.GetSetupFileURLOperationCompleted Is Nothing) Then
                ' Bound to this instance's GetSetupFileURL completion.
                Me.GetSetupFileURLOperationCompleted = AddressOf Me.OnGetSetupFileURLOperationCompleted
            End If
            ' The URL string arrives later in GetSetupFileURLCompleted.
            Me.InvokeAsync("GetSetupFileURL", New Object() {ProgramType, version}, Me.GetSetupFileURLOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when an async GetSetupFileURL call ends.
        ''' </summary>
        Private Sub OnGetSetupFileURLOperationCompleted(ByVal arg As Object)
            ' Without a handler, the URL is discarded.
            If (Not (Me.GetSetupFileURLCompletedEvent) Is Nothing) Then
                ' Retypes the callback argument to the framework's completion data.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results(0) in the event holds the URL String.
                RaiseEvent GetSetupFileURLCompleted(Me, New GetSetupFileURLCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The result type is Long, a 64-bit value, so the service's answer is not limited to the
        ''' Integer range used by the other numeric replies.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/AvailableApplicationFeatures", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AvailableApplicationFeatures(ByVal CompanyID As String, ByVal WebServiceType As Integer) As <System.Xml.Serialization.XmlElementAttribute("AvailableApplicationFeaturesResult")> Long
            ' CompanyID then WebServiceType. The Integer is boxed.
            Dim results() As Object = Me.Invoke("AvailableApplicationFeatures", New Object() {CompanyID, WebServiceType})
            ' Unboxes the Long reply. Storing it in an Integer would fail for values outside the
            ' 32-bit range.
            Return CType(results(0),Long)
        End Function
        
        ''' <summary>
        ''' No-state form.
        ''' </summary>
        Public Overloads Sub AvailableApplicationFeaturesAsync(ByVal CompanyID As String, ByVal WebServiceType As Integer)
            ' Forwards both arguments unchanged.
            Me.AvailableApplicationFeaturesAsync(CompanyID, WebServiceType, Nothing)
        End Sub
        
        ''' <summary>
        ''' Follows the shared pattern of lazy callback then InvokeAsync.
        ''' </summary>
        Public Overloads Sub AvailableApplicationFeaturesAsync(ByVal CompanyID As String, ByVal WebServiceType As Integer, ByVal userState As Object)
            ' Set only on the first async call for this operation.
            If (Me.AvailableApplicationFeaturesOperationCompleted Is Nothing) Then
                ' Targets this proxy's AvailableApplicationFeatures completion.
                Me.AvailableApplicationFeaturesOperationCompleted = AddressOf Me.OnAvailableApplicationFeaturesOperationCompleted
            End If
            ' The Long result reaches callers only through the completed event.
            Me.InvokeAsync("AvailableApplicationFeatures", New Object() {CompanyID, WebServiceType}, Me.AvailableApplicationFeaturesOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion for AvailableApplicationFeatures.
        ''' </summary>
        Private Sub OnAvailableApplicationFeaturesOperationCompleted(ByVal arg As Object)
            ' The Long is dropped when no handler is attached.
            If (Not (Me.AvailableApplicationFeaturesCompletedEvent) Is Nothing) Then
                ' Recovers the framework's completion data.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results(0) in the event is the boxed Long.
                RaiseEvent AvailableApplicationFeaturesCompleted(Me, New AvailableApplicationFeaturesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Keyed by the account Guid, while AccountSubscriptionPlanByCompanyID is keyed by the
        ''' company string. The two keys are different types and cannot be swapped.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/AccountSubscriptionPlan", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AccountSubscriptionPlan(ByVal accountID As System.Guid) As <System.Xml.Serialization.XmlElementAttribute("AccountSubscriptionPlanResult")> Integer
            ' The Guid goes out in its string form inside the XML.
            Dim results() As Object = Me.Invoke("AccountSubscriptionPlan", New Object() {accountID})
            ' Integer plan value. Its meaning is defined by the service.
            Return CType(results(0),Integer)
        End Function
        
        ''' <summary>
        ''' No-state form of the Guid-keyed plan lookup.
        ''' </summary>
        Public Overloads Sub AccountSubscriptionPlanAsync(ByVal accountID As System.Guid)
            ' Forwards the Guid unchanged.
            Me.AccountSubscriptionPlanAsync(accountID, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same Guid argument as the synchronous call.
        ''' </summary>
        Public Overloads Sub AccountSubscriptionPlanAsync(ByVal accountID As System.Guid, ByVal userState As Object)
            ' Lazily created callback.
            If (Me.AccountSubscriptionPlanOperationCompleted Is Nothing) Then
                ' Bound to this instance's completion handler.
                Me.AccountSubscriptionPlanOperationCompleted = AddressOf Me.OnAccountSubscriptionPlanOperationCompleted
            End If
            ' The plan Integer arrives through AccountSubscriptionPlanCompleted.
            Me.InvokeAsync("AccountSubscriptionPlan", New Object() {accountID}, Me.AccountSubscriptionPlanOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion for the Guid-keyed plan lookup.
        ''' </summary>
        Private Sub OnAccountSubscriptionPlanOperationCompleted(ByVal arg As Object)
            ' No handler, no result.
            If (Not (Me.AccountSubscriptionPlanCompletedEvent) Is Nothing) Then
                ' Retypes the callback argument.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results(0) in the event is the Integer plan.
                RaiseEvent AccountSubscriptionPlanCompleted(Me, New AccountSubscriptionPlanCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The company-string counterpart of AccountSubscriptionPlan. It returns the same Integer
        ''' type.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/AccountSubscriptionPlanByCompanyID", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AccountSubscriptionPlanByCompanyID(ByVal CompanyID As String) As <System.Xml.Serialization.XmlElementAttribute("AccountSubscriptionPlanByCompanyIDResult")> Integer
            ' CompanyID is sent as a string. An empty string and Nothing are serialized
            ' differently and reach the service as different inputs.
            Dim results() As Object = Me.Invoke("AccountSubscriptionPlanByCompanyID", New Object() {CompanyID})
            ' Unboxes the Integer plan.
            Return CType(results(0),Integer)
        End Function
        
        ''' <summary>
        ''' No-state form.
        ''' </summary>
        Public Overloads Sub AccountSubscriptionPlanByCompanyIDAsync(ByVal CompanyID As String)
            ' Forwards CompanyID.
            Me.AccountSubscriptionPlanByCompanyIDAsync(CompanyID, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same argument array as the synchronous call.
        ''' </summary>
        Public Overloads Sub AccountSubscriptionPlanByCompanyIDAsync(ByVal CompanyID As String, ByVal userState As Object)
            ' First-use creation of the callback.
            If (Me.AccountSubscriptionPlanByCompanyIDOperationCompleted Is Nothing) Then
                ' Bound to this instance's completion handler.
                Me.AccountSubscriptionPlanByCompanyIDOperationCompleted = AddressOf Me.OnAccountSubscriptionPlanByCompanyIDOperationCompleted
            End If
            ' The result comes back through AccountSubscriptionPlanByCompanyIDCompleted.
            Me.InvokeAsync("AccountSubscriptionPlanByCompanyID", New Object() {CompanyID}, Me.AccountSubscriptionPlanByCompanyIDOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion for the company-keyed plan lookup.
        ''' </summary>
        Private Sub OnAccountSubscriptionPlanByCompanyIDOperationCompleted(ByVal arg As Object)
            ' Discards the result when nobody listens.
            If (Not (Me.AccountSubscriptionPlanByCompanyIDCompletedEvent) Is Nothing) Then
                ' Recovers the completion data.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results(0) in the event is the Integer plan.
                RaiseEvent AccountSubscriptionPlanByCompanyIDCompleted(Me, New AccountSubscriptionPlanByCompanyIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Keyed by the company string, like AccountSubscriptionPlanByCompanyID.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/AccountIsTrial", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AccountIsTrial(ByVal CompanyID As String) As <System.Xml.Serialization.XmlElementAttribute("AccountIsTrialResult")> Boolean
            ' A single CompanyID argument.
            Dim results() As Object = Me.Invoke("AccountIsTrial", New Object() {CompanyID})
            ' Boolean reply from the service.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' No-state form.
        ''' </summary>
        Public Overloads Sub AccountIsTrialAsync(ByVal CompanyID As String)
            ' Forwards CompanyID.
            Me.AccountIsTrialAsync(CompanyID, Nothing)
        End Sub
        
        ''' <summary>
        ''' Shared async pattern.
        ''' </summary>
        Public Overloads Sub AccountIsTrialAsync(ByVal CompanyID As String, ByVal userState As Object)
            ' Callback created once.
            If (Me.AccountIsTrialOperationCompleted Is Nothing) Then
                ' Bound to this instance's AccountIsTrial completion.
                Me.AccountIsTrialOperationCompleted = AddressOf Me.OnAccountIsTrialOperationCompleted
            End If
            ' The Boolean arrives through AccountIsTrialCompleted.
            Me.InvokeAsync("AccountIsTrial", New Object() {CompanyID}, Me.AccountIsTrialOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion for AccountIsTrial.
        ''' </summary>
        Private Sub OnAccountIsTrialOperationCompleted(ByVal arg As Object)
            ' No handler means the flag is lost.
            If (Not (Me.AccountIsTrialCompletedEvent) Is Nothing) Then
                ' Retypes the callback argument.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results(0) in the event is the Boolean flag.
                RaiseEvent AccountIsTrialCompleted(Me, New AccountIsTrialCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The limits come back as a String, and any parsing into numbers is left to the caller.
        ''' AccountBalance below returns a String the same way.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/AccountAPILimits", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AccountAPILimits(ByVal CompanyID As String) As <System.Xml.Serialization.XmlElementAttribute("AccountAPILimitsResult")> String
            ' Company-keyed, with one string argument.
            Dim results() As Object = Me.Invoke("AccountAPILimits", New Object() {CompanyID})
            ' The String reply is passed on unparsed.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' No-state form.
        ''' </summary>
        Public Overloads Sub AccountAPILimitsAsync(ByVal CompanyID As String)
            ' Forwards CompanyID.
            Me.AccountAPILimitsAsync(CompanyID, Nothing)
        End Sub
        
        ''' <summary>
        ''' Shared async pattern.
        ''' </summary>
        Public Overloads Sub AccountAPILimitsAsync(ByVal CompanyID As String, ByVal userState As Object)
            ' Callback created once.
            If (Me.AccountAPILimitsOperationCompleted Is Nothing) Then
                ' Bound to this proxy.
                Me.AccountAPILimitsOperationCompleted = AddressOf Me.OnAccountAPILimitsOperationCompleted
            End If
            ' The limits String arrives through AccountAPILimitsCompleted.
            Me.InvokeAsync("AccountAPILimits", New Object() {CompanyID}, Me.AccountAPILimitsOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion for AccountAPILimits.
        ''' </summary>
        Private Sub OnAccountAPILimitsOperationCompleted(ByVal arg As Object)
            ' Dropped when no handler is attached.
            If (Not (Me.AccountAPILimitsCompletedEvent) Is Nothing) Then
                ' Retypes the callback argument.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results(0) in the event holds the limits String.
                RaiseEvent AccountAPILimitsCompleted(Me, New AccountAPILimitsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Keyed by the account Guid, like AccountSubscriptionPlan and AccountBalance. The
        ''' operations above that take CompanyID use the company string instead.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/AccountSummary", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AccountSummary(ByVal accountID As System.Guid) As <System.Xml.Serialization.XmlElementAttribute("AccountSummaryResult")> System.Data.DataSet
            ' A single Guid argument.
            Dim results() As Object = Me.Invoke("AccountSummary", New Object() {accountID})
            ' The DataSet built from the reply. Its tables come from the service.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' No-state form.
        ''' </summary>
        Public Overloads Sub AccountSummaryAsync(ByVal accountID As System.Guid)
            ' Forwards the Guid.
            Me.AccountSummaryAsync(accountID, Nothing)
        End Sub
        
        ''' <summary>
        ''' Shared async pattern.
        ''' </summary>
        Public Overloads Sub AccountSummaryAsync(ByVal accountID As System.Guid, ByVal userState As Object)
            ' Callback created once.
            If (Me.AccountSummaryOperationCompleted Is Nothing) Then
                ' Bound to this instance.
                Me.AccountSummaryOperationCompleted = AddressOf Me.OnAccountSummaryOperationCompleted
            End If
            ' The DataSet arrives through AccountSummaryCompleted.
            Me.InvokeAsync("AccountSummary", New Object() {accountID}, Me.AccountSummaryOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion for AccountSummary.
        ''' </summary>
        Private Sub OnAccountSummaryOperationCompleted(ByVal arg As Object)
            ' Dropped when no handler is attached.
            If (Not (Me.AccountSummaryCompletedEvent) Is Nothing) Then
                ' Retypes the callback argument.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results(0) in the event is the summary DataSet.
                RaiseEvent AccountSummaryCompleted(Me, New AccountSummaryCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Guid-keyed, returning a String.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/AccountBalance", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AccountBalance(ByVal accountID As System.Guid) As <System.Xml.Serialization.XmlElementAttribute("AccountBalanceResult")> String
            ' A single Guid argument, boxed.
            Dim results() As Object = Me.Invoke("AccountBalance", New Object() {accountID})
            ' The String is returned unparsed. Turning it into a number is left to the caller.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' No-state form.
        ''' </summary>
        Public Overloads Sub AccountBalanceAsync(ByVal accountID As System.Guid)
            ' Forwards the Guid.
            Me.AccountBalanceAsync(accountID, Nothing)
        End Sub
        
        ''' <summary>
        ''' Shared async pattern.
        ''' </summary>
        Public Overloads Sub AccountBalanceAsync(ByVal accountID As System.Guid, ByVal userState As Object)
            ' Callback created once.
            If (Me.AccountBalanceOperationCompleted Is Nothing) Then
                ' Bound to this instance.
                Me.AccountBalanceOperationCompleted = AddressOf Me.OnAccountBalanceOperationCompleted
            End If
            ' The balance String arrives through AccountBalanceCompleted.
            Me.InvokeAsync("AccountBalance", New Object() {accountID}, Me.AccountBalanceOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion for AccountBalance.
        ''' </summary>
        Private Sub OnAccountBalanceOperationCompleted(ByVal arg As Object)
            ' Dropped when no handler is attached.
            If (Not (Me.AccountBalanceCompletedEvent) Is Nothing) Then
                ' Retypes the callback argument.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results(0) in the event is the balance String.
                RaiseEvent AccountBalanceCompleted(Me, New AccountBalanceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' effectiveDate is a String here and is sent exactly as given, with no date formatting on
        ''' the client side. CreateChangeOrder below takes a Date instead.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/CreateChangeOrder2", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub CreateChangeOrder2(ByVal accountID As System.Guid, ByVal paymentMethod As Integer, ByVal subscriptionPlan As Integer, ByVal effectiveDate As String)
            ' No return value is read. Success is known only by the absence of an exception.
            Me.Invoke("CreateChangeOrder2", New Object() {accountID, paymentMethod, subscriptionPlan, effectiveDate})
        End Sub
        
        ''' <summary>
        ''' No-state form. A caller with several orders in flight cannot tell which one a completion
        ''' belongs to.
        ''' </summary>
        Public Overloads Sub CreateChangeOrder2Async(ByVal accountID As System.Guid, ByVal paymentMethod As Integer, ByVal subscriptionPlan As Integer, ByVal effectiveDate As String)
            ' Forwards all four order arguments unchanged, plus Nothing.
            Me.CreateChangeOrder2Async(accountID, paymentMethod, subscriptionPlan, effectiveDate, Nothing)
        End Sub
        
        ''' <summary>
        ''' The argument order must match CreateChangeOrder2 exactly. paymentMethod and
        ''' subscriptionPlan are both Integers, so swapping them compiles without error.
        ''' </summary>
        Public Overloads Sub CreateChangeOrder2Async(ByVal accountID As System.Guid, ByVal paymentMethod As Integer, ByVal subscriptionPlan As Integer, ByVal effectiveDate As String, ByVal userState As Object)
            ' Callback created once.
            If (Me.CreateChangeOrder2OperationCompleted Is Nothing) Then
                ' Bound to this instance's CreateChangeOrder2 completion.
                Me.CreateChangeOrder2OperationCompleted = AddressOf Me.OnCreateChangeOrder2OperationCompleted
            End If
            ' The order goes out when this returns, and only the completed event reports whether
            ' it succeeded.
            Me.InvokeAsync("CreateChangeOrder2", New Object() {accountID, paymentMethod, subscriptionPlan, effectiveDate}, Me.CreateChangeOrder2OperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion for CreateChangeOrder2. There is no Results to read.
        ''' </summary>
        Private Sub OnCreateChangeOrder2OperationCompleted(ByVal arg As Object)
            ' When no handler is attached, a failed order goes unnoticed.
            If (Not (Me.CreateChangeOrder2CompletedEvent) Is Nothing) Then
                ' The completion data still holds the Error and Cancelled flags that are needed
                ' below.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The operation returns nothing, so the event carries a plain
                ' AsyncCompletedEventArgs. Its Error is the only signal that the order failed.
                RaiseEvent CreateChangeOrder2Completed(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' effectiveDate is a Date, which the XML serializer writes as an xsd:dateTime.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/CreateChangeOrder", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub CreateChangeOrder(ByVal accountID As System.Guid, ByVal paymentMethod As Integer, ByVal subscriptionPlan As Integer, ByVal effectiveDate As Date)
            ' How the time offset is written depends on effectiveDate's Kind. Utc is written with
            ' a Z, Local with the machine's offset, and Unspecified with no offset at all.
            Me.Invoke("CreateChangeOrder", New Object() {accountID, paymentMethod, subscriptionPlan, effectiveDate})
        End Sub
        
        ''' <summary>
        ''' The Date overload without state. effectiveDate's Kind still decides how the offset is
        ''' written.
        ''' </summary>
        Public Overloads Sub CreateChangeOrderAsync(ByVal accountID As System.Guid, ByVal paymentMethod As Integer, ByVal subscriptionPlan As Integer, ByVal effectiveDate As Date)
            ' Forwards the four order arguments and Nothing as userState.
            Me.CreateChangeOrderAsync(accountID, paymentMethod, subscriptionPlan, effectiveDate, Nothing)
        End Sub
        
    End Class
    
End Namespace
