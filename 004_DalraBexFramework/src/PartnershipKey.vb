''' <summary>
''' A partnership entry that holds a customer, an enabled flag and a permission map. The constructor
''' fills Permissions from DefaultPermissions, which builds a new dictionary on each read with every
''' Permission except Undefined set to False. ToPermissionString stores only the granted permissions
''' as integers joined by "|": with both granted it gives "1|2". ToPermissionSet reverses this. It
''' starts from the defaults and sets each parsed, known permission to True. It skips unparsable
''' entries, Undefined and out-of-range numbers, and returns all False for blank or null text.
''' </summary>
<Serializable()> Public Class PartnershipKey
  Inherits Partner

  Public Sub New()
    Me.Permissions = PartnershipKey.DefaultPermissions
  End Sub

  Public Shared ReadOnly Property DefaultPermissions As Dictionary(Of Permission, Boolean)
    Get
      Dim defaults As New Dictionary(Of Permission, Boolean)

      For Each item As Permission In [Enum].GetValues(GetType(Permission))
        Select Case item
          Case Permission.Undefined
          Case Else
            defaults.Add(item, False)
        End Select
      Next

      Return defaults
    End Get
  End Property

  ''' <summary>
  ''' Erstellt eine Liste aller Berechtigungen, die diese Partnerschaft hat. 
  ''' </summary>
  Public Function ToPermissionString() As String
    Dim delimiter As String = STORAGE_DELIMITER

    Return String.Join(delimiter, Me.Permissions.Keys.Where(Function(x) Me.Permissions(x)).Select(Function(x) CInt(x)))
  End Function

  Public Shared Function ToPermissionSet(ByVal permissionText As String) As Dictionary(Of Partner.Permission, Boolean)
    Dim permissionSet As Dictionary(Of Partner.Permission, Boolean) = PartnershipKey.DefaultPermissions

    If Not String.IsNullOrWhiteSpace(permissionText) Then
      permissionSet = PartnershipKey.DefaultPermissions

      For Each value As String In permissionText?.Split({STORAGE_DELIMITER}, StringSplitOptions.RemoveEmptyEntries)
        Dim parsed As Partner.Permission
        If [Enum].TryParse(value, parsed) AndAlso permissionSet.ContainsKey(parsed) Then permissionSet(parsed) = True
      Next
    End If

    Return permissionSet
  End Function

  <NonSerialized()> Private Const STORAGE_DELIMITER As Char = "|"c

  Public Property CustomerID As Guid
  Public Property IsEnabled As Boolean
  Public Property Permissions As Dictionary(Of Permission, Boolean)
End Class
