' Maps each kind of order date that a report can filter on to the name of a column, so report
' queries can choose the date field by enum value.
Namespace Enumerations
    Public Class Reports
        Public Enum OrderDateTypes
            Submitted
            CollectedScheduled
            CollectedActual
            DeliveredScheduled
            DeliveredActual
        End Enum

        Public Shared Function OrderDateFieldName(type As OrderDateTypes) As String
            Dim result As String
            Select Case type
                Case OrderDateTypes.Submitted
                    result = "dtDate"
                Case OrderDateTypes.CollectedScheduled
                    result = "TimeReadyBy"
                Case OrderDateTypes.CollectedActual
                    result = "WhenPickedUp"
                Case OrderDateTypes.DeliveredScheduled
                    result = "NeededBy"
                Case OrderDateTypes.DeliveredActual
                    result = "WhenDroppedOff"
                ' An unmatched value, such as an integer cast outside the enum, falls back to the
                ' same column as Submitted.
                Case Else
                    result = "dtDate"
            End Select
            Return result
        End Function

    End Class
End Namespace
