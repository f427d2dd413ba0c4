/*
 * Holds one setup charge on a quotation: its prices, markups, freight and labor amounts, four tax
 * values with freeze flags and tax-code IDs, taxable modes, invoicing flags and a list of line
 * items. It implements IPriceFields, and many of that interface's members return fixed values and
 * ignore assignment. Money setters round to two decimals when
 * clsQuotation.RoundPricesBeforeStoring is on, and percent setters round to
 * clsQuotation.PercentRoundingPrecision unless it is -1, so every path that assigns through
 * properties follows those rules. The state is stored in two forms: GetSerialization and
 * LoadSerialization write and read named XML elements, and GetBinarySerialization and
 * LoadBinarySerialization write and read a fixed sequence of values that ends with a bit-flag
 * block, so each pair must change together. The copy constructor, which SmartClone uses, copies
 * the values under a fresh ID, and the SetDealerTax and Set...FromTaxCode methods update tax
 * fields and report whether anything changed.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;

namespace ZALDETIA.CommonLibrary.Quotation
{
    /// <summary>
    /// A setup charge on a quotation, with its pricing, tax and invoicing fields.
    /// </summary>
    public class SetupCharge : WELLERIABinarySerialization, IPriceFields
    {
        /// <summary>
        /// This version needs to be incremented each time a change is made in the binary serialization
        /// </summary>
        private const Int16 m_iBinarySerializeVersion = 1;

        private const int SerializationVersion = 1;

        #region Constructors

        /// <summary>
        /// Gives every field its starting value: a new random Guid as ID, empty name and
        /// description, zero for the amounts, percentages and tax values, customer and dealer
        /// Taxable set to Yes while the dealer freight, handling and misc parts start as No,
        /// Invoiceable and ApplyDiscToOverriddenDealerPrice on, and an empty line-item list. Fields
        /// are written directly, so the rounding in the property setters plays no part. Fields not
        /// named here, such as UserContext and the dealer markups, keep their type's zero value.
        /// </summary>
        public SetupCharge()
        {
            // A fresh Guid for each instance; both loaders overwrite it with the stored ID, so
            // only charges built from scratch or copied keep a generated one.
            m_gSetupChargeID = System.Guid.NewGuid();
            m_sName = "";
            m_sDescription = "";
            m_fListPrice = 0f;
            m_fDealerPrice = 0f;
            m_fCustomerPrice = 0f;
            m_fMarkupPct = 0f;
            m_fMarkupAmt = 0f;
            m_fMarkupPct = 0f;
            m_fMarkupAmt = 0f;
            m_fFreightCharge = 0f;
            m_fFreightPct = 0f;
            m_fLaborBucketAmt = 0f;
            m_fLaborBucketPct = 0f;
            m_bLaborTaxable = false;
            m_bFreightTaxable = false;

            m_fTwoStepMarkupPct = 0f;
            m_fTwoStepMarkupAmt = 0f;
            m_fTwoStepPrice = 0f;
            
            m_dTax1 = 0f;
            m_dTax2 = 0f;
            m_dTax3 = 0f;
            m_dTax4 = 0f;
            m_bTax3Frozen = false;
            m_bTax4Frozen = false;

            m_fOriginalDealerPrice = 0f;
            m_dOverriddenDealerPrice = 0f;

            m_bApplyDiscToOverriddenDealerPrice = true;
            m_bOverrideDealerPrice = false;
            m_OverrideDealerDiscount = false;
            m_bCustom = false;

            m_fDealerFreight = 0f;
            m_fDealerHandling = 0f;
            m_fDealerMisc = 0f;
            // The three dealer parts start as not taxable and the charge itself starts as taxable;
            // SetDealerPricingInfoFromTaxCode later replaces the three part settings with a tax
            // code's defaults.
            m_eDealerFreightTaxable = TaxCalculationTypes.No;
            m_eDealerHandlingTaxable = TaxCalculationTypes.No;
            m_eDealerMiscTaxable = TaxCalculationTypes.No;
            m_eTaxable = TaxCalculationTypes.Yes;
            m_eDealerTaxable = TaxCalculationTypes.Yes;

            m_iCustomSetupChargeType = CustomSetupChargeType.System;
            // Starts at Int32.MinValue rather than 0; only the CustomSetupCharge constructor, the
            // copy constructor, the setter and the loaders give it another value.
            m_iCustomSetupChargeID = Int32.MinValue;
            m_bCustomSetupChargeEdited = false;


            // Both serializers and the copy constructor call into this list, so after construction
            // it exists unless the LineItems setter replaces it.
            m_alLineItems = new ZALDETIA.CommonLibrary.Quotation.SetupChargeLineItemList();

            m_AppliedToInvoice = false;

            m_mTotalSurtaxAmt = 0.0M;

            m_iTax1ClientsTaxCodeID = 0;
            m_iTax2ClientsTaxCodeID = 0;
            m_iTax3ClientsTaxCodeID = 0;
            m_iTax4ClientsTaxCodeID = 0;

            // Starts on; the XML loader changes it only when an Invoiceable element is present.
            m_bInvoiceable = true;

            ProductCode = string.Empty;
            BrandID = 0;
        }

        /// <summary>
        /// Builds a copy of another charge under a new ID, so the copy and the source can sit side
        /// by side in one quotation without sharing identity. Fields are copied straight from the
        /// source's values, not through the setters, so stored values are taken as they are without
        /// rounding again. A null source throws NullReferenceException at the first member read.
        /// QuoteDiscountTotals is not copied and stays null in the new charge.
        /// </summary>
        public SetupCharge(ZALDETIA.CommonLibrary.Quotation.SetupCharge oSCMaster)
        {
            m_gSetupChargeID = System.Guid.NewGuid();
            m_sName = oSCMaster.Name;
            m_sDescription = oSCMaster.Description;
            m_fListPrice = oSCMaster.ListPrice;
            m_fDealerPrice = oSCMaster.DealerPrice;
            m_fCustomerPrice = oSCMaster.CustomerPrice;
            m_fMarkupPct = oSCMaster.MarkupPct;
            m_fMarkupAmt = oSCMaster.MarkupAmt;
            m_fDealerMarkupPct = oSCMaster.DealerMarkupPct;
            m_fDealerMarkupAmt = oSCMaster.DealerMarkupAmt;
            m_fFreightCharge = oSCMaster.FreightCharge;
            m_fFreightPct = oSCMaster.FreightPct;
            m_fLaborBucketAmt = oSCMaster.LaborBucketAmt;
            m_fLaborBucketPct = oSCMaster.LaborBucketPct;
            m_bLaborTaxable = oSCMaster.LaborTaxable;
            m_bFreightTaxable = oSCMaster.FreightTaxable;
            
            m_fTwoStepMarkupPct = oSCMaster.TwoStepMarkupPct;
            m_fTwoStepMarkupAmt = oSCMaster.TwoStepMarkupAmt;
            m_fTwoStepPrice = oSCMaster.TwoStepPrice;
            
            m_dTax1 = oSCMaster.Tax1;
            m_dTax2 = oSCMaster.Tax2;
            m_dTax3 = oSCMaster.Tax3;
            m_dTax4 = oSCMaster.Tax4;
            m_bTax3Frozen = oSCMaster.Tax3Frozen;
            m_bTax4Frozen = oSCMaster.Tax4Frozen;

            m_fOriginalDealerPrice = oSCMaster.OriginalDealerPrice;
            m_dOverriddenDealerPrice = oSCMaster.OverriddenDealerPrice;
            
            m_bApplyDiscToOverriddenDealerPrice = oSCMaster.ApplyDiscToOverriddenDealerPrice;
            m_bOverrideDealerPrice = oSCMaster.OverrideDealerPrice;
            m_OverrideDealerDiscount = oSCMaster.OverrideDealerDiscount;
            m_bCustom= oSCMaster.Custom;

            m_fDealerFreight = oSCMaster.DealerFreight;
            m_fDealerHandling =oSCMaster.DealerHandling;
            m_fDealerMisc = oSCMaster.DealerMisc;
            m_eDealerFreightTaxable = oSCMaster.DealerFreightTaxable;
            m_eDealerHandlingTaxable =  oSCMaster.DealerHandlingTaxable;
            m_eDealerMiscTaxable = oSCMaster.DealerMiscTaxable;
            m_iCustomSetupChargeType = oSCMaster.CustomSetupChargeType;
            m_iCustomSetupChargeID = oSCMaster.CustomSetupChargeID;
            // Reset, not copied, so a copy always starts as unedited whatever the source's state.
            m_bCustomSetupChargeEdited = false;

            m_eTaxable = oSCMaster.Taxable;
            m_eDealerTaxable = oSCMaster.DealerTaxable;

            // The list is rebuilt rather than shared: each new SetupChargeLineItem is built from
            // only the source item's LineItemID, so adding or removing items in one list does not
            // show in the other.
            m_alLineItems = new ZALDETIA.CommonLibrary.Quotation.SetupChargeLineItemList();
            foreach (SetupChargeLineItem oItem in oSCMaster.LineItems)
            {
                m_alLineItems.Add(new SetupChargeLineItem(oItem.LineItemID));
            }

            m_AppliedToInvoice = oSCMaster.AppliedToInvoice;

            // Copied here, while the default constructor leaves UserContext at the enum's zero
            // value.
            m_iUserContext = oSCMaster.UserContext;

            m_mTotalSurtaxAmt = oSCMaster.TotalSurtaxAmt;

            m_iTax1ClientsTaxCodeID = oSCMaster.Tax1ClientsTaxCodeID;
            m_iTax2ClientsTaxCodeID = oSCMaster.Tax2ClientsTaxCodeID;
            m_iTax3ClientsTaxCodeID = oSCMaster.Tax3ClientsTaxCodeID;
            m_iTax4ClientsTaxCodeID = oSCMaster.Tax4ClientsTaxCodeID;

            // Reads the source's private field directly, which C# allows within the same class; it
            // holds the same value as the Invoiceable property.
            m_bInvoiceable = oSCMaster.m_bInvoiceable;

            ProductCode = oSCMaster.ProductCode;
            this.BrandID = oSCMaster.BrandID;

            // Copied from the source; the default constructor leaves it at Guid.Empty, which
            // GetSerialization then omits.
            DealerVendorID = oSCMaster.DealerVendorID;
        }

        /// <summary>
        /// Builds a manual custom charge from a CustomSetupCharge record: this() sets every default
        /// first, then the name, description, both prices, dealer taxable mode and the record's ID
        /// are taken over and Custom is set. ListPrice and DealerPrice go through their setters, so
        /// with RoundPricesBeforeStoring on a record price of 10.456 is stored as 10.46. A null
        /// record leaves a plain default charge with Custom false and CustomSetupChargeType System.
        /// </summary>
        public SetupCharge(CustomSetupCharge oCSC)
            : this()
        {
            if (oCSC != null)
            {
                this.ListPrice = oCSC.ListPrice;
                this.DealerPrice = oCSC.DealerPrice;
                this.Description = oCSC.Description;
                this.Name = oCSC.Name;
                this.Custom = true;
                this.CustomSetupChargeID = oCSC.ID;
                this.CustomSetupChargeType = CustomSetupChargeType.Manual;
                this.CustomSetupChargeEdited = false;
                this.DealerTaxable = oCSC.DealerTaxable;
            }
        }

        /// <summary>
        /// ID of the Vendor associated with the parts that are configured with the SetupCharge
        /// </summary>
        public Guid DealerVendorID { get; set; }

        #endregion

        #region Properties

        private bool m_AppliedToInvoice;
        /// <summary>
        /// If true, at least one of this SetupCharge's line items has been applied to an invoice.
        /// </summary>
        public bool AppliedToInvoice
        {
            get { return m_AppliedToInvoice; }
            set { m_AppliedToInvoice = value; }
        }

        /// <summary>
        /// No constructor and neither serialization in this class sets it, so it is null until a
        /// caller assigns it, and copies and reloaded charges start without it.
        /// </summary>
        public QuoteDiscountTotals QuoteDiscountTotals { get; set; }

        private System.Guid m_gSetupChargeID;
        /// <summary>
        /// Settable so the loaders can restore the stored ID over the one the constructor
        /// generated.
        /// </summary>
        public System.Guid SetupChargeID
        {
            get { return m_gSetupChargeID; }
            set { m_gSetupChargeID = value; }
        }


        /// <summary>
        /// Read-only alias over the same field as SetupChargeID.
        /// </summary>
        public System.Guid ID
        {
            get { return m_gSetupChargeID; }
        }

        private string m_sName;
        public string Name
        {
            get { return m_sName; }
            set { m_sName = value; }
        }

        private string m_sDescription;
        public string Description
        {
            get { return m_sDescription; }
            set { m_sDescription = value; }
        }

        private double m_fDealerMarkupAmt;
        /// <summary>
        /// Unlike MarkupAmt and MarkupPct, both dealer markup values are stored exactly as given
        /// with no rounding; the XML loader fills them through TryParse and leaves them unchanged
        /// when the text does not parse.
        /// </summary>
        public double DealerMarkupAmt
        {
            get { return m_fDealerMarkupAmt; }
            set { m_fDealerMarkupAmt = value; }
        }

        private double m_fDealerMarkupPct;
        public double DealerMarkupPct
        {
            get { return m_fDealerMarkupPct; }
            set { m_fDealerMarkupPct = value; }
        }

		#region IPriceFields implementation
			
		/// <summary>
		/// Always true and ignores assignment, so the Discountable bit flag in the binary form is
		/// always set and reading it back has no effect.
		/// </summary>
		public bool Discountable
		{
			get
			{
                return true;
			}
			set
			{
			}
		}

        /// <summary>
        /// These IPriceFields members are not carried by a setup charge: they return fixed values
        /// and drop whatever is assigned, so a value written to them cannot be read back.
        /// </summary>
        public double CustomerListPriceService
        {
            get { return 0; } // not used in setup charge yet
            set { } // not used in setup charge yet
        }

		public double ManufacturerCost
		{
            get { return 0; } // not used in setup charge yet
            set { } // not used in setup charge yet
        }

		public double ManufacturerExtendedCost
		{
            get { return 0; } // not used in setup charge yet
            set { } // not used in setup charge yet
        }

		public bool ManufacturerPricingLocked
		{
            get { return false; } // not used in setup charge yet
            set { } // not used in setup charge yet
        }

        private double m_fListPrice;
		/// <summary>
		/// With clsQuotation.RoundPricesBeforeStoring on, 12.3456 is stored as 12.35 (two decimals,
		/// midpoint away from zero); with it off the value is kept as passed. The flag is read on
		/// each assignment, so values set before and after a change of that setting can differ in
		/// precision. The other price and amount setters below that test the same flag follow this
		/// rule.
		/// </summary>
		public double ListPrice
		{
			get
			{
				return m_fListPrice;
			}
			set
			{
                if (clsQuotation.RoundPricesBeforeStoring)
                    m_fListPrice = System.Math.Round(value, 2, MidpointRounding.AwayFromZero);
                else
                    m_fListPrice = value;
            }
		}


        private double m_fDealerPrice;
		public double DealerPrice
		{
			get
			{
				return m_fDealerPrice;
			}
			set
			{
                if (clsQuotation.RoundPricesBeforeStoring)
                    m_fDealerPrice = System.Math.Round(value, 2, MidpointRounding.AwayFromZero);
                else
                    m_fDealerPrice = value;
            }
		}

        private double m_fCustomerPrice;
		public double CustomerPrice
		{
			get
			{
                return m_fCustomerPrice;
			}
			set
			{
                if (clsQuotation.RoundPricesBeforeStoring)
                    m_fCustomerPrice = System.Math.Round(value, 2, MidpointRounding.AwayFromZero);
                else
                    m_fCustomerPrice = value;
            }
		}

        private double m_fMarkupPct;
		/// <summary>
		/// Percent setters round to clsQuotation.PercentRoundingPrecision decimals, midpoint away
		/// from zero, unless it is -1, which turns rounding off; with precision 4, 0.123456 is
		/// stored as 0.1235.
		/// </summary>
		public double MarkupPct
		{
			get
			{
                return m_fMarkupPct;
			}
			set
			{
                if (clsQuotation.PercentRoundingPrecision != -1)
                    m_fMarkupPct = System.Math.Round(value, clsQuotation.PercentRoundingPrecision, MidpointRounding.AwayFromZero);
                else
                    m_fMarkupPct = value;
            }
		}

        private double m_fMarkupAmt;
		public double MarkupAmt
		{
			get
			{
                return m_fMarkupAmt;
			}
			set
			{
                if (clsQuotation.RoundPricesBeforeStoring)
                    m_fMarkupAmt = System.Math.Round(value, 2, MidpointRounding.AwayFromZero);
                else
                    m_fMarkupAmt = value;
            }
		}

        private double m_fFreightCharge;
		public double FreightCharge
		{
			get
			{
                return m_fFreightCharge;
			}
			set
			{
                if (clsQuotation.RoundPricesBeforeStoring)
                    m_fFreightCharge = System.Math.Round(value, 2, MidpointRounding.AwayFromZero);
                else
                    m_fFreightCharge = value;
            }
		}

        private float m_fFreightPct;
		/// <summary>
		/// Kept as float: the value is widened to double, rounded and narrowed back, so the stored
		/// float is the nearest float to the rounded value, and the binary loader must unbox it as
		/// float.
		/// </summary>
		public float FreightPct
		{
			get
			{
                return m_fFreightPct;
			}
			set
			{
                if (clsQuotation.PercentRoundingPrecision != -1)
                    m_fFreightPct = (float)System.Math.Round((double)value, clsQuotation.PercentRoundingPrecision, MidpointRounding.AwayFromZero);
                else
                    m_fFreightPct = value;
            }
		}

        private double m_fLaborBucketAmt;
		public double LaborBucketAmt
		{
			get
			{
                return m_fLaborBucketAmt;
			}
			set
			{
                if (clsQuotation.RoundPricesBeforeStoring)
                    m_fLaborBucketAmt = System.Math.Round(value, 2, MidpointRounding.AwayFromZero);
                else
                    m_fLaborBucketAmt = value;
            }
		}

        private float m_fLaborBucketPct;
		public float LaborBucketPct
		{
			get
			{
                return m_fLaborBucketPct;
			}
			set
			{
                if (clsQuotation.PercentRoundingPrecision != -1)
                    m_fLaborBucketPct = (float)System.Math.Round((double)value, clsQuotation.PercentRoundingPrecision, MidpointRounding.AwayFromZero);
                else
                    m_fLaborBucketPct = value;
            }
		}

        private bool m_bLaborTaxable;
		/// <summary>
		/// A plain flag with no rounding; in the binary form it travels in the bit-flag block
		/// rather than as a separate value.
		/// </summary>
		public bool LaborTaxable
		{
			get
			{
                return m_bLaborTaxable;
			}
			set
			{
                m_bLaborTaxable = value;
			}
		}

        private bool m_bFreightTaxable;
		public bool FreightTaxable
		{
			get
			{
                return m_bFreightTaxable;
			}
			set
			{
                m_bFreightTaxable = value;
			}
		}

        private float m_fTwoStepMarkupPct;
		public float TwoStepMarkupPct
		{
			get
			{
                return m_fTwoStepMarkupPct;
			}
			set
			{
                if (clsQuotation.PercentRoundingPrecision != -1)
                    m_fTwoStepMarkupPct = (float)System.Math.Round((double)value, clsQuotation.PercentRoundingPrecision, MidpointRounding.AwayFromZero);
                else
                    m_fTwoStepMarkupPct = value;
            }
		}

        private float m_fTwoStepMarkupAmt;
		/// <summary>
		/// A float amount rounded under the money flag; after narrowing, a value such as 3.14159
		/// becomes the float nearest to 3.14 rather than exactly 3.14.
		/// </summary>
		public float TwoStepMarkupAmt
		{
			get
			{
                return m_fTwoStepMarkupAmt;
			}
			set
			{
                if (clsQuotation.RoundPricesBeforeStoring)
                    m_fTwoStepMarkupAmt = (float)System.Math.Round((double)value, 2, MidpointRounding.AwayFromZero);
                else
                    m_fTwoStepMarkupAmt = value;
            }
		}

        private double m_fTwoStepPrice;
		public double TwoStepPrice
		{
			get
			{
                return m_fTwoStepPrice;
			}
			set
			{
                if (clsQuotation.RoundPricesBeforeStoring)
                    m_fTwoStepPrice = System.Math.Round(value, 2, MidpointRounding.AwayFromZero);
                else
                    m_fTwoStepPrice = value;
            }
		}

        private double m_dTax1;
		/// <summary>
		/// The four tax values are rounded as percents, not as money, so their precision follows
		/// PercentRoundingPrecision. Tax3 and Tax4 are the fields that SetDealerTax1 and
		/// SetDealerTax2 write, under the freeze flags below.
		/// </summary>
		public double Tax1
		{
			get
			{
                return m_dTax1;
			}
			set
			{
                if (clsQuotation.PercentRoundingPrecision != -1)
                    m_dTax1 = System.Math.Round(value, clsQuotation.PercentRoundingPrecision, MidpointRounding.AwayFromZero);
                else
                    m_dTax1 = value;
            }
		}

        private double m_dTax2;
		public double Tax2
		{
			get
			{
                return m_dTax2;
			}
			set
			{
                if (clsQuotation.PercentRoundingPrecision != -1)
                    m_dTax2 = System.Math.Round(value, clsQuotation.PercentRoundingPrecision, MidpointRounding.AwayFromZero);
                else
                    m_dTax2 = value;
            }
		}

        private double m_dTax3;
		public double Tax3
		{
			get
			{
                return m_dTax3;
			}
			set
			{
                if (clsQuotation.PercentRoundingPrecision != -1)
                    m_dTax3 = System.Math.Round(value, clsQuotation.PercentRoundingPrecision, MidpointRounding.AwayFromZero);
                else
                    m_dTax3 = value;
            }
		}

        private double m_dTax4;
		public double Tax4
		{
			get
			{
                return m_dTax4;
			}
			set
			{
                if (clsQuotation.PercentRoundingPrecision != -1)
                    m_dTax4 = System.Math.Round(value, clsQuotation.PercentRoundingPrecision, MidpointRounding.AwayFromZero);
                else
                    m_dTax4 = value;
            }
		}

		private bool m_bTax3Frozen;
		/// <summary>
		/// When true, SetDealerTax1 leaves Tax3 as it is and returns false; direct assignment to
		/// Tax3 is not blocked by it.
		/// </summary>
		public bool Tax3Frozen
		{
			get { return m_bTax3Frozen; }
			set { m_bTax3Frozen = value; }
		}

		private bool m_bTax4Frozen;
		public bool Tax4Frozen
		{
			get { return m_bTax4Frozen; }
			set { m_bTax4Frozen = value; }
		}

        private double m_fOriginalDealerPrice;
		/// <summary>
		/// Stored beside DealerPrice and rounded the same way; nothing in this class keeps the two
		/// in step.
		/// </summary>
		public double OriginalDealerPrice
		{
			get
			{
                return m_fOriginalDealerPrice;
			}
			set
			{
                if (clsQuotation.RoundPricesBeforeStoring)
                    m_fOriginalDealerPrice = System.Math.Round(value, 2, MidpointRounding.AwayFromZero);
                else
                    m_fOriginalDealerPrice = value;
            }
		}
		
		private decimal m_mTotalSurtaxAmt;
		/// <summary>
		/// Always rounded to two decimals, whatever RoundPricesBeforeStoring says; as a decimal the
		/// rounding is exact, so 1.005M is stored as 1.01M.
		/// </summary>
		public decimal TotalSurtaxAmt
		{
			get
			{
                return m_mTotalSurtaxAmt;
			}
			set
			{
                m_mTotalSurtaxAmt = System.Math.Round(value, 2, MidpointRounding.AwayFromZero);
			}
		}

        private double m_dOverriddenDealerPrice;
		/// <summary>
		/// This class only stores the overridden price with OverrideDealerPrice and
		/// ApplyDiscToOverriddenDealerPrice; it does not itself choose between DealerPrice and
		/// OverriddenDealerPrice.
		/// </summary>
		public double OverriddenDealerPrice
		{
			get { return m_dOverriddenDealerPrice; }
			set
			{
                if (clsQuotation.RoundPricesBeforeStoring)
                    m_dOverriddenDealerPrice = System.Math.Round(value, 2, MidpointRounding.AwayFromZero);
                else
                    m_dOverriddenDealerPrice = value;
            }
		}

        private bool m_bApplyDiscToOverriddenDealerPrice;
		public bool ApplyDiscToOverriddenDealerPrice
		{
			get { return m_bApplyDiscToOverriddenDealerPrice; }
			set { m_bApplyDiscToOverriddenDealerPrice = value; }
		}

        private bool m_bOverrideDealerPrice;
		public bool OverrideDealerPrice
		{
			get { return m_bOverrideDealerPrice; }
			set { m_bOverrideDealerPrice = value; }
		}

        private bool m_OverrideDealerDiscount;
		/// <summary>
		/// GetSerialization does not write this flag and LoadSerialization does not read it, so it
		/// is carried only by the copy constructor and by the binary form as a bit flag.
		/// </summary>
		public bool OverrideDealerDiscount
		{
			get { return m_OverrideDealerDiscount ; }
			set { m_OverrideDealerDiscount = value; }
		}

        private bool m_bCustom;
		/// <summary>
		/// Set to true by the CustomSetupCharge constructor; stored as an XML element and as a
		/// binary bit flag.
		/// </summary>
		public bool Custom
		{
			get { return m_bCustom; }
			set { m_bCustom = value; }
		}

        private double m_fDealerFreight; //double
		public double DealerFreight
		{
			get { return m_fDealerFreight; }
			set
			{
                if (clsQuotation.RoundPricesBeforeStoring)
                    m_fDealerFreight = System.Math.Round(value, 2, MidpointRounding.AwayFromZero);
                else
                    m_fDealerFreight = value;
            }
		}

        private double m_fDealerHandling; //double
		public double DealerHandling
		{
			get { return m_fDealerHandling; }
			set
			{
                if (clsQuotation.RoundPricesBeforeStoring)
                    m_fDealerHandling = System.Math.Round(value, 2, MidpointRounding.AwayFromZero);
                else
                    m_fDealerHandling = value;
            }
		}

        private double m_fDealerMisc;
		public double DealerMisc
		{
			get { return m_fDealerMisc; }
			set
			{
                if (clsQuotation.RoundPricesBeforeStoring)
                    m_fDealerMisc = System.Math.Round(value, 2, MidpointRounding.AwayFromZero);
                else
                    m_fDealerMisc = value;
            }
		}

        private TaxCalculationTypes m_eDealerFreightTaxable;
		/// <summary>
		/// These TaxCalculationTypes fields are written to XML and binary as their integer values,
		/// so renumbering the enum changes what stored data means.
		/// </summary>
		public TaxCalculationTypes DealerFreightTaxable
		{
			get { return m_eDealerFreightTaxable; }
			set { m_eDealerFreightTaxable = value; }
		}

        private TaxCalculationTypes m_eDealerHandlingTaxable;
		public TaxCalculationTypes DealerHandlingTaxable
		{
			get { return m_eDealerHandlingTaxable; }
			set { m_eDealerHandlingTaxable = value; }
		}

        private TaxCalculationTypes m_eDealerMiscTaxable;
		public TaxCalculationTypes DealerMiscTaxable
		{
			get { return m_eDealerMiscTaxable; }
			set { m_eDealerMiscTaxable = value; }
		}

        private TaxCalculationTypes m_eTaxable;
		public TaxCalculationTypes Taxable
		{
			get { return m_eTaxable; }
			set { m_eTaxable = value; }
		}

        private TaxCalculationTypes m_eDealerTaxable;
		/// <summary>
		/// Decides which nonzero dealer rates the SetDealerTax methods may store: Yes allows both,
		/// Tax1Only only SetDealerTax1, Tax2Only only SetDealerTax2.
		/// </summary>
		public TaxCalculationTypes DealerTaxable
		{
			get { return m_eDealerTaxable; }
            set { m_eDealerTaxable = value; }
		}

        private SetupChargeLineItemList m_alLineItems;
        /// <summary>
        /// Both loaders fill the current list instance in place, so replacing it through the setter
        /// changes which list they read into and which list the serializers write from.
        /// </summary>
        public SetupChargeLineItemList LineItems
        {
            get { return m_alLineItems; }
            set { m_alLineItems = value; }
        }

        /// <summary>
        /// Returns 0 and discards assignment; a setup charge keeps no extended price.
        /// </summary>
        public double CustomerExtendedPrice
		{
			get
			{
                return 0; // not used with setup charges
			}
			set
			{
                // not used with setup charges
			}
		}

		public bool OverrideCustomerPrice
		{
			get
			{
				return false; // not used with setup charges
			}
			set
			{
				// not used with setup charges
			}
		}
		public ConfiguratorTypes ConfiguratorType
		{
			get
			{
				// setup charges never have a configurator type
				return ConfiguratorTypes.NoConfigurator;
			}
			set
			{
				// setup charges don't support this
			}
		}
		public float Quantity
		{
			get
			{
				// setup charges can only be had in quantity of one
				return 1;
			}
			set
			{
				// setup charges can only be had in quantity of one
			}
		}

        /// <summary>
        /// Starts as an empty string; both serializers carry it, and the XML loader sets it only
        /// when the element is present.
        /// </summary>
        public string ProductCode { get; set; }

        public bool SpecialOrderUnit
		{
			get
			{
                return false; // not used with setup charges
			}
            set
            {
                // not used with setup charges
            }
		}
		/// <summary>
		/// Each read builds a new empty list, so items added to the returned list are gone on the
		/// next read.
		/// </summary>
		public ZALDETIA.CommonLibrary.NameValue.clsNameValueVisibleList Discounts
		{
			get
			{
                return new ZALDETIA.CommonLibrary.NameValue.clsNameValueVisibleList(); // not used with setup charges
            }
            set
            {
                // not used with setup charges
            }
		}
		public ZALDETIA.CommonLibrary.NameValue.clsNameValueVisibleList PricingModifiersCustomer
		{
			get
			{
                return new ZALDETIA.CommonLibrary.NameValue.clsNameValueVisibleList(); // not used with setup charges
            }
			set
			{
                // not used with setup charges
            }
		}

        /// <summary>
        /// Fixed at 0, like the other extended and manufacturer prices below.
        /// </summary>
        public double CustomerListPrice
		{
			get
			{
                return 0; // not used with setup charges
            }
			set
			{
                // not used with setup charges
            }
		}
		public float PriceAdjustmentFactor
		{
			get
			{
                return 0; // not used with setup charges
            }
			set
			{
                // not used with setup charges
            }
		}

        public double DealerExtendedPrice
		{
			get
			{
                return 0; // not used with setup charges
            }
			set
			{
                // not used with setup charges
            }
		}
		public double ManufacturerExtendedPrice
		{
			get
			{
                return 0; // not used with setup charges
            }
			set
			{
                // not used with setup charges
            }
		}
		public double TwoStepExtendedPrice
		{
			get
			{
                return 0; // not used with setup charges
            }
			set
			{
                // not used with setup charges
            }
		}

		public double ManufacturerPrice
		{
			get
			{
				// not used with setup charges
				return 0;
			}
			set
			{
				// not used with setup charges
			}
		}

		/// <summary>
		/// Returns null rather than an empty list, so callers that iterate it must check for null
		/// first.
		/// </summary>
		public AppliedCustomerPromotionList AppliedCustomerPromotions
		{
			get
			{
				// not used with setup charges
				return null;
			}
			set
			{
				// not used with setup charges
			}
		}

		/// <summary>
		/// These four taxable flags always report true and ignore assignment; the charge's own tax
		/// modes are held in Taxable and DealerTaxable.
		/// </summary>
		public bool CustomerIsTaxable
		{
			get { return true; }
			set { }
		}

		public bool DealerIsTaxable
		{
			get { return true; }
			set { }
		}

		public bool CustomerTaxableLocked
		{
			get { return true; }
			set { }
		}

		public bool DealerTaxableLocked
		{
			get { return true; }
			set { }
		}
        #endregion

        private CustomSetupChargeType m_iCustomSetupChargeType;
        /// <summary>
        /// Defaults to System and is set to Manual by the CustomSetupCharge constructor; both
        /// serializers store it as its integer value.
        /// </summary>
        public CustomSetupChargeType CustomSetupChargeType
        {
            get { return m_iCustomSetupChargeType; }
            set { m_iCustomSetupChargeType = value; }
        }

        private Int32 m_iCustomSetupChargeID;
        /// <summary>
        /// Holds the ID of the CustomSetupCharge record the charge was built from; it stays
        /// Int32.MinValue for a default charge.
        /// </summary>
        public Int32 CustomSetupChargeID
        {
            get { return m_iCustomSetupChargeID; }
            set { m_iCustomSetupChargeID = value; }
        }

        private bool m_bCustomSetupChargeEdited;
        /// <summary>
        /// Both non-default constructors reset it to false; only the setter or the loaders make it
        /// true.
        /// </summary>
        public bool CustomSetupChargeEdited
        {
            get { return m_bCustomSetupChargeEdited; }
            set { m_bCustomSetupChargeEdited = value; }
        }

        private UserContexts m_iUserContext;
        /// <summary>
        /// The default constructor never sets it, so a new charge starts at the enum's zero value
        /// until copied, assigned or loaded.
        /// </summary>
        public UserContexts UserContext
        {
            get { return m_iUserContext; }
            set { m_iUserContext = value; }
        }

        /// <summary>
        /// Always false and ignores assignment.
        /// </summary>
        public bool IndependentCustomerPrice
        {
            get { return false; }
            set { }
        }

        private Int32 m_iTax1ClientsTaxCodeID;
        /// <summary>
        /// The four tax-code IDs start at 0 and are only stored and serialized here; nothing in
        /// this class looks them up.
        /// </summary>
        public Int32 Tax1ClientsTaxCodeID
        {
            get { return m_iTax1ClientsTaxCodeID; }
            set { m_iTax1ClientsTaxCodeID = value; }
        }

        private Int32 m_iTax2ClientsTaxCodeID;
        public Int32 Tax2ClientsTaxCodeID
        {
            get { return m_iTax2ClientsTaxCodeID; }
            set { m_iTax2ClientsTaxCodeID = value; }
        }

        private Int32 m_iTax3ClientsTaxCodeID;
        public Int32 Tax3ClientsTaxCodeID
        {
            get { return m_iTax3ClientsTaxCodeID; }
            set { m_iTax3ClientsTaxCodeID = value; }
        }

        private Int32 m_iTax4ClientsTaxCodeID;
        public Int32 Tax4ClientsTaxCodeID
        {
            get { return m_iTax4ClientsTaxCodeID; }
            set { m_iTax4ClientsTaxCodeID = value; }
        }

        private bool m_bInvoiceable;
        /// <summary>
        /// Starts true; the XML loader turns it off on an unparsable value, as noted there.
        /// </summary>
        public bool Invoiceable
        {
            get { return m_bInvoiceable; }
            set { m_bInvoiceable = value; }
        }

        /// <summary>
        /// Like Discounts, each read returns a new empty list, so additions do not persist.
        /// </summary>
        public ZALDETIA.CommonLibrary.NameValue.clsNameValueVisibleList TwoStepCompanyDiscounts
        {
            get
            {
                return new ZALDETIA.CommonLibrary.NameValue.clsNameValueVisibleList();
            }
            set
            {

            }
        }
        /// <summary>
        /// Always 0 and ignores assignment.
        /// </summary>
        public double OriginalCustomerPrice
        {
            get
            {
                return 0;
            }
            set
            {

            }
        }


        /// <summary>
        /// Will define the contents of the configurator. Works with part configurator.
        /// value will be corrsponding ID column in brand or ParadigmConfiguration table
        /// </summary>
        public int BrandID { get; set; }


        /// <summary>
        /// Gets the XML serialization for this class
        /// </summary>
        /// <returns></returns>
        public virtual String GetSerialization()
        {
            
            // Build a string to hold our xml
            StringBuilder sbXML = new StringBuilder();
            // Settings come from XmlSettingHelper.GetSettings; the XML is collected in sbXML and
            // returned as text with SetupCharge as the root element.
            XmlWriter oXML = XmlWriter.Create(sbXML, XmlSettingHelper.GetSettings());

            oXML.WriteStartElement("SetupCharge");

            // Numbers are written with the invariant culture, so 1234.5 always appears as 1234.5
            // and never with a comma; LoadSerialization parses with the invariant culture too
            // unless the root carries a CultureInfo attribute, which this writer never adds.
            System.IFormatProvider provider = System.Globalization.CultureInfo.InvariantCulture;

            oXML.WriteStartElement("SetupChargeID");
            oXML.WriteString(this.m_gSetupChargeID.ToString());
            oXML.WriteEndElement();

            // The price fields are rounded to four decimals on output with Math.Round's default
            // midpoint rule (to even), so 1.23456 is written as 1.2346; the markup, freight, labor
            // and tax fields below are written at full precision.
            oXML.WriteStartElement("DealerPrice");
            oXML.WriteString(Math.Round(this.m_fDealerPrice, 4).ToString(provider));
            oXML.WriteEndElement();

            oXML.WriteStartElement("ListPrice");
            oXML.WriteString(Math.Round(this.m_fListPrice, 4).ToString(provider));
            oXML.WriteEndElement();

            oXML.WriteStartElement("Description");
            oXML.WriteString(this.m_sDescription);
            oXML.WriteEndElement();

            oXML.WriteStartElement("Name");
            oXML.WriteString(this.m_sName);
            oXML.WriteEndElement();

            // WriteRaw inserts the list's own XML unescaped inside LineItems; LoadSerialization
            // hands that element's InnerXml back to the list's loader.
            oXML.WriteStartElement("LineItems");
            oXML.WriteRaw(this.m_alLineItems.GetSerialization());
            oXML.WriteEndElement();

            oXML.WriteStartElement("CustomerPrice");
            oXML.WriteString(Math.Round(this.m_fCustomerPrice, 4).ToString(provider));
            oXML.WriteEndElement();

            oXML.WriteStartElement("MarkupPct");
            oXML.WriteString(this.m_fMarkupPct.ToString(provider));
            oXML.WriteEndElement();

            oXML.WriteStartElement("MarkupAmt");
            oXML.WriteString(this.m_fMarkupAmt.ToString(provider));
            oXML.WriteEndElement();

            oXML.WriteStartElement("DealerMarkupPct");
            oXML.WriteString(this.m_fDealerMarkupPct.ToString(provider));
            oXML.WriteEndElement();

            oXML.WriteStartElement("DealerMarkupAmt");
            oXML.WriteString(this.m_fDealerMarkupAmt.ToString(provider));
            oXML.WriteEndElement();

            oXML.WriteStartElement("FreightCharge");
            oXML.WriteString(this.m_fFreightCharge.ToString(provider));
            oXML.WriteEndElement();

            oXML.WriteStartElement("FreightPct");
            oXML.WriteString(this.m_fFreightPct.ToString(provider));
            oXML.WriteEndElement();
            
            oXML.WriteStartElement("LaborBucketAmt");
            oXML.WriteString(this.m_fLaborBucketAmt.ToString(provider));
            oXML.WriteEndElement();
            
            oXML.WriteStartElement("LaborBucketPct");
            oXML.WriteString(this.m_fLaborBucketPct.ToString(provider));
            oXML.WriteEndElement();

            // Booleans are written through bool.ToString as True or False, which bool.Parse in
            // LoadSerialization accepts.
            oXML.WriteStartElement("LaborTaxable");
            oXML.WriteString(this.m_bLaborTaxable.ToString());
            oXML.WriteEndElement();

            oXML.WriteStartElement("FreightTaxable");
            oXML.WriteString(this.m_bFreightTaxable.ToString());
            oXML.WriteEndElement();
            
            oXML.WriteStartElement("TwoStepMarkupPct");
            oXML.WriteString(this.m_fTwoStepMarkupPct.ToString(provider));
            oXML.WriteEndElement();

            oXML.WriteStartElement("TwoStepMarkupAmt");
            oXML.WriteString(this.m_fTwoStepMarkupAmt.ToString(provider));
            oXML.WriteEndElement();

            oXML.WriteStartElement("TwoStepPrice");
            oXML.WriteString(Math.Round(this.m_fTwoStepPrice, 4).ToString(provider));
            oXML.WriteEndElement();
            
            oXML.WriteStartElement("Tax1");
            oXML.WriteString(this.m_dTax1.ToString(provider));
            oXML.WriteEndElement();

            oXML.WriteStartElement("Tax2");
            oXML.WriteString(this.m_dTax2.ToString(provider));
            oXML.WriteEndElement();

            oXML.WriteStartElement("Tax3");
            oXML.WriteString(this.m_dTax3.ToString(provider));
            oXML.WriteEndElement();

            oXML.WriteStartElement("Tax4");
            oXML.WriteString(this.m_dTax4.ToString(provider));
            oXML.WriteEndElement();

            oXML.WriteStartElement("Tax3Frozen");
            oXML.WriteString(this.m_bTax3Frozen.ToString());
            oXML.WriteEndElement();

            oXML.WriteStartElement("Tax4Frozen");
            oXML.WriteString(this.m_bTax4Frozen.ToString());
            oXML.WriteEndElement();

            oXML.WriteStartElement("OriginalDealerPrice");
            oXML.WriteString(Math.Round(this.m_fOriginalDealerPrice, 4).ToString(provider));
            oXML.WriteEndElement();

            oXML.WriteStartElement("ApplyDiscToOverriddenDealerPrice");
            oXML.WriteString(m_bApplyDiscToOverriddenDealerPrice.ToString());
            oXML.WriteEndElement();

            oXML.WriteStartElement("OverriddenDealerPrice");
            oXML.WriteString(Math.Round(this.m_dOverriddenDealerPrice, 4).ToString(provider));
            oXML.WriteEndElement();

            oXML.WriteStartElement("OverrideDealerPrice");
            oXML.WriteString(m_bOverrideDealerPrice.ToString());
            oXML.WriteEndElement();

            oXML.WriteStartElement("Custom");
            oXML.WriteString(m_bCustom.ToString());
            oXML.WriteEndElement();

            oXML.WriteStartElement("DealerHandling");
            oXML.WriteString(this.DealerHandling.ToString(provider));
            oXML.WriteEndElement();

            oXML.WriteStartElement("DealerFreight");
            oXML.WriteString(this.DealerFreight.ToString(provider));
            oXML.WriteEndElement();

            oXML.WriteStartElement("DealerMisc");
            oXML.WriteString(this.DealerMisc.ToString(provider));
            oXML.WriteEndElement();

            // Enums are written as integers; the loader casts them back without checking they are
            // defined values.
            oXML.WriteStartElement("DealerHandlingTaxable");
            oXML.WriteString(Convert.ToInt32(this.DealerHandlingTaxable).ToString());
            oXML.WriteEndElement();

            oXML.WriteStartElement("DealerFreightTaxable");
            oXML.WriteString(Convert.ToInt32(this.DealerFreightTaxable).ToString());
            oXML.WriteEndElement();

            oXML.WriteStartElement("DealerMiscTaxable");
            oXML.WriteString(Convert.ToInt32(this.DealerMiscTaxable).ToString());
            oXML.WriteEndElement();

            oXML.WriteStartElement("Taxable");
            oXML.WriteString(Convert.ToInt32(this.Taxable).ToString());
            oXML.WriteEndElement();
            
            oXML.WriteStartElement("DealerTaxable");
            oXML.WriteString(Convert.ToInt32(this.DealerTaxable).ToString());
            oXML.WriteEndElement();

            oXML.WriteStartElement("CustomSetupChargeID");
            oXML.WriteString(this.CustomSetupChargeID.ToString());
            oXML.WriteEndElement();

            oXML.WriteStartElement("CustomSetupChargeType");
            oXML.WriteString(((Int32)this.CustomSetupChargeType).ToString());
            oXML.WriteEndElement();

            oXML.WriteStartElement("CustomSetupChargeEdited");
            oXML.WriteString(this.CustomSetupChargeEdited.ToString());
            oXML.WriteEndElement();

            oXML.WriteStartElement("AppliedToInvoice");
            oXML.WriteString(m_AppliedToInvoice.ToString());
            oXML.WriteEndElement();

            oXML.WriteStartElement("TotalSurtaxAmt");
            oXML.WriteString(this.m_mTotalSurtaxAmt.ToString(provider));
            oXML.WriteEndElement();

            oXML.WriteStartElement("UserContext");
            oXML.WriteString(((Int32)this.m_iUserContext).ToString());
            oXML.WriteEndElement();

            oXML.WriteStartElement("Tax1ClientsTaxCodeID");
            oXML.WriteString(this.Tax1ClientsTaxCodeID.ToString());
            oXML.WriteEndElement();

            oXML.WriteStartElement("Tax2ClientsTaxCodeID");
            oXML.WriteString(this.Tax2ClientsTaxCodeID.ToString());
            oXML.WriteEndElement();

            oXML.WriteStartElement("Tax3ClientsTaxCodeID");
            oXML.WriteString(this.Tax3ClientsTaxCodeID.ToString());
            oXML.WriteEndElement();

            oXML.WriteStartElement("Tax4ClientsTaxCodeID");
            oXML.WriteString(this.Tax4ClientsTaxCodeID.ToString());
            oXML.WriteEndElement();

            oXML.WriteStartElement("Invoiceable");
            oXML.WriteString(m_bInvoiceable.ToString());
            oXML.WriteEndElement();

            oXML.WriteStartElement("BrandID");
            oXML.WriteString(BrandID.ToString());
            oXML.WriteEndElement();

            oXML.WriteStartElement("ProductCode");
            oXML.WriteString(ProductCode);
            oXML.WriteEndElement();

            // Left out when Guid.Empty, and the loader then keeps whatever DealerVendorID the
            // target object already holds.
            if (DealerVendorID != Guid.Empty)
            {
                oXML.WriteStartElement("DealerVendorID");
                oXML.WriteString(DealerVendorID.ToString());
                oXML.WriteEndElement();
            }

            // Closes the SetupCharge root element opened at the start.
            oXML.WriteEndElement();

            // Flush and Close push the writer's buffered output into sbXML; reading sbXML before
            // this could give incomplete XML.
            oXML.Flush();
            oXML.Close();

            return sbXML.ToString();
        }

        /// <summary>
        /// Parses the text into an XmlDocument and loads from its root element. XmlResolver is set
        /// to null before LoadXml, so references to external resources in the text are not fetched.
        /// Malformed XML makes LoadXml throw before any field is changed.
        /// </summary>
        public virtual void LoadSerialization(string serialization)
        {
            XmlDocument oXML = new XmlDocument();
            oXML.XmlResolver = null;

            oXML.LoadXml(serialization);

            LoadSerialization(oXML.DocumentElement);
        }

        /// <summary>
        /// Applies each recognised child element of node to this object by matching its name; order
        /// does not matter, unknown elements, text and comments are skipped, and fields with no
        /// element keep their current values, so loading into a new object leaves the constructor
        /// defaults for anything absent. Most values use Parse and throw FormatException on bad
        /// text, leaving the fields handled earlier already changed.
        /// </summary>
        public virtual void LoadSerialization(XmlNode node)
        {
            System.IFormatProvider provider = System.Globalization.CultureInfo.InvariantCulture;

            // A CultureInfo attribute on the root switches number parsing to that culture; with
            // de-DE, 12,5 reads as 12.5. The true argument lets the machine's user overrides of
            // that culture apply.
            if (node.Attributes != null)
            {
                XmlNode xmlCulture = node.Attributes.GetNamedItem("CultureInfo");
                if (xmlCulture != null)
                {
                    provider = new System.Globalization.CultureInfo(xmlCulture.Value, true);
                }
            }
            foreach (XmlNode xmlChild in node.ChildNodes)
            {
                if (xmlChild.NodeType == XmlNodeType.Element)
                {
                    switch (xmlChild.Name)
                    {
                        // new Guid throws FormatException when the text is not a Guid.
                        case "SetupChargeID":
                            this.m_gSetupChargeID = new System.Guid(xmlChild.InnerText);
                            break;
                        // Prices are parsed as float and then assigned through the double setters,
                        // so the setters' rounding rules apply on load as well.
                        case "DealerPrice":
                            this.DealerPrice = float.Parse(xmlChild.InnerText, provider);
                            break;
                        case "ListPrice":
                            this.ListPrice = float.Parse(xmlChild.InnerText, provider);
                            break;
                        case "Description":
                            this.Description = xmlChild.InnerText;
                            break;
                        case "Name":
                            this.Name = xmlChild.InnerText;
                            break;
                        case "CustomerPrice":
                            this.CustomerPrice = float.Parse(xmlChild.InnerText, provider);
                            break;
                        case "MarkupPct":
                            this.MarkupPct = float.Parse(xmlChild.InnerText, provider);
                            break;
                        case "MarkupAmt":
                            this.MarkupAmt = float.Parse(xmlChild.InnerText, provider);
                            break;
                        case "DealerMarkupPct":
                            // NumberStyles.Currency also accepts a currency symbol, group
                            // separators and parentheses for negatives, so (2.5) reads as -2.5.
                            double dDealerMarkupPct;
                            bool parsed = double.TryParse(xmlChild.InnerText, System.Globalization.NumberStyles.Currency, provider, out dDealerMarkupPct);
                            // a value that is not a valid double (e.g. "--------------") is ignored
                            if (parsed)
                                this.DealerMarkupPct = dDealerMarkupPct;
                            break;
                        case "DealerMarkupAmt":
                            double dDealerMarkupAmt;
                            bool result = double.TryParse(xmlChild.InnerText, System.Globalization.NumberStyles.Currency, provider, out dDealerMarkupAmt);
                            if (result)
                                this.DealerMarkupAmt = dDealerMarkupAmt;
                            break;
                        case "FreightCharge":
                            this.FreightCharge = float.Parse(xmlChild.InnerText, provider);
                            break;
                        case "FreightPct":
                            this.FreightPct = float.Parse(xmlChild.InnerText, provider);
                            break;
                        case "LaborBucketAmt":
                            this.LaborBucketAmt = float.Parse(xmlChild.InnerText, provider);
                            break;
                        case "LaborBucketPct":
                            this.LaborBucketPct = float.Parse(xmlChild.InnerText, provider);
                            break;
                        case "LaborTaxable":
                            this.LaborTaxable = bool.Parse(xmlChild.InnerText);
                            break;
                        case "FreightTaxable":
                            this.FreightTaxable = bool.Parse(xmlChild.InnerText);
                            break;
                        case "TwoStepMarkupPct":
                            this.TwoStepMarkupPct = float.Parse(xmlChild.InnerText, provider);
                            break;
                        case "TwoStepMarkupAmt":
                            this.TwoStepMarkupAmt = float.Parse(xmlChild.InnerText, provider);
                            break;
                        case "TwoStepPrice":
                            this.TwoStepPrice = float.Parse(xmlChild.InnerText, provider);
                            break;
                        case "Tax1":
                            this.Tax1 = double.Parse(xmlChild.InnerText, provider);
                            break;
                        case "Tax2":
                            this.Tax2 = double.Parse(xmlChild.InnerText, provider);
                            break;
                        case "Tax3":
                            this.Tax3 = double.Parse(xmlChild.InnerText, provider);
                            break;
                        case "Tax4":
                            this.Tax4 = double.Parse(xmlChild.InnerText, provider);
                            break;
                        // Both spellings of the element name load into TotalSurtaxAmt;
                        // GetSerialization writes the TotalSurtaxAmt spelling.
                        case "TotalSurTaxAmt":
                        case "TotalSurtaxAmt":
                            this.TotalSurtaxAmt = decimal.Parse(xmlChild.InnerText, provider);
                            break;
                        case "Tax3Frozen":
                            this.Tax3Frozen = bool.Parse(xmlChild.InnerText);
                            break;
                        case "Tax4Frozen":
                            this.Tax4Frozen = bool.Parse(xmlChild.InnerText);
                            break;
                        case "OriginalDealerPrice":
                            this.OriginalDealerPrice = float.Parse(xmlChild.InnerText, provider);
                            break;
                        case "OverriddenDealerPrice":
                            this.OverriddenDealerPrice = float.Parse(xmlChild.InnerText, provider);
                            break;
                        case "ApplyDiscToOverriddenDealerPrice":
                            // Written to the field directly, which has the same effect as the
                            // setter since the setter does no more than assign.
                            this.m_bApplyDiscToOverriddenDealerPrice = bool.Parse(xmlChild.InnerText);
                            break;
                        case "OverrideDealerPrice":
                            this.OverrideDealerPrice = bool.Parse(xmlChild.InnerText);
                            break;
                        case "Custom":
                            this.Custom = bool.Parse(xmlChild.InnerText);
                            break;

                        case "LineItems":
                            // Passes the element's inner XML to the existing list, matching the
                            // WriteRaw in GetSerialization.
                            this.m_alLineItems.LoadSerialization(xmlChild.InnerXml);
                            break;

                        case "DealerHandling":
                            this.DealerHandling = float.Parse(xmlChild.InnerText, provider);
                            break;

                        case "DealerFreight":
                            this.DealerFreight = float.Parse(xmlChild.InnerText, provider);
                            break;

                        case "DealerMisc":
                            this.DealerMisc = float.Parse(xmlChild.InnerText, provider);
                            break;

                        case "DealerHandlingTaxable":
                            // The cast does not validate, so an integer outside
                            // TaxCalculationTypes loads as an undefined enum value rather than
                            // failing.
                            this.DealerHandlingTaxable = (TaxCalculationTypes)Convert.ToInt32(xmlChild.InnerText);
                            break;

                        case "DealerFreightTaxable":
                            this.DealerFreightTaxable = (TaxCalculationTypes)Convert.ToInt32(xmlChild.InnerText);
                            break;

                        case "DealerMiscTaxable":
                            this.DealerMiscTaxable = (TaxCalculationTypes)Convert.ToInt32(xmlChild.InnerText);
                            break;

                        case "Taxable":
                            this.Taxable = (TaxCalculationTypes)Convert.ToInt32(xmlChild.InnerText);
                            break;

                        case "DealerTaxable":
                            this.DealerTaxable = (TaxCalculationTypes)Convert.ToInt32(xmlChild.InnerText);
                            break;

                        case "CustomSetupChargeID":
                            this.CustomSetupChargeID = Int32.Parse(xmlChild.InnerText);
                            break;

                        case "CustomSetupChargeType":
                            // Enum.ToObject does not check the value either, so any integer
                            // becomes a CustomSetupChargeType.
                            this.CustomSetupChargeType = (CustomSetupChargeType)Enum.ToObject(typeof(CustomSetupChargeType), Int32.Parse(xmlChild.InnerText));
                            break;

                        case "CustomSetupChargeEdited":
                            this.CustomSetupChargeEdited = bool.Parse(xmlChild.InnerText);
                            break;

                        case "AppliedToInvoice":
                            this.m_AppliedToInvoice = bool.Parse(xmlChild.InnerText);
                            break;

                        case "UserContext":
                            this.UserContext = (UserContexts)Int32.Parse(xmlChild.InnerText);
                            break;

                        case "Tax1ClientsTaxCodeID":
                            this.Tax1ClientsTaxCodeID = Int32.Parse(xmlChild.InnerText);
                            break;

                        case "Tax2ClientsTaxCodeID":
                            this.Tax2ClientsTaxCodeID = Int32.Parse(xmlChild.InnerText);
                            break;

                        case "Tax3ClientsTaxCodeID":
                            this.Tax3ClientsTaxCodeID = Int32.Parse(xmlChild.InnerText);
                            break;

                        case "Tax4ClientsTaxCodeID":
                            this.Tax4ClientsTaxCodeID = Int32.Parse(xmlChild.InnerText);
                            break;

                        case "Invoiceable":
                            // TryParse writes straight into the field and sets it to false when
                            // the text is not True or False, so a malformed element turns
                            // Invoiceable off instead of throwing.
                            bool.TryParse(xmlChild.InnerText, out m_bInvoiceable);
                            break;

                        case "BrandID":
                            this.BrandID = int.Parse(xmlChild.InnerText);
                            break;

                        case "ProductCode":
                            this.ProductCode = xmlChild.InnerText;
                            break;

                        case "DealerVendorID":
                            // Only reached when the element exists, which GetSerialization
                            // arranges only for a non-empty DealerVendorID.
                            this.DealerVendorID = new Guid(xmlChild.InnerText);
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// Writes the state as a fixed sequence: the format version, each value in the order below
        /// with the line items nested in the middle, and the bit-flag block last.
        /// LoadBinarySerialization reads the same sequence with the matching call for each entry,
        /// so adding, removing or reordering a value on one side must be mirrored on the other and
        /// m_iBinarySerializeVersion increased. The result comes from
        /// SerializationWriter.ReturnData, given CalledFromParent.
        /// </summary>
        protected override byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer, bool CalledFromParent)
        {
            // The version goes first because the reader checks it before reading anything else.
            writer.WriteOptimized(m_iBinarySerializeVersion);

            ((System.IO.BinaryWriter)writer).Write(this.CustomerPrice);
            ((System.IO.BinaryWriter)writer).Write(this.CustomSetupChargeID);
            // The entries cast to BinaryWriter above use its fixed-width Write overloads and are
            // read back with the matching BinaryReader methods, while WriteOptimized and
            // WriteObject entries pair with ReadOptimized and ReadObject; using a different pair
            // for one value misaligns every value after it.
            writer.WriteOptimized(Convert.ToInt32(this.CustomSetupChargeType));
            // WriteObject stores the boxed value with its type, and the reader unboxes with a cast
            // that must match exactly, so DealerFreight must stay double and FreightPct float or
            // old data fails with InvalidCastException.
            writer.WriteObject(this.DealerFreight);
            writer.WriteOptimized(Convert.ToInt32(this.DealerFreightTaxable));
            writer.WriteObject(this.DealerHandling);
            writer.WriteOptimized(Convert.ToInt32(this.DealerHandlingTaxable));
            writer.WriteObject(this.DealerMisc);
            writer.WriteOptimized(Convert.ToInt32(this.DealerMiscTaxable));
            writer.WriteObject(this.DealerPrice);
            writer.WriteOptimized(Convert.ToInt32(this.DealerTaxable));
            ((System.IO.BinaryWriter)writer).Write(this.Description);
            writer.WriteObject(this.FreightCharge);
            writer.WriteObject(this.FreightPct);
            writer.WriteObject(this.LaborBucketAmt);
            writer.WriteObject(this.LaborBucketPct);
            // The line items write themselves into the same stream at this point, and the reader
            // must hand the stream to the list at the same point.
            this.LineItems.GetBinarySerialization(writer);
            ((System.IO.BinaryWriter)writer).Write(this.ListPrice);
            writer.WriteObject(this.MarkupAmt);
            writer.WriteObject(this.MarkupPct);
            writer.WriteObject(this.DealerMarkupAmt);
            writer.WriteObject(this.DealerMarkupPct);
            ((System.IO.BinaryWriter)writer).Write(this.Name);
            ((System.IO.BinaryWriter)writer).Write(this.OriginalDealerPrice);
            ((System.IO.BinaryWriter)writer).Write(this.OverriddenDealerPrice);
            // The ID is stored, so a binary reload keeps the charge's identity, unlike the copy
            // constructor.
            writer.Write(this.SetupChargeID);
            writer.WriteObject(this.Tax1);
            writer.WriteObject(this.Tax2);
            writer.WriteObject(this.Tax3);
            writer.WriteObject(this.Tax4);
            writer.WriteObject(this.TotalSurtaxAmt);
            writer.WriteOptimized(Convert.ToInt32(this.Taxable));
            writer.WriteObject(this.TwoStepMarkupAmt);
            writer.WriteObject(this.TwoStepMarkupPct);
            ((System.IO.BinaryWriter)writer).Write(this.TwoStepPrice);
            writer.WriteOptimized((Int32)UserContext);

            writer.WriteOptimized(this.Tax1ClientsTaxCodeID);
            writer.WriteOptimized(this.Tax2ClientsTaxCodeID);
            writer.WriteOptimized(this.Tax3ClientsTaxCodeID);
            writer.WriteOptimized(this.Tax4ClientsTaxCodeID);
            writer.WriteOptimized(this.BrandID);
            writer.WriteOptimized(this.ProductCode);
            // Always written here, even when Guid.Empty, unlike the XML form.
            writer.WriteOptimized(this.DealerVendorID);

            // Bit flags
            ((WeltaRia.WebCommon.WELLERIAWebServicesCommonBinarySerialization)this.GetBinarySerializationBitFlags()).GetBinarySerialization(writer);

            // CalledFromParent is passed on so the writer's data is returned according to whether
            // this charge is nested in a parent's serialization.
            return  WeltaRia.WebCommon.SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Reads the values back in the order GetBinarySerialization wrote them, assigning most
        /// through the property setters, so the rounding rules apply again on load.
        /// </summary>
        protected override void LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader reader, bool CalledFromParent)
        {
            // Data written under a different m_iBinarySerializeVersion is refused with an
            // exception before any field is set.
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
            {
                throw (new Exception(WeltaRia.WebCommon.SerializationReader.GetVersionMismatchMessage()));
            }
            
            // CustomerPrice was written with the BinaryWriter double overload, so it is read with
            // ReadDouble at exactly this position.
            this.CustomerPrice = ((System.IO.BinaryReader)reader).ReadDouble();
            this.CustomSetupChargeID = ((System.IO.BinaryReader)reader).ReadInt32();
            this.CustomSetupChargeType = (CustomSetupChargeType)reader.ReadOptimizedInt32();
            this.DealerFreight = (double)reader.ReadObject();
            this.DealerFreightTaxable = (TaxCalculationTypes)reader.ReadOptimizedInt32();
            this.DealerHandling = (double)reader.ReadObject();
            this.DealerHandlingTaxable = (TaxCalculationTypes)reader.ReadOptimizedInt32();
            this.DealerMisc = (double)reader.ReadObject();
            this.DealerMiscTaxable = (TaxCalculationTypes)reader.ReadOptimizedInt32();
            this.DealerPrice = (double)reader.ReadObject();
            this.DealerTaxable = (TaxCalculationTypes)reader.ReadOptimizedInt32();
            this.Description = ((System.IO.BinaryReader)reader).ReadString();
            this.FreightCharge = (double)reader.ReadObject();
            // Unboxed as float because FreightPct was boxed as float; LaborBucketPct and the
            // two-step markups below follow the same rule.
            this.FreightPct = (float)reader.ReadObject();
            this.LaborBucketAmt = (double)reader.ReadObject();
            this.LaborBucketPct = (float)reader.ReadObject();
            // The list reads its own entries from the shared reader, leaving the position on
            // ListPrice for the next line.
            this.LineItems.LoadBinarySerialization(reader);
            this.ListPrice = ((System.IO.BinaryReader)reader).ReadDouble();
            this.MarkupAmt = (double)reader.ReadObject();
            this.MarkupPct = (double)reader.ReadObject();
            this.DealerMarkupAmt = (double)reader.ReadObject();
            this.DealerMarkupPct = (double)reader.ReadObject();
            this.Name = ((System.IO.BinaryReader)reader).ReadString();
            this.OriginalDealerPrice = ((System.IO.BinaryReader)reader).ReadDouble();
            this.OverriddenDealerPrice = ((System.IO.BinaryReader)reader).ReadDouble();
            this.SetupChargeID = reader.ReadGuid();
            this.Tax1 = (double)reader.ReadObject();
            this.Tax2 = (double)reader.ReadObject();
            this.Tax3 = (double)reader.ReadObject();
            this.Tax4 = (double)reader.ReadObject();
            // Unboxed as decimal to match the boxed decimal TotalSurtaxAmt, then rounded to two
            // decimals again by its setter.
            this.TotalSurtaxAmt = (decimal)reader.ReadObject();
            this.Taxable = (TaxCalculationTypes)reader.ReadOptimizedInt32();
            this.TwoStepMarkupAmt = (float)reader.ReadObject();
            this.TwoStepMarkupPct = (float)reader.ReadObject();
            this.TwoStepPrice = ((System.IO.BinaryReader)reader).ReadDouble();
            this.UserContext = (UserContexts)reader.ReadOptimizedInt32();

            this.Tax1ClientsTaxCodeID = reader.ReadOptimizedInt32();
            this.Tax2ClientsTaxCodeID = reader.ReadOptimizedInt32();
            this.Tax3ClientsTaxCodeID = reader.ReadOptimizedInt32();
            this.Tax4ClientsTaxCodeID = reader.ReadOptimizedInt32();
            this.BrandID = reader.ReadOptimizedInt32();
            // The writer used WriteOptimized for ProductCode, so it is read with
            // ReadOptimizedString; the two encodings must agree for the following fields to
            // line up.
            this.ProductCode = reader.ReadOptimizedString();
            // Pairs with WriteOptimized of the Guid on the writing side.
            DealerVendorID = reader.ReadOptimizedGuid();

            // Bit flags
            WeltaRia.WebCommon.FENMEROBitContainerCollection oFlags = new ParadigmPlus.WebCommon.FENMEROBitContainerCollection();
            ((WeltaRia.WebCommon.WELLERIAWebServicesCommonBinarySerialization)oFlags).LoadBinarySerialization(reader);

            // The flags are applied last, matching where GetBinarySerialization put the block, and
            // they overwrite the boolean fields through their setters.
            ReadBinarySerializationBitFlags(oFlags);

            // Close the stream if we are sure that this is the last binary serialization call
            if (!CalledFromParent)
            {
                ((System.IO.BinaryReader)reader).Close();
            }
        }

        /// <summary>
        /// Collects the twelve boolean values into a container keyed by name;
        /// ReadBinarySerializationBitFlags must use the same key strings, since a key renamed on
        /// one side only no longer matches the other.
        /// </summary>
        private WeltaRia.WebCommon.FENMEROBitContainerCollection GetBinarySerializationBitFlags()
        {
            // Create a container for the flags
            WeltaRia.WebCommon.FENMEROBitContainerCollection oFlags = new ParadigmPlus.WebCommon.FENMEROBitContainerCollection();

            oFlags["AppliedToInvoice"] = this.AppliedToInvoice;
            oFlags["ApplyDiscToOverriddenDealerPrice"] = this.ApplyDiscToOverriddenDealerPrice;
            oFlags["Custom"] = this.Custom;
            oFlags["CustomSetupChargeEdited"] = this.CustomSetupChargeEdited;
            oFlags["Discountable"] = this.Discountable;
            oFlags["FreightTaxable"] = this.FreightTaxable;
            oFlags["LaborTaxable"] = this.LaborTaxable;
            oFlags["OverrideDealerDiscount"] = this.OverrideDealerDiscount;
            oFlags["OverrideDealerPrice"] = this.OverrideDealerPrice;
            oFlags["Tax3Frozen"] = this.Tax3Frozen;
            oFlags["Tax4Frozen"] = this.Tax4Frozen;
            oFlags["Invoiceable"] = this.Invoiceable;

            return oFlags;
        }

        /// <summary>
        /// Reads the bit flags
        /// </summary>
        /// <param name="flags"></param>
        private void ReadBinarySerializationBitFlags(WeltaRia.WebCommon.FENMEROBitContainerCollection flags)
        {
            // Restores each flag from the same key strings used when writing.
            this.AppliedToInvoice = flags["AppliedToInvoice"];
            this.ApplyDiscToOverriddenDealerPrice = flags["ApplyDiscToOverriddenDealerPrice"];
            this.Custom = flags["Custom"];
            this.CustomSetupChargeEdited = flags["CustomSetupChargeEdited"];
            // Discountable's setter ignores the value, so this line leaves the object as it was;
            // the key is still read for symmetry with the writer.
            this.Discountable = flags["Discountable"];
            this.FreightTaxable = flags["FreightTaxable"];
            this.LaborTaxable = flags["LaborTaxable"];
            this.OverrideDealerDiscount = flags["OverrideDealerDiscount"];
            this.OverrideDealerPrice = flags["OverrideDealerPrice"];
            this.Tax3Frozen = flags["Tax3Frozen"];
            this.Tax4Frozen = flags["Tax4Frozen"];
            this.Invoiceable = flags["Invoiceable"];
        }

        /// <summary>
        /// Returns Name, which is an empty string for a default charge.
        /// </summary>
        public override string ToString()
        {
            return this.Name;
        }

        /// <summary>
        ///  create a new setup charge that is an entirely new object
        /// </summary>
        /// <returns></returns>
        public SetupCharge SmartClone()
        {

            // Goes through the copy constructor, so the clone gets a new SetupChargeID, a reset
            // CustomSetupChargeEdited and its own line-item list built from the source's item IDs.
            return new SetupCharge(this);

        }

        /// <summary>
        /// Writes a dealer rate into Tax3 and returns true only when it stored it. Nothing changes
        /// when Tax3Frozen is set or the rate already equals Tax3. A nonzero rate is stored only
        /// when DealerTaxable is Yes or Tax1Only, while 0 is always accepted, so a rate can be
        /// cleared on a non-taxable charge. With DealerTaxable No and Tax3 at 0.05, passing 0.07
        /// returns false and keeps 0.05; passing 0 returns true and sets Tax3 to 0. The value
        /// passes through the Tax3 setter's percent rounding.
        /// </summary>
        public bool SetDealerTax1(double dDealerTax1)
        {
            bool oRV = false;
            if (!Tax3Frozen)
            {
                if (Tax3 != dDealerTax1)
                {
                    if (dDealerTax1 == 0 || DealerTaxable == TaxCalculationTypes.Yes || DealerTaxable == TaxCalculationTypes.Tax1Only)
                    {
                        oRV = true;
                        Tax3 = dDealerTax1;

                    }
                }

            }

            return oRV;
        }

        /// <summary>
        /// Same rule as SetDealerTax1 but for Tax4, guarded by Tax4Frozen and allowed for nonzero
        /// rates when DealerTaxable is Yes or Tax2Only.
        /// </summary>
        public bool SetDealerTax2(double dDealerTax2)
        {
            bool oRV = false;

            if (!Tax4Frozen)
            {
                if (Tax4 != dDealerTax2)
                {
                    if (dDealerTax2 == 0 || DealerTaxable == TaxCalculationTypes.Yes || DealerTaxable == TaxCalculationTypes.Tax2Only)
                    {
                        oRV = true;
                        Tax4 = dDealerTax2;

                    }
                }
            }

            return oRV;
        }

        /// <summary>
        /// Turns a client tax code into the two customer tax rates and hands them to
        /// Pricing.UpdateTaxField, returning what it reports; a null tax code changes nothing and
        /// returns false. Each group's total from GetTotalTaxForGroup is divided by 100 and, unless
        /// PercentRoundingPrecision is -1, rounded to that many decimals, so a group total of 8.25
        /// becomes 0.0825.
        /// </summary>
        public bool SetCustomerPricingInfoFromTaxCode(ClientTaxCode oTaxCode)
        {
            bool oRV = false;
            if (oTaxCode != null)
            {
                // get customer tax info...
                List<KeyValuePair<TaxFieldTypes, Double>> oTaxFields = new List<KeyValuePair<TaxFieldTypes, double>>();

                double dTax1Addback = oTaxCode.GetTotalTaxForGroup(ClientTaxCodeGroups.GroupOne) / 100.0;
                if (clsQuotation.PercentRoundingPrecision != -1)
                    dTax1Addback = System.Math.Round(dTax1Addback, clsQuotation.PercentRoundingPrecision, MidpointRounding.AwayFromZero);

                double dTax2Addback = oTaxCode.GetTotalTaxForGroup(ClientTaxCodeGroups.GroupTwo) / 100.0;
                if (clsQuotation.PercentRoundingPrecision != -1)
                    dTax2Addback = System.Math.Round(dTax2Addback, clsQuotation.PercentRoundingPrecision, MidpointRounding.AwayFromZero);

                oTaxFields.Add(new KeyValuePair<TaxFieldTypes, double>(TaxFieldTypes.CustomerTax1, dTax1Addback));
                oTaxFields.Add(new KeyValuePair<TaxFieldTypes, double>(TaxFieldTypes.CustomerTax2, dTax2Addback));

                // The |= keeps oRV true when the update reports a change; the false argument is
                // passed through unchanged.
                oRV |= Pricing.UpdateTaxField(oTaxFields, this, false);
            }
            return oRV;
        }

        /// <summary>
        /// Copies the tax code's shipping, handling and misc taxable defaults onto
        /// DealerFreightTaxable, DealerHandlingTaxable and DealerMiscTaxable, and returns true when
        /// at least one of them differed. A null tax code changes nothing and returns false.
        /// </summary>
        public bool SetDealerPricingInfoFromTaxCode(ClientTaxCode oTaxCode)
        {
            bool oRV = false;
            if (oTaxCode != null)
            {
                // get dealer tax info...

                if (DealerFreightTaxable != oTaxCode.ShippingTaxableDefault)
                {
                    oRV = true;
                    DealerFreightTaxable = oTaxCode.ShippingTaxableDefault;
                }

                if (DealerHandlingTaxable != oTaxCode.HandlingTaxableDefault)
                {
                    oRV = true;
                    DealerHandlingTaxable = oTaxCode.HandlingTaxableDefault;
                }

                if (DealerMiscTaxable != oTaxCode.MiscTaxableDefault)
                {
                    oRV = true;
                    DealerMiscTaxable = oTaxCode.MiscTaxableDefault;
                }
            }
            return oRV;
        }

        /// <summary>
        /// Always reports a retention of 0 and returns false; a setup charge keeps no retention
        /// percentage.
        /// </summary>
        public bool GetRetentionPercentage(out float fRetentionPct)
        {
            fRetentionPct = 0;
            return false;
        }

        /// <summary>
        /// Ignores the value, so a later GetRetentionPercentage still reports 0.
        /// </summary>
        public void SetRetentionPercentage(float fRetentionPct)
        {
        }
        #endregion
    }   // class SetupCharge
}
