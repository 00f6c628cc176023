' Treats two zones as equal when their IDs match, whatever their other fields hold, for LINQ and
' hashed collections.
Imports System.Collections.Generic

Public Class ZoneComparer
  Implements IEqualityComparer(Of Zone)
  Public Overloads Function Equals(x As Zone, y As Zone) As Boolean Implements IEqualityComparer(Of Zone).Equals
    ' Both arguments must be non-Nothing.
    Return x.ID = y.ID
  End Function

  Public Overloads Function GetHashCode(obj As Zone) As Integer Implements IEqualityComparer(Of Zone).GetHashCode
    Return obj.ID.GetHashCode
  End Function
End Class
