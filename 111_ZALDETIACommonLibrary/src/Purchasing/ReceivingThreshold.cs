using System;

namespace ZALDETIA.CommonLibrary.Purchasing
{
	/// <summary>
	/// One receiving tolerance rule for over- and under-receipt. Which of ItemMasterID,
	/// ItemGroupID, ItemCategory and VendorID are set decides how specific the rule is, and so
	/// where it ranks against other rules.
	/// </summary>
	public class ReceivingThreshold
	{
		public ReceivingThreshold()
		{
			this.Name                      = String.Empty;
			this.OverReceivingPercentage   = null;
			this.UnderReceivingPercentage  = null;
			this.ItemMasterID              = null;
			this.ItemGroupID               = null;
			this.ItemCategory              = null;
			this.VendorID                  = null;
			// New thresholds start at the purchased-parts-group level until a caller sets Level.
			this.Level                     = ReceivingThresholdLevels.PurchasedPartsGroup;
			this.PurchasedPartsGroupID     = null;
			this.PurchaseOrderID           = null;
			this.HardStop                  = false;
		}

		public int ReceivingThresholdID { get; set; }
		public String Name { get; set; }
		public String Description { get; set; }
		/// <summary>
		/// Null means this threshold sets no over-receiving limit, so the percentage branches in
		/// CompareTo treat it apart from a real value.
		/// </summary>
		public Decimal? OverReceivingPercentage { get; set; }
		public Decimal? UnderReceivingPercentage { get; set; }
		public int? ItemMasterID { get; set; }
		public int? ItemGroupID { get; set; }
		public string ItemCategory { get; set; }
		public int? VendorID { get; set; }
		public ReceivingThresholdLevels Level { get; set; }
		public bool HardStop { get; set; }
		public int? PurchaseOrderID { get; set; }
		public int? PurchasedPartsGroupID { get; set; }

		/// <summary>
		/// Returns 1 when this threshold is lower (more specific) than OtherThreshold, -1 when it
		/// is higher (more general), and 0 when neither outranks the other. OverReceiving picks
		/// which percentage is looked at when both sides are at the same item, group, category and
		/// vendor level. OtherThreshold must not be null.
		/// </summary>
		public int CompareTo(ReceivingThreshold OtherThreshold, bool OverReceiving)
		{
			if (this.ItemMasterID != null)
			{
				if (OtherThreshold.ItemMasterID == null) return 1;	// If this is a specific item, it should be lower than the other one, which is item group or general

				if (this.VendorID != null)
				{
					if (OtherThreshold.VendorID == null) return 1;	// If the this is a specific item and specific vendor, then it should be lower than the other one, which is only specific item without specific vendor

					// Same item and both tied to a vendor: the percentages rank them; equal ones give no rank,
					// so callers must break the tie some other way.
					return ComparePercentages(OtherThreshold, OverReceiving);
				}

				if (OtherThreshold.VendorID != null) return -1;		// If this is a specific item and general vendor, it is higher than the other one, which is specific item with specific vendor

				// Same item and neither tied to a vendor, so they rank equal.
				return 0;
			}

			if (this.ItemGroupID != null)
			{
				// An item group always ranks above any specific-item threshold, whatever the
				// vendors are.
				if (OtherThreshold.ItemMasterID != null) return -1;		// If this is an item group, it is higher than the other one, which is specific item

				if (OtherThreshold.ItemGroupID != null)
				{
					if (this.VendorID != null)
					{
						if (OtherThreshold.VendorID != null)
						{
							return ComparePercentages(OtherThreshold, OverReceiving);
						}

						return 1; // If this is an item group and specific vendor, then it should be lower than the other one, which is only item group without specific vendor
					}

					if (OtherThreshold.VendorID != null) return -1;		// If this is an item group and general vendor, it is higher than the other one, which is item group with specific vendor

					return 0;
				}
				else
				{
					// Here the other threshold has no item and no group. It is a category or a
					// general threshold, so the item group ranks lower.
					return 1;
				}
			}

			// Only reached when neither item nor item group is set on this threshold.
			if (this.ItemCategory != null)
			{
				if (OtherThreshold.ItemCategory != null)
				{
					if (this.VendorID != null)
					{
						if (OtherThreshold.VendorID != null)
						{
							return ComparePercentages(OtherThreshold, OverReceiving);
						}

						return 1; // If the this is a specific item category and specific vendor, then it should be lower than the other one, which is only specific item category without specific vendor
					}

					if (OtherThreshold.VendorID != null) return -1;		// If this is a specific item category and general vendor, it is higher than the other one, which is specific item category with specific vendor

					return 0;
				}

				// Category against a threshold without a category. That one may carry an item or a
				// group, which ranks lower, or be general, which ranks higher.
				if (OtherThreshold.ItemMasterID != null || OtherThreshold.ItemGroupID != null) return -1;
				return 1;
			}


			// If the other one is equal or lower (doesn't really matter for the result), then done
			if (OtherThreshold.ItemMasterID != null || OtherThreshold.ItemGroupID != null || OtherThreshold.ItemCategory != null) return -1;

			// Here neither side has an item, group or category, so only the vendor can tell them
			// apart.
			if (OtherThreshold.VendorID != null)		// If this is the same vendor (it could have different item masters, but this is higher), return 0
			{
				if (this.VendorID == OtherThreshold.VendorID)
				{
					return ComparePercentages(OtherThreshold, OverReceiving);
				}
			}

			// Reached when this threshold is fully general, or the vendors differ. No order is set
			// between the two.
			return 0;
		}

		/// <summary>
		/// Ranks two thresholds of the same level by the percentage OverReceiving picks: a set
		/// percentage ranks lower than a missing one, and a smaller one lower than a larger one.
		/// Equal or both missing gives 0.
		/// </summary>
		private int ComparePercentages(ReceivingThreshold OtherThreshold, bool OverReceiving)
		{
			Decimal? thisPercentage = OverReceiving ? this.OverReceivingPercentage : this.UnderReceivingPercentage;
			Decimal? otherPercentage = OverReceiving ? OtherThreshold.OverReceivingPercentage : OtherThreshold.UnderReceivingPercentage;

			if ((otherPercentage == null && thisPercentage != null) || (thisPercentage != null && otherPercentage != null && thisPercentage < otherPercentage)) return 1;
			if ((thisPercentage == null && otherPercentage != null) || (thisPercentage != null && otherPercentage != null && thisPercentage > otherPercentage)) return -1;
			return 0;
		}
	}
}
