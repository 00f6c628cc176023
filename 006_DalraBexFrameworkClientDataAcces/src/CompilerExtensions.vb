Imports System.Data.SQLite

''' <summary>
''' Scans a SQLite reader's columns from ordinal 0 to FieldCount - 1 and reports whether any name
''' equals the key, using an ordinal, case-sensitive comparison.
''' </summary>
Public Module CompilerExtensions

#Region " Methods "

  Public Function ContainsKey(obj As SQLiteDataReader, key As String) As Boolean
    For columnIndex As Integer = 0 To obj.FieldCount - 1
      If obj.GetName(columnIndex).Equals(key) Then
        Return True
      End If
    Next

    Return False
  End Function

#End Region

End Module
