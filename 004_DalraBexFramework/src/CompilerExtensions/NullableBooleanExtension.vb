Namespace CompilerExtensions
    ''' <summary>
    ''' Extension methods that let a nullable Boolean become an Int32 with instance-call syntax,
    ''' such as flag.ToInt(-1).
    ''' </summary>
    Public Module NullableBooleanExtension

        ''' <summary>
        ''' True gives 1, False gives 0, and Nothing gives defaultValue. The Catch returns 0, not
        ''' defaultValue.
        ''' </summary>
        <Runtime.CompilerServices.Extension()>
        Public Function ToInt(ByVal value As Boolean?, ByVal defaultValue As Int32) As Int32
            Try
                ' The conversion runs only when HasValue is True, so it always receives an actual
                ' Boolean.
                Return If(value.HasValue, Convert.ToInt32(value), defaultValue)
            Catch ex As Exception
                Return 0
            End Try
        End Function

        ''' <summary>
        ''' This overload maps Nothing to 0, so every path returns either 0 or 1.
        ''' </summary>
        <Runtime.CompilerServices.Extension()>
        Public Function ToInt(ByVal value As Boolean?) As Int32
            Try
                Return If(value.HasValue, Convert.ToInt32(value), 0)
            Catch ex As Exception
                Return 0
            End Try
        End Function

    End Module

End Namespace
