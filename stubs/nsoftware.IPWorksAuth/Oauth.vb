' Stands in for nsoftware.IPWorksAuth.Oauth (/n software IPWorks Auth): no browser sign-in and no
' authorization server are reached, so every request for tokens is refused and none is granted.
Namespace nsoftware.IPWorksAuth

    Public Enum OauthClientProfiles
        cpApplication = 0
        cpWebServer
        cpDevice
        cpMobile
        cpBrowser
    End Enum

    Public Enum OauthGrantTypes
        gtAuthorizationCode = 0
        gtImplicit
        gtPassword
        gtClientCredentials
    End Enum

    Public Class IPWorksAuthOauthException
        Inherits Exception

        Public Sub New(code As Integer, message As String)
            MyBase.New(message)
            Me.Code = code
        End Sub

        Public ReadOnly Property Code As Integer
    End Class

    Public Class Oauth

        Private ReadOnly _params As New Dictionary(Of String, String)

        Public Property ClientProfile As OauthClientProfiles
        Public Property GrantType As OauthGrantTypes
        Public Property ClientId As String = String.Empty
        Public Property ClientSecret As String = String.Empty
        Public Property ServerAuthURL As String = String.Empty
        Public Property ServerTokenURL As String = String.Empty
        Public Property AuthorizationScope As String = String.Empty
        Public Property WebServerPort As Integer
        Public Property Timeout As Integer
        Public Property ReturnURL As String = String.Empty
        Public ReadOnly Property AccessToken As String = String.Empty
        Public ReadOnly Property RefreshToken As String = String.Empty
        Public ReadOnly Property AccessTokenExp As Integer

        Public Sub AddParam(name As String, value As String)
            ' The parameters are stored but never sent anywhere.
            _params(name) = value
        End Sub

        ''' <summary>
        ''' Starts no web server, where IPWorks Auth starts its embedded one to receive the
        ''' redirect.
        ''' </summary>
        Public Sub StartWebServer()
        End Sub

        Public Function GetAuthorization() As String
            Throw New IPWorksAuthOauthException(151, "The authorization server refused the request.")
        End Function

    End Class

End Namespace
