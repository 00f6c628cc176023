' Pairs a display name with a key that is held either as a string in ItemData or as a Guid in
' GuidData. ToString returns only the name, so anything that renders the item through ToString
' shows the name.
Imports System

Public Class ListItemData
    Public Property Name As String
    Public Property ItemData As String
    Public Property GuidData As Guid
    ''' <summary>
    ''' Starts both strings as empty rather than Nothing; GuidData stays Guid.Empty.
    ''' </summary>
    Public Sub New()
        _Name = ""
        _ItemData = ""
    End Sub
    Public Sub New(name As String, id As String)
        Me.Name = name
        Me.ItemData = id
    End Sub
    ''' <summary>
    ''' Stores an integer key as text, so 42 becomes "42".
    ''' </summary>
    Public Sub New(name As String, id As Integer)
        Me.Name = name
        Me.ItemData = id.ToString
    End Sub
    ''' <summary>
    ''' Sets only GuidData, so ItemData is left as Nothing here.
    ''' </summary>
    Public Sub New(name As String, id As System.Guid)
        Me.Name = name
        Me.GuidData = id
    End Sub
    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class
