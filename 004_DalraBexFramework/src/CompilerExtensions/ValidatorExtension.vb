Namespace CompilerExtensions
    Public Module ValidatorExtension

        ''' <summary>
        ''' Counts the bounds as part of the range only when inclusive is True, e.g. 5.Between(1, 5,
        ''' True) is True but 5.Between(1, 5, False) is False.
        ''' </summary>
        <Runtime.CompilerServices.Extension()>
        Public Function Between(ByVal value As Int32, ByVal start As Int32, ByVal [end] As Int32, ByVal inclusive As Boolean) As Boolean
            If inclusive Then
                Return (value >= start AndAlso value <= [end])
            Else
                ' When end minus start is 1 or less, as in Between(3, 4, False), no value passes.
                Return (value > start AndAlso value < [end])
            End If
        End Function

    End Module

End Namespace
