' Stands in for nsoftware.InPay.Oauth (/n software InPay): no authorization server is reached, so
' every request for tokens is refused and no token is ever granted.
Namespace nsoftware.InPay

    Public Enum OauthClientProfiles
        cpApplication = 0
        cpWebServer
        cpDevice
        cpMobile
        cpBrowser
    End Enum

    Public Class InPayOAuthException
        Inherits Exception

        Public Sub New(code As Integer, message As String)
            MyBase.New(message)
            Me.Code = code
        End Sub

        Public ReadOnly Property Code As Integer
    End Class

    Public Class Oauth

        Private ReadOnly _params As New Dictionary(Of String, String)

        Public Property RuntimeLicense As String
        Public Property ClientProfile As OauthClientProfiles
        Public Property ClientId As String = String.Empty
        Public Property ClientSecret As String = String.Empty
        Public Property ServerAuthURL As String = String.Empty
        Public Property ServerTokenURL As String = String.Empty
        Public Property RefreshToken As String = String.Empty
        Public ReadOnly Property TransferredData As String = String.Empty

        Public Sub AddParam(name As String, value As String)
            ' Parameters are only stored and never sent here, whereas InPay sends them with the
            ' authorization request.
            _params(name) = value
        End Sub

        Public Function GetAuthorization() As String
            Throw New InPayOAuthException(151, "The authorization server refused the request.")
        End Function

    End Class

End Namespace
