' Message extends MailMessage with a Type of Email or SMS. Its Body setter copies the text to the
' base Body, cutting it to 160 characters for SMS unless multi-part SMS is allowed. Type and
' AllowMultiSMS must be set before Body, because the cut happens only at assignment.
Imports System.Net.Mail
Imports System.ComponentModel
Imports System.Data.SqlClient

Public Class Message
    Inherits MailMessage

    Public Event MessageSent(ByVal sender As Object, ByVal e As MessageSentEventArgs)

    Private _Body As String

    ''' <summary>
    ''' Shadows hides the base property, so a write through a MailMessage reference skips the 160
    ''' cut. Example: a 200-character SMS body keeps its first 160.
    ''' </summary>
    Public Shadows Property Body() As String
        Get
            Return _Body
        End Get
        Set(ByVal value As String)
            'SMS has a 160-character limit--we want to enforce that.
            If _Type = MessageType.SMS And Not _AllowMultiSMS Then
                If value.Length > 160 Then
                    _Body = value.Substring(0, 160)
                Else
                    _Body = value
                End If
            Else
                'Email and multi-SMS do not have the 160-character limit.
                _Body = value
            End If
            MyBase.Body = _Body
        End Set
    End Property

    Private _AllowMultiSMS As Boolean = False

    Public Property AllowMultiSMS() As Boolean
        Get
            Return _AllowMultiSMS
        End Get
        Set(ByVal value As Boolean)
            _AllowMultiSMS = value
        End Set
    End Property

    Private _Type As MessageType = MessageType.Email

    Public Shadows Property Type() As MessageType
        Get
            Return _Type
        End Get
        Set(ByVal value As MessageType)
            _Type = value
        End Set
    End Property

    Public Enum MessageType
        Email
        SMS
    End Enum

    ''' <summary>
    ''' MessageSent fires only after mailer.Send returns. If it throws, no event is raised, and
    ''' Using still disposes the client.
    ''' </summary>
    Public Shadows Sub Send()
        Using mailer As New SmtpClient  'Uses the configuration file's settings by default
            mailer.Send(Me)
        End Using

        RaiseEvent MessageSent(Me, New MessageSentEventArgs(""))
    End Sub

End Class

Public Class MessageSentEventArgs
    Inherits EventArgs

    Private _Message As String

    Public Sub New(ByVal msg As String)
        _Message = msg
    End Sub

    Public ReadOnly Property Message() As String
        Get
            Return _Message
        End Get
    End Property

End Class
