/*
 * Holds one invoice line item's prices, quantities, taxes, charges, discounts and work orders, and
 * serializes them as XML for invoice output. Most members are plain stored values. The computed
 * members (ReturnPrice, HasAdjustedReturnUnits, HasBeenAffirmed and Service) read the WorkOrders
 * collection together with IsReturn, DealerPrice and ConfiguratorType. LIOrder.GenerateXML writes
 * a flat run of sibling elements with no root, calling ReturnPrice for return lines and folding
 * work-order dates, tracking numbers and discounts into summary elements.
 * LIOrderCollection.GenerateXML wraps each item's output in a LineItem element. WorkOrders must be
 * assigned before HasBeenAffirmed is read, or before return amounts are computed, because those
 * members enumerate it directly.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Text;
using System.Xml;

namespace ZALDETIA.CommonLibrary.Invoicing
{
	
	/// <summary>
	///		Invoice-Specific LineItem Class
	/// </summary>
	public class LIOrder 
	{
		/// <summary>
		/// Discount amounts are kept as decimal, unlike the double prices; the constructor zeroes
		/// them and GenerateXML writes each one with the "N" format.
		/// </summary>
		public decimal DealerPriceDiscount { get; set; }
		public decimal DealerPriceDiscountForChargeCalculation { get; set; }
		public decimal DealerShippingChargeDiscount { get; set; }
		public decimal DealerHandlingChargeDiscount { get; set; }
		public decimal DealerMiscChargeDiscount { get; set; }
		public decimal DealerPackingChargeDiscount { get; set; }
		public decimal CustomerPriceDiscount { get; set; }
		public decimal CustomerPriceDiscountForChargeCalculation { get; set; }
		public decimal CustomerFreightAmountDiscount { get; set; }
		public decimal CustomerLaborAmountDiscount { get; set; }

        /// <summary>
        /// The constructor does not set this, so it starts at the enum's default value; Service
        /// counts a ServiceOrder value as a service line even when the stored flag is false.
        /// </summary>
        private ConfiguratorTypes m_ConfiguratorType;
		private Guid m_gLineItemID;
		private string m_sLineItemName;
		private int m_iLineNumber;
		private double m_fDealerPrice;
		private double m_fManufacturerPrice;
		private double m_fTax3;
		private double m_fTax4;
		private double m_fQuantity;
		private double m_fQuantityShipped;
		private double m_fQuantityInvoiced;
		private double m_fCurrentQuantityInvoiced;
		private double m_fQuantityInThisInvoice;
		private double m_fQuantityCanceled;
		private double m_fDealerExtendedPrice;
		private string m_sDescription;
		private Guid m_gLineItemMasterID;
		private string m_sLineItemMasterName;
		private int m_iLineItemMasterNumber;
		private string m_sLineItemImage;
		/// <summary>
		/// Null until assigned. ReturnPrice (for return lines), HasAdjustedReturnUnits (for return
		/// lines) and HasBeenAffirmed enumerate it directly, while GenerateXML skips it when it is
		/// null.
		/// </summary>
		private WorkOrderInfoCollection m_oWorkOrders;
		private LineItemExtraData m_oExtraData;
		private DateTime m_dtLineItemLatestShipDate;
		private string m_sLineItemMasterImage;
		private string m_sLIShippingMethodName;
		private string m_sProjectName;
		private string m_sMarkCarton;
		private double m_fExtraCharges;
		private string m_sLineItemRoom;
        private bool m_IsReturn;
        private double m_fTax1;
        private double m_fTax2;
        private double m_fCustomerPrice;
        private double m_fCustomerExtendedPrice;
        private double m_fFreightCharge;
        private double m_fFreightPct;
        private double m_fLaborCharge;
        private double m_fLaborPct;
        private bool m_IsLaborTaxable;
        private bool m_IsFreightTaxable;
        private bool m_IsDealerTaxExempt;
        private bool m_IsCustomerTaxExempt;
        /// <summary>
        /// Null until assigned; GenerateXML then writes an empty Discounts element and a total of
        /// 0.
        /// </summary>
        private List<LineItemDiscount> m_Discounts;
        string m_sSKUNumber;
        string m_sSKUDescription;
        string m_sLIMSKUNumber;
        string m_sLIMSKUDescription;
        bool m_ManufacturingNotRequired;
        bool m_bIsService;
        private double m_fQuantityAffirmed;
        /// <summary>
        /// Install charge amounts are decimal, unlike the double freight, labor and price fields.
        /// </summary>
        private decimal m_dInvoicedInstallCharges, m_dTotalDealerInstallCharges, m_dTotalCustomerInstallCharges, m_dInstallChargesInThisInvoice, m_dInstallChargesToBeInvoiced;
        private TaxCalculationTypes m_eDealerFreightTaxable;
        private TaxCalculationTypes m_eDealerHandlingTaxable;
        private TaxCalculationTypes m_eDealerMiscTaxable;
        private double m_fDealerFreight;
        private double m_fDealerHandling;
        private double m_fDealerMisc;
        private double m_fUnitRetention;
        private string m_sManufacturingBranch = "";
        private bool m_IsScreen;

		/// <summary>
		/// ProjectName, MarkCarton and the four SKU strings start as empty strings because
		/// GenerateXML calls ToString on them, which would throw NullReferenceException on null.
		/// LineItemName, Description, the image names and the room start null.
		/// </summary>
		public LIOrder()
		{
			m_sProjectName = string.Empty;
			m_sMarkCarton = string.Empty;
			m_gLineItemID = Guid.Empty;
			m_sLineItemName = null;
			m_iLineNumber = 0;
			m_fDealerPrice = 0;
			m_fManufacturerPrice = 0;
			m_fTax3 = 0;
			m_fTax4 = 0;
			m_fQuantity = 0;
			m_fQuantityShipped = 0;
			m_fQuantityInvoiced = 0;
			m_fCurrentQuantityInvoiced = 0;
			m_fQuantityInThisInvoice = 0;
			m_fQuantityCanceled = 0;
			m_fDealerExtendedPrice = 0;
			m_sDescription = null;
			m_gLineItemMasterID = Guid.Empty;
			m_sLineItemMasterName = null;
			m_iLineItemMasterNumber = 0;
			m_sLineItemImage = null;
			m_oWorkOrders = null;
			m_oExtraData = null;
			// DateTime.MinValue serves as the unset date here, which is also how GenerateXML
			// treats work-order ship and completion dates.
			m_dtLineItemLatestShipDate = DateTime.MinValue;
			m_sLineItemMasterImage = null;
			m_sLineItemRoom = null;
			m_sLIShippingMethodName = string.Empty;
			m_fExtraCharges = 0;
			m_Discounts = null;
            m_sSKUNumber = string.Empty;
            m_sSKUDescription = string.Empty;
            m_sLIMSKUNumber = string.Empty;
            m_sLIMSKUDescription = string.Empty;
            m_fUnitRetention = 0;

            DealerPriceDiscount = 0m;
            DealerPriceDiscountForChargeCalculation = 0m;
            DealerShippingChargeDiscount = 0m;
            DealerHandlingChargeDiscount = 0m;
            DealerMiscChargeDiscount = 0m;
            DealerPackingChargeDiscount = 0m;
            CustomerPriceDiscount = 0m;
            CustomerPriceDiscountForChargeCalculation = 0m;
            CustomerFreightAmountDiscount = 0m;
            CustomerLaborAmountDiscount = 0m;
        }

        public double DealerFreight
        {
            get { return m_fDealerFreight; }
            set { m_fDealerFreight = value; }
        }

        public double DealerHandling
        {
            get { return m_fDealerHandling; }
            set { m_fDealerHandling = value; }
        }

        public double DealerMisc
        {
            get { return m_fDealerMisc; }
            set { m_fDealerMisc = value; }
        }

        public TaxCalculationTypes DealerFreightTaxable
        {
            get { return m_eDealerFreightTaxable; }
            set { m_eDealerFreightTaxable = value; }
        }

        public TaxCalculationTypes DealerHandlingTaxable
        {
            get { return m_eDealerHandlingTaxable; }
            set { m_eDealerHandlingTaxable = value; }
        }

        public TaxCalculationTypes DealerMiscTaxable
        {
            get { return m_eDealerMiscTaxable; }
            set { m_eDealerMiscTaxable = value; }
        }

        public decimal InstallChargesToBeInvoiced
        {
            get { return m_dInstallChargesToBeInvoiced; }
            set { m_dInstallChargesToBeInvoiced = value; }
        }

        public decimal InstallChargesInThisInvoice
        {
            get { return m_dInstallChargesInThisInvoice; }
            set { m_dInstallChargesInThisInvoice = value; }
        }

        public decimal TotalDealerInstallCharges
        {
            get { return m_dTotalDealerInstallCharges; }
            set { m_dTotalDealerInstallCharges = value; }
        }

        public decimal TotalCustomerInstallCharges
        {
            get { return m_dTotalCustomerInstallCharges; }
            set { m_dTotalCustomerInstallCharges = value; }
        }

        public decimal InvoicedInstallCharges
        {
            get { return m_dInvoicedInstallCharges; }
            set { m_dInvoicedInstallCharges = value; }
        }

        public Quotation.ProductionStatus ProductionStatus { get; set; }

        /// <summary>
        /// Computes a return line's signed dealer amount by subtracting each counted work order's
        /// amount from zero. With ForSubtotal, only invoiced work orders whose status matches
        /// ForPaperwork are counted; without it, every work order counts and ForPaperwork has no
        /// effect. Each counted work order removes its returned unit's AdjustedPrice times
        /// WorkOrderQuantity, or one DealerPrice when no returned unit applies. Example: an
        /// adjusted price of 40 with quantity 2, plus one work order without a returned unit at a
        /// DealerPrice of 50, gives -80 - 50 = -130.
        /// </summary>
        public double ReturnPrice (bool ForSubtotal, bool ForPaperwork)
        {
            double price = 0.0;
            if (IsReturn)
            {
                foreach (WorkOrderInfoForInvoicing wo in WorkOrders)
                {
                    // In subtotal mode, ForPaperwork true selects work orders already in Invoiced
                    // status and false selects those in ToBeInvoiced status; in both cases the
                    // work order's Invoiced flag must also be true.
                    if (ForSubtotal)
                    {
                        if (wo.Invoiced && ((ForPaperwork && wo.Status == WorkOrderInfoEnum.Invoiced) ||
                            (!ForPaperwork && wo.Status == WorkOrderInfoEnum.ToBeInvoiced)))
                        {
                            // In subtotal mode, any attached returned unit uses its adjusted
                            // price, even one whose ReturnedUnitID is 0, unlike the non-subtotal
                            // branch below.
                            if (wo.ReturnedUnit != null)
                            {
                                price = price - Convert.ToDouble(wo.ReturnedUnit.AdjustedPrice) * wo.WorkOrderQuantity;
                            }
                            else
                            {
                                // Without a returned unit, one unit at DealerPrice is subtracted
                                // whatever the WorkOrderQuantity is; for example, a quantity of 3
                                // at a price of 50 still subtracts 50.
                                price -= m_fDealerPrice;
                            }
                        }
                    }
                    else
                    {
                        // Outside subtotal mode, a returned unit counts only when its
                        // ReturnedUnitID is non-zero; otherwise the work order falls back to one
                        // DealerPrice.
                        if (wo.ReturnedUnit != null && wo.ReturnedUnit.ReturnedUnitID != 0)
                        {
                            price = price - Convert.ToDouble(wo.ReturnedUnit.AdjustedPrice) * wo.WorkOrderQuantity;
                        }
                        else
                        {
                            price -= m_fDealerPrice;
                        }
                    }
                }
                
                // With no work orders the loop subtracts nothing, so the stored
                // DealerExtendedPrice is returned unchanged, with whatever sign it was stored
                // with.
                if (WorkOrders.Count == 0)
                    price = m_fDealerExtendedPrice;
            }
            else
            {
                // A non-return line yields the negated unit DealerPrice (for example, -50 for a
                // price of 50), not an extended amount; GenerateXML calls ReturnPrice only for
                // return lines.
                price = -m_fDealerPrice;
            }

            return price;
        }

        /// <summary>
        /// True when a return line has a returned unit with a non-zero ID whose adjusted price
        /// times work-order quantity differs from the unit DealerPrice. For example, an adjusted
        /// price of 25 with quantity 2 gives 50, which equals a DealerPrice of 50 and is not
        /// counted. Non-return lines always give false.
        /// </summary>
        public bool HasAdjustedReturnUnits
        {
            get
            {
                if (IsReturn)
                {
                    foreach (WorkOrderInfoForInvoicing wo in WorkOrders)
                    {
                        if (wo.ReturnedUnit != null &&
                            wo.ReturnedUnit.ReturnedUnitID != 0 &&
                            Convert.ToDouble(wo.ReturnedUnit.AdjustedPrice) * wo.WorkOrderQuantity != m_fDealerPrice)
                        {
                            return true;   
                        }
                    } 
                }
                return false;
            }
        }

        /// <summary>
        /// True when the stored flag is set or the configurator type is ServiceOrder, so setting
        /// Service to false does not clear it for ServiceOrder lines.
        /// </summary>
        public bool Service
        {
            get
            {
                return m_bIsService || ConfiguratorType == ConfiguratorTypes.ServiceOrder;
            }
            set
            {
                m_bIsService = value;
            }
        }

        public bool ServiceOrderInvoicableBasedOnAppointments { get; set; }

        public bool ManufacturingNotRequired
        {
            get { return m_ManufacturingNotRequired; }
            set { m_ManufacturingNotRequired = value; }
        }

        public bool DealerTaxExempt
        {
            get { return m_IsDealerTaxExempt; }
            set { m_IsDealerTaxExempt = value; }
        }

        public bool IsCustomerTaxExempt
        {
            get { return m_IsCustomerTaxExempt; }
            set { m_IsCustomerTaxExempt = value; }
        }

        public double Tax1
        {
            get { return m_fTax1; }
            set { m_fTax1 = value; }
        }
        public double Tax2
        {
            get { return m_fTax2; }
            set { m_fTax2 = value; }
        }
        public double CustomerPrice
        {
            get { return m_fCustomerPrice; }
            set { m_fCustomerPrice = value; }
        }
        public double CustomerExtendedPrice
        {
            get { return m_fCustomerExtendedPrice; }
            set { m_fCustomerExtendedPrice = value; }
        }
        public double FreightCharge
        {
            get { return m_fFreightCharge; }
            set { m_fFreightCharge = value; }
        }
        public double FreightPct
        {
            get { return m_fFreightPct; }
            set { m_fFreightPct = value; }
        }
        public double LaborCharge
        {
            get { return m_fLaborCharge; }
            set { m_fLaborCharge = value; }
        }
        public double LaborPct
        {
            get { return m_fLaborPct; }
            set { m_fLaborPct = value; }
        }

        public bool IsLaborTaxable
        {
            get { return m_IsLaborTaxable; }
            set { m_IsLaborTaxable = value; }
        }
        public bool IsFreightTaxable
        {
            get { return m_IsFreightTaxable; }
            set { m_IsFreightTaxable = value; }
        }

        public string ManufacturingBranch
        {
            get { return m_sManufacturingBranch; }
            set { m_sManufacturingBranch = value; }
        }

        /// <summary>
        /// True as soon as any work order's returned unit has an AffirmDate other than
        /// DateTime.MinValue. It does not check IsReturn, and it enumerates WorkOrders, so
        /// WorkOrders must be non-null when this is read.
        /// </summary>
        public bool HasBeenAffirmed
        {
            get
            {
                foreach (WorkOrderInfoForInvoicing wo in WorkOrders)
                {
                    if (wo.ReturnedUnit != null && wo.ReturnedUnit.AffirmDate != DateTime.MinValue)
                        return true;
                }
                return false;
            }
        }

        /// <summary>
        /// Switches ReturnPrice, HasAdjustedReturnUnits and the extended-price elements of
        /// GenerateXML to work-order-based return amounts; GenerateXML writes it under the element
        /// name IsRGA.
        /// </summary>
        public bool IsReturn
        {
            get { return m_IsReturn; }
            set { m_IsReturn = value; }
        }
		public string ProjectName
		{
			get
			{
				return m_sProjectName;
			}

			set
			{
				m_sProjectName = value;
			}
		}
	

		public string MarkCarton
		{
			get
			{
				return m_sMarkCarton;
			}

			set
			{
				m_sMarkCarton = value;
			}
		}

		public ConfiguratorTypes ConfiguratorType
		{
			get
			{
				return m_ConfiguratorType;
			}

			set
			{
				m_ConfiguratorType = value;
			}
		}

		public Guid LineItemID
		{
			get
			{
				return m_gLineItemID;
			}

			set
			{
				m_gLineItemID = value;
			}
		}

		public string LineItemName
		{
			get
			{
				return m_sLineItemName;
			}

			set
			{
				m_sLineItemName = value;
			}
		}

        public string LineItemRoom
        {
            get
            {
                return m_sLineItemRoom;
            }

            set
            {
                m_sLineItemRoom = value;
            }
        }

		public int LineNumber
		{
			get
			{
				return m_iLineNumber;
			}

			set
			{
				m_iLineNumber = value;
			}
		}

		public double DealerPrice
		{
			get
			{
				return m_fDealerPrice;
			}

			set
			{
				m_fDealerPrice = value;
			}
		}

		public double ManufacturerPrice
		{
			get
			{
				return m_fManufacturerPrice;
			}

			set
			{
				m_fManufacturerPrice = value;
			}
		}

		public double Tax3
		{
			get
			{
				return m_fTax3;
			}

			set
			{
				m_fTax3 = value;
			}
		}

		public double Tax4
		{
			get
			{
				return m_fTax4;
			}

			set
			{
				m_fTax4 = value;
			}
		}

		public double Quantity
		{
			get
			{
				return m_fQuantity;
			}

			set
			{
				m_fQuantity = value;
			}
		}

		public double QuantityShipped
		{
			get
			{
				return m_fQuantityShipped;
			}

			set
			{
				m_fQuantityShipped = value;
			}
		}

		public double QuantityInvoiced
		{
			get
			{
				return m_fQuantityInvoiced;
			}

			set
			{
				m_fQuantityInvoiced = value;
			}
		}

		public double CurrentQuantityInvoiced
		{
			get
			{
				return m_fCurrentQuantityInvoiced;
			}

			set
			{
				m_fCurrentQuantityInvoiced = value;
			}
		}

		public double QuantityInThisInvoice
		{
			get
			{
				return m_fQuantityInThisInvoice;
			}

			set
			{
				m_fQuantityInThisInvoice = value;
			}
		}

		public double QuantityCanceled
		{
			get
			{
				return m_fQuantityCanceled;
			}

			set
			{
				m_fQuantityCanceled = value;
			}
		}

        public double QuantityAffirmed
        {
            get
            {
                return m_fQuantityAffirmed;
            }

            set
            {
                m_fQuantityAffirmed = value;
            }
        }

		public double DealerExtendedPrice
		{
			get
			{
				return m_fDealerExtendedPrice;
			}

			set
			{
				m_fDealerExtendedPrice = value;
			}
		}

		public string Description
		{
			get
			{
				return m_sDescription;
			}

			set
			{
				m_sDescription = value;
			}
		}

		public Guid LineItemMasterID
		{
			get
			{
				return m_gLineItemMasterID;
			}

			set
			{
				m_gLineItemMasterID = value;
			}
		}

		public string LineItemMasterName
		{
			get
			{
				return m_sLineItemMasterName;
			}

			set
			{
				m_sLineItemMasterName = value;
			}
		}

		public int LineItemMasterNumber
		{
			get
			{
				return m_iLineItemMasterNumber;
			}

			set
			{
				m_iLineItemMasterNumber = value;
			}
		}

		public string LineItemImage
		{
			get
			{
				return m_sLineItemImage;
			}

			set
			{
				m_sLineItemImage = value;
			}
		}

		public WorkOrderInfoCollection WorkOrders
		{
			get
			{
				return m_oWorkOrders;
			}

			set
			{
				m_oWorkOrders = value;
			}
		}

		public LineItemExtraData ExtraData
		{
			get
			{
				return m_oExtraData;
			}

			set
			{
				m_oExtraData = value;
			}
		}

		public DateTime LineItemLatestShipDate
		{
			get
			{
				return m_dtLineItemLatestShipDate;
			}

			set
			{
				m_dtLineItemLatestShipDate = value;
			}
		}

		public string LineItemMasterImage
		{
			get
			{
				return m_sLineItemMasterImage;
			}

			set
			{
				m_sLineItemMasterImage = value;
			}
		}

		public string LIShippingMethodName
		{
			get
			{
				return m_sLIShippingMethodName;
			}

			set
			{
				m_sLIShippingMethodName = value;
			}
		}

		public double ExtraCharges
		{
			get
			{
				return m_fExtraCharges;
			}

			set
			{
				m_fExtraCharges = value;
			}
		}

		public List<LineItemDiscount> Discounts
		{
			get
			{
				return m_Discounts;
			}

			set
			{
				m_Discounts = value;
			}
		}

        public string SKUNumber
        {
            get { return m_sSKUNumber; }
            set { m_sSKUNumber = value; }
        }

        public string SKUDescription
        {
            get { return m_sSKUDescription; }
            set { m_sSKUDescription = value; }
        }

        public string LIMSKUNumber
        {
            get { return m_sLIMSKUNumber; }
            set { m_sLIMSKUNumber = value; }
        }

        public string LIMSKUDescription
        {
            get { return m_sLIMSKUDescription; }
            set { m_sLIMSKUDescription = value; }
        }

        public double UnitRetention
        {
            get { return m_fUnitRetention; }
            set { m_fUnitRetention = value; }
        }

        public bool IsScreen
        {
            get { return m_IsScreen; }
            set { m_IsScreen = value; }
        }

        /// <summary>
		/// Generate full XML representation of this data object.
		/// </summary>
		public string GenerateXML()
		{
			// The output goes to an in-memory StringBuilder using settings supplied by
			// XmlSettingHelper; the elements form a run of siblings with no enclosing root
			// element.
			StringBuilder sb = new StringBuilder();
			XmlWriter xmlOut = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

			xmlOut.WriteStartElement("ProjectName"); xmlOut.WriteString(ProjectName.ToString()); xmlOut.WriteEndElement();
			xmlOut.WriteStartElement("MarkCarton"); xmlOut.WriteString(MarkCarton.ToString()); xmlOut.WriteEndElement();
            xmlOut.WriteStartElement("LineItemID"); xmlOut.WriteString(LineItemID.ToString()); xmlOut.WriteEndElement();
			xmlOut.WriteStartElement("LineItemName"); xmlOut.WriteString(LineItemName); xmlOut.WriteEndElement();
			xmlOut.WriteStartElement("LineNumber"); xmlOut.WriteString(LineNumber.ToString()); xmlOut.WriteEndElement();
            xmlOut.WriteStartElement("ManufacturingBranch"); xmlOut.WriteString(ManufacturingBranch); xmlOut.WriteEndElement();
			xmlOut.WriteStartElement("Room"); xmlOut.WriteString(LineItemRoom); xmlOut.WriteEndElement();
			// "N" formats with group separators and two decimals in the current culture; for
			// example, 1234.5 becomes 1,234.50 under en-US. The quantities below use plain
			// ToString and keep every digit.
			xmlOut.WriteStartElement("DealerPrice"); xmlOut.WriteString(DealerPrice.ToString("N")); xmlOut.WriteEndElement();
			xmlOut.WriteStartElement("ManufacturerPrice"); xmlOut.WriteString(ManufacturerPrice.ToString("N")); xmlOut.WriteEndElement();
			xmlOut.WriteStartElement("Tax3"); xmlOut.WriteString(Tax3.ToString("N")); xmlOut.WriteEndElement();
			xmlOut.WriteStartElement("Tax4"); xmlOut.WriteString(Tax4.ToString("N")); xmlOut.WriteEndElement();
            
            xmlOut.WriteStartElement("DealerPriceDiscount"); xmlOut.WriteString(DealerPriceDiscount.ToString("N")); xmlOut.WriteEndElement();
            xmlOut.WriteStartElement("DealerPriceDiscountForChargeCalculation"); xmlOut.WriteString(DealerPriceDiscountForChargeCalculation.ToString("N")); xmlOut.WriteEndElement();
            xmlOut.WriteStartElement("DealerShippingChargeDiscount"); xmlOut.WriteString(DealerShippingChargeDiscount.ToString("N")); xmlOut.WriteEndElement();
            xmlOut.WriteStartElement("DealerHandlingChargeDiscount"); xmlOut.WriteString(DealerHandlingChargeDiscount.ToString("N")); xmlOut.WriteEndElement();
            xmlOut.WriteStartElement("DealerMiscChargeDiscount"); xmlOut.WriteString(DealerMiscChargeDiscount.ToString("N")); xmlOut.WriteEndElement();
            xmlOut.WriteStartElement("DealerPackingChargeDiscount"); xmlOut.WriteString(DealerPackingChargeDiscount.ToString("N")); xmlOut.WriteEndElement();
            xmlOut.WriteStartElement("CustomerPriceDiscount"); xmlOut.WriteString(CustomerPriceDiscount.ToString("N")); xmlOut.WriteEndElement();
            xmlOut.WriteStartElement("CustomerPriceDiscountForChargeCalculation"); xmlOut.WriteString(CustomerPriceDiscountForChargeCalculation.ToString("N")); xmlOut.WriteEndElement();
            xmlOut.WriteStartElement("CustomerFreightAmountDiscount"); xmlOut.WriteString(CustomerFreightAmountDiscount.ToString("N")); xmlOut.WriteEndElement();
            xmlOut.WriteStartElement("CustomerLaborAmountDiscount"); xmlOut.WriteString(CustomerLaborAmountDiscount.ToString("N")); xmlOut.WriteEndElement();
            
            xmlOut.WriteStartElement("Quantity"); xmlOut.WriteString(Quantity.ToString()); xmlOut.WriteEndElement();
			xmlOut.WriteStartElement("QuantityShipped"); xmlOut.WriteString(QuantityShipped.ToString()); xmlOut.WriteEndElement();
			xmlOut.WriteStartElement("QuantityInvoiced"); xmlOut.WriteString(QuantityInvoiced.ToString()); xmlOut.WriteEndElement();
			xmlOut.WriteStartElement("CurrentQuantityInvoiced"); xmlOut.WriteString(CurrentQuantityInvoiced.ToString()); xmlOut.WriteEndElement();
			xmlOut.WriteStartElement("QuantityInThisInvoice"); xmlOut.WriteString(QuantityInThisInvoice.ToString()); xmlOut.WriteEndElement();
			xmlOut.WriteStartElement("QuantityCanceled"); xmlOut.WriteString(QuantityCanceled.ToString()); xmlOut.WriteEndElement();
			// For a non-return line this is DealerPrice times QuantityInThisInvoice (for example,
			// 50 × 3 = 150.00); for a return line it is the subtotal ReturnPrice over work orders
			// already in Invoiced status.
			xmlOut.WriteStartElement("DealerExtendedPriceInInvoice");
            // Computed for every line but written only when the line is not a return.
            double ExtPriceToday = DealerPrice * QuantityInThisInvoice;
            if (IsReturn)
            {
              xmlOut.WriteString(ReturnPrice(true, true).ToString("N"));
            }
            else
            {
                xmlOut.WriteString(ExtPriceToday.ToString("N"));
            }
            xmlOut.WriteEndElement();
			// Return lines write ReturnPrice over all work orders, where the ForPaperwork argument
			// has no effect; other lines write the stored DealerExtendedPrice unchanged.
			xmlOut.WriteStartElement("DealerExtendedPrice");
            if (IsReturn)
            {
                xmlOut.WriteString(ReturnPrice(false, true).ToString("N"));
            }
            else
            {
                xmlOut.WriteString(DealerExtendedPrice.ToString("N"));
            }
            xmlOut.WriteEndElement();
			xmlOut.WriteStartElement("Description"); xmlOut.WriteString(Description); xmlOut.WriteEndElement();
			xmlOut.WriteStartElement("LineItemMasterID"); xmlOut.WriteString(LineItemMasterID.ToString()); xmlOut.WriteEndElement();
			xmlOut.WriteStartElement("LineItemMasterName"); xmlOut.WriteString(LineItemMasterName); xmlOut.WriteEndElement();
			xmlOut.WriteStartElement("LineItemMasterNumber"); xmlOut.WriteString(LineItemMasterNumber.ToString()); xmlOut.WriteEndElement();
			xmlOut.WriteStartElement("LineItemImage"); xmlOut.WriteString(LineItemImage); xmlOut.WriteEndElement();
			xmlOut.WriteStartElement("LineItemMasterImage"); xmlOut.WriteString(LineItemMasterImage); xmlOut.WriteEndElement();

			// These accumulators are filled by the work-order loop further down, after the
			// per-line fields have been written, and feed the TrackingNumber, ShipDates and
			// WODateCompleted elements.
			string shipdate = string.Empty;
			ArrayList alShipDates = new ArrayList();
			string trackingnumber = string.Empty;
			ArrayList alTrackingNumbers = new ArrayList();
			string woDateCompleted = string.Empty;
			ArrayList alwoDateCompleted = new ArrayList();

			xmlOut.WriteStartElement("LIShippingMethodName"); xmlOut.WriteString(LIShippingMethodName); xmlOut.WriteEndElement();
			xmlOut.WriteStartElement("ExtraCharges"); xmlOut.WriteString(ExtraCharges.ToString("N")); xmlOut.WriteEndElement();

			// The return flag is written through bool.ToString, giving True or False.
			xmlOut.WriteStartElement("IsRGA"); xmlOut.WriteString(IsReturn.ToString()); xmlOut.WriteEndElement();

            xmlOut.WriteStartElement("ManufacturingBranch"); xmlOut.WriteString(ManufacturingBranch); xmlOut.WriteEndElement();
            
            xmlOut.WriteStartElement("Tax1"); xmlOut.WriteString(Tax1.ToString("N")); xmlOut.WriteEndElement();
            xmlOut.WriteStartElement("Tax2"); xmlOut.WriteString(Tax2.ToString("N")); xmlOut.WriteEndElement();
            xmlOut.WriteStartElement("CustomerPrice"); xmlOut.WriteString(CustomerPrice.ToString("N")); xmlOut.WriteEndElement();
            xmlOut.WriteStartElement("CustomerExtendedPrice"); xmlOut.WriteString(CustomerExtendedPrice.ToString("N")); xmlOut.WriteEndElement();

            xmlOut.WriteStartElement("CustomerExtendedPriceInInvoice");
            double ExtCustomerPriceToday = CustomerPrice * QuantityInThisInvoice;
            // Return lines write the same ReturnPrice(true, true) value here as in
            // DealerExtendedPriceInInvoice; other lines write CustomerPrice times
            // QuantityInThisInvoice, for example 60 × 3 = 180.00.
            if (IsReturn)
            {
                xmlOut.WriteString(ReturnPrice(true, true).ToString("N"));
            }
            else
            {
                xmlOut.WriteString(ExtCustomerPriceToday.ToString("N"));
            }
            xmlOut.WriteEndElement();

            xmlOut.WriteStartElement("FreightCharge"); xmlOut.WriteString(FreightCharge.ToString("N")); xmlOut.WriteEndElement();
            xmlOut.WriteStartElement("FreightPct"); xmlOut.WriteString(FreightPct.ToString("N")); xmlOut.WriteEndElement();
            xmlOut.WriteStartElement("LaborCharge"); xmlOut.WriteString(LaborCharge.ToString("N")); xmlOut.WriteEndElement();
            xmlOut.WriteStartElement("LaborPct"); xmlOut.WriteString(LaborPct.ToString("N")); xmlOut.WriteEndElement();
            // These booleans are written through bool.ToString, giving True or False.
            xmlOut.WriteStartElement("IsLaborTaxable"); xmlOut.WriteString(IsLaborTaxable.ToString()); xmlOut.WriteEndElement();
            xmlOut.WriteStartElement("IsFreightTaxable"); xmlOut.WriteString(IsFreightTaxable.ToString()); xmlOut.WriteEndElement();
            xmlOut.WriteStartElement("CustomerTaxExempt"); xmlOut.WriteString(IsCustomerTaxExempt.ToString()); xmlOut.WriteEndElement();
            xmlOut.WriteStartElement("DealerTaxExempt"); xmlOut.WriteString(DealerTaxExempt.ToString()); xmlOut.WriteEndElement();

            xmlOut.WriteStartElement("LineItemSKUNumber"); xmlOut.WriteString(SKUNumber.ToString()); xmlOut.WriteEndElement();
            xmlOut.WriteStartElement("LineItemSKUDescription"); xmlOut.WriteString(SKUDescription.ToString()); xmlOut.WriteEndElement();
            xmlOut.WriteStartElement("LineItemMasterSKUNumber"); xmlOut.WriteString(LIMSKUNumber.ToString()); xmlOut.WriteEndElement();
            // The master SKU description is written under its own element name, matching the
            // line item SKU description.
            xmlOut.WriteStartElement("LineItemMasterSKUDescription"); xmlOut.WriteString(LIMSKUDescription.ToString()); xmlOut.WriteEndElement();

            xmlOut.WriteStartElement("ManufacturingNotRequired"); xmlOut.WriteString(ManufacturingNotRequired.ToString()); xmlOut.WriteEndElement();
            // Writes the computed Service value, which also covers ServiceOrder configurator
            // types, not just the stored flag.
            xmlOut.WriteStartElement("Service"); xmlOut.WriteString(Service.ToString()); xmlOut.WriteEndElement();
            
            // The decimal install charges use plain ToString rather than "N", so they keep their
            // stored scale; for example, 12.5m is written as 12.5. InstallChargesToBeInvoiced is
            // not written at all.
            xmlOut.WriteStartElement("TotalDealerInstallCharges"); xmlOut.WriteString(TotalDealerInstallCharges.ToString()); xmlOut.WriteEndElement();
            xmlOut.WriteStartElement("TotalCustomerInstallCharges"); xmlOut.WriteString(TotalCustomerInstallCharges.ToString()); xmlOut.WriteEndElement();
            xmlOut.WriteStartElement("InstallChargesInThisInvoice"); xmlOut.WriteString(InstallChargesInThisInvoice.ToString()); xmlOut.WriteEndElement();
            xmlOut.WriteStartElement("InvoicedInstallCharges"); xmlOut.WriteString(InvoicedInstallCharges.ToString()); xmlOut.WriteEndElement();

            // The dealer freight, handling and misc doubles also use plain ToString, unlike the
            // "N" formatting of the other price fields.
            xmlOut.WriteStartElement("DealerFreight"); xmlOut.WriteString(DealerFreight.ToString()); xmlOut.WriteEndElement();
            xmlOut.WriteStartElement("DealerHandling"); xmlOut.WriteString(DealerHandling.ToString()); xmlOut.WriteEndElement();
            xmlOut.WriteStartElement("DealerMisc"); xmlOut.WriteString(DealerMisc.ToString()); xmlOut.WriteEndElement();

            // Enum values are written by member name, or as a number when the value matches no
            // member.
            xmlOut.WriteStartElement("DealerFreightTaxable"); xmlOut.WriteString(DealerFreightTaxable.ToString()); xmlOut.WriteEndElement();
            xmlOut.WriteStartElement("DealerHandlingTaxable"); xmlOut.WriteString(DealerHandlingTaxable.ToString()); xmlOut.WriteEndElement();
            xmlOut.WriteStartElement("DealerMiscTaxable"); xmlOut.WriteString(DealerMiscTaxable.ToString()); xmlOut.WriteEndElement();

            xmlOut.WriteStartElement("UnitRetention"); xmlOut.WriteString(UnitRetention.ToString()); xmlOut.WriteEndElement();

			// Collects distinct values across all work orders in first-seen order; null entries
			// are skipped, and DateTime.MinValue dates count as unset.
			if (WorkOrders != null)
			{
				for (int i = 0; i < WorkOrders.Count; i++)
				{
					WorkOrderInfoForInvoicing wo = WorkOrders[i];
					if (wo != null)
					{
						// Dates are deduplicated as short-date strings, so two work orders shipped
						// at different times on the same day produce one entry.
						if (wo.ShipDate != DateTime.MinValue)
						{
							shipdate = wo.ShipDate.ToShortDateString();
							if (alShipDates.IndexOf(shipdate) == -1)
								alShipDates.Add(shipdate);
						}

						// Tracking numbers are trimmed before the duplicate check, so values that
						// differ only by surrounding spaces count once; blank ones are skipped.
						if (wo.TrackingNumber.Trim().Length > 0)
						{
							trackingnumber = wo.TrackingNumber.Trim();
							if (alTrackingNumbers.IndexOf(trackingnumber) == -1)
								alTrackingNumbers.Add(trackingnumber);
						}
						if (wo.WODateCompleted != DateTime.MinValue)
						{
							woDateCompleted = wo.WODateCompleted.ToShortDateString();
							if (alwoDateCompleted.IndexOf(woDateCompleted) == -1)
								alwoDateCompleted.Add(woDateCompleted);
						}
					}
				}
			}

			// Joins the collected values with ", " (for example, two tracking numbers become "A1,
			// B2"); with no values the element is written empty.
			xmlOut.WriteStartElement("TrackingNumber");
			trackingnumber = string.Empty;
			for (int t = 0; t < alTrackingNumbers.Count; t++)
			{
				trackingnumber += alTrackingNumbers[t].ToString();
				if (t < alTrackingNumbers.Count - 1)
					trackingnumber += ", ";
			}
			xmlOut.WriteString(trackingnumber.ToString()); xmlOut.WriteEndElement();

			// Ship dates are joined the same way, in the order in which they were first found.
			xmlOut.WriteStartElement("ShipDates");
			shipdate = string.Empty;
			for (int t = 0; t < alShipDates.Count; t++)
			{
				shipdate += alShipDates[t].ToString();
				if (t < alShipDates.Count - 1)
					shipdate += ", ";
			}
			xmlOut.WriteString(shipdate); xmlOut.WriteEndElement();
			
			xmlOut.WriteStartElement("WODateCompleted");
			woDateCompleted = string.Empty;
			for (int t = 0; t < alwoDateCompleted.Count; t++)
			{
				woDateCompleted += alwoDateCompleted[t].ToString();
				if (t < alwoDateCompleted.Count - 1)
					woDateCompleted += ", ";
			}
			xmlOut.WriteString(woDateCompleted); xmlOut.WriteEndElement();

			// ExtraData's own XML is inserted raw, without escaping or checking, between the date
			// summaries and the discounts.
			if (this.ExtraData != null)
				xmlOut.WriteRaw(this.ExtraData.GenerateXML());
			
			decimal totaldiscount = 0;

			// The Discounts element is always written, and is empty when Discounts is null or has
			// no items.
			xmlOut.WriteStartElement("Discounts");
			if (this.Discounts != null && this.Discounts.Count > 0)
			{
				foreach (LineItemDiscount discount in this.Discounts)
				{
					xmlOut.WriteStartElement("Discount");
					xmlOut.WriteStartElement("Name");
					// A discount name that is null or equal to DBNull.Value.ToString() produces an
					// empty Name element; the discount itself is still written and still counted.
					if (discount.Name != null && discount.Name != System.DBNull.Value.ToString())
						xmlOut.WriteString(discount.Name);
					xmlOut.WriteEndElement();
					xmlOut.WriteStartElement("Value");
					xmlOut.WriteString(discount.Value.ToString());
					xmlOut.WriteEndElement();
					xmlOut.WriteEndElement();

					// Sums the decimal values, where decimal addition keeps the larger scale; for
					// example, 5 and 2.50 give 7.50. With no discounts the total stays 0.
					totaldiscount += discount.Value;
				}
			}
			xmlOut.WriteEndElement();

			xmlOut.WriteStartElement("TotalLineDiscounts");
			xmlOut.WriteString(totaldiscount.ToString());
			xmlOut.WriteEndElement();

			// Flush and Close push any buffered output into the StringBuilder before it is read;
			// reading it earlier could miss the last elements.
			xmlOut.Flush();
			xmlOut.Close();

			return sb.ToString();
		}
	}

	/// <summary>
	/// Typed wrapper over ArrayList whose items are expected to be LIOrder. Reads cast each item,
	/// so an object of another type added through ArrayList's Add throws InvalidCastException when
	/// read.
	/// </summary>
	public class LIOrderCollection : ArrayList
	{
		/// <summary>
		/// Hides the ArrayList indexer with a typed one; this setter takes only LIOrder, but
		/// ArrayList's own Add and Insert still accept any object.
		/// </summary>
		public new LIOrder this[int index] 
		{
			get
			{
				return (LIOrder) base[index];
			}
			set
			{
				base[index] = value;
			}
		}

		/// <summary>
		/// Generate full XML representation of this data object.
		/// </summary>
		public string GenerateXML()
		{
			// Builds its own writer settings (indented, with no XML declaration).
			// ConformanceLevel.Auto lets the writer treat the output as a fragment, which several
			// top-level LineItem elements require.
			StringBuilder sb = new StringBuilder();
			XmlWriterSettings settings = new XmlWriterSettings();
			settings.Indent = true;
			settings.OmitXmlDeclaration = true;
			settings.ConformanceLevel = ConformanceLevel.Auto;
			XmlWriter xmlOut = XmlWriter.Create(sb, settings);

			for (int i = 0; i < Count; i++)
			{
				xmlOut.WriteStartElement("LineItem");
				// Each item's XML is inserted raw inside its LineItem element, so the indent
				// setting is not applied inside it, and a null item throws NullReferenceException
				// here. For example, two items give two LineItem elements in index order, and an
				// empty collection gives an empty string.
				xmlOut.WriteRaw(this[i].GenerateXML());
				xmlOut.WriteEndElement();
			}

			xmlOut.Flush();
			xmlOut.Close();

			return sb.ToString();
		}
	}
}
