''' <summary>
''' Generic Interface Implemented by the data access store
''' </summary>
Public Interface IDataAccess

    ''' <summary>
    ''' The Connection String
    ''' </summary>
    ''' <value>The connection string.</value>
    Property ConnectionString() As String
End Interface
