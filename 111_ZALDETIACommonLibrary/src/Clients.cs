/*
 * Holds one client record and converts it to and from two stored forms: an XML string
 * (GetSerialization and the two LoadSerialization overloads) and a versioned binary stream (the
 * GetBinarySerialization and LoadBinarySerialization overrides). Nested collections such as
 * addresses, contacts, groupings and quoting preferences serialize themselves, and the client
 * splices their output into its own. The card number is encrypted with TripleDES using the class's
 * static key and IV on the way out and decrypted on the way in, so both directions must use the
 * same key bytes. The two forms do not carry the same set of fields, and each reader depends on
 * its writer's exact layout. A static helper also appends client search conditions to a SQL
 * command string.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;
using System.Xml;
using ZALDETIA.CommonLibrary.NameValue;

using System.Data.SqlClient;

using ZALDETIA.CommonLibrary.Security;
using ZALDETIA.CommonLibrary.Preferences;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
	/// <summary>
	///		Assumptions:	1. This methods assumes that the fields contained in the clients table
	///						and all derived fields from the objects which serialized to XML are
	///						following a common naming convention... The name within Parmadigm
	///						Relationship...
	/// </summary>
	public class Clients : WELLERIABinarySerialization
	{
		#region Private Variables
		/// <summary>
		/// Written first in every binary stream. LoadBinarySerialization rejects a stream whose
		/// leading number differs, so this number and the binary layout below belong together.
		/// </summary>
		private const short m_iBinarySerializeVersion = 1;
		#endregion
		#region Public Properties
		public Guid ClientID { get; set; }
		public string ClientName { get; set; }
		public string BillName { get; set; }
		public string BillTo { get; set; }
		public string BillAddress1 { get; set; }
		public string BillAddress2 { get; set; }
		public string BillAddress3 { get; set; }
		public string BillCity { get; set; }
		public string BillCounty { get; set; }
		public string BillState { get; set; }
		public string BillZip { get; set; }
		public string BillFax { get; set; }
		public string BillPhone { get; set; }
		public string BillMobilePhone { get; set; }
		public string IntegrationID { get; set; }
		public string IntegrationID2 { get; set; }
		public string IntegrationID3 { get; set; }
		public string ExtraData { get; set; }
		/// <summary>
		/// The markup limits are kept as strings and are written and read as raw text in both
		/// forms, so no number parsing or culture handling applies to them.
		/// </summary>
		public string MinMarkupPct { get; set; }
		public string MaxMarkupPct { get; set; }
		public string MinMarkupAmt { get; set; }
		public string MaxMarkupAmt { get; set; }
		public string Tax1 { get; set; }
		public string Tax2 { get; set; }
		public string SecurityXML { get; set; }
		public string Comment { get; set; }
		public string ClientTerms { get; set; }
		public bool CreditHold { get; set; }
		/// <summary>
		/// Written to XML with the invariant number format, so a limit of 1500.75 becomes the text
		/// "1500.75" whatever the machine's culture.
		/// </summary>
		public double CreditLimit { get; set; }
		public bool HasCreditLimit { get; set; }
		public int ProductionPriority { get; set; }
		public string BillCountry { get; set; }
		public string ContactName { get; set; }
		/// <summary>
		/// Status and the other enum properties are stored by their integer value in both forms, so
		/// renumbering an enum member changes how existing data loads.
		/// </summary>
		public StatusTypes Status { get; set; }
		public Guid DefaultShipAddressID { get; set; }
		public string RouteCode { get; set; }
		public string DropNumber { get; set; }
		public string ShipZone { get; set; }
		public int NeedsAttention { get; set; }
		public OrderAckTypes OrderAckType { get; set; }
		public CurrencyCodeTypes CurrencyCode { get; set; }
		public string Email { get; set; }
		public int markupType { get; set; }
		public string TaxID { get; set; }
		/// <summary>
		/// How many ExtraField1..n a client carries (the length of ExtraFields).
		/// </summary>
		public const int NumberOfExtraFields = 25;
		/// <summary>
		/// The constructor allocates 25 slots, and every serializer walks indexes 0 through 24
		/// without checking the length, so assigning a shorter array makes serialization throw
		/// IndexOutOfRangeException.
		/// </summary>
		public string[] ExtraFields { get; set; }
		public string ExtraFieldLarge { get; set; }
		public int ClientTaxCodeID { get; set; }
		public bool TaxExempt { get; set; }
		public Guid DefaultSalesRep { get; set; }
		public int FulfillmentType { get; set; }
		public string ProposalTermsConditions { get; set; }
		public string ContractTermsConditions { get; set; }
		public string ManufacturerWarranty { get; set; }
		public string ClientWarranty { get; set; }
		public double Freight { get; set; }
		public bool Installation { get; set; }
		/// <summary>
		/// ClientAddr, Preferences and ClientContacts are dereferenced by the serializers and
		/// loaders without null checks, which is why the constructor creates them; setting any of
		/// them to null makes those calls throw.
		/// </summary>
		public ClientAddressList ClientAddr { get; set; }
		/// <summary>
		/// The XML loader appends to this list rather than replacing it, while the binary loader
		/// replaces it with a freshly decoded list.
		/// </summary>
		public List<Guid> ChildClientIDs { get; set; }
		public List<int> BrandIDs { get; set; }
		public List<int> WarrantyIDs { get; set; }
		public bool PORequired { get; set; }
		public float CustomUpcharge { get; set; }
		public bool RequireQuoteVerification { get; set; }
		public DateTime FENMEROExternalClientSearchUpdate { get; set; }
		/// <summary>
		/// Starts as null. Both XML paths treat null and empty alike: they write no element, and
		/// they create a list only when the element is present.
		/// </summary>
		public GuidIntList PKVendorMappings { get; set; }
		/// <summary>
		/// Not created by the constructor; the XML loader and both binary methods create an empty
		/// list when they need one.
		/// </summary>
		public ClientGroupingList ClientGroupings { get; set; }
		public DealerClientType DealerClientType { get; set; }
		public CreditCardTypes CreditCardType { get; set; }
		public string CreditCardNumber { get; set; }
		public string CreditCardExpirationDate { get; set; }
		public string CreditCardVerificationNumber { get; set; }
		public int CurrencyID { get; set; }
		public int SalesTerritoryID { get; set; }
		public bool UseCustomerListPriceCodes { get; set; }
		public DateTime LastPricingUpdate { get; set; }
		public QuotingPreferences Preferences { get; set; }
		public double QuoteClientMarkupSetupCharge { get; set; }
		public ReleaseScreensOption ReleaseScreensOption { get; set; }
		public double CreditBalance { get; set; }
		public ClientContactList ClientContacts { get; set; }
		public bool RequiresRetention { get; set; }
		public double DefaultRetentionPct { get; set; }
		public HeldItemDeliveryMethods DefaultHeldItemDeliveryMethod { get; set; }
		public int RetentionBillDateTimespan { get; set; }
		public bool TwoStep { get; set; }
		public bool IndirectUserAssociation { get; set; }
		public string OrderIntegrationAssembly { get; set; }
		public string OrderIntegrationClass { get; set; }
		public string OrderIntegrationCaption { get; set; }
		public string RetailExtendedWarranty { get; set; }
		public bool EligibleForExtendedWarranty { get; set; }
		/// <summary>
		/// Joins name and integration ID with a spaced hyphen: ClientName "North Depot" and
		/// IntegrationID "42" give "North Depot - 42", and a null IntegrationID leaves "North Depot
		/// - ".
		/// </summary>
		public string ClientNameIntegrationID => $"{ClientName} - {IntegrationID}";
		#endregion
		#region Constructor
		/// <summary>
		/// Creates every collection the serializers use without a null check, and sizes ExtraFields
		/// to the 25 slots the serialization loops expect.
		/// </summary>
		public Clients() {
			ClientAddr = new ClientAddressList();
			ChildClientIDs = new List<Guid>();
			BrandIDs = new List<int>();
			WarrantyIDs = new List<int>();
			Preferences = new QuotingPreferences();
			ExtraFields = new string[25];
			ClientContacts = new ClientContactList();
			// Starts null rather than empty; every serializer checks for null before touching it.
			PKVendorMappings = null;
		}
		#endregion
		#region Public Methods

		/// <summary>
		///     Checks if the client in the session is the same client currently being
		///     worked on.
		/// </summary>
		/// <param name="ID">Integrationist ID of Client</param>
		/// <param name="IntegrationID">Client Based ID of Client</param>
		/// <param name="IntegrationID2">Client Based ID of Client</param>
		/// <returns>True if the correct client was found, false otherwise.</returns>
		public bool IsClient( Guid ID, string IntegrationID, string IntegrationID2 ) {
			// Matches first by ClientID. When the Guid differs, the check falls back to the
			// integration IDs, but only if the caller passes a non-empty IntegrationID. If a
			// second ID is given, both must match; if not, the first ID matches only when this
			// client has no IntegrationID2 either. For example, with a different Guid, caller IDs
			// "A" and null, and this client holding "A" and "B", the result is false. Comparisons
			// are ordinal and case-sensitive.
			bool bClient = false;
			//Check to see if this is the same client in the session.
			if( ClientID == ID ) {
				bClient = true;
			} else if( !string.IsNullOrEmpty( IntegrationID ) ) {
				if( !string.IsNullOrEmpty( IntegrationID2 ) ) {
					bClient = ((this.IntegrationID == IntegrationID) && (this.IntegrationID2 == IntegrationID2));
				} else if( string.IsNullOrEmpty( this.IntegrationID2 ) ) {
					bClient = (this.IntegrationID == IntegrationID);
				}
			}

			return bClient;
		}  //	IsClient

		/// <summary>
		/// Builds one Client element with a child per field and returns the text collected in the
		/// StringBuilder. Floating point values use the invariant culture, and dates use a fixed
		/// "yyyy-MM-dd HH:mm:ss" pattern. Element order does not matter to LoadSerialization, which
		/// finds each child by name. Some elements are written only when they hold data, and
		/// IntegrationID2, IntegrationID3, Freight, FulfillmentType, the terms and warranty texts
		/// and RetailExtendedWarranty have no element here at all.
		/// </summary>
		public string GetSerialization() {
			StringBuilder stringBuilder = new StringBuilder();
			XmlWriter writer = XmlWriter.Create( stringBuilder, XmlSettingHelper.GetSettings() );
			byte[] encryptedData;
			writer.WriteStartElement( "Client" );
			writer.WriteStartElement( "BillAddress1" ); writer.WriteString( BillAddress1 ); writer.WriteEndElement();
			writer.WriteStartElement( "BillAddress2" ); writer.WriteString( BillAddress2 ); writer.WriteEndElement();
			writer.WriteStartElement( "BillAddress3" ); writer.WriteString( BillAddress3 ); writer.WriteEndElement();
			writer.WriteStartElement( "BillCity" ); writer.WriteString( BillCity ); writer.WriteEndElement();
			writer.WriteStartElement( "BillCounty" ); writer.WriteString( BillCounty ); writer.WriteEndElement();
			writer.WriteStartElement( "BillCountry" ); writer.WriteString( BillCountry ); writer.WriteEndElement();
			writer.WriteStartElement( "BillFax" ); writer.WriteString( BillFax ); writer.WriteEndElement();
			writer.WriteStartElement( "BillName" ); writer.WriteString( BillName ); writer.WriteEndElement();
			writer.WriteStartElement( "BillPhone" ); writer.WriteString( BillPhone ); writer.WriteEndElement();
			writer.WriteStartElement( "BillMobilePhone" ); writer.WriteString( BillMobilePhone ); writer.WriteEndElement();
			writer.WriteStartElement( "BillState" ); writer.WriteString( BillState ); writer.WriteEndElement();
			writer.WriteStartElement( "BillTo" ); writer.WriteString( BillTo ); writer.WriteEndElement();
			writer.WriteStartElement( "BillZip" ); writer.WriteString( BillZip ); writer.WriteEndElement();
			// Guids are written in their default hyphenated form, which new Guid(string) parses
			// back in the loader.
			writer.WriteStartElement( "ClientID" ); writer.WriteString( ClientID.ToString() ); writer.WriteEndElement();
			writer.WriteStartElement( "ClientName" ); writer.WriteString( ClientName ); writer.WriteEndElement();
			writer.WriteStartElement( "ClientTerms" ); writer.WriteString( ClientTerms ); writer.WriteEndElement();
			writer.WriteStartElement( "Comment" ); writer.WriteString( Comment ); writer.WriteEndElement();
			writer.WriteStartElement( "ContactName" ); writer.WriteString( ContactName ); writer.WriteEndElement();
			// bool.ToString gives "True" or "False", and the loader's bool.Parse and
			// Convert.ToBoolean accept either regardless of case.
			writer.WriteStartElement( "CreditHold" ); writer.WriteString( CreditHold.ToString() ); writer.WriteEndElement();
			writer.WriteStartElement( "CreditLimit" ); writer.WriteString( CreditLimit.ToString(CultureInfo.InvariantCulture.NumberFormat) ); writer.WriteEndElement();
			writer.WriteStartElement( "HasCreditLimit" ); writer.WriteString( HasCreditLimit.ToString() ); writer.WriteEndElement();
			// Enums are written as their integer value: a CurrencyCode member with value 3 becomes
			// "3", and the loader casts the parsed number back.
			writer.WriteStartElement( "CurrencyCode" ); writer.WriteString( Convert.ToInt32( CurrencyCode ).ToString() ); writer.WriteEndElement();
			writer.WriteStartElement( "DefaultShipAddressID" ); writer.WriteString( DefaultShipAddressID.ToString() ); writer.WriteEndElement();
			writer.WriteStartElement( "DropNumber" ); writer.WriteString( DropNumber ); writer.WriteEndElement();
			writer.WriteStartElement( "Email" ); writer.WriteString( Email ); writer.WriteEndElement();
			writer.WriteStartElement( "ExtraData" ); writer.WriteString( ExtraData ); writer.WriteEndElement();
			// Writes ExtraField1 through ExtraField25 from ExtraFields[0] through ExtraFields[24];
			// each element number is one more than its array index.
			for( int iIndex = 1; iIndex <= 25; iIndex++ ) {
				writer.WriteStartElement( "ExtraField" + iIndex.ToString() ); writer.WriteString( ExtraFields[iIndex - 1] ); writer.WriteEndElement();
			}
			// Wrapped in a CDATA section so the large text keeps markup characters as they are;
			// the loader gets it back through InnerText.
			writer.WriteStartElement( "ExtraFieldLarge" ); writer.WriteCData( ExtraFieldLarge ); writer.WriteEndElement();
			writer.WriteStartElement( "Installation" ); writer.WriteString( Installation.ToString() ); writer.WriteEndElement();
			writer.WriteStartElement( "ClientTaxCodeID" ); writer.WriteString( ClientTaxCodeID.ToString() ); writer.WriteEndElement();
			writer.WriteStartElement( "TaxExempt" ); writer.WriteString( TaxExempt.ToString() ); writer.WriteEndElement();
			writer.WriteStartElement( "DefaultSalesRep" ); writer.WriteString( DefaultSalesRep.ToString() ); writer.WriteEndElement();
			writer.WriteStartElement( "IntegrationID" ); writer.WriteString( IntegrationID ); writer.WriteEndElement();
			writer.WriteStartElement( "markupType" ); writer.WriteString( markupType.ToString() ); writer.WriteEndElement();
			writer.WriteStartElement( "MaxMarkupAmt" ); writer.WriteString( MaxMarkupAmt ); writer.WriteEndElement();
			writer.WriteStartElement( "MaxMarkupPct" ); writer.WriteString( MaxMarkupPct ); writer.WriteEndElement();
			writer.WriteStartElement( "MinMarkupAmt" ); writer.WriteString( MinMarkupAmt ); writer.WriteEndElement();
			writer.WriteStartElement( "MinMarkupPct" ); writer.WriteString( MinMarkupPct ); writer.WriteEndElement();
			writer.WriteStartElement( "NeedsAttention" ); writer.WriteString( NeedsAttention.ToString() ); writer.WriteEndElement();
			writer.WriteStartElement( "OrderAckType" ); writer.WriteString( Convert.ToInt32( OrderAckType ).ToString() ); writer.WriteEndElement();
			writer.WriteStartElement( "ProductionPriority" ); writer.WriteString( ProductionPriority.ToString() ); writer.WriteEndElement();
			writer.WriteStartElement( "RouteCode" ); writer.WriteString( RouteCode ); writer.WriteEndElement();
			writer.WriteStartElement( "SecurityXML" ); writer.WriteString( SecurityXML ); writer.WriteEndElement();
			writer.WriteStartElement( "ShipZone" ); writer.WriteString( ShipZone ); writer.WriteEndElement();
			writer.WriteStartElement( "Status" ); writer.WriteString( Convert.ToInt32( Status ).ToString() ); writer.WriteEndElement();
			writer.WriteStartElement( "Tax1" ); writer.WriteString( Tax1 ); writer.WriteEndElement();
			writer.WriteStartElement( "Tax2" ); writer.WriteString( Tax2 ); writer.WriteEndElement();
			writer.WriteStartElement( "TaxID" ); writer.WriteString( TaxID ); writer.WriteEndElement();
			writer.WriteStartElement( "OrderIntegrationAssembly" ); writer.WriteString( OrderIntegrationAssembly ); writer.WriteEndElement();
			writer.WriteStartElement( "OrderIntegrationClass" ); writer.WriteString( OrderIntegrationClass ); writer.WriteEndElement();
			writer.WriteStartElement( "OrderIntegrationCaption" ); writer.WriteString( OrderIntegrationCaption ); writer.WriteEndElement();
			// WriteRaw inserts the address list's own XML as unescaped markup inside ClientAddr.
			// The loader hands that element's InnerXml back to ClientAddr.LoadSerialization, so
			// both halves must agree on that inner format.
			writer.WriteStartElement( "ClientAddr" ); writer.WriteRaw( ClientAddr.GetSerialization() ); writer.WriteEndElement();
			writer.WriteStartElement( "PORequired" ); writer.WriteString( PORequired.ToString() ); writer.WriteEndElement();
			writer.WriteStartElement( "CustomUpcharge" ); writer.WriteString( CustomUpcharge.ToString(CultureInfo.InvariantCulture.NumberFormat) ); writer.WriteEndElement();
			writer.WriteStartElement( "RequireQuoteVerification" ); writer.WriteString( RequireQuoteVerification.ToString() ); writer.WriteEndElement();
			// The fixed pattern keeps whole seconds only, so fractional seconds are lost on a
			// round trip; the loader parses with the same pattern.
			writer.WriteStartElement( "FENMEROExternalClientSearchUpdate" ); writer.WriteString( FENMEROExternalClientSearchUpdate.ToString( "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture.DateTimeFormat ) ); writer.WriteEndElement();
			writer.WriteStartElement( "DealerClientType" ); writer.WriteString( Convert.ToInt32( DealerClientType ).ToString() ); writer.WriteEndElement();
			writer.WriteStartElement( "CreditCardType" ); writer.WriteString( Convert.ToInt32( CreditCardType ).ToString() ); writer.WriteEndElement();
			// The element is always written, but it holds content only for a non-empty card
			// number, whose encrypted bytes are emitted as Base64 text.
			writer.WriteStartElement( "CreditCardNumber" );
			if( CreditCardNumber != null && CreditCardNumber.Length > 0 ) {
				encryptedData = EncryptionTripleDES.EnCrypt( CreditCardNumber, m_EncryptionKey, m_EncryptionIV );
				writer.WriteBase64( encryptedData, 0, encryptedData.GetLength( 0 ) );
			}
			writer.WriteEndElement();
			writer.WriteStartElement( "CreditCardExpirationDate" ); writer.WriteString( CreditCardExpirationDate ); writer.WriteEndElement();
			// Always written as an empty element. The loader decrypts only non-empty text, so
			// reading this output leaves CreditCardVerificationNumber as it was.
			writer.WriteStartElement( "CreditCardVerificationNumber" );
			writer.WriteEndElement();
			// The container is written even when empty. Each Guid goes in its own ChildClientID
			// element, and the loader reads every child node of the container regardless of its
			// name.
			writer.WriteStartElement( "ChildClientIDs" );
			foreach( Guid clientID in ChildClientIDs ) {
				writer.WriteStartElement( "ChildClientID" );
				writer.WriteString( clientID.ToString() );
				writer.WriteEndElement();
			}
			writer.WriteEndElement();
			// The grouping list writes its own elements straight into this writer, and only when
			// it has entries.
			if( ClientGroupings != null && ClientGroupings.Count > 0 ) {
				ClientGroupings.GetSerialization( writer );
			}
			// Omitted entirely when the list is empty; the loader treats a missing BrandIDs
			// element as no brands.
			if( BrandIDs.Count > 0 ) {
				writer.WriteStartElement( "BrandIDs" );
				foreach( int brandID in BrandIDs ) {
					writer.WriteStartElement( "BrandID" );
					writer.WriteString( brandID.ToString() );
					writer.WriteEndElement();
				}
				writer.WriteEndElement();
			}
			if( WarrantyIDs.Count > 0 ) {
				writer.WriteStartElement( "WarrantyIDs" );
				foreach( int warrantyID in WarrantyIDs ) {
					writer.WriteStartElement( "WarrantyID" );
					writer.WriteString( warrantyID.ToString() );
					writer.WriteEndElement();
				}
				writer.WriteEndElement();
			}
			writer.WriteStartElement( "CurrencyID" ); writer.WriteString( CurrencyID.ToString() ); writer.WriteEndElement();
			writer.WriteStartElement( "UseCustomerListPriceCodes" ); writer.WriteString( UseCustomerListPriceCodes.ToString() ); writer.WriteEndElement();
			writer.WriteStartElement( "LastPricingUpdate" ); writer.WriteString( LastPricingUpdate.ToString( "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture.DateTimeFormat ) ); writer.WriteEndElement();
			writer.WriteStartElement( "Preferences" ); writer.WriteRaw( Preferences.GetSerialization() ); writer.WriteEndElement();
			writer.WriteStartElement( "QuoteClientMarkupSetupCharge" ); writer.WriteString( QuoteClientMarkupSetupCharge.ToString(CultureInfo.InvariantCulture.NumberFormat) ); writer.WriteEndElement();
			writer.WriteStartElement( "SalesTerritoryID" ); writer.WriteString( SalesTerritoryID.ToString() ); writer.WriteEndElement();
			writer.WriteStartElement( "ReleaseScreensOption" ); writer.WriteString( Convert.ToInt32( ReleaseScreensOption ).ToString() ); writer.WriteEndElement();
			writer.WriteStartElement( "CreditBalance" ); writer.WriteString( CreditBalance.ToString(CultureInfo.InvariantCulture.NumberFormat) ); writer.WriteEndElement();
			writer.WriteStartElement( "ClientContacts" ); writer.WriteRaw( ClientContacts.GetSerialization() ); writer.WriteEndElement();
			// bool.ToString ignores the format provider, so this still writes "True" or "False".
			writer.WriteStartElement( "RequiresRetention" ); writer.WriteString( RequiresRetention.ToString(CultureInfo.InvariantCulture.NumberFormat) ); writer.WriteEndElement();
			writer.WriteStartElement( "DefaultRetentionPct" ); writer.WriteString( DefaultRetentionPct.ToString(CultureInfo.InvariantCulture.NumberFormat) ); writer.WriteEndElement();
			writer.WriteStartElement( "DefaultHeldItemDeliveryMethod" ); writer.WriteString( Convert.ToInt32( DefaultHeldItemDeliveryMethod ).ToString() ); writer.WriteEndElement();
			writer.WriteStartElement( "RetentionBillDateTimespan" ); writer.WriteString( RetentionBillDateTimespan.ToString(CultureInfo.InvariantCulture.NumberFormat) ); writer.WriteEndElement();

			// Written only for a non-empty list; the list fills the wrapper element itself.
			if( PKVendorMappings != null && PKVendorMappings.Count > 0 ) { 
				writer.WriteStartElement( "PKVendorMappings" );
				PKVendorMappings.GetSerialization( writer, false );
				writer.WriteEndElement(); 
			}
			// TwoStep and EligibleForExtendedWarranty are written only when true, so a false value
			// shows up as the element's absence and the loader leaves the property as it was.
			if( TwoStep ) { writer.WriteStartElement( "TwoStep" ); writer.WriteString( TwoStep.ToString() ); writer.WriteEndElement(); }
			if( EligibleForExtendedWarranty ) { writer.WriteStartElement( "EligibleForExtendedWarranty" ); writer.WriteString( EligibleForExtendedWarranty.ToString() ); writer.WriteEndElement(); }
			// Closes the Client element. Flush pushes buffered output into the StringBuilder
			// before its text is taken.
			writer.WriteEndElement();
			writer.Flush();
			writer.Close();
			return stringBuilder.ToString();
		}

		/// <summary>
		/// Parses the text and loads from its root element, so the root must be the Client element
		/// GetSerialization produced. Malformed XML makes LoadXml throw XmlException before any
		/// field changes.
		/// </summary>
		public void LoadSerialization( string serializedData ) {
			XmlDocument containerDoc = new XmlDocument();
			containerDoc.LoadXml( serializedData );
			XmlNode root = containerDoc.DocumentElement;
			this.LoadSerialization( root );
		}

		/// <summary>
		/// Reads each field by child element name. Elements read without a null check are required,
		/// and a missing one makes the InnerText access throw NullReferenceException midway,
		/// leaving the object partly updated. Absent optional elements leave the current value
		/// untouched, so loading into a used instance can keep old values. Failures from Guid,
		/// Int32 and bool parsing propagate to the caller.
		/// </summary>
		public void LoadSerialization( XmlNode rootNode ) {
			XmlNode tmpNode;
			// Numbers and dates default to the invariant culture, and an optional CultureInfo
			// attribute on the root switches the provider to the named culture. GetSerialization
			// never writes that attribute, so its own output is always read as invariant. An
			// unknown culture name makes the CultureInfo constructor throw.
			IFormatProvider iFormatProvider = CultureInfo.InvariantCulture;
			if( rootNode.Attributes != null ) {
				tmpNode = rootNode.Attributes.GetNamedItem("CultureInfo");
				if( tmpNode != null ) {
					iFormatProvider = new CultureInfo( tmpNode.Value, true );
				}
			}
			// No null check: BillAddress1 through BillCity, and BillCountry through BillZip below,
			// must be present.
			BillAddress1 = rootNode.SelectSingleNode("BillAddress1").InnerText;
			BillAddress2 = rootNode.SelectSingleNode("BillAddress2").InnerText;
			BillAddress3 = rootNode.SelectSingleNode("BillAddress3").InnerText;
			BillCity = rootNode.SelectSingleNode("BillCity").InnerText;

			// BillCounty, TaxExempt and DefaultSalesRep are optional and keep their current values
			// when absent.
			tmpNode = rootNode.SelectSingleNode("BillCounty");
			if( tmpNode != null ) { BillCounty = tmpNode.InnerText; }

			tmpNode = rootNode.SelectSingleNode("TaxExempt");
			if( tmpNode != null ) { TaxExempt = bool.Parse(tmpNode.InnerText); }

			tmpNode = rootNode.SelectSingleNode("DefaultSalesRep");
			if( tmpNode != null ) { DefaultSalesRep = new Guid(tmpNode.InnerText); }

			BillCountry = rootNode.SelectSingleNode("BillCountry").InnerText;
			BillFax = rootNode.SelectSingleNode("BillFax").InnerText;
			BillName = rootNode.SelectSingleNode("BillName").InnerText;
			BillPhone = rootNode.SelectSingleNode("BillPhone").InnerText;
			BillMobilePhone = rootNode.SelectSingleNode("BillMobilePhone").InnerText;
			BillState = rootNode.SelectSingleNode("BillState").InnerText;
			BillTo = rootNode.SelectSingleNode("BillTo").InnerText;
			BillZip = rootNode.SelectSingleNode("BillZip").InnerText;
			// Passes the inner markup that GetSerialization spliced in with WriteRaw.
			ClientAddr.LoadSerialization(rootNode.SelectSingleNode("ClientAddr").InnerXml);
			ClientID = new Guid(rootNode.SelectSingleNode("ClientID").InnerText);
			ClientName = rootNode.SelectSingleNode("ClientName").InnerText;
			ClientTerms = rootNode.SelectSingleNode("ClientTerms").InnerText;
			Comment = rootNode.SelectSingleNode("Comment").InnerText;
			ContactName = rootNode.SelectSingleNode("ContactName").InnerText;
			CreditHold = bool.Parse(rootNode.SelectSingleNode("CreditHold").InnerText);
			// Parsed with the selected provider, so the text must follow that culture's number
			// format; invariant text such as "1500.75" matches only cultures that use a period as
			// the decimal separator.
			CreditLimit = double.Parse(rootNode.SelectSingleNode("CreditLimit").InnerText, iFormatProvider);
			CurrencyCode = (CurrencyCodeTypes)(Int32.Parse(rootNode.SelectSingleNode("CurrencyCode").InnerText));
			DefaultShipAddressID = new Guid(rootNode.SelectSingleNode("DefaultShipAddressID").InnerText);
			DropNumber = rootNode.SelectSingleNode("DropNumber").InnerText;
			Email = rootNode.SelectSingleNode("Email").InnerText;
			ExtraData = rootNode.SelectSingleNode("ExtraData").InnerText;
			// Unlike the other optional fields, a missing ExtraFieldN does not keep its old value;
			// its slot is reset to an empty string.
			for( int iIndex = 1; iIndex <= 25; iIndex++ ) {
				tmpNode = rootNode.SelectSingleNode("ExtraField" + iIndex.ToString());
				ExtraFields[iIndex - 1] = (tmpNode == null) ? string.Empty : tmpNode.InnerText;
			}
			// Required: a missing or non-numeric ClientTaxCodeID throws here.
			ClientTaxCodeID = Int32.Parse(rootNode.SelectSingleNode("ClientTaxCodeID").InnerText);
			tmpNode = rootNode.SelectSingleNode("ExtraFieldLarge");
			if( tmpNode != null ) { ExtraFieldLarge = tmpNode.InnerText; }
			tmpNode = rootNode.SelectSingleNode("Installation");
			if( tmpNode != null ) { Installation = Convert.ToBoolean(tmpNode.InnerText); }
			tmpNode = rootNode.SelectSingleNode("HasCreditLimit");
			if( tmpNode != null ) { HasCreditLimit = Convert.ToBoolean(tmpNode.InnerText); }
			IntegrationID = rootNode.SelectSingleNode("IntegrationID").InnerText;
			markupType = Int32.Parse(rootNode.SelectSingleNode("markupType").InnerText);
			MaxMarkupAmt = rootNode.SelectSingleNode("MaxMarkupAmt").InnerText;
			MaxMarkupPct = rootNode.SelectSingleNode("MaxMarkupPct").InnerText;
			MinMarkupAmt = rootNode.SelectSingleNode("MinMarkupAmt").InnerText;
			MinMarkupPct = rootNode.SelectSingleNode("MinMarkupPct").InnerText;
			NeedsAttention = Int32.Parse(rootNode.SelectSingleNode("NeedsAttention").InnerText);
			OrderAckType = (OrderAckTypes)(Int32.Parse(rootNode.SelectSingleNode("OrderAckType").InnerText));
			ProductionPriority = Int32.Parse(rootNode.SelectSingleNode("ProductionPriority").InnerText);
			RouteCode = rootNode.SelectSingleNode("RouteCode").InnerText;
			SecurityXML = rootNode.SelectSingleNode("SecurityXML").InnerText;
			tmpNode = rootNode.SelectSingleNode( "OrderIntegrationAssembly" );
			if( tmpNode != null ) { OrderIntegrationAssembly = tmpNode.InnerText; }
			tmpNode = rootNode.SelectSingleNode( "OrderIntegrationClass" );
			if( tmpNode != null ) { OrderIntegrationClass = tmpNode.InnerText; }
			tmpNode = rootNode.SelectSingleNode( "OrderIntegrationCaption" );
			if( tmpNode != null ) { OrderIntegrationCaption = tmpNode.InnerText; }
			ShipZone = rootNode.SelectSingleNode("ShipZone").InnerText;
			Status = (StatusTypes)(Int32.Parse(rootNode.SelectSingleNode("Status").InnerText));
			Tax1 = rootNode.SelectSingleNode("Tax1").InnerText;
			Tax2 = rootNode.SelectSingleNode("Tax2").InnerText;
			TaxID = rootNode.SelectSingleNode("TaxID").InnerText;

			tmpNode = rootNode.SelectSingleNode("PORequired");
			if( tmpNode != null ) { PORequired = Convert.ToBoolean(tmpNode.InnerText); }

			tmpNode = rootNode.SelectSingleNode("CustomUpcharge");
			if( tmpNode != null ) { CustomUpcharge = Convert.ToSingle(tmpNode.InnerText, iFormatProvider); }

			tmpNode = rootNode.SelectSingleNode("RequireQuoteVerification");
			if( tmpNode != null ) { RequireQuoteVerification = Convert.ToBoolean(tmpNode.InnerText); }

			tmpNode = rootNode.SelectSingleNode("FENMEROExternalClientSearchUpdate");
			// ParseExact needs exactly the pattern the writer uses; text in any other layout
			// throws FormatException.
			if( tmpNode != null ) { FENMEROExternalClientSearchUpdate = DateTime.ParseExact( tmpNode.InnerText, "yyyy-MM-dd HH:mm:ss", iFormatProvider ); }

			tmpNode = rootNode.SelectSingleNode("DealerClientType");
			// Enum.Parse accepts either the integer text GetSerialization writes or a member name;
			// text matching neither throws ArgumentException.
			if( tmpNode != null ) { DealerClientType = (DealerClientType)(Enum.Parse(typeof(DealerClientType), tmpNode.InnerText)); }

			tmpNode = rootNode.SelectSingleNode("CreditCardType");
			if( tmpNode != null ) { CreditCardType = (CreditCardTypes)(Enum.Parse( typeof( CreditCardTypes ), tmpNode.InnerText )); }

			// Only non-empty text is passed to DeCrypt, with the same static key and IV the writer
			// used. An absent or empty element leaves the existing card number in place.
			tmpNode = rootNode.SelectSingleNode("CreditCardNumber");
			if( tmpNode != null && !string.IsNullOrEmpty( tmpNode.InnerText ) ) {
				CreditCardNumber = EncryptionTripleDES.DeCrypt( tmpNode.InnerText.ToString(), m_EncryptionKey, m_EncryptionIV );
			}

			tmpNode = rootNode.SelectSingleNode("CreditCardExpirationDate");
			if( tmpNode != null ) { CreditCardExpirationDate = tmpNode.InnerText; }
			tmpNode = rootNode.SelectSingleNode("CreditCardVerificationNumber");
			if( tmpNode != null && !string.IsNullOrEmpty( tmpNode.InnerText ) ) {
				CreditCardVerificationNumber = EncryptionTripleDES.DeCrypt( tmpNode.InnerText.ToString(), m_EncryptionKey, m_EncryptionIV );
			}
			tmpNode = rootNode.SelectSingleNode("CurrencyID");
			if( tmpNode != null ) { CurrencyID = Convert.ToInt32(tmpNode.InnerText); }

			tmpNode = rootNode.SelectSingleNode("UseCustomerListPriceCodes");
			if( tmpNode != null ) { UseCustomerListPriceCodes = Convert.ToBoolean(tmpNode.InnerText); }
			tmpNode = rootNode.SelectSingleNode("LastPricingUpdate");
			if( tmpNode != null ) { LastPricingUpdate = DateTime.ParseExact( tmpNode.InnerText, "yyyy-MM-dd HH:mm:ss", iFormatProvider ); }
			// Appends each child's Guid to the existing list without clearing it or checking for
			// duplicates, so loading twice into one instance doubles the entries. A child whose
			// text is not a Guid throws FormatException.
			tmpNode = rootNode.SelectSingleNode("ChildClientIDs");
			if( tmpNode != null ) {
				foreach( XmlNode childNode in tmpNode ) {
					ChildClientIDs.Add(new Guid(childNode.InnerText));
				}
			}
			// Always replaced with a new list, so groupings from an earlier load are dropped even
			// when the element is missing.
			ClientGroupings = new ClientGroupingList();
			tmpNode = rootNode.SelectSingleNode( "ClientGroupings" );
			if( tmpNode != null ) {
				ClientGroupings.LoadSerialization( tmpNode );
			}
			tmpNode = rootNode.SelectSingleNode("BrandIDs");
			if( tmpNode != null ) {
				int ID;
				foreach( XmlNode brandNode in tmpNode ) {
					// Skips children whose text is not an integer and ignores repeats, so children
					// "7", "7" and "x" add only 7. Entries already in the list before loading are
					// kept.
					if( Int32.TryParse( brandNode.InnerText, out ID ) && !BrandIDs.Contains( ID ) ) {
						BrandIDs.Add( ID );
					}
				}
			}
			tmpNode = rootNode.SelectSingleNode("WarrantyIDs");
			if( tmpNode != null ) {
				int ID;
				foreach( XmlNode warrantyNode in tmpNode ) {
					if( Int32.TryParse( warrantyNode.InnerText, out ID ) && !WarrantyIDs.Contains( ID ) ) {
						WarrantyIDs.Add( ID );
					}
				}
			}
			tmpNode = rootNode.SelectSingleNode("Preferences");
			if( tmpNode != null ) {
				Preferences.LoadSerialization( tmpNode.InnerXml );
			}
			tmpNode = rootNode.SelectSingleNode("QuoteClientMarkupSetupCharge");
			if( tmpNode != null ) { QuoteClientMarkupSetupCharge = double.Parse(tmpNode.InnerText, iFormatProvider); }
			tmpNode = rootNode.SelectSingleNode("SalesTerritoryID");
			if( tmpNode != null ) { SalesTerritoryID = Convert.ToInt32(tmpNode.InnerText); }
			tmpNode = rootNode.SelectSingleNode("ReleaseScreensOption");
			if( tmpNode != null ) { ReleaseScreensOption = (ReleaseScreensOption)(Convert.ToInt32(tmpNode.InnerText)); }
			tmpNode = rootNode.SelectSingleNode("CreditBalance");
			if( tmpNode != null ) { CreditBalance = Convert.ToDouble(tmpNode.InnerText, iFormatProvider); }

			// ClientContacts is required; a document without it throws here after most fields have
			// already been set.
			ClientContacts.LoadSerialization( rootNode.SelectSingleNode( "ClientContacts" ).InnerXml );

			tmpNode = rootNode.SelectSingleNode("RequiresRetention");
			if( tmpNode != null ) { RequiresRetention = Convert.ToBoolean(tmpNode.InnerText, iFormatProvider); }
			tmpNode = rootNode.SelectSingleNode("DefaultRetentionPct");
			if( tmpNode != null ) { DefaultRetentionPct = Convert.ToDouble(tmpNode.InnerText, iFormatProvider); }
			tmpNode = rootNode.SelectSingleNode("DefaultHeldItemDeliveryMethod");
			if( tmpNode != null ) { DefaultHeldItemDeliveryMethod = (HeldItemDeliveryMethods)Convert.ToInt32(tmpNode.InnerText, iFormatProvider); }
			tmpNode = rootNode.SelectSingleNode("RetentionBillDateTimespan");
			if( tmpNode != null ) { RetentionBillDateTimespan = Convert.ToInt32(tmpNode.InnerText, iFormatProvider); }

			// A new list is created only when the element exists; otherwise PKVendorMappings keeps
			// its current value, which is null on a fresh instance.
			tmpNode = rootNode.SelectSingleNode("PKVendorMappings");
			if( tmpNode != null ) {
				PKVendorMappings = new GuidIntList();
				PKVendorMappings.LoadSerialization( tmpNode );
			}
			tmpNode = rootNode.SelectSingleNode("TwoStep");
			if( tmpNode != null ) { TwoStep = Convert.ToBoolean( tmpNode.InnerText ); }

			tmpNode = rootNode.SelectSingleNode("EligibleForExtendedWarranty");
			if( tmpNode != null ) { EligibleForExtendedWarranty = Convert.ToBoolean( tmpNode.InnerText ); }
		} //LoadSerialization

		/// <summary>
		/// Writes the version number and then every field in a fixed order, which
		/// LoadBinarySerialization reads back one for one. The two methods form a single format, so
		/// adding, removing or reordering a field on one side only misaligns every value after it.
		/// Each write is paired with a matching read: WriteOptimized with the ReadOptimized calls,
		/// and plain Write with ReadInt32, ReadString and the like. Unlike the XML form, this
		/// layout carries IntegrationID2, IntegrationID3, Freight, FulfillmentType and the warranty
		/// and terms texts.
		/// </summary>
		protected override byte[] GetBinarySerialization( SerializationWriter writer, bool CalledFromParent ) {

			writer.WriteOptimized( m_iBinarySerializeVersion );
			writer.Write( BillAddress1 );
			writer.Write( BillAddress2 );
			writer.Write( BillAddress3 );
			writer.Write( BillCity );
			writer.Write( BillCountry );
			writer.Write( BillCounty );
			writer.Write( BillFax );
			writer.Write( BillName );
			writer.Write( BillPhone );
			writer.Write( BillMobilePhone );
			writer.Write( BillState );
			writer.Write( BillTo );
			writer.Write( BillZip );
			// The helper turns each list into a byte array, which is written as an array; the
			// loader reads it with ReadByteArray before decoding.
			writer.Write( BaseSerializationHelper.GetBinarySerialization( ChildClientIDs ) );
			writer.Write( BaseSerializationHelper.GetIntBinarySerialization( BrandIDs, true ) );
			writer.Write( BaseSerializationHelper.GetIntBinarySerialization( WarrantyIDs, true ) );
			// Assigning an empty list here changes the object as a side effect of serializing, and
			// it means the loader always finds a grouping block to read.
			if( ClientGroupings == null ) { ClientGroupings = new ClientGroupingList( 0 ); }
			ClientGroupings.GetBinarySerialization( writer );
			// Nested objects write into the same writer at this exact point, so their own layouts
			// become part of this one.
			ClientAddr.GetBinarySerialization( writer );
			writer.Write( ClientID );
			writer.Write( ClientName );
			writer.WriteOptimized( ClientTaxCodeID );
			writer.Write( ClientTerms );
			writer.Write( ClientWarranty );
			writer.Write( Comment );
			writer.Write( ContactName );
			writer.Write( ContractTermsConditions );
			writer.Write( CreditHold );
			writer.Write( CreditLimit );
			writer.WriteOptimized( Convert.ToInt32( CurrencyCode ) );
			writer.Write( CustomUpcharge );
			writer.Write( DefaultSalesRep );
			writer.Write( DefaultShipAddressID );
			writer.Write( DropNumber );
			writer.Write( Email );
			writer.Write( ExtraData );
			// Always exactly 25 strings, matching the loader's fixed loop.
			for( int index = 0; index < 25; index++ ) {
				writer.Write( ExtraFields[index] );
			}
			writer.Write( ExtraFieldLarge );
			writer.Write( Freight );
			writer.WriteOptimized( FulfillmentType );
			writer.Write( HasCreditLimit );
			writer.Write( Installation );
			writer.Write( IntegrationID );
			writer.Write( IntegrationID2 );
			writer.Write( IntegrationID3 );
			writer.Write( ManufacturerWarranty );
			writer.WriteOptimized( markupType );
			writer.Write( MaxMarkupAmt );
			writer.Write( MaxMarkupPct );
			writer.Write( MinMarkupAmt );
			writer.Write( MinMarkupPct );
			writer.WriteOptimized( NeedsAttention );
			writer.WriteOptimized( Convert.ToInt32( OrderAckType ) );
			writer.Write( PORequired );
			// Written with plain Write, so the loader must use ReadInt32 for it rather than the
			// optimized reader used for neighbouring ints.
			writer.Write( ProductionPriority );
			writer.Write( ProposalTermsConditions );
			writer.Write( RequireQuoteVerification );
			writer.Write( RouteCode );
			writer.Write( SecurityXML );
			writer.Write( ShipZone );
			writer.WriteOptimized( Convert.ToInt32( Status ) );
			writer.Write( Tax1 );
			writer.Write( Tax2 );
			writer.Write( TaxExempt );
			writer.Write( TaxID );
			writer.Write( FENMEROExternalClientSearchUpdate );
			writer.WriteOptimized( Convert.ToInt32( DealerClientType ) );
			writer.WriteOptimized( Convert.ToInt32( CreditCardType ) );
			// An empty byte array stands for no card number; the loader turns a zero-length array
			// back into an empty string, not null.
			if( CreditCardNumber != null && CreditCardNumber.Length > 0 ) {
				writer.Write( EncryptionTripleDES.EnCrypt( CreditCardNumber, m_EncryptionKey, m_EncryptionIV ) );
			} else {
				writer.Write( new byte[0] );
			}
			writer.Write( CreditCardExpirationDate );
			// Fills the verification-number slot in the layout; the loader reads this empty array
			// and sets the number to an empty string.
			writer.Write( new byte[0] );
			writer.Write( CurrencyID );
			writer.Write( UseCustomerListPriceCodes );
			writer.Write( LastPricingUpdate );
			Preferences.GetBinarySerialization( writer );
			writer.Write( QuoteClientMarkupSetupCharge );
			writer.Write( SalesTerritoryID );
			writer.Write( Convert.ToInt32( ReleaseScreensOption ) );
			writer.Write( CreditBalance );
			writer.Write( RequiresRetention );
			writer.Write( DefaultRetentionPct );
			writer.WriteOptimized( (int)DefaultHeldItemDeliveryMethod );
			writer.WriteOptimized( RetentionBillDateTimespan );
			ClientContacts.GetBinarySerialization( writer );
			writer.Write( OrderIntegrationAssembly );
			writer.Write( OrderIntegrationCaption );
			writer.Write( OrderIntegrationClass );
			writer.Write( RetailExtendedWarranty );

			// These two come last in the layout, and the loader reads them in this same order.
			writer.Write(EligibleForExtendedWarranty);

			writer.Write(TwoStep);

			if (PKVendorMappings != null && PKVendorMappings.Count > 0)
			{
				throw new NotImplementedException("Binary serialization has not been implemented for PKVendorMappings");
			}
			// Returns whatever SerializationWriter.ReturnData produces for this writer and the
			// CalledFromParent flag.
			return SerializationWriter.ReturnData( writer, CalledFromParent );
		} //GetBinarySerialization

		/// <summary>
		/// Reads fields in exactly the order GetBinarySerialization wrote them. A version mismatch
		/// is caught before any field changes, but a stream that ends early or is misaligned fails
		/// midway and leaves the object partly overwritten.
		/// </summary>
		protected override void LoadBinarySerialization( SerializationReader reader, bool CalledFromParent ) {
			// The version was written with WriteOptimized from a short, so it is read back as an
			// optimized Int16; any value other than m_iBinarySerializeVersion throws.
			if( reader.ReadOptimizedInt16() != m_iBinarySerializeVersion ) {
				throw new Exception( SerializationReader.GetVersionMismatchMessage() );
			}

			BillAddress1 = reader.ReadString();
			BillAddress2 = reader.ReadString();
			BillAddress3 = reader.ReadString();
			BillCity = reader.ReadString();
			BillCountry = reader.ReadString();
			BillCounty = reader.ReadString();
			BillFax = reader.ReadString();
			BillName = reader.ReadString();
			BillPhone = reader.ReadString();
			BillMobilePhone = reader.ReadString();
			BillState = reader.ReadString();
			BillTo = reader.ReadString();
			BillZip = reader.ReadString();
			// The three lists are replaced by newly decoded ones, unlike the XML loader, which
			// appends.
			ChildClientIDs = BaseSerializationHelper.LoadBinarySerialization( reader.ReadByteArray() );
			BrandIDs = BaseSerializationHelper.LoadIntBinarySerialization( reader.ReadByteArray(), true );
			WarrantyIDs = BaseSerializationHelper.LoadIntBinarySerialization( reader.ReadByteArray(), true );
			// Created only when missing, so an existing grouping list is reloaded in place by its
			// own LoadBinarySerialization.
			if( ClientGroupings == null ) { ClientGroupings = new ClientGroupingList(); }
			ClientGroupings.LoadBinarySerialization( reader );
			ClientAddr.LoadBinarySerialization( reader );
			ClientID = reader.ReadGuid();
			ClientName = reader.ReadString();
			ClientTaxCodeID = reader.ReadOptimizedInt32();
			ClientTerms = reader.ReadString();
			ClientWarranty = reader.ReadString();
			Comment = reader.ReadString();
			ContactName = reader.ReadString();
			ContractTermsConditions = reader.ReadString();
			CreditHold = reader.ReadBoolean();
			CreditLimit = reader.ReadDouble();
			CurrencyCode = (CurrencyCodeTypes)reader.ReadOptimizedInt32();
			CustomUpcharge = reader.ReadSingle();
			DefaultSalesRep = reader.ReadGuid();
			DefaultShipAddressID = reader.ReadGuid();
			DropNumber = reader.ReadString();
			Email = reader.ReadString();
			ExtraData = reader.ReadString();
			for( int index = 0; index < 25; index++ ) {
				ExtraFields[index] = reader.ReadString();
			}
			ExtraFieldLarge = reader.ReadString();
			Freight = reader.ReadDouble();
			FulfillmentType = reader.ReadOptimizedInt32();
			HasCreditLimit = reader.ReadBoolean();
			Installation = reader.ReadBoolean();
			IntegrationID = reader.ReadString();
			IntegrationID2 = reader.ReadString();
			IntegrationID3 = reader.ReadString();
			ManufacturerWarranty = reader.ReadString();
			markupType = reader.ReadOptimizedInt32();
			MaxMarkupAmt = reader.ReadString();
			MaxMarkupPct = reader.ReadString();
			MinMarkupAmt = reader.ReadString();
			MinMarkupPct = reader.ReadString();
			NeedsAttention = reader.ReadOptimizedInt32();
			OrderAckType = (OrderAckTypes)reader.ReadOptimizedInt32();
			PORequired = reader.ReadBoolean();
			ProductionPriority = reader.ReadInt32();
			ProposalTermsConditions = reader.ReadString();
			RequireQuoteVerification = reader.ReadBoolean();
			RouteCode = reader.ReadString();
			SecurityXML = reader.ReadString();
			ShipZone = reader.ReadString();
			Status = (StatusTypes)reader.ReadOptimizedInt32();
			Tax1 = reader.ReadString();
			Tax2 = reader.ReadString();
			TaxExempt = reader.ReadBoolean();
			TaxID = reader.ReadString();
			FENMEROExternalClientSearchUpdate = reader.ReadDateTime();
			DealerClientType = (DealerClientType)reader.ReadOptimizedInt32();
			CreditCardType = (CreditCardTypes)reader.ReadOptimizedInt32();

			// A zero-length array means no card was stored and gives an empty string; otherwise
			// the bytes are decrypted with the static key and IV.
			byte[] encryptedInfo = reader.ReadByteArray();
			if( encryptedInfo.Length > 0 ) {
				CreditCardNumber = EncryptionTripleDES.DeCrypt( encryptedInfo, m_EncryptionKey, m_EncryptionIV );
			} else {
				CreditCardNumber = "";
			}
			CreditCardExpirationDate = reader.ReadString();
			// The verification slot follows the same rule. The writer always stores an empty array
			// here, so this yields an empty string for streams it produced.
			encryptedInfo = reader.ReadByteArray();
			if( encryptedInfo.Length > 0 ) {
				CreditCardVerificationNumber = EncryptionTripleDES.DeCrypt( encryptedInfo, m_EncryptionKey, m_EncryptionIV );
			} else {
				CreditCardVerificationNumber = "";
			}
			CurrencyID = reader.ReadInt32();
			UseCustomerListPriceCodes = reader.ReadBoolean();
			LastPricingUpdate = reader.ReadDateTime();
			Preferences.LoadBinarySerialization( reader );
			QuoteClientMarkupSetupCharge = reader.ReadDouble();
			SalesTerritoryID = reader.ReadInt32();
			// Read with ReadInt32 because the writer used plain Write for this value, not
			// WriteOptimized.
			ReleaseScreensOption = (ReleaseScreensOption)(reader.ReadInt32());
			CreditBalance = reader.ReadDouble();
			RequiresRetention = reader.ReadBoolean();
			DefaultRetentionPct = reader.ReadDouble();
			DefaultHeldItemDeliveryMethod = (HeldItemDeliveryMethods)reader.ReadOptimizedInt32();
			RetentionBillDateTimespan = reader.ReadOptimizedInt32();
			ClientContacts.LoadBinarySerialization( reader );
			OrderIntegrationAssembly = reader.ReadString();
			OrderIntegrationCaption = reader.ReadString();
			OrderIntegrationClass = reader.ReadString();
			RetailExtendedWarranty = reader.ReadString();
			EligibleForExtendedWarranty = reader.ReadBoolean();
			TwoStep = reader.ReadBoolean();

			if( !CalledFromParent ) { reader.Close(); } //Streams need to be closed to prevent a memory/hard-drive resource leak.
		} //LoadBinarySerialization

		#endregion

		#region Static Methods

		/// <summary>
		/// 	The search will add the following key words to the WHERE clause.
		///		WHERE.
		///		AND.
		///		()
		/// </summary>
		/// <param name="cmdString">Base command</param>
		/// <param name="searchFields">Searchable fields</param>
		/// <param name="bWhereAdded">Boolean stating if the word WHERE has been added already</param>
		/// <returns></returns>
		public static void GetWhereCondition( ref string cmdString, SqlSearchList searchFields, ref bool bWhereAdded, bool bSearchShipAddresses, DataProviderType providerType ) {
			// Appends one condition per search field. The first condition gets WHERE unless the
			// caller has already set bWhereAdded, later ones get AND, and bWhereAdded is left true
			// so the caller can keep appending. An empty search list leaves both ref arguments
			// unchanged. Field names are inserted as given, prefixed with the Clients table.
			foreach( SqlSearch field in searchFields ) {
				if( !bWhereAdded ) {
					cmdString += " WHERE";
					bWhereAdded = true;
				} else {
					cmdString += " AND";
				}

				// Numeric fields are parsed as invariant doubles and written back in the
				// round-trip "R" format, so field Qty with search text "12.50" gives "Clients.Qty
				// = 12.5". Text that does not parse becomes a comparison with NULL.
				if( field.FieldType == typeof( int ) || field.FieldType == typeof( float ) || field.FieldType == typeof( double ) ) {
					double number;
					string numericSearch = double.TryParse( field.Search, NumberStyles.Float, CultureInfo.InvariantCulture, out number ) ? number.ToString( "R", CultureInfo.InvariantCulture ) : "NULL";
					cmdString += " Clients." + field.FieldName + " = " + numericSearch + " ";
				} else if (field.FieldType == typeof( Guid )) {
					// A parsable Guid is compared for equality using the provider-specific Guid
					// literal from SQLHelper; any other text falls back to a LIKE pattern.
					if( Guid.TryParse( field.Search, out Guid Id )) {
						cmdString += " Clients." + field.FieldName + " = " + SQLHelper.GetGuidSyntax(providerType, Id) + " ";
					} else {
						cmdString += " Clients." + field.FieldName + " LIKE '" + SearchString( field.Search ) + "' ";
					}
				} else if( bSearchShipAddresses && field.FieldName.ToUpper() == "CLIENTNAME" ) {
					cmdString += " (Clients.ClientName LIKE '" +
						SearchString( field.Search ) +
						"' OR ClientsShipAddresses.Name LIKE '" +
						SearchString( field.Search ) + "') ";
				} else {
					// Every other field becomes a LIKE comparison, so text without wildcards
					// matches the whole value: "Smith" matches only "Smith", while "Smi*" matches
					// any value starting with "Smi".
					cmdString += " Clients." + field.FieldName + " LIKE '" + SearchString( field.Search ) + "' ";
				} //if the field type is an int
			} //foreach
		} //GetWhereCondition

		/// <summary>
		/// Prepares search text for a quoted LIKE pattern. Single quotes are doubled so they stay
		/// inside the literal, and the asterisk wildcard becomes the SQL percent sign, so "O'Br*"
		/// becomes "O''Br%". A null input is returned as null, which string concatenation in the
		/// caller turns into an empty pattern.
		/// </summary>
		private static string SearchString( string input ) {
			string output = input;

			if( input != null ) {
				output = input.Replace( "'", "''" );
				output = output.Replace( "*", "%" );
			}

			return output;
		} //SearchString
		#endregion

		#region m_EncryptionKey
		// Placeholder key; supply the deployment's own key.
		static private byte[] m_EncryptionKey = new byte[]
		           	{   1 , 2 , 3 , 4 , 5 , 6 , 7, 8 , 
						9 , 10 , 11 , 12 , 13 , 14 , 15, 16, 
						17 , 18 , 19 , 20 , 21 , 22 , 23, 24 };
		#endregion
		#region m_EncryptionIV
		// Placeholder IV; supply the deployment's own IV.
		static private byte[] m_EncryptionIV = new byte[]
		           					{   24 , 23 , 22 , 21 , 20 , 19 , 18, 17, 
											16 , 15 , 14 , 13 , 12 , 11 , 10, 9, 
											8 , 7 , 6 , 5 , 4 , 3 , 2, 1 };

		#endregion
	} // public class Clients
} // namespace ZALDETIA.CommonLibrary
