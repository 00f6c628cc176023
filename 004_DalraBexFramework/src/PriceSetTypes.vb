Public Class PriceSetTypes

    ''' <summary>
    ''' Underlying values follow declaration order (Customer 0, Driver 1, All 2); reordering
    ''' changes them.
    ''' </summary>
    Public Enum PriceSetType
        Customer
        Driver
        All
        ''' <summary>
        ''' No type: callers use it for "any type".
        ''' </summary>
        None
    End Enum
End Class
