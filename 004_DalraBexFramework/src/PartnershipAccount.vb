''' <summary>
''' A partnership entry that adds a UserID to Partner's fields.
''' </summary>
<Serializable()>
Public Class PartnershipAccount
  Inherits Partner

  Public Property UserID As Guid
End Class
