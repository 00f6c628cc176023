''' <summary>
''' Groups price set kinds: customer, driver or all.
''' </summary>
Public Class PriceSetTypes
    Public Enum PriceSetType
        Customer
        Driver
        All
    End Enum
End Class

Public Class Measurements
    Public Enum Weight
        Pounds
        Kilograms
    End Enum
End Class
