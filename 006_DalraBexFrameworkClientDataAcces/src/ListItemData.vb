''' <summary>
''' Pairs a display name with an identifier, held either as a string or as a Guid, and shows only
''' the name when turned into text.
''' </summary>
Public Class ListItemData
  Private sName As String
  Private iID As String
  Private guidID As System.Guid

    ''' <summary>
    ''' Sets the name and the string ID to empty strings, while the Guid field keeps its default,
    ''' Guid.Empty.
    ''' </summary>
    Public Sub New()
        Me.sName = ""
        Me.iID = ""
    End Sub

    Public Sub New(ByVal Name As String, ByVal ID As String)
        Me.sName = Name
        Me.iID = ID
    End Sub

    ''' <summary>
    ''' Sets only the Guid, so ItemData returns Nothing here rather than an empty string.
    ''' </summary>
    Public Sub New(ByVal Name As String, ByVal ID As Guid)
        Me.sName = Name
        Me.guidID = ID
    End Sub

    Public Property Name() As String
        Get
            Return Me.sName
        End Get
        Set(ByVal value As String)
            Me.sName = value
        End Set
    End Property

    Public Property ItemData() As String
        Get
            Return Me.iID
        End Get
        Set(ByVal value As String)
            Me.iID = value
        End Set
    End Property

    Public Property GuidData() As Guid
        Get
            Return Me.guidID
        End Get
        Set(ByVal value As Guid)
            Me.guidID = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the name alone, so neither identifier appears when the item is shown as text.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.sName
    End Function

End Class
