' Describes a price set, with its settings, chosen zones and modifiers, detail rows and
' availability schedule, and looks up the price between two zones from a database. GetPrice opens
' a SQL Server or SQL Server Compact connection on each call. It first asks whether the set has
' any active selected zones and, if it has, requires both zones to be among them, otherwise
' answering 0. Only then does it read Price from PriceSetDetails for the set and the two zone IDs.
' Option Compare Text makes the file's string = and <> comparisons case-insensitive.
Option Compare Text
Imports System.Data.Common
Imports System.Data.OleDb
Imports System.Data.SqlServerCe

<Serializable()> _
Public Class PriceSet

    ''' <summary>
    ''' Chooses the connection and command classes in GetPrice; a value outside these two falls
    ''' through to Case Else, which also uses SQL Server Compact.
    ''' </summary>
    Public Enum DataProviders
        SqlClient = 0
        SqlCe = 1
    End Enum

    ''' <summary>
    ''' Only the detail list is created here, so PriceSetDetailList is an empty list on a new
    ''' instance while SelectedZones, SelectedModifiers and Schedule stay Nothing until assigned.
    ''' </summary>
    Public Sub New()
        _PriceSetDetailList = New List(Of PriceSetDetail)
    End Sub

    Public Property ID() As Guid
        Get
            Return _ID
        End Get
        Set(ByVal value As Guid)
            _ID = value
        End Set
    End Property
    Private _ID As Guid

    Public Property AutoNumberID() As Integer
        Get
            Return _AutoNumberID
        End Get
        Set(ByVal value As Integer)
            _AutoNumberID = value
        End Set
    End Property
    Private _AutoNumberID As Integer


    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property
    Private _Name As String

    Public Property Urgency() As String
        Get
            Return _Urgency
        End Get
        Set(ByVal value As String)
            _Urgency = value
        End Set
    End Property
    Private _Urgency As String

    Public Property DispatcherInstructions() As String
        Get
            Return _DispatcherInstructions
        End Get
        Set(ByVal value As String)
            _DispatcherInstructions = value
        End Set
    End Property
    Private _DispatcherInstructions As String

    Public Property CustomerInstructions() As String
        Get
            Return _CustomerInstructions
        End Get
        Set(ByVal value As String)
            _CustomerInstructions = value
        End Set
    End Property
    Private _CustomerInstructions As String

    Public Property TempGUID() As Guid
        Get
            Return _TempGUID
        End Get
        Set(ByVal value As Guid)
            _TempGUID = value
        End Set
    End Property
    Private _TempGUID As Guid

    Public Property SelectedZones() As List(Of Zone)
        Get
            Return _SelectedZones
        End Get
        Set(ByVal value As List(Of Zone))
            _SelectedZones = value
        End Set
    End Property
    Private _SelectedZones As List(Of Zone)

    Public Property SelectedModifiers() As List(Of AccessorialItem)
        Get
            Return _SelectedModifiers
        End Get
        Set(ByVal value As List(Of AccessorialItem))
            _SelectedModifiers = value
        End Set
    End Property
    Private _SelectedModifiers As List(Of AccessorialItem)

    Public Property PriceSetType() As PriceSetTypes.PriceSetType
        Get
            Return _PriceSetType
        End Get
        Set(ByVal value As PriceSetTypes.PriceSetType)
            _PriceSetType = value
        End Set
    End Property
    Private _PriceSetType As PriceSetTypes.PriceSetType

    Public Property PriceSetDetailList() As List(Of PriceSetDetail)
        Get
            Return _PriceSetDetailList
        End Get
        Set(ByVal value As List(Of PriceSetDetail))
            _PriceSetDetailList = value
        End Set
    End Property
    Private _PriceSetDetailList As List(Of PriceSetDetail)

    Public Property DueDateTimeOffset() As Integer
        Get
            Return _DueDateTimeOffset
        End Get
        Set(ByVal value As Integer)
            _DueDateTimeOffset = value
        End Set
    End Property
    Private _DueDateTimeOffset As Integer


    Public Property Commissionable() As Double
        Get
            Return _Commissionable
        End Get
        Set(ByVal value As Double)
            _Commissionable = value
        End Set
    End Property
    Private _Commissionable As Double = 100

    Public Property UseDistanceBaseIfZoneDoesNotApply() As Boolean
        Get
            Return _UseDistanceBaseIfZoneDoesNotApply
        End Get
        Set(ByVal value As Boolean)
            _UseDistanceBaseIfZoneDoesNotApply = value
        End Set
    End Property
    Private _UseDistanceBaseIfZoneDoesNotApply As Boolean

    Public Property DisplayOnCustomerWebPortal() As Boolean
        Get
            Return _DisplayOnCustomerWebPortal
        End Get
        Set(ByVal value As Boolean)
            _DisplayOnCustomerWebPortal = value
        End Set
    End Property
    Private _DisplayOnCustomerWebPortal As Boolean

    Public Property Archived() As Boolean
        Get
            Return _Archived
        End Get
        Set(ByVal value As Boolean)
            _Archived = value
        End Set
    End Property
    Private _Archived As Boolean

    Private _Provider As String
    Private _ConnectionString As String

    Public Property Schedule() As PriceSetSchedule
        Get
            Return _Schedule
        End Get
        Set(ByVal value As PriceSetSchedule)
            _Schedule = value
        End Set
    End Property
    Private _Schedule As PriceSetSchedule

    Public Property LastModified() As DateTime
        Get
            Return _LastModified
        End Get
        Set(ByVal value As DateTime)
            _LastModified = value
        End Set
    End Property
    Private _LastModified As DateTime

    Public Property LastModifiedBy() As Guid
        Get
            Return _LastModifiedBy
        End Get
        Set(ByVal value As Guid)
            _LastModifiedBy = value
        End Set
    End Property
    Private _LastModifiedBy As Guid

    Public Property SyncVersion() As Long
        Get
            Return _SyncVersion
        End Get
        Set(ByVal value As Long)
            _SyncVersion = value
        End Set
    End Property
    Private _SyncVersion As Long

    ''' <summary>
    ''' Returns the stored price for the pair FromZone to ToZone. It returns 0 when no active detail
    ''' row matches, when the set has selected zones and a zone is missing or not among them, or
    ''' when the stored price is blank. Each call opens and disposes its own connection built from
    ''' connectionString. It throws if a stored price is neither blank nor a number. Rows count as
    ''' active when Archived is 0 or NULL.
    ''' </summary>
    Public Overridable Function GetPrice(FromZone As Zone, ToZone As Zone, provider As DataProviders, connectionString As String) As Double
        Dim Price As Decimal = 0

        Dim cn As DbConnection
        Dim cmd As DbCommand
        Select Case provider
            Case DataProviders.SqlClient
                cn = New SqlClient.SqlConnection(connectionString)
                cmd = New SqlClient.SqlCommand("", cn)
            Case DataProviders.SqlCe
                cn = New SqlServerCe.SqlCeConnection(connectionString)
                cmd = New SqlServerCe.SqlCeCommand("", cn)
            Case Else
                cn = New SqlCeConnection(connectionString)
                cmd = New SqlCeCommand("", cn)

        End Select

        Using cn
            Using cmd
                cmd.CommandType = CommandType.Text
                ' Only whether at least one active selected-zone row exists for this set is used;
                ' the returned ID value itself is ignored.
                cmd.CommandText = "Select ID FROM PriceSetSelectedZones WHERE (PriceSetID = @PriceSet) AND ((Archived = 0) OR (Archived IS NULL))"

                Dim par As IDbDataParameter = cmd.CreateParameter
                par.ParameterName = "@PriceSet"
                ' The Guid is sent in its string form, and this @PriceSet parameter stays attached
                ' for the zone-membership query below until Parameters.Clear.
                par.Value = ID.ToString()
                cmd.Parameters.Add(par)
                cn.Open()
                Dim HasZones As Boolean = False
                ' ExecuteScalar returns Nothing when the query yields no row, so a set with no
                ' selected zones leaves HasZones False and skips the membership checks for any
                ' pair of zones.
                If cmd.ExecuteScalar IsNot Nothing Then
                    HasZones = True
                End If
                ' Closing here matters because the membership checks and the detail query call
                ' Open again, and opening an already open connection throws.
                cn.Close()

                If HasZones Then
                    ' When zones are selected, FromZone and ToZone must each appear among the
                    ' set's active selected zones; the same command runs twice, changing only the
                    ' @ZoneID value. Example: if only zones A and B are selected, pricing A to C
                    ' returns 0 at the second check.
                    cmd.CommandText = "Select ID FROM PriceSetSelectedZones WHERE (PriceSetID = @PriceSet) AND (ZoneID = @ZoneID) AND ((Archived = 0) OR (Archived IS NULL))"
                    Dim ZoneParam As IDbDataParameter = cmd.CreateParameter
                    ZoneParam.ParameterName = "@ZoneID"
                    If FromZone Is Nothing Then Return 0

                    ZoneParam.Value = FromZone.ID.ToString
                    cmd.Parameters.Add(ZoneParam)
                    cn.Open()
                    Dim o As Object = cmd.ExecuteScalar
                    ' These returns leave the connection open, but the enclosing Using blocks
                    ' dispose the command and connection on the way out.
                    If o Is Nothing Then Return 0

                    If ToZone Is Nothing Then Return 0
                    ZoneParam.Value = ToZone.ID.ToString
                    o = cmd.ExecuteScalar
                    If o Is Nothing Then Return 0

                    cn.Close()
                End If

                cmd.CommandText = "Select Price FROM PriceSetDetails WHERE (PriceSetID = @PriceSet) AND (iFrom = @FromID) AND (iTo = @ToID) AND ((Archived = 0) OR (Archived IS NULL))"
                ' Clearing drops both @PriceSet and @ZoneID from the membership queries, so every
                ' parameter of the detail query is created afresh below.
                cmd.Parameters.Clear()

                Dim PriceSetParam As IDbDataParameter = cmd.CreateParameter
                PriceSetParam = cmd.CreateParameter
                PriceSetParam.ParameterName = "@PriceSet"
                PriceSetParam.Value = ID.ToString
                cmd.Parameters.Add(PriceSetParam)

                Dim FromZoneParam As IDataParameter = cmd.CreateParameter
                FromZoneParam.ParameterName = "@FromID"
                ' A missing zone is sent as DBNull; this branch is only reached when the set has
                ' no selected zones, since otherwise a missing zone has already returned 0.
                If FromZone Is Nothing Then
                    FromZoneParam.Value = DBNull.Value
                Else
                    FromZoneParam.Value = FromZone.ID.ToString
                End If
                cmd.Parameters.Add(FromZoneParam)

                Dim ToZoneParam As IDataParameter = cmd.CreateParameter
                ToZoneParam.ParameterName = "@ToID"
                If ToZone Is Nothing Then
                    ToZoneParam.Value = DBNull.Value
                Else
                    ToZoneParam.Value = ToZone.ID.ToString
                End If
                cmd.Parameters.Add(ToZoneParam)

                cn.Open()

                Dim dr As IDataReader = cmd.ExecuteReader
                Do While dr.Read
                    Dim tempPrice As Decimal
                    ' The price is read as text and parsed with Decimal.TryParse under the current
                    ' culture. Example: "12.50" gives 12.5, an empty or all-space value gives 0,
                    ' and "n/a" throws with the raw text in the message.
                    If Not Decimal.TryParse(dr("Price").ToString, tempPrice) Then
                        If dr("Price").ToString.Trim = "" Then
                            tempPrice = 0
                        Else
                            Throw New Exception("Invalid price in price set: " & dr("Price").ToString)
                        End If
                    End If
                    ' Each row overwrites Price, so when several active rows match the same pair
                    ' the last one read is returned; with no rows Price stays 0.
                    Price = tempPrice
                Loop
                cn.Close()
                dr.Close()
                dr.Dispose()
            End Using
        End Using


        ' The Decimal result is converted to Double for callers.
        Return CDbl(Price)

    End Function

    Public Sub SetPrice(FromZone As Zone, ToZone As Zone, Price As Double)

    End Sub

    ''' <summary>
    ''' Anything that formats the set through ToString, such as string concatenation, shows its
    ''' Name; an unnamed set yields Nothing.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return _Name
    End Function

End Class
