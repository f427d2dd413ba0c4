/*
 * Describes one criterion of a vendor discount: a filter kind, an optional numeric range with its
 * method, an item filter kind and value, and a purchased-parts-group filter with an inclusive
 * flag. Clone gives an independent copy and deep-copies the parts group, so edits to the copy's
 * group leave the source untouched.
 */
using System;

namespace ZALDETIA.CommonLibrary.Purchasing
{
	#region Data Object Notes
	//arguments: namespace="Paradigm.CommonLibrary.Purchasing", objName="Vendor_Discount_Filter"
	#endregion

	public class VendorDiscountFilter
	{

		#region Private Variables

		private int m_iVendorDiscountFilterID;
		private int m_iVendorDiscountID;
		private VendorDiscountFilterType m_eFilterType;
		private VendorDiscountRangeFilterMethod m_eRangeFilterMethod;
		/// <summary>
		/// Nullable, so either bound of the range can be left unset.
		/// </summary>
		private decimal? m_fRangeMin;
		private decimal? m_fRangeMax;
		private VendorDiscountItemFilterType m_eItemFilterType;
		private string m_sItemFilterValue = string.Empty;
		private string m_sName = string.Empty;
		/// <summary>
		/// Defaults to true for new filters; Clone carries the current value across.
		/// </summary>
		private bool m_PPGFilterInclusive = true;
		private PurchasedPartsGroup m_oPPGFilter;

		#endregion

		#region Constructors

		public VendorDiscountFilter() { }

		#endregion

		#region Public Properties

		public int VendorDiscountFilterID { get { return m_iVendorDiscountFilterID; } set { m_iVendorDiscountFilterID = value; } }
		public int VendorDiscountID { get { return m_iVendorDiscountID; } set { m_iVendorDiscountID = value; } }
		public VendorDiscountFilterType FilterType { get { return m_eFilterType; } set { m_eFilterType = value; } }
		public VendorDiscountRangeFilterMethod RangeFilterMethod { get { return m_eRangeFilterMethod; } set { m_eRangeFilterMethod = value; } }
		public decimal? RangeMin { get { return m_fRangeMin; } set { m_fRangeMin = value; } }
		public decimal? RangeMax { get { return m_fRangeMax; } set { m_fRangeMax = value; } }
		public VendorDiscountItemFilterType ItemFilterType { get { return m_eItemFilterType; } set { m_eItemFilterType = value; } }
		public string ItemFilterValue { get { return m_sItemFilterValue; } set { m_sItemFilterValue = value; } }
		public string Name { get { return m_sName; } set { m_sName = value; } }
		public bool PurchasedPartsGroupFilterInclusive { get { return m_PPGFilterInclusive; } set { m_PPGFilterInclusive = value; } }
		public PurchasedPartsGroup PurchasedPartsGroupFilter { get { return m_oPPGFilter; } set { m_oPPGFilter = value; } }

		#endregion

		#region Public Methods

		/// <summary>
		/// Returns object, so callers cast the result. Copies each scalar field through the setters
		/// and clones the parts group rather than sharing it.
		/// </summary>
		public object Clone()
		{
			VendorDiscountFilter vdNew = new VendorDiscountFilter();
			vdNew.FilterType = this.m_eFilterType;
			vdNew.ItemFilterType = this.m_eItemFilterType;
			vdNew.ItemFilterValue = this.m_sItemFilterValue;
			vdNew.VendorDiscountFilterID = this.m_iVendorDiscountFilterID;
			vdNew.VendorDiscountID = this.m_iVendorDiscountID;
			vdNew.Name = this.m_sName;
			vdNew.RangeFilterMethod = this.m_eRangeFilterMethod;
			vdNew.RangeMax = this.m_fRangeMax;
			vdNew.RangeMin = this.m_fRangeMin;
			vdNew.PurchasedPartsGroupFilterInclusive = this.m_PPGFilterInclusive;
			// A null group stays null on the copy, since the new filter's field starts as null.
			if (this.m_oPPGFilter != null) vdNew.PurchasedPartsGroupFilter = (PurchasedPartsGroup)this.m_oPPGFilter.Clone();

			return vdNew;
		}

		#endregion
	}
}
