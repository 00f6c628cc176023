Public Class PriceSetTypes

    ''' <summary>
    ''' Underlying values follow declaration order (Customer 0, Driver 1, All 2); reordering
    ''' changes them.
    ''' </summary>
    Public Enum PriceSetType
        Customer
        Driver
        All
    End Enum
End Class
