' Reads and writes payment rows in a SQLite Payments table and classifies payments as credits,
' overpayments or full payments. Most operations come in pairs: one overload opens and disposes
' its own connection, and the other takes an open connection so callers can run several steps on
' it. Writes set ClientChanged = 1, store dates in UTC and archive rows rather than delete them.
' Archiving a payment also archives its matching BillingExtensionExports rows in the same
' transaction. Reads treat a NULL Archived as not archived, and the classification helpers build
' on GetPayments, invoice totals and creation-date order.
Imports System.Data.SQLite
Imports DalraBex.Framework.CompilerExtensions

Public Class Payments
    Inherits DataAccess

#Region " DataCache "

    ''' <summary>
    ''' The dictionary is rebuilt on every get, so each caller receives a fresh one; ReferenceNumber
    ''' is the only column listed, capped at 50.
    ''' </summary>
    Public Overrides ReadOnly Property ColumnMaxLengths() As Dictionary(Of String, Integer)
        Get
            Return New Dictionary(Of String, Integer) From {
                {"ReferenceNumber", 50}
            }
        End Get
    End Property

    ''' <summary>
    ''' Shared overload that opens its own connection, which is disposed when the Using block ends
    ''' after the read.
    ''' </summary>
    Public Shared Function GetItem(ByVal itemID As Guid) As Payment
        Using dbConnection As SQLiteConnection = Connection.GetConnection()
            Return GetItem(dbConnection, itemID)
        End Using
    End Function

    Public Shared Function GetItem(ByRef connection As SQLiteConnection, ByVal itemID As Guid) As Payment
        ' A Payment is created up front and returned even when no row matches, so an unknown ID
        ' yields an object with default field values rather than Nothing.
        Dim item As New Payment
        Using cmdSelect As New SQLiteCommand("SELECT * FROM Payments WHERE ID = @ID", connection)
            cmdSelect.Parameters.AddWithValue("@ID", itemID)
            Using reader As SQLiteDataReader = cmdSelect.ExecuteReader()
                ' Each row read overwrites the fields, so if several rows matched, the last one
                ' read would win.
                While reader.Read()
                    item.ID = reader.GetGuid("ID")
                    item.Amount = reader.GetDecimalOrDefault("Amount")
                    item.Archived = reader.GetBooleanOrDefault("Archived")
                    ' Dates are converted to local time on read; the write paths convert them back
                    ' to UTC before storing.
                    item.CreationDate = reader.GetDateTimeOrDefault("CreationDate").ToLocalTime
                    item.CustomerID = reader.GetGuidOrDefault("CustomerID")
                    item.[Date] = reader.GetDateTimeOrDefault("Date").ToLocalTime
                    item.InvoiceID = reader.GetGuidOrDefault("InvoiceID")
                    item.LastModified = reader.GetDateTimeOrDefault("LastModified").ToLocalTime
                    item.LastModifiedBy = reader.GetGuidOrDefault("LastModifiedBy")
                    item.Memo = reader.GetStringOrDefault("Memo")
                    item.Type = reader.GetEnumOrDefault(Of Payment.Types)("Type")
                    item.ReferenceNumber = reader.GetStringOrDefault("ReferenceNumber")
                    item.SentToQuickBooks = reader.GetBooleanOrDefault("SentToQuickBooks")
                    item.SyncVersion = reader.GetLongOrDefault("SyncVersion")
                End While
            End Using
        End Using
        Return item
    End Function

    ''' <summary>
    ''' Instance overload that opens a connection through the inherited GetConnection, unlike the
    ''' shared methods, which use Connection.GetConnection.
    ''' </summary>
    Public Function UpdateOrCreateItem(ByVal item As Payment) As UpdateResult
        Using connection As SQLiteConnection = GetConnection()
            Return UpdateOrCreateItem(connection, item)
        End Using
    End Function

    Public Function UpdateOrCreateItem(ByRef connection As SQLiteConnection, ByVal item As Payment) As UpdateResult
        ' The update runs first; a zero row count, meaning no row has this ID, falls through to an
        ' insert on the same connection. The returned result still carries the update's values, so
        ' after an insert NonQueryResult stays 0.
        Dim result As UpdateResult = UpdateItem(connection, item)
        If (result.NonQueryResult = 0) Then
            CreateItem(connection, item)
        End If
        Return result
    End Function

#End Region

#Region " CRUD "

    Public Function UpdateItem(ByVal item As Payment) As UpdateResult
        Using connection As SQLiteConnection = GetConnection()
            Return UpdateItem(connection, item)
        End Using
    End Function

    Public Function UpdateItem(ByVal item As Payment, ByVal forceUpdate As Boolean) As UpdateResult
        Using connection As SQLiteConnection = GetConnection()
            Return UpdateItem(connection, item, forceUpdate)
        End Using
    End Function

    ''' <summary>
    ''' This overload always forces the update, so the sync-version and equality checks below are
    ''' skipped; the item-only UpdateItem overload also lands here.
    ''' </summary>
    Public Function UpdateItem(ByRef connection As SQLiteConnection, ByVal item As Payment) As UpdateResult
        Return UpdateItem(connection, item, True)
    End Function

    Public Function UpdateItem(ByRef connection As SQLiteConnection, ByVal item As Payment, ByVal forceUpdate As Boolean) As UpdateResult
        Dim result As New UpdateResult

        ' When EditPayments is denied, the update is skipped and a freshly constructed result is
        ' returned.
        If (UserPermissions.IsPermissionDenied(Nothing, User.PermissionType.EditPayments)) Then
            Return result
        End If

        If (item Is Nothing) Then
            Return result
        End If

        'check to see if our version is different than the existing, if so return the result that includes the original item
        If (Not forceUpdate) Then
            ' Only when not forced: a mismatched SyncVersion returns at once with the result from
            ' CompareSyncVersion, and nothing is written.
            result = UpdateResult.CompareSyncVersion("Payments", item.ID, item.SyncVersion)
            If result.Status = UpdateResult.UpdateStatus.SyncVersionsDoNotMatch Then
                Return result
            End If

            Dim comparer As New CompareObjects
            ' If the incoming item compares equal to the stored copy, nothing is written; this
            ' GetItem call opens a separate connection rather than using the one passed in.
            If comparer.Compare(item, GetItem(item.ID)) Then
                Return result
            End If
        End If

        ' The export archive and the payment update share one transaction, so both take effect
        ' together at Commit.
        Using transaction As SQLiteTransaction = connection.BeginTransaction
            Using cmdUpdate As New SQLiteCommand(String.Empty, connection, transaction)
                With cmdUpdate
                    .CommandText =
                        "UPDATE Payments " &
                        "SET CustomerID = @CustomerID, InvoiceID = @InvoiceID, Amount = @Amount, [Date] = @Date, " &
                        "Memo = @Memo, Type = @Type, ReferenceNumber = @ReferenceNumber, SentToQuickBooks = @SentToQuickBooks, " &
                        "LastModified = @LastModified, LastModifiedBy = @LastModifiedBy, Archived = @Archived, ClientChanged = @ClientChanged " &
                        "WHERE ID = @ID"
                    .Parameters.AddWithValue("@ID", item.ID)
                    .Parameters.AddWithValue("@CustomerID", item.CustomerID)
                    .Parameters.AddWithValue("@InvoiceID", item.InvoiceID)
                    .Parameters.AddWithValue("@Amount", item.Amount)
                    .Parameters.AddWithValue("@Date", item.Date.ToUniversalTimeForSQLParameter)
                    .Parameters.AddWithValue("@Memo", item.Memo)
                    .Parameters.AddWithValue("@Type", item.Type)
                    .Parameters.AddWithValue("@ReferenceNumber", item.ReferenceNumber)
                    .Parameters.AddWithValue("@SentToQuickBooks", item.SentToQuickBooks)
                    .Parameters.AddWithValue("@LastModified", item.LastModified.ToUniversalTimeForSQLParameter)
                    .Parameters.AddWithValue("@LastModifiedBy", item.LastModifiedBy)
                    .Parameters.AddWithValue("@Archived", item.Archived)
                    ' An update that archives the payment also archives its
                    ' BillingExtensionExports rows with RecordType 2. This runs before the payment
                    ' row itself is updated, but inside the same transaction.
                    If item.Archived Then
                        Using command As New SQLiteCommand("UPDATE BillingExtensionExports SET Archived = 1, ClientChanged = 1 WHERE RecordID = @RecordID AND RecordType = 2", connection, transaction)
                            command.Parameters.AddWithValue("@RecordID", item.ID)
                            command.ExecuteNonQuery()
                        End Using
                    End If
                    ' ClientChanged is always set, flagging the row as changed here. SyncVersion
                    ' and CreationDate are not in the SET list, so an update leaves them as
                    ' stored.
                    .Parameters.AddWithValue("@ClientChanged", True)
                    ' Holds the number of Payments rows the ID matched; UpdateOrCreateItem inserts
                    ' when this is 0.
                    result.NonQueryResult = .ExecuteNonQuery
                    transaction.Commit()
                End With
            End Using
        End Using

        Return result
    End Function

    Public Sub ArchiveItem(ByVal itemID As Guid)
        ' Archiving needs DeletePayments and returns without doing anything when it is denied.
        If UserPermissions.IsPermissionDenied(Nothing, User.PermissionType.DeletePayments) Then Exit Sub
        Using connection As SQLiteConnection = GetConnection()
            Using transaction As SQLiteTransaction = connection.BeginTransaction
                ' Soft delete: the row is kept with Archived = 1 and ClientChanged = 1, so reads
                ' that filter on Archived stop returning it.
                Using cmdDelete As New SQLiteCommand("UPDATE Payments Set Archived = 1, ClientChanged = 1 WHERE ID = @ID", connection, transaction)
                    cmdDelete.Parameters.AddWithValue("@ID", itemID)
                    cmdDelete.ExecuteNonQuery()
                    Using command As New SQLiteCommand("UPDATE BillingExtensionExports SET Archived = 1, ClientChanged = 1 WHERE RecordID = @RecordID AND RecordType = 2", connection, transaction)
                        command.Parameters.AddWithValue("@RecordID", itemID)
                        command.ExecuteNonQuery()
                    End Using
                    ' Both updates are committed together; if either throws before this point,
                    ' disposing the uncommitted transaction rolls both back.
                    transaction.Commit()
                End Using
            End Using
        End Using
    End Sub

    Public Sub CreateItem(ByVal item As Payment)
        Using connection As SQLiteConnection = GetConnection()
            CreateItem(connection, item)
        End Using
    End Sub

    Public Sub CreateItem(ByRef connection As SQLiteConnection, ByVal item As Payment)
        ' Insertion needs CreatePayments and returns without writing when it is denied, so
        ' UpdateOrCreateItem can end with no row written.
        If UserPermissions.IsPermissionDenied(Nothing, User.PermissionType.CreatePayments) Then Exit Sub
        ' Archived is fixed at 0 and LastModifiedBy is not inserted. CreationDate and LastModified
        ' come from the current UTC clock rather than from the item.
        Using cmdInsert As New SQLiteCommand("INSERT INTO Payments (ID, CustomerID, InvoiceID, Amount, Date, Memo, Type, ReferenceNumber, SentToQuickBooks, Archived, CreationDate, LastModified, ClientChanged) " &
                                                "VALUES (@ID, @CustomerID, @InvoiceID, @Amount, @Date, @Memo, @Type, @ReferenceNumber, @SentToQuickBooks, 0, @CreationDate, @LastModified, @ClientChanged)", connection)
            cmdInsert.Parameters.AddWithValue("@ID", item.ID)
            cmdInsert.Parameters.AddWithValue("@CustomerID", item.CustomerID)
            cmdInsert.Parameters.AddWithValue("@InvoiceID", item.InvoiceID)
            cmdInsert.Parameters.AddWithValue("@Amount", item.Amount)
            cmdInsert.Parameters.AddWithValue("@Date", item.Date.ToUniversalTimeForSQLParameter)
            cmdInsert.Parameters.AddWithValue("@Memo", item.Memo)
            cmdInsert.Parameters.AddWithValue("@Type", item.Type)
            cmdInsert.Parameters.AddWithValue("@ReferenceNumber", item.ReferenceNumber)
            cmdInsert.Parameters.AddWithValue("@SentToQuickBooks", item.SentToQuickBooks)
            cmdInsert.Parameters.AddWithValue("@CreationDate", DateTime.UtcNow)
            cmdInsert.Parameters.AddWithValue("@LastModified", DateTime.UtcNow)
            cmdInsert.Parameters.AddWithValue("@ClientChanged", True)
            cmdInsert.ExecuteNonQuery()
        End Using
    End Sub

    Public Shared Function GetPayments(ByVal invoiceID As Guid) As List(Of Payment)
        Using dbConnection As SQLiteConnection = Connection.GetConnection()
            Return GetPayments(dbConnection, invoiceID)
        End Using
    End Function

    Public Shared Function GetPayments(ByRef connection As SQLiteConnection, ByVal invoiceID As Guid) As List(Of Payment)
        Dim result As New List(Of Payment)
        ' Only IDs are selected here; archived payments are excluded, and a NULL Archived counts
        ' as active.
        Using cmdSelect As New SQLiteCommand("SELECT ID FROM Payments WHERE (InvoiceID = @InvoiceID) AND ((Archived = 0) OR (Archived IS NULL))", connection)
            cmdSelect.Parameters.AddWithValue("@InvoiceID", invoiceID)
            Using reader As SQLiteDataReader = cmdSelect.ExecuteReader()
                While reader.Read()
                    ' Each payment is loaded through the single-argument GetItem, which opens
                    ' another connection while this reader is still open.
                    Dim foundPayment As Payment = GetItem(reader.GetGuid("ID"))
                    If foundPayment IsNot Nothing Then
                        result.Add(foundPayment)
                    End If
                End While
            End Using
        End Using
        Return result
    End Function

    Public Shared Function GetCreditPayments() As List(Of Payment)
        Using dbConnection As SQLiteConnection = Connection.GetConnection()
            Return GetCreditPayments(dbConnection)
        End Using
    End Function

    ''' <summary>
    ''' Get all unused credit or overpayment payments
    ''' </summary>
    Public Shared Function GetCreditPayments(ByRef connection As SQLiteConnection) As List(Of Payment)
        Dim result As New List(Of Payment)
        ' A payment qualifies if it has one of the four types or has no invoice (NULL or
        ' Guid.Empty), and it must also have a positive amount and be unarchived. For example, an
        ' unarchived Retainer of 200 on an invoice qualifies, while a credit of 0 does not.
        Using cmdSelect As New SQLiteCommand("SELECT ID FROM Payments WHERE ((Type IN (@Type1, @Type2, @Type3, @Type4)) OR (InvoiceID IS NULL OR InvoiceID = @InvoiceID)) AND (Amount > 0) AND ((Archived = 0) OR (Archived IS NULL))", connection)
            cmdSelect.Parameters.AddWithValue("@Type1", Payment.Types.CreditAdjustment)
            cmdSelect.Parameters.AddWithValue("@Type2", Payment.Types.OverPayment)
            cmdSelect.Parameters.AddWithValue("@Type3", Payment.Types.RemitInvoice)
            cmdSelect.Parameters.AddWithValue("@Type4", Payment.Types.Retainer)
            cmdSelect.Parameters.AddWithValue("@InvoiceID", Guid.Empty)
            Using reader As SQLiteDataReader = cmdSelect.ExecuteReader()
                While reader.Read()
                    Dim foundPayment As Payment = GetItem(reader.GetGuid("ID"))
                    If foundPayment IsNot Nothing Then
                        result.Add(foundPayment)
                    End If
                End While
            End Using
        End Using
        Return result
    End Function

    ''' <summary>
    ''' Returns true if either unused credits exist or if excess payments exist
    ''' </summary>
    Public Shared Function IsCreditAvailable(ByVal customerID As Guid) As Boolean
        Using dbConnection As SQLiteConnection = Connection.GetConnection()
            ' Both counts run on the same connection; for example, 0 credits plus 1 excessive
            ' payment gives 1 > 0, so the result is True.
            Dim creditPaymentCount As Integer = GetCreditPaymentCount(dbConnection, customerID)
            Dim excessivePaymentCount As Integer = GetExcessivePaymentCount(dbConnection, customerID)
            Return creditPaymentCount + excessivePaymentCount > 0
        End Using
    End Function

    Public Shared Function GetCreditPaymentCount(ByRef connection As SQLiteConnection, ByVal customerID As Guid) As Integer
        ' An empty customer ID returns 0 without querying.
        If customerID <> Guid.Empty Then
            ' Same filter as GetCreditPayments, but narrowed to one customer and to only the
            ' CreditAdjustment and RemitInvoice types.
            Using command As New SQLiteCommand("
                    SELECT COUNT(*) FROM Payments 
                    WHERE CustomerID = @CustomerID
                    AND ((Type IN (@Type1, @Type2)) OR (InvoiceID IS NULL OR InvoiceID = @InvoiceID)) 
                    AND (Amount > 0) 
                    AND ((Archived = 0) OR (Archived IS NULL))", connection)
                command.Parameters.AddWithValue("@Type1", Payment.Types.CreditAdjustment)
                command.Parameters.AddWithValue("@Type2", Payment.Types.RemitInvoice)
                command.Parameters.AddWithValue("@CustomerID", customerID)
                command.Parameters.AddWithValue("@InvoiceID", Guid.Empty)
                ' ExecuteScalar returns the count as an Object, and CInt converts it to Integer.
                Return CInt(command.ExecuteScalar())
            End Using
        Else
            Return 0
        End If
    End Function

    Public Shared Function GetExcessivePaymentCount(ByRef connection As SQLiteConnection, ByVal customerID As Guid) As Integer
        If customerID <> Guid.Empty Then
            ' The WHERE test on Invoices.CustomerID drops the rows the LEFT JOIN would keep,
            ' so only payments on an invoice of this same customer are considered. Each one
            ' is counted only when IsExcessivePayment reports it as excessive.
            Using command As New SQLiteCommand("
                    SELECT Payments.ID FROM Payments 
                    LEFT JOIN Invoices ON Invoices.ID = Payments.InvoiceID 
                    WHERE Payments.CustomerID = @CustomerID 
                    AND Invoices.CustomerID = @CustomerID 
                    AND (Payments.Archived = 0 OR Payments.Archived IS NULL)
                    AND (Invoices.Archived = 0 OR Invoices.Archived IS NULL)", connection)
                command.Parameters.AddWithValue("@CustomerID", customerID)
                Dim count As Integer = 0
                Using reader As SQLiteDataReader = command.ExecuteReader()
                    While reader.Read()
                        ' For each row, IsExcessivePayment runs its own queries on this connection
                        ' while the reader is still open, so every counted payment costs several
                        ' further queries.
                        If IsExcessivePayment(connection, reader.GetGuidOrDefault(0)) Then count += 1
                    End While
                End Using
                Return count
            End Using
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Uses the same filter as GetCreditPaymentCount but returns the matching rows' display
    ''' columns; there is no early return for an empty customer ID here.
    ''' </summary>
    Public Shared Function GetCreditPaymentsDataSet(ByVal customerID As Guid) As DataSet
        Dim result As New DataSet
        Using dbConnection As SQLiteConnection = Connection.GetConnection()
            Using command As New SQLiteCommand("
                    SELECT ID, ReferenceNumber, Date, Memo, Amount FROM Payments 
                    WHERE CustomerID = @CustomerID
                    AND ((Type IN (@Type1, @Type2)) OR (InvoiceID IS NULL OR InvoiceID = @InvoiceID)) 
                    AND (Amount > 0) 
                    AND ((Archived = 0) OR (Archived IS NULL))", dbConnection)
                command.Parameters.AddWithValue("@Type1", Payment.Types.CreditAdjustment)
                command.Parameters.AddWithValue("@Type2", Payment.Types.RemitInvoice)
                command.Parameters.AddWithValue("@CustomerID", customerID)
                command.Parameters.AddWithValue("@InvoiceID", Guid.Empty)
                Using adapter As New SQLiteDataAdapter(command)
                    ' Fill creates a table named Payments from the query's columns.
                    adapter.Fill(result, "Payments")
                End Using
            End Using
        End Using
        Return result
    End Function

    Public Shared Function GetExcessivePaymentsDataSet(ByVal customerID As Guid) As DataSet
        Dim result As New DataSet
        ' The table and its columns are defined up front, so the DataSet holds an empty Payments
        ' table with this schema even when no rows qualify.
        Dim paymentsTable As DataTable = result.Tables.Add("Payments")
        paymentsTable.Columns.Add("ID", GetType(System.Guid))
        paymentsTable.Columns.Add("ReferenceNumber", GetType(String))
        paymentsTable.Columns.Add("Date", GetType(System.DateTime))
        paymentsTable.Columns.Add("Memo", GetType(String))
        paymentsTable.Columns.Add("Amount", GetType(Decimal))

        Using dbConnection As SQLiteConnection = Connection.GetConnection()
            Using command As New SQLiteCommand("
                    SELECT Payments.ID, Payments.ReferenceNumber, Payments.Date, Payments.Memo, Payments.Amount FROM Payments 
                    LEFT JOIN Invoices ON Invoices.ID = Payments.InvoiceID 
                    WHERE Payments.CustomerID = @CustomerID 
                    AND Invoices.CustomerID = @CustomerID 
                    AND (Payments.Archived = 0 OR Payments.Archived IS NULL)
                    AND (Invoices.Archived = 0 OR Invoices.Archived IS NULL)", dbConnection)
                command.Parameters.AddWithValue("@CustomerID", customerID)
                Using reader As SQLiteDataReader = command.ExecuteReader()
                    While reader.Read()
                        Dim paymentID As Guid = reader.GetGuidOrDefault(0)
                        ' A row is kept only when EvaluateType reports OverPayment. Because
                        ' EvaluateType tests for a credit first, any payment it judges to be a
                        ' credit is left out.
                        If EvaluateType(dbConnection, paymentID).HasFlag(Payment.Types.OverPayment) Then
                            ' Date is stored as read, without the ToLocalTime conversion that
                            ' GetItem applies.
                            paymentsTable.Rows.Add(paymentID, reader.GetStringOrDefault("ReferenceNumber"), reader.GetDateTimeOrDefault("Date"), reader.GetStringOrDefault("Memo"), reader.GetDecimalOrDefault("Amount"))
                        End If
                    End While
                End Using
            End Using
        End Using
        Return result
    End Function

    Public Shared Function GetPaymentType(ByRef connection As SQLiteConnection, ByVal id As Guid) As Payment.Types
        'Payments of credits and remit invoices are the same record type. InvoiceID field controls whether it is credit or remit.
        Using command As New SQLiteCommand("SELECT Type FROM Payments WHERE ID = @ID", connection)
            command.Parameters.AddWithValue("@ID", id)
            Using reader As SQLiteDataReader = command.ExecuteReader
                ' A missing row skips this block and falls through to return None once the reader
                ' is closed.
                If reader.Read() Then
                    Dim result As Payment.Types = reader.GetEnumOrDefault(Of Payment.Types)("Type")
                    ' Any stored Type with the CreditAdjustment flag set maps to CreditAdjustment;
                    ' every other stored type reports None.
                    If result.HasFlag(Payment.Types.CreditAdjustment) Then
                        Return Payment.Types.CreditAdjustment
                    Else
                        Return Payment.Types.None
                    End If
                End If
            End Using
        End Using
        Return Payment.Types.None
    End Function

    Public Function PaymentTotalForInvoice(ByVal invoiceID As Guid) As Decimal
        Using connection As SQLiteConnection = GetConnection()
            Return PaymentTotalForInvoice(connection, invoiceID)
        End Using
    End Function

    ''' <summary>
    ''' Sums Amount over the invoice's unarchived payments. For example, payments of 100 and 50 plus
    ''' an archived one of 30 total 150, and an invoice with no payments gives 0.
    ''' </summary>
    Public Function PaymentTotalForInvoice(ByRef connection As SQLiteConnection, ByVal invoiceID As Guid) As Decimal
        Dim result As Decimal = 0
        Using cmdSelect As New SQLiteCommand("SELECT Amount FROM Payments WHERE (InvoiceID = @InvoiceID) AND ((Archived = 0) OR (Archived IS NULL))", connection)
            cmdSelect.Parameters.AddWithValue("@InvoiceID", invoiceID)
            Using reader As SQLiteDataReader = cmdSelect.ExecuteReader()
                While reader.Read()
                    result += reader.GetDecimalOrDefault("Amount")
                End While
            End Using
        End Using
        Return result
    End Function

    ''' <summary>
    ''' Verifies if a payment with a positive amount is not associated with an invoice
    ''' </summary>
    Public Shared Function IsCreditPayment(ByVal paymentID As Guid) As Boolean
        Using dbConnection As SQLiteConnection = Connection.GetConnection()
            Return IsCreditPayment(dbConnection, paymentID)
        End Using
    End Function

    ''' <summary>
    ''' Verifies if a payment with a positive amount is not associated with an invoice
    ''' </summary>
    Public Shared Function IsCreditPayment(ByRef connection As SQLiteConnection, ByVal paymentID As Guid) As Boolean
        ' Guid.Empty is rejected with ArgumentNullException before any query runs.
        If paymentID = Guid.Empty Then Throw New ArgumentNullException("paymentID")

        ' Archived is not tested here, so an archived payment with no invoice and a positive
        ' amount still counts as a credit.
        Using command As New SQLiteCommand("SELECT ID FROM Payments WHERE ID = @ID AND (InvoiceID IS NULL OR InvoiceID = @InvoiceID) AND Amount > 0", connection)
            command.Parameters.AddWithValue("@ID", paymentID)
            command.Parameters.AddWithValue("@InvoiceID", Guid.Empty)
            Using reader As SQLiteDataReader = command.ExecuteReader
                ' True when at least one row matched.
                Return reader.Read
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Verifies if a payment causes an overpayment of an invoice. It must be the last payment during the overpayment.
    ''' </summary>
    Public Shared Function IsExcessivePayment(ByVal paymentID As Guid) As Boolean
        Using dbConnection As SQLiteConnection = Connection.GetConnection()
            Return IsExcessivePayment(dbConnection, paymentID)
        End Using
    End Function

    ''' <summary>
    ''' Verifies if a payment causes an overpayment of an invoice. It must be the last payment during the overpayment.
    ''' </summary>
    Public Shared Function IsExcessivePayment(ByRef connection As SQLiteConnection, ByVal paymentID As Guid) As Boolean
        If paymentID = Guid.Empty Then Throw New ArgumentNullException("paymentID")

        ' InvoiceID is read through the base GetValue helper; a payment with no invoice goes
        ' straight to returning False.
        Dim invoiceId As Guid = GetValue(Of Guid)(connection, paymentID, "Payments", "InvoiceID", True)
        If invoiceId <> Guid.Empty Then
            Dim invoicePayments As List(Of Payment) = GetPayments(connection, invoiceId)
            ' Archived payments are absent from GetPayments, so an archived payment is never
            ' reported as excessive.
            Dim currentPayment As Payment = invoicePayments.FirstOrDefault(Function(x) x.ID = paymentID)
            If currentPayment Is Nothing Then Return False

            Dim invoiceTotalAmount As Decimal = Invoices.GetTotalAmount(connection, invoiceId)
            If invoicePayments.Count = 1 Then 'only one payment, so no need to account for anything else
                ' A single payment is excessive only when it is strictly greater than the total:
                ' 120 against 100 gives True, and 100 against 100 gives False.
                Return currentPayment.Amount > invoiceTotalAmount
            Else
                Dim total As Decimal = 0
                ' Payments are walked oldest first by CreationDate, summing the earlier ones. For
                ' an invoice of 100 paid 60 then 50, the 60 gives 60 > 100, which is False, and
                ' the 50 gives 60 + 50 = 110 > 100, which is True. Payments with equal
                ' CreationDate keep their GetPayments order, because OrderBy is stable.
                For Each p As Payment In invoicePayments.OrderBy(Function(x) x.CreationDate)
                    ' The reference comparison works because currentPayment was taken from the
                    ' same list being walked.
                    If p Is currentPayment Then
                        Return total + p.Amount > invoiceTotalAmount
                    Else
                        total += p.Amount
                    End If
                Next p
            End If
        End If
        Return False
    End Function

    Public Shared Function IsFullPayment(ByVal paymentID As Guid) As Boolean
        Using dbConnection As SQLiteConnection = Connection.GetConnection()
            Return IsFullPayment(dbConnection, paymentID)
        End Using
    End Function

    Public Shared Function IsFullPayment(ByRef connection As SQLiteConnection, ByVal paymentID As Guid) As Boolean
        If paymentID = Guid.Empty Then Throw New ArgumentNullException("paymentID")

        ' Same InvoiceID lookup as in IsExcessivePayment; a payment with no invoice is not a full
        ' payment.
        Dim invoiceId As Guid = GetValue(Of Guid)(connection, paymentID, "Payments", "InvoiceID", True)
        If invoiceId <> Guid.Empty Then
            Dim invoicePayments As List(Of Payment) = GetPayments(connection, invoiceId)
            ' Only an invoice with exactly one unarchived payment can count as fully paid, and
            ' that payment must cover the total. So 100 against 100 gives True, while two payments
            ' of 50 each give False.
            If invoicePayments.Count = 1 Then
                Dim firstPayment As Payment = invoicePayments.First
                Dim total As Decimal = Invoices.GetTotalAmount(connection, invoiceId)
                Return firstPayment.Amount >= total
            End If
        End If
        Return False
    End Function

    Public Shared Function EvaluateType(ByVal paymentID As Guid) As Payment.Types
        Using dbConnection As SQLiteConnection = Connection.GetConnection()
            Return EvaluateType(dbConnection, paymentID)
        End Using
    End Function

    ''' <summary>
    ''' CreditAdjustment for an existing payment with a positive amount and no invoice,
    ''' OverPayment for one that lifts its invoice's payments above the invoice total, and None
    ''' otherwise.
    ''' </summary>
    Public Shared Function EvaluateType(ByRef connection As SQLiteConnection, ByVal paymentID As Guid) As Payment.Types
        If paymentID = Guid.Empty Then Throw New ArgumentNullException("paymentID")

        Dim result As Payment.Types = Payment.Types.None
        ' RecordExists is not given this connection; the meaning of its True argument is defined
        ' in the base class.
        If RecordExists(paymentID, "Payments", True) Then
            ' The credit test runs first, so a payment with no invoice is reported as
            ' CreditAdjustment and never reaches the overpayment test, which needs an invoice
            ' anyway.
            If IsCreditPayment(connection, paymentID) Then
                result = Payment.Types.CreditAdjustment
            ElseIf IsExcessivePayment(connection, paymentID) Then
                result = Payment.Types.OverPayment
            End If
        End If
        Return result
    End Function

#End Region

End Class
