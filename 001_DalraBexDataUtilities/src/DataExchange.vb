' Sends local records and shared order status updates to partner accounts through the web service
' in Properties.WS, either directly or through two background workers fed by concurrent queues.
' The Queue methods build an args object, enqueue it and start the matching worker if it is idle.
' Each worker's completion handler starts the worker again, so items in one queue run one at a
' time, oldest first. A record send serializes orders, either the supplied objects or ones read
' and marked from SQLite inside one transaction, sends one ID per call, writes back returned
' tracking numbers and reports through the module's events. A status update builds a DataSet of
' statuses and Tracking columns for one order and sends it in a single call.
Imports DalraBex.Framework
Imports DalraBex.Framework.ClientDataAccess
Imports DalraBex.Framework.ClientDataAccess.DataAccess
Imports DalraBex.Framework.ClientDataAccess.DataReaderExtensions
Imports DalraBex.Framework.ClientDataAccess.dsDataImportTableAdapters
Imports DalraBex.DataUtilities.CompilerExtensions
Imports Dratelor

Namespace DalraBex.DataUtilities
    Public Module DataExchange

#Region " Fields "

        ''' <summary>
        ''' Pending record sends. Enqueue alone sends nothing until TryRunDataExchangeWorker runs,
        ''' and the worker takes one item per run.
        ''' </summary>
        Private DataExchangeQueue As New Concurrent.ConcurrentQueue(Of DataExchangeArgs)
        ''' <summary>
        ''' Pending status updates. They are drained by StatusUpdateWorker one item per run, in the
        ''' same way as DataExchangeQueue.
        ''' </summary>
        Private StatusUpdateQueue As New Concurrent.ConcurrentQueue(Of StatusUpdateArgs)

#End Region

#Region " Events "

        ''' <summary>
        ''' Occurs as data is being exchanged.
        ''' </summary>
        Public Event DataExchanging As DataExchangingEventHandler

        ''' <summary>
        ''' Occurs as data is being exchanged to provide progress notifications.
        ''' </summary>
        Public Event DataExchangeProgress As DataExchangeProgressEventHandler

        ''' <summary>
        ''' Occurs when an error occurs while data is being exchanged.
        ''' </summary>
        Public Event DataExchangeError As DataExchangeErrorEventHandler

        ''' <summary>
        ''' Occurs after data has been exchanged.
        ''' </summary>
        Public Event DataExchanged As DataExchangedEventHandler

        ''' <summary>
        ''' Occurs as a shared status update is being sent.
        ''' </summary>
        Public Event StatusUpdating As StatusUpdatingEventHandler

        ''' <summary>
        ''' Occurs after a shared status update has been sent.
        ''' </summary>
        Public Event StatusUpdated As StatusUpdatedEventHandler

#End Region

#Region " Methods "

#Region " Server Sync "

        ''' <summary>
        ''' Sends data to a specified partner.
        ''' </summary>
        Public Sub QueueSendDataToPartner(userID As Guid?, ByVal recordType As Framework.DataExchange.RecordType, ParamArray ids() As Guid)
            ' A null userID is turned into Guid.Empty before the partner check. Non-partner users
            ' and a null or empty ID list return without queuing anything or raising any event.
            If Not Partners.IsPartnerUser(If(userID, Guid.Empty)) _
                OrElse ids Is Nothing OrElse ids.Length = 0 Then Exit Sub

            ' The recipient and its authorization key bytes are looked up now and stored in the
            ' args. The worker uses these stored values rather than looking them up again.
            Dim recipient As Framework.Partner = Partners.GetAccountFromUser(userID)
            ' Records is empty, so GetSerializedRecords takes the database path when the worker
            ' runs: it marks each ID as shared and loads it.
            DataExchangeQueue.Enqueue(New DataExchangeArgs With {
                                      .Recipient = recipient,
                                      .ToAuthorization = Partners.GetAuthorizationKeyBytes(recipient),
                                      .RecordType = recordType,
                                      .RecordIDs = ids,
                                      .Records = {}})
            ' Starts the worker only when it is idle. Otherwise this item waits until
            ' OnDataExchanged finishes the running send and dequeues the next one.
            TryRunDataExchangeWorker()
        End Sub

        ''' <summary>
        ''' Sends data to a specified partner.
        ''' </summary>
        Public Sub QueueSendOrderToPartner(userID As Guid?, order As Order)
            ' A null order is dropped silently, in the same way as a non-partner user.
            If Not Partners.IsPartnerUser(If(userID, Guid.Empty)) _
                OrElse order Is Nothing Then Exit Sub

            Dim recipient As Framework.Partner = Partners.GetAccountFromUser(userID)
            ' Passing the Order object makes the send serialize that object instead of reading the
            ' database. RecordIDs holds its ID, so results and tags are keyed by it.
            DataExchangeQueue.Enqueue(New DataExchangeArgs With {
                                      .Recipient = recipient,
                                      .ToAuthorization = Partners.GetAuthorizationKeyBytes(recipient),
                                      .RecordType = Framework.DataExchange.RecordType.Order,
                                      .RecordIDs = {order.ID},
                                      .Records = {order}})
            TryRunDataExchangeWorker()
        End Sub

        ''' <summary>
        ''' Sends a shared status update to a specified partner.
        ''' </summary>
        Public Sub QueueSendOrderUpdateToPartner(ByVal orderID As Guid, ByVal statuses() As Framework.Status, ByVal includeSignatures As Boolean, ByVal includeFileAttachments As Boolean)
            ' The recipient is the partner account stored in Tracking.PartnerAccountSenderID for
            ' this order. When no account is found for that ID, the update is dropped without
            ' queuing or raising any event.
            Dim senderID As Guid = GetValue(Of Guid)(orderID, "Tracking", "PartnerAccountSenderID", True)
            Dim recipient = Partners.GetAccount(senderID)
            If recipient Is Nothing Then Exit Sub

            ' The statuses array is stored by reference. The DataSet is built from it only when
            ' the worker runs, so changes made to it before then are sent.
            StatusUpdateQueue.Enqueue(New StatusUpdateArgs With {
                                      .Recipient = recipient,
                                      .ToAuthorization = Partners.GetAuthorizationKeyBytes(recipient),
                                      .OrderID = orderID,
                                      .Statuses = statuses,
                                      .IncludeSignatures = includeSignatures,
                                      .IncludeFileAttachments = includeFileAttachments})
            ' Same idle check as record sends. A busy worker picks this item up from
            ' OnStatusUpdated.
            TryRunStatusUpdateWorker()
        End Sub

        ''' <summary>
        ''' Sends data to a specified partner.
        ''' </summary>
        Public Function SendDataToPartner(userID As Guid?, ByVal recordType As Framework.DataExchange.RecordType, ParamArray ids() As Guid) As Dictionary(Of Guid, Framework.DataExchange.ExchangeResult)
            ' Synchronous counterpart of QueueSendDataToPartner with the same guard. It returns an
            ' empty dictionary instead of exiting, and failures during the send reach the caller
            ' as DataExchangeException.
            If Not Partners.IsPartnerUser(If(userID, Guid.Empty)) _
                OrElse ids Is Nothing OrElse ids.Length = 0 Then Return New Dictionary(Of Guid, Framework.DataExchange.ExchangeResult)

            Dim recipient As Framework.Partner = Partners.GetAccountFromUser(userID)

            Dim args As New DataExchangeArgs With {
                .Recipient = recipient,
                .ToAuthorization = Partners.GetAuthorizationKeyBytes(recipient),
                .RecordType = recordType,
                .RecordIDs = ids,
                .Records = {}}

            ' Runs on the caller's thread, so every exchange event is raised on that thread too.
            Return SendDataToPartner(args)
        End Function

        ''' <summary>
        ''' Sends data to a specified partner.
        ''' </summary>
        ''' <remarks>The sender's SharedID is not accepted and can cause a constraint violation. A new SharedID is automatically assigned.</remarks>
        Public Function SendOrderToPartner(userID As Guid?, order As Order) As Dictionary(Of Guid, Framework.DataExchange.ExchangeResult)
            ' Sends one in-memory order synchronously. GetSerializedRecords gives the passed
            ' object a new PartnerAccountSharedID, the recipient's ID as receiver and UTC dates
            ' before serializing, so the caller's order is changed.
            If Not Partners.IsPartnerUser(If(userID, Guid.Empty)) _
                OrElse order Is Nothing Then Return New Dictionary(Of Guid, Framework.DataExchange.ExchangeResult)

            Dim recipient As Framework.Partner = Partners.GetAccountFromUser(userID)

            Dim args As New DataExchangeArgs With {
                .Recipient = recipient,
                .ToAuthorization = Partners.GetAuthorizationKeyBytes(recipient),
                .RecordType = Framework.DataExchange.RecordType.Order,
                .RecordIDs = {order.ID},
                .Records = {order}}

            ' On success, the passed order also carries the remote tracking number afterwards.
            Return SendDataToPartner(args)
        End Function

        ''' <summary>
        ''' Sends data of a given type to a partner.
        ''' </summary>
        Private Function SendDataToPartner(args As DataExchangeArgs) As Dictionary(Of Guid, Framework.DataExchange.ExchangeResult)
            ' Orders accessor used to write returned tracking numbers inside the open transaction
            ' and to read local tracking numbers by ID.
            Dim orders As New Orders
            ' Tracks the record being sent so the catch blocks can mark it and attach it to the
            ' thrown exception. It is still Guid.Empty if serialization fails before the loop
            ' starts.
            Dim currentID As New Guid

            Dim dicResults As New Dictionary(Of Guid, Framework.DataExchange.ExchangeResult)
            Dim dicTags As New Dictionary(Of Guid, Dictionary(Of String, String))
            ' Every ID starts as Success and is overwritten with the service's code as it is sent.
            ' These Add calls run before the Try, so a duplicate ID in RecordIDs throws
            ' ArgumentException straight to the caller.
            args.RecordIDs.ToList.ForEach(Sub(id) dicResults.Add(id, Framework.DataExchange.ExchangeResult.Success))
            ' Each ID gets its own tag dictionary. Both dictionaries are filled in the same ID
            ' order, and DataExchanged later passes their keys and values as parallel arrays.
            args.RecordIDs.ToList.ForEach(Sub(id) dicTags.Add(id, New Dictionary(Of String, String)))

            Try
                ' Raised before any database or service work, on the worker thread when the send
                ' was queued.
                RaiseEvent DataExchanging(Nothing, New DataExchangingEventArgs(args.Recipient, args.RecordType, args.RecordIDs))

                ' One connection and one transaction cover marking, loading and tracking-number
                ' updates for the whole batch. A throw leaves the Using without Commit, so this
                ' batch's local changes are discarded even for records the service already
                ' accepted.
                Using conn As Data.SQLite.SQLiteConnection = Connection.GetConnection,
                    transaction As Data.SQLite.SQLiteTransaction = conn.BeginTransaction

                    ' Yields one byte array per record, in RecordIDs order. It can itself throw
                    ' DataExchangeException when an ID cannot be marked as shared; the first catch
                    ' block below handles that.
                    Dim serializedRecords As Byte()() = GetSerializedRecords(conn, transaction, args)

                    For index As Integer = 0 To args.RecordIDs.Length - 1
                        Dim id As Guid = args.RecordIDs(index)
                        currentID = id

                        ' Each record goes in its own service call with one-element arrays. A
                        ' failing record stops the loop, and the records after it are never sent.
                        Dim currentIDs() As Guid = {id}
                        ' listIndex is the first position of id in RecordIDs, equal to index when
                        ' the IDs are distinct. It selects the serialized record and drives the
                        ' progress value.
                        Dim listIndex As Integer = Array.IndexOf(args.RecordIDs, id)
                        Dim currentRecords As Byte()() = {serializedRecords(listIndex)}
                        Dim result As DalraBexMS.DataExchangeResult = _
                            Properties.WS.SendData(args.Recipient.CompanyID, args.ToAuthorization, args.RecordType, currentIDs, currentRecords)

                        ' The service's DalraBexMS.ExchangeResult is stored into a
                        ' Framework.DataExchange.ExchangeResult by its numeric value, so the two
                        ' enums must keep matching underlying values or every result code is
                        ' misreported.
                        dicResults(id) = result.Result
                        ' Only Success does extra work, and only for Order records. A code not
                        ' matched below falls through without throwing, and its value stays in
                        ' dicResults.
                        Select Case result.Result
                            Case DalraBexMS.ExchangeResult.Success
                                Select Case args.RecordType
                                    Case Framework.DataExchange.RecordType.Order
                                        'examine the result to see if the shared ID was updated
                                        For Each sharedID As Guid In result.SharedIDs
                                            ' The position of the shared ID pairs it with
                                            ' result.Data, which holds the remote tracking number
                                            ' at the same index.
                                            Dim resultindex As Integer = Array.IndexOf(result.SharedIDs, sharedID)
                                            Dim newTrackingNumber As String = result.Data(resultindex)
                                            ' This write joins the open transaction, so it is kept
                                            ' only if every record in the batch succeeds and
                                            ' Commit runs.
                                            orders.UpdateSharedOutgoingTrackingNumber(conn, transaction, sharedID, newTrackingNumber)

                                            ' If Records is Nothing, the comparison yields
                                            ' Nothing, which If treats as False, so the database
                                            ' branch runs. For in-memory orders, the supplied
                                            ' object gets the remote tracking number as well.
                                            If args.Records?.Length > 0 Then
                                                ' Example: sending one order, SharedIDs has one
                                                ' entry, so resultindex and index are both 0 and
                                                ' both refer to that order.
                                                DirectCast(args.Records(resultindex), Framework.Order).OutgoingTrackingNumber = newTrackingNumber
                                                dicTags(id).Add("RemoteTrackingNumber", newTrackingNumber)

                                                'make available to local processing of UTRAK#
                                                If TypeOf args.Records(index) Is Framework.Order Then
                                                    ' The RemoteTrackingNumber and LocalTrackingNumber
                                                    ' tags reach subscribers through
                                                    ' DataExchangedEventArgs.Tags.
                                                    dicTags(id).Add("LocalTrackingNumber", DirectCast(args.Records(index), Framework.Order).TrackingNumber)
                                                End If
                                            Else
                                                ' For database-loaded records there is no object to
                                                ' read from, so the local tracking number is looked
                                                ' up by ID.
                                                dicTags(id).Add("LocalTrackingNumber", orders.GetTrackingNumber(id))
                                                dicTags(id).Add("RemoteTrackingNumber", newTrackingNumber)
                                            End If
                                        Next
                                End Select
                            ' Each failure code below becomes a DataExchangeException with a
                            ' message for the user. The throw skips the progress event and Commit,
                            ' and the first catch block rethrows it.
                            Case DalraBexMS.ExchangeResult.Unauthorized
                                Throw New DataExchangeException(args.Recipient,
                                                                args.RecordType,
                                                                id,
                                                                String.Format("You are not authorized to send records to partner account: {0}{1}{2}Contact the account holder and verify your connection settings to ensure the authorization keys are correct, then try again.",
                                                                              args.Recipient.CompanyID,
                                                                              vbCrLf,
                                                                              vbCrLf))
                            Case DalraBexMS.ExchangeResult.NoPermission
                                Throw New DataExchangeException(args.Recipient,
                                                                args.RecordType,
                                                                id,
                                                                String.Format("You do not have permission to send records to partner account: {0}{1}{2}Contact the account holder and ensure the permission is allowed, then try again.",
                                                                              args.Recipient.CompanyID,
                                                                              vbCrLf,
                                                                              vbCrLf))
                            Case DalraBexMS.ExchangeResult.NotFound
                                Throw New DataExchangeException(args.Recipient,
                                                                args.RecordType,
                                                                id,
                                                                String.Format("The associated records were not found for partner account: {0}{1}{2}Contact the account holder and ensure the record exists, then try again.",
                                                                              args.Recipient.CompanyID,
                                                                              vbCrLf,
                                                                              vbCrLf))
                            Case DalraBexMS.ExchangeResult.Conflict
                                ' Conflict, FeatureNotAvailable and NoRecipient messages do not
                                ' include the company ID, unlike the three cases above.
                                Throw New DataExchangeException(args.Recipient,
                                                                args.RecordType,
                                                                id,
                                                                String.Format("This record has already been shared, or no longer exists.{0}{1}Contact the account holder and ensure the record exists, then try again.",
                                                                              vbCrLf,
                                                                              vbCrLf))
                            Case DalraBexMS.ExchangeResult.FeatureNotAvailable
                                Throw New DataExchangeException(args.Recipient,
                                                                args.RecordType,
                                                                id,
                                                                String.Format("The DalraBex partner data exchange is not available for the partner account.{0}{1}Contact the account holder and ensure the DalraBex partner data exchange is available, then try again.",
                                                                              vbCrLf,
                                                                              vbCrLf))
                            Case DalraBexMS.ExchangeResult.NotSupported
                                Throw New DataExchangeException(args.Recipient, args.RecordType, id, "This operation is not supported.")
                            Case DalraBexMS.ExchangeResult.NoRecipient
                                Throw New DataExchangeException(args.Recipient,
                                                                args.RecordType,
                                                                id,
                                                                String.Format("The driver assigned to this record is not a valid partnership.{0}{1}Contact the account holder or verify your connection settings to ensure company ID's and authorization keys are correct, then try again.",
                                                                              vbCrLf,
                                                                              vbCrLf))
                        End Select
                        ' The progress value is computed from the zero-based position. For 4
                        ' records it reports 0, 25, 50 and 75 and never 100; DataExchanged marks
                        ' completion instead.
                        RaiseEvent DataExchangeProgress(Nothing, New DataExchangeProgressEventArgs(args.Recipient, args.RecordType, args.RecordIDs, result.Result, listIndex, CInt(Math.Floor(CDec(listIndex) / args.RecordIDs.Length * 100))))
                    Next

                    ' Commit comes only after every record has been sent and handled, so shared-ID
                    ' marking and tracking-number updates are stored together or not at all.
                    transaction.Commit()

                    ' Raised inside the Using, after Commit. Results are ordered like RecordIDs,
                    ' with each tag dictionary at the matching position.
                    RaiseEvent DataExchanged(Nothing, New DataExchangedEventArgs(args.Recipient, args.RecordType, dicResults.Keys.ToArray, dicTags.Values.ToArray, dicResults.Values.ToArray))
                End Using
            Catch exchangeError As DataExchangeException
                ' Marks the record being sent as Failure unless it already holds a non-success
                ' code from the service, then rethrows the same exception object.
                If dicResults.ContainsKey(currentID) AndAlso dicResults(currentID) = Framework.DataExchange.ExchangeResult.Success Then
                    dicResults(currentID) = Framework.DataExchange.ExchangeResult.Failure
                End If
                Throw exchangeError
            Catch ex As Exception
                ' Any other exception raised inside the Try, such as a service or database error,
                ' is wrapped, so callers and the worker see only DataExchangeException.
                If dicResults.ContainsKey(currentID) AndAlso dicResults(currentID) = Framework.DataExchange.ExchangeResult.Success Then
                    dicResults(currentID) = Framework.DataExchange.ExchangeResult.Failure
                End If
                Select Case True
                    ' The message is compared in lower case. Text containing "404: not found" is
                    ' reported as a wrong company ID for the partnership, and the original
                    ' exception is kept as InnerException.
                    Case ex.Message.ToLower.Contains("404: not found")
                        Throw New DataExchangeException(args.Recipient,
                                                        args.RecordType,
                                                        currentID,
                                                        $"An invalid company ID was assigned to the partnership '{args.Recipient.Name}'. Verify the company ID is correct and then try again.",
                                                        ex)
                    Case Else
                        Throw New DataExchangeException(args.Recipient, args.RecordType, currentID, ex.Message, ex)
                End Select
            End Try

            ' Reached only when no exception was thrown, because both catch blocks always throw.
            Return dicResults
        End Function

        ''' <summary>
        ''' One send request. When Records is non-empty it must line up with RecordIDs, because
        ''' serialized record i is sent under RecordIDs(i).
        ''' </summary>
        Public Class DataExchangeArgs
            Public Property Recipient As Framework.Partner
            ''' <summary>
            ''' Key bytes passed with every service call made for this request.
            ''' </summary>
            Public Property ToAuthorization As Byte()
            Public Property RecordType As Framework.DataExchange.RecordType
            Public Property RecordIDs As Guid()
            Public Property Records As Object()
        End Class

#Region " Background Worker "

        ''' <summary>
        ''' WithEvents lets the Handles clauses below attach DoWork and RunWorkerCompleted to these
        ''' instances. The IsBusy check before each start keeps one run at a time per worker.
        ''' </summary>
        Private WithEvents DataExchangeWorker As New System.ComponentModel.BackgroundWorker
        Private WithEvents StatusUpdateWorker As New System.ComponentModel.BackgroundWorker

        Private Sub TryRunDataExchangeWorker()
            ' BackgroundWorker clears IsBusy before raising RunWorkerCompleted, which is why the
            ' completion handler can call this to start the next item.
            If DataExchangeQueue.IsEmpty OrElse DataExchangeWorker.IsBusy Then Exit Sub

            Dim args As DataExchangeArgs = Nothing
            ' Takes the oldest queued item.
            DataExchangeQueue.TryDequeue(args)

            ' DoWork runs on a thread-pool thread. RunWorkerCompleted is raised through the
            ' synchronization context current when this call is made, if there is one.
            DataExchangeWorker.RunWorkerAsync(args)
        End Sub

        Private Sub TryRunStatusUpdateWorker()
            If StatusUpdateQueue.IsEmpty OrElse StatusUpdateWorker.IsBusy Then Exit Sub

            Dim args As StatusUpdateArgs = Nothing
            StatusUpdateQueue.TryDequeue(args)

            StatusUpdateWorker.RunWorkerAsync(args)
        End Sub

        ''' <summary>
        ''' Runs on the worker thread, so for queued sends DataExchanging, DataExchangeProgress,
        ''' DataExchanged and DataExchangeError are all raised from that thread.
        ''' </summary>
        Private Sub OnDataExchanging(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles DataExchangeWorker.DoWork
            Dim args As DataExchangeArgs = e.Argument

            Try
                ' Result is a two-element array, args then results, which OnDataExchanged reads
                ' back by position.
                e.Result = {e.Argument, SendDataToPartner(DirectCast(e.Argument, DataExchangeArgs))}
            Catch ex As DataExchangeException
                ' On failure, the results become an empty dictionary and the error is reported
                ' with RecordIndex -1 and the full RecordIDs array.
                e.Result = {e.Argument, New Dictionary(Of Guid, Framework.DataExchange.ExchangeResult)}
                RaiseEvent DataExchangeError(Nothing, New DataExchangeErrorEventArgs(args.Recipient, args.RecordType, args.RecordIDs, -1, ex))
            End Try
        End Sub

        ''' <summary>
        ''' Every failure, including building the DataSet, is caught and becomes a result with
        ''' ExchangeResult.Error plus the exception.
        ''' </summary>
        Private Sub OnStatusUpdating(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles StatusUpdateWorker.DoWork
            Dim args As StatusUpdateArgs = e.Argument

            Try
                ' Raised from the worker thread before the database is read.
                RaiseEvent StatusUpdating(sender, New StatusUpdatingEventArgs(args.Recipient, args.OrderID, args.Statuses, args.IncludeSignatures, args.IncludeFileAttachments))

                ' Uses its own connection with no transaction. It throws InvalidOperationException
                ' if the order has no PartnerAccountSharedID, which the Catch below reports.
                Dim data As DataSet = GetStatusUpdateDataSet(args.OrderID, args.Statuses)
                ' The result array always has three entries, args, the service result and an
                ' exception slot, so OnStatusUpdated can index all three on success and on
                ' failure.
                e.Result = {e.Argument, Properties.WS.SendStatusUpdate(args.Recipient.CompanyID, args.ToAuthorization, args.OrderID, data, args.IncludeSignatures, args.IncludeFileAttachments, False), Nothing}
            Catch ex As Exception
                e.Result = {e.Argument, New DalraBexMS.DataExchangeResult With {.Result = DalraBexMS.ExchangeResult.Error}, ex}
            End Try

            args = Nothing
        End Sub

        ''' <summary>
        ''' DataExchanged or DataExchangeError was already raised from DoWork, so this handler only
        ''' starts the next queued send.
        ''' </summary>
        Private Sub OnDataExchanged(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles DataExchangeWorker.RunWorkerCompleted
            Dim args As DataExchangeArgs = e.Result(0)
            Dim dicResults As Dictionary(Of Guid, Framework.DataExchange.ExchangeResult) = e.Result(1)

            TryRunDataExchangeWorker()
        End Sub

        ''' <summary>
        ''' Unlike record sends, the status-update completion event is raised here, after DoWork has
        ''' finished, and only then does the next update start.
        ''' </summary>
        Private Sub OnStatusUpdated(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles StatusUpdateWorker.RunWorkerCompleted
            Dim args As StatusUpdateArgs = e.Result(0)
            Dim result As DalraBexMS.DataExchangeResult = e.Result(1)
            Dim updateError As Exception = TryCast(e.Result(2), Exception)

            ' The service's result is converted to Framework's ExchangeResult by its numeric
            ' value, as in SendDataToPartner.
            RaiseEvent StatusUpdated(sender, New StatusUpdatedEventArgs(args.Recipient, args.OrderID, args.Statuses, args.IncludeSignatures, args.IncludeFileAttachments, result.Result, updateError))

            TryRunStatusUpdateWorker()
        End Sub

        ''' <summary>
        ''' Private queue item for status updates. Unlike DataExchangeArgs it is not exposed outside
        ''' the module.
        ''' </summary>
        Private Class StatusUpdateArgs
            Public Property Recipient As Framework.Partner
            Public Property ToAuthorization As Byte()
            Public Property OrderID As Guid
            Public Property Statuses() As Framework.Status()
            Public Property IncludeSignatures As Boolean
            Public Property IncludeFileAttachments As Boolean
        End Class

#End Region

#Region " Event Arguments "

        ''' <summary>
        ''' Read-only data for DataExchanging. RecordIDs is the same array the request holds, not a
        ''' copy.
        ''' </summary>
        Public Class DataExchangingEventArgs
            Public ReadOnly Property [Recipient] As Framework.Partner
            Public ReadOnly Property [RecordType] As Framework.DataExchange.RecordType
            Public ReadOnly Property [RecordIDs] As Guid()
            Public Sub New(recipient As Framework.Partner, recordType As Framework.DataExchange.RecordType, recordIDs As Guid())
                Me.Recipient = recipient
                Me.RecordType = recordType
                Me.RecordIDs = recordIDs
            End Sub
        End Class
        Public Delegate Sub DataExchangingEventHandler(sender As Object, e As DataExchangingEventArgs)

        ''' <summary>
        ''' ProgressPercentage is computed by the sender from RecordIndex and the length of
        ''' RecordIDs. Result is the code for the record at RecordIndex.
        ''' </summary>
        Public Class DataExchangeProgressEventArgs
            Public ReadOnly Property [Recipient] As Framework.Partner
            Public ReadOnly Property [RecordType] As Framework.DataExchange.RecordType
            Public ReadOnly Property [RecordIDs] As Guid()
            Public ReadOnly Property [Result] As Framework.DataExchange.ExchangeResult
            Public ReadOnly Property [RecordIndex] As Integer
            Public ReadOnly Property [ProgressPercentage] As Integer
            Public Sub New(recipient As Framework.Partner, recordType As Framework.DataExchange.RecordType, recordIDs As Guid(), result As Framework.DataExchange.ExchangeResult, recordIndex As Integer, progressPercentage As Integer)
                Me.Recipient = recipient
                Me.RecordType = recordType
                Me.RecordIDs = recordIDs
                Me.Result = result
                Me.RecordIndex = recordIndex
                Me.ProgressPercentage = progressPercentage
            End Sub
        End Class
        Public Delegate Sub DataExchangeProgressEventHandler(sender As Object, e As DataExchangeProgressEventArgs)

        ''' <summary>
        ''' Raised only by the worker path. RecordIndex is -1 there, and Error carries the failing
        ''' record's ID in its RecordID.
        ''' </summary>
        Public Class DataExchangeErrorEventArgs
            Public ReadOnly Property [Recipient] As Framework.Partner
            Public ReadOnly Property [RecordType] As Framework.DataExchange.RecordType
            Public ReadOnly Property [RecordIDs] As Guid()
            Public ReadOnly Property [RecordIndex] As Integer
            Public ReadOnly Property [Error] As DataExchangeException
            Public Sub New(recipient As Framework.Partner, recordType As Framework.DataExchange.RecordType, recordIDs As Guid(), recordIndex As Integer, [error] As DataExchangeException)
                Me.Recipient = recipient
                Me.RecordType = recordType
                Me.RecordIDs = recordIDs
                Me.RecordIndex = recordIndex
                Me.Error = [error]
            End Sub
        End Class
        Public Delegate Sub DataExchangeErrorEventHandler(sender As Object, e As DataExchangeErrorEventArgs)

        ''' <summary>
        ''' Tags(i) and Results(i) belong to RecordIDs(i). The arrays come from the two result
        ''' dictionaries, filled in the same order.
        ''' </summary>
        Public Class DataExchangedEventArgs
            Public ReadOnly Property [Recipient] As Framework.Partner
            Public ReadOnly Property [RecordType] As Framework.DataExchange.RecordType
            Public ReadOnly Property [RecordIDs] As Guid()
            Public ReadOnly Property [Tags] As Dictionary(Of String, String)()
            Public ReadOnly Property [Results] As Framework.DataExchange.ExchangeResult()
            Public Sub New(recipient As Framework.Partner, recordType As Framework.DataExchange.RecordType, recordIDs As Guid(), tags As Dictionary(Of String, String)(), results As Framework.DataExchange.ExchangeResult())
                Me.Recipient = recipient
                Me.RecordType = recordType
                Me.RecordIDs = recordIDs
                Me.Tags = tags
                Me.Results = results
            End Sub
        End Class
        Public Delegate Sub DataExchangedEventHandler(sender As Object, e As DataExchangedEventArgs)

        Public Class StatusUpdatingEventArgs
            Public ReadOnly Property [Recipient] As Framework.Partner
            Public ReadOnly Property [OrderID] As Guid
            Public ReadOnly Property [Statuses] As Framework.Status()
            Public ReadOnly Property [IncludeSignatures] As Boolean
            Public ReadOnly Property [IncludeFileAttachments] As Boolean
            Public Sub New(recipient As Framework.Partner, orderID As Guid, statuses As Framework.Status(), includeSignatures As Boolean, includeFileAttachments As Boolean)
                Me.Recipient = recipient
                Me.OrderID = orderID
                Me.Statuses = statuses
                Me.IncludeSignatures = includeSignatures
                Me.IncludeFileAttachments = includeFileAttachments
            End Sub
        End Class
        Public Delegate Sub StatusUpdatingEventHandler(sender As Object, e As StatusUpdatingEventArgs)

        ''' <summary>
        ''' Result is Error and Error is set when anything in the worker's DoWork failed; otherwise
        ''' Error is Nothing.
        ''' </summary>
        Public Class StatusUpdatedEventArgs
            Public ReadOnly Property [Recipient] As Framework.Partner
            Public ReadOnly Property [OrderID] As Guid
            Public ReadOnly Property [Statuses] As Framework.Status()
            Public ReadOnly Property [IncludeSignatures] As Boolean
            Public ReadOnly Property [IncludeFileAttachments] As Boolean
            Public ReadOnly Property [Result] As Framework.DataExchange.ExchangeResult
            Public ReadOnly Property [Error] As Exception
            Public Sub New(recipient As Framework.Partner, orderID As Guid, statuses As Framework.Status(), includeSignatures As Boolean, includeFileAttachments As Boolean, result As Framework.DataExchange.ExchangeResult, [error] As Exception)
                Me.Recipient = recipient
                Me.OrderID = orderID
                Me.Statuses = statuses
                Me.IncludeSignatures = includeSignatures
                Me.IncludeFileAttachments = includeFileAttachments
                Me.Result = result
                Me.Error = [error]
            End Sub
        End Class
        Public Delegate Sub StatusUpdatedEventHandler(sender As Object, e As StatusUpdatedEventArgs)

        ''' <summary>
        ''' Records the partner, record type and record a failure concerns. RecordID can be
        ''' Guid.Empty when a non-exchange error happens before the first record is sent.
        ''' </summary>
        Public Class DataExchangeException
            Inherits Exception
            Public ReadOnly Property Recipient As Framework.Partner
            Public ReadOnly Property RecordType As Framework.DataExchange.RecordType
            Public ReadOnly Property RecordID As Guid
            ''' <summary>
            ''' When the inner exception is a SoapException, the text from GetInnerMessage replaces
            ''' the constructor's message. In that case the message passed at construction, such as
            ''' the 404 text, is not what Message returns.
            ''' </summary>
            Public Overrides ReadOnly Property Message As String
                Get
                    If InnerException IsNot Nothing _
                        AndAlso TypeOf (InnerException) Is System.Web.Services.Protocols.SoapException Then
                        With DirectCast(InnerException, System.Web.Services.Protocols.SoapException)
                            Return .GetInnerMessage
                        End With
                    Else
                        Return MyBase.Message
                    End If
                End Get
            End Property
            Public Sub New(recipient As Framework.Partner, recordType As Framework.DataExchange.RecordType, recordID As Guid, message As String)
                MyBase.New(message)
                Me.Recipient = recipient
                Me.RecordType = recordType
                Me.RecordID = recordID
            End Sub
            Public Sub New(recipient As Framework.Partner, recordType As Framework.DataExchange.RecordType, recordID As Guid, message As String, innerException As Exception)
                MyBase.New(message, innerException)
                Me.Recipient = recipient
                Me.RecordType = recordType
                Me.RecordID = recordID
            End Sub
        End Class

#End Region

#End Region

#Region " Record Functions "

        ''' <summary>
        ''' Gets the shared ID for a local record.
        ''' </summary>
        Public Function GetSharedRecordID(ByRef connection As Data.SQLite.SQLiteConnection, ByRef transaction As Data.SQLite.SQLiteTransaction, ByVal recordType As Framework.DataExchange.RecordType, ByVal id As Guid) As Guid
            ' The parameter is added first and the command text is chosen afterwards. Any record
            ' type other than Order throws NotSupportedException before a query runs.
            Using command As New Data.SQLite.SQLiteCommand(String.Empty, connection)
                command.Transaction = transaction
                command.Parameters.AddWithValue("@ID", id)

                Select Case recordType
                    Case Framework.DataExchange.RecordType.Order
                        command.CommandText = "SELECT PartnerAccountSharedID FROM Tracking WHERE ID = @ID"
                    Case Else
                        Throw New NotSupportedException(String.Format("{0} does not support record type '{1}'.", NameOf(GetSharedRecordID), recordType))
                End Select
                Using reader As Data.SQLite.SQLiteDataReader = command.ExecuteReader

                    ' Only the first matching row is read.
                    If reader.Read Then
                        Return reader.GetGuidOrDefault("PartnerAccountSharedID")
                    End If
                End Using
            End Using
            ' No matching row returns Nothing, which for Guid is Guid.Empty. Callers compare the
            ' result with Nothing to detect this.
            Return Nothing
        End Function

#Region " Update Shared Status "


        ''' <summary>
        ''' Gets an updateable dataset for a status update.
        ''' </summary>
        Public Function GetStatusUpdateDataSet(ByVal orderID As Guid, ByVal ParamArray statuses() As Framework.Status) As DataSet
            ' Opens and disposes its own connection and passes no transaction. The returned
            ' DataSet stays usable after the connection closes.
            Using conn As Data.SQLite.SQLiteConnection = Connection.GetConnection
                Return GetStatusUpdateDataSet(conn, Nothing, orderID, statuses)
            End Using
        End Function

        Public Function GetStatusUpdateDataSet(ByRef connection As Data.SQLite.SQLiteConnection, ByRef transaction As Data.SQLite.SQLiteTransaction, ByVal orderID As Guid, ByVal ParamArray statuses() As Framework.Status) As DataSet
            ' orderID = Nothing compares against Guid.Empty. An empty statuses array is allowed
            ' and yields an empty Status table.
            If orderID = Nothing OrElse statuses Is Nothing Then Return Nothing

            Dim data As New DataSet("DataExchange")
            Dim sharedRecordID As Guid = GetSharedRecordID(connection, transaction, Framework.DataExchange.RecordType.Order, orderID)
            ' Throws both when the order row is missing and when it has no shared ID, since both
            ' cases give Guid.Empty.
            If sharedRecordID = Nothing Then Throw New InvalidOperationException(String.Format("{0} not found for order {1}", "PartnerAccountSharedID", orderID))

            Dim statusesAccessor As New Statuses

            'add id and status to statuses table
            Dim statusTable As New DataTable("Status")
            Dim SharedIDColumn As DataColumn = statusTable.Columns.Add("PartnerAccountSharedID", GetType(Guid))
            Dim levelColumn As DataColumn = statusTable.Columns.Add("Level", GetType(Integer))
            Dim descriptionColumn As DataColumn = statusTable.Columns.Add("Description", GetType(String))
            Dim changedColumn As DataColumn = statusTable.Columns.Add("ChangeDate", GetType(DateTime))
            For Each status As Framework.Status In statuses
                Dim statusLevel As Framework.Status.OrderStatusBase = status.Level
                Dim statusDescription As String = status.Description
                ' Local times are converted to UTC. Utc and Unspecified values are passed through
                ' unchanged.
                Dim statusChangeDate As DateTime = If(status.ChangeDate.Kind = DateTimeKind.Local,
                    status.ChangeDate.ToUniversalTime,
                    status.ChangeDate)

                ' Each row carries the shared record ID rather than the local orderID.
                statusTable.Rows.Add(sharedRecordID, statusLevel, statusDescription, statusChangeDate)
            Next
            ' Leaves the Status rows in the Unchanged state instead of Added.
            statusTable.AcceptChanges()
            data.Tables.Add(statusTable)

            ' Loads only these Tracking columns of the one order into the same DataSet that
            ' already holds the Status table.
            Using adapter As Data.SQLite.SQLiteDataAdapter = GetAdapter(
                connection, transaction, orderID, "Tracking", {"ID", "PartnerAccountSharedID", "WhenPickedUp",
                "WhenDroppedOff", "PickedUpFrom", "DroppedOffTo", "COD",
                "CODoptions", "CODPaymentMethod"})
                adapter.FillSchema(data, SchemaType.Source)
                adapter.Fill(data, "Tracking")
            End Using

            Return data
        End Function

        ''' <summary>
        ''' Builds a SELECT of the listed columns, or all columns when none are given, for one row
        ''' by ID. The table and column names go into the SQL text as given; only the ID is a
        ''' parameter.
        ''' </summary>
        Private Function GetAdapter(ByRef connection As Data.SQLite.SQLiteConnection, ByRef transaction As Data.SQLite.SQLiteTransaction, ByVal id As Guid, ByVal tableName As String, ByVal ParamArray columnNames() As String) As Data.SQLite.SQLiteDataAdapter
            Dim adapter As New Data.SQLite.SQLiteDataAdapter(
                String.Format("SELECT {0} FROM {1} WHERE ID = @ID ",
                              If(columnNames IsNot Nothing AndAlso columnNames.Length > 0, String.Join(", ", columnNames), "*"),
                              tableName),
                connection)

            With adapter
                ' With AcceptChangesDuringFill off, filled rows stay in the Added state.
                ' OverwriteChanges replaces rows already present with the same key.
                .AcceptChangesDuringFill = False
                .AcceptChangesDuringUpdate = False
                .FillLoadOption = LoadOption.OverwriteChanges
                .MissingMappingAction = MissingMappingAction.Passthrough
                .ContinueUpdateOnError = False
                .MissingSchemaAction = MissingSchemaAction.AddWithKey
                .ReturnProviderSpecificTypes = False

                'parameters
                With .SelectCommand.Parameters
                    .AddWithValue("@ID", id)
                End With
                ' Attaches the select to the caller's transaction, which may be Nothing.
                .SelectCommand.Transaction = transaction
            End With
            Return adapter
        End Function

        ''' <summary>
        ''' Same settings as the ID overload, but it selects every row of the table, and
        ''' UpdateBatchSize 0 lets the adapter use the largest batch the provider supports.
        ''' </summary>
        Private Function GetAdapter(ByRef connection As Data.SQLite.SQLiteConnection, ByRef transaction As Data.SQLite.SQLiteTransaction, ByVal tableName As String, ByVal ParamArray columnNames() As String) As Data.SQLite.SQLiteDataAdapter
            Dim adapter As New Data.SQLite.SQLiteDataAdapter(
                String.Format("SELECT {0} FROM {1} ",
                              If(columnNames IsNot Nothing AndAlso columnNames.Length > 0, String.Join(", ", columnNames), "*"),
                              tableName),
                connection)

            With adapter
                .AcceptChangesDuringFill = False
                .AcceptChangesDuringUpdate = False
                .FillLoadOption = LoadOption.OverwriteChanges
                .MissingMappingAction = MissingMappingAction.Passthrough
                .ContinueUpdateOnError = False
                .MissingSchemaAction = MissingSchemaAction.AddWithKey
                .UpdateBatchSize = 0
                .ReturnProviderSpecificTypes = False

                .SelectCommand.Transaction = transaction
            End With
            Return adapter
        End Function

#End Region

#Region " Update Shared Record "

        ''' <summary>
        ''' Chooses the source of the bytes. Supplied records are changed and then serialized;
        ''' otherwise the orders are marked as shared and loaded by ID.
        ''' </summary>
        Private Function GetSerializedRecords(connection As Data.SQLite.SQLiteConnection, transaction As Data.SQLite.SQLiteTransaction, args As DataExchangeArgs)
            Dim serializedRecords As Byte()() = Nothing
            If args.Records?.Length > 0 Then
                'for sync
                serializedRecords = args.Records.Select(
                    Function(x)
                        Select Case args.RecordType
                            Case Framework.DataExchange.RecordType.Order
                                Dim order As Framework.Order = DirectCast(x, Framework.Order)
                                order.ConvertToUniversalDateTimes
                                ' Every supplied order gets a new shared ID, so the sender's own
                                ' shared ID is never sent, and its receiver is set to the
                                ' recipient partner's ID.
                                order.PartnerAccountSharedID = Guid.NewGuid
                                order.PartnerAccountReceiverID = args.Recipient.ID
                        End Select
                        ' Serialization runs after the changes, so the bytes include them, and the
                        ' caller's objects keep them afterwards.
                        Return BinarySerializer.Serialization.Serialize(x)
                    End Function).ToArray
            Else
                'for shared status update
                serializedRecords = GetSerializedRecords(connection, transaction, args.Recipient, args.RecordType, args.RecordIDs)
            End If

            Return serializedRecords
        End Function

        ''' <summary>
        ''' Order is the only supported type; any other type throws NotSupportedException without a
        ''' message. The output follows the order of ids, as GetUnsharedOrders keeps that order.
        ''' </summary>
        Private Function GetSerializedRecords(connection As Data.SQLite.SQLiteConnection, transaction As Data.SQLite.SQLiteTransaction, partner As Framework.Partner, recordType As Framework.DataExchange.RecordType, ids() As Guid) As Byte()()

            Dim listBuffer As New List(Of Byte())
            Select Case recordType
                Case Framework.DataExchange.RecordType.Order
                    ' GetUnsharedOrders throws on the first ID that cannot be marked, so no
                    ' partial list is ever serialized.
                    For Each order As Framework.Order In GetUnsharedOrders(connection, transaction, partner, ids)
                        ' Dates are converted to UTC on the loaded order before it is serialized.
                        order.ConvertToUniversalDateTimes
                        listBuffer.Add(BinarySerializer.Serialization.Serialize(order))
                    Next
                Case Else
                    Throw New NotSupportedException
            End Select

            Return listBuffer.ToArray
        End Function

        ''' <summary>
        ''' Gets unshared records for the specified partner.
        ''' </summary>
        Private Function GetUnsharedRecords(ByRef connection As Data.SQLite.SQLiteConnection, ByRef transaction As Data.SQLite.SQLiteTransaction, ByVal partner As Framework.Partner, ByVal recordType As Framework.DataExchange.RecordType, ByVal ParamArray ids() As Guid) As IEnumerable(Of Object)
            ' Returns the orders as Object items. Only Order is supported, and any other type
            ' throws NotSupportedException naming the method and the type.
            Dim recordsToUpdate As New List(Of Object)
            Select Case recordType
                Case Framework.DataExchange.RecordType.Order
                    recordsToUpdate.AddRange(GetUnsharedOrders(connection, transaction, partner, ids))
                Case Else
                    Throw New NotSupportedException(String.Format("{0} does not support record type '{1}'.", NameOf(GetUnsharedRecords), recordType))
            End Select

            Return recordsToUpdate
        End Function

        ''' <summary>
        ''' Gets unshared records for the specified partner.
        ''' </summary>
        Private Function GetUnsharedRecords(Of T)(ByRef connection As Data.SQLite.SQLiteConnection, ByRef transaction As Data.SQLite.SQLiteTransaction, ByVal partner As Framework.Partner, ByVal ParamArray ids() As Guid) As List(Of T)
            Dim recordsToUpdate As New List(Of T)

            ' The record type is derived from T itself rather than passed in.
            Select Case Framework.DataExchange.GetRecordType(GetType(T))
                Case Framework.DataExchange.RecordType.Order
                    ' T must be Order or a type an Order is cast to; the cast goes through Object, as
                    ' an Order has no conversion to an unconstrained T.
                    GetUnsharedOrders(connection, transaction, partner, ids).ForEach(Sub(x) recordsToUpdate.Add(CType(CObj(x), T)))
                Case Else
                    Throw New NotSupportedException(String.Format("{0} does not support record type '{1}'.", NameOf(GetUnsharedRecords), Framework.DataExchange.GetRecordType(GetType(T))))
            End Select

            Return recordsToUpdate
        End Function

        ''' <summary>
        ''' Gets unshared orders for the specified partner.
        ''' </summary>
        Private Function GetUnsharedOrders(ByRef connection As Data.SQLite.SQLiteConnection, ByRef transaction As Data.SQLite.SQLiteTransaction, ByVal partner As Framework.Partner, ByVal ParamArray ids() As Guid) As List(Of Framework.Order)
            ' A null partner or null ids gives an empty list, not an error.
            Dim ordersToUpdate As New List(Of Framework.Order)

            If partner Is Nothing OrElse ids Is Nothing Then Return ordersToUpdate

            Dim orders As New Orders
            For Each id As Guid In ids
                ' Marking runs in the caller's transaction. A False result throws for that ID and
                ' ends the loop, and inside SendDataToPartner that throw skips Commit for the
                ' whole batch.
                If orders.InitializePartnerAccountSharedID(connection, transaction, partner, id) Then
                    Dim order As Framework.Order = orders.GetOrder(connection, transaction, id, New String() {}, True)
                    ordersToUpdate.Add(order)
                Else
                    ' The partner and the failing ID go into the exception. SendDataToPartner
                    ' rethrows it unchanged, so callers see which ID could not be shared.
                    Throw New DataExchangeException(partner, Framework.DataExchange.RecordType.Order, id, "This record already been shared or does not exist.")
                End If
            Next
            Return ordersToUpdate
        End Function

#End Region

#End Region

#End Region

    End Module
End Namespace
