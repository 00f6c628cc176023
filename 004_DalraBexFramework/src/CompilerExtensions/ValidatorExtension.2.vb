Imports System.Runtime.CompilerServices
Namespace CompilerExtensions
    Public Module ValidatorExtension

        ''' <summary> Digital range checker.</summary>
        ''' <param name="value">     The value to extend.</param>
        ''' <param name="start">     The start.</param>
        ''' <param name="end">       The end.</param>
        ''' <param name="inclusive"> True to inclusive.</param>
        ''' <returns> True if it succeeds, false if it fails.</returns>
        <Extension()>
        Public Function Between(ByVal value As Int32, ByVal start As Int32, ByVal [end] As Int32, ByVal inclusive As Boolean) As Boolean
            ' Between(5, 1, 5, True) is True and Between(5, 1, 5, False) is False. If start is
            ' greater than end, the result is always False.
            If inclusive Then
                Return (value >= start) AndAlso (value <= [end])
            End If
            Return (value > start) AndAlso (value < [end])
        End Function

    End Module
End Namespace
