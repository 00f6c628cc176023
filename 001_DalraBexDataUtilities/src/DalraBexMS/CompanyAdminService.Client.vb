Option Strict Off
Option Explicit On

Imports System
Imports System.Web.Services
Imports System.Web.Services.Protocols

Namespace DalraBex.DataUtilities.DalraBexMS
    
    Partial Public Class CompanyAdminService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' The file name under which the service is found below a BaseURL.
        ''' </summary>
        Private Const ServiceFileName As String = "CompanyAdminService.asmx"
        
        ''' <summary>
        ''' Reaches the service at the address given by the setting
        ''' DalraBex_DataUtilities_DalraBexMS_CompanyAdminService.
        ''' </summary>
        Public Sub New()
            Me.New(Global.My.MySettings.Default.DalraBex_DataUtilities_DalraBexMS_CompanyAdminService)
        End Sub
        
        ''' <summary>
        ''' Reaches the service at url, the full address of CompanyAdminService.asmx.
        ''' </summary>
        Public Sub New(ByVal url As String)
            MyBase.New
            Me.Url = url
        End Sub
        
        ''' <summary>
        ''' The address of the folder that holds the company's web services (for example
        ''' http://server/DalraBexMS). Setting it points Url at CompanyAdminService.asmx in that
        ''' folder; Nothing until set.
        ''' </summary>
        Public Property BaseURL() As String
            Get
                Return Me._baseURL
            End Get
            Set
                Me._baseURL = value
                Me.Url = value.TrimEnd("/"c) & "/" & ServiceFileName
            End Set
        End Property
        
    End Class
    
End Namespace
