<Serializable()>
Public MustInherit Class Partner
  ''' <summary>
  ''' Subclasses must live in this assembly, since the constructor is Friend.
  ''' </summary>
  Friend Sub New()
  End Sub

  ''' <summary>
  ''' Die eindeutige Sitzungskennung wird als Lizenzschlüssel berechnet und enthält sowohl den Firmenschlüssel, als auch den Kundenschlüssel des Producers 
  ''' sowie die Identität des Partnerschaftseintrags selbst. Durch ihn kann der Kunde die Partnerschaft aktivieren. 
  ''' </summary>
  <NonSerialized()> Private _AuthorizationKey As System.Security.SecureString
  Public Property AuthorizationKey() As System.Security.SecureString
    Get
      Return _AuthorizationKey
    End Get
    Set(value As System.Security.SecureString)
      _AuthorizationKey = value
    End Set
  End Property

  ''' <summary>
  ''' Enumeriert alle möglichen Berechtigungen innerhalb einer Partnerschaft. 
  ''' </summary>
  <Serializable()> Public Enum Permission
    ''' <summary>
    ''' Undefined is never offered as a permission. The numeric values are what ToPermissionString
    ''' stores, so renumbering breaks stored text.
    ''' </summary>
    Undefined = 0
    SendOrders = 1
    SendStatusUpdates = 2
  End Enum

  Public Property ID As System.Guid
  Public Property Name As String
  Public Property CompanyID As String
  Public Property LastModified As DateTime
  Public Property LastModifiedBy As Guid
  Public Property CreationDate As DateTime
  Public Property Archived As Boolean
  Public Property SyncVersion As Long
End Class
