''' <summary>
''' Pairs a display name with an identifier, kept either as text in ItemData or as a Guid in
''' GuidData, and returns the name from ToString so a list shows the name.
''' </summary>
Public Class ListItemData

    Private sName As String = ""
    Private iID As String = ""
    Private guidID As Guid

    Public Sub New()

    End Sub
    Public Sub New(ByVal Name As String, ByVal ID As String)
        sName = Name
        iID = ID
    End Sub
    ''' <summary>
    ''' Stores the integer in its text form, so an ID of 42 is read back from ItemData as "42".
    ''' </summary>
    Public Sub New(ByVal Name As String, ByVal ID As Integer)
        sName = Name
        iID = ID.ToString
    End Sub
    ''' <summary>
    ''' Sets only GuidData, while ItemData keeps its initial value.
    ''' </summary>
    Public Sub New(ByVal Name As String, ByVal ID As Guid)
        sName = Name
        guidID = ID
    End Sub

    Public Property Name() As String
        Get
            Return sName
        End Get
        Set(ByVal value As String)
            sName = value
        End Set
    End Property

    Public Property ItemData() As String
        Get
            Return iID
        End Get
        Set(ByVal value As String)
            iID = value
        End Set
    End Property

    Public Property GuidData() As Guid
        Get
            Return guidID
        End Get
        Set(ByVal value As Guid)
            guidID = value
        End Set
    End Property

    ' Supplies the text shown when a ListItemData is displayed in a ComboBox.
    Public Overloads Overrides Function ToString() As String
        Return sName
    End Function

End Class
