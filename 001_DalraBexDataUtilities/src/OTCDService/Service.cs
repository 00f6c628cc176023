namespace DalraBex.DataUtilities.OTCDService {
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3056.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="ServiceSoap", Namespace="http://dratelor.com/dalrabex/webservices/")]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(ScheduledRoute))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(AbstractResponseType))]
    public partial class Service : System.Web.Services.Protocols.SoapHttpClientProtocol {
        private CurrentVersionNumberCompletedEventHandler CurrentVersionNumberCompletedEvent;
        
        private GetSetupFileURLCompletedEventHandler GetSetupFileURLCompletedEvent;
        
        private AvailableApplicationFeaturesCompletedEventHandler AvailableApplicationFeaturesCompletedEvent;
        
        private AccountSubscriptionPlanCompletedEventHandler AccountSubscriptionPlanCompletedEvent;
        
        private AccountSummaryCompletedEventHandler AccountSummaryCompletedEvent;
        
        private AccountBalanceCompletedEventHandler AccountBalanceCompletedEvent;
        
        private CreateChangeOrder2CompletedEventHandler CreateChangeOrder2CompletedEvent;
        
        private CreateChangeOrderCompletedEventHandler CreateChangeOrderCompletedEvent;
        
        private InsertInvoiceCompletedEventHandler InsertInvoiceCompletedEvent;
        
        private CaptureExpressCheckoutPaymentCompletedEventHandler CaptureExpressCheckoutPaymentCompletedEvent;
        
        private GetExpressCheckoutDetailsCompletedEventHandler GetExpressCheckoutDetailsCompletedEvent;
        
        private DoExpressCheckoutPaymentCompletedEventHandler DoExpressCheckoutPaymentCompletedEvent;
        
        private CapturePaymentCompletedEventHandler CapturePaymentCompletedEvent;
        
        private SubmitPaymentCompletedEventHandler SubmitPaymentCompletedEvent;
        
        private SubmitPayment_PayPalCompletedEventHandler SubmitPayment_PayPalCompletedEvent;
        
        private SaveCCInformationCompletedEventHandler SaveCCInformationCompletedEvent;
        
        private DemoRegistrationKeyValidCompletedEventHandler DemoRegistrationKeyValidCompletedEvent;
        
        private GeocodeAddressWithBingCompletedEventHandler GeocodeAddressWithBingCompletedEvent;
        
        private GeocodeAddressCompletedEventHandler GeocodeAddressCompletedEvent;
        
        private FindMiscCompletedEventHandler FindMiscCompletedEvent;
        
        private GeocodePostalCodeCompletedEventHandler GeocodePostalCodeCompletedEvent;
        
        private CalculateRouteCompletedEventHandler CalculateRouteCompletedEvent;

        /// <remarks/>
        public event CurrentVersionNumberCompletedEventHandler CurrentVersionNumberCompleted {
            add {
                CurrentVersionNumberCompletedEventHandler CurrentVersionNumberCompleted2 = this.CurrentVersionNumberCompletedEvent;
                CurrentVersionNumberCompletedEventHandler CurrentVersionNumberCompleted3;
                do {
                    CurrentVersionNumberCompleted3 = CurrentVersionNumberCompleted2;
                    CurrentVersionNumberCompletedEventHandler CurrentVersionNumberCompleted4 = ((CurrentVersionNumberCompletedEventHandler)(System.Delegate.Combine(CurrentVersionNumberCompleted3, value)));
                    CurrentVersionNumberCompleted2 = System.Threading.Interlocked.CompareExchange(ref this.CurrentVersionNumberCompletedEvent, CurrentVersionNumberCompleted4, CurrentVersionNumberCompleted3);
                }
                while (((object)CurrentVersionNumberCompleted2 != (object)CurrentVersionNumberCompleted3));
            }
            remove {
                CurrentVersionNumberCompletedEventHandler CurrentVersionNumberCompleted2 = this.CurrentVersionNumberCompletedEvent;
                CurrentVersionNumberCompletedEventHandler CurrentVersionNumberCompleted3;
                do {
                    CurrentVersionNumberCompleted3 = CurrentVersionNumberCompleted2;
                    CurrentVersionNumberCompletedEventHandler CurrentVersionNumberCompleted4 = ((CurrentVersionNumberCompletedEventHandler)(System.Delegate.Remove(CurrentVersionNumberCompleted3, value)));
                    CurrentVersionNumberCompleted2 = System.Threading.Interlocked.CompareExchange(ref this.CurrentVersionNumberCompletedEvent, CurrentVersionNumberCompleted4, CurrentVersionNumberCompleted3);
                }
                while (((object)CurrentVersionNumberCompleted2 != (object)CurrentVersionNumberCompleted3));
            }
        }

        /// <remarks/>
        public event GetSetupFileURLCompletedEventHandler GetSetupFileURLCompleted {
            add {
                GetSetupFileURLCompletedEventHandler GetSetupFileURLCompleted2 = this.GetSetupFileURLCompletedEvent;
                GetSetupFileURLCompletedEventHandler GetSetupFileURLCompleted3;
                do {
                    GetSetupFileURLCompleted3 = GetSetupFileURLCompleted2;
                    GetSetupFileURLCompletedEventHandler GetSetupFileURLCompleted4 = ((GetSetupFileURLCompletedEventHandler)(System.Delegate.Combine(GetSetupFileURLCompleted3, value)));
                    GetSetupFileURLCompleted2 = System.Threading.Interlocked.CompareExchange(ref this.GetSetupFileURLCompletedEvent, GetSetupFileURLCompleted4, GetSetupFileURLCompleted3);
                }
                while (((object)GetSetupFileURLCompleted2 != (object)GetSetupFileURLCompleted3));
            }
            remove {
                GetSetupFileURLCompletedEventHandler GetSetupFileURLCompleted2 = this.GetSetupFileURLCompletedEvent;
                GetSetupFileURLCompletedEventHandler GetSetupFileURLCompleted3;
                do {
                    GetSetupFileURLCompleted3 = GetSetupFileURLCompleted2;
                    GetSetupFileURLCompletedEventHandler GetSetupFileURLCompleted4 = ((GetSetupFileURLCompletedEventHandler)(System.Delegate.Remove(GetSetupFileURLCompleted3, value)));
                    GetSetupFileURLCompleted2 = System.Threading.Interlocked.CompareExchange(ref this.GetSetupFileURLCompletedEvent, GetSetupFileURLCompleted4, GetSetupFileURLCompleted3);
                }
                while (((object)GetSetupFileURLCompleted2 != (object)GetSetupFileURLCompleted3));
            }
        }

        /// <remarks/>
        public event AvailableApplicationFeaturesCompletedEventHandler AvailableApplicationFeaturesCompleted {
            add {
                AvailableApplicationFeaturesCompletedEventHandler AvailableApplicationFeaturesCompleted2 = this.AvailableApplicationFeaturesCompletedEvent;
                AvailableApplicationFeaturesCompletedEventHandler AvailableApplicationFeaturesCompleted3;
                do {
                    AvailableApplicationFeaturesCompleted3 = AvailableApplicationFeaturesCompleted2;
                    AvailableApplicationFeaturesCompletedEventHandler AvailableApplicationFeaturesCompleted4 = ((AvailableApplicationFeaturesCompletedEventHandler)(System.Delegate.Combine(AvailableApplicationFeaturesCompleted3, value)));
                    AvailableApplicationFeaturesCompleted2 = System.Threading.Interlocked.CompareExchange(ref this.AvailableApplicationFeaturesCompletedEvent, AvailableApplicationFeaturesCompleted4, AvailableApplicationFeaturesCompleted3);
                }
                while (((object)AvailableApplicationFeaturesCompleted2 != (object)AvailableApplicationFeaturesCompleted3));
            }
            remove {
                AvailableApplicationFeaturesCompletedEventHandler AvailableApplicationFeaturesCompleted2 = this.AvailableApplicationFeaturesCompletedEvent;
                AvailableApplicationFeaturesCompletedEventHandler AvailableApplicationFeaturesCompleted3;
                do {
                    AvailableApplicationFeaturesCompleted3 = AvailableApplicationFeaturesCompleted2;
                    AvailableApplicationFeaturesCompletedEventHandler AvailableApplicationFeaturesCompleted4 = ((AvailableApplicationFeaturesCompletedEventHandler)(System.Delegate.Remove(AvailableApplicationFeaturesCompleted3, value)));
                    AvailableApplicationFeaturesCompleted2 = System.Threading.Interlocked.CompareExchange(ref this.AvailableApplicationFeaturesCompletedEvent, AvailableApplicationFeaturesCompleted4, AvailableApplicationFeaturesCompleted3);
                }
                while (((object)AvailableApplicationFeaturesCompleted2 != (object)AvailableApplicationFeaturesCompleted3));
            }
        }

        /// <remarks/>
        public event AccountSubscriptionPlanCompletedEventHandler AccountSubscriptionPlanCompleted {
            add {
                AccountSubscriptionPlanCompletedEventHandler AccountSubscriptionPlanCompleted2 = this.AccountSubscriptionPlanCompletedEvent;
                AccountSubscriptionPlanCompletedEventHandler AccountSubscriptionPlanCompleted3;
                do {
                    AccountSubscriptionPlanCompleted3 = AccountSubscriptionPlanCompleted2;
                    AccountSubscriptionPlanCompletedEventHandler AccountSubscriptionPlanCompleted4 = ((AccountSubscriptionPlanCompletedEventHandler)(System.Delegate.Combine(AccountSubscriptionPlanCompleted3, value)));
                    AccountSubscriptionPlanCompleted2 = System.Threading.Interlocked.CompareExchange(ref this.AccountSubscriptionPlanCompletedEvent, AccountSubscriptionPlanCompleted4, AccountSubscriptionPlanCompleted3);
                }
                while (((object)AccountSubscriptionPlanCompleted2 != (object)AccountSubscriptionPlanCompleted3));
            }
            remove {
                AccountSubscriptionPlanCompletedEventHandler AccountSubscriptionPlanCompleted2 = this.AccountSubscriptionPlanCompletedEvent;
                AccountSubscriptionPlanCompletedEventHandler AccountSubscriptionPlanCompleted3;
                do {
                    AccountSubscriptionPlanCompleted3 = AccountSubscriptionPlanCompleted2;
                    AccountSubscriptionPlanCompletedEventHandler AccountSubscriptionPlanCompleted4 = ((AccountSubscriptionPlanCompletedEventHandler)(System.Delegate.Remove(AccountSubscriptionPlanCompleted3, value)));
                    AccountSubscriptionPlanCompleted2 = System.Threading.Interlocked.CompareExchange(ref this.AccountSubscriptionPlanCompletedEvent, AccountSubscriptionPlanCompleted4, AccountSubscriptionPlanCompleted3);
                }
                while (((object)AccountSubscriptionPlanCompleted2 != (object)AccountSubscriptionPlanCompleted3));
            }
        }

        /// <remarks/>
        public event AccountSummaryCompletedEventHandler AccountSummaryCompleted {
            add {
                AccountSummaryCompletedEventHandler AccountSummaryCompleted2 = this.AccountSummaryCompletedEvent;
                AccountSummaryCompletedEventHandler AccountSummaryCompleted3;
                do {
                    AccountSummaryCompleted3 = AccountSummaryCompleted2;
                    AccountSummaryCompletedEventHandler AccountSummaryCompleted4 = ((AccountSummaryCompletedEventHandler)(System.Delegate.Combine(AccountSummaryCompleted3, value)));
                    AccountSummaryCompleted2 = System.Threading.Interlocked.CompareExchange(ref this.AccountSummaryCompletedEvent, AccountSummaryCompleted4, AccountSummaryCompleted3);
                }
                while (((object)AccountSummaryCompleted2 != (object)AccountSummaryCompleted3));
            }
            remove {
                AccountSummaryCompletedEventHandler AccountSummaryCompleted2 = this.AccountSummaryCompletedEvent;
                AccountSummaryCompletedEventHandler AccountSummaryCompleted3;
                do {
                    AccountSummaryCompleted3 = AccountSummaryCompleted2;
                    AccountSummaryCompletedEventHandler AccountSummaryCompleted4 = ((AccountSummaryCompletedEventHandler)(System.Delegate.Remove(AccountSummaryCompleted3, value)));
                    AccountSummaryCompleted2 = System.Threading.Interlocked.CompareExchange(ref this.AccountSummaryCompletedEvent, AccountSummaryCompleted4, AccountSummaryCompleted3);
                }
                while (((object)AccountSummaryCompleted2 != (object)AccountSummaryCompleted3));
            }
        }

        /// <remarks/>
        public event AccountBalanceCompletedEventHandler AccountBalanceCompleted {
            add {
                AccountBalanceCompletedEventHandler AccountBalanceCompleted2 = this.AccountBalanceCompletedEvent;
                AccountBalanceCompletedEventHandler AccountBalanceCompleted3;
                do {
                    AccountBalanceCompleted3 = AccountBalanceCompleted2;
                    AccountBalanceCompletedEventHandler AccountBalanceCompleted4 = ((AccountBalanceCompletedEventHandler)(System.Delegate.Combine(AccountBalanceCompleted3, value)));
                    AccountBalanceCompleted2 = System.Threading.Interlocked.CompareExchange(ref this.AccountBalanceCompletedEvent, AccountBalanceCompleted4, AccountBalanceCompleted3);
                }
                while (((object)AccountBalanceCompleted2 != (object)AccountBalanceCompleted3));
            }
            remove {
                AccountBalanceCompletedEventHandler AccountBalanceCompleted2 = this.AccountBalanceCompletedEvent;
                AccountBalanceCompletedEventHandler AccountBalanceCompleted3;
                do {
                    AccountBalanceCompleted3 = AccountBalanceCompleted2;
                    AccountBalanceCompletedEventHandler AccountBalanceCompleted4 = ((AccountBalanceCompletedEventHandler)(System.Delegate.Remove(AccountBalanceCompleted3, value)));
                    AccountBalanceCompleted2 = System.Threading.Interlocked.CompareExchange(ref this.AccountBalanceCompletedEvent, AccountBalanceCompleted4, AccountBalanceCompleted3);
                }
                while (((object)AccountBalanceCompleted2 != (object)AccountBalanceCompleted3));
            }
        }

        /// <remarks/>
        public event CreateChangeOrder2CompletedEventHandler CreateChangeOrder2Completed {
            add {
                CreateChangeOrder2CompletedEventHandler CreateChangeOrder2Completed2 = this.CreateChangeOrder2CompletedEvent;
                CreateChangeOrder2CompletedEventHandler CreateChangeOrder2Completed3;
                do {
                    CreateChangeOrder2Completed3 = CreateChangeOrder2Completed2;
                    CreateChangeOrder2CompletedEventHandler CreateChangeOrder2Completed4 = ((CreateChangeOrder2CompletedEventHandler)(System.Delegate.Combine(CreateChangeOrder2Completed3, value)));
                    CreateChangeOrder2Completed2 = System.Threading.Interlocked.CompareExchange(ref this.CreateChangeOrder2CompletedEvent, CreateChangeOrder2Completed4, CreateChangeOrder2Completed3);
                }
                while (((object)CreateChangeOrder2Completed2 != (object)CreateChangeOrder2Completed3));
            }
            remove {
                CreateChangeOrder2CompletedEventHandler CreateChangeOrder2Completed2 = this.CreateChangeOrder2CompletedEvent;
                CreateChangeOrder2CompletedEventHandler CreateChangeOrder2Completed3;
                do {
                    CreateChangeOrder2Completed3 = CreateChangeOrder2Completed2;
                    CreateChangeOrder2CompletedEventHandler CreateChangeOrder2Completed4 = ((CreateChangeOrder2CompletedEventHandler)(System.Delegate.Remove(CreateChangeOrder2Completed3, value)));
                    CreateChangeOrder2Completed2 = System.Threading.Interlocked.CompareExchange(ref this.CreateChangeOrder2CompletedEvent, CreateChangeOrder2Completed4, CreateChangeOrder2Completed3);
                }
                while (((object)CreateChangeOrder2Completed2 != (object)CreateChangeOrder2Completed3));
            }
        }

        /// <remarks/>
        public event CreateChangeOrderCompletedEventHandler CreateChangeOrderCompleted {
            add {
                CreateChangeOrderCompletedEventHandler CreateChangeOrderCompleted2 = this.CreateChangeOrderCompletedEvent;
                CreateChangeOrderCompletedEventHandler CreateChangeOrderCompleted3;
                do {
                    CreateChangeOrderCompleted3 = CreateChangeOrderCompleted2;
                    CreateChangeOrderCompletedEventHandler CreateChangeOrderCompleted4 = ((CreateChangeOrderCompletedEventHandler)(System.Delegate.Combine(CreateChangeOrderCompleted3, value)));
                    CreateChangeOrderCompleted2 = System.Threading.Interlocked.CompareExchange(ref this.CreateChangeOrderCompletedEvent, CreateChangeOrderCompleted4, CreateChangeOrderCompleted3);
                }
                while (((object)CreateChangeOrderCompleted2 != (object)CreateChangeOrderCompleted3));
            }
            remove {
                CreateChangeOrderCompletedEventHandler CreateChangeOrderCompleted2 = this.CreateChangeOrderCompletedEvent;
                CreateChangeOrderCompletedEventHandler CreateChangeOrderCompleted3;
                do {
                    CreateChangeOrderCompleted3 = CreateChangeOrderCompleted2;
                    CreateChangeOrderCompletedEventHandler CreateChangeOrderCompleted4 = ((CreateChangeOrderCompletedEventHandler)(System.Delegate.Remove(CreateChangeOrderCompleted3, value)));
                    CreateChangeOrderCompleted2 = System.Threading.Interlocked.CompareExchange(ref this.CreateChangeOrderCompletedEvent, CreateChangeOrderCompleted4, CreateChangeOrderCompleted3);
                }
                while (((object)CreateChangeOrderCompleted2 != (object)CreateChangeOrderCompleted3));
            }
        }

        /// <remarks/>
        public event InsertInvoiceCompletedEventHandler InsertInvoiceCompleted {
            add {
                InsertInvoiceCompletedEventHandler InsertInvoiceCompleted2 = this.InsertInvoiceCompletedEvent;
                InsertInvoiceCompletedEventHandler InsertInvoiceCompleted3;
                do {
                    InsertInvoiceCompleted3 = InsertInvoiceCompleted2;
                    InsertInvoiceCompletedEventHandler InsertInvoiceCompleted4 = ((InsertInvoiceCompletedEventHandler)(System.Delegate.Combine(InsertInvoiceCompleted3, value)));
                    InsertInvoiceCompleted2 = System.Threading.Interlocked.CompareExchange(ref this.InsertInvoiceCompletedEvent, InsertInvoiceCompleted4, InsertInvoiceCompleted3);
                }
                while (((object)InsertInvoiceCompleted2 != (object)InsertInvoiceCompleted3));
            }
            remove {
                InsertInvoiceCompletedEventHandler InsertInvoiceCompleted2 = this.InsertInvoiceCompletedEvent;
                InsertInvoiceCompletedEventHandler InsertInvoiceCompleted3;
                do {
                    InsertInvoiceCompleted3 = InsertInvoiceCompleted2;
                    InsertInvoiceCompletedEventHandler InsertInvoiceCompleted4 = ((InsertInvoiceCompletedEventHandler)(System.Delegate.Remove(InsertInvoiceCompleted3, value)));
                    InsertInvoiceCompleted2 = System.Threading.Interlocked.CompareExchange(ref this.InsertInvoiceCompletedEvent, InsertInvoiceCompleted4, InsertInvoiceCompleted3);
                }
                while (((object)InsertInvoiceCompleted2 != (object)InsertInvoiceCompleted3));
            }
        }

        /// <remarks/>
        public event CaptureExpressCheckoutPaymentCompletedEventHandler CaptureExpressCheckoutPaymentCompleted {
            add {
                CaptureExpressCheckoutPaymentCompletedEventHandler CaptureExpressCheckoutPaymentCompleted2 = this.CaptureExpressCheckoutPaymentCompletedEvent;
                CaptureExpressCheckoutPaymentCompletedEventHandler CaptureExpressCheckoutPaymentCompleted3;
                do {
                    CaptureExpressCheckoutPaymentCompleted3 = CaptureExpressCheckoutPaymentCompleted2;
                    CaptureExpressCheckoutPaymentCompletedEventHandler CaptureExpressCheckoutPaymentCompleted4 = ((CaptureExpressCheckoutPaymentCompletedEventHandler)(System.Delegate.Combine(CaptureExpressCheckoutPaymentCompleted3, value)));
                    CaptureExpressCheckoutPaymentCompleted2 = System.Threading.Interlocked.CompareExchange(ref this.CaptureExpressCheckoutPaymentCompletedEvent, CaptureExpressCheckoutPaymentCompleted4, CaptureExpressCheckoutPaymentCompleted3);
                }
                while (((object)CaptureExpressCheckoutPaymentCompleted2 != (object)CaptureExpressCheckoutPaymentCompleted3));
            }
            remove {
                CaptureExpressCheckoutPaymentCompletedEventHandler CaptureExpressCheckoutPaymentCompleted2 = this.CaptureExpressCheckoutPaymentCompletedEvent;
                CaptureExpressCheckoutPaymentCompletedEventHandler CaptureExpressCheckoutPaymentCompleted3;
                do {
                    CaptureExpressCheckoutPaymentCompleted3 = CaptureExpressCheckoutPaymentCompleted2;
                    CaptureExpressCheckoutPaymentCompletedEventHandler CaptureExpressCheckoutPaymentCompleted4 = ((CaptureExpressCheckoutPaymentCompletedEventHandler)(System.Delegate.Remove(CaptureExpressCheckoutPaymentCompleted3, value)));
                    CaptureExpressCheckoutPaymentCompleted2 = System.Threading.Interlocked.CompareExchange(ref this.CaptureExpressCheckoutPaymentCompletedEvent, CaptureExpressCheckoutPaymentCompleted4, CaptureExpressCheckoutPaymentCompleted3);
                }
                while (((object)CaptureExpressCheckoutPaymentCompleted2 != (object)CaptureExpressCheckoutPaymentCompleted3));
            }
        }

        /// <remarks/>
        public event GetExpressCheckoutDetailsCompletedEventHandler GetExpressCheckoutDetailsCompleted {
            add {
                GetExpressCheckoutDetailsCompletedEventHandler GetExpressCheckoutDetailsCompleted2 = this.GetExpressCheckoutDetailsCompletedEvent;
                GetExpressCheckoutDetailsCompletedEventHandler GetExpressCheckoutDetailsCompleted3;
                do {
                    GetExpressCheckoutDetailsCompleted3 = GetExpressCheckoutDetailsCompleted2;
                    GetExpressCheckoutDetailsCompletedEventHandler GetExpressCheckoutDetailsCompleted4 = ((GetExpressCheckoutDetailsCompletedEventHandler)(System.Delegate.Combine(GetExpressCheckoutDetailsCompleted3, value)));
                    GetExpressCheckoutDetailsCompleted2 = System.Threading.Interlocked.CompareExchange(ref this.GetExpressCheckoutDetailsCompletedEvent, GetExpressCheckoutDetailsCompleted4, GetExpressCheckoutDetailsCompleted3);
                }
                while (((object)GetExpressCheckoutDetailsCompleted2 != (object)GetExpressCheckoutDetailsCompleted3));
            }
            remove {
                GetExpressCheckoutDetailsCompletedEventHandler GetExpressCheckoutDetailsCompleted2 = this.GetExpressCheckoutDetailsCompletedEvent;
                GetExpressCheckoutDetailsCompletedEventHandler GetExpressCheckoutDetailsCompleted3;
                do {
                    GetExpressCheckoutDetailsCompleted3 = GetExpressCheckoutDetailsCompleted2;
                    GetExpressCheckoutDetailsCompletedEventHandler GetExpressCheckoutDetailsCompleted4 = ((GetExpressCheckoutDetailsCompletedEventHandler)(System.Delegate.Remove(GetExpressCheckoutDetailsCompleted3, value)));
                    GetExpressCheckoutDetailsCompleted2 = System.Threading.Interlocked.CompareExchange(ref this.GetExpressCheckoutDetailsCompletedEvent, GetExpressCheckoutDetailsCompleted4, GetExpressCheckoutDetailsCompleted3);
                }
                while (((object)GetExpressCheckoutDetailsCompleted2 != (object)GetExpressCheckoutDetailsCompleted3));
            }
        }

        /// <remarks/>
        public event DoExpressCheckoutPaymentCompletedEventHandler DoExpressCheckoutPaymentCompleted {
            add {
                DoExpressCheckoutPaymentCompletedEventHandler DoExpressCheckoutPaymentCompleted2 = this.DoExpressCheckoutPaymentCompletedEvent;
                DoExpressCheckoutPaymentCompletedEventHandler DoExpressCheckoutPaymentCompleted3;
                do {
                    DoExpressCheckoutPaymentCompleted3 = DoExpressCheckoutPaymentCompleted2;
                    DoExpressCheckoutPaymentCompletedEventHandler DoExpressCheckoutPaymentCompleted4 = ((DoExpressCheckoutPaymentCompletedEventHandler)(System.Delegate.Combine(DoExpressCheckoutPaymentCompleted3, value)));
                    DoExpressCheckoutPaymentCompleted2 = System.Threading.Interlocked.CompareExchange(ref this.DoExpressCheckoutPaymentCompletedEvent, DoExpressCheckoutPaymentCompleted4, DoExpressCheckoutPaymentCompleted3);
                }
                while (((object)DoExpressCheckoutPaymentCompleted2 != (object)DoExpressCheckoutPaymentCompleted3));
            }
            remove {
                DoExpressCheckoutPaymentCompletedEventHandler DoExpressCheckoutPaymentCompleted2 = this.DoExpressCheckoutPaymentCompletedEvent;
                DoExpressCheckoutPaymentCompletedEventHandler DoExpressCheckoutPaymentCompleted3;
                do {
                    DoExpressCheckoutPaymentCompleted3 = DoExpressCheckoutPaymentCompleted2;
                    DoExpressCheckoutPaymentCompletedEventHandler DoExpressCheckoutPaymentCompleted4 = ((DoExpressCheckoutPaymentCompletedEventHandler)(System.Delegate.Remove(DoExpressCheckoutPaymentCompleted3, value)));
                    DoExpressCheckoutPaymentCompleted2 = System.Threading.Interlocked.CompareExchange(ref this.DoExpressCheckoutPaymentCompletedEvent, DoExpressCheckoutPaymentCompleted4, DoExpressCheckoutPaymentCompleted3);
                }
                while (((object)DoExpressCheckoutPaymentCompleted2 != (object)DoExpressCheckoutPaymentCompleted3));
            }
        }

        /// <remarks/>
        public event CapturePaymentCompletedEventHandler CapturePaymentCompleted {
            add {
                CapturePaymentCompletedEventHandler CapturePaymentCompleted2 = this.CapturePaymentCompletedEvent;
                CapturePaymentCompletedEventHandler CapturePaymentCompleted3;
                do {
                    CapturePaymentCompleted3 = CapturePaymentCompleted2;
                    CapturePaymentCompletedEventHandler CapturePaymentCompleted4 = ((CapturePaymentCompletedEventHandler)(System.Delegate.Combine(CapturePaymentCompleted3, value)));
                    CapturePaymentCompleted2 = System.Threading.Interlocked.CompareExchange(ref this.CapturePaymentCompletedEvent, CapturePaymentCompleted4, CapturePaymentCompleted3);
                }
                while (((object)CapturePaymentCompleted2 != (object)CapturePaymentCompleted3));
            }
            remove {
                CapturePaymentCompletedEventHandler CapturePaymentCompleted2 = this.CapturePaymentCompletedEvent;
                CapturePaymentCompletedEventHandler CapturePaymentCompleted3;
                do {
                    CapturePaymentCompleted3 = CapturePaymentCompleted2;
                    CapturePaymentCompletedEventHandler CapturePaymentCompleted4 = ((CapturePaymentCompletedEventHandler)(System.Delegate.Remove(CapturePaymentCompleted3, value)));
                    CapturePaymentCompleted2 = System.Threading.Interlocked.CompareExchange(ref this.CapturePaymentCompletedEvent, CapturePaymentCompleted4, CapturePaymentCompleted3);
                }
                while (((object)CapturePaymentCompleted2 != (object)CapturePaymentCompleted3));
            }
        }

        /// <remarks/>
        public event SubmitPaymentCompletedEventHandler SubmitPaymentCompleted {
            add {
                SubmitPaymentCompletedEventHandler SubmitPaymentCompleted2 = this.SubmitPaymentCompletedEvent;
                SubmitPaymentCompletedEventHandler SubmitPaymentCompleted3;
                do {
                    SubmitPaymentCompleted3 = SubmitPaymentCompleted2;
                    SubmitPaymentCompletedEventHandler SubmitPaymentCompleted4 = ((SubmitPaymentCompletedEventHandler)(System.Delegate.Combine(SubmitPaymentCompleted3, value)));
                    SubmitPaymentCompleted2 = System.Threading.Interlocked.CompareExchange(ref this.SubmitPaymentCompletedEvent, SubmitPaymentCompleted4, SubmitPaymentCompleted3);
                }
                while (((object)SubmitPaymentCompleted2 != (object)SubmitPaymentCompleted3));
            }
            remove {
                SubmitPaymentCompletedEventHandler SubmitPaymentCompleted2 = this.SubmitPaymentCompletedEvent;
                SubmitPaymentCompletedEventHandler SubmitPaymentCompleted3;
                do {
                    SubmitPaymentCompleted3 = SubmitPaymentCompleted2;
                    SubmitPaymentCompletedEventHandler SubmitPaymentCompleted4 = ((SubmitPaymentCompletedEventHandler)(System.Delegate.Remove(SubmitPaymentCompleted3, value)));
                    SubmitPaymentCompleted2 = System.Threading.Interlocked.CompareExchange(ref this.SubmitPaymentCompletedEvent, SubmitPaymentCompleted4, SubmitPaymentCompleted3);
                }
                while (((object)SubmitPaymentCompleted2 != (object)SubmitPaymentCompleted3));
            }
        }

        /// <remarks/>
        public event SubmitPayment_PayPalCompletedEventHandler SubmitPayment_PayPalCompleted {
            add {
                SubmitPayment_PayPalCompletedEventHandler SubmitPayment_PayPalCompleted2 = this.SubmitPayment_PayPalCompletedEvent;
                SubmitPayment_PayPalCompletedEventHandler SubmitPayment_PayPalCompleted3;
                do {
                    SubmitPayment_PayPalCompleted3 = SubmitPayment_PayPalCompleted2;
                    SubmitPayment_PayPalCompletedEventHandler SubmitPayment_PayPalCompleted4 = ((SubmitPayment_PayPalCompletedEventHandler)(System.Delegate.Combine(SubmitPayment_PayPalCompleted3, value)));
                    SubmitPayment_PayPalCompleted2 = System.Threading.Interlocked.CompareExchange(ref this.SubmitPayment_PayPalCompletedEvent, SubmitPayment_PayPalCompleted4, SubmitPayment_PayPalCompleted3);
                }
                while (((object)SubmitPayment_PayPalCompleted2 != (object)SubmitPayment_PayPalCompleted3));
            }
            remove {
                SubmitPayment_PayPalCompletedEventHandler SubmitPayment_PayPalCompleted2 = this.SubmitPayment_PayPalCompletedEvent;
                SubmitPayment_PayPalCompletedEventHandler SubmitPayment_PayPalCompleted3;
                do {
                    SubmitPayment_PayPalCompleted3 = SubmitPayment_PayPalCompleted2;
                    SubmitPayment_PayPalCompletedEventHandler SubmitPayment_PayPalCompleted4 = ((SubmitPayment_PayPalCompletedEventHandler)(System.Delegate.Remove(SubmitPayment_PayPalCompleted3, value)));
                    SubmitPayment_PayPalCompleted2 = System.Threading.Interlocked.CompareExchange(ref this.SubmitPayment_PayPalCompletedEvent, SubmitPayment_PayPalCompleted4, SubmitPayment_PayPalCompleted3);
                }
                while (((object)SubmitPayment_PayPalCompleted2 != (object)SubmitPayment_PayPalCompleted3));
            }
        }

        /// <remarks/>
        public event SaveCCInformationCompletedEventHandler SaveCCInformationCompleted {
            add {
                SaveCCInformationCompletedEventHandler SaveCCInformationCompleted2 = this.SaveCCInformationCompletedEvent;
                SaveCCInformationCompletedEventHandler SaveCCInformationCompleted3;
                do {
                    SaveCCInformationCompleted3 = SaveCCInformationCompleted2;
                    SaveCCInformationCompletedEventHandler SaveCCInformationCompleted4 = ((SaveCCInformationCompletedEventHandler)(System.Delegate.Combine(SaveCCInformationCompleted3, value)));
                    SaveCCInformationCompleted2 = System.Threading.Interlocked.CompareExchange(ref this.SaveCCInformationCompletedEvent, SaveCCInformationCompleted4, SaveCCInformationCompleted3);
                }
                while (((object)SaveCCInformationCompleted2 != (object)SaveCCInformationCompleted3));
            }
            remove {
                SaveCCInformationCompletedEventHandler SaveCCInformationCompleted2 = this.SaveCCInformationCompletedEvent;
                SaveCCInformationCompletedEventHandler SaveCCInformationCompleted3;
                do {
                    SaveCCInformationCompleted3 = SaveCCInformationCompleted2;
                    SaveCCInformationCompletedEventHandler SaveCCInformationCompleted4 = ((SaveCCInformationCompletedEventHandler)(System.Delegate.Remove(SaveCCInformationCompleted3, value)));
                    SaveCCInformationCompleted2 = System.Threading.Interlocked.CompareExchange(ref this.SaveCCInformationCompletedEvent, SaveCCInformationCompleted4, SaveCCInformationCompleted3);
                }
                while (((object)SaveCCInformationCompleted2 != (object)SaveCCInformationCompleted3));
            }
        }

        /// <remarks/>
        public event DemoRegistrationKeyValidCompletedEventHandler DemoRegistrationKeyValidCompleted {
            add {
                DemoRegistrationKeyValidCompletedEventHandler DemoRegistrationKeyValidCompleted2 = this.DemoRegistrationKeyValidCompletedEvent;
                DemoRegistrationKeyValidCompletedEventHandler DemoRegistrationKeyValidCompleted3;
                do {
                    DemoRegistrationKeyValidCompleted3 = DemoRegistrationKeyValidCompleted2;
                    DemoRegistrationKeyValidCompletedEventHandler DemoRegistrationKeyValidCompleted4 = ((DemoRegistrationKeyValidCompletedEventHandler)(System.Delegate.Combine(DemoRegistrationKeyValidCompleted3, value)));
                    DemoRegistrationKeyValidCompleted2 = System.Threading.Interlocked.CompareExchange(ref this.DemoRegistrationKeyValidCompletedEvent, DemoRegistrationKeyValidCompleted4, DemoRegistrationKeyValidCompleted3);
                }
                while (((object)DemoRegistrationKeyValidCompleted2 != (object)DemoRegistrationKeyValidCompleted3));
            }
            remove {
                DemoRegistrationKeyValidCompletedEventHandler DemoRegistrationKeyValidCompleted2 = this.DemoRegistrationKeyValidCompletedEvent;
                DemoRegistrationKeyValidCompletedEventHandler DemoRegistrationKeyValidCompleted3;
                do {
                    DemoRegistrationKeyValidCompleted3 = DemoRegistrationKeyValidCompleted2;
                    DemoRegistrationKeyValidCompletedEventHandler DemoRegistrationKeyValidCompleted4 = ((DemoRegistrationKeyValidCompletedEventHandler)(System.Delegate.Remove(DemoRegistrationKeyValidCompleted3, value)));
                    DemoRegistrationKeyValidCompleted2 = System.Threading.Interlocked.CompareExchange(ref this.DemoRegistrationKeyValidCompletedEvent, DemoRegistrationKeyValidCompleted4, DemoRegistrationKeyValidCompleted3);
                }
                while (((object)DemoRegistrationKeyValidCompleted2 != (object)DemoRegistrationKeyValidCompleted3));
            }
        }

        /// <remarks/>
        public event GeocodeAddressWithBingCompletedEventHandler GeocodeAddressWithBingCompleted {
            add {
                GeocodeAddressWithBingCompletedEventHandler GeocodeAddressWithBingCompleted2 = this.GeocodeAddressWithBingCompletedEvent;
                GeocodeAddressWithBingCompletedEventHandler GeocodeAddressWithBingCompleted3;
                do {
                    GeocodeAddressWithBingCompleted3 = GeocodeAddressWithBingCompleted2;
                    GeocodeAddressWithBingCompletedEventHandler GeocodeAddressWithBingCompleted4 = ((GeocodeAddressWithBingCompletedEventHandler)(System.Delegate.Combine(GeocodeAddressWithBingCompleted3, value)));
                    GeocodeAddressWithBingCompleted2 = System.Threading.Interlocked.CompareExchange(ref this.GeocodeAddressWithBingCompletedEvent, GeocodeAddressWithBingCompleted4, GeocodeAddressWithBingCompleted3);
                }
                while (((object)GeocodeAddressWithBingCompleted2 != (object)GeocodeAddressWithBingCompleted3));
            }
            remove {
                GeocodeAddressWithBingCompletedEventHandler GeocodeAddressWithBingCompleted2 = this.GeocodeAddressWithBingCompletedEvent;
                GeocodeAddressWithBingCompletedEventHandler GeocodeAddressWithBingCompleted3;
                do {
                    GeocodeAddressWithBingCompleted3 = GeocodeAddressWithBingCompleted2;
                    GeocodeAddressWithBingCompletedEventHandler GeocodeAddressWithBingCompleted4 = ((GeocodeAddressWithBingCompletedEventHandler)(System.Delegate.Remove(GeocodeAddressWithBingCompleted3, value)));
                    GeocodeAddressWithBingCompleted2 = System.Threading.Interlocked.CompareExchange(ref this.GeocodeAddressWithBingCompletedEvent, GeocodeAddressWithBingCompleted4, GeocodeAddressWithBingCompleted3);
                }
                while (((object)GeocodeAddressWithBingCompleted2 != (object)GeocodeAddressWithBingCompleted3));
            }
        }

        /// <remarks/>
        public event GeocodeAddressCompletedEventHandler GeocodeAddressCompleted {
            add {
                GeocodeAddressCompletedEventHandler GeocodeAddressCompleted2 = this.GeocodeAddressCompletedEvent;
                GeocodeAddressCompletedEventHandler GeocodeAddressCompleted3;
                do {
                    GeocodeAddressCompleted3 = GeocodeAddressCompleted2;
                    GeocodeAddressCompletedEventHandler GeocodeAddressCompleted4 = ((GeocodeAddressCompletedEventHandler)(System.Delegate.Combine(GeocodeAddressCompleted3, value)));
                    GeocodeAddressCompleted2 = System.Threading.Interlocked.CompareExchange(ref this.GeocodeAddressCompletedEvent, GeocodeAddressCompleted4, GeocodeAddressCompleted3);
                }
                while (((object)GeocodeAddressCompleted2 != (object)GeocodeAddressCompleted3));
            }
            remove {
                GeocodeAddressCompletedEventHandler GeocodeAddressCompleted2 = this.GeocodeAddressCompletedEvent;
                GeocodeAddressCompletedEventHandler GeocodeAddressCompleted3;
                do {
                    GeocodeAddressCompleted3 = GeocodeAddressCompleted2;
                    GeocodeAddressCompletedEventHandler GeocodeAddressCompleted4 = ((GeocodeAddressCompletedEventHandler)(System.Delegate.Remove(GeocodeAddressCompleted3, value)));
                    GeocodeAddressCompleted2 = System.Threading.Interlocked.CompareExchange(ref this.GeocodeAddressCompletedEvent, GeocodeAddressCompleted4, GeocodeAddressCompleted3);
                }
                while (((object)GeocodeAddressCompleted2 != (object)GeocodeAddressCompleted3));
            }
        }

        /// <remarks/>
        public event FindMiscCompletedEventHandler FindMiscCompleted {
            add {
                FindMiscCompletedEventHandler FindMiscCompleted2 = this.FindMiscCompletedEvent;
                FindMiscCompletedEventHandler FindMiscCompleted3;
                do {
                    FindMiscCompleted3 = FindMiscCompleted2;
                    FindMiscCompletedEventHandler FindMiscCompleted4 = ((FindMiscCompletedEventHandler)(System.Delegate.Combine(FindMiscCompleted3, value)));
                    FindMiscCompleted2 = System.Threading.Interlocked.CompareExchange(ref this.FindMiscCompletedEvent, FindMiscCompleted4, FindMiscCompleted3);
                }
                while (((object)FindMiscCompleted2 != (object)FindMiscCompleted3));
            }
            remove {
                FindMiscCompletedEventHandler FindMiscCompleted2 = this.FindMiscCompletedEvent;
                FindMiscCompletedEventHandler FindMiscCompleted3;
                do {
                    FindMiscCompleted3 = FindMiscCompleted2;
                    FindMiscCompletedEventHandler FindMiscCompleted4 = ((FindMiscCompletedEventHandler)(System.Delegate.Remove(FindMiscCompleted3, value)));
                    FindMiscCompleted2 = System.Threading.Interlocked.CompareExchange(ref this.FindMiscCompletedEvent, FindMiscCompleted4, FindMiscCompleted3);
                }
                while (((object)FindMiscCompleted2 != (object)FindMiscCompleted3));
            }
        }

        /// <remarks/>
        public event GeocodePostalCodeCompletedEventHandler GeocodePostalCodeCompleted {
            add {
                GeocodePostalCodeCompletedEventHandler GeocodePostalCodeCompleted2 = this.GeocodePostalCodeCompletedEvent;
                GeocodePostalCodeCompletedEventHandler GeocodePostalCodeCompleted3;
                do {
                    GeocodePostalCodeCompleted3 = GeocodePostalCodeCompleted2;
                    GeocodePostalCodeCompletedEventHandler GeocodePostalCodeCompleted4 = ((GeocodePostalCodeCompletedEventHandler)(System.Delegate.Combine(GeocodePostalCodeCompleted3, value)));
                    GeocodePostalCodeCompleted2 = System.Threading.Interlocked.CompareExchange(ref this.GeocodePostalCodeCompletedEvent, GeocodePostalCodeCompleted4, GeocodePostalCodeCompleted3);
                }
                while (((object)GeocodePostalCodeCompleted2 != (object)GeocodePostalCodeCompleted3));
            }
            remove {
                GeocodePostalCodeCompletedEventHandler GeocodePostalCodeCompleted2 = this.GeocodePostalCodeCompletedEvent;
                GeocodePostalCodeCompletedEventHandler GeocodePostalCodeCompleted3;
                do {
                    GeocodePostalCodeCompleted3 = GeocodePostalCodeCompleted2;
                    GeocodePostalCodeCompletedEventHandler GeocodePostalCodeCompleted4 = ((GeocodePostalCodeCompletedEventHandler)(System.Delegate.Remove(GeocodePostalCodeCompleted3, value)));
                    GeocodePostalCodeCompleted2 = System.Threading.Interlocked.CompareExchange(ref this.GeocodePostalCodeCompletedEvent, GeocodePostalCodeCompleted4, GeocodePostalCodeCompleted3);
                }
                while (((object)GeocodePostalCodeCompleted2 != (object)GeocodePostalCodeCompleted3));
            }
        }

        /// <remarks/>
        public event CalculateRouteCompletedEventHandler CalculateRouteCompleted {
            add {
                CalculateRouteCompletedEventHandler CalculateRouteCompleted2 = this.CalculateRouteCompletedEvent;
                CalculateRouteCompletedEventHandler CalculateRouteCompleted3;
                do {
                    CalculateRouteCompleted3 = CalculateRouteCompleted2;
                    CalculateRouteCompletedEventHandler CalculateRouteCompleted4 = ((CalculateRouteCompletedEventHandler)(System.Delegate.Combine(CalculateRouteCompleted3, value)));
                    CalculateRouteCompleted2 = System.Threading.Interlocked.CompareExchange(ref this.CalculateRouteCompletedEvent, CalculateRouteCompleted4, CalculateRouteCompleted3);
                }
                while (((object)CalculateRouteCompleted2 != (object)CalculateRouteCompleted3));
            }
            remove {
                CalculateRouteCompletedEventHandler CalculateRouteCompleted2 = this.CalculateRouteCompletedEvent;
                CalculateRouteCompletedEventHandler CalculateRouteCompleted3;
                do {
                    CalculateRouteCompleted3 = CalculateRouteCompleted2;
                    CalculateRouteCompletedEventHandler CalculateRouteCompleted4 = ((CalculateRouteCompletedEventHandler)(System.Delegate.Remove(CalculateRouteCompleted3, value)));
                    CalculateRouteCompleted2 = System.Threading.Interlocked.CompareExchange(ref this.CalculateRouteCompletedEvent, CalculateRouteCompleted4, CalculateRouteCompleted3);
                }
                while (((object)CalculateRouteCompleted2 != (object)CalculateRouteCompleted3));
            }
        }
    }
}
