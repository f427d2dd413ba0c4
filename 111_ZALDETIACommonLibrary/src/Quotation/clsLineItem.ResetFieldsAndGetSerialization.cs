/*
 * Resets per-order state on a line item before it is reused as a copy or a child quote, and routes
 * many serialization overloads into one private GetSerial that writes XML. Most reset methods call
 * themselves on each entry in LineItems, so nested line items get the same treatment at any depth.
 * The copy overloads pack their flags into a ResetFieldsForCopyOptions and hand it to one worker,
 * which passes that same object down the tree. The serialization overloads fix some flags and call
 * GetSerial, either into a new string-building writer or into a writer the caller supplies.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using System.Xml;
using System.Xml.Serialization;
using System.Text;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.CommonLibrary.Quotation
{
	public partial class clsLineItem : WELLERIABinarySerialization, IPriceFields, ILeadTimeObject
	{
		/// <summary>
		/// Gets a serialized version of this object.  Allows you to specify whether or not to serialize lineitem
		/// level or unit level drawings while leaving them out of the rest of the object.
		/// </summary>
		private string GetSerial(Boolean ForExport, Boolean isTwoSteper, Boolean IncludeCustomerPricing, Boolean SerializeEmptyFields, bool forHashing, List<string> ExcludedFields, Boolean IncludeDrawings, LineItemUnitDrawingComparison LIUDC, Boolean IncludeLines, Boolean IncludeHistoryEntry)
		{
			// XML is built in memory: the twelve-argument GetSerial writes into this writer, and a
			// new default clsLineItem is passed as its comparison item.
			StringBuilder stringBuilder = new StringBuilder();
			XmlWriter myXmlTextWriter = XmlWriter.Create(stringBuilder, XmlSettingHelper.GetSettings());
			this.GetSerial(ForExport, isTwoSteper, IncludeCustomerPricing, SerializeEmptyFields, forHashing, ExcludedFields, IncludeDrawings, LIUDC,
				IncludeLines, IncludeHistoryEntry, myXmlTextWriter, new clsLineItem());
			// Flush must come before reading the StringBuilder, or output still buffered in the
			// writer would be missing from the returned string.
			myXmlTextWriter.Flush();
			myXmlTextWriter.Close();
			return stringBuilder.ToString();
		}

		public void ResetWorkOrderNumber()
		{
			// Blanks the second ExtraFields entry; a null list or one with fewer than two entries
			// is left alone, so there is no index error. This does not recurse into LineItems.
			if (ExtraFields != null && ExtraFields.Count > 1)
				ExtraFields[1] = "";
		}

		public void ResetPOID()
		{
			// Each item in the tree gets its own new Guid, so the copy shares no POLineItemID with
			// its source.
			POLineItem.POLineItemID = Guid.NewGuid();

			foreach (clsLineItem oLIComponent in LineItems)
				oLIComponent.ResetPOID();
		}

		public void ResetFieldsForChildQuote()
		{
			// Lighter than ResetFieldsForCopy: OrderDate, prices, lock flags, PO data and
			// special-order fields are left as they are.
			ResetWorkOrderNumber();
			DelayedReleaseStatus = DelayedReleaseStatus.ImmediateRelease;
			productionStatus = ProductionStatus.None;
			ManufacturingStatus = 0;
			SentToBackendSystem = false;
			ContractAdjustedQuantity = 0;
			ShipDate = DateTime.MinValue;
			RushOrder = false;
			foreach (clsLineItem oLIComponent in LineItems)
				oLIComponent.ResetFieldsForChildQuote();
		}

		public void ResetFieldsForCopy(bool RemoveSpecialOrderApproval, bool KeepSpecialOrderPricing, bool ResetSpecialOrderBOM, bool KeepManufacturerPriceLockOnCopy)
		{
			//pass line to include not clearing charges
			ResetFieldsForCopy(RemoveSpecialOrderApproval, KeepSpecialOrderPricing, ResetSpecialOrderBOM, KeepManufacturerPriceLockOnCopy, false);
		}

		public void ResetFieldsForCopy(bool RemoveSpecialOrderApproval, bool KeepSpecialOrderPricing, bool ResetSpecialOrderBOM,
			bool KeepManufacturerPriceLockOnCopy, bool ClearInstallationCharges)
		{

			// Collects the flags into one object so the recursive worker can pass a single value
			// down to nested line items.
			ResetFieldsForCopyOptions rffco = new ResetFieldsForCopyOptions()
			{
				RemoveSpecialOrderApproval = RemoveSpecialOrderApproval,
				KeepSpecialOrderPricing = KeepSpecialOrderPricing,
				ResetSpecialOrderBOM = ResetSpecialOrderBOM,
				KeepManufacturerPricingLocked = KeepManufacturerPriceLockOnCopy,
				ClearInstallationCharges = ClearInstallationCharges
			};

			ResetFieldsForCopy(rffco);
		}

		public void ResetFieldsForCopy(ResetFieldsForCopyOptions resetOptions)
		{
			
			// Null options fall back to whatever a new ResetFieldsForCopyOptions holds by default,
			// so callers can pass null.
			if (resetOptions == null)
			{
				resetOptions = new ResetFieldsForCopyOptions();
			}

			OrderDate = DateTime.MinValue;

			ResetWorkOrderNumber();

			DelayedReleaseStatus = DelayedReleaseStatus.ImmediateRelease;
			productionStatus = ProductionStatus.None;
			ManufacturingStatus = 0;

			IsLocked = false;

			if (resetOptions.ResetSpecialOrderBOM)
			{
				SpecialOrderBOM = "";
			}
			POLineItem.POLineItemID = Guid.NewGuid();
			POLineItem.BookDate = DateTime.MinValue;
			canceled = CanceledStatus.False;
			VendorIndependentCanceled = CanceledStatus.False;
			CustomerDeliveryDate = DateTime.MinValue;
			PONumber = "";
			CPRNumber = "";

			// A static setting on clsQuotation decides whether the ship date survives the copy;
			// when it is set, ShipDate is kept.
			if (!clsQuotation.RetainOriginalShipDateOnAlternate)
				ShipDate = DateTime.MinValue;
			RushOrder = false;
			SentToBackendSystem = false;
			DealerPriceLocked = false;
			DealerQuotePriceLocked = false;
			CustomerListPriceLocked = false;
			CustomerPriceLocked = false;
			POLineItem.IntegrationStatus1 = false;
			POLineItem.IntegrationStatus2 = false;
			IntegrationID = "";
			// The manufacturer price lock is the only lock that can survive; the dealer and
			// customer locks above are always cleared.
			if (!resetOptions.KeepManufacturerPricingLocked)
				ManufacturerPricingLocked = false;
			BackorderSource = Guid.Empty;
			// LIFieldsToResetOnCopy is a comma-separated list of 1-based positions in ExtraFields.
			// For example, "1,3,x,0,9" with five entries clears ExtraFields[0] and ExtraFields[2];
			// "x" fails to parse, 0 fails i > 0, and 9 exceeds the count of 5.
			if (!string.IsNullOrEmpty(LIFieldsToResetOnCopy) && ExtraFields != null)
			{
				string[] extraFieldIndexes = LIFieldsToResetOnCopy.Split(',');

				foreach (string index in extraFieldIndexes)
				{
					int i;

					//Some of the fields from the original query were always blank - this accounts for and skips those, but will still read configs
					//off the right index as that's what they're based on
					if (Int32.TryParse(index, out i) && i > 0  && ExtraFields.Count >= i)
						ExtraFields[i-1] = string.Empty;
				}
			}

			LastRevisionDate = DateTime.MinValue;
			// Special-order state is cleared only when the caller asks for it and this item is a
			// special-order unit. Prices are then zeroed unless KeepSpecialOrderPricing is set, so
			// the copy would have to be priced again.
			if (resetOptions.RemoveSpecialOrderApproval && SpecialOrderUnit)
			{
				ResetSpecialOrderFields();

				if (!resetOptions.KeepSpecialOrderPricing)
				{
					ListPrice = 0;
					DealerPrice = 0;
					DealerExtendedPrice = 0;
					ManufacturerPrice = 0;
					ManufacturerExtendedPrice = 0;
					CustomerPrice = 0;
					CustomerExtendedPrice = 0;
				}
			}

			// Both the single charge value and the list of charges are cleared, so the two stay
			// consistent.
			if (resetOptions.ClearInstallationCharges == true)
			{
				//clear out the charges
				InstallationCharge = 0;
				InstallationCharges.Clear();
			}


			// The same options object goes to every nested line item, so the whole tree follows
			// the same choices.
			foreach (clsLineItem objLIComponent in LineItems)
			{
				objLIComponent.ResetFieldsForCopy(resetOptions);
			}
		}

		/// <summary>
		/// pass true in to ClearInstallationCharges to clear them out when reseting fields for copy on your lines
		/// </summary>
		public void ResetFieldsForCopy(bool RemoveSpecialOrderApproval, bool KeepSpecialOrderPricing, bool ResetSpecialOrderBOM)
		{
			//pass line to include not clearing charges
			ResetFieldsForCopy(RemoveSpecialOrderApproval, KeepSpecialOrderPricing, ResetSpecialOrderBOM, false, false);
		}

		/// <summary>
		/// Affects only this item, not nested line items. It also blanks CustomTextField1 and sets
		/// the status back to Pending.
		/// </summary>
		public void ResetSpecialOrderFields()
		{
			SpecialOrderApproval = false;
			SpecialOrderApprovalDate = DateTime.MinValue;
			SpecialUnitPricingSet = false;
			specialOrderStatus = SpecialOrderStatus.Pending;
			SpecialOrderWorkStatus = SpecialOrderWorkStatuses.None;
			SpecialOrderSchedulingType = SpecialOrderSchedulingTypes.None;
			SpecialOrderQuantityReapproval = false;
			SpecialOrderExtraFieldsXml = "";
			SpecialOrderProcessComplete = false;
			SpecialOrderCustomField1 = string.Empty;
			SpecialOrderCustomField2 = string.Empty;
			SpecialOrderGlass = false;
			SpecialOrderGrilles = false;
			SpecialOrderAccessory = false;
			SpecialOrderOther = false;
			SpecialOrderWoodType = false;
			SpecialOrderSize = false;
			SpecialOrderLeadTime = null;
			CustomTextField1 = string.Empty;
		}

		public void ClearSpecialOrderBom()
		{
			// Writes only when there is something to clear, then recurses so every nested line
			// item's BOM is emptied too.
			if (!string.IsNullOrEmpty(SpecialOrderBOM))
				SpecialOrderBOM = string.Empty;

			foreach (clsLineItem objLIComponent in LineItems)
			{
				objLIComponent.ClearSpecialOrderBom();
			}
		}

		/// <summary>
		/// True when this item or any nested line item at any depth has a non-empty
		/// SpecialOrderBOM; the search stops at the first match.
		/// </summary>
		public bool HasSpecialOrderBom
		{
			get
			{
				if (!string.IsNullOrEmpty(SpecialOrderBOM) && SpecialOrderBOM.Length > 0)
				{
					return true;
				}

				foreach (clsLineItem objLIComponent in LineItems)
				{
					if (objLIComponent.HasSpecialOrderBom)
						return true;
				}

				return false;
			}
		}

		public string GetExportSerialization(Boolean isTwoSteper)
		{
			// Export form: ForExport and SerializeEmptyFields are on, customer pricing, drawings,
			// nested lines and history are included, and nothing is excluded.
			return GetSerial(true, isTwoSteper, true, true, false, null, true, null, true, true);
		}

		public string GetSerialization(Boolean IncludeCustomerPricing)
		{
			// Non-export form with empty fields omitted; drawings, nested lines and history are
			// included.
			return GetSerial(false, false, IncludeCustomerPricing, false, false, null, true, null, true, true);
		}

		public string GetSerialization(Boolean IncludeCustomerPricing, bool forHashing)
		{
			return GetSerial(false, false, IncludeCustomerPricing, false, forHashing, null, true, null, true, true);
		}

		public string GetSerialization(Boolean ForExport, Boolean isTwoSteper, Boolean IncludeCustomerPricing, Boolean SerializeEmptyFields, bool forHashing)
		{
			return GetSerial(ForExport, isTwoSteper, IncludeCustomerPricing, SerializeEmptyFields, forHashing, null, true, null, true, true);
		}

		public string GetSerialization(Boolean ForExport, Boolean isTwoSteper, Boolean IncludeCustomerPricing, Boolean SerializeEmptyFields)
		{
			return GetSerial(ForExport, isTwoSteper, IncludeCustomerPricing, SerializeEmptyFields, false, null, true, null, true, true);
		}

		/// <summary>
		/// Same as the default serialization except that IncludeLines is false, so nested line
		/// items are left out.
		/// </summary>
		public string GetSerializationWithNoLineItems()
		{
			return GetSerial(false, false, true, false, false, null, true, null, false, true);
		}

		public string GetSerialization()
		{
			// Default serialization: customer pricing, drawings, nested lines and history are
			// included, nothing is excluded, and empty fields are omitted.
			return GetSerial(false, false, true, false, false, null, true, null, true, true);
		}

		public string GetSerialization(List<string> ExcludedList)
		{
			return GetSerial(false, false, true, false, false, ExcludedList, true, null, true, true);
		}

		public string GetSerialization(Boolean ForExport, Boolean isTwoSteper, Boolean IncludeCustomerPricing, Boolean SerializeEmptyFields, bool forHashing, List<string> ExcludedList)
		{
			return GetSerial(ForExport, isTwoSteper, IncludeCustomerPricing, SerializeEmptyFields, forHashing, ExcludedList, true, null, true, true);
		}

		/// <summary>
		/// Writes into the caller's XmlWriter and returns nothing; flushing and closing that
		/// writer, and choosing the comparison item, are left to the caller. Nested lines are
		/// always included.
		/// </summary>
		public void GetSerialization(Boolean ForExport, Boolean isTwoSteper, Boolean IncludeCustomerPricing, Boolean SerializeEmptyFields, bool forHashing, List<string> ExcludedList, Boolean IncludeDrawings, LineItemUnitDrawingComparison LIUDC, Boolean IncludeHistoryEntry, XmlWriter myXmlTextWriter, clsLineItem oCompareLineItem)
		{
			GetSerial(ForExport, isTwoSteper, IncludeCustomerPricing, SerializeEmptyFields, forHashing, ExcludedList, IncludeDrawings, LIUDC, true, IncludeHistoryEntry, myXmlTextWriter, oCompareLineItem);
		}

		public string GetSerialization(Boolean ForExport, Boolean isTwoSteper, Boolean IncludeCustomerPricing, Boolean SerializeEmptyFields, bool forHashing, List<string> ExcludedList, Boolean IncludeDrawings, LineItemUnitDrawingComparison LIUDC, Boolean IncludeHistoryEntry)
		{
			return GetSerial(ForExport, isTwoSteper, IncludeCustomerPricing, SerializeEmptyFields, forHashing, ExcludedList, IncludeDrawings, LIUDC, true, IncludeHistoryEntry);
		}

		/// <summary>
		/// Lets callers pick drawings, the unit drawing comparison and exclusions while history
		/// entries are always included.
		/// </summary>
		public string GetSerialization(Boolean IncludeCustomerPricing, bool forHashing, List<string> ExcludedList, Boolean IncludeDrawings, LineItemUnitDrawingComparison LIUDC)
		{
			return GetSerial(false, false, IncludeCustomerPricing, false, forHashing, ExcludedList, IncludeDrawings, LIUDC, true, true);
		}

		public string GetSerialization(Boolean IncludeCustomerPricing, bool forHashing, List<string> ExcludedList, Boolean IncludeDrawings, LineItemUnitDrawingComparison LIUDC, Boolean IncludeHistoryEntry)
		{
			return GetSerial(false, false, IncludeCustomerPricing, false, forHashing, ExcludedList, IncludeDrawings, LIUDC, true, IncludeHistoryEntry);
		}

		/// <summary>
		/// Same as the previous overload but writes into the caller's writer, which the caller must
		/// flush and close.
		/// </summary>
		public void GetSerialization(Boolean IncludeCustomerPricing, bool forHashing, List<string> ExcludedList, Boolean IncludeDrawings, LineItemUnitDrawingComparison LIUDC, Boolean IncludeHistoryEntry, XmlWriter myXmlTextWriter, clsLineItem oCompareLineItem)
		{
			GetSerial(false, false, IncludeCustomerPricing, false, forHashing, ExcludedList, IncludeDrawings, LIUDC, true, IncludeHistoryEntry, myXmlTextWriter, oCompareLineItem);
		}

		public string GetSerialization(Boolean IncludeCustomerPricing, bool forHashing, List<string> ExcludedList)
		{
			return GetSerial(false, false, IncludeCustomerPricing, false, forHashing, ExcludedList, true, null, true, true);
		}
	}
}
