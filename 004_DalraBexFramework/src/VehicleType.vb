' A serializable vehicle-type record with identity, name, audit, sync and archive fields. ToString
' returns Name, so instances show by name.
Imports System.Runtime.Serialization.Formatters.Binary

''' <summary>
''' Beschreibt einen Fahrzeugtyps.
''' </summary>
<Serializable()> _
Public Class VehicleType

  Public Property ID As Guid
  Public Property Name As String
  Public Property LastModified As DateTime
  Public Property LastModifiedBy As Guid
  Public Property SyncVersion As Long
  Public Property Archived As Boolean

  Public Overrides Function ToString() As String
    ' Returns Nothing while Name is unset.
    Return Me.Name
  End Function

  Public Event Created(sender As Object, e As EventArgs)
  Public Event Changed(sender As Object, e As EventArgs)

End Class
