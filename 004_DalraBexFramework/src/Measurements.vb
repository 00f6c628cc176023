''' <summary>
''' Holds the Weight enumeration with two mass units, pounds and kilograms.
''' </summary>
Public Class Measurements
    Enum Weight
        Pounds
        Kilograms
    End Enum
End Class
