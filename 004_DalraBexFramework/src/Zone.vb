' Describes a named zone. Its postal codes and polygon are stored as delimited strings and read
' back through parsed, read-only views. PostalCodeList splits ZipCodes on commas, and
' PolygonPointsList splits PolygonPoints into x,y pairs. Both parse the string again on every read
' and return a new list, which is empty when the source string is Nothing.
Imports System.Collections.Generic
Imports System.Globalization
Imports System.Runtime.Serialization.Formatters.Binary

<Serializable()>
Public Class Zone
  Public Sub New()

  End Sub
  Public Property ID As Guid
  Public Property Name As String
  Public Property ZipCodes As String
  Public Property Cities As String
  Public ReadOnly Property PostalCodeList As List(Of String)
    Get
      Dim list As New List(Of String)

      If Me._ZipCodes Is Nothing Then Return list
      For Each zipCode As String In Me._ZipCodes.Split(","c)
        ' Each entry is trimmed, and blanks and duplicates are skipped, so first-seen order is
        ' kept. For example, "10115, 10117,,10115" gives "10115" and "10117".
        If Not String.IsNullOrWhiteSpace(zipCode) And Not list.Contains(zipCode.Trim) Then list.Add(zipCode.Trim)
      Next
      Return list
    End Get
  End Property

  Public Property PolygonPoints As String
  Public ReadOnly Property PolygonPointsList As List(Of Double())
    Get
      Dim list As New List(Of Double())
      Dim xval As Double
      Dim yval As Double
      If Me._PolygonPoints Is Nothing Then Return list
      ' Points are separated by "|" and coordinates by ",". For example, "1.5,2|3,4" gives {1.5,2}
      ' and {3,4}. Malformed points are skipped silently. Double.TryParse uses the invariant
      ' culture's number format.
      For Each Point As String In Me._PolygonPoints.Split(CChar("|"))
        Dim values As String() = Point.Split(","c)
        ' A point needs exactly two comma parts, so "1,2,3" is dropped.
        If values.Count = 2 AndAlso Double.TryParse(values.First, NumberStyles.Float Or NumberStyles.AllowThousands, CultureInfo.InvariantCulture, xval) AndAlso Double.TryParse(values.Last, NumberStyles.Float Or NumberStyles.AllowThousands, CultureInfo.InvariantCulture, yval) Then list.Add(New Double() {xval, yval})
        values = Nothing
      Next
      Return list
    End Get
  End Property

  Public Property LastModified As DateTime
  Public Property LastModifiedBy As Guid
  Public Property SyncVersion As Long
  Public Property Created As DateTime
  Public Property Archived As Boolean
End Class
