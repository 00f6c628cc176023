Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace DalraBex.DataUtilities.DratelorWS
    
    ''' <summary>
    ''' Client of the vendor's error-log service, to which failures are reported. Only the
    ''' operation this library calls is declared.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="DratelorServicesSoap", [Namespace]:="http://dratelor.com/dalrabex/dratelorservices/")>  _
    Partial Public Class DratelorServices
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Reaches the service at the address given by the setting
        ''' DalraBex_DataUtilities_DratelorWS_DratelorServices.
        ''' </summary>
        Public Sub New()
            MyBase.New
            Me.Url = Global.My.MySettings.Default.DalraBex_DataUtilities_DratelorWS_DratelorServices
        End Sub
        
        ''' <summary>
        ''' Logs an exception: the program and user it happened to, the company, the exception's
        ''' stack trace, type, source, method and message, those of its inner exception, two further
        ''' texts and an optional attachment.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/dratelorservices/LogException2", RequestNamespace:="http://dratelor.com/dalrabex/dratelorservices/", ResponseNamespace:="http://dratelor.com/dalrabex/dratelorservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub LogException2(ByVal application As String, ByVal userName As String, ByVal companyID As String, ByVal stackTrace As String, ByVal exceptionType As String, ByVal source As String, ByVal targetSite As String, ByVal message As String, ByVal innerMessage As String, ByVal innerStackTrace As String, ByVal additionalInfo1 As String, ByVal additionalInfo2 As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal attachment() As Byte)
            Me.Invoke("LogException2", New Object() {application, userName, companyID, stackTrace, exceptionType, source, targetSite, message, innerMessage, innerStackTrace, additionalInfo1, additionalInfo2, attachment})
        End Sub
        
    End Class
    
End Namespace
