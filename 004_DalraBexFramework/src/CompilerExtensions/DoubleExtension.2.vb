Imports System.Runtime.CompilerServices
Namespace CompilerExtensions
    Public Module DoubleExtension
        ''' <summary> Converts a Double to a decimal.</summary>
        ''' <param name="value"> The value to extend.</param>
        ''' <returns> DataValue converted to decimal.</returns>
        <Extension()>
        Public Function ToDecimal(value As Double) As Decimal
            ' New Decimal(Double) keeps about 15 significant digits and throws OverflowException
            ' for NaN, infinity or magnitudes beyond the Decimal range.
            Dim d As New Decimal(value)
            Return d
        End Function
    End Module
End Namespace
