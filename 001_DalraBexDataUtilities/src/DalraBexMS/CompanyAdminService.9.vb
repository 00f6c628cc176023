' Client-side SOAP calls for a company administration web service. The calls fetch, store and
' delete order and user files, read and update order signatures, list and publish report
' templates, manage API keys, and ask whether an address was logged as a geocoding failure. Each
' operation has a blocking method that passes its arguments to the inherited Invoke and casts the
' first result, and most also have a pair of Async overloads that start the same call through
' InvokeAsync. The Async overloads create one completion delegate per operation on first use and
' reuse it afterwards. When a call finishes, a private handler repackages the
' InvokeCompletedEventArgs and raises the matching Completed event, but only if a handler is
' attached. The operation-name string given to Invoke and InvokeAsync is how the base class finds
' the SOAP attribute, so it must stay equal to the blocking method's name.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace DalraBex.DataUtilities.DalraBexMS
    
    Partial Public Class CompanyAdminService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Document/literal wrapped binding: the parameters are written as child elements of one
        ''' wrapper element named after the operation in the request namespace, and the reply is
        ''' read from a wrapper in the response namespace. The first argument becomes the SOAPAction
        ''' header that the server routes on.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetOrderFile", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetOrderFile(ByVal ID As System.Guid) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Invoke looks up the method with this name on the class, reads its SOAP attribute,
            ' and serializes the array against that method's parameters in order. It then sends
            ' the request and blocks until the reply arrives; a SOAP fault comes back as a
            ' SoapException thrown from this line, not as a value.
            Dim results() As Object = Me.Invoke("GetOrderFile", New Object() {ID})
            ' Index 0 of the result array holds the operation's return value, with any out
            ' parameters after it. The serializer has already decoded the base64 text into bytes,
            ' and if results(0) is Nothing the cast gives Nothing rather than throwing.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Passes Nothing as userState, so the completed event carries no caller token that could
        ''' tell overlapping GetOrderFile calls apart.
        ''' </summary>
        Public Overloads Sub GetOrderFileAsync(ByVal ID As System.Guid)
            Me.GetOrderFileAsync(ID, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState is handed unchanged to the completed event's UserState, and it is also the
        ''' value the inherited CancelAsync uses to find a pending call.
        ''' </summary>
        Public Overloads Sub GetOrderFileAsync(ByVal ID As System.Guid, ByVal userState As Object)
            ' The callback delegate is made only the first time and then cached, so later calls
            ' reuse the same instance instead of allocating a new one each time.
            If (Me.GetOrderFileOperationCompleted Is Nothing) Then
                Me.GetOrderFileOperationCompleted = AddressOf Me.OnGetOrderFileOperationCompleted
            End If
            ' Returns at once while the request runs in the background. The callback is posted
            ' through the synchronization context captured when this call started, so in a UI
            ' application the handler runs on the calling thread.
            Me.InvokeAsync("GetOrderFile", New Object() {ID}, Me.GetOrderFileOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' arg is typed Object because the callback is a SendOrPostCallback. Its Results array has
        ''' the same layout as the array Invoke returns, and its Error holds any fault or transport
        ''' exception from the call.
        ''' </summary>
        Private Sub OnGetOrderFileOperationCompleted(ByVal arg As Object)
            ' Visual Basic backs the GetOrderFileCompleted event with a hidden delegate field
            ' named GetOrderFileCompletedEvent. When that field is Nothing no handler is attached,
            ' so the cast and the event-args allocation are skipped.
            If (Not (Me.GetOrderFileCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results is passed whole, not unpacked here, together with Error, Cancelled and
                ' UserState, so a failed or cancelled call still reaches subscribers.
                RaiseEvent GetOrderFileCompleted(Me, New GetOrderFileCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same binding as GetOrderFile; only the SOAPAction and the operation name differ, and the
        ''' Guid is written as its text form inside the ID element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetUserFile", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetUserFile(ByVal ID As System.Guid) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' The operation name here must match GetUserFile exactly, because Invoke uses it to
            ' find this method's attribute and parameters.
            Dim results() As Object = Me.Invoke("GetUserFile", New Object() {ID})
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub GetUserFileAsync(ByVal ID As System.Guid)
            Me.GetUserFileAsync(ID, Nothing)
        End Sub
        
        ''' <summary>
        ''' Keeps its own cached delegate and its own event, separate from the order-file operation,
        ''' so handlers for one never see results of the other.
        ''' </summary>
        Public Overloads Sub GetUserFileAsync(ByVal ID As System.Guid, ByVal userState As Object)
            If (Me.GetUserFileOperationCompleted Is Nothing) Then
                Me.GetUserFileOperationCompleted = AddressOf Me.OnGetUserFileOperationCompleted
            End If
            Me.InvokeAsync("GetUserFile", New Object() {ID}, Me.GetUserFileOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetUserFileOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetUserFileCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' userState comes back exactly as it was passed to GetUserFileAsync, which lets a
                ' handler match this completion to the call that started it.
                RaiseEvent GetUserFileCompleted(Me, New GetUserFileCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Contents is base64 encoded in the body, which makes it about one third larger: a
        ''' 3,000-byte file becomes 4,000 characters. FileSize travels as its own integer, and
        ''' nothing here compares it with Contents.Length.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/SetOrderFile", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SetOrderFile(ByVal ID As System.Guid, ByVal TrackingID As System.Guid, ByVal FileName As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal Contents() As Byte, ByVal FileSize As Integer, ByVal LastModifiedBy As System.Guid)
            ' A Sub operation reads nothing from Invoke's result array; success is shown only by
            ' the absence of an exception.
            Me.Invoke("SetOrderFile", New Object() {ID, TrackingID, FileName, Contents, FileSize, LastModifiedBy})
        End Sub
        
        ''' <summary>
        ''' Passes Nothing as the final userState, so completions of overlapping uploads cannot be
        ''' told apart by token.
        ''' </summary>
        Public Overloads Sub SetOrderFileAsync(ByVal ID As System.Guid, ByVal TrackingID As System.Guid, ByVal FileName As String, ByVal Contents() As Byte, ByVal FileSize As Integer, ByVal LastModifiedBy As System.Guid)
            Me.SetOrderFileAsync(ID, TrackingID, FileName, Contents, FileSize, LastModifiedBy, Nothing)
        End Sub
        
        Public Overloads Sub SetOrderFileAsync(ByVal ID As System.Guid, ByVal TrackingID As System.Guid, ByVal FileName As String, ByVal Contents() As Byte, ByVal FileSize As Integer, ByVal LastModifiedBy As System.Guid, ByVal userState As Object)
            If (Me.SetOrderFileOperationCompleted Is Nothing) Then
                Me.SetOrderFileOperationCompleted = AddressOf Me.OnSetOrderFileOperationCompleted
            End If
            ' The array order must match SetOrderFile's parameter list, because the arguments are
            ' mapped to parameters by position, not by name.
            Me.InvokeAsync("SetOrderFile", New Object() {ID, TrackingID, FileName, Contents, FileSize, LastModifiedBy}, Me.SetOrderFileOperationCompleted, userState)
        End Sub
        
        Private Sub OnSetOrderFileOperationCompleted(ByVal arg As Object)
            If (Not (Me.SetOrderFileCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The operation returns nothing, so there is no Results to expose and a plain
                ' AsyncCompletedEventArgs with Error, Cancelled and UserState is enough.
                RaiseEvent SetOrderFileCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same six-argument shape as SetOrderFile, except that the second Guid is a UserID rather
        ''' than a TrackingID.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/SetUserFile", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SetUserFile(ByVal ID As System.Guid, ByVal UserID As System.Guid, ByVal FileName As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal Contents() As Byte, ByVal FileSize As Integer, ByVal LastModifiedBy As System.Guid)
            ' Swapping two Guid entries in this array would still compile and send, but the server
            ' would read them under the wrong element names, so the order must stay as declared.
            Me.Invoke("SetUserFile", New Object() {ID, UserID, FileName, Contents, FileSize, LastModifiedBy})
        End Sub
        
        Public Overloads Sub SetUserFileAsync(ByVal ID As System.Guid, ByVal UserID As System.Guid, ByVal FileName As String, ByVal Contents() As Byte, ByVal FileSize As Integer, ByVal LastModifiedBy As System.Guid)
            Me.SetUserFileAsync(ID, UserID, FileName, Contents, FileSize, LastModifiedBy, Nothing)
        End Sub
        
        Public Overloads Sub SetUserFileAsync(ByVal ID As System.Guid, ByVal UserID As System.Guid, ByVal FileName As String, ByVal Contents() As Byte, ByVal FileSize As Integer, ByVal LastModifiedBy As System.Guid, ByVal userState As Object)
            If (Me.SetUserFileOperationCompleted Is Nothing) Then
                Me.SetUserFileOperationCompleted = AddressOf Me.OnSetUserFileOperationCompleted
            End If
            ' Contents is placed in the argument array as is, so changing the caller's array
            ' before the background send finishes can change what gets sent.
            Me.InvokeAsync("SetUserFile", New Object() {ID, UserID, FileName, Contents, FileSize, LastModifiedBy}, Me.SetUserFileOperationCompleted, userState)
        End Sub
        
        Private Sub OnSetUserFileOperationCompleted(ByVal arg As Object)
            If (Not (Me.SetUserFileCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Only Error tells a handler whether the upload failed, because the event carries
                ' no result.
                RaiseEvent SetUserFileCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends only the ID; the reply has no return element, so a failure shows up only as a
        ''' thrown SoapException.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/DeleteOrderFile", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub DeleteOrderFile(ByVal ID As System.Guid)
            Me.Invoke("DeleteOrderFile", New Object() {ID})
        End Sub
        
        Public Overloads Sub DeleteOrderFileAsync(ByVal ID As System.Guid)
            Me.DeleteOrderFileAsync(ID, Nothing)
        End Sub
        
        ''' <summary>
        ''' An ID with no matching file gets no special handling here; whatever the server does
        ''' comes back as success or as Error.
        ''' </summary>
        Public Overloads Sub DeleteOrderFileAsync(ByVal ID As System.Guid, ByVal userState As Object)
            If (Me.DeleteOrderFileOperationCompleted Is Nothing) Then
                Me.DeleteOrderFileOperationCompleted = AddressOf Me.OnDeleteOrderFileOperationCompleted
            End If
            Me.InvokeAsync("DeleteOrderFile", New Object() {ID}, Me.DeleteOrderFileOperationCompleted, userState)
        End Sub
        
        Private Sub OnDeleteOrderFileOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteOrderFileCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Subscribers must check Error and Cancelled themselves, since a delete that
                ' failed raises the same event as one that worked.
                RaiseEvent DeleteOrderFileCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Mirrors DeleteOrderFile for user files; the two share no state, so deleting one kind
        ''' never touches the other.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/DeleteUserFile", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub DeleteUserFile(ByVal ID As System.Guid)
            Me.Invoke("DeleteUserFile", New Object() {ID})
        End Sub
        
        Public Overloads Sub DeleteUserFileAsync(ByVal ID As System.Guid)
            Me.DeleteUserFileAsync(ID, Nothing)
        End Sub
        
        Public Overloads Sub DeleteUserFileAsync(ByVal ID As System.Guid, ByVal userState As Object)
            If (Me.DeleteUserFileOperationCompleted Is Nothing) Then
                Me.DeleteUserFileOperationCompleted = AddressOf Me.OnDeleteUserFileOperationCompleted
            End If
            ' Each call gets its own background request, so several deletes can run at once. Each
            ' raises DeleteUserFileCompleted on its own as it finishes.
            Me.InvokeAsync("DeleteUserFile", New Object() {ID}, Me.DeleteUserFileOperationCompleted, userState)
        End Sub
        
        Private Sub OnDeleteUserFileOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteUserFileCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DeleteUserFileCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Returns a jagged array in which each inner Byte() is a separate binary item from the
        ''' reply. Items of different lengths therefore need no padding, for example one of 1,200
        ''' bytes beside one of 800.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetOrderSignatures", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetOrderSignatures(ByVal orderID As System.Guid) As Byte()()
            Dim results() As Object = Me.Invoke("GetOrderSignatures", New Object() {orderID})
            ' The cast needs the runtime object to be exactly Byte()(). Option Strict Off does not
            ' change that, because the conversion here is written out explicitly.
            Return CType(results(0),Byte()())
        End Function
        
        Public Overloads Sub GetOrderSignaturesAsync(ByVal orderID As System.Guid)
            Me.GetOrderSignaturesAsync(orderID, Nothing)
        End Sub
        
        Public Overloads Sub GetOrderSignaturesAsync(ByVal orderID As System.Guid, ByVal userState As Object)
            If (Me.GetOrderSignaturesOperationCompleted Is Nothing) Then
                Me.GetOrderSignaturesOperationCompleted = AddressOf Me.OnGetOrderSignaturesOperationCompleted
            End If
            ' orderID is the only argument; everything about which signatures come back is decided
            ' by the server from that one Guid.
            Me.InvokeAsync("GetOrderSignatures", New Object() {orderID}, Me.GetOrderSignaturesOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetOrderSignaturesOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetOrderSignaturesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetOrderSignaturesCompleted(Me, New GetOrderSignaturesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/UpdateOrderSignature", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateOrderSignature(ByVal orderID As System.Guid, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal contents() As Byte, ByVal isCollection As Boolean) As Boolean
            Dim results() As Object = Me.Invoke("UpdateOrderSignature", New Object() {orderID, contents, isCollection})
            ' In Visual Basic CType(Nothing, Boolean) gives False, so a reply with no value reads
            ' as False rather than throwing.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub UpdateOrderSignatureAsync(ByVal orderID As System.Guid, ByVal contents() As Byte, ByVal isCollection As Boolean)
            Me.UpdateOrderSignatureAsync(orderID, contents, isCollection, Nothing)
        End Sub
        
        Public Overloads Sub UpdateOrderSignatureAsync(ByVal orderID As System.Guid, ByVal contents() As Byte, ByVal isCollection As Boolean, ByVal userState As Object)
            If (Me.UpdateOrderSignatureOperationCompleted Is Nothing) Then
                Me.UpdateOrderSignatureOperationCompleted = AddressOf Me.OnUpdateOrderSignatureOperationCompleted
            End If
            ' All three arguments are captured in the array at this point, so later changes to the
            ' caller's variables do not affect the request.
            Me.InvokeAsync("UpdateOrderSignature", New Object() {orderID, contents, isCollection}, Me.UpdateOrderSignatureOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdateOrderSignatureOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdateOrderSignatureCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Boolean is not unwrapped here; it stays in Results for the event args to
                ' carry.
                RaiseEvent UpdateOrderSignatureCompleted(Me, New UpdateOrderSignatureCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' A DataSet is serialized with its schema as well as its rows, so the server receives the
        ''' tables and columns of publishedDates. The DataSet it returns is built as a new object on
        ''' this side.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetClientReportTemplates", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetClientReportTemplates(ByVal publishedDates As System.Data.DataSet) As System.Data.DataSet
            ' If publishedDates is Nothing, it is still placed in the argument array and sent in
            ' whatever form the serializer gives a null reference.
            Dim results() As Object = Me.Invoke("GetClientReportTemplates", New Object() {publishedDates})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub GetClientReportTemplatesAsync(ByVal publishedDates As System.Data.DataSet)
            Me.GetClientReportTemplatesAsync(publishedDates, Nothing)
        End Sub
        
        Public Overloads Sub GetClientReportTemplatesAsync(ByVal publishedDates As System.Data.DataSet, ByVal userState As Object)
            If (Me.GetClientReportTemplatesOperationCompleted Is Nothing) Then
                Me.GetClientReportTemplatesOperationCompleted = AddressOf Me.OnGetClientReportTemplatesOperationCompleted
            End If
            Me.InvokeAsync("GetClientReportTemplates", New Object() {publishedDates}, Me.GetClientReportTemplatesOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetClientReportTemplatesOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetClientReportTemplatesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetClientReportTemplatesCompleted(Me, New GetClientReportTemplatesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetClientReportTemplatesLastPublished", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetClientReportTemplatesLastPublished() As System.Data.DataSet
            ' New Object(-1) {} has an upper bound of -1, which means zero elements. Invoke still
            ' needs an array, and the wrapper request element goes out empty.
            Dim results() As Object = Me.Invoke("GetClientReportTemplatesLastPublished", New Object(-1) {})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub GetClientReportTemplatesLastPublishedAsync()
            Me.GetClientReportTemplatesLastPublishedAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' With no parameters, userState is the only argument, and it is used solely to identify
        ''' this call in the completed event.
        ''' </summary>
        Public Overloads Sub GetClientReportTemplatesLastPublishedAsync(ByVal userState As Object)
            If (Me.GetClientReportTemplatesLastPublishedOperationCompleted Is Nothing) Then
                Me.GetClientReportTemplatesLastPublishedOperationCompleted = AddressOf Me.OnGetClientReportTemplatesLastPublishedOperationCompleted
            End If
            ' The empty argument array here must match the empty one used by the blocking version,
            ' since both describe the same parameterless operation.
            Me.InvokeAsync("GetClientReportTemplatesLastPublished", New Object(-1) {}, Me.GetClientReportTemplatesLastPublishedOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetClientReportTemplatesLastPublishedOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetClientReportTemplatesLastPublishedCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetClientReportTemplatesLastPublishedCompleted(Me, New GetClientReportTemplatesLastPublishedCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Seven arguments go out in declaration order; lastModified is written as an XML dateTime,
        ''' and contents is base64 like the file uploads.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/PublishClientReportTemplate", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PublishClientReportTemplate(ByVal id As System.Guid, ByVal name As String, ByVal reportType As Integer, ByVal version As Integer, ByVal lastModified As Date, ByVal lastModifiedBy As System.Guid, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal contents() As Byte) As System.Data.DataSet
            ' The result is a DataSet rather than a flag, so a caller can read the server's reply
            ' from its tables; this method passes it back unchanged.
            Dim results() As Object = Me.Invoke("PublishClientReportTemplate", New Object() {id, name, reportType, version, lastModified, lastModifiedBy, contents})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub PublishClientReportTemplateAsync(ByVal id As System.Guid, ByVal name As String, ByVal reportType As Integer, ByVal version As Integer, ByVal lastModified As Date, ByVal lastModifiedBy As System.Guid, ByVal contents() As Byte)
            Me.PublishClientReportTemplateAsync(id, name, reportType, version, lastModified, lastModifiedBy, contents, Nothing)
        End Sub
        
        Public Overloads Sub PublishClientReportTemplateAsync(ByVal id As System.Guid, ByVal name As String, ByVal reportType As Integer, ByVal version As Integer, ByVal lastModified As Date, ByVal lastModifiedBy As System.Guid, ByVal contents() As Byte, ByVal userState As Object)
            If (Me.PublishClientReportTemplateOperationCompleted Is Nothing) Then
                Me.PublishClientReportTemplateOperationCompleted = AddressOf Me.OnPublishClientReportTemplateOperationCompleted
            End If
            ' name and contents are captured here along with the other values, so the background
            ' send uses what was passed at this moment.
            Me.InvokeAsync("PublishClientReportTemplate", New Object() {id, name, reportType, version, lastModified, lastModifiedBy, contents}, Me.PublishClientReportTemplateOperationCompleted, userState)
        End Sub
        
        Private Sub OnPublishClientReportTemplateOperationCompleted(ByVal arg As Object)
            If (Not (Me.PublishClientReportTemplateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The returned DataSet travels in Results and reaches subscribers through
                ' PublishClientReportTemplateCompletedEventArgs.
                RaiseEvent PublishClientReportTemplateCompleted(Me, New PublishClientReportTemplateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Unlike PublishClientReportTemplate, this takes no id and returns nothing, and ReportType
        ''' comes first in its argument order.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/SetReportTemplate", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SetReportTemplate(ByVal ReportType As Integer, ByVal Name As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal Contents() As Byte, ByVal version As Integer, ByVal lastModifiedBy As System.Guid)
            ' The array follows the declared order: ReportType, Name, Contents, version,
            ' lastModifiedBy. The server reads the elements in that sequence.
            Me.Invoke("SetReportTemplate", New Object() {ReportType, Name, Contents, version, lastModifiedBy})
        End Sub
        
        Public Overloads Sub SetReportTemplateAsync(ByVal ReportType As Integer, ByVal Name As String, ByVal Contents() As Byte, ByVal version As Integer, ByVal lastModifiedBy As System.Guid)
            Me.SetReportTemplateAsync(ReportType, Name, Contents, version, lastModifiedBy, Nothing)
        End Sub
        
        Public Overloads Sub SetReportTemplateAsync(ByVal ReportType As Integer, ByVal Name As String, ByVal Contents() As Byte, ByVal version As Integer, ByVal lastModifiedBy As System.Guid, ByVal userState As Object)
            If (Me.SetReportTemplateOperationCompleted Is Nothing) Then
                Me.SetReportTemplateOperationCompleted = AddressOf Me.OnSetReportTemplateOperationCompleted
            End If
            Me.InvokeAsync("SetReportTemplate", New Object() {ReportType, Name, Contents, version, lastModifiedBy}, Me.SetReportTemplateOperationCompleted, userState)
        End Sub
        
        Private Sub OnSetReportTemplateOperationCompleted(ByVal arg As Object)
            If (Not (Me.SetReportTemplateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A void operation, so the event args carry only completion status and the
                ' caller's token.
                RaiseEvent SetReportTemplateCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes no input and returns the whole DataSet from the server as is; any filtering is
        ''' left to the caller or the server.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetAPIKeys", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAPIKeys() As System.Data.DataSet
            Dim results() As Object = Me.Invoke("GetAPIKeys", New Object(-1) {})
            ' A reply without a DataSet makes this cast give Nothing, so callers reading Tables
            ' should allow for that.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub GetAPIKeysAsync()
            Me.GetAPIKeysAsync(Nothing)
        End Sub
        
        Public Overloads Sub GetAPIKeysAsync(ByVal userState As Object)
            If (Me.GetAPIKeysOperationCompleted Is Nothing) Then
                Me.GetAPIKeysOperationCompleted = AddressOf Me.OnGetAPIKeysOperationCompleted
            End If
            ' Runs in the background like the other Async calls, and the DataSet arrives through
            ' GetAPIKeysCompleted.
            Me.InvokeAsync("GetAPIKeys", New Object(-1) {}, Me.GetAPIKeysOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetAPIKeysOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetAPIKeysCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetAPIKeysCompleted(Me, New GetAPIKeysCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' All six values are required on every call, since there are no optional parameters.
        ''' Active is written as an XML boolean, and customerId as a Guid string.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/UpdateAPIKey", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub UpdateAPIKey(ByVal ID As System.Guid, ByVal Name As String, ByVal APIKey As String, ByVal Active As Boolean, ByVal Permissions As String, ByVal customerId As System.Guid)
            ' Permissions and APIKey are sent as the caller supplied them; nothing here checks or
            ' changes their format.
            Me.Invoke("UpdateAPIKey", New Object() {ID, Name, APIKey, Active, Permissions, customerId})
        End Sub
        
        Public Overloads Sub UpdateAPIKeyAsync(ByVal ID As System.Guid, ByVal Name As String, ByVal APIKey As String, ByVal Active As Boolean, ByVal Permissions As String, ByVal customerId As System.Guid)
            Me.UpdateAPIKeyAsync(ID, Name, APIKey, Active, Permissions, customerId, Nothing)
        End Sub
        
        Public Overloads Sub UpdateAPIKeyAsync(ByVal ID As System.Guid, ByVal Name As String, ByVal APIKey As String, ByVal Active As Boolean, ByVal Permissions As String, ByVal customerId As System.Guid, ByVal userState As Object)
            If (Me.UpdateAPIKeyOperationCompleted Is Nothing) Then
                Me.UpdateAPIKeyOperationCompleted = AddressOf Me.OnUpdateAPIKeyOperationCompleted
            End If
            ' The array order must stay ID, Name, APIKey, Active, Permissions, customerId to match
            ' the blocking method's parameters.
            Me.InvokeAsync("UpdateAPIKey", New Object() {ID, Name, APIKey, Active, Permissions, customerId}, Me.UpdateAPIKeyOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdateAPIKeyOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdateAPIKeyCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' No value is returned, so a handler learns of failure only through Error.
                RaiseEvent UpdateAPIKeyCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Only the key's ID is sent. The operation returns nothing, so success means only that no
        ''' exception was raised.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/DeleteAPIKey", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub DeleteAPIKey(ByVal ID As System.Guid)
            Me.Invoke("DeleteAPIKey", New Object() {ID})
        End Sub
        
        Public Overloads Sub DeleteAPIKeyAsync(ByVal ID As System.Guid)
            Me.DeleteAPIKeyAsync(ID, Nothing)
        End Sub
        
        Public Overloads Sub DeleteAPIKeyAsync(ByVal ID As System.Guid, ByVal userState As Object)
            If (Me.DeleteAPIKeyOperationCompleted Is Nothing) Then
                Me.DeleteAPIKeyOperationCompleted = AddressOf Me.OnDeleteAPIKeyOperationCompleted
            End If
            ' Concurrent deletes run as separate requests, and each raises DeleteAPIKeyCompleted
            ' once.
            Me.InvokeAsync("DeleteAPIKey", New Object() {ID}, Me.DeleteAPIKeyOperationCompleted, userState)
        End Sub
        
        Private Sub OnDeleteAPIKeyOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteAPIKeyCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DeleteAPIKeyCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The SOAPAction string is split over two lines and joined by &amp;. The pieces together
        ''' must equal the operation name, or the server cannot route the request.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/AddressLoggedAsGeocodingFail"& _ 
            "ure", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AddressLoggedAsGeocodingFailure(ByVal address As String) As Boolean
            ' address is sent as a single string element; how it is matched against logged
            ' failures is decided on the server.
            Dim results() As Object = Me.Invoke("AddressLoggedAsGeocodingFailure", New Object() {address})
            ' The Boolean answer is unwrapped directly; a missing value gives False, as CType on
            ' Nothing does for Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as userState to the overload that takes one, so the completion carries no
        ''' token for this call.
        ''' </summary>
        Public Overloads Sub AddressLoggedAsGeocodingFailureAsync(ByVal address As String)
            Me.AddressLoggedAsGeocodingFailureAsync(address, Nothing)
        End Sub
        
    End Class
    
End Namespace
