' Converts a Double to Decimal, clamping values beyond the Decimal range to its limits instead of
' letting Convert.ToDecimal throw an OverflowException.
Namespace CompilerExtensions
    Public Module DoubleExtension


        <Runtime.CompilerServices.Extension()>
        Public Function ToDecimal(value As Double) As Decimal
            If value >= Decimal.MaxValue Then
                Return Decimal.MaxValue
            ElseIf value <= Decimal.MinValue Then
                Return Decimal.MinValue
            Else
                Return Convert.ToDecimal(value)
            End If
        End Function

    End Module

End Namespace
