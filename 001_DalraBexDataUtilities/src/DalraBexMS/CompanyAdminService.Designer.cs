namespace DalraBex.DataUtilities.DalraBexMS {
    using System.Web.Services;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;
    
    
    public partial class CompanyAdminService : System.Web.Services.Protocols.SoapHttpClientProtocol {

        /// <remarks/>
        public event GetTableMarkersCompletedEventHandler GetTableMarkersCompleted;

        /// <remarks/>
        public event RaiseServerDataChangeEventWithClientIDCompletedEventHandler RaiseServerDataChangeEventWithClientIDCompleted;
        
        /// <remarks/>
        public event RaiseServerDataChangeEventCompletedEventHandler RaiseServerDataChangeEventCompleted;

        /// <remarks/>
        public event ServerDataChangedReleaseLockCompletedEventHandler ServerDataChangedReleaseLockCompleted;
        
        /// <remarks/>
        public event ServerDataChangedCompletedEventHandler ServerDataChangedCompleted;
        
        /// <remarks/>
        public event SyncClientStillRegisteredCompletedEventHandler SyncClientStillRegisteredCompleted;
        
        /// <remarks/>
        public event TestConnectionCompletedEventHandler TestConnectionCompleted;
        
        /// <remarks/>
        public event PendingEventsToProcessCountCompletedEventHandler PendingEventsToProcessCountCompleted;
        
        /// <remarks/>
        public event PendingEventsToProcessTotalsCompletedEventHandler PendingEventsToProcessTotalsCompleted;
        
        /// <remarks/>
        public event PendingEventsToProcessCompletedEventHandler PendingEventsToProcessCompleted;
        
        /// <remarks/>
        public event ProcessPendingEventsSynchronousCompletedEventHandler ProcessPendingEventsSynchronousCompleted;
        
        /// <remarks/>
        public event ProcessPendingEventsCompletedEventHandler ProcessPendingEventsCompleted;
        
        /// <remarks/>
        public event RemoveEventFromProcessingCompletedEventHandler RemoveEventFromProcessingCompleted;
        
        /// <remarks/>
        public event RemoveAllEventsFromProcessingCompletedEventHandler RemoveAllEventsFromProcessingCompleted;
        
        /// <remarks/>
        public event SendEmailMessageWithPDFAttachmentCompletedEventHandler SendEmailMessageWithPDFAttachmentCompleted;
        
        /// <remarks/>
        public event SendEmailMessageCompletedEventHandler SendEmailMessageCompleted;
        
        /// <remarks/>
        public event SubmitShipmentForProcessingCompletedEventHandler SubmitShipmentForProcessingCompleted;
        
        /// <remarks/>
        public event GetArchivedRowInfoCompletedEventHandler GetArchivedRowInfoCompleted;
        
        /// <remarks/>
        public event PurgeArchivedRowsCompletedEventHandler PurgeArchivedRowsCompleted;
        
        /// <remarks/>
        public event UpdateTrackingDriverSortOrderCompletedEventHandler UpdateTrackingDriverSortOrderCompleted;
        
        /// <remarks/>
        public event ComputeElegantPairForServerTablesCompletedEventHandler ComputeElegantPairForServerTablesCompleted;
    }
}
