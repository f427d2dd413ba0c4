using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;
using System.Globalization;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.WebCommon;
using System.IO;
using WELLERIAWebServicesCommonBinarySerialization = WeltaRia.WebCommon.WELLERIAWebServicesCommonBinarySerialization;

namespace ZALDETIA.CommonLibrary
{
    #region Client Data

	/// <summary>
	/// The record derives from WELLERIABinarySerialization and overrides its two protected binary
	/// hooks; the XML methods are public members declared here. Most state sits in private fields
	/// behind pass-through properties. Newer values such as the split phone and fax parts,
	/// JobBusinessPhone, JobLot and the Oracle numbers are auto-properties with no field in the
	/// list below. The copy constructor, InitObject and both serializers therefore name them one by
	/// one, and a field added to either group has to be added to all four places.
	/// </summary>
	public class ClientsStruct : WELLERIABinarySerialization
	{
        #region Constant
        /// <summary>
        /// This format tag is the first item written to the binary stream. LoadBinarySerialization
        /// reads it back as a 16-bit value and throws on any other number, so a stream written with
        /// a different layout is refused rather than read into the wrong fields. The tag describes
        /// the exact sequence of calls in GetBinarySerialization, so it is tied to that method's
        /// order and value types.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;
        #endregion

        #region Private Members
        /// <summary>
        /// Shipping block. Each field is exposed through a property of the same name without the
        /// prefix, for example sShipName through ShipName. InitObject sets the strings to empty and
        /// the discount to zero. ContactToShipping, ShippingToContact and OverrideShippingInfo move
        /// these values between blocks or records.
        /// </summary>
        private string sShipName;
        private string sShipAddr1;
        private string sShipAddr2;
        private string sShipCity;
        private string sShipZip;
        private string sShipState;
        private string sShipPhone;
        private string sShipFax;
        private string m_sShipEmail;
        private string m_sShipSalutation;
        private string m_sShipMobilePhone;
        /// <summary>
        /// Stored as a float. XML writes it with the invariant culture, so 12.5 becomes "12.5", and
        /// the loader parses it with the provider chosen from the root element. The binary form
        /// writes it with Write and reads it back with ReadSingle.
        /// </summary>
        private float m_fShipDiscount;
        private string m_sShipPaymentTerm;
        /// <summary>
        /// Billing block, exposed through the Bill* properties. BillEmail is a separate field
        /// further down. InitObject starts every value here as an empty string.
        /// </summary>
        private string sBillName;
        private string sBillAddr1;
        private string sBillAddr2;
        private string sBillCity;
        private string sBillState;
        private string sBillZip;
        private string sBillPhone;
        private string sBillMobilePhone;
        private string sBillFax;
        private string sShipCustomerInfo;
        private string sBillCustomerInfo;
        private string sBidBy;
        /// <summary>
        /// Job site block. JobMobilePhone2, JobBusinessPhone, JobBusinessPhone2, JobFax, JobName2
        /// and JobLot have no field here because they are auto-properties. UpdateJobInfoAndComment
        /// copies this whole block, including those auto-properties, from another record.
        /// </summary>
        private string sJobName;
        private string sJobAddress;
        private string sJobCity;
        private string sJobState;
        private string sJobZip;
        private string sJobPhone;
        private string sJobMobilePhone;
        private string sJobEmail;
        private string sJobInfo;
        /// <summary>
        /// XML stores this flag as the text of bool.ToString ("True" or "False") and reads it back
        /// with Convert.ToBoolean. The binary form packs it into the named bit-flag collection
        /// instead of writing it as its own value.
        /// </summary>
        private bool bJobShipToJobSite;
        private string m_sJobAddress2;
        private string m_sJobCounty;
        private string m_sJobCountry;
        private string sComment;
        /// <summary>
        /// Primary identifier of the record. InitObject, and the copy constructor when copyID is
        /// false, assign new Guid(), which is the default value and not a freshly generated
        /// identifier. The XML loader rebuilds this value with new Guid(text), so the clientid
        /// element must hold text that the Guid constructor accepts, otherwise a FormatException
        /// stops the load.
        /// </summary>
        private System.Guid gClientID;
        private string sIntegrationID;
        /// <summary>
        /// The XML form writes both of these flags as "True" or "False" and parses them with
        /// bool.Parse, which ignores letter case. In the binary form they travel inside the
        /// bit-flag collection.
        /// </summary>
        private bool bBillingSameAsShipping;
        private bool m_bCreditHold;
        private string sLot;
        private string sShipCountry;
        private string sBillCountry;
        private string sShipCounty;
        private string sBillCounty;
        /// <summary>
        /// This is the only boolean that InitObject sets to true. In XML it is written as "1" or
        /// "0", and on load any text other than "1" turns it off.
        /// </summary>
        private bool bUsedAsShipping;
        /// <summary>
        /// Written to XML as "1" or "0" under projectsameascontact. On load, anything other than
        /// "1" gives false.
        /// </summary>
        private bool bProjSameAsContact;
        /// <summary>
        /// Contact block, exposed through the Contact* properties. ContactToShipping and
        /// ShippingToContact mirror these fields with the shipping block, and ContactLot pairs with
        /// the shipping-side Lot.
        /// </summary>
        private string sContactName;
        private string sContactCustomerInfo;
        private string sContactAddr1;
        private string sContactAddr2;
        private string sContactCity;
        private string sContactZip;
        private string sContactState;
        private string sContactPhone;
        private string sContactMobilePhone;
        private string sContactEmail;
        private string sContactFax;
        private string sContactCountry;
        private string sContactCounty;
        private string sContactIntegrationID;
        private string sContactLot;
        /// <summary>
        /// Generic text slots numbered 6 to 25. XML writes each slot under a lower-case
        /// extradatafieldN element, and only when its value differs from a fresh record's value.
        /// The binary form writes all twenty in ascending order, with no presence check.
        /// </summary>
        private string m_sExtraDataField6;
        private string m_sExtraDataField7;
        private string m_sExtraDataField8;
        private string m_sExtraDataField9;
        private string m_sExtraDataField10;
        private string m_sExtraDataField11;
        private string m_sExtraDataField12;
        private string m_sExtraDataField13;
        private string m_sExtraDataField14;
        private string m_sExtraDataField15;
        private string m_sExtraDataField16;
        private string m_sExtraDataField17;
        private string m_sExtraDataField18;
        private string m_sExtraDataField19;
        private string m_sExtraDataField20;
        private string m_sExtraDataField21;
        private string m_sExtraDataField22;
        private string m_sExtraDataField23;
        private string m_sExtraDataField24;
        private string m_sExtraDataField25;
        /// <summary>
        /// Pricing preference values. XML nests them as element text, not attributes, inside the
        /// centerpointpreferences element. FillGeneralPricingFromProfile overwrites all of these
        /// except HavePreferences and the disclaimer.
        /// </summary>
        private bool bHavePreferences;
        private float fMarginAmtPreference;
        private float fMarginPctPreference;
        /// <summary>
        /// Both tax preferences are doubles while the other amounts are floats. The binary reader
        /// unboxes each one with a cast to exactly this type, so the declared type and that cast
        /// have to stay the same.
        /// </summary>
        private double dTax1Preference;
        private double dTax2Preference;
        private float fFreightPctPreference;
        private float fFreightAmtPreference;
        private float fLaborAmtPreference;
        private float fLaborPctPreference;
        private bool bFreightTaxablePreference;
        private bool bLaborTaxablePreference;
        private string sDisclaimerPreference;
        /// <summary>
        /// Kept as an int. The MarkupType property converts it to and from MarkupTypes. XML writes
        /// a markuptype element only when the value is not MarkupTypes.Markup, so a record loaded
        /// from XML into a fresh instance without that element ends up with the InitObject default.
        /// </summary>
        private int m_iMarkupType;
        /// <summary>
        /// Starts empty. XML writes it inside the centerpointpreferences element, and the loader
        /// accepts it both there and as a direct child of the client element.
        /// </summary>
        private string m_sGreatPlainsAccountNumber;
        /// <summary>
        /// Defaults to 0. XML leaves out the CustAccountID element while the value is 0, and
        /// loading into a fresh record restores 0 from InitObject.
        /// </summary>
        private int m_iCustAccountID;
        /// <summary>
        /// Defaults to -1. XML writes ClientDisclaimerID only when the value differs from -1, so a
        /// value of 5 is written as "5" while -1 produces no element.
        /// </summary>
        private int m_iClientDisclaimerID;
        /// <summary>
        /// Per-brand shipping discounts. The copy constructor clones this list, XML writes it only
        /// when Count is above zero, and the binary form always writes it.
        /// </summary>
        private NameValue.clsNamefValueList m_oShipBrandDiscounts;
        /// <summary>
        /// The list is always created by InitObject. During GetSerialization it can be replaced by
        /// a translated list when QuotingPreferences.CheckForTranslation is set, so the instance
        /// this field holds may change when the record is serialized.
        /// </summary>
        private ZALDETIA.CommonLibrary.Preferences.clsPreferencesList alConfiguratorPreferences;
        /// <summary>
        /// Discount and customer list-price codes. Both lists are created by InitObject. The XML
        /// loader clears and refills a list only when its element is present.
        /// </summary>
        private ZALDETIA.CommonLibrary.NameValue.DiscountCodeList alDiscountCodes;
        private ZALDETIA.CommonLibrary.NameValue.DiscountCodeList alCustomerListPriceCodes;
        /// <summary>
        /// Optional contact object; null after InitObject. XML writes it only when it carries an ID
        /// other than Guid.Empty or a non-empty IntegrationID.
        /// </summary>
        private CustomerContact m_oCustContact;
        /// <summary>
        /// General address blocks with a second set suffixed with 2. XML writes each only when its
        /// value is not empty, and the binary form writes all of them unconditionally in
        /// declaration order.
        /// </summary>
        private string m_sGenName;
        private string m_sGenAddress;
        private string m_sGenCity;
        private string m_sGenState;
        private string m_sGenZip;
        private string m_sGenPhone;
        private string m_sGenCellPhone;
        private string m_sGenBusinessPhone;
        private string m_sGenFax;
        private string m_sGenEmail;
        private string m_sGenName2;
        private string m_sGenAddress2;
        private string m_sGenCity2;
        private string m_sGenState2;
        private string m_sGenZip2;
        private string m_sGenPhone2;
        private string m_sGenCellPhone2;
        private string m_sGenBusinessPhone2;
        private string m_sGenFax2;
        private string m_sGenEmail2;
        private string m_sGenSalesPerson;
        private string m_sGenShippingZone;
        private string m_sGenDirections;
        private string m_sGenLeadSource;
        /// <summary>
        /// Newer billing and shipping values. XML writes each only when it is non-empty, and the
        /// binary form writes each right after the Gen block.
        /// </summary>
        private string m_sBillEmail;
        private string m_sBillAddressIntegrationID;
        private string m_sShipAddressIntegrationID;
        /// <summary>
        /// Written as the enum member name in both the XML and the binary forms, and parsed back
        /// with Enum.Parse. Renaming a StatusTypes member therefore stops older data from loading.
        /// </summary>
        private StatusTypes m_eStatus;
        /// <summary>
        /// Three extra contact text values. XML writes each only when it is not empty, and the
        /// binary form writes all three after Status.
        /// </summary>
        private string m_sContactExtraField1;
        private string m_sContactExtraField2;
        private string m_sContactExtraField3;
        /// <summary>
        /// Optional pricing profile; null by default. It is shared by reference in the copy
        /// constructor and serialized through its own methods.
        /// </summary>
        private PricingProfile m_oPricingProfile;
        #endregion

        #region Public Properties

        //List of GUIDs that can be used as an equivalent to ClientID 
        public List<Guid> ClientIDs { get; set; }

		/// <summary>
		/// Starts at DateTime.MinValue. XML writes it only when it differs from that value, using
		/// the fixed pattern yyyy-MM-dd HH:mm:ss, so anything below a second and the DateTime kind
		/// are not kept. The binary form stores the full DateTime.
		/// </summary>
		public DateTime LastServerUpdate { get; set; }

        #endregion

        #region Constructors

        /// <summary>
        /// Builds an empty record with the defaults from InitObject. GetSerialization also creates
        /// one of these to learn which values are defaults.
        /// </summary>
        public ClientsStruct()
		{
			InitObject();
		}

        /// <summary>
        /// Duplicates parent field by field. A null parent gives the same result as the default
        /// constructor. ConfiguratorPreferences and ShipBrandDiscounts are copied with CloneMe, and
        /// the two discount-code lists are rebuilt as new list instances. CustomerContact and
        /// PricingProfile are assigned by reference, so the copy and the parent share those
        /// objects. ClientIDs becomes a new List holding the same GUIDs.
        /// </summary>
        public ClientsStruct (ClientsStruct parent, bool copyID)
        {
            // With no parent, every field takes its default and the method returns before any
            // parent member is read.
            if (parent == null)
            {
                InitObject();
                return;
            }

            //client data
            sShipName = parent.ShipName;
            sShipAddr1 = parent.ShipAddr1;
            sShipAddr2 = parent.ShipAddr2;
            sShipCity = parent.ShipCity;
            sShipZip = parent.ShipZip;
            sShipState = parent.ShipState;
            sShipPhone = parent.ShipPhone;
            sShipFax = parent.ShipFax;
            sShipCustomerInfo = parent.ShipCustomerInfo;
            m_sShipEmail = parent.ShipEmail;
            m_sShipSalutation = parent.ShipSalutation;
            m_sShipMobilePhone = parent.ShipMobilePhone;
            m_fShipDiscount = parent.ShipDiscount;
            m_sShipPaymentTerm = parent.ShipPaymentTerm;
            sBillName = parent.BillName;
            sBillAddr1 = parent.BillAddr1;
            sBillAddr2 = parent.BillAddr2;
            sBillCity = parent.BillCity;
            sBillState = parent.BillState;
            sBillZip = parent.BillZip;
            sBillPhone = parent.BillPhone;
            sBillMobilePhone = parent.BillMobilePhone;
            sBillFax = parent.BillFax;
            sBillCustomerInfo = parent.BillCustomerInfo;
            sBidBy = parent.BidBy;

            sJobName = parent.JobName;
            sJobAddress = parent.JobAddress;
            sJobCity = parent.JobCity;
            sJobState = parent.JobState;
            sJobZip = parent.JobZip;
            sJobPhone = parent.JobPhone;
            sJobMobilePhone = parent.JobMobilePhone;
            // JobMobilePhone2 and the other job auto-properties are set through their properties
            // because they have no backing field in this class.
            JobMobilePhone2 = parent.JobMobilePhone2;
            sJobEmail = parent.JobEmail;
            sJobInfo = parent.JobInfo;
            JobShipToJobSite = parent.JobShipToJobSite;
            m_sJobAddress2 = parent.JobAddress2;
            m_sJobCounty = parent.JobCounty;
            m_sJobCountry = parent.JobCountry;
            JobLot = parent.JobLot;
            JobBusinessPhone = parent.JobBusinessPhone;
            JobFax = parent.JobFax;
            JobName2 = parent.JobName2;
            JobBusinessPhone2 = parent.JobBusinessPhone2;

            sComment = parent.Comment;
            sIntegrationID = parent.IntegrationID;
            bBillingSameAsShipping = parent.BillingSameAsShipping;
            m_bCreditHold = parent.CreditHold;
            sShipCustomerInfo = parent.ShipCustomerInfo;
            sLot = parent.Lot;
            sShipCountry = parent.ShipCountry;
            sBillCountry = parent.BillCountry;
            sShipCounty = parent.ShipCounty;
            sBillCounty = parent.BillCounty;
            bUsedAsShipping = parent.UsedAsShipping;
            bProjSameAsContact = parent.ProjSameAsContact;
            
			// When copyID is true the copy keeps the parent's identity. When it is false the copy
			// gets new Guid(), the same default value InitObject gives, so the copy has no
			// identifier of its own.
			if (copyID)
				gClientID = parent.ClientID;
			else
				gClientID = new Guid();

            //contact info
            sContactName = parent.ContactName;
            sContactAddr1 = parent.ContactAddr1;
            sContactAddr2 = parent.ContactAddr2;
            sContactCity = parent.ContactCity;
            sContactZip = parent.ContactZip;
            sContactState = parent.ContactState;
            sContactPhone = parent.ContactPhone;

            sContactMobilePhone = parent.ContactMobilePhone;
            sContactEmail = parent.ContactEmail;
            sContactIntegrationID = parent.ContactIntegrationID;
            sContactFax = parent.ContactFax;
            sContactCountry = parent.ContactCountry;
            sContactCounty = parent.ContactCounty;
            sContactLot = parent.ContactLot;
            sContactCustomerInfo = parent.ContactCustomerInfo;

            m_sExtraDataField6 = parent.ExtraDataField6;
            m_sExtraDataField7 = parent.ExtraDataField7;
            m_sExtraDataField8 = parent.ExtraDataField8;
            m_sExtraDataField9 = parent.ExtraDataField9;
            m_sExtraDataField10 = parent.ExtraDataField10;
            m_sExtraDataField11 = parent.ExtraDataField11;
            m_sExtraDataField12 = parent.ExtraDataField12;
            m_sExtraDataField13 = parent.ExtraDataField13;
            m_sExtraDataField14 = parent.ExtraDataField14;
            m_sExtraDataField15 = parent.ExtraDataField15;
            m_sExtraDataField16 = parent.ExtraDataField16;
            m_sExtraDataField17 = parent.ExtraDataField17;
            m_sExtraDataField18 = parent.ExtraDataField18;
            m_sExtraDataField19 = parent.ExtraDataField19;
            m_sExtraDataField20 = parent.ExtraDataField20;
            m_sExtraDataField21 = parent.ExtraDataField21;
            m_sExtraDataField22 = parent.ExtraDataField22;
            m_sExtraDataField23 = parent.ExtraDataField23;
            m_sExtraDataField24 = parent.ExtraDataField24;
            m_sExtraDataField25 = parent.ExtraDataField25;

            //preferences
            bHavePreferences = parent.HavePreferences;
            fMarginAmtPreference = parent.MarginAmtPreference;
            fMarginPctPreference = parent.MarginPctPreference;
            dTax1Preference = parent.Tax1Preference;
            dTax2Preference = parent.Tax2Preference;
            fFreightPctPreference = parent.FreightPctPreference;
            fFreightAmtPreference = parent.FreightAmtPreference;
            fLaborAmtPreference = parent.LaborAmtPreference;
            fLaborPctPreference = parent.LaborPctPreference;
            bFreightTaxablePreference = parent.FreightTaxablePreference;
            bLaborTaxablePreference = parent.LaborTaxablePreference;
            sDisclaimerPreference = parent.DisclaimerPreference;

			//If the parent has configurator preferences, add them all to the child
			alConfiguratorPreferences = parent.ConfiguratorPreferences.CloneMe(false);

			// A new DiscountCodeList instance is built from the parent's list, so the copy does
			// not hold the parent's list object itself.
			alDiscountCodes = new ZALDETIA.CommonLibrary.NameValue.DiscountCodeList(parent.DiscountCodes);

			// The parent's list-price codes can be null, for example after an assignment through
			// the public setter. In that case the copy starts with an empty list instead of
			// passing null to the list constructor.
			if (parent.CustomerListPriceCodes != null)
                alCustomerListPriceCodes = new ZALDETIA.CommonLibrary.NameValue.DiscountCodeList(parent.CustomerListPriceCodes);
            else
                alCustomerListPriceCodes = new ZALDETIA.CommonLibrary.NameValue.DiscountCodeList();

			// This assigns the reference, so an edit to the contact through either record shows in
			// both.
			m_oCustContact = parent.CustomerContact;

            // The enum value is stored as its underlying integer, matching how InitObject and the
            // XML loader store it.
            m_iMarkupType = Convert.ToInt32(parent.MarkupType);

            m_sGreatPlainsAccountNumber = parent.GreatPlainsAccountNumber;
            m_iCustAccountID = parent.CustAccountID;

            // ShipBrandDiscounts is cloned here, while the customer contact above is shared.
            m_oShipBrandDiscounts = parent.ShipBrandDiscounts.CloneMe();

            m_iClientDisclaimerID = parent.ClientDisclaimerID;

            ShipFaxAreaCode = parent.ShipFaxAreaCode;
            ShipFaxCountryCode = parent.ShipFaxCountryCode;
            ShipFaxExtension = parent.ShipFaxExtension;
            ShipFaxNumber = parent.ShipFaxNumber;
            ShipFirstName = parent.ShipFirstName;
            ShipLastName = parent.ShipLastName;
            ShipPhoneAreaCode = parent.ShipPhoneAreaCode;
            ShipPhoneCountryCode = parent.ShipPhoneCountryCode;
            ShipPhoneExtension = parent.ShipPhoneExtension;
            ShipPhoneNumber = parent.ShipPhoneNumber;
            BillFaxAreaCode = parent.BillFaxAreaCode;
            BillFaxCountryCode = parent.BillFaxCountryCode;
            BillFaxExtension = parent.BillFaxExtension;
            BillFaxNumber = parent.BillFaxNumber;
            BillPhoneAreaCode = parent.BillPhoneAreaCode;
            BillPhoneCountryCode = parent.BillPhoneCountryCode;
            BillPhoneExtension = parent.BillPhoneExtension;
            BillPhoneNumber = parent.BillPhoneNumber;

            //Copy the client id mapping
            ClientIDs = new List<Guid>(parent.ClientIDs);
            // The mapping list was rebuilt on the line before, so adding a GUID to the copy's
            // ClientIDs leaves the parent's list unchanged.
            LastServerUpdate = parent.LastServerUpdate;
            GenName = parent.GenName;
            GenAddress = parent.GenAddress;
            GenCity = parent.GenCity;
            GenState = parent.GenState;
            GenZip = parent.GenZip;
            GenPhone = parent.GenPhone;
            GenCellPhone = parent.GenCellPhone;
            GenBusinessPhone = parent.GenBusinessPhone;
            GenFax = parent.GenFax;
            GenEmail = parent.GenEmail;
            GenName2 = parent.GenName2;
            GenAddress2 = parent.GenAddress2;
            GenCity2 = parent.GenCity2;
            GenState2 = parent.GenState2;
            GenZip2 = parent.GenZip2;
            GenPhone2 = parent.GenPhone2;
            GenCellPhone2 = parent.GenCellPhone2;
            GenBusinessPhone2 = parent.GenBusinessPhone2;
            GenFax2 = parent.GenFax2;
            GenEmail2 = parent.GenEmail2;
            GenSalesPerson = parent.GenSalesPerson;
            GenShippingZone = parent.GenShippingZone;
            GenDirections = parent.GenDirections;
            GenLeadSource = parent.GenLeadSource;
            BillEmail = parent.BillEmail;
            BillAddressIntegrationID = parent.BillAddressIntegrationID;
            ShipAddressIntegrationID = parent.ShipAddressIntegrationID;
            Status = parent.Status;
            ContactExtraField1 = parent.ContactExtraField1;
            ContactExtraField2 = parent.ContactExtraField2;
            ContactExtraField3 = parent.ContactExtraField3;
            OracleAccountNumber = parent.OracleAccountNumber;
            OracleCustomerNumber = parent.OracleCustomerNumber;

            // Assigns the same PricingProfile object. FillGeneralPricingFromProfile on either
            // record reads that shared profile.
            PricingProfile = parent.PricingProfile;

            // WebContext is an auto-property, so it is copied through its property like the other
            // newer values.
            WebContext = parent.WebContext;
        }
        /// <summary>
        /// Puts every value in its default state. Both the default constructor and a null parent in
        /// the copy constructor use it. The XML writer's comparisons against a fresh instance
        /// depend on these exact defaults, so changing a default here also changes which elements
        /// GetSerialization leaves out.
        /// </summary>
        private void InitObject()
		{
			sShipName = "";
			sShipAddr1 = "";
			sShipAddr2 = "";
			sShipCity = "";
			sShipZip = "";
			sShipState = "";
			sShipPhone = "";
			sShipFax = "";
			sShipCustomerInfo = "";
            m_sShipEmail = "";
            m_sShipSalutation = "";
            m_sShipMobilePhone = "";
            m_fShipDiscount = 0;
            m_sShipPaymentTerm = "";
			
			sBillName = "";
			sBillAddr1 = "";
			sBillAddr2 = "";
			sBillCity = "";
			sBillState = "";
			sBillZip = "";
			sBillPhone = "";
			sBillMobilePhone = string.Empty;
			sBillFax = "";
			sBillCustomerInfo = "";
			sBidBy = "";

			sJobName = "";
			sJobAddress = "";
			sJobCity = "";
			sJobState = "";
			sJobZip = "";
			sJobPhone = "";
			sJobMobilePhone = string.Empty;
			JobMobilePhone2 = string.Empty;
			sJobEmail = string.Empty;
			sJobInfo = "";
			JobShipToJobSite = false;
            m_sJobAddress2 = "";
            m_sJobCounty = "";
            m_sJobCountry = "";
            JobLot = string.Empty;
            JobBusinessPhone = string.Empty;
            JobFax = string.Empty;
            JobName2 = string.Empty;
            JobBusinessPhone2 = string.Empty;

			sComment = "";
			sIntegrationID = "";
			bBillingSameAsShipping = false;
            m_bCreditHold = false;
			sLot = "";
			sShipCountry = "";
			sBillCountry = "";
			sShipCounty = "";
			sBillCounty = "";
			// Only this flag starts as true. The XML writer always emits usedasshipping, so its
			// default does not decide whether the element is written.
			bUsedAsShipping = true;
			bProjSameAsContact = false;
			// Sets the identifier to the default Guid value and not to a generated one.
			gClientID = new Guid();

			//contact info
			sContactName = "";
			sContactAddr1 = "";
			sContactAddr2 = "";
			sContactCity = "";
			sContactZip = "";
			sContactState= "";
			sContactPhone = "";
			
			sContactFax = "";
			sContactCountry = "";
			sContactCounty = "";
            sContactLot = "";
            sContactCustomerInfo = "";

            m_sExtraDataField6 = "";
            m_sExtraDataField7 = "";
            m_sExtraDataField8 = "";
            m_sExtraDataField9 = "";
            m_sExtraDataField10 = "";
            m_sExtraDataField11 = "";
            m_sExtraDataField12 = "";
            m_sExtraDataField13 = "";
            m_sExtraDataField14 = "";
            m_sExtraDataField15 = "";
            m_sExtraDataField16 = "";
            m_sExtraDataField17 = "";
            m_sExtraDataField18 = "";
            m_sExtraDataField19 = "";
            m_sExtraDataField20 = "";
            m_sExtraDataField21 = "";
            m_sExtraDataField22 = "";
            m_sExtraDataField23 = "";
            m_sExtraDataField24 = "";
            m_sExtraDataField25 = "";

			//preferences
			bHavePreferences = false;
			fMarginAmtPreference = 0;
			fMarginPctPreference = 0;
			dTax1Preference = 0;
			dTax2Preference = 0;
			fFreightPctPreference = 0;
			fFreightAmtPreference = 0;
			fLaborAmtPreference = 0;
			fLaborPctPreference = 0;
			bFreightTaxablePreference = false;
			bLaborTaxablePreference = false;
			sDisclaimerPreference = "";
			// The preference and code lists always start as empty instances, so serialization can
			// read their Count without a null check on a fresh record.
			alConfiguratorPreferences = new ZALDETIA.CommonLibrary.Preferences.clsPreferencesList();
			
			//discount codes
			alDiscountCodes = new ZALDETIA.CommonLibrary.NameValue.DiscountCodeList();
            alCustomerListPriceCodes = new ZALDETIA.CommonLibrary.NameValue.DiscountCodeList();
			
			// customer contact
			m_oCustContact = null;

            // the markup is a percentage by default
            m_iMarkupType = (int)MarkupTypes.Markup;

            // GP properties
            m_sGreatPlainsAccountNumber = "";
            // Zero here is the value GetSerialization compares against before writing
            // CustAccountID.
            m_iCustAccountID = 0;

            m_oShipBrandDiscounts = new NameValue.clsNamefValueList();

            // -1 is the default that GetSerialization compares against before writing
            // ClientDisclaimerID.
            m_iClientDisclaimerID = -1;

            // The numeric phone and fax parts start at 0. That is also the value the XML writer
            // compares against before emitting each part, and GetFullShippingPhone and the related
            // formatters return an empty string for it.
            ShipFaxAreaCode = 0;
            ShipFaxCountryCode = String.Empty;
            ShipFaxExtension = String.Empty;
            ShipFaxNumber = 0;
            ShipFirstName = String.Empty;
            ShipLastName = String.Empty;
            ShipPhoneAreaCode = 0;
            ShipPhoneCountryCode = String.Empty;
            ShipPhoneExtension = String.Empty;
            ShipPhoneNumber = 0;
            BillFaxAreaCode = 0;
            BillFaxCountryCode = String.Empty;
            BillFaxExtension = String.Empty;
            BillFaxNumber = 0;
            BillPhoneAreaCode = 0;
            BillPhoneCountryCode = String.Empty;
            BillPhoneExtension = String.Empty;
            BillPhoneNumber = 0;

            //Initialize client id mapping
            ClientIDs = new List<Guid>();
            // MinValue is the default, so XML writes no LastServerUpdate element until a real
            // value is assigned.
            LastServerUpdate = DateTime.MinValue;

            GenName = String.Empty;
            GenAddress = String.Empty;
            GenCity = String.Empty;
            GenState = String.Empty;
            GenZip = String.Empty;
            GenPhone = String.Empty;
            GenCellPhone = String.Empty;
            GenBusinessPhone = String.Empty;
            GenFax = String.Empty;
            GenEmail = String.Empty;
            GenName2 = String.Empty;
            GenAddress2 = String.Empty;
            GenCity2 = String.Empty;
            GenState2 = String.Empty;
            GenZip2 = String.Empty;
            GenPhone2 = String.Empty;
            GenCellPhone2 = String.Empty;
            GenBusinessPhone2 = String.Empty;
            GenFax2 = String.Empty;
            GenEmail2 = String.Empty;
            GenSalesPerson = String.Empty;
            GenShippingZone = String.Empty;
            GenDirections = String.Empty;
            GenLeadSource = String.Empty;
            BillEmail = String.Empty;
            BillAddressIntegrationID = String.Empty;
            ShipAddressIntegrationID = String.Empty;
            // New records are Active, and the XML writer emits Status on every call whatever its
            // value.
            Status = StatusTypes.Active;
            ContactExtraField1 = String.Empty;
            ContactExtraField2 = String.Empty;
            ContactExtraField3 = String.Empty;
            OracleAccountNumber = String.Empty;
            OracleCustomerNumber = String.Empty;
            // No profile and WebConfiguratorContext.None by default. XML writes PricingProfile
            // only when it is set and WebContext only when it is not None.
            PricingProfile =null;
            WebContext = WebConfiguratorContext.None;
        }
        #endregion

        #region Serialization

        /// <summary>
        /// Builds the XML text for this record under a client root element. Most simple values
        /// become child elements that carry a single Value attribute. Some of those are always
        /// written, some only when they differ from a freshly constructed record, and some only
        /// when they are non-empty. Preferences go as element text inside centerpointpreferences,
        /// and nested objects insert their own serialization. LoadSerialization reads this layout
        /// back.
        /// </summary>
        public string GetSerialization()
		{
            StringBuilder sXml = new StringBuilder();
            // The writer fills the StringBuilder. The using block disposes it before the builder's
            // text is returned, with the formatting options taken from XmlSettingHelper.
            using (XmlWriter xmlWriter = XmlWriter.Create(sXml, XmlSettingHelper.GetSettings()))
			{
				// Every element written below is a child of this root, which is closed just before
				// the writer is flushed.
				xmlWriter.WriteStartElement("client");

                // A throwaway record holding InitObject defaults. The comparisons further down
                // against its values decide which elements are left out because they still hold
                // their default.
                ClientsStruct oBasicStruct = new ClientsStruct();

                // These address, phone and flag elements are written on every call, even when
                // their value is empty.
                xmlWriter.WriteStartElement("billaddr1");
                xmlWriter.WriteAttributeString("Value", this.BillAddr1);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("billaddr2");
                xmlWriter.WriteAttributeString("Value", this.BillAddr2);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("billcity");
                xmlWriter.WriteAttributeString("Value", this.BillCity);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("billfax");
                xmlWriter.WriteAttributeString("Value", this.BillFax);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("billname");
                xmlWriter.WriteAttributeString("Value", this.BillName);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("billphone");
                xmlWriter.WriteAttributeString("Value", this.BillPhone);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("billmobilephone");
                xmlWriter.WriteAttributeString("Value", this.BillMobilePhone);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("billstate");
                xmlWriter.WriteAttributeString("Value", this.BillState);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("billzip");
                xmlWriter.WriteAttributeString("Value", this.BillZip);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("billcustomerinfo");
                xmlWriter.WriteAttributeString("Value", this.BillCustomerInfo);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("billingsameasshipping");
                // bool.ToString gives "True" or "False". The loader reads both booleans with
                // bool.Parse, which accepts either case.
                xmlWriter.WriteAttributeString("Value", this.bBillingSameAsShipping.ToString());
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("credithold");
                xmlWriter.WriteAttributeString("Value", this.m_bCreditHold.ToString());
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("clientid");
                // Guid.ToString gives the 36-character hyphenated form, which is what new
                // Guid(string) on the load side expects.
                xmlWriter.WriteAttributeString("Value", this.ClientID.ToString());
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("shipaddr1");
                xmlWriter.WriteAttributeString("Value", this.ShipAddr1);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("shipaddr2");
                xmlWriter.WriteAttributeString("Value", this.ShipAddr2);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("shipcity");
                xmlWriter.WriteAttributeString("Value", this.ShipCity);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("shipfax");
                xmlWriter.WriteAttributeString("Value", this.ShipFax);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("shipname");
                xmlWriter.WriteAttributeString("Value", this.ShipName);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("shipphone");
                xmlWriter.WriteAttributeString("Value", this.ShipPhone);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("shipstate");
                xmlWriter.WriteAttributeString("Value", this.ShipState);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("shipzip");
                xmlWriter.WriteAttributeString("Value", this.ShipZip);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("shipcustomerinfo");
                xmlWriter.WriteAttributeString("Value", this.ShipCustomerInfo);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("ShipEmail");
                xmlWriter.WriteAttributeString("Value", this.ShipEmail);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("ShipSalutation");
                xmlWriter.WriteAttributeString("Value", this.ShipSalutation);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("ShipMobilePhone");
                xmlWriter.WriteAttributeString("Value", this.ShipMobilePhone);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("ShipDiscount");
                // The invariant culture keeps a point as the decimal separator, so the text does
                // not change with the machine's regional settings.
                xmlWriter.WriteAttributeString("Value", this.ShipDiscount.ToString(CultureInfo.InvariantCulture));
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("ShipPaymentTerm");
                xmlWriter.WriteAttributeString("Value", this.ShipPaymentTerm);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("integrationid");
                xmlWriter.WriteAttributeString("Value", this.IntegrationID);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("bidby");
                xmlWriter.WriteAttributeString("Value", this.BidBy);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("jobaddress");
                xmlWriter.WriteAttributeString("Value", this.JobAddress);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("jobcity");
                xmlWriter.WriteAttributeString("Value", this.JobCity);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("jobinfo");
                xmlWriter.WriteAttributeString("Value", this.JobInfo);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("jobname");
                xmlWriter.WriteAttributeString("Value", this.JobName);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("jobphone");
                xmlWriter.WriteAttributeString("Value", this.JobPhone);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("jobmobilephone");
                xmlWriter.WriteAttributeString("Value", this.JobMobilePhone);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("jobemail");
                xmlWriter.WriteAttributeString("Value", this.JobEmail);
                xmlWriter.WriteEndElement();
                // JobMobilePhone2 and the job business phones, second name and fax are written
                // only when they are non-empty. On load, a record without those elements keeps
                // whatever values it already had.
                if (!string.IsNullOrEmpty(this.JobMobilePhone2)) {
                    xmlWriter.WriteStartElement("jobmobilephone2");
                    xmlWriter.WriteAttributeString("Value", this.JobMobilePhone2);
                    xmlWriter.WriteEndElement();
                }
                xmlWriter.WriteStartElement("jobstate");
                xmlWriter.WriteAttributeString("Value", this.JobState);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("jobzip");
                xmlWriter.WriteAttributeString("Value", this.JobZip);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("jobshiptojobsite");
                xmlWriter.WriteAttributeString("Value", this.bJobShipToJobSite.ToString());
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("JobAddress2");
                xmlWriter.WriteAttributeString("Value", this.JobAddress2);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("JobCounty");
                xmlWriter.WriteAttributeString("Value", this.JobCounty);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("JobCountry");
                xmlWriter.WriteAttributeString("Value", this.JobCountry);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("JobLot");
                xmlWriter.WriteAttributeString("Value", this.JobLot);
                xmlWriter.WriteEndElement();

                if (!String.IsNullOrEmpty(this.JobBusinessPhone)) {
                    xmlWriter.WriteStartElement("JobBusinessPhone");
                    xmlWriter.WriteAttributeString("Value", this.JobBusinessPhone);
                    xmlWriter.WriteEndElement();
                }
                if (!String.IsNullOrEmpty(this.JobBusinessPhone2)) {
                    xmlWriter.WriteStartElement("JobBusinessPhone2");
                    xmlWriter.WriteAttributeString("Value", this.JobBusinessPhone2);
                    xmlWriter.WriteEndElement();
                }
                if (!String.IsNullOrEmpty(this.JobName2)) {
                    xmlWriter.WriteStartElement("JobName2");
                    xmlWriter.WriteAttributeString("Value", this.JobName2);
                    xmlWriter.WriteEndElement();
                }
                if (!String.IsNullOrEmpty(this.JobFax)) {
                    xmlWriter.WriteStartElement("JobFax");
                    xmlWriter.WriteAttributeString("Value", this.JobFax);
                    xmlWriter.WriteEndElement();
                }
                
                xmlWriter.WriteStartElement("comment");
                xmlWriter.WriteAttributeString("Value", this.Comment);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("lot");
                xmlWriter.WriteAttributeString("Value", this.Lot);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("shipcountry");
                xmlWriter.WriteAttributeString("Value", this.ShipCountry);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("billcountry");
                xmlWriter.WriteAttributeString("Value", this.BillCountry);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("shipcounty");
                xmlWriter.WriteAttributeString("Value", this.ShipCounty);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("billcounty");
                xmlWriter.WriteAttributeString("Value", this.BillCounty);
                xmlWriter.WriteEndElement();
                // These two flags use "1" and "0" instead of bool text, and the loader only treats
                // "1" as true.
                xmlWriter.WriteStartElement("projectsameascontact");
                if (this.ProjSameAsContact)
                    xmlWriter.WriteAttributeString("Value", "1");
                else
                    xmlWriter.WriteAttributeString("Value", "0");
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("usedasshipping");
                if (this.UsedAsShipping)
                    xmlWriter.WriteAttributeString("Value", "1");
                else
                    xmlWriter.WriteAttributeString("Value", "0");
                xmlWriter.WriteEndElement();

                // The contact address block is written without conditions, in the same pattern as
                // the shipping and billing blocks.
                xmlWriter.WriteStartElement("contactname");
                xmlWriter.WriteAttributeString("Value", this.ContactName);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("contactaddr1");
                xmlWriter.WriteAttributeString("Value", this.ContactAddr1);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("contactaddr2");
                xmlWriter.WriteAttributeString("Value", this.ContactAddr2);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("contactcity");
                xmlWriter.WriteAttributeString("Value", this.ContactCity);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("contactstate");
                xmlWriter.WriteAttributeString("Value", this.ContactState);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("contactzip");
                xmlWriter.WriteAttributeString("Value", this.ContactZip);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("contactcounty");
                xmlWriter.WriteAttributeString("Value", this.ContactCounty);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("contactcountry");
                xmlWriter.WriteAttributeString("Value", this.ContactCountry);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("contactphone");
                xmlWriter.WriteAttributeString("Value", this.ContactPhone);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("contactmobilephone");
                xmlWriter.WriteAttributeString("Value", this.ContactMobilePhone);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("contactemail");
                xmlWriter.WriteAttributeString("Value", this.ContactEmail);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("contactphone");
                xmlWriter.WriteAttributeString("Value", this.ContactPhone);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("contactintegrationid");
                xmlWriter.WriteAttributeString("Value", this.ContactIntegrationID);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("contactlot");
                xmlWriter.WriteAttributeString("Value", this.ContactLot);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("contactfax");
                xmlWriter.WriteAttributeString("Value", this.ContactFax);
                xmlWriter.WriteEndElement();

                // From here on, values are written only when they differ from the default record.
                // A fresh record loaded from this XML gets the same default back from InitObject
                // for every element left out.
                if (oBasicStruct.CustAccountID != CustAccountID)
                {
                    xmlWriter.WriteStartElement("CustAccountID");
                    xmlWriter.WriteAttributeString("Value", CustAccountID.ToString());
                    xmlWriter.WriteEndElement();
                }
                // With the default of -1, this element is left out; a value of 5 is written as "5"
                // and parsed back with Convert.ToInt32.
                if (oBasicStruct.ClientDisclaimerID != ClientDisclaimerID)
                {
                    xmlWriter.WriteStartElement("ClientDisclaimerID");
                    xmlWriter.WriteAttributeString("Value", ClientDisclaimerID.ToString());
                    xmlWriter.WriteEndElement();
                }

                // The numeric parts are compared with 0 and the text parts with an empty string,
                // which are the InitObject defaults.
                if (oBasicStruct.ShipFaxAreaCode != ShipFaxAreaCode)
                {
                    xmlWriter.WriteStartElement("ShipFaxAreaCode");
                    xmlWriter.WriteAttributeString("Value", ShipFaxAreaCode.ToString());
                    xmlWriter.WriteEndElement();
                }
                if (oBasicStruct.ShipFaxCountryCode != ShipFaxCountryCode)
                {
                    xmlWriter.WriteStartElement("ShipFaxCountryCode");
                    xmlWriter.WriteAttributeString("Value", ShipFaxCountryCode.ToString());
                    xmlWriter.WriteEndElement();
                }
                if (oBasicStruct.ShipFaxExtension != ShipFaxExtension)
                {
                    xmlWriter.WriteStartElement("ShipFaxExtension");
                    xmlWriter.WriteAttributeString("Value", ShipFaxExtension.ToString());
                    xmlWriter.WriteEndElement();
                }
                if (oBasicStruct.ShipFirstName != ShipFirstName)
                {
                    xmlWriter.WriteStartElement("ShipFirstName");
                    xmlWriter.WriteAttributeString("Value", ShipFirstName);
                    xmlWriter.WriteEndElement();
                }
                if (oBasicStruct.ShipLastName != ShipLastName)
                {
                    xmlWriter.WriteStartElement("ShipLastName");
                    xmlWriter.WriteAttributeString("Value", ShipLastName);
                    xmlWriter.WriteEndElement();
                }
                if (oBasicStruct.ShipPhoneNumber != ShipPhoneNumber)
                {
                    xmlWriter.WriteStartElement("ShipPhoneNumber");
                    xmlWriter.WriteAttributeString("Value", ShipPhoneNumber.ToString());
                    xmlWriter.WriteEndElement();
                }
                if (oBasicStruct.ShipFaxNumber != ShipFaxNumber)
                {
                    xmlWriter.WriteStartElement("ShipFaxNumber");
                    xmlWriter.WriteAttributeString("Value", ShipFaxNumber.ToString());
                    xmlWriter.WriteEndElement();
                }
                if (oBasicStruct.ShipPhoneAreaCode != ShipPhoneAreaCode)
                {
                    xmlWriter.WriteStartElement("ShipPhoneAreaCode");
                    xmlWriter.WriteAttributeString("Value", ShipPhoneAreaCode.ToString());
                    xmlWriter.WriteEndElement();
                }
                if (oBasicStruct.ShipPhoneCountryCode != ShipPhoneCountryCode)
                {
                    xmlWriter.WriteStartElement("ShipPhoneCountryCode");
                    xmlWriter.WriteAttributeString("Value", ShipPhoneCountryCode.ToString());
                    xmlWriter.WriteEndElement();
                }
                if (oBasicStruct.ShipPhoneExtension != ShipPhoneExtension)
                {
                    xmlWriter.WriteStartElement("ShipPhoneExtension");
                    xmlWriter.WriteAttributeString("Value", ShipPhoneExtension.ToString());
                    xmlWriter.WriteEndElement();
                }

                if (oBasicStruct.BillFaxAreaCode != BillFaxAreaCode)
                {
                    xmlWriter.WriteStartElement("BillFaxAreaCode");
                    xmlWriter.WriteAttributeString("Value", BillFaxAreaCode.ToString());
                    xmlWriter.WriteEndElement();
                }
                if (oBasicStruct.BillFaxCountryCode != BillFaxCountryCode)
                {
                    xmlWriter.WriteStartElement("BillFaxCountryCode");
                    xmlWriter.WriteAttributeString("Value", BillFaxCountryCode.ToString());
                    xmlWriter.WriteEndElement();
                }
                if (oBasicStruct.BillFaxExtension != BillFaxExtension)
                {
                    xmlWriter.WriteStartElement("BillFaxExtension");
                    xmlWriter.WriteAttributeString("Value", BillFaxExtension.ToString());
                    xmlWriter.WriteEndElement();
                }
                if (oBasicStruct.BillPhoneNumber != BillPhoneNumber)
                {
                    xmlWriter.WriteStartElement("BillPhoneNumber");
                    xmlWriter.WriteAttributeString("Value", BillPhoneNumber.ToString());
                    xmlWriter.WriteEndElement();
                }
                if (oBasicStruct.BillFaxNumber != BillFaxNumber)
                {
                    xmlWriter.WriteStartElement("BillFaxNumber");
                    xmlWriter.WriteAttributeString("Value", BillFaxNumber.ToString());
                    xmlWriter.WriteEndElement();
                }
                if (oBasicStruct.BillPhoneAreaCode != BillPhoneAreaCode)
                {
                    xmlWriter.WriteStartElement("BillPhoneAreaCode");
                    xmlWriter.WriteAttributeString("Value", BillPhoneAreaCode.ToString());
                    xmlWriter.WriteEndElement();
                }
                if (oBasicStruct.BillPhoneCountryCode != BillPhoneCountryCode)
                {
                    xmlWriter.WriteStartElement("BillPhoneCountryCode");
                    xmlWriter.WriteAttributeString("Value", BillPhoneCountryCode.ToString());
                    xmlWriter.WriteEndElement();
                }
                if (oBasicStruct.BillPhoneExtension != BillPhoneExtension)
                {
                    xmlWriter.WriteStartElement("BillPhoneExtension");
                    xmlWriter.WriteAttributeString("Value", BillPhoneExtension.ToString());
                    xmlWriter.WriteEndElement();
                }
                // The custom pattern uses the invariant culture, and the loader parses it with
                // ParseExact and the same pattern.
                if (oBasicStruct.LastServerUpdate != LastServerUpdate)
                {
                    xmlWriter.WriteStartElement("LastServerUpdate");
                    xmlWriter.WriteAttributeString("Value", LastServerUpdate.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture));
                    xmlWriter.WriteEndElement();
                }
                // Each extra field is compared with the default record's value, an empty string,
                // before its element is written.
                if (oBasicStruct.m_sExtraDataField6 != m_sExtraDataField6)
                {
                    xmlWriter.WriteStartElement("extradatafield6");
                    xmlWriter.WriteAttributeString("Value", m_sExtraDataField6);
                    xmlWriter.WriteEndElement();
                } if (oBasicStruct.m_sExtraDataField7 != m_sExtraDataField7)
                {
                    xmlWriter.WriteStartElement("extradatafield7");
                    xmlWriter.WriteAttributeString("Value", m_sExtraDataField7);
                    xmlWriter.WriteEndElement();
                }
                if (oBasicStruct.m_sExtraDataField8 != m_sExtraDataField8)
                {
                    xmlWriter.WriteStartElement("extradatafield8");
                    xmlWriter.WriteAttributeString("Value", m_sExtraDataField8);
                    xmlWriter.WriteEndElement();
                } if (oBasicStruct.m_sExtraDataField9 != m_sExtraDataField9)
                {
                    xmlWriter.WriteStartElement("extradatafield9");
                    xmlWriter.WriteAttributeString("Value", m_sExtraDataField9);
                    xmlWriter.WriteEndElement();
                }
                if (oBasicStruct.m_sExtraDataField10 != m_sExtraDataField10)
                {
                    xmlWriter.WriteStartElement("extradatafield10");
                    xmlWriter.WriteAttributeString("Value", m_sExtraDataField10);
                    xmlWriter.WriteEndElement();
                } if (oBasicStruct.m_sExtraDataField11 != m_sExtraDataField11)
                {
                    xmlWriter.WriteStartElement("extradatafield11");
                    xmlWriter.WriteAttributeString("Value", m_sExtraDataField11);
                    xmlWriter.WriteEndElement();
                }
                if (oBasicStruct.m_sExtraDataField12 != m_sExtraDataField12)
                {
                    xmlWriter.WriteStartElement("extradatafield12");
                    xmlWriter.WriteAttributeString("Value", m_sExtraDataField12);
                    xmlWriter.WriteEndElement();
                } if (oBasicStruct.m_sExtraDataField13 != m_sExtraDataField13)
                {
                    xmlWriter.WriteStartElement("extradatafield13");
                    xmlWriter.WriteAttributeString("Value", m_sExtraDataField13);
                    xmlWriter.WriteEndElement();
                }
                if (oBasicStruct.m_sExtraDataField14 != m_sExtraDataField14)
                {
                    xmlWriter.WriteStartElement("extradatafield14");
                    xmlWriter.WriteAttributeString("Value", m_sExtraDataField14);
                    xmlWriter.WriteEndElement();
                } if (oBasicStruct.m_sExtraDataField15 != m_sExtraDataField15)
                {
                    xmlWriter.WriteStartElement("extradatafield15");
                    xmlWriter.WriteAttributeString("Value", m_sExtraDataField15);
                    xmlWriter.WriteEndElement();
                }
                if (oBasicStruct.m_sExtraDataField16 != m_sExtraDataField16)
                {
                    xmlWriter.WriteStartElement("extradatafield16");
                    xmlWriter.WriteAttributeString("Value", m_sExtraDataField16);
                    xmlWriter.WriteEndElement();
                } if (oBasicStruct.m_sExtraDataField17 != m_sExtraDataField17)
                {
                    xmlWriter.WriteStartElement("extradatafield17");
                    xmlWriter.WriteAttributeString("Value", m_sExtraDataField17);
                    xmlWriter.WriteEndElement();
                }
                if (oBasicStruct.m_sExtraDataField18 != m_sExtraDataField18)
                {
                    xmlWriter.WriteStartElement("extradatafield18");
                    xmlWriter.WriteAttributeString("Value", m_sExtraDataField18);
                    xmlWriter.WriteEndElement();
                } if (oBasicStruct.m_sExtraDataField19 != m_sExtraDataField19)
                {
                    xmlWriter.WriteStartElement("extradatafield19");
                    xmlWriter.WriteAttributeString("Value", m_sExtraDataField19);
                    xmlWriter.WriteEndElement();
                }
                if (oBasicStruct.m_sExtraDataField20 != m_sExtraDataField20)
                {
                    xmlWriter.WriteStartElement("extradatafield20");
                    xmlWriter.WriteAttributeString("Value", m_sExtraDataField20);
                    xmlWriter.WriteEndElement();
                } if (oBasicStruct.m_sExtraDataField21 != m_sExtraDataField21)
                {
                    xmlWriter.WriteStartElement("extradatafield21");
                    xmlWriter.WriteAttributeString("Value", m_sExtraDataField21);
                    xmlWriter.WriteEndElement();
                }
                if (oBasicStruct.m_sExtraDataField22 != m_sExtraDataField22)
                {
                    xmlWriter.WriteStartElement("extradatafield22");
                    xmlWriter.WriteAttributeString("Value", m_sExtraDataField22);
                    xmlWriter.WriteEndElement();
                } if (oBasicStruct.m_sExtraDataField23 != m_sExtraDataField23)
                {
                    xmlWriter.WriteStartElement("extradatafield23");
                    xmlWriter.WriteAttributeString("Value", m_sExtraDataField23);
                    xmlWriter.WriteEndElement();
                }
                if (oBasicStruct.m_sExtraDataField24 != m_sExtraDataField24)
                {
                    xmlWriter.WriteStartElement("extradatafield24");
                    xmlWriter.WriteAttributeString("Value", m_sExtraDataField24);
                    xmlWriter.WriteEndElement();
                } if (oBasicStruct.m_sExtraDataField25 != m_sExtraDataField25)
                {
                    xmlWriter.WriteStartElement("extradatafield25");
                    xmlWriter.WriteAttributeString("Value", m_sExtraDataField25);
                    xmlWriter.WriteEndElement();
                }
                
                // Each alternate client ID becomes a ClientID child with a Value attribute. The
                // wrapper element is left out when the list is empty.
                if (this.ClientIDs.Count > 0) {
                    xmlWriter.WriteStartElement("ClientIDs");
                    foreach (Guid cID in this.ClientIDs) {
                        xmlWriter.WriteStartElement("ClientID");
                        xmlWriter.WriteAttributeString("Value", cID.ToString());
                        xmlWriter.WriteEndElement();
                    }
                    xmlWriter.WriteEndElement();
                }

                // The contact is written only when it exists and carries either a non-empty ID or
                // a non-empty IntegrationID; a blank contact produces no element. WriteRaw inserts
                // its text as is, so that text must already be well-formed XML.
                if (m_oCustContact != null)
                {
                    if (m_oCustContact.ID != Guid.Empty || (m_oCustContact.IntegrationID != null && m_oCustContact.IntegrationID.Length > 0))
                    {
                        xmlWriter.WriteStartElement("CustomerContactData");
                        xmlWriter.WriteRaw(m_oCustContact.GetSerialization());
                        xmlWriter.WriteEndElement();
                    }
                }

                // The discount list writes its own XML, which is inserted as is inside the
                // shipbranddiscounts wrapper.
                if (this.ShipBrandDiscounts.Count > 0)
                {
                    xmlWriter.WriteStartElement("shipbranddiscounts");
                    xmlWriter.WriteRaw(this.ShipBrandDiscounts.GetSerialization());
                    xmlWriter.WriteEndElement();
                }

                //write out our new fields (only if they have data)
                if (!String.IsNullOrEmpty(this.GenName)) {
                    xmlWriter.WriteStartElement("GenName");
                    xmlWriter.WriteAttributeString("Value", this.GenName);
                    xmlWriter.WriteEndElement();
                }
                if (!String.IsNullOrEmpty(this.GenAddress)) {
                    xmlWriter.WriteStartElement("GenAddress");
                    xmlWriter.WriteAttributeString("Value", this.GenAddress);
                    xmlWriter.WriteEndElement();
                }
                if (!String.IsNullOrEmpty(this.GenCity)) {
                    xmlWriter.WriteStartElement("GenCity");
                    xmlWriter.WriteAttributeString("Value", this.GenCity);
                    xmlWriter.WriteEndElement();
                }
                if (!String.IsNullOrEmpty(this.GenState)) {
                    xmlWriter.WriteStartElement("GenState");
                    xmlWriter.WriteAttributeString("Value", this.GenState);
                    xmlWriter.WriteEndElement();
                }
                if (!String.IsNullOrEmpty(this.GenZip)) {
                    xmlWriter.WriteStartElement("GenZip");
                    xmlWriter.WriteAttributeString("Value", this.GenZip);
                    xmlWriter.WriteEndElement();
                }
                if (!String.IsNullOrEmpty(this.GenPhone)) {
                    xmlWriter.WriteStartElement("GenPhone");
                    xmlWriter.WriteAttributeString("Value", this.GenPhone);
                    xmlWriter.WriteEndElement();
                }
                if (!String.IsNullOrEmpty(this.GenCellPhone)) {
                    xmlWriter.WriteStartElement("GenCellPhone");
                    xmlWriter.WriteAttributeString("Value", this.GenCellPhone);
                    xmlWriter.WriteEndElement();
                }
                if (!String.IsNullOrEmpty(this.GenBusinessPhone)) {
                    xmlWriter.WriteStartElement("GenBusinessPhone");
                    xmlWriter.WriteAttributeString("Value", this.GenBusinessPhone);
                    xmlWriter.WriteEndElement();
                }
                if (!String.IsNullOrEmpty(this.GenFax)) {
                    xmlWriter.WriteStartElement("GenFax");
                    xmlWriter.WriteAttributeString("Value", this.GenFax);
                    xmlWriter.WriteEndElement();
                }
                if (!String.IsNullOrEmpty(this.GenEmail)) {
                    xmlWriter.WriteStartElement("GenEmail");
                    xmlWriter.WriteAttributeString("Value", this.GenEmail);
                    xmlWriter.WriteEndElement();
                }
                if (!String.IsNullOrEmpty(this.GenName2)) {
                    xmlWriter.WriteStartElement("GenName2");
                    xmlWriter.WriteAttributeString("Value", this.GenName2);
                    xmlWriter.WriteEndElement();
                }
                if (!String.IsNullOrEmpty(this.GenAddress2)) {
                    xmlWriter.WriteStartElement("GenAddress2");
                    xmlWriter.WriteAttributeString("Value", this.GenAddress2);
                    xmlWriter.WriteEndElement();
                }
                if (!String.IsNullOrEmpty(this.GenCity2)) {
                    xmlWriter.WriteStartElement("GenCity2");
                    xmlWriter.WriteAttributeString("Value", this.GenCity2);
                    xmlWriter.WriteEndElement();
                }
                if (!String.IsNullOrEmpty(this.GenState2)) {
                    xmlWriter.WriteStartElement("GenState2");
                    xmlWriter.WriteAttributeString("Value", this.GenState2);
                    xmlWriter.WriteEndElement();
                }
                if (!String.IsNullOrEmpty(this.GenZip2)) {
                    xmlWriter.WriteStartElement("GenZip2");
                    xmlWriter.WriteAttributeString("Value", this.GenZip2);
                    xmlWriter.WriteEndElement();
                }
                if (!String.IsNullOrEmpty(this.GenPhone2)) {
                    xmlWriter.WriteStartElement("GenPhone2");
                    xmlWriter.WriteAttributeString("Value", this.GenPhone2);
                    xmlWriter.WriteEndElement();
                }
                if (!String.IsNullOrEmpty(this.GenCellPhone2)) {
                    xmlWriter.WriteStartElement("GenCellPhone2");
                    xmlWriter.WriteAttributeString("Value", this.GenCellPhone2);
                    xmlWriter.WriteEndElement();
                }
                if (!String.IsNullOrEmpty(this.GenBusinessPhone2)) {
                    xmlWriter.WriteStartElement("GenBusinessPhone2");
                    xmlWriter.WriteAttributeString("Value", this.GenBusinessPhone2);
                    xmlWriter.WriteEndElement();
                }
                if (!String.IsNullOrEmpty(this.GenFax2)) {
                    xmlWriter.WriteStartElement("GenFax2");
                    xmlWriter.WriteAttributeString("Value", this.GenFax2);
                    xmlWriter.WriteEndElement();
                }
                if (!String.IsNullOrEmpty(this.GenEmail2)) {
                    xmlWriter.WriteStartElement("GenEmail2");
                    xmlWriter.WriteAttributeString("Value", this.GenEmail2);
                    xmlWriter.WriteEndElement();
                }
                if (!String.IsNullOrEmpty(this.GenSalesPerson)) {
                    xmlWriter.WriteStartElement("GenSalesPerson");
                    xmlWriter.WriteAttributeString("Value", this.GenSalesPerson);
                    xmlWriter.WriteEndElement();
                }
                if (!String.IsNullOrEmpty(this.GenShippingZone)) {
                    xmlWriter.WriteStartElement("GenShippingZone");
                    xmlWriter.WriteAttributeString("Value", this.GenShippingZone);
                    xmlWriter.WriteEndElement();
                }
                if (!String.IsNullOrEmpty(this.GenDirections)) {
                    xmlWriter.WriteStartElement("GenDirections");
                    xmlWriter.WriteAttributeString("Value", this.GenDirections);
                    xmlWriter.WriteEndElement();
                }
                if (!String.IsNullOrEmpty(this.GenLeadSource)) {
                    xmlWriter.WriteStartElement("GenLeadSource");
                    xmlWriter.WriteAttributeString("Value", this.GenLeadSource);
                    xmlWriter.WriteEndElement();
                }
                if (!String.IsNullOrEmpty(this.BillEmail)) {
                    xmlWriter.WriteStartElement("BillEmail");
                    xmlWriter.WriteAttributeString("Value", this.BillEmail);
                    xmlWriter.WriteEndElement();
                }
                if (!String.IsNullOrEmpty(this.BillAddressIntegrationID)) {
                    xmlWriter.WriteStartElement("BillAddressIntegrationID");
                    xmlWriter.WriteAttributeString("Value", this.BillAddressIntegrationID);
                    xmlWriter.WriteEndElement();
                }
                if (!String.IsNullOrEmpty(this.ShipAddressIntegrationID)) {
                    xmlWriter.WriteStartElement("ShipAddressIntegrationID");
                    xmlWriter.WriteAttributeString("Value", this.ShipAddressIntegrationID);
                    xmlWriter.WriteEndElement();
                }
                // Status is the only value in this run that is always written. It uses the enum
                // member name.
                xmlWriter.WriteStartElement("Status");
                xmlWriter.WriteAttributeString("Value", this.Status.ToString());
                xmlWriter.WriteEndElement();
                if (!String.IsNullOrEmpty(this.ContactExtraField1)) {
                    xmlWriter.WriteStartElement("ContactExtraField1");
                    xmlWriter.WriteAttributeString("Value", this.ContactExtraField1);
                    xmlWriter.WriteEndElement();
                }
                if (!String.IsNullOrEmpty(this.ContactExtraField2)) {
                    xmlWriter.WriteStartElement("ContactExtraField2");
                    xmlWriter.WriteAttributeString("Value", this.ContactExtraField2);
                    xmlWriter.WriteEndElement();
                }
                if (!String.IsNullOrEmpty(this.ContactExtraField3)) {
                    xmlWriter.WriteStartElement("ContactExtraField3");
                    xmlWriter.WriteAttributeString("Value", this.ContactExtraField3);
                    xmlWriter.WriteEndElement();
                }

                // Unlike the elements above, these preference values go as element text with no
                // Value attribute, and the loader reads them with InnerText in a second pass.
                xmlWriter.WriteStartElement("centerpointpreferences");
                xmlWriter.WriteStartElement("havepreferences");
                xmlWriter.WriteString(this.HavePreferences.ToString());
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("marginamt");
                // Floats and doubles use the invariant culture so that the decimal point does not
                // depend on the host's regional settings.
                xmlWriter.WriteString(this.MarginAmtPreference.ToString(CultureInfo.InvariantCulture));
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("marginpct");
                xmlWriter.WriteString(this.MarginPctPreference.ToString(CultureInfo.InvariantCulture));
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("tax1");
                xmlWriter.WriteString(this.Tax1Preference.ToString(CultureInfo.InvariantCulture));
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("tax2");
                xmlWriter.WriteString(this.Tax2Preference.ToString(CultureInfo.InvariantCulture));
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("freightpct");
                xmlWriter.WriteString(this.FreightPctPreference.ToString(CultureInfo.InvariantCulture));
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("freightamt");
                xmlWriter.WriteString(this.FreightAmtPreference.ToString(CultureInfo.InvariantCulture));
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("laboramt");
                xmlWriter.WriteString(this.LaborAmtPreference.ToString(CultureInfo.InvariantCulture));
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("laborpct");
                xmlWriter.WriteString(this.LaborPctPreference.ToString(CultureInfo.InvariantCulture));
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("freighttaxable");
                xmlWriter.WriteString(this.FreightTaxablePreference.ToString());
                xmlWriter.WriteEndElement();

                // The account number is written inside the preferences element, where the loader's
                // second pass also recognises it.
                xmlWriter.WriteStartElement("greatplainsaccountnumber");
                xmlWriter.WriteString(this.GreatPlainsAccountNumber.ToString());
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("labortaxable");
                xmlWriter.WriteString(this.LaborTaxablePreference.ToString());
                xmlWriter.WriteEndElement();

                // The markup type is written only when it is not the default Markup value, and
                // then as its integer text.
                if (m_iMarkupType != (int)MarkupTypes.Markup)
                {
                    xmlWriter.WriteStartElement("markuptype");
                    xmlWriter.WriteString(m_iMarkupType.ToString());
                    xmlWriter.WriteEndElement();
                }

                xmlWriter.WriteStartElement("disclaimer");
                xmlWriter.WriteString(this.DisclaimerPreference.ToString());
                xmlWriter.WriteEndElement();
                // This closes centerpointpreferences. The list elements that follow are siblings
                // under client, not children of the preferences element.
                xmlWriter.WriteEndElement();

				// The preference list is written only when it is non-empty. When
				// CheckForTranslation is set, the field is first replaced with the translated
				// list, so serializing can change which list instance this record holds. Each
				// preference then writes its own XML, inserted as is.
				if (this.alConfiguratorPreferences.Count > 0)
				{
					xmlWriter.WriteStartElement("quotepreferences");
					if (QuotingPreferences.CheckForTranslation)
					{
						this.alConfiguratorPreferences = QuotingPreferences.TranslatePreferenceList(
							this.alConfiguratorPreferences, false);
					}
					foreach (ZALDETIA.CommonLibrary.Preferences.clsPreferences oPref in this.alConfiguratorPreferences)
					{
						xmlWriter.WriteRaw(oPref.GetSerialization());
					}
					xmlWriter.WriteEndElement();
				}

				// Each discount code writes its own fragment, and an empty list writes nothing at
				// all.
				if (this.alDiscountCodes.Count > 0)
				{
					xmlWriter.WriteStartElement("discountcodes");
					foreach (ZALDETIA.CommonLibrary.NameValue.DiscountCode oPref in this.alDiscountCodes)
					{
						xmlWriter.WriteRaw(oPref.GetSerialization());
					}
					xmlWriter.WriteEndElement();
				}

                // The customer list-price codes use the same pattern under their own wrapper
                // element. The loader fills alCustomerListPriceCodes from it.
                if (this.alCustomerListPriceCodes.Count > 0)
				{
					xmlWriter.WriteStartElement("customerlistpricecodes");
					foreach (ZALDETIA.CommonLibrary.NameValue.DiscountCode oPref in this.alCustomerListPriceCodes)
					{
						xmlWriter.WriteRaw(oPref.GetSerialization());
					}
					xmlWriter.WriteEndElement();
				}

                // The Oracle numbers are written only when they are non-empty.
                if (!String.IsNullOrEmpty(OracleCustomerNumber)) {
                    xmlWriter.WriteStartElement("OracleCustomerNumber");
                    xmlWriter.WriteAttributeString("Value", this.OracleCustomerNumber);
                    xmlWriter.WriteEndElement();
                }

                if (!String.IsNullOrEmpty(OracleAccountNumber)) {
                    xmlWriter.WriteStartElement("OracleAccountNumber");
                    xmlWriter.WriteAttributeString("Value", this.OracleAccountNumber);
                    xmlWriter.WriteEndElement();
                }

                // The profile writes straight into this writer. The loader looks for an element
                // named PricingProfile and hands that node to PricingProfile.LoadSerialization.
                if (PricingProfile != null)
                {
                    PricingProfile.GetSerialization(xmlWriter, false, true);
                }

                // WebContext is written as its integer value, and only when it is not None.
                if(WebContext != WebConfiguratorContext.None)
                {
                    xmlWriter.WriteStartElement("WebContext");
                    xmlWriter.WriteAttributeString("Value", Convert.ToInt32(WebContext).ToString());
                    xmlWriter.WriteEndElement();
                }
                
				// This closes client. Flush then pushes any buffered text into the StringBuilder
				// before it is read.
				xmlWriter.WriteEndElement();

				xmlWriter.Flush();
			}

			// The builder now holds the whole document produced by the writer.
			return sXml.ToString();
		}
		
		/// <summary>
		/// Parses XML text and hands its root element to the node overload. Empty or
		/// whitespace-only text is ignored and leaves the record unchanged.
		/// </summary>
		public void LoadSerialization(string serialization)
		{
			if (!String.IsNullOrEmpty(serialization.Trim()))
			{
				XmlDocument oDoc = new XmlDocument();
				oDoc.LoadXml(serialization);
				LoadSerialization(oDoc.DocumentElement);
			}
		}
		
		/// <summary>
		/// Reads the layout written by GetSerialization into this record. Elements that are absent
		/// leave the current values untouched, so loading into a fresh instance is what brings back
		/// the defaults for values the writer left out. A malformed number, boolean, GUID or enum
		/// value throws partway through, and the values read before it stay set.
		/// </summary>
		public void LoadSerialization(System.Xml.XmlNode node)
		{

            // Numbers are parsed with the invariant culture unless the root element carries a
            // CultureInfo attribute. GetSerialization writes no attributes on client, so its own
            // output is always read with the invariant culture.
            IFormatProvider formatProvider = CultureInfo.InvariantCulture;

            if (node.Attributes != null && node.Attributes.Count > 0)
            {
                XmlNode cultureNode = node.Attributes.GetNamedItem("CultureInfo");
                if (cultureNode != null)
                {
                    // The attribute text must be a culture name that CultureInfo accepts, or the
                    // constructor throws before any child element is read.
                    formatProvider = new CultureInfo(cultureNode.Value, true);
                }
            }

            // The preference and list elements are only noted during the first pass and processed
            // after it, so these four variables hold those nodes until the loop ends.
            XmlNode pricingNode = null;
            XmlNode quoteprefsNode = null;
            XmlNode discountNode = null;
            XmlNode customerListPriceDiscountCodesNode = null;

            // Only element children are handled. Comments, whitespace and text nodes are skipped.
            foreach (XmlNode oNode in node.ChildNodes)
            {
                if (oNode.NodeType == XmlNodeType.Element)
                {
                    string sVal;
                    // The value is taken from the first attribute, whatever its name, so the Value
                    // attribute must come first. An element with no attributes gives an empty
                    // string.
                    if (oNode.Attributes.Count > 0)
                        sVal = GetAttrValue(oNode, 0);
                    else
                        sVal = String.Empty;

                    // Matching is on the exact, case-sensitive element name, and names not listed
                    // here are ignored without error.
                    switch (oNode.Name)
                    {
                        // An empty or malformed Value makes new Guid throw, which ends the load at
                        // this element.
                        case "clientid":
                            this.ClientID = new Guid(sVal);
                            break;
                        case "billaddr1":
                            this.BillAddr1 = sVal;
                            break;
                        // The account number is accepted here as a direct child of client, in
                        // addition to the copy the second pass reads from inside
                        // centerpointpreferences.
                        case "greatplainsaccountnumber":
                            m_sGreatPlainsAccountNumber = sVal;
                            break;
                        // Convert.ToInt32 is used here, while the phone parts further down use
                        // int.Parse. Both read plain digit strings such as "42".
                        case "CustAccountID":
                            m_iCustAccountID = Convert.ToInt32(sVal);
                            break;
                        case "ClientDisclaimerID":
                            m_iClientDisclaimerID = Convert.ToInt32(sVal);
                            break;
                        case "billaddr2":
                            this.BillAddr2 = sVal;
                            break;
                        case "billcity":
                            this.BillCity = sVal;
                            break;
                        case "billfax":
                            this.BillFax = sVal;
                            break;
                        case "billname":
                            this.BillName = sVal;
                            break;
                        case "billphone":
                            this.BillPhone = sVal;
                            break;
                        case "billmobilephone":
                            this.BillMobilePhone = sVal;
                            break;
                        case "billstate":
                            this.BillState = sVal;
                            break;
                        case "billzip":
                            this.BillZip = sVal;
                            break;
                        case "billcustomerinfo":
                            this.BillCustomerInfo = sVal;
                            break;
                        // bool.Parse accepts "True" or "False" in any case and throws on anything
                        // else, including "1".
                        case "billingsameasshipping":
                            this.bBillingSameAsShipping = bool.Parse(sVal);
                            break;
                        case "credithold":
                            this.m_bCreditHold = bool.Parse(sVal);
                            break;
                        case "shipaddr1":
                            this.ShipAddr1 = sVal;
                            break;
                        case "shipaddr2":
                            this.ShipAddr2 = sVal;
                            break;
                        case "shipcity":
                            this.ShipCity = sVal;
                            break;
                        case "shipfax":
                            this.ShipFax = sVal;
                            break;
                        case "shipname":
                            this.ShipName = sVal;
                            break;
                        case "shipphone":
                            this.ShipPhone = sVal;
                            break;
                        case "shipstate":
                            this.ShipState = sVal;
                            break;
                        case "shipzip":
                            this.ShipZip = sVal;
                            break;
                        case "shipcustomerinfo":
                            this.ShipCustomerInfo = sVal;
                            break;
                        case "ShipEmail":
                            this.ShipEmail = sVal;
                            break;
                        case "ShipSalutation":
                            this.ShipSalutation = sVal;
                            break;
                        case "ShipMobilePhone":
                            this.ShipMobilePhone = sVal;
                            break;
                        // The discount is parsed with the provider chosen above.
                        case "ShipDiscount":
                            this.ShipDiscount = float.Parse(sVal, formatProvider);
                            break;
                        case "ShipPaymentTerm":
                            this.ShipPaymentTerm = sVal;
                            break;
                        case "integrationid":
                            this.IntegrationID = sVal;
                            break;
                        case "bidby":
                            this.BidBy = sVal;
                            break;
                        case "jobaddress":
                            this.JobAddress = sVal;
                            break;
                        case "jobcity":
                            this.JobCity = sVal;
                            break;
                        case "jobinfo":
                            this.JobInfo = sVal;
                            break;
                        case "jobname":
                            this.JobName = sVal;
                            break;
                        case "jobphone":
                            this.JobPhone = sVal;
                            break;
                        case "jobmobilephone":
                            this.JobMobilePhone = sVal;
                            break;
                        case "jobmobilephone2":
                            this.JobMobilePhone2 = sVal;
                            break;
                        case "jobemail":
                            this.JobEmail = sVal;
                            break;
                        case "jobstate":
                            this.JobState = sVal;
                            break;
                        case "jobzip":
                            this.JobZip = sVal;
                            break;
                        // Convert.ToBoolean on a string behaves like bool.Parse, so it also needs
                        // "True" or "False".
                        case "jobshiptojobsite":
                            this.bJobShipToJobSite = Convert.ToBoolean(sVal);
                            break;
                        case "JobAddress2":
                            this.JobAddress2 = sVal;
                            break;
                        case "JobCounty":
                            this.JobCounty = sVal;
                            break;
                        case "JobCountry":
                            this.JobCountry = sVal;
                            break;
                        case "JobLot":
                            this.JobLot = sVal;
                            break;
                        case "JobBusinessPhone":
                            this.JobBusinessPhone = sVal;
                            break;
                        case "JobBusinessPhone2":
                            this.JobBusinessPhone2 = sVal;
                            break;
                        case "JobFax":
                            this.JobFax = sVal;
                            break;
                        case "JobName2":
                            this.JobName2 = sVal;
                            break;
                        case "comment":
                            this.Comment = sVal;
                            break;
                        case "lot":
                            this.Lot = sVal;
                            break;
                        case "shipcountry":
                            this.ShipCountry = sVal;
                            break;
                        case "billcountry":
                            this.BillCountry = sVal;
                            break;
                        case "shipcounty":
                            this.ShipCounty = sVal;
                            break;
                        case "billcounty":
                            this.BillCounty = sVal;
                            break;
                        // These two flags count as true only for "1", so "0", "True" or an empty
                        // value all give false.
                        case "projectsameascontact":
                            if (sVal == "1") this.ProjSameAsContact = true;
                            else this.ProjSameAsContact = false;
                            break;
                        case "usedasshipping":
                            if (sVal == "1") this.UsedAsShipping = true;
                            else this.UsedAsShipping = false;
                            break;
                        case "contactname":
                            this.ContactName = sVal;
                            break;
                        case "contactaddr1":
                            this.ContactAddr1 = sVal;
                            break;
                        case "contactaddr2":
                            this.ContactAddr2 = sVal;
                            break;
                        case "contactcity":
                            this.ContactCity = sVal;
                            break;
                        case "contactstate":
                            this.ContactState = sVal;
                            break;
                        case "contactzip":
                            this.ContactZip = sVal;
                            break;
                        case "contactcountry":
                            this.ContactCountry = sVal;
                            break;
                        case "contactcounty":
                            this.ContactCounty = sVal;
                            break;
                        case "contactfax":
                            this.ContactFax = sVal;
                            break;
                        case "contactphone":
                            this.ContactPhone = sVal;
                            break;
                        case "contactmobilephone":
                            this.ContactMobilePhone = sVal;
                            break;
                        case "contactintegrationid":
                            this.ContactIntegrationID = sVal;
                            break;
                        case "contactlot":
                            this.ContactLot = sVal;
                            break;
                        case "contactemail":
                            this.ContactEmail = sVal;
                            break;
                        case "extradatafield6":
                            m_sExtraDataField6 = sVal;
                            break;
                        case "extradatafield7":
                            m_sExtraDataField7 = sVal;
                            break;
                        case "extradatafield8":
                            m_sExtraDataField8 = sVal;
                            break;
                        case "extradatafield9":
                            m_sExtraDataField9 = sVal;
                            break;
                        case "extradatafield10":
                            m_sExtraDataField10 = sVal;
                            break;
                        case "extradatafield11":
                            m_sExtraDataField11 = sVal;
                            break;
                        case "extradatafield12":
                            m_sExtraDataField12 = sVal;
                            break;
                        case "extradatafield13":
                            m_sExtraDataField13 = sVal;
                            break;
                        case "extradatafield14":
                            m_sExtraDataField14 = sVal;
                            break;
                        case "extradatafield15":
                            m_sExtraDataField15 = sVal;
                            break;
                        case "extradatafield16":
                            m_sExtraDataField16 = sVal;
                            break;
                        case "extradatafield17":
                            m_sExtraDataField17 = sVal;
                            break;
                        case "extradatafield18":
                            m_sExtraDataField18 = sVal;
                            break;
                        case "extradatafield19":
                            m_sExtraDataField19 = sVal;
                            break;
                        case "extradatafield20":
                            m_sExtraDataField20 = sVal;
                            break;
                        case "extradatafield21":
                            m_sExtraDataField21 = sVal;
                            break;
                        case "extradatafield22":
                            m_sExtraDataField22 = sVal;
                            break;
                        case "extradatafield23":
                            m_sExtraDataField23 = sVal;
                            break;
                        case "extradatafield24":
                            m_sExtraDataField24 = sVal;
                            break;
                        case "extradatafield25":
                            m_sExtraDataField25 = sVal;
                            break;
                        // The numeric phone parts are parsed with int.Parse under the current
                        // culture, and the writer's ToString output for an int is plain digits.
                        case "ShipFaxAreaCode":
                            ShipFaxAreaCode = int.Parse(sVal);
                            break;
                        case "ShipFaxCountryCode":
                            ShipFaxCountryCode = sVal;
                            break;
                        case "ShipFaxExtension":
                            ShipFaxExtension = sVal;
                            break;
                        case "ShipFirstName":
                            ShipFirstName = sVal;
                            break;
                        case "ShipLastName":
                            ShipLastName = sVal;
                            break;
                        case "ShipPhoneNumber":
                            ShipPhoneNumber = int.Parse(sVal);
                            break;
                        case "ShipFaxNumber":
                            ShipFaxNumber = int.Parse(sVal);
                            break;
                        case "ShipPhoneAreaCode":
                            ShipPhoneAreaCode = int.Parse(sVal);
                            break;
                        case "ShipPhoneCountryCode":
                            ShipPhoneCountryCode = sVal;
                            break;
                        case "ShipPhoneExtension":
                            ShipPhoneExtension = sVal;
                            break;
                        case "BillFaxAreaCode":
                            BillFaxAreaCode = int.Parse(sVal);
                            break;
                        case "BillFaxCountryCode":
                            BillFaxCountryCode = sVal;
                            break;
                        case "BillFaxExtension":
                            BillFaxExtension = sVal;
                            break;
                        case "BillPhoneNumber":
                            BillPhoneNumber = int.Parse(sVal);
                            break;
                        case "BillFaxNumber":
                            BillFaxNumber = int.Parse(sVal);
                            break;
                        case "BillPhoneAreaCode":
                            BillPhoneAreaCode = int.Parse(sVal);
                            break;
                        case "BillPhoneCountryCode":
                            BillPhoneCountryCode = sVal;
                            break;
                        case "BillPhoneExtension":
                            BillPhoneExtension = sVal;
                            break;
                        // ParseExact requires the same fixed pattern the writer uses, so text in
                        // any other shape throws.
                        case "LastServerUpdate":
                            LastServerUpdate = DateTime.ParseExact(sVal, "yyyy-MM-dd HH:mm:ss", formatProvider);
                            break;
                        // Each child's first attribute is parsed as a GUID and appended. The list
                        // is not cleared first, so loading into a record that already holds IDs
                        // adds to them.
                        case "ClientIDs":
                            foreach (XmlNode oCli in oNode.ChildNodes) {
                                this.ClientIDs.Add(new Guid(GetAttrValue(oCli, 0)));
                            }
                            break;
                        // An existing contact object is reused and reloaded from the element's
                        // inner XML, and a new one is created only when none is attached.
                        case "CustomerContactData":
                            if (this.m_oCustContact == null)
                                this.m_oCustContact = new CustomerContact();

                            this.m_oCustContact.LoadSerialization(oNode.InnerXml);
                            break;
                        // The brand discount list parses its own inner XML into the list this
                        // record already holds.
                        case "shipbranddiscounts":
                            ShipBrandDiscounts.LoadSerialization(oNode.InnerXml);
                            break;
                        // These four nodes are stored for the second pass below.
                        case "centerpointpreferences":
                            pricingNode = oNode;
                            break;
                        case "quotepreferences":
                            quoteprefsNode = oNode;
                            break;
                        case "discountcodes":
                            discountNode = oNode;
                            break;
                        case "customerlistpricecodes":
                            customerListPriceDiscountCodesNode = oNode;
                            break;
                        case "GenName":
                            this.GenName = sVal;
                            break;
                        case "GenAddress":
                            this.GenAddress = sVal;
                            break;
                        case "GenCity":
                            this.GenCity = sVal;
                            break;
                        case "GenState":
                            this.GenState = sVal;
                            break;
                        case "GenZip":
                            this.GenZip = sVal;
                            break;
                        case "GenPhone":
                            this.GenPhone = sVal;
                            break;
                        case "GenCellPhone":
                            this.GenCellPhone = sVal;
                            break;
                        case "GenBusinessPhone":
                            this.GenBusinessPhone = sVal;
                            break;
                        case "GenFax":
                            this.GenFax = sVal;
                            break;
                        case "GenEmail":
                            this.GenEmail = sVal;
                            break;
                        case "GenName2":
                            this.GenName2 = sVal;
                            break;
                        case "GenAddress2":
                            this.GenAddress2 = sVal;
                            break;
                        case "GenCity2":
                            this.GenCity2 = sVal;
                            break;
                        case "GenState2":
                            this.GenState2 = sVal;
                            break;
                        case "GenZip2":
                            this.GenZip2 = sVal;
                            break;
                        case "GenPhone2":
                            this.GenPhone2 = sVal;
                            break;
                        case "GenCellPhone2":
                            this.GenCellPhone2 = sVal;
                            break;
                        case "GenBusinessPhone2":
                            this.GenBusinessPhone2 = sVal;
                            break;
                        case "GenFax2":
                            this.GenFax2 = sVal;
                            break;
                        case "GenEmail2":
                            this.GenEmail2 = sVal;
                            break;
                        case "GenSalesPerson":
                            this.GenSalesPerson = sVal;
                            break;
                        case "GenShippingZone":
                            this.GenShippingZone = sVal;
                            break;
                        case "GenDirections":
                            this.GenDirections = sVal;
                            break;
                        case "GenLeadSource":
                            this.GenLeadSource = sVal;
                            break;
                        case "BillEmail":
                            this.BillEmail = sVal;
                            break;
                        case "BillAddressIntegrationID":
                            this.BillAddressIntegrationID = sVal;
                            break;
                        case "ShipAddressIntegrationID":
                            this.ShipAddressIntegrationID = sVal;
                            break;
                        // Enum.Parse expects a StatusTypes member name as written by the writer
                        // and throws on an unknown name.
                        case "Status":
                            this.Status = (StatusTypes)Enum.Parse(typeof(StatusTypes), sVal);
                            break;
                        case "ContactExtraField1":
                            this.ContactExtraField1 = sVal;
                            break;
                        case "ContactExtraField2":
                            this.ContactExtraField2 = sVal;
                            break;
                        case "ContactExtraField3":
                            this.ContactExtraField3 = sVal;
                            break;
                        case "OracleCustomerNumber":
                            this.OracleCustomerNumber = sVal;
                            break;
                        case "OracleAccountNumber":
                            this.OracleAccountNumber = sVal;
                            break;
                        // Each PricingProfile element replaces any profile already attached with a
                        // new one loaded from that node.
                        case "PricingProfile":
                            PricingProfile = new PricingProfile();
                            PricingProfile.LoadSerialization(oNode);
                            break;
                        // A value that is not an integer is skipped and WebContext keeps its
                        // current value. An integer outside the enum's defined members is still
                        // cast and stored.
                        case "WebContext":
                           int iVal;
                           if (int.TryParse(sVal, out iVal))
                           {
                               WebContext = (WebConfiguratorContext)iVal;
                           }
                           break;
                    }
                }
            }

            #region pricing info
            // client pricing info
            if (pricingNode != null)
            {
                // The second pass reads the preference values from element text rather than from
                // attributes. The three lists below are processed inside this same block, so they
                // load only when a centerpointpreferences element was present.
                foreach (XmlNode oNode in pricingNode.ChildNodes)
                {
                    if (oNode.NodeType == XmlNodeType.Element)
                    {
                        // InnerText holds the value written with WriteString, for example "0.15"
                        // for a margin percentage.
                        string sVal = oNode.InnerText;
                        switch (oNode.Name)
                        {
                            case "havepreferences":
                                this.bHavePreferences = bool.Parse(sVal);
                                break;
                            case "marginamt":
                                this.fMarginAmtPreference = float.Parse(sVal, formatProvider);
                                break;
                            case "marginpct":
                                this.fMarginPctPreference = float.Parse(sVal, formatProvider);
                                break;
                            case "tax1":
                                this.dTax1Preference = double.Parse(sVal, formatProvider);
                                break;
                            case "tax2":
                                this.dTax2Preference = double.Parse(sVal, formatProvider);
                                break;
                            case "freightpct":
                                this.fFreightPctPreference = float.Parse(sVal, formatProvider);
                                break;
                            case "freightamt":
                                this.fFreightAmtPreference = float.Parse(sVal, formatProvider);
                                break;
                            case "laboramt":
                                this.fLaborAmtPreference = float.Parse(sVal, formatProvider);
                                break;
                            case "laborpct":
                                this.fLaborPctPreference = float.Parse(sVal, formatProvider);
                                break;
                            case "freighttaxable":
                                this.bFreightTaxablePreference = bool.Parse(sVal);
                                break;
                            case "labortaxable":
                                this.bLaborTaxablePreference = bool.Parse(sVal);
                                break;
                            // Present only when the writer found a non-Markup value. Without it,
                            // m_iMarkupType keeps its current value.
                            case "markuptype":
                                m_iMarkupType = int.Parse(sVal);
                                break;
                            case "disclaimer":
                                this.sDisclaimerPreference = sVal;
                                break;
                            // The same account number can arrive here and as a direct child of
                            // client. Whichever the loader handles last wins.
                            case "greatplainsaccountnumber":
                                this.GreatPlainsAccountNumber = sVal;
                                break;
                        }
                    }
                }

                // The existing list is cleared and refilled, so the loaded preferences replace
                // those already held rather than adding to them. Every child node is passed to a
                // new preference object without an element-type check.
                if (quoteprefsNode != null)
                {
                    if (alConfiguratorPreferences != null)
                        alConfiguratorPreferences.Clear();
                    else
                        alConfiguratorPreferences = new ZALDETIA.CommonLibrary.Preferences.clsPreferencesList();

                    foreach (XmlNode oNode in quoteprefsNode.ChildNodes)
                    {
                        ZALDETIA.CommonLibrary.Preferences.clsPreferences oConfigPref = new ZALDETIA.CommonLibrary.Preferences.clsPreferences();
                        oConfigPref.LoadSerialization(oNode);
                        alConfiguratorPreferences.Add(oConfigPref);
                    }
                    // With translation enabled, the list is passed through TranslatePreferenceList
                    // with true on load, where the writer passes false.
                    if (QuotingPreferences.CheckForTranslation)
                        alConfiguratorPreferences = QuotingPreferences.TranslatePreferenceList(
                            this.alConfiguratorPreferences, true);
                }

                // The discount codes are replaced the same way, one DiscountCode per child node.
                if (discountNode != null)
                {
                    if (alDiscountCodes != null)
                        alDiscountCodes.Clear();
                    else
                        alDiscountCodes = new ZALDETIA.CommonLibrary.NameValue.DiscountCodeList();

                    foreach (XmlNode oNode in discountNode.ChildNodes)
                    {
                        ZALDETIA.CommonLibrary.NameValue.DiscountCode oCode = new ZALDETIA.CommonLibrary.NameValue.DiscountCode();
                        oCode.LoadSerialization(oNode);
                        alDiscountCodes.Add(oCode);
                    }
                }

                // customer list prices
                if (customerListPriceDiscountCodesNode != null)
                {
                    // The list-price codes are cleared and refilled from their own element in the
                    // same way.
                    if (alCustomerListPriceCodes != null)
                        alCustomerListPriceCodes.Clear();
                    else
                        alCustomerListPriceCodes = new ZALDETIA.CommonLibrary.NameValue.DiscountCodeList();

                    //load the list price codes
                    foreach (XmlNode oNode in customerListPriceDiscountCodesNode.ChildNodes)
                    {
                        ZALDETIA.CommonLibrary.NameValue.DiscountCode oCode = new ZALDETIA.CommonLibrary.NameValue.DiscountCode();
                        oCode.LoadSerialization(oNode);
                        alCustomerListPriceCodes.Add(oCode);
                    }
                }
            }
            #endregion
        }

        /// <summary>
        /// Returns the value of the attribute at the given position. Callers pass 0, so the first
        /// attribute is read whatever its name.
        /// </summary>
        private string GetAttrValue(XmlNode node, int Count)
        {
            return node.Attributes.Item(Count).Value;
        }
        #endregion

        #region Binary Serialization

        /// <summary>
        /// Writes every value in a fixed order with no names or markers, so LoadBinarySerialization
        /// must read the same types in exactly the same order. Nested lists and objects write
        /// themselves into the same writer at their position. Each optional object is preceded by a
        /// boolean that says whether it follows.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            // The version tag goes first so the reader can refuse an unknown layout before reading
            // anything else.
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.Write(this.BidBy);
            writer.Write(this.BillAddr1);
            writer.Write(this.BillAddr2);
            writer.Write(this.BillCity);
            writer.Write(this.BillCountry);
            writer.Write(this.BillCounty);
            writer.Write(this.BillCustomerInfo);
            writer.Write(this.BillFax);
            writer.Write(this.BillName);
            writer.Write(this.BillPhone);
            writer.Write(this.BillMobilePhone);
            writer.Write(this.BillState);
            writer.Write(this.BillZip);
            writer.Write(this.ClientID);
            writer.Write(this.Comment);
            // The preference list serializes itself inline between Comment and the contact fields,
            // and the reader calls its load method at the same point.
            this.ConfiguratorPreferences.GetBinarySerialization(writer);
            writer.Write(this.ContactAddr1);
            writer.Write(this.ContactAddr2);
            writer.Write(this.ContactCity);
            writer.Write(this.ContactCountry);
            writer.Write(this.ContactCounty);
            writer.Write(this.ContactFax);
            writer.Write(this.ContactName);
            writer.Write(this.ContactPhone);
            writer.Write(this.ContactMobilePhone);
            writer.Write(this.ContactEmail);
            writer.Write(this.ContactIntegrationID);
            writer.Write(this.ContactState);
            writer.Write(this.ContactZip);
            writer.Write(this.ContactLot);
            // The presence flag lets the reader know whether a CustomerContact block follows.
            if (this.CustomerContact != null)
            {
                writer.Write(true);
                this.CustomerContact.GetBinarySerialization(writer);
            }
            else
                writer.Write(false);
            
            writer.Write(this.DisclaimerPreference);
            this.DiscountCodes.GetBinarySerialization(writer);
            // The float and double preferences go through WriteObject. The reader gets them back
            // with ReadObject and a cast to the exact stored type.
            writer.WriteObject(this.FreightAmtPreference);
            writer.WriteObject(this.FreightPctPreference);
            writer.Write(this.IntegrationID);
            writer.Write(this.JobAddress);
            writer.Write(this.JobAddress2);
            writer.Write(this.JobLot);
            writer.Write(this.JobCity);
            writer.Write(this.JobCountry);
            writer.Write(this.JobCounty);
            writer.Write(this.JobInfo);
            writer.Write(this.JobName);
            writer.Write(this.JobPhone);
            writer.Write(this.JobMobilePhone);
            writer.Write(this.JobMobilePhone2);
            writer.Write(this.JobEmail);
            writer.Write(this.JobState);
            writer.Write(this.JobZip);
            writer.Write(this.JobBusinessPhone);
            writer.Write(this.JobFax);
            writer.Write(this.JobName2);
            writer.Write(this.JobBusinessPhone2);
            writer.WriteObject(this.LaborAmtPreference);
            writer.WriteObject(this.LaborPctPreference);
            writer.Write(this.Lot);
            writer.WriteObject(this.MarginAmtPreference);
            writer.WriteObject(this.MarginPctPreference);
            // The markup type is written as its integer, and the reader casts it back to
            // MarkupTypes.
            writer.WriteOptimized(Convert.ToInt32(this.MarkupType));
            writer.Write(this.ShipAddr1);
            writer.Write(this.ShipAddr2);
            writer.Write(this.ShipCity);
            writer.Write(this.ShipCountry);
            writer.Write(this.ShipCounty);
            writer.Write(this.ShipCustomerInfo);
            // ShipDiscount uses a plain float write, matched by ReadSingle.
            writer.Write(this.ShipDiscount);
            writer.Write(this.ShipEmail);
            writer.Write(this.ShipFax);
            writer.Write(this.ShipMobilePhone);
            writer.Write(this.ShipName);
            writer.Write(this.ShipPaymentTerm);
            writer.Write(this.ShipPhone);
            writer.Write(this.ShipSalutation);
            writer.Write(this.ShipState);
            writer.Write(this.ShipZip);
            writer.WriteObject(this.Tax1Preference);
            writer.WriteObject(this.Tax2Preference);
            writer.Write(m_sExtraDataField6);
            writer.Write(m_sExtraDataField7);
            writer.Write(m_sExtraDataField8);
            writer.Write(m_sExtraDataField9);
            writer.Write(m_sExtraDataField10);
            writer.Write(m_sExtraDataField11);
            writer.Write(m_sExtraDataField12);
            writer.Write(m_sExtraDataField13);
            writer.Write(m_sExtraDataField14);
            writer.Write(m_sExtraDataField15);
            writer.Write(m_sExtraDataField16);
            writer.Write(m_sExtraDataField17);
            writer.Write(m_sExtraDataField18);
            writer.Write(m_sExtraDataField19);
            writer.Write(m_sExtraDataField20);
            writer.Write(m_sExtraDataField21);
            writer.Write(m_sExtraDataField22);
            writer.Write(m_sExtraDataField23);
            writer.Write(m_sExtraDataField24);
            writer.Write(m_sExtraDataField25);
            writer.Write(this.GreatPlainsAccountNumber);
            writer.WriteOptimized(Convert.ToInt32(this.CustAccountID));
            
            // The brand discounts write their own block here, between CustAccountID and
            // ClientDisclaimerID.
            ShipBrandDiscounts.GetBinarySerialization(writer);

            // Each write here is paired with a specific read: fixed-width Write of an int matches
            // ReadInt32, and WriteOptimized matches ReadOptimizedInt32. Changing the write method
            // for a field means changing its read method the same way.
            writer.Write(ClientDisclaimerID);
            writer.WriteOptimized(ShipFaxAreaCode);
            writer.Write(ShipFaxCountryCode);
            writer.Write(ShipFaxExtension);
            writer.Write(ShipFirstName);
            writer.Write(ShipLastName);
            writer.Write(ShipPhoneNumber);
            writer.Write(ShipFaxNumber);
            writer.WriteOptimized(ShipPhoneAreaCode);
            writer.Write(ShipPhoneCountryCode);
            writer.Write(ShipPhoneExtension);
            writer.WriteOptimized(BillFaxAreaCode);
            writer.Write(BillFaxCountryCode);
            writer.Write(BillFaxExtension);
            writer.Write(BillPhoneNumber);
            writer.Write(BillFaxNumber);
            writer.WriteOptimized(BillPhoneAreaCode);
            writer.Write(BillPhoneCountryCode);
            writer.Write(BillPhoneExtension);
            // LastServerUpdate is stored as a full DateTime here, unlike the XML form, which keeps
            // only whole seconds.
            writer.Write(LastServerUpdate);
            // The alternate IDs are first turned into a byte array by BaseSerializationHelper, and
            // that array is written as one value.
            writer.Write(BaseSerializationHelper.GetBinarySerialization(ClientIDs));

            // The eight boolean flags are packed into one named collection written at this point.
            // The reader rebuilds the collection and looks the flags up by the same names.
            GetBinarySerializationBitFlags().GetBinarySerialization(writer);

            writer.Write(GenName);
            writer.Write(GenAddress);
            writer.Write(GenCity);
            writer.Write(GenState);
            writer.Write(GenZip);
            writer.Write(GenPhone);
            writer.Write(GenCellPhone);
            writer.Write(GenBusinessPhone);
            writer.Write(GenFax);
            writer.Write(GenEmail);
            writer.Write(GenName2);
            writer.Write(GenAddress2);
            writer.Write(GenCity2);
            writer.Write(GenState2);
            writer.Write(GenZip2);
            writer.Write(GenPhone2);
            writer.Write(GenCellPhone2);
            writer.Write(GenBusinessPhone2);
            writer.Write(GenFax2);
            writer.Write(GenEmail2);
            writer.Write(GenSalesPerson);
            writer.Write(GenShippingZone);
            writer.Write(GenDirections);
            writer.Write(GenLeadSource);
            writer.Write(BillEmail);
            writer.Write(BillAddressIntegrationID);
            writer.Write(ShipAddressIntegrationID);
            // Status is stored by member name, so the reader needs an existing StatusTypes member
            // with that name.
            writer.Write(Status.ToString());
            writer.Write(ContactExtraField1);
            writer.Write(ContactExtraField2);
            writer.Write(ContactExtraField3);
            writer.Write(OracleCustomerNumber);
            writer.Write(OracleAccountNumber);

            // A true flag is followed by the profile's own block. A false flag means no profile,
            // and the reader then sets PricingProfile to null.
            if (PricingProfile != null)
            {
                writer.Write(true);
                PricingProfile.GetBinarySerialization(writer);
            }
            else
                writer.Write(false);
            // WebContext is the last value in the stream and is written as its integer.
            writer.WriteOptimized(Convert.ToInt32(WebContext));
                
            // The result is whatever SerializationWriter.ReturnData produces for this writer and
            // the CalledFromParent flag.
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Reads values in exactly the order GetBinarySerialization writes them. The version tag
        /// must match first. The flag for the bit collection and the flags for the optional objects
        /// decide which nested blocks are read.
        /// </summary>
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            // The tag is read as a 16-bit optimized value to match the short constant the writer
            // used.
            var iVersion = reader.ReadOptimizedInt16();

            // Any other version throws before a single field is touched, so the record keeps its
            // prior state.
            if (iVersion != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            this.BidBy = reader.ReadString();
            this.BillAddr1 = reader.ReadString();
            this.BillAddr2 = reader.ReadString();
            this.BillCity = reader.ReadString();
            this.BillCountry = reader.ReadString();
            this.BillCounty = reader.ReadString();
            this.BillCustomerInfo = reader.ReadString();
            this.BillFax = reader.ReadString();
            this.BillName = reader.ReadString();
            this.BillPhone = reader.ReadString();
            this.BillMobilePhone = reader.ReadString();
            this.BillState = reader.ReadString();
            this.BillZip = reader.ReadString();
            // ReadGuid matches the writer's Write of the ClientID GUID.
            this.ClientID = reader.ReadGuid();
            this.Comment = reader.ReadString();
            // The existing preference list instance loads its block from the stream, in the same
            // position the writer used.
            this.ConfiguratorPreferences.LoadBinarySerialization(reader);
            this.ContactAddr1 = reader.ReadString();
            this.ContactAddr2 = reader.ReadString();
            this.ContactCity = reader.ReadString();
            this.ContactCountry = reader.ReadString();
            this.ContactCounty = reader.ReadString();
            this.ContactFax = reader.ReadString();
            this.ContactName = reader.ReadString();
            this.ContactPhone = reader.ReadString();
            this.ContactMobilePhone = reader.ReadString();
            this.ContactEmail = reader.ReadString();
            this.ContactIntegrationID = reader.ReadString();
            this.ContactState = reader.ReadString();
            this.ContactZip = reader.ReadString();
            this.ContactLot = reader.ReadString();
            // When the flag is false the current CustomerContact is left as it is, whereas
            // PricingProfile further down is set to null in that case.
            if (reader.ReadBoolean())
            {
                this.CustomerContact = new CustomerContact();
                this.CustomerContact.LoadBinarySerialization(reader);
            }
            this.DisclaimerPreference = reader.ReadString();
            this.DiscountCodes.LoadBinarySerialization(reader);
            // ReadObject returns a boxed value, and unboxing must use the exact type that was
            // written. A float written here must be cast back to float, while Tax1 and Tax2 use
            // double.
            this.FreightAmtPreference = (float)reader.ReadObject();
            this.FreightPctPreference = (float)reader.ReadObject();
            this.IntegrationID = reader.ReadString();
            this.JobAddress = reader.ReadString();
            this.JobAddress2 = reader.ReadString();
            this.JobLot = reader.ReadString();
            this.JobCity = reader.ReadString();
            this.JobCountry = reader.ReadString();
            this.JobCounty = reader.ReadString();
            this.JobInfo = reader.ReadString();
            this.JobName = reader.ReadString();
            this.JobPhone = reader.ReadString();
            this.JobMobilePhone = reader.ReadString();
            this.JobMobilePhone2 = reader.ReadString();
            this.JobEmail = reader.ReadString();
            this.JobState = reader.ReadString();
            this.JobZip = reader.ReadString();
            this.JobBusinessPhone = reader.ReadString();
            this.JobFax = reader.ReadString();
            this.JobName2 = reader.ReadString();
            this.JobBusinessPhone2 = reader.ReadString();
            this.LaborAmtPreference = (float)reader.ReadObject();
            this.LaborPctPreference = (float)reader.ReadObject();
            this.Lot = reader.ReadString();
            this.MarginAmtPreference = (float)reader.ReadObject();
            this.MarginPctPreference = (float)reader.ReadObject();
            // The integer is cast to MarkupTypes without checking that it is a defined member.
            this.MarkupType = (MarkupTypes)reader.ReadOptimizedInt32();
            this.ShipAddr1 = reader.ReadString();
            this.ShipAddr2 = reader.ReadString();
            this.ShipCity = reader.ReadString();
            this.ShipCountry = reader.ReadString();
            this.ShipCounty = reader.ReadString();
            this.ShipCustomerInfo = reader.ReadString();
            this.ShipDiscount = reader.ReadSingle();
            this.ShipEmail = reader.ReadString();
            this.ShipFax = reader.ReadString();
            this.ShipMobilePhone = reader.ReadString();
            this.ShipName = reader.ReadString();
            this.ShipPaymentTerm = reader.ReadString();
            this.ShipPhone = reader.ReadString();
            this.ShipSalutation = reader.ReadString();
            this.ShipState = reader.ReadString();
            this.ShipZip = reader.ReadString();
            this.Tax1Preference = (double)reader.ReadObject();
            this.Tax2Preference = (double)reader.ReadObject();
            this.m_sExtraDataField6 = reader.ReadString();
            this.m_sExtraDataField7 = reader.ReadString();
            this.m_sExtraDataField8 = reader.ReadString();
            this.m_sExtraDataField9 = reader.ReadString();
            this.m_sExtraDataField10 = reader.ReadString();
            this.m_sExtraDataField11 = reader.ReadString();
            this.m_sExtraDataField12 = reader.ReadString();
            this.m_sExtraDataField13 = reader.ReadString();
            this.m_sExtraDataField14 = reader.ReadString();
            this.m_sExtraDataField15 = reader.ReadString();
            this.m_sExtraDataField16 = reader.ReadString();
            this.m_sExtraDataField17 = reader.ReadString();
            this.m_sExtraDataField18 = reader.ReadString();
            this.m_sExtraDataField19 = reader.ReadString();
            this.m_sExtraDataField20 = reader.ReadString();
            this.m_sExtraDataField21 = reader.ReadString();
            this.m_sExtraDataField22 = reader.ReadString();
            this.m_sExtraDataField23 = reader.ReadString();
            this.m_sExtraDataField24 = reader.ReadString();
            this.m_sExtraDataField25 = reader.ReadString();
            this.GreatPlainsAccountNumber = reader.ReadString();
            // CustAccountID was written with WriteOptimized and is read with ReadOptimizedInt32 to
            // match.
            this.CustAccountID = reader.ReadOptimizedInt32();

            ShipBrandDiscounts.LoadBinarySerialization(reader);

            // ClientDisclaimerID is read back as a fixed-width int to match the plain Write used
            // for it.
            ClientDisclaimerID = reader.ReadInt32();
            ShipFaxAreaCode = reader.ReadOptimizedInt32();
            ShipFaxCountryCode = reader.ReadString();
            ShipFaxExtension = reader.ReadString();
            ShipFirstName = reader.ReadString();
            ShipLastName = reader.ReadString();
            ShipPhoneNumber = reader.ReadInt32();
            ShipFaxNumber = reader.ReadInt32();
            ShipPhoneAreaCode = reader.ReadOptimizedInt32();
            ShipPhoneCountryCode = reader.ReadString();
            ShipPhoneExtension = reader.ReadString();
            BillFaxAreaCode = reader.ReadOptimizedInt32();
            BillFaxCountryCode = reader.ReadString();
            BillFaxExtension = reader.ReadString();
            BillPhoneNumber = reader.ReadInt32();
            BillFaxNumber = reader.ReadInt32();
            BillPhoneAreaCode = reader.ReadOptimizedInt32();
            BillPhoneCountryCode = reader.ReadString();
            BillPhoneExtension = reader.ReadString();
            LastServerUpdate = reader.ReadDateTime();
            // The helper turns the byte array back into a list, which replaces ClientIDs instead
            // of adding to it as the XML loader does.
            ClientIDs = BaseSerializationHelper.LoadBinarySerialization(reader.ReadByteArray());

            // A new bit collection reads its block from the stream.
            // ReadBinarySerializationBitFlags then copies the named flags into the properties.
            FENMEROBitContainerCollection bitCollection = new FENMEROBitContainerCollection();
            bitCollection.LoadBinarySerialization(reader);

            ReadBinarySerializationBitFlags(bitCollection);

            GenName = reader.ReadString();
            GenAddress = reader.ReadString();
            GenCity = reader.ReadString(); 
            GenState = reader.ReadString(); 
            GenZip = reader.ReadString(); 
            GenPhone = reader.ReadString(); 
            GenCellPhone = reader.ReadString(); 
            GenBusinessPhone = reader.ReadString(); 
            GenFax = reader.ReadString(); 
            GenEmail = reader.ReadString(); 
            GenName2 = reader.ReadString(); 
            GenAddress2 = reader.ReadString(); 
            GenCity2 = reader.ReadString(); 
            GenState2 = reader.ReadString(); 
            GenZip2 = reader.ReadString(); 
            GenPhone2 = reader.ReadString(); 
            GenCellPhone2 = reader.ReadString(); 
            GenBusinessPhone2 = reader.ReadString(); 
            GenFax2 = reader.ReadString(); 
            GenEmail2 = reader.ReadString(); 
            GenSalesPerson = reader.ReadString(); 
            GenShippingZone = reader.ReadString(); 
            GenDirections = reader.ReadString(); 
            GenLeadSource = reader.ReadString(); 
            BillEmail = reader.ReadString(); 
            BillAddressIntegrationID = reader.ReadString(); 
            ShipAddressIntegrationID = reader.ReadString(); 
            // Enum.Parse throws when the stored name is not a StatusTypes member, which ends the
            // read at this point.
            Status = (StatusTypes)Enum.Parse(typeof(StatusTypes), reader.ReadString()); 
            ContactExtraField1 = reader.ReadString(); 
            ContactExtraField2 = reader.ReadString();
            ContactExtraField3 = reader.ReadString();
            OracleCustomerNumber = reader.ReadString();
            OracleAccountNumber = reader.ReadString();
               
            // Reading the flag before the profile block mirrors the writer. A false flag clears
            // any profile that was attached before the load.
            if (reader.ReadBoolean())
            {
                PricingProfile = new PricingProfile();
                PricingProfile.LoadBinarySerialization(reader);
            }
            else
                PricingProfile = null;

            // The integer is cast back without a range check.
            WebContext = (WebConfiguratorContext)reader.ReadOptimizedInt32();

            // The reader is closed only for a top-level read. When CalledFromParent is true it
            // stays open for the reads that follow this record.
            if (!CalledFromParent)
                reader.Close();
        }

        /// <summary>
        /// Packs the eight boolean properties under fixed string keys. The reading side must use
        /// the same key names, so renaming a key on one side alone breaks the round trip.
        /// </summary>
        private FENMEROBitContainerCollection GetBinarySerializationBitFlags()
        {
            FENMEROBitContainerCollection bitFlags = new FENMEROBitContainerCollection();
            bitFlags["BillingSameAsShipping"] = BillingSameAsShipping;
            bitFlags["CreditHold"] = CreditHold;
            bitFlags["FreightTaxablePreference"] = FreightTaxablePreference;
            bitFlags["HavePreferences"] = HavePreferences;
            bitFlags["JobShipToJobSite"] = JobShipToJobSite;
            bitFlags["LaborTaxablePreference"] = LaborTaxablePreference;
            bitFlags["ProjSameAsContact"] = ProjSameAsContact;
            bitFlags["UsedAsShipping"] = UsedAsShipping;

            return bitFlags;
        }
        /// <summary>
        /// Copies each named flag from the collection back into its property, mirroring the keys
        /// set when the collection was built.
        /// </summary>
        private void ReadBinarySerializationBitFlags(FENMEROBitContainerCollection flags)
        {
            this.BillingSameAsShipping = flags["BillingSameAsShipping"];
            this.CreditHold = flags["CreditHold"];
            this.FreightTaxablePreference = flags["FreightTaxablePreference"];
            this.HavePreferences = flags["HavePreferences"];
            this.JobShipToJobSite = flags["JobShipToJobSite"];
            this.LaborTaxablePreference = flags["LaborTaxablePreference"];
            this.ProjSameAsContact = flags["ProjSameAsContact"];
            this.UsedAsShipping = flags["UsedAsShipping"];
        }
        #endregion

        #region ZALDETIARobotics Properties

        /// <summary>
        /// The split phone and fax values for the shipping and billing blocks. Numbers and area
        /// codes are ints that default to 0, while country codes and extensions are strings;
        /// GetFullShippingPhone and the related formatters join them into one string.
        /// </summary>
        public int ShipFaxAreaCode { get; set; }
        public string ShipFaxCountryCode { get; set; }
        public string ShipFaxExtension { get; set; }
        public string ShipFirstName { get; set; }
        public string ShipLastName { get; set; }
        public int ShipPhoneNumber { get; set; }
        public int ShipFaxNumber { get; set; }
        public int ShipPhoneAreaCode { get; set; }
        public string ShipPhoneCountryCode { get; set; }
        public string ShipPhoneExtension { get; set; }
        public int BillFaxAreaCode { get; set; }
        public string BillFaxCountryCode { get; set; }
        public string BillFaxExtension { get; set; }
        public int BillPhoneNumber { get; set; }
        public int BillFaxNumber { get; set; }
        public int BillPhoneAreaCode { get; set; }
        public string BillPhoneCountryCode { get; set; }
        public string BillPhoneExtension { get; set; }

        #endregion

        #region Client preferences properties
        /// <summary>
        /// Pass-through pricing preferences. The XML writer nests them in centerpointpreferences,
        /// the binary form writes the floats and doubles as boxed objects, and
        /// FillGeneralPricingFromProfile can overwrite them from a profile.
        /// </summary>
        public bool HavePreferences 
		{ 
			get { return bHavePreferences; } 
			set { bHavePreferences = value; } 
		}

		public float MarginAmtPreference 
		{
			get { return fMarginAmtPreference; }
			set { fMarginAmtPreference = value; }
		}

		public float MarginPctPreference 
		{
			get { return fMarginPctPreference; }
			set { fMarginPctPreference = value; }
		}

		public double Tax1Preference 
		{
			get { return dTax1Preference; }
			set { dTax1Preference = value; }
		}

		public double Tax2Preference 
		{
			get { return dTax2Preference; }
			set { dTax2Preference = value; }
		}

		public float FreightPctPreference 
		{
			get { return fFreightPctPreference; }
			set { fFreightPctPreference = value; }
		}

		public float FreightAmtPreference 
		{
			get { return fFreightAmtPreference; }
			set { fFreightAmtPreference = value; }
		}

		public float LaborAmtPreference 
		{
			get { return fLaborAmtPreference; }
			set { fLaborAmtPreference = value; }
		}

		public float LaborPctPreference 
		{
			get { return fLaborPctPreference; }
			set { fLaborPctPreference = value; }
		}

		public bool FreightTaxablePreference 
		{
			get { return bFreightTaxablePreference; }
			set { bFreightTaxablePreference = value; }
		}

		public bool LaborTaxablePreference 
		{
			get { return bLaborTaxablePreference; }
			set { bLaborTaxablePreference = value; }
		}

		public string DisclaimerPreference 
		{
			get {return sDisclaimerPreference;}
			set {sDisclaimerPreference = value;}
		}
		
		#endregion

        /// <summary>
        /// These setters accept any list, including null. The serializers read Count and enumerate
        /// these lists directly, and only the copy constructor checks CustomerListPriceCodes for
        /// null.
        /// </summary>
        public ZALDETIA.CommonLibrary.Preferences.clsPreferencesList ConfiguratorPreferences { get { return alConfiguratorPreferences; } set { alConfiguratorPreferences = value; } }
        public ZALDETIA.CommonLibrary.NameValue.DiscountCodeList DiscountCodes { get { return alDiscountCodes; } set { alDiscountCodes = value; } }
        public ZALDETIA.CommonLibrary.NameValue.DiscountCodeList CustomerListPriceCodes { get { return alCustomerListPriceCodes; } set { alCustomerListPriceCodes = value; } }

        public string ShipEmail { get { return m_sShipEmail; } set { m_sShipEmail = value; } }
        public string ShipSalutation { get { return m_sShipSalutation; } set { m_sShipSalutation = value; } }
        public string ShipMobilePhone { get { return m_sShipMobilePhone; } set { m_sShipMobilePhone = value; } }
        public float ShipDiscount { get { return m_fShipDiscount; } set { m_fShipDiscount = value; } }
        public string ShipPaymentTerm { get { return m_sShipPaymentTerm; } set { m_sShipPaymentTerm = value; } }
        public string ShipName { get { return sShipName; } set { sShipName = value; } }
        public string ShipAddr1 { get { return sShipAddr1; } set { sShipAddr1 = value; } }
        public string ShipAddr2 { get { return sShipAddr2; } set { sShipAddr2 = value; } }
        public string ShipCity { get { return sShipCity; } set { sShipCity = value; } }
        public string ShipState { get { return sShipState; } set { sShipState = value; } }
        public string ShipZip { get { return sShipZip; } set { sShipZip = value; } }
        public string ShipPhone { get { return sShipPhone; } set { sShipPhone = value; } }
        public string ShipFax { get { return sShipFax; } set { sShipFax = value; } }
        public string ShipCustomerInfo { get { return sShipCustomerInfo; } set { sShipCustomerInfo = value; } }
        /// <summary>
        /// The setter swaps the list instance. The XML loader fills whatever instance the property
        /// holds at load time.
        /// </summary>
        public NameValue.clsNamefValueList ShipBrandDiscounts { get { return m_oShipBrandDiscounts; } set { m_oShipBrandDiscounts = value; } }

        public string BillName { get { return sBillName; } set { sBillName = value; } }
        public string BillAddr1 { get { return sBillAddr1; } set { sBillAddr1 = value; } }
        public string BillAddr2 { get { return sBillAddr2; } set { sBillAddr2 = value; } }
        public string BillCity { get { return sBillCity; } set { sBillCity = value; } }
        public string BillState { get { return sBillState; } set { sBillState = value; } }
        public string BillZip { get { return sBillZip; } set { sBillZip = value; } }
        public string BillPhone { get { return sBillPhone; } set { sBillPhone = value; } }
        public string BillMobilePhone { get { return sBillMobilePhone; } set { sBillMobilePhone = value; } }
        public string BillFax { get { return sBillFax; } set { sBillFax = value; } }
        public string BillCustomerInfo { get { return sBillCustomerInfo; } set { sBillCustomerInfo = value; } }
        public string BidBy { get { return sBidBy; } set { sBidBy = value; } }

        public string JobName { get { return sJobName; } set { sJobName = value; } }
        public string JobAddress { get { return sJobAddress; } set { sJobAddress = value; } }
        public string JobCity { get { return sJobCity; } set { sJobCity = value; } }
        public string JobState { get { return sJobState; } set { sJobState = value; } }
        public string JobZip { get { return sJobZip; } set { sJobZip = value; } }
        public string JobPhone { get { return sJobPhone; } set { sJobPhone = value; } }
        public string JobMobilePhone { get { return sJobMobilePhone; } set { sJobMobilePhone = value; } }
        /// <summary>
        /// Job values added as auto-properties. They default to empty in InitObject, and XML writes
        /// most of them only when they are non-empty.
        /// </summary>
        public string JobMobilePhone2 { get; set; }
        public string JobEmail { get { return sJobEmail; } set { sJobEmail = value; } }
        
        public string JobInfo { get { return sJobInfo; } set { sJobInfo = value; } }
        public bool JobShipToJobSite { get { return bJobShipToJobSite; } set { bJobShipToJobSite = value; } }
     
        public string JobAddress2 { get { return m_sJobAddress2; } set { m_sJobAddress2 = value; } }
        public string JobCounty { get { return m_sJobCounty; } set { m_sJobCounty = value; } }
        public string JobCountry { get { return m_sJobCountry; } set { m_sJobCountry = value; } }

        public string JobBusinessPhone { get; set; }
        public string JobBusinessPhone2 { get; set; }
        public string JobFax { get; set; }
        public string JobName2 { get; set; }
        public string JobLot { get; set; }


        public string Comment { get { return sComment; } set { sComment = value; } }
        /// <summary>
        /// The setter accepts any Guid, and the XML and binary loaders set it through this
        /// property.
        /// </summary>
        public Guid ClientID { get { return gClientID; } set { gClientID = value; } }
        public string IntegrationID { get { return sIntegrationID; } set { sIntegrationID = value; } }

        public bool BillingSameAsShipping { get { return bBillingSameAsShipping; } set { bBillingSameAsShipping = value; } }
        public bool CreditHold { get { return m_bCreditHold; } set { m_bCreditHold = value; } }

        public string Lot { get { return sLot; } set { sLot = value; } }
        public string ShipCountry { get { return sShipCountry; } set { sShipCountry = value; } }
        public string BillCountry { get { return sBillCountry; } set { sBillCountry = value; } }
        public string ShipCounty { get { return sShipCounty; } set { sShipCounty = value; } }
        public string BillCounty { get { return sBillCounty; } set { sBillCounty = value; } }
        /// <summary>
        /// Both flags are plain booleans, written as "1" or "0" in XML and packed as bit flags in
        /// the binary form.
        /// </summary>
        public bool UsedAsShipping { get { return bUsedAsShipping; } set { bUsedAsShipping = value; } }
        public bool ProjSameAsContact { get { return bProjSameAsContact; } set { bProjSameAsContact = value; } }

        public string ContactName { get { return sContactName; } set { sContactName = value; } }
        public string ContactCustomerInfo { get { return sContactCustomerInfo; } set { sContactCustomerInfo = value; } }
        public string ContactAddr1 { get { return sContactAddr1; } set { sContactAddr1 = value; } }
        public string ContactAddr2 { get { return sContactAddr2; } set { sContactAddr2 = value; } }
        public string ContactCity { get { return sContactCity; } set { sContactCity = value; } }
        public string ContactZip { get { return sContactZip; } set { sContactZip = value; } }
        public string ContactState { get { return sContactState; } set { sContactState = value; } }
        public string ContactPhone { get { return sContactPhone; } set { sContactPhone = value; } }
        public string ContactMobilePhone { get { return sContactMobilePhone; } set { sContactMobilePhone = value; } }
        public string ContactEmail { get { return sContactEmail; } set { sContactEmail = value; } }
        public string ContactIntegrationID { get { return sContactIntegrationID; } set { sContactIntegrationID = value; } }
        public string ContactLot { get { return sContactLot; } set { sContactLot = value; } }
        public string ContactFax { get { return sContactFax; } set { sContactFax = value; } }
        public string ContactCountry { get { return sContactCountry; } set { sContactCountry = value; } }
        public string ContactCounty { get { return sContactCounty; } set { sContactCounty = value; } }

        /// <summary>
        /// May be null. Both serializers check for null before writing the contact.
        /// </summary>
        public CustomerContact CustomerContact { get { return m_oCustContact; } set { m_oCustContact = value; } }

        /// <summary>
        /// Enum.ToObject converts the stored int without validation, so an integer outside
        /// MarkupTypes comes back as an undefined enum value instead of an error.
        /// </summary>
        public MarkupTypes MarkupType { get { return (MarkupTypes)Enum.ToObject(typeof(MarkupTypes), this.m_iMarkupType); } set { this.m_iMarkupType = (int)value; } }

        public string GreatPlainsAccountNumber { get { return m_sGreatPlainsAccountNumber; } set { m_sGreatPlainsAccountNumber = value; } }
        public int CustAccountID { get { return m_iCustAccountID; } set { m_iCustAccountID = value; } }
        /// <summary>
        /// -1 is the default, so a value of -1 is never written to XML.
        /// </summary>
        public int ClientDisclaimerID { get { return m_iClientDisclaimerID; } set { m_iClientDisclaimerID = value; } }


        /// <summary>
        /// Pass-through properties for the generic slots numbered 6 to 25. Both serializers bypass
        /// them and use the fields directly.
        /// </summary>
        public string ExtraDataField6 { get { return m_sExtraDataField6; } set { m_sExtraDataField6 = value; } }
        public string ExtraDataField7 { get { return m_sExtraDataField7; } set { m_sExtraDataField7 = value; } }
        public string ExtraDataField8 { get { return m_sExtraDataField8; } set { m_sExtraDataField8 = value; } }
        public string ExtraDataField9 { get { return m_sExtraDataField9; } set { m_sExtraDataField9 = value; } }
        public string ExtraDataField10 { get { return m_sExtraDataField10; } set { m_sExtraDataField10 = value; } }
        public string ExtraDataField11 { get { return m_sExtraDataField11; } set { m_sExtraDataField11 = value; } }
        public string ExtraDataField12 { get { return m_sExtraDataField12; } set { m_sExtraDataField12 = value; } }
        public string ExtraDataField13 { get { return m_sExtraDataField13; } set { m_sExtraDataField13 = value; } }
        public string ExtraDataField14 { get { return m_sExtraDataField14; } set { m_sExtraDataField14 = value; } }
        public string ExtraDataField15 { get { return m_sExtraDataField15; } set { m_sExtraDataField15 = value; } }
        public string ExtraDataField16 { get { return m_sExtraDataField16; } set { m_sExtraDataField16 = value; } }
        public string ExtraDataField17 { get { return m_sExtraDataField17; } set { m_sExtraDataField17 = value; } }
        public string ExtraDataField18 { get { return m_sExtraDataField18; } set { m_sExtraDataField18 = value; } }
        public string ExtraDataField19 { get { return m_sExtraDataField19; } set { m_sExtraDataField19 = value; } }
        public string ExtraDataField20 { get { return m_sExtraDataField20; } set { m_sExtraDataField20 = value; } }
        public string ExtraDataField21 { get { return m_sExtraDataField21; } set { m_sExtraDataField21 = value; } }
        public string ExtraDataField22 { get { return m_sExtraDataField22; } set { m_sExtraDataField22 = value; } }
        public string ExtraDataField23 { get { return m_sExtraDataField23; } set { m_sExtraDataField23 = value; } }
        public string ExtraDataField24 { get { return m_sExtraDataField24; } set { m_sExtraDataField24 = value; } }
        public string ExtraDataField25 { get { return m_sExtraDataField25; } set { m_sExtraDataField25 = value; } }

        /// <summary>
        /// A byte-backed enum with explicit values, so its stored numbers stay the same even if
        /// members are reordered.
        /// </summary>
        public enum ContactAddressTypes : byte
        {
            ShipTo = 0,
            BillTo = 1,
            Statement = 2
        }

        //GP Shipping tab fields
        public string GenName { get { return m_sGenName; } set { m_sGenName = value; } }
        /// <summary>
        /// General address properties. GetSerialization writes each one only when it is non-empty,
        /// and the binary form writes all of them every time.
        /// </summary>
        public string GenAddress { get { return m_sGenAddress; } set { m_sGenAddress = value; } }
        public string GenCity { get { return m_sGenCity; } set { m_sGenCity = value; } }
        public string GenState { get { return m_sGenState; } set { m_sGenState = value; } }
        public string GenZip { get { return m_sGenZip; } set { m_sGenZip = value; } }
        public string GenPhone { get { return m_sGenPhone; } set { m_sGenPhone = value; } }
        public string GenCellPhone { get { return m_sGenCellPhone; } set { m_sGenCellPhone = value; } }
        public string GenBusinessPhone { get { return m_sGenBusinessPhone; } set { m_sGenBusinessPhone = value; } }
        public string GenFax { get { return m_sGenFax; } set { m_sGenFax = value; } }
        public string GenEmail { get { return m_sGenEmail; } set { m_sGenEmail = value; } }
        public string GenName2 { get { return m_sGenName2; } set { m_sGenName2 = value; } }
        public string GenAddress2 { get { return m_sGenAddress2; } set { m_sGenAddress2 = value; } }
        public string GenCity2 { get { return m_sGenCity2; } set { m_sGenCity2 = value; } }
        public string GenState2 { get { return m_sGenState2; } set { m_sGenState2 = value; } }
        public string GenZip2 { get { return m_sGenZip2; } set { m_sGenZip2 = value; } }
        public string GenPhone2 { get { return m_sGenPhone2; } set { m_sGenPhone2 = value; } }
        public string GenCellPhone2 { get { return m_sGenCellPhone2; } set { m_sGenCellPhone2 = value; } }
        public string GenBusinessPhone2 { get { return m_sGenBusinessPhone2; } set { m_sGenBusinessPhone2 = value; } }
        public string GenFax2 { get { return m_sGenFax2; } set { m_sGenFax2 = value; } }
        public string GenEmail2 { get { return m_sGenEmail2; } set { m_sGenEmail2 = value; } }
        public string GenSalesPerson { get { return m_sGenSalesPerson; } set { m_sGenSalesPerson = value; } }
        public string GenShippingZone { get { return m_sGenShippingZone; } set { m_sGenShippingZone = value; } }
        public string GenDirections { get { return m_sGenDirections; } set { m_sGenDirections = value; } }
        public string GenLeadSource { get { return m_sGenLeadSource; } set { m_sGenLeadSource = value; } }
        public string BillEmail { get { return m_sBillEmail; } set { m_sBillEmail = value; } }
        public string BillAddressIntegrationID { get { return m_sBillAddressIntegrationID; } set { m_sBillAddressIntegrationID = value; } }
        public string ShipAddressIntegrationID { get { return m_sShipAddressIntegrationID; } set { m_sShipAddressIntegrationID = value; } }
        /// <summary>
        /// Status defaults to Active and is stored by name in both serialized forms.
        /// </summary>
        public StatusTypes Status { get { return m_eStatus; } set { m_eStatus = value; } }
        public string ContactExtraField1 { get { return m_sContactExtraField1; } set { m_sContactExtraField1 = value; } }
        public string ContactExtraField2 { get { return m_sContactExtraField2; } set { m_sContactExtraField2 = value; } }
        public string ContactExtraField3 { get { return m_sContactExtraField3; } set { m_sContactExtraField3 = value; } }

        /// <summary>
        /// Oracle numbers are auto-properties. They are written to XML only when non-empty and are
        /// always written in the binary form.
        /// </summary>
        public string OracleCustomerNumber { get; set; }
        public string OracleAccountNumber { get; set; }

        /// <summary>
        /// A plain reference property, so assigning a profile shares that object with whoever else
        /// holds it.
        /// </summary>
        public PricingProfile PricingProfile
        {
            get { return m_oPricingProfile; }
            set { m_oPricingProfile = value; }
        }

        /// <summary>
        /// WebContext defaults to None, and None produces no XML element.
        /// </summary>
        public WebConfiguratorContext WebContext { get; set; }

        #region Pricing Profile Methods

        /// <summary>
        /// Based on the assigned pricing profile, set the general pricing preferences
        /// </summary>
        public void FillGeneralPricingFromProfile()
        {
            // Does nothing when no profile is attached. Otherwise it overwrites the ten general
            // pricing values and the markup type with those in the profile's general preference
            // group. HavePreferences and DisclaimerPreference keep their current values.
            if (PricingProfile != null)
            {
                MarginAmtPreference = PricingProfile.ProfilePreferenceGroups.GeneralPreferences.MarginAmt;
                MarginPctPreference = PricingProfile.ProfilePreferenceGroups.GeneralPreferences.MarginPct;
                Tax1Preference = PricingProfile.ProfilePreferenceGroups.GeneralPreferences.Tax1;
                Tax2Preference = PricingProfile.ProfilePreferenceGroups.GeneralPreferences.Tax2;
                FreightPctPreference = PricingProfile.ProfilePreferenceGroups.GeneralPreferences.FreightPct;
                FreightAmtPreference = PricingProfile.ProfilePreferenceGroups.GeneralPreferences.FreightAmt;
                LaborAmtPreference = PricingProfile.ProfilePreferenceGroups.GeneralPreferences.LaborAmt;
                LaborPctPreference = PricingProfile.ProfilePreferenceGroups.GeneralPreferences.LaborPct;
                FreightTaxablePreference = PricingProfile.ProfilePreferenceGroups.GeneralPreferences.FreightTaxable;
                LaborTaxablePreference = PricingProfile.ProfilePreferenceGroups.GeneralPreferences.LaborTaxable;
                // The profile's markup type replaces the stored integer through the property
                // setter.
                MarkupType = PricingProfile.MarkupType;
            }
        }
        #endregion
        #region Public Methods

        /// <summary>
        /// Copies the job site block, the comment, the Great Plains account number and JobLot from
        /// oOldStruct into this record, leaving every other value as it is. It returns this record
        /// so the call can be chained, and it reads oOldStruct directly, so a non-null argument is
        /// needed.
        /// </summary>
        public ClientsStruct UpdateJobInfoAndComment(ClientsStruct oOldStruct)
		{
			//job site info
			this.BidBy = oOldStruct.BidBy;
			this.JobAddress = oOldStruct.JobAddress;
			this.JobCity = oOldStruct.JobCity;
			this.JobInfo = oOldStruct.JobInfo;
			this.JobName = oOldStruct.JobName;
			this.JobPhone = oOldStruct.JobPhone;
            this.JobMobilePhone = oOldStruct.JobMobilePhone;
            this.JobEmail = oOldStruct.JobEmail;
            this.JobMobilePhone2 = oOldStruct.JobMobilePhone2;
			this.JobShipToJobSite = oOldStruct.JobShipToJobSite;
			this.JobState = oOldStruct.JobState;
			this.JobZip = oOldStruct.JobZip;
            this.JobBusinessPhone = oOldStruct.JobBusinessPhone;
            this.JobFax = oOldStruct.JobFax;
            this.JobName2 = oOldStruct.JobName2;
            this.JobBusinessPhone2 = oOldStruct.JobBusinessPhone2;
            this.JobAddress2 = oOldStruct.JobAddress2;
            this.JobCounty = oOldStruct.JobCounty;
            this.JobCountry = oOldStruct.JobCountry;

			//comments
			this.Comment = oOldStruct.Comment;

			//store
			this.GreatPlainsAccountNumber = oOldStruct.GreatPlainsAccountNumber;
            this.JobLot = oOldStruct.JobLot;

            // The method returns the same instance it changed, not a new copy.
            return this;
		}

        /// <summary>
        /// Overwrites the shipping block with the contact block. ContactLot goes to the
        /// shipping-side Lot and ContactCustomerInfo to ShipCustomerInfo. The split phone parts and
        /// the first and last names are not changed.
        /// </summary>
        public void ContactToShipping() {
            this.ShipName = this.ContactName;
            this.ShipAddr1 = this.ContactAddr1;
            this.ShipAddr2 = this.ContactAddr2;
            this.ShipCity = this.ContactCity;
            this.ShipState = this.ContactState;
            this.ShipZip = this.ContactZip;
            this.ShipCounty = this.ContactCounty;
            this.ShipCountry = this.ContactCountry;
            this.ShipPhone = this.ContactPhone;
            this.ShipFax = this.ContactFax;
            this.ShipMobilePhone = this.ContactMobilePhone;
            this.ShipEmail = this.ContactEmail;
            this.Lot = this.ContactLot;
            this.ShipCustomerInfo = this.ContactCustomerInfo;
        }
        /// <summary>
        /// The reverse of ContactToShipping over the same set of fields. Lot fills ContactLot and
        /// ShipCustomerInfo fills ContactCustomerInfo.
        /// </summary>
        public void ShippingToContact() {
            this.ContactName = this.ShipName;
            this.ContactAddr1 = this.ShipAddr1;
            this.ContactAddr2 = this.ShipAddr2;
            this.ContactCity = this.ShipCity;
            this.ContactState = this.ShipState;
            this.ContactZip = this.ShipZip;
            this.ContactCounty = this.ShipCounty;
            this.ContactCountry = this.ShipCountry;
            this.ContactPhone = this.ShipPhone;
            this.ContactMobilePhone = this.ShipMobilePhone;
            this.ContactEmail = this.ShipEmail;
            this.ContactFax = this.ShipFax;
            this.ContactLot = this.Lot;
            // Reading the field directly gives the same value as the ShipCustomerInfo property.
            this.ContactCustomerInfo = sShipCustomerInfo;
        }

        /// <summary>
        /// This overrides the shipping address in order to place an order
        /// </summary>
        /// <param name="oShippingClient"></param>
        public void OverrideShippingInfo(ClientsStruct oShippingClient)
        {
            // A null source blanks the shipping name, address, county, country, phone, fax, lot,
            // customer info and email. ShipMobilePhone is not reset in this branch and keeps its
            // value.
            if (oShippingClient == null)
            {
                this.ShipName = String.Empty;
                this.ShipAddr1 = String.Empty;
                this.ShipAddr2 = String.Empty;
                this.ShipCity = String.Empty;
                this.ShipState = String.Empty;
                this.ShipZip = String.Empty;
                this.ShipCounty = String.Empty;
                this.ShipCountry = String.Empty;
                this.ShipPhone = String.Empty;
                this.ShipFax = String.Empty;
                this.Lot = String.Empty;
                this.ShipCustomerInfo = String.Empty;
                this.ShipEmail = String.Empty;
                return;
            }
            // With a source record, the same fields plus ShipMobilePhone are copied from it. The
            // split phone parts and the first and last names stay as they were.
            this.ShipName = oShippingClient.ShipName;
            this.ShipAddr1 = oShippingClient.ShipAddr1;
            this.ShipAddr2 = oShippingClient.ShipAddr2;
            this.ShipCity = oShippingClient.ShipCity;
            this.ShipState = oShippingClient.ShipState;
            this.ShipZip = oShippingClient.ShipZip;
            this.ShipCounty = oShippingClient.ShipCounty;
            this.ShipCountry = oShippingClient.ShipCountry;
            this.ShipPhone = oShippingClient.ShipPhone;
            this.ShipMobilePhone = oShippingClient.ShipMobilePhone;
            this.ShipFax = oShippingClient.ShipFax;
            this.Lot = oShippingClient.Lot;
            this.ShipCustomerInfo = oShippingClient.ShipCustomerInfo;
            this.ShipEmail = oShippingClient.ShipEmail;
        }
        
        /// <summary>
        /// True when ShipName is non-null and has at least one character, including a name made
        /// only of spaces.
        /// </summary>
        public bool HaveShippingName
        {
            get
            {
                if (this.ShipName != null && this.ShipName.Length > 0)
                    return true;
                else
                    return false;
            }
        }

        /// <summary>
        /// Joins the split shipping phone parts into one display string. With country code "1",
        /// area code 123, number 4567890 and extension "22", the result is "1-123-456-7890 ext.
        /// 22". Without the country code or extension, those pieces and their separators are left
        /// out, giving "123-456-7890".
        /// </summary>
        public string GetFullShippingPhone()
        {
            string fullPhone = string.Empty;

            // A number with fewer than four digits, including the default 0, yields an empty
            // string so that the three-character split below has digits on both sides.
            if (ShipPhoneNumber.ToString().Length >= 4)
            {
                if (!string.IsNullOrEmpty(ShipPhoneCountryCode))
                    fullPhone = ShipPhoneCountryCode + "-";

                fullPhone += ShipPhoneAreaCode.ToString(); 
                // The digits are split after the third character. 4567890 becomes "456" and
                // "7890", and a four-digit 1234 becomes "123" and "4".
                fullPhone = fullPhone + "-" + ShipPhoneNumber.ToString().Substring(0, 3);
                fullPhone = fullPhone + "-" + ShipPhoneNumber.ToString().Substring(3);
                if (!string.IsNullOrEmpty(ShipPhoneExtension))
                    fullPhone = fullPhone + " ext. " + ShipPhoneExtension;
            }

            return fullPhone;
        }

        /// <summary>
        /// Formats the shipping fax parts the same way as GetFullShippingPhone. For example, area
        /// code 123 and number 4567890 with no country code or extension give "123-456-7890", and a
        /// number under four digits gives an empty string.
        /// </summary>
        public string GetFullShippingFax()
        {
            string fullFax = String.Empty;

            if (ShipFaxNumber.ToString().Length >= 4)
            {
                if (!string.IsNullOrEmpty(ShipFaxCountryCode))
                    fullFax = ShipFaxCountryCode + "-";

                fullFax += ShipFaxAreaCode.ToString(); 
                fullFax = fullFax + "-" + ShipFaxNumber.ToString().Substring(0, 3);
                fullFax = fullFax + "-" + ShipFaxNumber.ToString().Substring(3);
                if (!string.IsNullOrEmpty(ShipFaxExtension))
                    fullFax = fullFax + " ext. " + ShipFaxExtension;
            }

            return fullFax;
        }

        public string GetFullBillingPhone()
        {
            string fullPhone = string.Empty;

            if (BillPhoneNumber.ToString().Length >= 4)
            {
                if (!string.IsNullOrEmpty(BillPhoneCountryCode))
                    fullPhone = BillPhoneCountryCode + "-";

                fullPhone += BillPhoneAreaCode.ToString(); 
                fullPhone = fullPhone + "-" + BillPhoneNumber.ToString().Substring(0, 3);
                fullPhone = fullPhone + "-" + BillPhoneNumber.ToString().Substring(3);
                if (!string.IsNullOrEmpty(BillPhoneExtension))
                    fullPhone = fullPhone + " ext. " + BillPhoneExtension;
            }

            return fullPhone;
        }

        /// <summary>
        /// Billing fax formatter, with the same rules. A number under four digits, such as the
        /// default 0, returns an empty string.
        /// </summary>
        public string GetFullBillingFax()
        {
            string fullFax = string.Empty;

            if (BillFaxNumber.ToString().Length >= 4)
            {
                if (!string.IsNullOrEmpty(this.BillFaxCountryCode))
                    fullFax = BillFaxCountryCode + "-";

                fullFax += BillFaxAreaCode.ToString(); 
                fullFax = fullFax + "-" + this.BillFaxNumber.ToString().Substring(0, 3);
                fullFax = fullFax + "-" + this.BillFaxNumber.ToString().Substring(3);
                if (!string.IsNullOrEmpty(BillFaxExtension))
                    fullFax = fullFax + " ext. " + BillFaxExtension;
            }

            return fullFax;
        }

        /// <summary>
        /// True when any of the listed shipping text values is non-empty. The numeric phone and fax
        /// parts are not checked, so a record whose only shipping data is ShipPhoneNumber returns
        /// false.
        /// </summary>
        public bool HasAnyShippingData()
        {
            return !String.IsNullOrEmpty(ShipName) || !String.IsNullOrEmpty(ShipAddr1) || !String.IsNullOrEmpty(ShipAddr2) || !String.IsNullOrEmpty(ShipCity) || !String.IsNullOrEmpty(ShipCountry)
                || !String.IsNullOrEmpty(ShipCounty) || !String.IsNullOrEmpty(ShipEmail) || !String.IsNullOrEmpty(ShipFax) || !String.IsNullOrEmpty(ShipFirstName) || !String.IsNullOrEmpty(ShipLastName)
                || !String.IsNullOrEmpty(ShipMobilePhone) || !String.IsNullOrEmpty(ShipPhone) || !String.IsNullOrEmpty(ShipState) || !String.IsNullOrEmpty(ShipZip);
        }
        #endregion
    }
    #endregion
}
