#pragma warning disable 1591

namespace DalraBex.DataUtilities.OTCDService {
    using System;
    using System.Web.Services;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;
    using System.ComponentModel;
    
    
    public partial class Service : System.Web.Services.Protocols.SoapHttpClientProtocol {
        /// <remarks/>
        public void DemoRegistrationKeyValidAsync(string registrationKey, int fromProgram, object userState) {
            if ((this.DemoRegistrationKeyValidOperationCompleted == null)) {
                this.DemoRegistrationKeyValidOperationCompleted = new System.Threading.SendOrPostCallback(this.OnDemoRegistrationKeyValidOperationCompleted);
            }
            this.InvokeAsync("DemoRegistrationKeyValid", new object[] {
                        registrationKey,
                        fromProgram}, this.DemoRegistrationKeyValidOperationCompleted, userState);
        }
        
        private void OnDemoRegistrationKeyValidOperationCompleted(object arg) {
            if ((this.DemoRegistrationKeyValidCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.DemoRegistrationKeyValidCompletedEvent(this, new DemoRegistrationKeyValidCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dispatch-vendor.example/dalrabex/webservices/GeocodeAddressWithBing", RequestNamespace="http://dispatch-vendor.example/dalrabex/webservices/", ResponseNamespace="http://dispatch-vendor.example/dalrabex/webservices/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string GeocodeAddressWithBing(System.Guid accountID, string address, string region) {
            object[] results = this.Invoke("GeocodeAddressWithBing", new object[] {
                        accountID,
                        address,
                        region});
            return ((string)(results[0]));
        }
        
        /// <remarks/>
        public void GeocodeAddressWithBingAsync(System.Guid accountID, string address, string region) {
            this.GeocodeAddressWithBingAsync(accountID, address, region, null);
        }
        
        /// <remarks/>
        public void GeocodeAddressWithBingAsync(System.Guid accountID, string address, string region, object userState) {
            if ((this.GeocodeAddressWithBingOperationCompleted == null)) {
                this.GeocodeAddressWithBingOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGeocodeAddressWithBingOperationCompleted);
            }
            this.InvokeAsync("GeocodeAddressWithBing", new object[] {
                        accountID,
                        address,
                        region}, this.GeocodeAddressWithBingOperationCompleted, userState);
        }
        
        private void OnGeocodeAddressWithBingOperationCompleted(object arg) {
            if ((this.GeocodeAddressWithBingCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GeocodeAddressWithBingCompletedEvent(this, new GeocodeAddressWithBingCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dispatch-vendor.example/dalrabex/webservices/GeocodeAddress", RequestNamespace="http://dispatch-vendor.example/dalrabex/webservices/", ResponseNamespace="http://dispatch-vendor.example/dalrabex/webservices/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public FindResults GeocodeAddress(System.Guid accountID, string address, string region) {
            object[] results = this.Invoke("GeocodeAddress", new object[] {
                        accountID,
                        address,
                        region});
            return ((FindResults)(results[0]));
        }
        
        /// <remarks/>
        public void GeocodeAddressAsync(System.Guid accountID, string address, string region) {
            this.GeocodeAddressAsync(accountID, address, region, null);
        }
        
        /// <remarks/>
        public void GeocodeAddressAsync(System.Guid accountID, string address, string region, object userState) {
            if ((this.GeocodeAddressOperationCompleted == null)) {
                this.GeocodeAddressOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGeocodeAddressOperationCompleted);
            }
            this.InvokeAsync("GeocodeAddress", new object[] {
                        accountID,
                        address,
                        region}, this.GeocodeAddressOperationCompleted, userState);
        }
        
        private void OnGeocodeAddressOperationCompleted(object arg) {
            if ((this.GeocodeAddressCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GeocodeAddressCompletedEvent(this, new GeocodeAddressCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dispatch-vendor.example/dalrabex/webservices/FindMisc", RequestNamespace="http://dispatch-vendor.example/dalrabex/webservices/", ResponseNamespace="http://dispatch-vendor.example/dalrabex/webservices/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string FindMisc(string postalCode, string placeOrCategory, string region) {
            object[] results = this.Invoke("FindMisc", new object[] {
                        postalCode,
                        placeOrCategory,
                        region});
            return ((string)(results[0]));
        }
        
        /// <remarks/>
        public void FindMiscAsync(string postalCode, string placeOrCategory, string region) {
            this.FindMiscAsync(postalCode, placeOrCategory, region, null);
        }
        
        /// <remarks/>
        public void FindMiscAsync(string postalCode, string placeOrCategory, string region, object userState) {
            if ((this.FindMiscOperationCompleted == null)) {
                this.FindMiscOperationCompleted = new System.Threading.SendOrPostCallback(this.OnFindMiscOperationCompleted);
            }
            this.InvokeAsync("FindMisc", new object[] {
                        postalCode,
                        placeOrCategory,
                        region}, this.FindMiscOperationCompleted, userState);
        }
        
        private void OnFindMiscOperationCompleted(object arg) {
            if ((this.FindMiscCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.FindMiscCompletedEvent(this, new FindMiscCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dispatch-vendor.example/dalrabex/webservices/GeocodePostalCode", RequestNamespace="http://dispatch-vendor.example/dalrabex/webservices/", ResponseNamespace="http://dispatch-vendor.example/dalrabex/webservices/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string GeocodePostalCode(string postalCode, string region) {
            object[] results = this.Invoke("GeocodePostalCode", new object[] {
                        postalCode,
                        region});
            return ((string)(results[0]));
        }
        
        /// <remarks/>
        public void GeocodePostalCodeAsync(string postalCode, string region) {
            this.GeocodePostalCodeAsync(postalCode, region, null);
        }
        
        /// <remarks/>
        public void GeocodePostalCodeAsync(string postalCode, string region, object userState) {
            if ((this.GeocodePostalCodeOperationCompleted == null)) {
                this.GeocodePostalCodeOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGeocodePostalCodeOperationCompleted);
            }
            this.InvokeAsync("GeocodePostalCode", new object[] {
                        postalCode,
                        region}, this.GeocodePostalCodeOperationCompleted, userState);
        }
        
        private void OnGeocodePostalCodeOperationCompleted(object arg) {
            if ((this.GeocodePostalCodeCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GeocodePostalCodeCompletedEvent(this, new GeocodePostalCodeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dispatch-vendor.example/dalrabex/webservices/CalculateRoute", RequestNamespace="http://dispatch-vendor.example/dalrabex/webservices/", ResponseNamespace="http://dispatch-vendor.example/dalrabex/webservices/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public Route CalculateRoute(string latLong1, string latLong2, SegmentPreference segmentPreference, string region) {
            object[] results = this.Invoke("CalculateRoute", new object[] {
                        latLong1,
                        latLong2,
                        segmentPreference,
                        region});
            return ((Route)(results[0]));
        }
        
        /// <remarks/>
        public void CalculateRouteAsync(string latLong1, string latLong2, SegmentPreference segmentPreference, string region) {
            this.CalculateRouteAsync(latLong1, latLong2, segmentPreference, region, null);
        }
        
        /// <remarks/>
        public void CalculateRouteAsync(string latLong1, string latLong2, SegmentPreference segmentPreference, string region, object userState) {
            if ((this.CalculateRouteOperationCompleted == null)) {
                this.CalculateRouteOperationCompleted = new System.Threading.SendOrPostCallback(this.OnCalculateRouteOperationCompleted);
            }
            this.InvokeAsync("CalculateRoute", new object[] {
                        latLong1,
                        latLong2,
                        segmentPreference,
                        region}, this.CalculateRouteOperationCompleted, userState);
        }
        
        private void OnCalculateRouteOperationCompleted(object arg) {
            if ((this.CalculateRouteCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.CalculateRouteCompletedEvent(this, new CalculateRouteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dispatch-vendor.example/dalrabex/webservices/CalculateRouteWithBing", RequestNamespace="http://dispatch-vendor.example/dalrabex/webservices/", ResponseNamespace="http://dispatch-vendor.example/dalrabex/webservices/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public double CalculateRouteWithBing(string latLong1, string latLong2, string region, string distanceUnit) {
            object[] results = this.Invoke("CalculateRouteWithBing", new object[] {
                        latLong1,
                        latLong2,
                        region,
                        distanceUnit});
            return ((double)(results[0]));
        }
        
        /// <remarks/>
        public void CalculateRouteWithBingAsync(string latLong1, string latLong2, string region, string distanceUnit) {
            this.CalculateRouteWithBingAsync(latLong1, latLong2, region, distanceUnit, null);
        }
        
        /// <remarks/>
        public void CalculateRouteWithBingAsync(string latLong1, string latLong2, string region, string distanceUnit, object userState) {
            if ((this.CalculateRouteWithBingOperationCompleted == null)) {
                this.CalculateRouteWithBingOperationCompleted = new System.Threading.SendOrPostCallback(this.OnCalculateRouteWithBingOperationCompleted);
            }
            this.InvokeAsync("CalculateRouteWithBing", new object[] {
                        latLong1,
                        latLong2,
                        region,
                        distanceUnit}, this.CalculateRouteWithBingOperationCompleted, userState);
        }
        
        private void OnCalculateRouteWithBingOperationCompleted(object arg) {
            if ((this.CalculateRouteWithBingCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.CalculateRouteWithBingCompletedEvent(this, new CalculateRouteWithBingCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dispatch-vendor.example/dalrabex/webservices/CalculateRouteWithGoogle", RequestNamespace="http://dispatch-vendor.example/dalrabex/webservices/", ResponseNamespace="http://dispatch-vendor.example/dalrabex/webservices/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public double CalculateRouteWithGoogle(string latLong1, string latLong2, string region) {
            object[] results = this.Invoke("CalculateRouteWithGoogle", new object[] {
                        latLong1,
                        latLong2,
                        region});
            return ((double)(results[0]));
        }
        
        /// <remarks/>
        public void CalculateRouteWithGoogleAsync(string latLong1, string latLong2, string region) {
            this.CalculateRouteWithGoogleAsync(latLong1, latLong2, region, null);
        }
        
        /// <remarks/>
        public void CalculateRouteWithGoogleAsync(string latLong1, string latLong2, string region, object userState) {
            if ((this.CalculateRouteWithGoogleOperationCompleted == null)) {
                this.CalculateRouteWithGoogleOperationCompleted = new System.Threading.SendOrPostCallback(this.OnCalculateRouteWithGoogleOperationCompleted);
            }
            this.InvokeAsync("CalculateRouteWithGoogle", new object[] {
                        latLong1,
                        latLong2,
                        region}, this.CalculateRouteWithGoogleOperationCompleted, userState);
        }
        
        private void OnCalculateRouteWithGoogleOperationCompleted(object arg) {
            if ((this.CalculateRouteWithGoogleCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.CalculateRouteWithGoogleCompletedEvent(this, new CalculateRouteWithGoogleCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dispatch-vendor.example/dalrabex/webservices/CalculatePostalCodeRouteDistance", RequestNamespace="http://dispatch-vendor.example/dalrabex/webservices/", ResponseNamespace="http://dispatch-vendor.example/dalrabex/webservices/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public double CalculatePostalCodeRouteDistance(string postalCode1, string postalCode2, SegmentPreference segmentPreference, string region) {
            object[] results = this.Invoke("CalculatePostalCodeRouteDistance", new object[] {
                        postalCode1,
                        postalCode2,
                        segmentPreference,
                        region});
            return ((double)(results[0]));
        }
        
        /// <remarks/>
        public void CalculatePostalCodeRouteDistanceAsync(string postalCode1, string postalCode2, SegmentPreference segmentPreference, string region) {
            this.CalculatePostalCodeRouteDistanceAsync(postalCode1, postalCode2, segmentPreference, region, null);
        }
        
        /// <remarks/>
        public void CalculatePostalCodeRouteDistanceAsync(string postalCode1, string postalCode2, SegmentPreference segmentPreference, string region, object userState) {
            if ((this.CalculatePostalCodeRouteDistanceOperationCompleted == null)) {
                this.CalculatePostalCodeRouteDistanceOperationCompleted = new System.Threading.SendOrPostCallback(this.OnCalculatePostalCodeRouteDistanceOperationCompleted);
            }
            this.InvokeAsync("CalculatePostalCodeRouteDistance", new object[] {
                        postalCode1,
                        postalCode2,
                        segmentPreference,
                        region}, this.CalculatePostalCodeRouteDistanceOperationCompleted, userState);
        }
        
        private void OnCalculatePostalCodeRouteDistanceOperationCompleted(object arg) {
            if ((this.CalculatePostalCodeRouteDistanceCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.CalculatePostalCodeRouteDistanceCompletedEvent(this, new CalculatePostalCodeRouteDistanceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dispatch-vendor.example/dalrabex/webservices/SendFax", RequestNamespace="http://dispatch-vendor.example/dalrabex/webservices/", ResponseNamespace="http://dispatch-vendor.example/dalrabex/webservices/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public long SendFax(System.Guid accountID, string faxNumber, [System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")] byte[] fileContents, string fileFormat) {
            object[] results = this.Invoke("SendFax", new object[] {
                        accountID,
                        faxNumber,
                        fileContents,
                        fileFormat});
            return ((long)(results[0]));
        }
        
        /// <remarks/>
        public void SendFaxAsync(System.Guid accountID, string faxNumber, byte[] fileContents, string fileFormat) {
            this.SendFaxAsync(accountID, faxNumber, fileContents, fileFormat, null);
        }
        
        /// <remarks/>
        public void SendFaxAsync(System.Guid accountID, string faxNumber, byte[] fileContents, string fileFormat, object userState) {
            if ((this.SendFaxOperationCompleted == null)) {
                this.SendFaxOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSendFaxOperationCompleted);
            }
            this.InvokeAsync("SendFax", new object[] {
                        accountID,
                        faxNumber,
                        fileContents,
                        fileFormat}, this.SendFaxOperationCompleted, userState);
        }
        
        private void OnSendFaxOperationCompleted(object arg) {
            if ((this.SendFaxCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SendFaxCompletedEvent(this, new SendFaxCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dispatch-vendor.example/dalrabex/webservices/FaxPageBalance", RequestNamespace="http://dispatch-vendor.example/dalrabex/webservices/", ResponseNamespace="http://dispatch-vendor.example/dalrabex/webservices/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public int FaxPageBalance(System.Guid accountID) {
            object[] results = this.Invoke("FaxPageBalance", new object[] {
                        accountID});
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public void FaxPageBalanceAsync(System.Guid accountID) {
            this.FaxPageBalanceAsync(accountID, null);
        }
        
        /// <remarks/>
        public void FaxPageBalanceAsync(System.Guid accountID, object userState) {
            if ((this.FaxPageBalanceOperationCompleted == null)) {
                this.FaxPageBalanceOperationCompleted = new System.Threading.SendOrPostCallback(this.OnFaxPageBalanceOperationCompleted);
            }
            this.InvokeAsync("FaxPageBalance", new object[] {
                        accountID}, this.FaxPageBalanceOperationCompleted, userState);
        }
        
        private void OnFaxPageBalanceOperationCompleted(object arg) {
            if ((this.FaxPageBalanceCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.FaxPageBalanceCompletedEvent(this, new FaxPageBalanceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dispatch-vendor.example/dalrabex/webservices/CreditFaxPageBalance", RequestNamespace="http://dispatch-vendor.example/dalrabex/webservices/", ResponseNamespace="http://dispatch-vendor.example/dalrabex/webservices/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void CreditFaxPageBalance(System.Guid accountID, int faxPages, decimal totalAmount) {
            this.Invoke("CreditFaxPageBalance", new object[] {
                        accountID,
                        faxPages,
                        totalAmount});
        }
        
        /// <remarks/>
        public void CreditFaxPageBalanceAsync(System.Guid accountID, int faxPages, decimal totalAmount) {
            this.CreditFaxPageBalanceAsync(accountID, faxPages, totalAmount, null);
        }
        
        /// <remarks/>
        public void CreditFaxPageBalanceAsync(System.Guid accountID, int faxPages, decimal totalAmount, object userState) {
            if ((this.CreditFaxPageBalanceOperationCompleted == null)) {
                this.CreditFaxPageBalanceOperationCompleted = new System.Threading.SendOrPostCallback(this.OnCreditFaxPageBalanceOperationCompleted);
            }
            this.InvokeAsync("CreditFaxPageBalance", new object[] {
                        accountID,
                        faxPages,
                        totalAmount}, this.CreditFaxPageBalanceOperationCompleted, userState);
        }
        
        private void OnCreditFaxPageBalanceOperationCompleted(object arg) {
            if ((this.CreditFaxPageBalanceCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.CreditFaxPageBalanceCompletedEvent(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dispatch-vendor.example/dalrabex/webservices/CurrentFaxPagePrice", RequestNamespace="http://dispatch-vendor.example/dalrabex/webservices/", ResponseNamespace="http://dispatch-vendor.example/dalrabex/webservices/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public decimal CurrentFaxPagePrice() {
            object[] results = this.Invoke("CurrentFaxPagePrice", new object[0]);
            return ((decimal)(results[0]));
        }
        
        /// <remarks/>
        public void CurrentFaxPagePriceAsync() {
            this.CurrentFaxPagePriceAsync(null);
        }
        
        /// <remarks/>
        public void CurrentFaxPagePriceAsync(object userState) {
            if ((this.CurrentFaxPagePriceOperationCompleted == null)) {
                this.CurrentFaxPagePriceOperationCompleted = new System.Threading.SendOrPostCallback(this.OnCurrentFaxPagePriceOperationCompleted);
            }
            this.InvokeAsync("CurrentFaxPagePrice", new object[0], this.CurrentFaxPagePriceOperationCompleted, userState);
        }
        
        private void OnCurrentFaxPagePriceOperationCompleted(object arg) {
            if ((this.CurrentFaxPagePriceCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.CurrentFaxPagePriceCompletedEvent(this, new CurrentFaxPagePriceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dispatch-vendor.example/dalrabex/webservices/RouteOptimizationCreditBalance", RequestNamespace="http://dispatch-vendor.example/dalrabex/webservices/", ResponseNamespace="http://dispatch-vendor.example/dalrabex/webservices/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public int RouteOptimizationCreditBalance(System.Guid accountID) {
            object[] results = this.Invoke("RouteOptimizationCreditBalance", new object[] {
                        accountID});
            return ((int)(results[0]));
        }
        
        /// <remarks/>
        public void RouteOptimizationCreditBalanceAsync(System.Guid accountID) {
            this.RouteOptimizationCreditBalanceAsync(accountID, null);
        }
        
        /// <remarks/>
        public void RouteOptimizationCreditBalanceAsync(System.Guid accountID, object userState) {
            if ((this.RouteOptimizationCreditBalanceOperationCompleted == null)) {
                this.RouteOptimizationCreditBalanceOperationCompleted = new System.Threading.SendOrPostCallback(this.OnRouteOptimizationCreditBalanceOperationCompleted);
            }
            this.InvokeAsync("RouteOptimizationCreditBalance", new object[] {
                        accountID}, this.RouteOptimizationCreditBalanceOperationCompleted, userState);
        }
        
        private void OnRouteOptimizationCreditBalanceOperationCompleted(object arg) {
            if ((this.RouteOptimizationCreditBalanceCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.RouteOptimizationCreditBalanceCompletedEvent(this, new RouteOptimizationCreditBalanceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dispatch-vendor.example/dalrabex/webservices/CreditRouteOptimizationCreditBalance", RequestNamespace="http://dispatch-vendor.example/dalrabex/webservices/", ResponseNamespace="http://dispatch-vendor.example/dalrabex/webservices/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void CreditRouteOptimizationCreditBalance(System.Guid accountID, int credits, decimal totalAmount) {
            this.Invoke("CreditRouteOptimizationCreditBalance", new object[] {
                        accountID,
                        credits,
                        totalAmount});
        }
        
        /// <remarks/>
        public void CreditRouteOptimizationCreditBalanceAsync(System.Guid accountID, int credits, decimal totalAmount) {
            this.CreditRouteOptimizationCreditBalanceAsync(accountID, credits, totalAmount, null);
        }
        
        /// <remarks/>
        public void CreditRouteOptimizationCreditBalanceAsync(System.Guid accountID, int credits, decimal totalAmount, object userState) {
            if ((this.CreditRouteOptimizationCreditBalanceOperationCompleted == null)) {
                this.CreditRouteOptimizationCreditBalanceOperationCompleted = new System.Threading.SendOrPostCallback(this.OnCreditRouteOptimizationCreditBalanceOperationCompleted);
            }
            this.InvokeAsync("CreditRouteOptimizationCreditBalance", new object[] {
                        accountID,
                        credits,
                        totalAmount}, this.CreditRouteOptimizationCreditBalanceOperationCompleted, userState);
        }
        
        private void OnCreditRouteOptimizationCreditBalanceOperationCompleted(object arg) {
            if ((this.CreditRouteOptimizationCreditBalanceCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.CreditRouteOptimizationCreditBalanceCompletedEvent(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dispatch-vendor.example/dalrabex/webservices/RouteOptimizationCreditPrices", RequestNamespace="http://dispatch-vendor.example/dalrabex/webservices/", ResponseNamespace="http://dispatch-vendor.example/dalrabex/webservices/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string[] RouteOptimizationCreditPrices() {
            object[] results = this.Invoke("RouteOptimizationCreditPrices", new object[0]);
            return ((string[])(results[0]));
        }
        
        /// <remarks/>
        public void RouteOptimizationCreditPricesAsync() {
            this.RouteOptimizationCreditPricesAsync(null);
        }
        
        /// <remarks/>
        public void RouteOptimizationCreditPricesAsync(object userState) {
            if ((this.RouteOptimizationCreditPricesOperationCompleted == null)) {
                this.RouteOptimizationCreditPricesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnRouteOptimizationCreditPricesOperationCompleted);
            }
            this.InvokeAsync("RouteOptimizationCreditPrices", new object[0], this.RouteOptimizationCreditPricesOperationCompleted, userState);
        }
    }
}

#pragma warning restore 1591
