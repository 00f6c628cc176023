' Defines the notification settings kept with an order, plus a mail message that can also carry
' SMS text. Message widens MailMessage with a Type and a length rule: an SMS body is cut to 160
' characters unless AllowMultiSMS is set. Send hands the message to an SmtpClient built from the
' application's mail configuration. After a send that does not throw, it raises MessageSent with
' an empty text.
Imports System.Net.Mail

<Serializable> _
Public Class Notifications

#Region " Events "

    Private _Events As OrderEvents
    Public Property Events As OrderEvents
        Get
            Return _Events
        End Get
        Set(value As OrderEvents)
            _Events = value
        End Set
    End Property

#End Region

#Region " Properties "

    ''' <summary>
    ''' Left out of serialization, so a deserialized Notifications has Message set to Nothing until
    ''' a new one is assigned.
    ''' </summary>
    <NonSerialized()> _
    Private _Message As Message
    Public Property Message As Message
        Get
            Return _Message
        End Get
        Set(value As Message)
            _Message = value
        End Set
    End Property

    <Flags()> _
    Public Enum OrderEvents
        Created
    End Enum

#End Region

End Class

Public Class Message
    Inherits MailMessage

#Region " Events "

    Public Event MessageSent(ByVal sender As Object, ByVal e As MessageSentEventArgs)

#End Region

#Region " Properties "

    Private _Body As String
    Public Property Body As String
        Set(value As String)
            ' The check runs only when Body is assigned, so set Type and AllowMultiSMS first.
            ' Changing them afterwards does not re-cut an existing body. For example, a
            ' 200-character SMS body keeps its first 160 characters.
            If _Type = MessageType.SMS And _AllowMultiSMS = False Then
                If value.Length > 160 Then
                    _Body = value.Substring(0, 160)
                Else
                    _Body = value
                End If
            Else
                _Body = value
            End If
            ' Send hands the message over as a MailMessage, which reads the base Body.
            MyBase.Body = _Body
        End Set
        Get
            Return _Body
        End Get
    End Property

    Private _AllowMultiSMS As Boolean
    Public Property AllowMultiSMS As Boolean
        Set(value As Boolean)
            _AllowMultiSMS = value
        End Set
        Get
            Return _AllowMultiSMS
        End Get
    End Property

    Public Enum MessageType
        [Email]
        [SMS]
    End Enum

    Private _Type As MessageType = MessageType.Email
    Public Property Type As MessageType
        Set(value As MessageType)
            _Type = value
        End Set
        Get
            Return _Type
        End Get
    End Property

#End Region

#Region " Constructors "

    Public Sub New()
        MyBase.New()
        _AllowMultiSMS = False
    End Sub

#End Region

#Region " Methods "

    Public Sub Send()
        ' The Using block disposes the client once the message has been sent. A failed send throws
        ' out of here, so MessageSent is not raised.
        Using client As New SmtpClient()
            client.Send(Me)
        End Using
        RaiseEvent MessageSent(Me, New MessageSentEventArgs(""))
    End Sub

#End Region

End Class

Public Class MessageSentEventArgs
    Inherits EventArgs

#Region " Properties "

    Private _Message As String
    Public ReadOnly Property Message As String
        Get
            Return _Message
        End Get
    End Property

#End Region

#Region " Constructors "

    Public Sub New(ByVal msg As String)
        _Message = msg
    End Sub

#End Region

End Class
