' A serializable price list whose GetPrice reads the price between two zones straight from a
' database, through SQL Server, SQL Server Compact or SQLite as the provider argument selects.
' GetPrice first asks whether this price set has any unarchived selected zones. If it does, both
' zones must be among them, or the price is 0. It then reads the Price column of the unarchived
' PriceSetDetails row for this set and the two zone IDs. GetPrice works only from ID and its
' arguments, and never looks at in-memory lists such as PriceSetDetailList or SelectedZones.
Imports System.Data.SqlServerCe, System.Data.SqlClient, System.Data.SQLite, System.Data

'This is the main price list.
<Serializable> Public Class PriceSet

    ''' <summary>
    ''' Selects the ADO.NET classes in GetPrice; any value other than SqlClient or SQLite falls
    ''' through to SQL Server Compact.
    ''' </summary>
    Public Enum DataProviders
        SqlClient
        SqlCe
        SQLite

    End Enum

    Public Property ID As Guid
    Public Property AutoNumberID As Integer
    Public Property Name As String
    Public Property Urgency As String
    Public Property DispatcherInstructions As String
    Public Property CustomerInstructions As String
    Public Property Description As String

    Public Property OrderEntryRequiredFields As String
    Public Property TempGUID As Guid

    ''' <summary>
    ''' Starts as Nothing until assigned, unlike PriceSetDetailList, which gets an empty list.
    ''' </summary>
    Public Property SelectedZones() As List(Of Zone)
    Public Property SelectedModifiers() As List(Of AccessorialItem)
    Public Property PriceSetType As PriceSetTypes.PriceSetType
    Public Property PriceSetDetailList() As New List(Of PriceSetDetail) 'Holds the actual price lists for this price set.
    Public Property DueDateTimeOffset As Integer
    Public Property Commissionable As Double = 100 'Default commissionable value
    Public Property UseDistanceBaseIfZoneDoesNotApply As Boolean
    Public Property DisplayOnCustomerWebPortal As Boolean
    Public Property OrderEntryPaymentRequired() As Boolean
    Public Property Archived As Boolean
    Public Property Schedule As PriceSetSchedule
    Public Property LastModified As Date
    Public Property LastModifiedBy As Guid
    Public Property SyncVersion As Long

    ''' <summary>
    ''' Returns 0 when zones are in use and either zone is missing or not selected, or when no
    ''' detail row matches. The Decimal result is widened to Double on return.
    ''' </summary>
    Public Overridable Function GetPrice(fromZone As Zone, toZone As Zone, provider As DataProviders, connectionString As String) As Double
        Dim Price As Decimal = 0
        Dim conn As IDbConnection

        Select Case provider
            Case DataProviders.SqlClient
                conn = New SqlClient.SqlConnection(connectionString)
            Case DataProviders.SQLite
                conn = New SQLiteConnection(connectionString)
            Case Else
                conn = New SqlCeConnection(connectionString)

        End Select

        ' Using disposes the connection on every exit, including the early Return 0 paths that
        ' leave it open.
        Using conn

            Dim cmd As IDbCommand

            Select Case provider
                Case DataProviders.SqlClient
                    cmd = New SqlClient.SqlCommand("", conn)
                Case DataProviders.SQLite
                    cmd = New SQLiteCommand(DirectCast(conn, SQLiteConnection))
                Case Else
                    cmd = New SqlCeCommand("", conn)
            End Select

            Using cmd
                'First check to see if we are using zones on this price set.
                cmd.CommandType = CommandType.Text
                cmd.CommandText = "Select ID FROM PriceSetSelectedZones WHERE (PriceSetID = @PriceSet) AND ((Archived = 0) OR (Archived IS NULL))"

                Dim parameter As IDataParameter = cmd.CreateParameter()
                parameter.ParameterName = "@PriceSet"
                ' SQLite is given the Guid itself and the other providers its string text; every
                ' ID parameter below follows the same split.
                If provider = DataProviders.SQLite Then
                    parameter.Value = Me.ID
                Else
                    parameter.Value = Me.ID.ToString()
                End If
                cmd.Parameters.Add(parameter)

                conn.Open()

                Dim bUsingZones = False

                ' ExecuteScalar yields Nothing when no row matches, so one unarchived selected
                ' zone for this set is enough to turn zone checking on.
                If cmd.ExecuteScalar Is Nothing = False Then bUsingZones = True

                ' Closed here so the zone check and the price query below can each open it again.
                conn.Close()

                If bUsingZones Then

                    'Check to see if selected zone items apply.

                    cmd.CommandText = "Select ID FROM PriceSetSelectedZones WHERE (PriceSetID = @PriceSet) AND (ZoneID = @ZoneID) AND ((Archived = 0) OR (Archived IS NULL))"

                    ' The @PriceSet parameter stays on the command, so this query filters by both
                    ' the set and the zone.
                    Dim idParameter As IDataParameter = cmd.CreateParameter()
                    idParameter.ParameterName = "@ZoneID"
                    ' With zones in use, a missing from-zone prices at 0.
                    If fromZone Is Nothing Then Return 0

                    If provider = DataProviders.SQLite Then
                        idParameter.Value = fromZone.ID
                    Else
                        idParameter.Value = fromZone.ID.ToString()
                    End If
                    cmd.Parameters.Add(idParameter)

                    conn.Open()
                    Dim returnedValue = cmd.ExecuteScalar

                    If returnedValue Is Nothing Then Return 0 'No price, set the price to $0.00

                    If toZone Is Nothing Then Return 0

                    ' The same parameter object is reused with the to-zone ID, so the second
                    ' lookup runs the identical text on the still-open connection.
                    If provider = DataProviders.SQLite Then
                        idParameter.Value = toZone.ID
                    Else
                        idParameter.Value = toZone.ID.ToString()

                    End If


                    returnedValue = cmd.ExecuteScalar
                    If returnedValue Is Nothing Then Return 0 'No price, set the price to $0.00
                    ' Reached only when both zones were found; the connection must be closed
                    ' before the price query reopens it.
                    conn.Close()

                End If


                cmd.CommandText = "Select Price FROM PriceSetDetails WHERE (PriceSetID = @PriceSet) AND (iFrom = @FromID) AND (iTo = @ToID) AND ((Archived = 0) OR (Archived IS NULL))"
                ' Cleared so the @PriceSet and @ZoneID parameters from the zone checks are not
                ' carried into the price query.
                cmd.Parameters.Clear()

                Dim parameter2 As IDataParameter = cmd.CreateParameter()
                parameter2 = cmd.CreateParameter()
                parameter2.ParameterName = "@PriceSet"

                If provider = DataProviders.SQLite Then
                    parameter2.Value = Me.ID
                Else
                    parameter2.Value = Me.ID.ToString()
                End If

                cmd.Parameters.Add(parameter2)

                Dim parameterFromID As IDataParameter = cmd.CreateParameter()
                parameterFromID.ParameterName = "@FromID"
                ' When zones are not in use, a missing zone is sent as DBNull instead of ending
                ' the method.
                If fromZone Is Nothing Then
                    parameterFromID.Value = DBNull.Value
                Else
                    If provider = DataProviders.SQLite Then
                        parameterFromID.Value = fromZone.ID
                    Else
                        parameterFromID.Value = fromZone.ID.ToString()
                    End If
                End If
                cmd.Parameters.Add(parameterFromID)

                Dim toParamater As IDataParameter = cmd.CreateParameter()
                toParamater.ParameterName = "@ToID"

                If toZone Is Nothing Then
                    toParamater.Value = DBNull.Value
                Else
                    If provider = DataProviders.SQLite Then
                        toParamater.Value = toZone.ID
                    Else
                        toParamater.Value = toZone.ID.ToString()
                    End If
                End If
                cmd.Parameters.Add(toParamater)

                conn.Open()

                Using reader = cmd.ExecuteReader

                    While reader.Read

                        Dim dPrice As Decimal
                        ' Example: "12.50" parses to 12.50; a DBNull column reads as an empty
                        ' string and gives 0; text such as "abc" throws. Parsing follows the
                        ' current culture.
                        If Decimal.TryParse(reader("Price").ToString, dPrice) = False Then
                            If String.IsNullOrWhiteSpace(reader("Price").ToString) Then
                                dPrice = 0
                            Else
                                Throw New Exception("Invalid price in price set: " & reader("Price").ToString)
                            End If
                        End If

                        ' Each row overwrites Price, so when duplicate rows match, the last one
                        ' read wins.
                        Price = dPrice
                    End While

                End Using

                conn.Close()

            End Using

        End Using

        Return Price

    End Function

    ''' <summary>
    ''' Returns Name through its auto-property backing field.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return _Name
    End Function

End Class
