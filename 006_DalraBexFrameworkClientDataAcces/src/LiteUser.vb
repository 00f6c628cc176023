''' <summary>
''' Holds a user's ID, name parts and driver-login flag; ToString puts a space between the names
''' only when both are non-empty, otherwise it just joins whichever exists.
''' </summary>
Public Class LiteUser
    Public Property ID As Guid
    Public Property FirstName As String
    Public Property LastName As String
    Public Property LoggedInAsDriver As Boolean

    Public Overrides Function ToString() As String
        If String.IsNullOrEmpty(_FirstName) Or String.IsNullOrEmpty(_LastName) Then Return FirstName & LastName
        Return String.Format("{0} {1}", _FirstName, _LastName)
    End Function
End Class
