Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace DalraBex.DataUtilities.DalraBexExtensionDirectory
    
    ''' <summary>
    ''' Client of the extension directory, which licenses extensions: it activates and deactivates
    ''' an extension for a company account and client, reports which extensions are activated and
    ''' logs installs. Only the operations this library calls are declared.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ExtensionsSoap", [Namespace]:="http://dratelor.com/dalrabex/extensiondirectory/")>  _
    Partial Public Class Extensions
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Reaches the directory at the address given by the setting
        ''' DalraBex_DataUtilities_DalraBexExtensionDirectory_Extensions.
        ''' </summary>
        Public Sub New()
            ' VB requires the base constructor call to come first, so the SOAP client is set up by
            ' SoapHttpClientProtocol before Url is given a value.
            MyBase.New
            ' The setting is read only here, at construction, so changing the setting later leaves
            ' an existing instance on its old address; Url can still be assigned directly at any
            ' time.
            Me.Url = Global.My.MySettings.Default.DalraBex_DataUtilities_DalraBexExtensionDirectory_Extensions
        End Sub
        
        ''' <summary>
        ''' True when the directory activates the extension productCode for the account and client.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/extensiondirectory/ActivateExtension", RequestNamespace:="http://dratelor.com/dalrabex/extensiondirectory/", ResponseNamespace:="http://dratelor.com/dalrabex/extensiondirectory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ActivateExtension(ByVal key As String, ByVal accountID As System.Guid, ByVal clientID As System.Guid, ByVal productCode As System.Guid) As Boolean
            ' Invoke blocks until the reply arrives and sends the arguments in this array order,
            ' which must match the operation's parameter order. A SOAP fault surfaces as a
            ' SoapException, and its GetInnerMessage extension pulls out the server's own message.
            Dim results() As Object = Me.Invoke("ActivateExtension", New Object() {key, accountID, clientID, productCode})
            ' The wrapped reply holds a single value, the operation's Boolean result, at index 0.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/extensiondirectory/DeactivateExtension", RequestNamespace:="http://dratelor.com/dalrabex/extensiondirectory/", ResponseNamespace:="http://dratelor.com/dalrabex/extensiondirectory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub DeactivateExtension(ByVal key As String, ByVal accountID As System.Guid, ByVal clientID As System.Guid, ByVal productCode As System.Guid)
            ' The array Invoke returns is discarded, so success is signalled only by the absence
            ' of an exception.
            Me.Invoke("DeactivateExtension", New Object() {key, accountID, clientID, productCode})
        End Sub
        
        ''' <summary>
        ''' One "productCode,True|False" entry for each of productCodes: whether the extension is
        ''' activated for the account, user and client.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/extensiondirectory/ExtensionPermissions", RequestNamespace:="http://dratelor.com/dalrabex/extensiondirectory/", ResponseNamespace:="http://dratelor.com/dalrabex/extensiondirectory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ExtensionPermissions(ByVal key As String, ByVal productCodes() As String, ByVal accountID As System.Guid, ByVal userID As System.Guid, ByVal clientID As System.Guid) As String()
            ' productCodes goes as one array argument in second place, ahead of the three Guids.
            ' userID is sent here but not by ActivateExtension or DeactivateExtension.
            Dim results() As Object = Me.Invoke("ExtensionPermissions", New Object() {key, productCodes, accountID, userID, clientID})
            ' CType turns a Nothing in results(0) into Nothing, so a reply without an array yields
            ' Nothing rather than an empty array, and callers test for both.
            Return CType(results(0),String())
        End Function
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/extensiondirectory/LogInstallAndActivation", RequestNamespace:="http://dratelor.com/dalrabex/extensiondirectory/", ResponseNamespace:="http://dratelor.com/dalrabex/extensiondirectory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub LogInstallAndActivation(ByVal apiKey As String, ByVal companyID As String, ByVal userName As String, ByVal extensionProductCode As System.Guid, ByVal extensionName As String, ByVal extensionVersion As String, ByVal vendorName As String, ByVal accountID As System.Guid, ByVal clientID As System.Guid, ByVal computerName As String)
            ' All ten arguments are positional. accountID and clientID travel as Guids while
            ' companyID and userName are plain strings, so two swapped arguments of the same type
            ' are not caught before the call.
            Me.Invoke("LogInstallAndActivation", New Object() {apiKey, companyID, userName, extensionProductCode, extensionName, extensionVersion, vendorName, accountID, clientID, computerName})
        End Sub
        
    End Class
    
End Namespace
