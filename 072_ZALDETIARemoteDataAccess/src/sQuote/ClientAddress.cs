namespace ZALDETIA.RemoteDataAccess.sQuote {
    using WeltaRia.WebCommon;
    using ZALDETIA.CommonLibrary;
    using ZALDETIA.CommonLibrary.Quotation;
    using System.Xml.Serialization;
    using System;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public partial class ClientAddress : WELLERIABinarySerialization {
        
        private System.Guid idField;
        
        private System.Guid clientIDField;
        
        private string clientNameField;
        
        private string nameField;
        
        private string address1Field;
        
        private string address2Field;
        
        private string address3Field;
        
        private string cityField;
        
        private string countyField;
        
        private string stateField;
        
        private string zipField;
        
        private string faxField;
        
        private string phoneField;
        
        private string mobilePhoneField;
        
        private string tax1Field;
        
        private string tax2Field;
        
        private string integrationIDField;
        
        private string extraDataField;
        
        private string commentField;
        
        private string shipZoneField;
        
        private int shipLeadTimeField;
        
        private string countryField;
        
        private string contactNameField;
        
        private string contactCustomerInfoField;
        
        private int statusField;
        
        private string routeCodeField;
        
        private string dropNumberField;
        
        private int shipMondayField;
        
        private int shipTuesdayField;
        
        private int shipWenesdayField;
        
        private int shipThursdayField;
        
        private int shipFridayField;
        
        private int shipSaturdayField;
        
        private int shipSundayField;
        
        private System.Guid territoryIDField;
        
        private System.Guid shippingBranchIDField;
        
        private System.Guid shippingMethodIDField;
        
        private ClientShippingMethods[] alClientShippingMethodsListField;
        
        private string taxIDField;
        
        private int defaultShipAddressField;
        
        private string extraField1Field;
        
        private string extraField2Field;
        
        private string extraField3Field;
        
        private string extraField4Field;
        
        private string extraField5Field;
        
        private int clientTaxCodeIDField;
        
        private System.Guid payTermsIDField;
        
        private float priceAdjustmentPctField;
        
        private GuidInt[] pKVendorMappingsField;
        
        private ClientContact[] clientContactsField;
        
        private bool twoStepField;
        
        private string emailField;
        
        public System.Guid ID {
            get {
                return this.idField;
            }
            set {
                this.idField = value;
            }
        }
        
        public System.Guid ClientID {
            get {
                return this.clientIDField;
            }
            set {
                this.clientIDField = value;
            }
        }
        
        public string ClientName {
            get {
                return this.clientNameField;
            }
            set {
                this.clientNameField = value;
            }
        }
        
        public string Name {
            get {
                return this.nameField;
            }
            set {
                this.nameField = value;
            }
        }
        
        public string Address1 {
            get {
                return this.address1Field;
            }
            set {
                this.address1Field = value;
            }
        }
        
        public string Address2 {
            get {
                return this.address2Field;
            }
            set {
                this.address2Field = value;
            }
        }
        
        public string Address3 {
            get {
                return this.address3Field;
            }
            set {
                this.address3Field = value;
            }
        }
        
        public string City {
            get {
                return this.cityField;
            }
            set {
                this.cityField = value;
            }
        }
        
        public string County {
            get {
                return this.countyField;
            }
            set {
                this.countyField = value;
            }
        }
        
        public string State {
            get {
                return this.stateField;
            }
            set {
                this.stateField = value;
            }
        }
        
        public string Zip {
            get {
                return this.zipField;
            }
            set {
                this.zipField = value;
            }
        }
        
        public string Fax {
            get {
                return this.faxField;
            }
            set {
                this.faxField = value;
            }
        }
        
        public string Phone {
            get {
                return this.phoneField;
            }
            set {
                this.phoneField = value;
            }
        }
        
        public string MobilePhone {
            get {
                return this.mobilePhoneField;
            }
            set {
                this.mobilePhoneField = value;
            }
        }
        
        public string Tax1 {
            get {
                return this.tax1Field;
            }
            set {
                this.tax1Field = value;
            }
        }
        
        public string Tax2 {
            get {
                return this.tax2Field;
            }
            set {
                this.tax2Field = value;
            }
        }
        
        public string IntegrationID {
            get {
                return this.integrationIDField;
            }
            set {
                this.integrationIDField = value;
            }
        }
        
        public string ExtraData {
            get {
                return this.extraDataField;
            }
            set {
                this.extraDataField = value;
            }
        }
        
        public string Comment {
            get {
                return this.commentField;
            }
            set {
                this.commentField = value;
            }
        }
        
        public string ShipZone {
            get {
                return this.shipZoneField;
            }
            set {
                this.shipZoneField = value;
            }
        }
        
        public int ShipLeadTime {
            get {
                return this.shipLeadTimeField;
            }
            set {
                this.shipLeadTimeField = value;
            }
        }
        
        public string Country {
            get {
                return this.countryField;
            }
            set {
                this.countryField = value;
            }
        }
        
        public string ContactName {
            get {
                return this.contactNameField;
            }
            set {
                this.contactNameField = value;
            }
        }
        
        public string ContactCustomerInfo {
            get {
                return this.contactCustomerInfoField;
            }
            set {
                this.contactCustomerInfoField = value;
            }
        }
        
        public int Status {
            get {
                return this.statusField;
            }
            set {
                this.statusField = value;
            }
        }
        
        public string RouteCode {
            get {
                return this.routeCodeField;
            }
            set {
                this.routeCodeField = value;
            }
        }
        
        public string DropNumber {
            get {
                return this.dropNumberField;
            }
            set {
                this.dropNumberField = value;
            }
        }
        
        public int ShipMonday {
            get {
                return this.shipMondayField;
            }
            set {
                this.shipMondayField = value;
            }
        }
        
        public int ShipTuesday {
            get {
                return this.shipTuesdayField;
            }
            set {
                this.shipTuesdayField = value;
            }
        }
        
        public int ShipWenesday {
            get {
                return this.shipWenesdayField;
            }
            set {
                this.shipWenesdayField = value;
            }
        }
        
        public int ShipThursday {
            get {
                return this.shipThursdayField;
            }
            set {
                this.shipThursdayField = value;
            }
        }
        
        public int ShipFriday {
            get {
                return this.shipFridayField;
            }
            set {
                this.shipFridayField = value;
            }
        }
        
        public int ShipSaturday {
            get {
                return this.shipSaturdayField;
            }
            set {
                this.shipSaturdayField = value;
            }
        }
        
        public int ShipSunday {
            get {
                return this.shipSundayField;
            }
            set {
                this.shipSundayField = value;
            }
        }
        
        public System.Guid TerritoryID {
            get {
                return this.territoryIDField;
            }
            set {
                this.territoryIDField = value;
            }
        }
        
        public System.Guid ShippingBranchID {
            get {
                return this.shippingBranchIDField;
            }
            set {
                this.shippingBranchIDField = value;
            }
        }
        
        public System.Guid ShippingMethodID {
            get {
                return this.shippingMethodIDField;
            }
            set {
                this.shippingMethodIDField = value;
            }
        }
        
        public ClientShippingMethods[] alClientShippingMethodsList {
            get {
                return this.alClientShippingMethodsListField;
            }
            set {
                this.alClientShippingMethodsListField = value;
            }
        }
        
        public string TaxID {
            get {
                return this.taxIDField;
            }
            set {
                this.taxIDField = value;
            }
        }
        
        public int DefaultShipAddress {
            get {
                return this.defaultShipAddressField;
            }
            set {
                this.defaultShipAddressField = value;
            }
        }
        
        public string ExtraField1 {
            get {
                return this.extraField1Field;
            }
            set {
                this.extraField1Field = value;
            }
        }
        
        public string ExtraField2 {
            get {
                return this.extraField2Field;
            }
            set {
                this.extraField2Field = value;
            }
        }
        
        public string ExtraField3 {
            get {
                return this.extraField3Field;
            }
            set {
                this.extraField3Field = value;
            }
        }
        
        public string ExtraField4 {
            get {
                return this.extraField4Field;
            }
            set {
                this.extraField4Field = value;
            }
        }
        
        public string ExtraField5 {
            get {
                return this.extraField5Field;
            }
            set {
                this.extraField5Field = value;
            }
        }
        
        public int ClientTaxCodeID {
            get {
                return this.clientTaxCodeIDField;
            }
            set {
                this.clientTaxCodeIDField = value;
            }
        }
        
        public System.Guid PayTermsID {
            get {
                return this.payTermsIDField;
            }
            set {
                this.payTermsIDField = value;
            }
        }
        
        public float PriceAdjustmentPct {
            get {
                return this.priceAdjustmentPctField;
            }
            set {
                this.priceAdjustmentPctField = value;
            }
        }
        
        public GuidInt[] PKVendorMappings {
            get {
                return this.pKVendorMappingsField;
            }
            set {
                this.pKVendorMappingsField = value;
            }
        }
        
        public ClientContact[] ClientContacts {
            get {
                return this.clientContactsField;
            }
            set {
                this.clientContactsField = value;
            }
        }
        
        public bool TwoStep {
            get {
                return this.twoStepField;
            }
            set {
                this.twoStepField = value;
            }
        }
        
        public string Email {
            get {
                return this.emailField;
            }
            set {
                this.emailField = value;
            }
        }
    }
}
