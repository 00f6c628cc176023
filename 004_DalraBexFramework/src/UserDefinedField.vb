''' <summary>
''' Represents a user-defined field in a database record
''' </summary>
<Serializable()> _
Public Class UserDefinedField
    ''' <summary>
    ''' Shipment and Tracking share the value of Shipments (1), so all three compare equal and store
    ''' the same number.
    ''' </summary>
    Public Enum RecordTypes
        Shipments = 1
        Customers = 2
        Vehicles = 3
        Users = 4
        Shipment = Shipments
        Tracking = Shipments
    End Enum

    Private _DatabaseColumnName As String
    Private _Label As String
    Private _IsActive As Boolean

    ''' <summary>
    ''' ValueAsObject returns one of these four, chosen by the prefix of DatabaseColumnName; the
    ''' setters store each value on its own and do not check the prefix.
    ''' </summary>
    Private _ValueAsString As String
    Private _ValueAsDouble As Double
    Private _ValueAsBoolean As Boolean
    Private _ValueAsDate As Date

    Public Property DatabaseColumnName As String
        Get
            Return _DatabaseColumnName
        End Get
        Set(value As String)
            _DatabaseColumnName = value
        End Set
    End Property
    Public Property Label() As String
        Get
            Return _Label
        End Get
        Set(ByVal value As String)
            _Label = value
        End Set
    End Property
    Public Property IsActive() As Boolean
        Get
            Return _IsActive
        End Get
        Set(ByVal value As Boolean)
            _IsActive = value
        End Set
    End Property
    Public Property ValueAsString() As String
        Get
            Return Me._ValueAsString
        End Get
        Set(ByVal value As String)
            Me._ValueAsString = Value
        End Set
    End Property
    Public Property ValueAsDouble() As Double
        Get
            Return Me._ValueAsDouble
        End Get
        Set(ByVal value As Double)
            Me._ValueAsDouble = Value
        End Set
    End Property
    Public Property ValueAsBoolean() As Boolean
        Get
            Return Me._ValueAsBoolean
        End Get
        Set(ByVal value As Boolean)
            Me._ValueAsBoolean = Value
        End Set
    End Property
    Public Property ValueAsDate() As Date
        Get
            Return Me._ValueAsDate
        End Get
        Set(ByVal value As Date)
            Me._ValueAsDate = Value
        End Set
    End Property
    ''' <summary>
    ''' Prefixes are tested in the order String, Bool, Decimal, DateTime, and the first match wins.
    ''' For example, a column "Decimal2" returns the boxed ValueAsDouble, and "DateTime1" returns
    ''' ValueAsDate. StartsWith here is case-sensitive, so "bool1" matches nothing. A name that
    ''' matches no prefix returns Nothing.
    ''' </summary>
    Public ReadOnly Property ValueAsObject() As Object
        Get
            ' Guards against a column name of Nothing, which StartsWith cannot be called on.
            If Not String.IsNullOrEmpty(DatabaseColumnName) Then
                If DatabaseColumnName.StartsWith("String") Then Return Me.ValueAsString
                If DatabaseColumnName.StartsWith("Bool") Then Return Me.ValueAsBoolean
                ' Decimal columns are served from the Double field, so callers receive a Double,
                ' not a Decimal.
                If DatabaseColumnName.StartsWith("Decimal") Then Return Me.ValueAsDouble
                If DatabaseColumnName.StartsWith("DateTime") Then Return Me.ValueAsDate
            End If
            Return Nothing
        End Get
    End Property
End Class
