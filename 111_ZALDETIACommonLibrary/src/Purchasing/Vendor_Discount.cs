/*
 * Holds one vendor discount for a purchase order with its filters and results, such as the
 * calculated amount and per-parts-group distributed amounts, plus a list type for several
 * discounts. Amount is stored as a magnitude and never reads back as positive. Clone copies a
 * discount with new filter objects, new parts-group keys and a new ID list, and
 * VendorDiscountList.Clone does this for each element. UpdatePPGFilterIDs gives filters whose
 * parts group has no ID yet the ID of a matching group from a supplied list.
 */
using System;
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary.Purchasing
{
	#region Data Object Notes
	//arguments: namespace="Paradigm.CommonLibrary.Purchasing", objName="Vendor_Discount"
	#endregion

	public class VendorDiscount
	{
		#region Private Variables
		private int m_iVendorDiscountID;
		private int m_iVendorDiscountTemplateID;
		private int m_iPurchaseOrderID;
		private bool m_Overridden;
		/// <summary>
		/// New discounts default to Fixed with no rate type.
		/// </summary>
		private VendorDiscountType m_eDiscountType = VendorDiscountType.Fixed;
		private decimal m_dAmount;
		private VendorDiscountRateType m_eRateType = VendorDiscountRateType.None;
		private int m_iOrder = -1;
		private decimal m_dCalculatedAmount;
		private List<VendorDiscountFilter> m_alFilters = new List<VendorDiscountFilter>();
		private string m_sName = string.Empty;
		private string m_sDescription = string.Empty;
		/// <summary>
		/// Keyed by parts-group objects; Clone replaces each key with a clone of it and copies the
		/// decimal value as is.
		/// </summary>
		private Dictionary<PurchasedPartsGroup, decimal> m_dcDistributedDiscounts = new Dictionary<PurchasedPartsGroup, decimal>();
		private string m_sPartInstructionForRateType = string.Empty;
		private bool m_CalculateAcrossShipment;
		private decimal m_dTotalShipmentDiscount;
		private string m_sPartInstructionError;
        private List<int> m_iRelatedItemMasterIDs = new List<int>();
		#endregion
		#region Constructors

		public VendorDiscount()
		{
		}

		#endregion

		#region Public Properties

		public int VendorDiscountID { get { return m_iVendorDiscountID; } set { m_iVendorDiscountID = value; } }
		public int VendorDiscountTemplateID { get { return m_iVendorDiscountTemplateID; } set { m_iVendorDiscountTemplateID = value; } }
		public int PurchaseOrderID { get { return m_iPurchaseOrderID; } set { m_iPurchaseOrderID = value; } }
		public bool Overridden { get { return m_Overridden; } set { m_Overridden = value; } }
		public VendorDiscountType DiscountType { get { return m_eDiscountType; } set { m_eDiscountType = value; } }
		/// <summary>
		/// The setter stores the absolute value and the getter negates it. Setting 15 or -15 both
		/// store 15 and read back -15, and 0 reads as 0.
		/// </summary>
		public decimal Amount 
		{
			get
			{ 
				return (-1 * Math.Abs(m_dAmount)); 
			}
			set
			{ 
				m_dAmount = Math.Abs(value); 
			} 
		}
		public VendorDiscountRateType RateType { get { return m_eRateType; } set { m_eRateType = value; } }
		public int Order 
		{ 
			get { return m_iOrder; }
			set { m_iOrder = value; }
		}
		public decimal CalculatedAmount { get { return m_dCalculatedAmount; } set { m_dCalculatedAmount = value; } }
		public List<VendorDiscountFilter> Filters { get { return m_alFilters; } set { m_alFilters = value; } }
		public string Name { get { return m_sName; } set { m_sName = value; } }
		public string Description { get { return m_sDescription; } set { m_sDescription = value; } }
		public string PartInstructionForRateType { get { return m_sPartInstructionForRateType; } set { m_sPartInstructionForRateType = value; } }
		public bool CalculateAcrossShipment { get { return m_CalculateAcrossShipment; } set { m_CalculateAcrossShipment = value; } }
		public decimal TotalShipmentDiscount { get { return m_dTotalShipmentDiscount; } set { m_dTotalShipmentDiscount = value; } }
		public string PartInstructionError { get { return m_sPartInstructionError; } set { m_sPartInstructionError = value; } }
		public Dictionary<PurchasedPartsGroup, decimal> DistributedDiscounts
		{
			get { return m_dcDistributedDiscounts; }
			set { m_dcDistributedDiscounts = value; }
		}
		public List<int> RelatedItemMasterIDs { get { return m_iRelatedItemMasterIDs; } set { m_iRelatedItemMasterIDs = value; } }
        public bool ManuallyAddedToPurchaseOrder { get; set; } = false;

        #endregion

        #region Public Methods

        /// <summary>
        /// Copies the fields and rebuilds each collection, so the copy shares no list, dictionary,
        /// filter or key object with the source.
        /// </summary>
        public object Clone()
		{
			VendorDiscount vdNew = new VendorDiscount();
			vdNew.VendorDiscountID = this.m_iVendorDiscountID;
			vdNew.VendorDiscountTemplateID = this.m_iVendorDiscountTemplateID;
			vdNew.CalculatedAmount = this.m_dCalculatedAmount;
			// m_dAmount holds the positive magnitude, and the setter's Math.Abs keeps it positive,
			// so the copy's Amount reads the same negative value.
			vdNew.Amount = this.m_dAmount;
			vdNew.DiscountType = this.m_eDiscountType;
			vdNew.Description = this.m_sDescription;
			vdNew.Name = this.m_sName;
			vdNew.Order = this.m_iOrder;
			vdNew.Overridden = this.m_Overridden;
			vdNew.PurchaseOrderID = this.m_iPurchaseOrderID;
			vdNew.RateType = this.m_eRateType;
			vdNew.CalculateAcrossShipment = this.m_CalculateAcrossShipment;
			vdNew.PartInstructionForRateType = this.m_sPartInstructionForRateType;
			vdNew.TotalShipmentDiscount = this.m_dTotalShipmentDiscount;
			vdNew.PartInstructionError = this.m_sPartInstructionError;

			List<VendorDiscountFilter> FiltersNew = new List<VendorDiscountFilter>();
			foreach (VendorDiscountFilter vdf in this.m_alFilters)
			{
				VendorDiscountFilter vdfNew = (VendorDiscountFilter)vdf.Clone();
				FiltersNew.Add(vdfNew);
			}
			vdNew.Filters = FiltersNew;

			vdNew.DistributedDiscounts = new Dictionary<PurchasedPartsGroup, decimal>();
			foreach (System.Collections.Generic.KeyValuePair<PurchasedPartsGroup, decimal> keyPair in this.m_dcDistributedDiscounts)
			{
				PurchasedPartsGroup ppgNew = (PurchasedPartsGroup)keyPair.Key.Clone();
				vdNew.DistributedDiscounts.Add(ppgNew, keyPair.Value);
			}

			// A new list, so adding or removing IDs on the copy does not touch the source list.
			vdNew.RelatedItemMasterIDs = new List<int>(RelatedItemMasterIDs);
            vdNew.ManuallyAddedToPurchaseOrder = ManuallyAddedToPurchaseOrder;

            return vdNew;
		}

		/// <summary>
		/// Changes only filters of the parts-group kind whose group has ID 0. Each takes the ID of
		/// the first group in the list that PurchaseLib.PurchasedPartGroupsAreIdentical reports as
		/// matching, and filters with no match keep ID 0. The stock flag for each comparison comes
		/// from the candidate group's own Type.
		/// </summary>
		public void UpdatePPGFilterIDs(List<PurchasedPartsGroup> PurchasedPartsGroups, bool IsStock)
		{
			foreach (VendorDiscountFilter filter in Filters)
			{
				if (filter.FilterType == VendorDiscountFilterType.PurchasedPartsGroup && filter.PurchasedPartsGroupFilter != null && filter.PurchasedPartsGroupFilter.PurchasedPartsGroupID == 0)
				{
					foreach (PurchasedPartsGroup ppg in PurchasedPartsGroups)
					{
						if (PurchaseLib.PurchasedPartGroupsAreIdentical(ppg, filter.PurchasedPartsGroupFilter,  ppg.Type == PurchaseOrderType.Stock))
						{
							filter.PurchasedPartsGroupFilter.PurchasedPartsGroupID = ppg.PurchasedPartsGroupID;
							// Stops at the first match, so when several groups match, the earliest
							// in the list supplies the ID.
							break;
						}
					}
				}
			}
		}

		#endregion
	}

	#region Data-collection notes
	//arguments: index="0"
	#endregion

	public class VendorDiscountList : List<VendorDiscount>
	{
		/// <summary>
		/// Clone shares this group rather than cloning it.
		/// </summary>
		private PurchasedPartsGroup m_oCurrentPurchasedPartsGroup;

		public PurchasedPartsGroup CurrentPurchasedPartsGroup
		{ get { return m_oCurrentPurchasedPartsGroup; } set { m_oCurrentPurchasedPartsGroup = value; } }

		#region Public Methods

		/// <summary>
		/// Deep-copies each discount through VendorDiscount.Clone, but copies
		/// CurrentPurchasedPartsGroup as the same reference, so both lists point at one group
		/// object.
		/// </summary>
		public VendorDiscountList Clone()
		{
			VendorDiscountList vdl = new VendorDiscountList();
			vdl.CurrentPurchasedPartsGroup = m_oCurrentPurchasedPartsGroup;
			foreach (VendorDiscount vd in this)
			{
				vdl.Add((VendorDiscount)vd.Clone());
			}
			return vdl;
		}

		#endregion
	}
}
