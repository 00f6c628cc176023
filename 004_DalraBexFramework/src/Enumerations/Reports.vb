' Maps each report date choice to the name of a date field, returned as a string.
Namespace Enumerations
    Public Class Reports

        Public Enum OrderDateTypes
            Submitted
            CollectedScheduled
            CollectedActual
            DeliveredScheduled
            DeliveredActual
        End Enum

        ''' <summary>
        ''' Submitted and Case Else both return "dtDate", so a value cast from an unlisted integer
        ''' behaves like Submitted.
        ''' </summary>
        Public Shared Function OrderDateFieldName(type As OrderDateTypes) As String
            Select Case type
                Case OrderDateTypes.Submitted 'Submitted only allowed in JOP; use enter date to avoid group dates being a few hours off
                    Return "dtDate"
                Case OrderDateTypes.CollectedScheduled
                    Return "TimeReadyBy"
                Case OrderDateTypes.CollectedActual
                    Return "WhenPickedUp"
                Case OrderDateTypes.DeliveredScheduled
                    Return "NeededBy"
                Case OrderDateTypes.DeliveredActual
                    Return "WhenDroppedOff"
                Case Else
                    Return "dtDate"
            End Select
        End Function

    End Class
End Namespace
