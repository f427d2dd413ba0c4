/*
 * Exposes the stored state of a quotation line item as properties, most of them tagged with a
 * DealerXMLExport attribute that carries a label string. Money setters round to two decimals when
 * clsQuotation.RoundPricesBeforeStoring is true, and percentage setters round to
 * clsQuotation.PercentRoundingPrecision unless it is -1. Both static switches are read at
 * assignment time, so changing them later leaves values already stored as they were. Line items
 * nest through LineItems, and a few members walk that tree recursively: the control-message check,
 * the lead-time maximum and the room propagation.
 */
using System;
using System.Data.SqlClient;
using System.Runtime.InteropServices;



namespace ZALDETIA.CommonLibrary.Quotation
{
	public partial class clsLineItem : WELLERIABinarySerialization, IPriceFields, ILeadTimeObject
	{
		public string BOMXML { get { return m_sBOMXML; } set { m_sBOMXML = value; } }

        /// <summary>
        /// With rounding on, the value is rounded to two decimals away from zero before storing, so
        /// 12.125 is stored as 12.13 and -12.125 as -12.13; with rounding off it is stored as
        /// given.
        /// </summary>
        public double DealerQuotePrice 
        { 
            get { return m_dDealerQuotePrice; }
            set
            {
                if (clsQuotation.RoundPricesBeforeStoring == true) { m_dDealerQuotePrice = Math.Round(value, 2, MidpointRounding.AwayFromZero); }
                else { m_dDealerQuotePrice = value; }
            }
        }

        /// <summary>
        /// Uses the same two-decimal, away-from-zero rounding rule as DealerQuotePrice.
        /// </summary>
        public double  CustomerListPriceService 
        {
            get { return m_dCustomerListPriceService; }
            set
            {
                if (clsQuotation.RoundPricesBeforeStoring == true) { m_dCustomerListPriceService = Math.Round(value, 2, MidpointRounding.AwayFromZero); }
                else { m_dCustomerListPriceService = value; }
            }
        }

        /// <summary>
        /// These lock flags are plain storage: none of the price setters in this class check them
        /// before writing.
        /// </summary>
        public bool DealerQuotePriceLocked { get { return m_bDealerQuotePriceLocked; } set { m_bDealerQuotePriceLocked = value; } }
        public bool CustomerListPriceLocked{get{return m_bCustomerListPriceLocked;}set{m_bCustomerListPriceLocked=value;}}
        public bool DealerPriceLocked{get{return m_bDealerPriceLocked;}set{m_bDealerPriceLocked=value;}}
		public bool CustomerPriceLocked{get{return m_bCustomerPriceLocked;}set{m_bCustomerPriceLocked=value;}}
		public bool ManufacturerPricingLocked{get{return m_bManufacturerPricingLocked;}set{m_bManufacturerPricingLocked=value;}}
		/// <summary>
		/// Always sets ManufacturerPricingLocked. With LockAll true it also gives DealerPriceLocked
		/// and CustomerPriceLocked the same value. With LockAll false those two keep their current
		/// values, so passing false does not unlock them. DealerQuotePriceLocked and
		/// CustomerListPriceLocked are never touched here.
		/// </summary>
		public void SetManufacturingPriceLocked(bool locked, bool LockAll)  
		{ 
			ManufacturerPricingLocked = locked;
			if(LockAll)
			{
				DealerPriceLocked = locked;
				CustomerPriceLocked = locked;
			}
		}
		public string SpecialOrderAttachementFileName 
		{ 
			get{ return sSpecialOrderAttachementFileName; } 
			// Names longer than 100 characters keep only their first 100, so a 120-character name
			// loses its last 20. Null and shorter names are stored unchanged.
			set{ if (value != null && value.Length > 100) sSpecialOrderAttachementFileName = value.Substring(0, 100);else sSpecialOrderAttachementFileName = value;} 
		}
		/// <summary>
		/// Unlike the single file name, these names are not truncated. The setter stores the array
		/// reference itself, so later edits to the caller's array show through this property.
		/// </summary>
		public string[] SpecialOrderAttachmentFileNameMulti 
		{ 
			get{ return sSpecialOrderAttachmentFileNameMulti; } 
			set{  sSpecialOrderAttachmentFileNameMulti = value;} 
		}
		public bool ShowInPOView { get { return m_bShowInPOView; } set { m_bShowInPOView = value; } }
		/// <summary>
		/// Both attachment setters keep the caller's array reference rather than a copy.
		/// </summary>
		public byte[] SpecialOrderAttachmentData{get{return btSpecialOrderAttachmentData;}set{btSpecialOrderAttachmentData=value;}}
		public byte[][] SpecialOrderAttachmentDataMulti{get{return btSpecialOrderAttachmentDataMulti;}set{btSpecialOrderAttachmentDataMulti=value;}}
		public bool SpecialOrderApprovalSaved{get{return m_bSpecialOrderApprovalSaved;}set{m_bSpecialOrderApprovalSaved=value;}}
		public bool OnceSpecialOrderApproved{get{return m_bOnceApprovedSpecialOrder;}set{m_bOnceApprovedSpecialOrder=value;}}
		/// <summary>
		/// Stored as given; no check is made against known values here.
		/// </summary>
		public Guid PriceChangeType { get{ return m_gPriceChangeType; } set{m_gPriceChangeType = value;} }

		#region IPriceFields members

		/// <summary>
		/// HasLineItemControlMessages treats null and an empty string alike, as no message.
		/// </summary>
		[DealerXMLExport(false,false,false,"")]
		public string LineItemControlErrorMessage { get {return m_sLineItemControlErrorMessage; } set { m_sLineItemControlErrorMessage = value; } }

		[DealerXMLExport(false,false,false,"")]
		public bool MarginPreferencesSet{get{return bMarginPreferencesSet;}set{bMarginPreferencesSet=value;}}

		#endregion

		#region Defined Serialized Fields

		#region Hash Code

		[DealerXMLExport(false, false, false, "")]
		public bool UnitDrawingSerialize {get {return m_bUnitDrawingSerialize;} set { m_bUnitDrawingSerialize = value;}}
		/// <summary>
		/// The hash code and its check digit are stored independently; neither setter validates one
		/// against the other.
		/// </summary>
		[DealerXMLExport(true,false,true,"Unit Drawing Hash Code")]
		public string UnitDrawingHashCode { get { return m_sUnitDrawingHashCode; } set { m_sUnitDrawingHashCode=value; } }
		[DealerXMLExport(true,false,true,"Unit Drawing Hash Code Check Digit")]
		public int UnitDrawingHashCheckDigit { get { return m_iUnitDrawingHashCheckDigit; } set { m_iUnitDrawingHashCheckDigit=value; } }

		#endregion

		public bool HasLineItemControlMessages 
		{
			// Returns true at once if this item has a non-empty message. Otherwise it recurses
			// depth-first into each child and stops at the first child whose subtree reports a
			// message. An item with no children and no message gives false.
			get
			{
				if(LineItemControlErrorMessage != null && LineItemControlErrorMessage.Length > 0)
				{
					return true;
				}
				else
				{
					bool ret = false;
					foreach(clsLineItem xLI in LineItems)
					{
						ret = xLI.HasLineItemControlMessages;
						// Breaking here matters because ret is overwritten on each pass; without
						// the break a later child with no messages would turn an earlier true back
						// into false.
						if(ret == true)break;
					}
					return ret;
				}
			}
		}


		#region Serialized raw taxes

		/// <summary>
		/// These three tax-type settings are stored as given and are not tied to DealerFreight,
		/// DealerMisc or DealerHandling by any setter here.
		/// </summary>
		[DealerXMLExport(true, false, true, "Dealer Freight Taxable")]
		public TaxCalculationTypes DealerFreightTaxable { get { return m_eDealerFreightTaxable; } set { m_eDealerFreightTaxable = value; } }
		[DealerXMLExport(true, false, true, "Dealer Misc Taxable")]
		public TaxCalculationTypes DealerMiscTaxable { get { return m_eDealerMiscTaxable; } set { m_eDealerMiscTaxable = value; } }
		[DealerXMLExport(true, false, true, "Dealer Handling Taxable")]
		public TaxCalculationTypes DealerHandlingTaxable { get { return m_eDealerHandlingTaxable; } set { m_eDealerHandlingTaxable = value; } }
		#endregion
		#endregion		

		[DealerXMLExport(true, false, true, "Task ID")]
        public int TaskID
        {
            get { return m_iTaskID; }
            set { m_iTaskID = value; }
        }

        /// <summary>
        /// Assigns the room to this item and then recursively to every descendant reached through
        /// m_alLineItems, so a whole subtree ends up with the same value.
        /// </summary>
        public void SetAllRoom(string RoomValue)
        {
            sRoom = RoomValue;
            foreach (clsLineItem xLI in this.m_alLineItems )
            {
                xLI.SetAllRoom(RoomValue);
            }
        }
		#region serialized vars

		[DealerXMLExport(true, false, true, "Line Number")]
		public int Number
        {
            get { return iNumber; }
            // The first assignment always raises m_bForceHashCodeChange, even when the value
            // equals the current one. After that, only a different value raises it: with iNumber
            // at 3, setting 3 again leaves the flag alone, while setting 4 raises it. The flag is
            // only ever set here, never cleared.
            set
            {
                if (value != iNumber || m_bNumberHasNotBeenSet == true) m_bForceHashCodeChange = true;
                m_bNumberHasNotBeenSet = false;
                iNumber = value;
            }
        }
        /// <summary>
        /// Setting Number changes neither OrigNumber nor SaveToServerOrigNumber, and changing these
        /// does not raise the hash-change flag.
        /// </summary>
        [DealerXMLExport(false, false, true, "")]
        public int OrigNumber { get { return iOrigNumber; } set { iOrigNumber = value; } }

        [DealerXMLExport(false, false, true, "")]
        public int SaveToServerOrigNumber { get { return iSaveToServerOrigNumber; } set { iSaveToServerOrigNumber = value; } }

        [DealerXMLExport(true,false,true,"Description")]
        public string Description { get { return sDescription; } set { sDescription = value; } }

		[DealerXMLExport(true,false,true,"Lead-Time")]
		public int LeadTime { get { return iLeadTime; } set { iLeadTime = value; } }

		[DealerXMLExport(true, false, true, "Purchasing Lead-Time")]
		public int PurchasingLeadTime { get { return iPurchasingLeadTime; } set { iPurchasingLeadTime = value; } }

		/// <summary>
		/// Read-only; the value comes from LeadTimeStatic.GetEffectiveLeadTime applied to LeadTime
		/// and PurchasingLeadTime, and nothing is cached.
		/// </summary>
		[DealerXMLExport(false, false, false, "")]
		public int LeadTimeDisplay 
		{
			get 
			{
				int Ret;
				Ret = LeadTimeStatic.GetEffectiveLeadTime(LeadTime, PurchasingLeadTime);
				return Ret;
			}
		}

		public int LeadTimeWithChildren
		{
			// Takes the largest LeadTimeDisplay in this item's subtree. For example, with an own
			// value of 10 and children whose subtrees yield 14 and 7, it returns 14. An item with
			// no children returns its own LeadTimeDisplay.
			get
			{
				int maxLeadTime = LeadTimeDisplay;
				foreach(clsLineItem xLI in LineItems)
				{
					int childLeadTime = xLI.LeadTimeWithChildren;
					if(childLeadTime > maxLeadTime) maxLeadTime = childLeadTime;
				}
				return maxLeadTime;
			}
		}

		/// <summary>
		/// Percentage rounding: -1 stores the value unrounded; any other precision is passed to
		/// Math.Round as the digit count, which must lie between 0 and 15 or Math.Round throws. The
		/// float is widened to double, rounded, then cast back, so the stored float is the nearest
		/// float to the rounded value.
		/// </summary>
		[DealerXMLExport(true,false,true,"Labor Bucket Percentage")]
		public float LaborBucketPct { get { return fLaborBucketPct; } set { if (clsQuotation.PercentRoundingPrecision != -1) fLaborBucketPct = (float)Math.Round(value, clsQuotation.PercentRoundingPrecision, MidpointRounding.AwayFromZero); else fLaborBucketPct = value; } }
		/// <summary>
		/// Money amount; it follows the two-decimal rule and is stored apart from LaborBucketPct,
		/// so setting one does not recompute the other.
		/// </summary>
		[DealerXMLExport(true,false,true,"Labor Bucket Amount")]
		public double LaborBucketAmt { get { return dLaborBucketAmt; } set { if (clsQuotation.RoundPricesBeforeStoring == true) dLaborBucketAmt = Math.Round(value, 2, MidpointRounding.AwayFromZero); else dLaborBucketAmt = value; } }
		
        [DealerXMLExport(true,false,true,"Labor Taxable")]
        public bool LaborTaxable { get { return bLaborTaxable; } set { bLaborTaxable = value; } }
        
		[DealerXMLExport(true,false,true,"Freight Taxable")]
        public bool FreightTaxable { get { return bFreightTaxable; } set { bFreightTaxable = value; } }

		/// <summary>
		/// Held apart from CustomerPrice; assigning CustomerPrice leaves this original value as it
		/// was.
		/// </summary>
		[DealerXMLExport(false,false,false,"Original Customer Price")]
		public double OriginalCustomerPrice { get{ return m_dOriginalCustomerPrice; } set { if (clsQuotation.RoundPricesBeforeStoring == true) m_dOriginalCustomerPrice = Math.Round(value, 2, MidpointRounding.AwayFromZero); else m_dOriginalCustomerPrice = value; } }
		[DealerXMLExport(true,false,true,"Customer Price")]
		public double CustomerPrice { get { return dCustomerPrice; } set { if (clsQuotation.RoundPricesBeforeStoring == true) dCustomerPrice = Math.Round(value, 2, MidpointRounding.AwayFromZero); else dCustomerPrice = value; } }

        /// <summary>
        /// Stored as given with two-decimal rounding; nothing here derives it from CustomerPrice
        /// and Quantity.
        /// </summary>
        [DealerXMLExport(true,false,true,"Customer Extended Price")]
        public double CustomerExtendedPrice 
        { 
            get 
            { 
                return dCustomerExtendedPrice; 
            } 
            set 
            {
				if (clsQuotation.RoundPricesBeforeStoring == true) dCustomerExtendedPrice = Math.Round(value, 2, MidpointRounding.AwayFromZero); else dCustomerExtendedPrice = value;
			}
        }

		/// <summary>
		/// The manufacturer price, original price, extended price and cost fields each round on
		/// their own setter and are not recomputed from one another.
		/// </summary>
		[DealerXMLExport(false,false,false,"Manufacturer Price")]
        public double ManufacturerPrice { get { return dManufacturerPrice; } set { if (clsQuotation.RoundPricesBeforeStoring == true) dManufacturerPrice = Math.Round(value, 2, MidpointRounding.AwayFromZero); else dManufacturerPrice = value; } }
		[DealerXMLExport(false,false,false,"")]
		public double OriginalManufacturerPrice { get { return dOriginalManufacturerPrice; } set { if (clsQuotation.RoundPricesBeforeStoring == true) dOriginalManufacturerPrice = Math.Round(value, 2, MidpointRounding.AwayFromZero); else dOriginalManufacturerPrice = value; } }
		[DealerXMLExport(false,false,false,"Manufacturer Extended Price")]
        public double ManufacturerExtendedPrice { get { return dManufacturerExtendedPrice; } set { if (clsQuotation.RoundPricesBeforeStoring == true) dManufacturerExtendedPrice = Math.Round(value, 2, MidpointRounding.AwayFromZero); else dManufacturerExtendedPrice = value; } }

		[DealerXMLExport(false,false,false,"")]
        public double ManufacturerCost { get { return dManufacturerCost; } set { if (clsQuotation.RoundPricesBeforeStoring == true) dManufacturerCost = Math.Round(value, 2, MidpointRounding.AwayFromZero); else dManufacturerCost = value; } }
		[DealerXMLExport(false,false,false,"")]
        public double ManufacturerExtendedCost { get { return dManufacturerExtendedCost; } set { if (clsQuotation.RoundPricesBeforeStoring == true) dManufacturerExtendedCost = Math.Round(value, 2, MidpointRounding.AwayFromZero); else dManufacturerExtendedCost = value; } }

        /// <summary>
        /// The export labels map Tax1 and Tax2 to the customer taxes and Tax3 and Tax4 to the
        /// dealer taxes. All four are percentages using the PercentRoundingPrecision rule, where -1
        /// means unrounded.
        /// </summary>
        [DealerXMLExport(true,false,true,"Customer Tax 1")]
        public double Tax1 { get { return dTax1; } set { if (clsQuotation.PercentRoundingPrecision != -1) dTax1 = Math.Round(value, clsQuotation.PercentRoundingPrecision, MidpointRounding.AwayFromZero); else dTax1 = value; } }
        [DealerXMLExport(true,false,true,"Customer Tax 2")]
        public double Tax2 { get { return dTax2; } set { if (clsQuotation.PercentRoundingPrecision != -1) dTax2 = Math.Round(value, clsQuotation.PercentRoundingPrecision, MidpointRounding.AwayFromZero); else dTax2 = value; } }
        [DealerXMLExport(true,false,true,"Dealer Tax 1")]
        public double Tax3 { get { return dTax3; } set { if (clsQuotation.PercentRoundingPrecision != -1) dTax3 = Math.Round(value, clsQuotation.PercentRoundingPrecision, MidpointRounding.AwayFromZero); else dTax3 = value; } }
		[DealerXMLExport(true,false,true,"Dealer Tax 2")]
        public double Tax4 { get { return dTax4; } set { if (clsQuotation.PercentRoundingPrecision != -1) dTax4 = Math.Round(value, clsQuotation.PercentRoundingPrecision, MidpointRounding.AwayFromZero); else dTax4 = value; } }
		/// <summary>
		/// The frozen flags are stored only; the Tax3 and Tax4 setters still accept new values
		/// while they are set.
		/// </summary>
		[DealerXMLExport(true,false,true,"Tax 3 Frozen")]
		public bool Tax3Frozen { get { return m_bTax3Frozen; } set { m_bTax3Frozen = value; } }
        [DealerXMLExport(true, false, true, "Tax 4 frozen")]
        public bool Tax4Frozen { get { return m_bTax4Frozen; } set { m_bTax4Frozen = value; } }
        /// <summary>
        /// The freight, misc and handling amounts use the two-decimal money rule.
        /// </summary>
        [DealerXMLExport(false,false,true,"Manufacturer Freight")]
        public double ManufacturerFreight { get { return dManufacturerFreight; } set { if (clsQuotation.RoundPricesBeforeStoring == true) dManufacturerFreight = Math.Round(value, 2, MidpointRounding.AwayFromZero); else dManufacturerFreight = value; } }
        [DealerXMLExport(true,false,true,"Dealer Freight")]
        public double DealerFreight { get { return dDealerFreight; } set { if (clsQuotation.RoundPricesBeforeStoring == true) dDealerFreight = Math.Round(value, 2, MidpointRounding.AwayFromZero); else dDealerFreight = value; } }
        [DealerXMLExport(true,false,true,"Dealer Misc")]
        public double DealerMisc { get { return dDealerMisc; } set { if (clsQuotation.RoundPricesBeforeStoring == true) dDealerMisc = Math.Round(value, 2, MidpointRounding.AwayFromZero); else dDealerMisc = value; } }
        [DealerXMLExport(true,false,true,"Dealer Handling")]
        public double DealerHandling { get { return dDealerHandling; } set { if (clsQuotation.RoundPricesBeforeStoring == true) dDealerHandling = Math.Round(value, 2, MidpointRounding.AwayFromZero); else dDealerHandling = value; } }

		[DealerXMLExport(false,false,true,"")]
		public DateTime ShipDate { get { return dtShipDate; } set { dtShipDate = value; } }
		[DealerXMLExport(true,false,true,"Customer Delivery Date")]
		public DateTime CustomerDeliveryDate { get { return m_dtCustomerDeliveryDate; } set { m_dtCustomerDeliveryDate = value; } }
		[DealerXMLExport(true,false,true,"Warehouse")]
		public string Warehouse { get { return sWarehouse; } set { sWarehouse = value; } }
		[DealerXMLExport(false,false,true,"config status")]
		public ConfigurationStatus ConfigurationStatus { get { return eConfigurationStatus; } set { eConfigurationStatus = value; } }
		[DealerXMLExport(true,false,true,"ShippingVolume")]
		public float ShippingVolume { get { return fShippingVolume; } set { fShippingVolume = value; } }

		/// <summary>
		/// Percentages and amounts for markup are separate fields; setting the percentage does not
		/// update the amount, or the reverse.
		/// </summary>
		[DealerXMLExport(true,false,true,"Dealer Markup Percentage")]
		public double DealerMarkupPct { get { return dDealerMarkupPct; } set { if (clsQuotation.PercentRoundingPrecision != -1) dDealerMarkupPct = Math.Round(value, clsQuotation.PercentRoundingPrecision, MidpointRounding.AwayFromZero); else dDealerMarkupPct = value; } }
        [DealerXMLExport(true, false, true, "Dealer Markup Amount")]
        public double DealerMarkupAmt { get { return dDealerMarkupAmt; } set { if (clsQuotation.RoundPricesBeforeStoring == true) dDealerMarkupAmt = Math.Round(value, 2, MidpointRounding.AwayFromZero); else dDealerMarkupAmt = value; } }
		/// <summary>
		/// Plain storage; the MarkupPct setter does not read or change this flag.
		/// </summary>
		[DealerXMLExport(true,false,true,"Markup Percentage Set By Configurator")]
		public bool MarkupPctSetByConfigurator { get { return m_bMarkupPctSetByConfigurator; } set { m_bMarkupPctSetByConfigurator = value; } }
		[DealerXMLExport(true,false,true,"Markup Percentage")]
		public double MarkupPct { get { return dMarkupPct; } set { if (clsQuotation.PercentRoundingPrecision != -1) dMarkupPct = Math.Round(value, clsQuotation.PercentRoundingPrecision, MidpointRounding.AwayFromZero); else dMarkupPct = value; } }
        [DealerXMLExport(true, false, true, "Markup Amount")]
        public double MarkupAmt { get { return dMarkupAmt; } set { if (clsQuotation.RoundPricesBeforeStoring == true) dMarkupAmt = Math.Round(value, 2, MidpointRounding.AwayFromZero); else dMarkupAmt = value; } }

		/// <summary>
		/// Held apart from ListPrice, so overwriting ListPrice keeps this value.
		/// </summary>
		[DealerXMLExport(false,false,false,"")]
		public double OriginalListPrice
		{
			get{return dOriginalListPrice;}
			set { if (clsQuotation.RoundPricesBeforeStoring == true) dOriginalListPrice = Math.Round(value, 2, MidpointRounding.AwayFromZero); else dOriginalListPrice = value; }
		}
		[DealerXMLExport(true,false,false,"List Price")]
        public double ListPrice { get { return dListPrice; } set { if (clsQuotation.RoundPricesBeforeStoring == true) dListPrice = Math.Round(value, 2, MidpointRounding.AwayFromZero); else dListPrice = value; } }
        [DealerXMLExport(true, false, true, "Freight Charge")]
        public double FreightCharge { get { return dFreightCharge; } set { if (clsQuotation.RoundPricesBeforeStoring == true) dFreightCharge = Math.Round(value, 2, MidpointRounding.AwayFromZero); else dFreightCharge = value;  } }
		/// <summary>
		/// A float percentage with the same widen, round and narrow path as LaborBucketPct.
		/// </summary>
		[DealerXMLExport(true,false,true,"Freight Percentage")]
        public float FreightPct { get { return fFreightPct; } set { if (clsQuotation.PercentRoundingPrecision != -1) fFreightPct = (float)Math.Round(value, clsQuotation.PercentRoundingPrecision, MidpointRounding.AwayFromZero); else fFreightPct = value; } }

		/// <summary>
		/// These pricing control flags are stored only; none of the setters in this class read
		/// them.
		/// </summary>
		[DealerXMLExport(false,false,true,"")]
        public bool UpdateLine { get { return bUpdateLine; } set { bUpdateLine = value; } }
		[DealerXMLExport(false,false,true,"")]
        public bool CalculatePrice { get { return bCalculatePrice; } set { bCalculatePrice = value; } }
		[DealerXMLExport(false,false,true,"")]
        public bool OverrideDealerPrice { get { return bOverrideDealerPrice; } set { bOverrideDealerPrice = value; } }
		[DealerXMLExport(false,false,true,"")]
        public bool OverrideDealerDiscount { get { return bOverrideDealerDiscount; } set { bOverrideDealerDiscount = value; } }
        /// <summary>
        /// ZeroPrice carries no DealerXMLExport attribute, unlike the flags around it.
        /// </summary>
        public bool ZeroPrice { get { return bZeroPrice; } set { bZeroPrice = value; } }
		[DealerXMLExport(true,false,true,"Override Customer Price")]
        public bool OverrideCustomerPrice { get { return bOverrideCustomerPrice; } set { bOverrideCustomerPrice = value; } }

        /// <summary>
        /// Static, so a single value is shared by every clsLineItem in the process, not held per
        /// item.
        /// </summary>
        public static bool UseAlternativeItemID
        {
            get { return m_bUseAlternativeItemID; }
            set { m_bUseAlternativeItemID = value; }
        }

        /// <summary>
        /// Controls whether the Line Item Copier should reset the item status
        /// to fresh or keep it as is.
        /// </summary>
        public static bool KeepBackorderStatusOnLICopy
        {
            // Static, like UseAlternativeItemID, so one setting applies to every line item at
            // once.
            get { return m_KeepBackorderStatusOnLICopy; }
            set { m_KeepBackorderStatusOnLICopy = value; }
        }

        /// <summary>
        /// Lets the client code override which LI fields are reset to a
        /// fresh state when a LI copier is used.
        /// </summary>
        public static string LIFieldsToResetOnCopy
        {
            // Static and stored as given; this class does not parse or validate the string.
            get { return m_sLIFieldsToResetOnCopy; }
            set { m_sLIFieldsToResetOnCopy = value; }
        }


		[DealerXMLExport(false,false,true,"")]
        public bool RushOrder { get { return bRushOrder; } set { bRushOrder = value; } }
		/// <summary>
		/// Statuses are held as raw integers; no range is enforced here.
		/// </summary>
		[DealerXMLExport(false,false,true,"")]
        public int ManufacturingStatus { get { return iManufacturingStatus; } set { iManufacturingStatus = value; } }
		[DealerXMLExport(false,false,true,"")]
        public DateTime ExpectedReleaseToManufacturingDate { get { return dtExpectedReleaseToManufacturingDate; } set { dtExpectedReleaseToManufacturingDate = value; } }
		[DealerXMLExport(false,false,true,"")]
        public DateTime ReleasedToManufacturingDate { get { return dtReleasedToManufacturingDate; } set { dtReleasedToManufacturingDate = value; } }
		[DealerXMLExport(false,false,true,"")]
        public DateTime StartByDate{ get { return dtStartByDate; } set { dtStartByDate = value; } }
		[DealerXMLExport(false,false,true,"")]
        public int PurchasingStatus { get { return iPurchasingStatus; } set { iPurchasingStatus = value; } }
		[DealerXMLExport(false,false,true,"")]
        public DateTime ExpectedPurchaseDate { get { return dtExpectedPurchaseDate; } set { dtExpectedPurchaseDate = value; } }
		[DealerXMLExport(false,false,true,"")]
        public DateTime PurchaseDate { get { return dtPurchaseDate; } set { dtPurchaseDate = value; } }
        /// <summary>
        /// DateRequested carries no export attribute, while the dates around it do.
        /// </summary>
        public DateTime DateRequested { get { return dtDateRequested; } set { dtDateRequested = value; } }
		/// <summary>
		/// DateInvoiced and DateShipped are auto-properties with compiler-backed storage rather
		/// than named fields.
		/// </summary>
		[DealerXMLExport(false,false,false,"")]
        public DateTime DateInvoiced { get; set; }
		[DealerXMLExport(false,false,false,"")]
        public DateTime DateShipped { get; set; }
		[DealerXMLExport(false,false,true,"")]
        public DateTime LastModified { get { return dtLastModified; } set { dtLastModified = value; } }
		[DealerXMLExport(false,false,true,"")]
        public DateTime OrderDate { get { return dtOrderDate; } set { dtOrderDate = value; } }
		[DealerXMLExport(false,false,false,"StopType")]
        public StopTypeEnum StopType { get { return m_eStopType; } internal set { m_eStopType = value; } }
		[DealerXMLExport(false,false,false,"LINotes")]
        public string LINotes { get { return m_sLINotes; } set { m_sLINotes = value; } }
		/// <summary>
		/// MaximumQty is not compared with Quantity in either setter.
		/// </summary>
		[DealerXMLExport(true,false,false,"MaximumQty")]
        public float MaximumQty { get { return m_fMaximumQty; } set { m_fMaximumQty = value; } }
		[DealerXMLExport(false,false,false,"Deleted")]
        public bool Deleted { get { return m_bDeleted; } set { m_bDeleted = value; } }
		[DealerXMLExport(true,false,false,"RoughOpeningWidth")]
        public float RoughOpeningWidth { get { return m_fRoughOpeningWidth; } set { m_fRoughOpeningWidth = value; } }
		[DealerXMLExport(true,false,false,"RoughOpeningHeight")]
        public float RoughOpeningHeight { get { return m_fRoughOpeningHeight; } set { m_fRoughOpeningHeight = value; } }
		[DealerXMLExport(true,false,true,"Quantity")]
		public float Quantity { get { return fQuantity; } set { fQuantity = value; } }
		/// <summary>
		/// The export label for Room reads "Comment". SetAllRoom writes the same backing field
		/// across the subtree.
		/// </summary>
		[DealerXMLExport(true,false,true,"Comment")]
		public string Room { get { return sRoom; } set { sRoom = value; } }
		[DealerXMLExport(true,false,true,"Product Code")]
		public string ProductCode { get { return sProductCode; } set { sProductCode = value; if (sProductCode == null) sProductCode = "";} }
		[DealerXMLExport(true,false,true,"Category")]
		public string CategoryCode { get { return sCategoryCode; } set { sCategoryCode = value; } }
		[DealerXMLExport(true,false,true,"Series")]
		public string Series { get { return sSeries; } set { sSeries = value; } }
		[DealerXMLExport(true,false,true,"Family")]
		public string Family { get { return sFamily; } set { sFamily = value; } }
		[DealerXMLExport(true,false,true,"Unit Type")]
		public string UnitType { get { return sUnitType; } set { sUnitType = value; } }

		[DealerXMLExport(true,false,true,"Category 1")]
		public string Category1 { get { return sCategory1; } set { sCategory1 = value; } }
		[DealerXMLExport(true,false,true,"Category 2")]
		public string Category2 { get { return sCategory2; } set { sCategory2 = value; } }
		[DealerXMLExport(true,false,true,"Category 3")]
		public string Category3 { get { return sCategory3; } set { sCategory3 = value; } }
		[DealerXMLExport(true,false,true,"Category 4")]
		public string Category4 { get { return sCategory4; } set { sCategory4 = value; } }
		[DealerXMLExport(true,false,true,"Category 5")]
		public string Category5 { get { return sCategory5; } set { sCategory5 = value; } }
		[DealerXMLExport(true,false,true,"Integration ID")]
		public string IntegrationID { get { return sIntegrationID; } set { sIntegrationID = value; } }
		[DealerXMLExport(true,false,true,"Weight")]
		public float Weight { get { return fWeight; } set { fWeight = value; } }

		[DealerXMLExport(true,false,true,"Send To Manufacturing")]
        public bool SendToManufacturing { get { return bSendToManufacturing; } set { bSendToManufacturing = value; } }
        [DealerXMLExport(false, false, true, "")]
        public string IntegrationData { get {return sIntegrationData;} set { sIntegrationData = value; } }
		/// <summary>
		/// The auto-properties that follow, SentToBackendSystem, IsRemake and OriginalOrderNumber,
		/// have no named backing fields and no setter logic.
		/// </summary>
		[DealerXMLExport(true,false,false,"PKGeneratedLineID")]
        public string PKGeneratedLineID { get { return m_sPKGeneratedLineID; } set { m_sPKGeneratedLineID = value; } }
		[DealerXMLExport(true,false,false,"SentToBackendSystem")]
        public bool SentToBackendSystem { get; set; }
		[DealerXMLExport(true,false,false,"IsRemake")]
        public bool IsRemake { get; set; }
		[DealerXMLExport(true,false,false,"OriginalOrderNumber")]
        public string OriginalOrderNumber { get; set; }
		/// <summary>
		/// JambDepth and JambDepthText keep separate fields, so setting one does not update the
		/// other.
		/// </summary>
		[DealerXMLExport(true,false,false,"JambDepth")]
        public float JambDepth
        {
            get { return m_fJambDepth; }
            set { m_fJambDepth = value; }
        }
		/// <summary>
		/// Branch IDs are Guids stored as given; no lookup or validation happens on assignment.
		/// </summary>
		[DealerXMLExport(true,false,false,"Manufacturing Branch ID")]
        public Guid ManufacturingBranchID
        {
            get { return m_gManufacturingBranchID; }
            set { m_gManufacturingBranchID = value; }
        }
		[DealerXMLExport(true,false,false,"Shipping Branch ID")]
        public Guid ShippingBranchID
        {
            get { return m_gShippingBranchID; }
            set { m_gShippingBranchID = value; }
        }
		[DealerXMLExport(true,false,false,"JambDepthText")]
        public string JambDepthText
        {
            get { return m_sJambDepth; }
            set { m_sJambDepth = value; }
        }
		/// <summary>
		/// Exported under the label "Taxable", backed by m_bTaxable; the dealer flag is stored
		/// separately.
		/// </summary>
		[DealerXMLExport(true,false,false,"Taxable")]
        public bool CustomerIsTaxable
        {
            get{ return m_bTaxable;}
            set { m_bTaxable = value; }
        }
		[DealerXMLExport(true,false,false,"Dealer Taxable")]
        public bool DealerIsTaxable
        {
            get { return m_bDealerTaxable; }
            set { m_bDealerTaxable = value; }
        }
		/// <summary>
		/// These lock flags do not stop CustomerIsTaxable or DealerIsTaxable from being changed
		/// through their setters.
		/// </summary>
		[DealerXMLExport(true,false,false,"Taxable locked")]
        public bool CustomerTaxableLocked
        {
            get { return m_bTaxableLocked; }
            set { m_bTaxableLocked = value; }
        }
		[DealerXMLExport(true,false,false,"Dealer Taxable locked")]
        public bool DealerTaxableLocked
        {
            get { return m_bDealerTaxableLocked; }
            set { m_bDealerTaxableLocked = value; }
        }
		/// <summary>
		/// Discountable and Commissionable are stored only; no price setter here consults them.
		/// </summary>
		[DealerXMLExport(true,false,false,"Discountable")]
        public bool Discountable
        {
            get { return m_bDiscountable; }
            set { m_bDiscountable = value; }
        }
		[DealerXMLExport(true,false,false,"Commissionable")]
        public bool Commissionable
        {
            get { return m_bCommissionable; }
            set { m_bCommissionable = value; }
        }
		[DealerXMLExport(true,false,false,"PreFinished")]
		public bool PreFinished { get { return m_bPreFinished; } set { m_bPreFinished = value; } }

		#endregion

		#region Defined Serialized Fields

		/// <summary>
		/// StartQuoteDate and StartOrderDate carry no DealerXMLExport attribute.
		/// </summary>
		public DateTime StartQuoteDate { get { return m_dtStartQuoteDate;} set { m_dtStartQuoteDate = value; } }

		public DateTime StartOrderDate { get { return m_dtStartOrderDate; } set { m_dtStartOrderDate = value; } }
		#endregion
	}
}
