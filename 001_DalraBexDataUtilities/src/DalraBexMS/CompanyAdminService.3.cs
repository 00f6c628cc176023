/*
 * Holds the subscriber lists for the completion events of a SOAP client class derived from
 * SoapHttpClientProtocol, covering user sessions, positions and availability, database
 * maintenance, schema and table-data operations. Each event stores its handlers in a private
 * delegate field whose name is the event name plus an Event suffix. The event's add and remove
 * accessors do nothing except combine a handler into that field or take it out. Outside callers
 * can subscribe or unsubscribe but cannot invoke or clear the list, while code inside the partial
 * class can use the fields directly.
 */
namespace DalraBex.DataUtilities.DalraBexMS {
    using System.Web.Services;
    using System.Diagnostics;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;
    
    
    public partial class CompanyAdminService : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        /// <summary>
        /// DebuggerBrowsableState.Never hides this field from debugger variable windows, so the
        /// public event is shown instead of its storage; every backing field below carries the same
        /// attribute. The field is null until a first handler is added, so any code that invokes it
        /// must test for null before calling it.
        /// </summary>
        [System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)]
        private UsersOnlineCompletedEventHandler UsersOnlineCompletedEvent;
        
        /// <summary>
        /// Each operation has its own handler type. A delegate instance of one type cannot be
        /// stored in another operation's field, even if the signatures match.
        /// </summary>
        [System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)]
        private GetUserTimeDataCompletedEventHandler GetUserTimeDataCompletedEvent;
        
        [System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)]
        private UpdateUserSessionsCompletedEventHandler UpdateUserSessionsCompletedEvent;
        
        [System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)]
        private GetCurrentUserPositionCompletedEventHandler GetCurrentUserPositionCompletedEvent;
        
        [System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)]
        private GetUserPositionsCompletedEventHandler GetUserPositionsCompletedEvent;
        
        /// <summary>
        /// Position reads and the position update keep separate lists, so subscribing to
        /// UpdateUserPositionCompleted does not observe the two read operations above it.
        /// </summary>
        [System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)]
        private UpdateUserPositionCompletedEventHandler UpdateUserPositionCompletedEvent;
        
        [System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)]
        private GetUserAvailabilityCompletedEventHandler GetUserAvailabilityCompletedEvent;
        
        [System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)]
        private UpdateUserAvailabilityCompletedEventHandler UpdateUserAvailabilityCompletedEvent;
        
        /// <summary>
        /// The database maintenance events (trim, reorganize, integrity check, shrink, statistics)
        /// each own one field. A handler that should hear all of them must be added to each event
        /// separately.
        /// </summary>
        [System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)]
        private TrimHistoryTablesCompletedEventHandler TrimHistoryTablesCompletedEvent;
        
        [System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)]
        private ReorganizeIndexesCompletedEventHandler ReorganizeIndexesCompletedEvent;
        
        [System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)]
        private CheckDatabaseIntegrityCompletedEventHandler CheckDatabaseIntegrityCompletedEvent;
        
        [System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)]
        private ShrinkDatabaseCompletedEventHandler ShrinkDatabaseCompletedEvent;
        
        [System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)]
        private UpdateDatabaseStatisticsCompletedEventHandler UpdateDatabaseStatisticsCompletedEvent;
        
        [System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)]
        private UpdateSyncNullsCompletedEventHandler UpdateSyncNullsCompletedEvent;
        
        /// <summary>
        /// This list is separate from the one for UpdateSyncNulls just above, so a handler added to
        /// one is never called when the other fires.
        /// </summary>
        [System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)]
        private UpdateSyncNullsWithDetailsCompletedEventHandler UpdateSyncNullsWithDetailsCompletedEvent;
        
        [System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)]
        private CurrentSchemaCompletedEventHandler CurrentSchemaCompletedEvent;

        [System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)]
        private UpdateTableDataCompletedEventHandler UpdateTableDataCompletedEvent;
        
        /// <summary>
        /// Compressed and uncompressed table-data operations have distinct fields in both
        /// directions, four lists in total for update and get.
        /// </summary>
        [System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)]
        private UpdateTableDataCompressedCompletedEventHandler UpdateTableDataCompressedCompletedEvent;
        
        [System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)]
        private GetTableDataCompressedCompletedEventHandler GetTableDataCompressedCompletedEvent;
        
        [System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)]
        private GetTableDataCompletedEventHandler GetTableDataCompletedEvent;
        
        [System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)]
        private GetDataRowCompletedEventHandler GetDataRowCompletedEvent;
        
        /// <summary>
        /// The last backing field. Adding an operation means adding a matching field here and a
        /// matching event below, with names kept in step.
        /// </summary>
        [System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)]
        private TablesToSyncCompletedEventHandler TablesToSyncCompletedEvent;
        
        /// <remarks/>
        public event UsersOnlineCompletedEventHandler UsersOnlineCompleted {
            // The compound assignment builds a new combined delegate and stores it, leaving
            // earlier delegate values untouched. Adding the same handler twice lists it twice, so
            // it runs twice, and handlers run in the order they were added.
            add { UsersOnlineCompletedEvent += value; }
            // Removal takes out the last matching occurrence only. For example, a handler added
            // twice and removed once still runs once. Removing a handler that was never added
            // leaves the field unchanged, and removing the last handler sets the field back to
            // null.
            remove { UsersOnlineCompletedEvent -= value; }
        }
        
        /// <remarks/>
        public event GetUserTimeDataCompletedEventHandler GetUserTimeDataCompleted {
            // Because each accessor replaces the field instead of changing the stored delegate,
            // code that copies the field into a local before invoking it is not affected by
            // handlers added or removed afterwards.
            add { GetUserTimeDataCompletedEvent += value; }
            remove { GetUserTimeDataCompletedEvent -= value; }
        }
        
        /// <remarks/>
        public event UpdateUserSessionsCompletedEventHandler UpdateUserSessionsCompleted {
            add { UpdateUserSessionsCompletedEvent += value; }
            remove { UpdateUserSessionsCompletedEvent -= value; }
        }
        
        /// <remarks/>
        public event GetCurrentUserPositionCompletedEventHandler GetCurrentUserPositionCompleted {
            // Same pattern as the events above: add stores the combined delegate and remove stores
            // what remains, which is null when nothing remains.
            add { GetCurrentUserPositionCompletedEvent += value; }
            remove { GetCurrentUserPositionCompletedEvent -= value; }
        }
        
        /// <remarks/>
        public event GetUserPositionsCompletedEventHandler GetUserPositionsCompleted {
            add { GetUserPositionsCompletedEvent += value; }
            remove { GetUserPositionsCompletedEvent -= value; }
        }
        
        /// <remarks/>
        public event UpdateUserPositionCompletedEventHandler UpdateUserPositionCompleted {
            add { UpdateUserPositionCompletedEvent += value; }
            remove { UpdateUserPositionCompletedEvent -= value; }
        }
        
        /// <remarks/>
        public event GetUserAvailabilityCompletedEventHandler GetUserAvailabilityCompleted {
            add { GetUserAvailabilityCompletedEvent += value; }
            remove { GetUserAvailabilityCompletedEvent -= value; }
        }
        
        /// <remarks/>
        public event UpdateUserAvailabilityCompletedEventHandler UpdateUserAvailabilityCompleted {
            // The update availability event keeps its own list, so subscribers to
            // GetUserAvailabilityCompleted are not called here.
            add { UpdateUserAvailabilityCompletedEvent += value; }
            remove { UpdateUserAvailabilityCompletedEvent -= value; }
        }
        
        /// <remarks/>
        public event TrimHistoryTablesCompletedEventHandler TrimHistoryTablesCompleted {
            add { TrimHistoryTablesCompletedEvent += value; }
            remove { TrimHistoryTablesCompletedEvent -= value; }
        }
        
        /// <remarks/>
        public event ReorganizeIndexesCompletedEventHandler ReorganizeIndexesCompleted {
            add { ReorganizeIndexesCompletedEvent += value; }
            remove { ReorganizeIndexesCompletedEvent -= value; }
        }
        
        /// <remarks/>
        public event CheckDatabaseIntegrityCompletedEventHandler CheckDatabaseIntegrityCompleted {
            add { CheckDatabaseIntegrityCompletedEvent += value; }
            remove { CheckDatabaseIntegrityCompletedEvent -= value; }
        }
        
        /// <remarks/>
        public event ShrinkDatabaseCompletedEventHandler ShrinkDatabaseCompleted {
            // Subscribing and unsubscribing only edit this list. They start or stop no database
            // operation themselves.
            add { ShrinkDatabaseCompletedEvent += value; }
            remove { ShrinkDatabaseCompletedEvent -= value; }
        }
        
        /// <remarks/>
        public event UpdateDatabaseStatisticsCompletedEventHandler UpdateDatabaseStatisticsCompleted {
            add { UpdateDatabaseStatisticsCompletedEvent += value; }
            remove { UpdateDatabaseStatisticsCompletedEvent -= value; }
        }
        
        /// <remarks/>
        public event UpdateSyncNullsCompletedEventHandler UpdateSyncNullsCompleted {
            add { UpdateSyncNullsCompletedEvent += value; }
            remove { UpdateSyncNullsCompletedEvent -= value; }
        }
        
        /// <remarks/>
        public event UpdateSyncNullsWithDetailsCompletedEventHandler UpdateSyncNullsWithDetailsCompleted {
            // Matching UpdateSyncNullsWithDetailsCompletedEvent exactly matters, because an
            // accessor that named the sibling field would silently route handlers to the wrong
            // operation.
            add { UpdateSyncNullsWithDetailsCompletedEvent += value; }
            remove { UpdateSyncNullsWithDetailsCompletedEvent -= value; }
        }
        
        /// <remarks/>
        public event CurrentSchemaCompletedEventHandler CurrentSchemaCompleted {
            // Schema events use the same add and remove rules: duplicates accumulate, removal of
            // an absent handler is ignored.
            add { CurrentSchemaCompletedEvent += value; }
            remove { CurrentSchemaCompletedEvent -= value; }
        }

        /// <remarks/>
        public event UpdateTableDataCompletedEventHandler UpdateTableDataCompleted {
            add { UpdateTableDataCompletedEvent += value; }
            remove { UpdateTableDataCompletedEvent -= value; }
        }
        
        /// <remarks/>
        public event UpdateTableDataCompressedCompletedEventHandler UpdateTableDataCompressedCompleted {
            // The compressed update event writes only to its own field, so its subscribers are
            // independent of the plain UpdateTableDataCompleted list.
            add { UpdateTableDataCompressedCompletedEvent += value; }
            remove { UpdateTableDataCompressedCompletedEvent -= value; }
        }
        
        /// <remarks/>
        public event GetTableDataCompressedCompletedEventHandler GetTableDataCompressedCompleted {
            add { GetTableDataCompressedCompletedEvent += value; }
            remove { GetTableDataCompressedCompletedEvent -= value; }
        }
        
        /// <remarks/>
        public event GetTableDataCompletedEventHandler GetTableDataCompleted {
            // The uncompressed get event's list is separate from GetTableDataCompressedCompleted,
            // so a caller using both operations subscribes twice.
            add { GetTableDataCompletedEvent += value; }
            remove { GetTableDataCompletedEvent -= value; }
        }
        
        /// <remarks/>
        public event GetDataRowCompletedEventHandler GetDataRowCompleted {
            // Single-row retrieval completes through its own event list. Handlers on the
            // table-wide get events are not called for it.
            add { GetDataRowCompletedEvent += value; }
            remove { GetDataRowCompletedEvent -= value; }
        }
        
        /// <remarks/>
        public event TablesToSyncCompletedEventHandler TablesToSyncCompleted {
            // Last event in the class. A handler subscribed here stays referenced by this client
            // until removed, so long-lived subscribers should remove themselves when done.
            add { TablesToSyncCompletedEvent += value; }
            // Removal must pass the same delegate target and method that was added. A new lambda
            // with identical body does not match and leaves the subscription in place.
            remove { TablesToSyncCompletedEvent -= value; }
        }
    }
}
