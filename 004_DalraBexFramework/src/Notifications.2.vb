''' <summary>
''' Pairs a Message with the order events that trigger it. _Message is NonSerialized, so it comes
''' back as Nothing after deserialization, while Events survives.
''' </summary>
<Serializable()> _
Public Class Notifications

    <NonSerialized()> _
    Private _Message As Message

    Public Property Message() As Message
        Get
            Return _Message
        End Get
        Set(ByVal value As Message)
            _Message = value
        End Set
    End Property

    Private _Events As OrderEvents

    Public Property Events() As OrderEvents
        Get
            Return _Events
        End Get
        Set(ByVal value As OrderEvents)
            _Events = value
        End Set
    End Property

    <Flags()> _
    Public Enum OrderEvents
        Created
    End Enum


End Class
