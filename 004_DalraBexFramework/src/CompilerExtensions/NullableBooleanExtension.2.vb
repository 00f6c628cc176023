Imports System.Runtime.CompilerServices
Namespace CompilerExtensions
    Public Module NullableBooleanExtension


        ''' <summary> Returns an  integer representation of a boolean. Result can be 0 or 1.</summary>
        ''' <remarks> None.</remarks>
        ''' <param name="value">          The value to extend.</param>
        ''' <param name="defaultValue"> If the Boolean is not set then use this value.</param>
        ''' <returns> An Integer.</returns>
        <Extension()> _
        Public Function ToInt(ByVal value As Boolean?, ByVal defaultValue As Integer) As Integer
            Try
                ' True gives 1 and False gives 0. defaultValue is returned only when no value is
                ' set, and it need not be 0 or 1. The catch returns 0, not defaultValue.
                Return If(value.HasValue, Convert.ToInt32(value), defaultValue)
            Catch ex As Exception
                Return 0
            End Try
        End Function

        ''' <summary> Returns an  integer representation of a boolean. Result can be 0 or 1.</summary>
        ''' <remarks> None.</remarks>
        ''' <param name="value">          The value to extend.</param>
        ''' <returns> An Integer or Zero. Never errors</returns>
        <Extension()> _
        Public Function ToInt(ByVal value As Boolean?) As Integer
            Try
                ' An unset value gives 0, the same as False, so callers cannot tell the two apart.
                Return If(value.HasValue, Convert.ToInt32(value), 0)
            Catch ex As Exception
                Return 0
            End Try
        End Function
    End Module
End Namespace
