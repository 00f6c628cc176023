' Signals a failed price calculation as an ApplicationException, with the usual constructors. The
' protected serialization constructor lets the Serializable exception be rebuilt from serialized
' data.
Imports System

<Serializable()> _
Public Class PriceCalculationException
    Inherits ApplicationException

    Public Sub New()
        MyBase.New()

    End Sub
    Public Sub New(message As String)
        MyBase.New(message)

    End Sub
    Public Sub New(message As String, inner As Exception)
        MyBase.New(message, inner)

    End Sub

    Protected Sub New(serializationInfo As System.Runtime.Serialization.SerializationInfo, streamingContext As System.Runtime.Serialization.StreamingContext)
        MyBase.New(serializationInfo, streamingContext)

    End Sub

End Class
