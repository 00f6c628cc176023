Imports System.Data.SQLite
Imports System.Text
Imports DalraBex.Framework

''' <summary>
''' Converts between lists of Branch objects and comma-separated ID strings, and builds the text
''' shown for a branch selection. ToBranchList splits a string into GUIDs and looks each one up
''' through Branches.GetBranch, either on a given connection or on one it opens and disposes itself.
''' It treats an empty ID list as the single global branch. ToBranchString goes the other way and
''' skips global branches, so a list holding only Branch.Global becomes an empty string and reads
''' back as Branch.Global.
''' </summary>
Public Module FrameworkExtensions

#Region " Methods "

  <System.Runtime.CompilerServices.Extension()>
  Public Function ToBranchList(ByRef branchString As String) As List(Of Branch)
    Using sqlConnection As SQLiteConnection = Connection.GetConnection()
      Return ToBranchList(branchString, sqlConnection)
    End Using
  End Function

  <System.Runtime.CompilerServices.Extension()>
  Public Function ToBranchList(ByRef branchString As String, ByRef connection As SQLiteConnection) As List(Of Branch)
    Dim branchList As New List(Of Branch)
    Dim guidList As List(Of Guid) = branchString.ToGuidList

    If guidList.Count > 0 Then
      ' Lookups run one per ID in string order, and each result is added as returned, duplicates
      ' included.
      For Each branchId As Guid In guidList
        Dim foundBranch As Branch = Branches.GetBranch(connection, branchId)

        branchList.Add(foundBranch)
      Next
    Else
      branchList.Add(Branch.Global)
    End If

    Return branchList
  End Function

  <System.Runtime.CompilerServices.Extension()>
  Public Function ToBranchString(ByRef branchList As List(Of Branch)) As String
    Dim value As New StringBuilder

    If Not branchList Is Nothing Then
      For Each currentBranch As Branch In branchList
        If currentBranch.IsGlobal Then
          Continue For
        End If

        value.Append(currentBranch.ID)

        ' Comma placement compares each entry with branchList.Last by reference.
        If Not currentBranch Is branchList.Last Then
          value.Append(","c)
        End If
      Next
    End If

    Return value.ToString
  End Function

  <System.Runtime.CompilerServices.Extension()>
  Public Function ToActiveBranchDisplayText(ByRef branchList As List(Of Branch)) As String
    Dim result As String

    If branchList Is Nothing OrElse branchList.Count = 0 Then
      result = String.Empty
    ElseIf branchList.Any(Function(x) x.IsGlobal) Then
      result = "All available branches"
    Else
      Dim selectedBranches As List(Of Branch) = branchList.ToList
      ' All over an empty set is True, so when AuthorizedBranches holds nothing but the global
      ' branch, any non-empty selection is shown as all available branches.
      Dim allAuthorizedBranchesSelected As Boolean = Branches.AuthorizedBranches.Except({Branch.Global}).All(Function(x) selectedBranches.Contains(x)) 'Do not include the global branch in the Authorized branches

      If allAuthorizedBranchesSelected Then
        result = "All available branches"
      Else
        Dim sb As New StringBuilder

        For Each currentBranch As Branch In branchList
          sb.Append(currentBranch.Name)

          If Not currentBranch Is branchList.Last Then
            sb.Append(", ")
          End If
        Next

        result = sb.ToString
      End If
    End If

    Return result
  End Function

#End Region

End Module
