' Reads and writes invoice rows in the local SQLite Invoices table and the export rows tied to
' them. Dates are converted to UTC on the way in and back to local time on the way out. An
' invoice's orders are kept as one comma-separated string of Guids in the Orders column, and
' several methods split that string to total costs, find or remove orders, or list IDs. Writes
' that change invoice details first check the user's permissions, and most of them set
' ClientChanged = 1. Overloads that take a connection let a caller run several calls on one open
' connection, while the others open and dispose their own. Option Compare Text makes the string
' '=' tests below case-insensitive, and it makes an empty string equal to Nothing.
Option Compare Text

Imports System.Data.SQLite

Public Class Invoices
    Inherits DataAccess

    ''' <summary>
    ''' Each Get builds a new dictionary, so a caller that edits the result cannot change the limit.
    ''' Only ReportTemplate has a limit here, 250.
    ''' </summary>
    Public Overrides ReadOnly Property ColumnMaxLengths() As System.Collections.Generic.Dictionary(Of String, Integer)
        Get
            Return New System.Collections.Generic.Dictionary(Of String, Integer) From {{"ReportTemplate", 250}}
        End Get
    End Property

    ''' <summary>
    ''' Opens and disposes its own connection and hands it to the overload below. The connection is
    ''' closed once the result has been returned.
    ''' </summary>
    Public Function GetItem(ByVal itemID As Guid, Optional ByVal FillWithOrders As Boolean = False) As Invoice
        Using connection As SQLiteConnection = GetConnection()
            Return GetItem(connection, itemID, FillWithOrders)
        End Using
    End Function

    ''' <summary>
    ''' Never returns Nothing. If no row matches, the Invoice comes back as it was constructed,
    ''' which is why callers check ID rather than Nothing. If several rows matched, each later row
    ''' would overwrite the fields read from the one before.
    ''' </summary>
    Public Function GetItem(ByRef connection As SQLiteConnection, ByVal itemID As Guid, Optional ByVal FillWithOrders As Boolean = False) As Invoice
        Dim Item As New Invoice
        Using command As New SQLiteCommand("SELECT * FROM Invoices WHERE ID = @ID", connection)
            command.Parameters.AddWithValue("@ID", itemID)
            Using workReader As SQLiteDataReader = command.ExecuteReader
                While workReader.Read
                    Item.ID = workReader.GetGuidOrDefault("ID")
                    Item.Archived = workReader.GetBooleanOrDefault("Archived")
                    Item.AvailableOnline = workReader.GetBooleanOrDefault("AvailableOnline")
                    ' Dates are stored as UTC by ToUniversalTimeForSQLParameter on write, so
                    ' converting to local time here completes the round trip.
                    Item.CreationDate = workReader.GetDateTimeOrDefault("CreationDate").ToLocalTime
                    Item.CustomerID = workReader.GetGuidOrDefault("CustomerID")
                    Item.DueDate = workReader.GetDateTimeOrDefault("DueDate").ToLocalTime
                    Item.InvoiceDate = workReader.GetDateTimeOrDefault("InvoiceDate").ToLocalTime
                    Item.InvoiceNumber = workReader.GetLongOrDefault("InvoiceNumber")
                    Item.LastModified = workReader.GetDateTimeOrDefault("LastModified").ToLocalTime
                    Item.LastModifiedBy = workReader.GetGuidOrDefault("LastModifiedBy")
                    Item.Locked = workReader.GetBooleanOrDefault("Locked")
                    Item.Memo = workReader.GetStringOrDefault("Memo")
                    Item.Orders = workReader.GetStringOrDefault("Orders")
                    Item.Paid = workReader.GetBooleanOrDefault("Paid")
                    Item.ReportTemplate = workReader.GetStringOrDefault("ReportTemplate")
                    Item.SentToQuickBooks = workReader.GetBooleanOrDefault("SentToQuickBooks")
                    Item.SyncVersion = workReader.GetLongOrDefault("SyncVersion")
                    Item.Terms = workReader.GetGuidOrDefault("Terms")

                    ' Loading the orders costs one extra lookup per order, so it is skipped unless
                    ' the caller asks for it.
                    If FillWithOrders Then
                        Item.OrderList = New List(Of Order)
                        For Each tempOrderID In Invoice.OrdersFromDelimitedString(Item.Orders)
                            Dim tempOrder = Me.Orders.GetOrder(tempOrderID)
                            ' Orders whose lookup gives the empty Guid as ID are left out, so
                            ' OrderList can hold fewer entries than the Orders string lists.
                            If tempOrder.ID <> Nothing Then Item.OrderList.Add(tempOrder)
                        Next
                    End If
                End While
                workReader.Close()
            End Using
        End Using
        Return Item
    End Function

#Region " Static Methods "
    ''' <summary>
    ''' Shared, so it can be called without an Invoices instance. It opens its own connection
    ''' through Connection.GetConnection.
    ''' </summary>
    Public Shared Function GetTotalAmount(ByVal invoiceID As Guid) As Decimal
        Using conn As SQLiteConnection = Connection.GetConnection
            Return Invoices.GetTotalAmount(conn, invoiceID)
        End Using
    End Function

    ''' <summary>
    ''' Sums TotalCost from the Tracking row of each order on the invoice. An archived or missing
    ''' invoice returns 0.
    ''' </summary>
    Public Shared Function GetTotalAmount(ByRef connection As SQLiteConnection, ByVal invoiceID As Guid) As Decimal
        Dim total As Decimal
        Using command = New SQLiteCommand("SELECT Orders FROM Invoices WHERE ID = @ID AND (Archived = 0 OR Archived IS NULL)", connection)
            command.Parameters.AddWithValue("@ID", invoiceID)
            Using reader = command.ExecuteReader()
                If reader.Read Then
                    Dim orderID As Guid
                    ' If(..., "") guards against a Nothing value before Split. RemoveEmptyEntries
                    ' drops blanks, so "a,,b" yields just the two tokens a and b.
                    For Each s As String In If(reader.GetStringOrDefault("Orders"), "").Split({","c}, StringSplitOptions.RemoveEmptyEntries)
                        ' Tokens that do not parse as a Guid add nothing to the total, and they
                        ' raise no error.
                        If Guid.TryParse(s, orderID) Then
                            total += DataAccess.GetValue(Of Decimal)(connection, orderID, "Tracking", "TotalCost", False)
                        End If
                    Next
                End If
            End Using
        End Using
        Return total
    End Function
#End Region

    ''' <summary>
    ''' The single-argument form forces the write, so it skips both the sync-version check and the
    ''' no-change check.
    ''' </summary>
    Public Function UpdateItem(ByVal item As Invoice) As UpdateResult
        Return UpdateItem(item, True)
    End Function

    ''' <summary>
    ''' Returns the UpdateResult unchanged, without writing, when permission is denied or item is
    ''' Nothing. Paid and SyncVersion are not in the UPDATE, so paid status has to be changed
    ''' through MarkInvoiceAsPaid.
    ''' </summary>
    Public Function UpdateItem(ByVal item As Invoice, ByVal forceUpdate As Boolean) As UpdateResult
        Dim result As New UpdateResult
        If UserPermissions.IsPermissionDenied(Nothing, User.PermissionType.EditInvoiceDetails) Then Return result
        If item Is Nothing Then Return result

        If Not forceUpdate Then
            ' When the caller's SyncVersion no longer matches the stored row, the edit is rejected
            ' rather than overwriting the newer data.
            result = UpdateResult.CompareSyncVersion("Invoices", item.ID, item.SyncVersion)
            If result.Status = UpdateResult.UpdateStatus.SyncVersionsDoNotMatch Then Return result

            ' When Compare reports a match between item and a freshly loaded copy, nothing is
            ' written and the current result is returned.
            If (New CompareObjects).Compare(item, GetItem(item.ID)) Then
                Return result
            End If
        End If

        Using connection As SQLiteConnection = GetConnection()
            Using transaction As SQLiteTransaction = connection.BeginTransaction()
                Using command As New SQLiteCommand(String.Empty, connection, transaction)
                    command.CommandText = "UPDATE Invoices " &
                                          "SET InvoiceNumber = @InvoiceNumber, " &
                                          "CustomerID = @CustomerID, " &
                                          "InvoiceDate = @InvoiceDate, " &
                                          "DueDate = @DueDate, " &
                                          "Terms = @Terms, " &
                                          "Orders = @Orders, " &
                                          "Memo = @Memo, " &
                                          "SentToQuickBooks = @SentToQuickBooks, " &
                                          "ReportTemplate = @ReportTemplate, " &
                                          "Locked = @Locked, " &
                                          "AvailableOnline = @AvailableOnline, " &
                                          "LastModified = @LastModified, " &
                                          "LastModifiedBy = @LastModifiedBy, " &
                                          "CreationDate = @CreationDate, " &
                                          "Archived = @Archived, " &
                                          "ClientChanged = @ClientChanged " &
                                          "WHERE ID = @ID"

                    command.Parameters.AddWithValue("@ID", item.ID)
                    command.Parameters.AddWithValue("@InvoiceNumber", item.InvoiceNumber)
                    command.Parameters.AddWithValue("@CustomerID", item.CustomerID)
                    command.Parameters.AddWithValue("@InvoiceDate", item.InvoiceDate.ToUniversalTimeForSQLParameter)
                    command.Parameters.AddWithValue("@DueDate", item.DueDate.ToUniversalTimeForSQLParameter)
                    ' Terms is always written as NULL here, whatever item.Terms holds.
                    command.Parameters.AddWithValue("@Terms", DBNull.Value)
                    ' A Nothing Orders value is stored as an empty string rather than NULL.
                    ' GetOrderIds and GetTotalAmount both treat that as an invoice with no orders.
                    If item.Orders Is Nothing Then
                        command.Parameters.AddWithValue("@Orders", "")
                    Else
                        command.Parameters.AddWithValue("@Orders", item.Orders)
                    End If
                    ' Under Option Compare Text, a Nothing Memo and an empty Memo both compare
                    ' equal to Nothing, so either one is stored as NULL.
                    If item.Memo = Nothing Then command.Parameters.AddWithValue("@Memo", DBNull.Value) Else command.Parameters.AddWithValue("@Memo", item.Memo)
                    command.Parameters.AddWithValue("@SentToQuickBooks", item.SentToQuickBooks)
                    If item.ReportTemplate = Nothing Then command.Parameters.AddWithValue("@ReportTemplate", DBNull.Value) Else command.Parameters.AddWithValue("@ReportTemplate", item.ReportTemplate)
                    command.Parameters.AddWithValue("@Locked", item.Locked)
                    command.Parameters.AddWithValue("@AvailableOnline", item.AvailableOnline)
                    command.Parameters.AddWithValue("@LastModified", item.LastModified.ToUniversalTimeForSQLParameter)
                    command.Parameters.AddWithValue("@LastModifiedBy", item.LastModifiedBy)
                    command.Parameters.AddWithValue("@CreationDate", item.CreationDate.ToUniversalTimeForSQLParameter)
                    command.Parameters.AddWithValue("@Archived", item.Archived)

                    ' Archiving through UpdateItem also flags the matching BillingExtensionExports
                    ' rows (RecordType 1), as ArchiveItem does.
                    If item.Archived Then
                        Using exportCommand As New SQLiteCommand("UPDATE BillingExtensionExports " &
                                                                 "SET Archived = 1, " &
                                                                 "ClientChanged = 1 " &
                                                                 "WHERE RecordID = @RecordID AND " &
                                                                 "RecordType = 1",
                                                                 connection)
                            exportCommand.Parameters.AddWithValue("@RecordID", item.ID)
                            exportCommand.ExecuteNonQuery()
                        End Using
                    End If

                    ' Every saved edit marks the row as client-changed, whatever the item carried
                    ' in.
                    command.Parameters.AddWithValue("@ClientChanged", True)

                    command.ExecuteNonQuery()
                    ' The commit happens only after the UPDATE succeeds. If an exception is thrown
                    ' first, disposing the transaction leaves the row untouched.
                    transaction.Commit()
                End Using
            End Using
        End Using
        Return result
    End Function

    ''' <summary>
    ''' A soft delete: the row stays but is flagged Archived. Every query here that filters on
    ''' Archived will then leave it out.
    ''' </summary>
    Public Sub ArchiveItem(ByVal itemID As Guid)
        If UserPermissions.IsPermissionDenied(Nothing, User.PermissionType.DeleteInvoice) Then Return
        Using connection As SQLiteConnection = GetConnection()
            ' Both UPDATEs share one transaction, so the invoice and its export rows are archived
            ' together or not at all.
            Using transaction As SQLiteTransaction = connection.BeginTransaction()
                Using command As New SQLiteCommand("UPDATE Invoices Set Archived = 1, ClientChanged = 1 WHERE ID = @ID", connection, transaction)
                    command.Parameters.AddWithValue("@ID", itemID)
                    command.ExecuteNonQuery()
                End Using
                Using exportCommand As New SQLiteCommand("UPDATE BillingExtensionExports SET Archived = 1, ClientChanged = 1 WHERE RecordID = @RecordID AND RecordType = 1", connection, transaction)
                    exportCommand.Parameters.AddWithValue("@RecordID", itemID)
                    exportCommand.ExecuteNonQuery()
                End Using
                transaction.Commit()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Quietly does nothing when permission is denied. CreationDate is always the current UTC time
    ''' and Archived is always False, whatever the item holds. LastModified is not part of the
    ''' INSERT.
    ''' </summary>
    Public Sub CreateItem(ByVal item As Invoice)
        If UserPermissions.IsPermissionDenied(Nothing, User.PermissionType.NewInvoice) Then Return
        Using connection As SQLiteConnection = GetConnection()
            Using command As New SQLiteCommand("INSERT INTO Invoices " &
                                               "(ID, InvoiceNumber, CustomerID, InvoiceDate, DueDate, Terms, Orders, Paid, SentToQuickBooks, ReportTemplate, Locked, AvailableOnline, Memo, LastModifiedBy, CreationDate, Archived, ClientChanged) " &
                                               "VALUES (@ID, @InvoiceNumber, @CustomerID, @InvoiceDate, @DueDate, @Terms, @Orders, @Paid, @SentToQuickBooks, @ReportTemplate, @Locked, @AvailableOnline, @Memo, @LastModifiedBy, @CreationDate, @Archived, @ClientChanged)",
                                               connection)
                command.Parameters.AddWithValue("@ID", item.ID)
                command.Parameters.AddWithValue("@InvoiceNumber", item.InvoiceNumber)
                command.Parameters.AddWithValue("@CustomerID", item.CustomerID)
                command.Parameters.AddWithValue("@InvoiceDate", item.InvoiceDate.ToUniversalTimeForSQLParameter)
                command.Parameters.AddWithValue("@DueDate", item.DueDate.ToUniversalTimeForSQLParameter)
                command.Parameters.AddWithValue("@Terms", DBNull.Value)
                command.Parameters.AddWithValue("@Orders", item.Orders)
                command.Parameters.AddWithValue("@Paid", item.Paid)
                command.Parameters.AddWithValue("@SentToQuickBooks", item.SentToQuickBooks)
                command.Parameters.AddWithValue("@ReportTemplate", item.ReportTemplate)
                command.Parameters.AddWithValue("@Locked", item.Locked)
                command.Parameters.AddWithValue("@AvailableOnline", item.AvailableOnline)
                ' As in UpdateItem, a Nothing or empty Memo becomes NULL. ReportTemplate, by
                ' contrast, is passed through as it is.
                If item.Memo = Nothing Then command.Parameters.AddWithValue("@Memo", DBNull.Value) Else command.Parameters.AddWithValue("@Memo", item.Memo)
                command.Parameters.AddWithValue("@LastModifiedBy", item.LastModifiedBy)
                command.Parameters.AddWithValue("@CreationDate", DateTime.UtcNow)
                command.Parameters.AddWithValue("@Archived", False)
                command.Parameters.AddWithValue("@ClientChanged", True)
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Returns the highest invoice number among rows that are not archived.
    ''' </summary>
    Public Function GetLocalInvoiceNumber() As Int64
        Using connection As SQLiteConnection = GetConnection()
            ' MAX always returns one row. When no invoice matches, its value is NULL, and that
            ' NULL goes through GetLongOrDefault.
            Using command As New SQLiteCommand("SELECT MAX(InvoiceNumber) AS MaxInvoiceNumber FROM Invoices WHERE (Archived = 0 OR Archived IS NULL)", connection)
                Using reader As SQLiteDataReader = command.ExecuteReader
                    If reader.Read Then
                        Return reader.GetLongOrDefault("MaxInvoiceNumber")
                    End If
                End Using
            End Using
        End Using
        ' Reached only if the reader yields no row at all.
        Return 0
    End Function

    ''' <summary>
    ''' Archived invoices are ignored, so a number that is used only by an archived invoice reports
    ''' False.
    ''' </summary>
    Public Function InvoiceNumberExists(ByVal invoiceNumber As Int64) As Boolean
        Using connection As SQLiteConnection = GetConnection()
            Using command As New SQLiteCommand("SELECT ID FROM Invoices WHERE (InvoiceNumber = @InvoiceNumber) AND (Archived = 0 OR Archived IS NULL)", connection)
                command.Parameters.Add(New SQLiteParameter("@InvoiceNumber") With {.DbType = DbType.Int64, .Value = invoiceNumber})
                ' ExecuteScalar returns Nothing when no row matches, which gives False.
                Return command.ExecuteScalar IsNot Nothing
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Returns a fragment that starts with " AND", meant to be appended after an existing WHERE
    ''' condition. ShowAll falls to Case Else and adds no filter.
    ''' </summary>
    Private Function PaidInvoiceSQL(ByVal paidType As InvoicePaidType) As String
        Select Case paidType
            Case InvoicePaidType.PaidOnly
                Return " AND (Paid = 1)"
            Case InvoicePaidType.UnpaidOnly
                ' In SQL, `Paid <> 1` is not true when Paid is NULL, so rows with no Paid value
                ' are matched explicitly.
                Return " AND (Paid <> 1 OR Paid IS NULL)"
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' The query fetches only IDs. Each invoice is then fully loaded through GetItem, which opens
    ''' another connection per row while this reader stays open.
    ''' </summary>
    Public Function GetInvoices(ByVal customerID As Guid, ByVal paidType As InvoicePaidType) As System.Collections.Generic.List(Of Invoice)
        Dim invoices As New System.Collections.Generic.List(Of Invoice)
        Using connection As SQLiteConnection = GetConnection()
            Using command As New SQLiteCommand("SELECT ID FROM Invoices WHERE (CustomerID = @CustomerID)" & PaidInvoiceSQL(paidType) & " AND (Archived = 0 OR Archived IS NULL)", connection)
                command.Parameters.AddWithValue("@CustomerID", customerID)
                Using reader As SQLiteDataReader = command.ExecuteReader
                    While reader.Read
                        Dim item As Invoice = GetItem(reader.GetGuid("ID"))
                        If item IsNot Nothing Then invoices.Add(item)
                    End While
                End Using
            End Using
        End Using
        Return invoices
    End Function

    ''' <summary>
    ''' The date range is half-open. With start at midnight of day D and end at midnight of day D+1,
    ''' an invoice dated exactly at the end instant is excluded, so consecutive ranges never count
    ''' an invoice twice.
    ''' </summary>
    Public Function GetInvoices(ByVal customerID As Guid, ByVal startDate As DateTime, ByVal endDate As DateTime, ByVal paidType As InvoicePaidType) As System.Collections.Generic.List(Of Invoice)
        Dim invoices As New System.Collections.Generic.List(Of Invoice)
        Using connection As SQLiteConnection = GetConnection()
            Using command As New SQLiteCommand("SELECT ID FROM Invoices WHERE (CustomerID = @CustomerID)" & PaidInvoiceSQL(paidType) & " AND (InvoiceDate >= @StartDate) AND (InvoiceDate < @EndDate) AND (Archived = 0 OR Archived IS NULL)", connection)
                command.Parameters.AddWithValue("@CustomerID", customerID)
                ' Both bounds are converted to UTC so they compare against InvoiceDate values in
                ' the same form they were stored.
                command.Parameters.AddWithValue("@StartDate", startDate.ToUniversalTimeForSQLParameter)
                command.Parameters.AddWithValue("@EndDate", endDate.ToUniversalTimeForSQLParameter)
                Using reader As SQLiteDataReader = command.ExecuteReader
                    While reader.Read
                        Dim id = reader.GetGuid("ID")
                        Dim item As Invoice = GetItem(id)
                        If item IsNot Nothing Then invoices.Add(item)
                    End While
                End Using
            End Using
        End Using
        Return invoices
    End Function

    ''' <summary>
    ''' Paid is set on its own because UpdateItem never writes it. A missing ID updates no rows and
    ''' raises no error.
    ''' </summary>
    Public Sub MarkInvoiceAsPaid(ByVal itemID As Guid, ByVal IsPaid As Boolean)

        If UserPermissions.IsPermissionDenied(Nothing, User.PermissionType.EditInvoiceDetails) Then Return

        Using connection = GetConnection()
            Using command As New SQLiteCommand("UPDATE Invoices SET Paid = @Paid, ClientChanged = 1 WHERE (ID = @ID)", connection)
                command.Parameters.AddWithValue("@ID", itemID)
                command.Parameters.AddWithValue("@Paid", IsPaid)
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Changes only Locked and ClientChanged, and leaves the rest of the invoice as it is.
    ''' </summary>
    Public Sub LockInvoice(ByVal itemID As Guid, ByVal IsLocked As Boolean)

        If UserPermissions.IsPermissionDenied(Nothing, User.PermissionType.EditInvoiceDetails) Then Return

        Using connection = GetConnection()
            Using command As New SQLiteCommand("UPDATE Invoices SET Locked = @Locked, ClientChanged = 1 WHERE (ID = @ID)", connection)
                command.Parameters.AddWithValue("@ID", itemID)
                command.Parameters.AddWithValue("@Locked", IsLocked)
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Records the recipient together with the current UTC time as EmailTimestamp. There is no
    ''' permission check in this method.
    ''' </summary>
    Public Shared Sub SetEmailRecipient(ByVal invoiceID As Guid, ByVal recipient As String)
        Using conn As SQLiteConnection = Connection.GetConnection()
            SQLiteCommand.Execute("UPDATE Invoices SET EmailRecipient = @EmailRecipient, EmailTimestamp = @EmailTimestamp, ClientChanged = 1 WHERE (ID = @ID)",
                                      SQLiteExecuteType.NonQuery,
                                      CommandBehavior.CloseConnection,
                                      conn,
                                      New SQLiteParameter("@ID", invoiceID),
                                      New SQLiteParameter("@EmailRecipient", recipient),
                                      New SQLiteParameter("@EmailTimestamp", DateTime.UtcNow))
        End Using
    End Sub

    ''' <summary>
    ''' A Shared counterpart to editing AvailableOnline through UpdateItem, with the same
    ''' EditInvoiceDetails check.
    ''' </summary>
    Public Shared Sub SetOnlineAvailability(ByVal invoiceID As Guid, ByVal availableOnline As Boolean)

        If UserPermissions.IsPermissionDenied(Nothing, User.PermissionType.EditInvoiceDetails) Then Return

        Using conn As SQLiteConnection = Connection.GetConnection()
            SQLiteCommand.Execute("UPDATE Invoices SET AvailableOnline = @AvailableOnline, ClientChanged = 1 WHERE (ID = @ID)",
                                      SQLiteExecuteType.NonQuery,
                                      CommandBehavior.CloseConnection,
                                      conn,
                                      New SQLiteParameter("@ID", invoiceID),
                                      New SQLiteParameter("@AvailableOnline", availableOnline))
        End Using
    End Sub


    ''' <summary>
    ''' Opens its own connection and delegates to the overload below.
    ''' </summary>
    Public Function FindInvoicesContainingOrder(ParamArray orderIDs() As Guid) As Dictionary(Of Guid, String)
        Using connection As SQLiteConnection = GetConnection()
            Return FindInvoicesContainingOrder(connection, orderIDs)
        End Using
    End Function

    ''' <summary>
    ''' Maps each invoice ID to its raw Orders string, so the result can be passed straight to
    ''' RemoveOrderFromInvoices. A Nothing or empty orderIDs returns an empty dictionary without
    ''' running a query.
    ''' </summary>
    Public Function FindInvoicesContainingOrder(ByRef connection As SQLiteConnection, ParamArray orderIDs() As Guid) As Dictionary(Of Guid, String)
        Dim result As New Dictionary(Of Guid, String)
        If orderIDs IsNot Nothing AndAlso orderIDs.Length > 0 Then
            Using command As New SQLiteCommand("SELECT ID, Orders FROM Invoices WHERE (Archived IS NULL OR Archived = 0)", connection)
                Using reader As SQLiteDataReader = command.ExecuteReader
                    While reader.Read
                        If Not reader.IsDBNull("Orders") Then
                            Dim Orders = reader.GetStringOrDefault("Orders")
                            Dim Split = Orders.Split(","c)
                            ' Matches whole tokens only, after a comma split with no trimming, and
                            ' compares with Guid.ToString case-sensitively. A token with a space
                            ' before it, or in a different letter case, does not match.
                            If orderIDs.Any(Function(x) Split.Contains(x.ToString)) Then
                                result.Add(reader.GetGuid("ID"), Orders)
                            End If
                        End If
                    End While
                End Using
            End Using
        End If
        Return result
    End Function

    ''' <summary>
    ''' Returns those requested order IDs that appear in the Orders text of any invoice that is not
    ''' archived.
    ''' </summary>
    Public Function OrdersAlreadyInAnotherInvoice(ByVal orderIDs As List(Of Guid)) As List(Of Guid)
        Dim found As New List(Of Guid)
        Using connection As SQLiteConnection = GetConnection()
            Using command As New SQLiteCommand("SELECT Orders FROM Invoices WHERE (Archived IS NULL OR Archived = 0)", connection)
                Using reader As SQLiteDataReader = command.ExecuteReader
                    While reader.Read
                        If Not reader.IsDBNull("Orders") Then
                            For Each orderID In orderIDs
                                ' This is a substring test on the raw Orders text, not a token
                                ' match as in FindInvoicesContainingOrder.
                                If reader.GetStringOrDefault("Orders").Contains(orderID.ToString) Then found.Add(orderID)
                            Next
                        End If
                    End While
                End Using
            End Using
        End Using
        ' An order found in several invoices is added once per invoice. Distinct collapses these,
        ' keeping the first occurrence.
        Return found.Distinct.ToList
    End Function

    ''' <summary>
    ''' Returns the invoice number, as text, of the first unarchived invoice listing the order.
    ''' Returns String.Empty for the empty Guid or when there is no match.
    ''' </summary>
    Public Function FindInvoiceContainingOrder(ByVal orderID As Guid) As String
        If Not orderID = Nothing Then
            Using conn = Connection.GetConnection()
                Using command As New SQLiteCommand("SELECT Orders, InvoiceNumber FROM Invoices WHERE (Archived IS NULL OR Archived = 0)", conn)
                    Using reader As SQLiteDataReader = command.ExecuteReader
                        While reader.Read
                            ' The ordinals follow the SELECT list: 0 is Orders and 1 is
                            ' InvoiceNumber. Rows where either is NULL are skipped.
                            If Not reader.IsDBNull(0) AndAlso Not reader.IsDBNull(1) Then
                                Dim Orders = reader.GetString(0).Split(","c)
                                If Orders.Contains(orderID.ToString) Then Return reader.GetInt64(1).ToString
                            End If
                        End While
                    End Using
                End Using
            End Using
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Matches with LIKE on the Guid's text, so it finds the ID anywhere inside Orders. SQLite's
    ''' LIKE ignores ASCII case by default. When there are several matches, the scalar is the first
    ''' row's InvoiceNumber.
    ''' </summary>
    Public Shared Function FindInvoiceNumber(ByVal orderID As Guid) As String
        Using conn = Connection.GetConnection()
            ' The ?. operator makes the result Nothing, rather than throwing, when Execute returns
            ' Nothing.
            Return SQLiteCommand.Execute("SELECT InvoiceNumber FROM Invoices WHERE (Archived IS NULL OR Archived = 0) AND Orders LIKE '%' || @ID || '%'",
                                         SQLiteExecuteType.Scalar,
                                         CommandBehavior.CloseConnection,
                                         conn,
                                         New SQLiteParameter("@ID", orderID.ToString))?.ToString
        End Using
    End Function

    ''' <summary>
    ''' Expects the dictionary built by FindInvoicesContainingOrder, and writes each rebuilt Orders
    ''' string back inside one transaction. Only Orders is changed; ClientChanged is left as it is.
    ''' </summary>
    Public Sub RemoveOrderFromInvoices(ByVal orderID As Guid, ByVal invoices As Dictionary(Of Guid, String))

        If UserPermissions.IsPermissionDenied(Nothing, User.PermissionType.EditInvoiceDetails) Then Return

        Using connection = GetConnection()
            Using transaction = connection.BeginTransaction()
                Using command As New SQLiteCommand("UPDATE Invoices SET Orders = @Orders WHERE ID = @ID", connection, transaction)
                    For Each item In invoices
                        ' A single command is reused for every invoice, so its parameters are
                        ' cleared before each one is bound.
                        command.Parameters.Clear()
                        command.Parameters.AddWithValue("@ID", item.Key)
                        Dim Orders = item.Value.Split(","c).ToList
                        ' List.Remove drops only the first exact match. For example, "a,b,c" with
                        ' b removed is rejoined as "a,c".
                        Orders.Remove(orderID.ToString)
                        command.Parameters.AddWithValue("@Orders", String.Join(",", Orders))
                        command.ExecuteNonQuery()
                    Next
                    transaction.Commit()
                End Using
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Opens its own connection and delegates to the overload below.
    ''' </summary>
    Public Function GetOrderIds(ByVal invoiceId As Guid) As List(Of Guid)
        Using connection = GetConnection()
            Return GetOrderIds(connection, invoiceId)
        End Using
    End Function

    ''' <summary>
    ''' Unlike GetTotalAmount, this does not filter on Archived, so it also lists the orders of
    ''' archived invoices.
    ''' </summary>
    Public Function GetOrderIds(ByRef connection As SQLiteConnection, ByVal invoiceId As Guid) As List(Of Guid)
        Dim result As New List(Of Guid)
        Using command As New SQLiteCommand("SELECT Orders FROM Invoices WHERE ID = @ID", connection)
            command.Parameters.AddWithValue("@ID", invoiceId)
            Using reader As SQLiteDataReader = command.ExecuteReader
                If reader.Read Then
                    ' ToString on a NULL column yields an empty string, so an invoice with no
                    ' Orders value gives an empty list. A missing invoice gives an empty list as
                    ' well.
                    Dim orders As String = reader("Orders").ToString
                    If Not String.IsNullOrWhiteSpace(orders) Then
                        For Each o In orders.Split(","c)
                            Dim orderId As Guid
                            ' Tokens that do not parse as a Guid are skipped. Duplicate IDs are
                            ' kept, in the order they appear.
                            If Guid.TryParse(o, orderId) Then
                                result.Add(orderId)
                            End If
                        Next
                    End If
                End If
            End Using
        End Using
        Return result
    End Function

    ''' <summary>
    ''' Selects the filter built by PaidInvoiceSQL. UnpaidOnly also matches rows whose Paid is NULL.
    ''' </summary>
    Public Enum InvoicePaidType
        ShowAll = 0
        PaidOnly = 1
        UnpaidOnly = 2
    End Enum

End Class
