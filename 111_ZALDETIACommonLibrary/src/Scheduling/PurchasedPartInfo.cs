/*
 * Carries one purchased-part line and copies itself field by field. The line holds quantities,
 * cost, dates and status, the purchase order it belongs to, its part sequence link and stock unit
 * details. PurchaseOrderInfo.Clone relies on this copy to duplicate an order's lines. Several
 * values have paired Old or New properties that are only stored and copied alongside the current
 * ones; nothing in this class compares them.
 */
using System;

namespace ZALDETIA.CommonLibrary.Scheduling
{
	public class PurchasedPartInfo : ICloneable
	{
		/// <summary>
		/// OldReceivedQuantity and PartSequenceNumber start at -1, ConversionFactor at 1 and both
		/// unit-of-measure strings at empty. Every other property keeps its language default, such
		/// as 0, null, false or DateTime.MinValue.
		/// </summary>
		public PurchasedPartInfo()
		{
			this.OldReceivedQuantity = -1;
			this.PartSequenceNumber  = -1;
			this.PurchaseUoM         = string.Empty;
			this.StockUoM            = string.Empty;
			this.ConversionFactor    = 1;
		}

		/// <summary>
		/// Starts from a new instance, so the constructor defaults are applied first and then all
		/// 36 properties are overwritten from this one; no default survives. Every member is a
		/// value type, enum or string, so the copy shares nothing that can change in place. It
		/// returns Object, so callers cast.
		/// </summary>
		public Object Clone()
		{
			PurchasedPartInfo pp = new PurchasedPartInfo();

			pp.PurchasedPartID          = this.PurchasedPartID;
			pp.Quantity                 = this.Quantity;
			pp.Description              = this.Description;
			pp.Cost                     = this.Cost;
			pp.Status                   = this.Status;
			pp.DateRequested            = this.DateRequested;
			pp.Comment                  = this.Comment;
			pp.ActualReceivedDate       = this.ActualReceivedDate;
			pp.ExpectedReceiveDate      = this.ExpectedReceiveDate;
			pp.ReceivedQuantity         = this.ReceivedQuantity;
			pp.VendorPartNumber         = this.VendorPartNumber;
			pp.ReceivingQuantity        = this.ReceivingQuantity;
			pp.OldReceivedQuantity      = this.OldReceivedQuantity;
			pp.NewStatus                = this.NewStatus;
			pp.PurchaseOrderID          = this.PurchaseOrderID;
			pp.PurchaseOrderNumber      = this.PurchaseOrderNumber;
			pp.IsStock                  = this.IsStock;

			pp.PartSequenceID           = this.PartSequenceID;
			pp.PartSequenceNumber       = this.PartSequenceNumber;
			pp.PartSequenceStatus       = this.PartSequenceStatus;
			pp.PartSequenceSpecialOrder = this.PartSequenceSpecialOrder;
			pp.PartSequenceLocation     = this.PartSequenceLocation;
			pp.PartSequenceSubLocation  = this.PartSequenceSubLocation;
			pp.PartID                   = this.PartID;
			pp.PartCode                 = this.PartCode;

			pp.ItemMasterID             = this.ItemMasterID;
			pp.ItemMasterCode           = this.ItemMasterCode;
			pp.QuantityStock            = this.QuantityStock;
			pp.QuantityStockReceived    = this.QuantityStockReceived;
			pp.PurchaseUoM              = this.PurchaseUoM;
			pp.StockUoM                 = this.StockUoM;
			pp.ConversionFactor         = this.ConversionFactor;

			pp.LastReceivedDate         = this.LastReceivedDate;
			pp.OldLastReceivedDate      = this.OldLastReceivedDate;
			pp.OldActualReceivedDate    = this.OldActualReceivedDate;
			pp.PurchasedPartsGroupsID   = this.PurchasedPartsGroupsID;

			return pp;
		}

		public int          PurchasedPartsGroupsID { get; set; }
		public int          PurchasedPartID { get; set; }
		public double       Quantity { get; set; }
		public string       Description { get; set; }
		public double       Cost { get; set; }
		public PurchasedPartStatusEnum Status { get; set; }
		public DateTime     DateRequested { get; set; }
		public string       Comment { get; set; }
		public DateTime     ActualReceivedDate { get; set; }
		public DateTime     LastReceivedDate { get; set; }
		public DateTime     OldLastReceivedDate { get; set; }
		public DateTime     OldActualReceivedDate { get; set; }
		public DateTime     ExpectedReceiveDate { get; set; }
		public double       ReceivedQuantity { get; set; }
		public string       VendorPartNumber { get; set; }
		public double       ReceivingQuantity { get; set; }
		public double       OldReceivedQuantity { get; set; }
		public PurchasedPartStatusEnum NewStatus { get; set; }
		public int          PurchaseOrderID { get; set; }
		public string       PurchaseOrderNumber { get; set; }
		public bool         IsStock { get; set; }
		public int          PartSequenceID { get; set; }
		public int          PartSequenceNumber { get; set; }
		public PurchasedPartStatusEnum PartSequenceStatus { get; set; }
		public bool         PartSequenceSpecialOrder { get; set; }
		public string       PartSequenceLocation { get; set; }
		public string       PartSequenceSubLocation { get; set; }
		public int          PartID { get; set; }
		public string       PartCode { get; set; }
		public int          ItemMasterID { get; set; }
		public string       ItemMasterCode { get; set; }
		public double       QuantityStock { get; set; }
		public double       QuantityStockReceived { get; set; }
		public string       PurchaseUoM { get; set; }
		public string       StockUoM { get; set; }
		public double       ConversionFactor { get; set; }
	}
}
