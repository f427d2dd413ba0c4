/*
 * Carries a purchase order's header, vendor and branch details together with its purchased-part
 * lines, and can make a deep copy of itself. Clone copies every scalar property and builds a new
 * list holding a clone of each PurchasedPartInfo, so editing the copy's lines leaves the
 * original's lines untouched.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace ZALDETIA.CommonLibrary.Scheduling
{
	/// <summary>
	/// PurchaseOrder details from PurchaseOrder class - only what we need for ReceiveWebRest and ReceivePurchasedParts web pages
	/// </summary>
	public class PurchaseOrderInfo : ICloneable
	{
		/// <summary>
		/// Leaves PurchasedParts null. It must be assigned a list before Clone is called, or the
		/// foreach in Clone throws NullReferenceException.
		/// </summary>
		public PurchaseOrderInfo()
		{
		}

		/// <summary>
		/// Returns Object as ICloneable requires, so callers cast back to PurchaseOrderInfo.
		/// Strings are shared between the copy and the original, which is harmless because they are
		/// immutable.
		/// </summary>
		public Object Clone()
		{
			PurchaseOrderInfo po = new PurchaseOrderInfo();

			po.PurchaseOrderID       = this.PurchaseOrderID;
			po.PurchaseOrderNumber   = this.PurchaseOrderNumber;
			po.ShippingMethod        = this.ShippingMethod;
			po.ExpectedDate          = this.ExpectedDate;
			po.ShippingCost          = this.ShippingCost;
			po.Status                = this.Status;
			po.PurchaseDate          = this.PurchaseDate;
			po.IsStock               = this.IsStock;

			po.CurrencyID            = this.CurrencyID;
			po.IsOutstanding         = this.IsOutstanding;

            po.VendorID              = this.VendorID;
			po.VendorName            = this.VendorName;
			po.VendorAddress1        = this.VendorAddress1;
			po.VendorAddress2        = this.VendorAddress2;
			po.VendorCity            = this.VendorCity;
			po.VendorState           = this.VendorState;
			po.VendorZipCode         = this.VendorZipCode;
			po.VendorPhone           = this.VendorPhone;
			po.VendorFax             = this.VendorFax;
            po.VendorNumber          = this.VendorNumber;

			po.BranchID              = this.BranchID;
			po.BranchName            = this.BranchName;
			po.BranchAddress1        = this.BranchAddress1;
			po.BranchAddress2        = this.BranchAddress2;
			po.BranchCity            = this.BranchCity;
			po.BranchState           = this.BranchState;
			po.BranchZipCode         = this.BranchZipCode;
			po.BranchPhone           = this.BranchPhone;
			po.BranchFax             = this.BranchFax;

			// Creates a new list instead of copying the reference, so adding or removing lines on
			// either order does not affect the other. An empty source list gives an empty copy.
			po.PurchasedParts = new List<PurchasedPartInfo>();

			foreach ( PurchasedPartInfo pp1 in this.PurchasedParts )
			{
				// Each line goes through PurchasedPartInfo.Clone, which copies all of its
				// properties into a fresh instance.
				PurchasedPartInfo pp2 = (PurchasedPartInfo)pp1.Clone();

				po.PurchasedParts.Add( pp2 );
			}
			return po;
		}

		/// <summary>
		/// Returns null when the number is unset.
		/// </summary>
		public override string ToString()
		{
			return this.PurchaseOrderNumber;
		}
		public int          PurchaseOrderID { get; set; }
		public string       PurchaseOrderNumber { get; set; }
		public string       ShippingMethod { get; set; }
		public DateTime             ExpectedDate { get; set; }
		public double          ShippingCost { get; set; }
		public PurchasedPartStatusEnum Status { get; set; }
		public DateTime             PurchaseDate { get; set; }
		public bool         IsStock { get; set; }
		public int          VendorID { get; set; }
		public string       VendorName { get; set; }
		public string       VendorAddress1 { get; set; }
		public string       VendorAddress2 { get; set; }
		public string       VendorCity { get; set; }
		public string       VendorState { get; set; }
		public string       VendorZipCode { get; set; }
		public string       VendorPhone { get; set; }
		public string       VendorFax { get; set; }
		public string       VendorNumber { get; set; }
		public int          BranchID { get; set; }
		public string       BranchName { get; set; }
		public string       BranchAddress1 { get; set; }
		public string       BranchAddress2 { get; set; }
		public string       BranchCity { get; set; }
		public string       BranchState { get; set; }
		public string       BranchZipCode { get; set; }
		public string       BranchPhone { get; set; }
		public string       BranchFax { get; set; }
		public List<PurchasedPartInfo> PurchasedParts { get; set; }
		public int          CurrencyID { get; set; }
		public bool         IsOutstanding { get; set; }
	}
}
