''' <summary>
''' Kinds of record and results of sending records to a partner company. The numbers of both
''' enums are those of the web service's RecordType and ExchangeResult, into which they are passed
''' and from which results are stored by number.
''' </summary>
Public NotInheritable Class DataExchange

    Public Enum RecordType
        None
        Order
    End Enum

    Public Enum ExchangeResult
        Success
        Failure
        Unauthorized
        NoPermission
        NotFound
        Conflict
        FeatureNotAvailable
        NotSupported
        NoRecipient
        [Error]
    End Enum

    Private Sub New()
    End Sub

    ''' <summary>
    ''' The record type of a business object type: Order (or a type derived from it) is
    ''' RecordType.Order; any other type is RecordType.None.
    ''' </summary>
    Public Shared Function GetRecordType(ByVal type As Type) As RecordType
        If GetType(Order).IsAssignableFrom(type) Then Return RecordType.Order
        Return RecordType.None
    End Function

End Class
