/*
 * Reads one line item row, plus its side tables, from SQL Server into a clsLineItem, then loads
 * the item's child collections over the same connection. GenerateLineItemLoadingSQLV2 builds the
 * SELECT, and LoadLineItemSchemaVersionTwo runs its single-item form. That method fills the object
 * from the first row through FillLineItemObject and then runs the child loaders. Which child
 * tables are queried depends on bit flags in a LineItemTables value; a clear bit gives an empty
 * collection with no query, except where noted. The row's integer id is handed to some loaders
 * only once the matching deferred conversion reports complete. All work shares the caller's
 * SqlConnection, which must already be open for ExecuteReader to run.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Net.Http;
using System.Text;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.User;

using Environment = System.Environment;
using CommandType = System.Data.CommandType;

namespace ZALDETIA.RemoteDataAccessSQL
{
	public partial class RemoteDataAccessSQL : ZALDETIA.IDataAccess.ARemoteDataAccessSQL
	{
		#region Line Items (Version 2)
		private string GenerateLineItemLoadingSQLV2(bool ForQuote, bool LoadBOMXML)
		{
			StringBuilder ltxSQL = new StringBuilder();
			ltxSQL.Append("SELECT ");
			// The first column has no leading comma and every later Append starts with one, so a
			// new column must keep that leading comma.
			ltxSQL.Append("LineItemsColor.LineColorComp");
			ltxSQL.Append(",LineItemsNotes.Notes");
			ltxSQL.Append(",LI.UnitDrawingComp");
			ltxSQL.Append(",LineItemsUnitDrawingImage.UnitDrawingImage");
			ltxSQL.Append(",LineItemsSpecialOrderUnit.SpecialUnitDrawingComp");
			ltxSQL.Append(",LineItemsSpecialOrderUnit.SpecialUnitDrawingSet");
			ltxSQL.Append(",LI.DescriptionComp");
			ltxSQL.Append(",LI.ExtraDataComp");
			ltxSQL.Append(",LineItemsSpecialOrderUnit.SpecialOrderChangesDocumentComp");
			ltxSQL.Append(",LineItemsSpecialOrderUnit.SpecialOrderBOMComp");
			ltxSQL.Append(",LI.specialOrderStatus");
			ltxSQL.Append(",LineItemsSpecialOrderUnit.SpecialOrderOpened");
			ltxSQL.Append(",LI.SpecialOrderStatusID");
			ltxSQL.Append(",LineItemsSpecialOrderUnit.SpecialOrderRoutingComp");
			ltxSQL.Append(",LineItemsSpecialOrderUnit.SpecialOrderIntegrationDataComp");
			ltxSQL.Append(",LI.SpecialOrderUnitTiny");
			ltxSQL.Append(",LineItemsSpecialOrderUnit.SpecialOrderApproval");
			ltxSQL.Append(",LineItemsSpecialOrderUnit.SpecialOrderCanCopy");
			ltxSQL.Append(",LineItemsSpecialOrderUnit.SpecialUnitPricingSet");
			ltxSQL.Append(",LI.MarginPreferencesSetTiny");
			ltxSQL.Append(",LineItemsSpecialOrderUnit.SpecialOrderDate");
			ltxSQL.Append(",LineItemsSpecialOrderUnit.SpecialOrderChangesNotApproved");
			ltxSQL.Append(",LineItemsSpecialOrderUnit.SpecialOrderApprovalDate");
			ltxSQL.Append(",LineItemsSpecialOrderUnit.SpecialOrderEmailSent");
			ltxSQL.Append(",LineItemsSpecialOrderUnit.SpecialOrderExpireDate");
			ltxSQL.Append(",LineItemsSpecialOrderUnit.SpecialOrderAttachmentFileName");
			ltxSQL.Append(",LineItemsSpecialOrderUnit.SpecialOrderAttachmentData");
			ltxSQL.Append(",LineItemsSpecialOrderUnit.SpecialOrderWorkStatus");
			ltxSQL.Append(",LineItemsSpecialOrderUnit.SpecialOrderSchedulingType");
			ltxSQL.Append(",LineItemsSpecialOrderUnit.SpecialOrderQuantityReapproval");
			ltxSQL.Append(",LineItemsSpecialOrderUnit.SpecialOrderExtraFieldsXmlComp");
			ltxSQL.Append(",LineItemsSpecialOrderUnit.SpecialOrderProcessComplete");
			ltxSQL.Append(",LineItemsSpecialOrderUnit.SpecialOrderStatusIDOriginal");
			ltxSQL.Append(",LineItemsSpecialOrderUnit.SpecialOrderCustomField1");
			ltxSQL.Append(",LineItemsSpecialOrderUnit.SpecialOrderCustomField2");
			ltxSQL.Append(",LI.Quantity");
			ltxSQL.Append(",LI.lineitemquantity");
			ltxSQL.Append(",LI.ProductionStatus");
			ltxSQL.Append(",LI.PackingCharge");
			ltxSQL.Append(",LI.CanceledTiny");
			ltxSQL.Append(",LI.QuantityCanHaveDecimalTiny");
			ltxSQL.Append(",LI.SeqID");
			ltxSQL.Append(",LI.Comment");
			ltxSQL.Append(",LI.RoomComp");
			ltxSQL.Append(",LI.ProductCode");
			ltxSQL.Append(",LI.ShippingMethodID");
			ltxSQL.Append(",LI.ShippingZoneID");
			ltxSQL.Append(",LI.Series");
			ltxSQL.Append(",LI.Family");
			ltxSQL.Append(",LI.UnitType");
			ltxSQL.Append(",LI.ShippingVolume");
			ltxSQL.Append(",LI.ConfigurationStatus");
			ltxSQL.Append(",LI.Warehouse");
			ltxSQL.Append(",LI.Category1");
			ltxSQL.Append(",LI.Category2");
			ltxSQL.Append(",LI.Category3");
			ltxSQL.Append(",LI.Category4");
			ltxSQL.Append(",LI.Category5");
			ltxSQL.Append(",LI.IntegrationID");
			ltxSQL.Append(",LI.Weight");
			ltxSQL.Append(",LI.SendToManufacturingTiny");
			ltxSQL.Append(",LI.DealerFreight");
			ltxSQL.Append(",LI.DealerHandling");
			ltxSQL.Append(",LI.DealerMisc");
			ltxSQL.Append(",LI.LineNumber");
			ltxSQL.Append(",LI.PurchasingLeadTime");
			ltxSQL.Append(",LineItemsLimitations.LimitationsXMLComp");
			ltxSQL.Append(",LI.MarkupPct");
			ltxSQL.Append(",LI.MarkupAmt");
			ltxSQL.Append(",LI.TwoStepMarkupAmt");
			ltxSQL.Append(",LI.TwoStepMarkupPct");
			ltxSQL.Append(",LI.FreightCharge");
			ltxSQL.Append(",LI.Tax1");
			ltxSQL.Append(",LI.Tax2");
			ltxSQL.Append(",LI.Tax3");
			ltxSQL.Append(",LI.Tax4");
			ltxSQL.Append(",LI.ManufacturerFreight");
			ltxSQL.Append(",LI.FreightPct");
			ltxSQL.Append(",LI.LaborBucketAmt");
			ltxSQL.Append(",LI.LaborBucketPct");
			ltxSQL.Append(",LI.LaborTaxable");
			ltxSQL.Append(",LI.FreightTaxable");
			ltxSQL.Append(",LineItemsIntegrationData.IntegrationDataComp");
			ltxSQL.Append(",LI.ListPrice");
			ltxSQL.Append(",LI.OriginalDealerPrice");
			ltxSQL.Append(",LI.OriginalListPrice");
			ltxSQL.Append(",LI.OriginalManufacturerPrice");
			ltxSQL.Append(",LI.Field1");
			ltxSQL.Append(",LI.Field2");
			ltxSQL.Append(",LI.Field3");
			ltxSQL.Append(",LI.Field4");
			ltxSQL.Append(",LI.Field5");
			ltxSQL.Append(",LI.Field6");
			ltxSQL.Append(",LI.Field7");
			ltxSQL.Append(",LI.Field8");
			ltxSQL.Append(",LI.Field9");
			ltxSQL.Append(",LI.Field10");
			ltxSQL.Append(",LI.Field11");
			ltxSQL.Append(",LI.Field12");
			ltxSQL.Append(",LI.CategoryCode");
			ltxSQL.Append(",LI.DealerPrice");
			ltxSQL.Append(",LI.DealerExtendedPrice");
			ltxSQL.Append(",LI.TwoStepPrice");
			ltxSQL.Append(",LI.TwoStepExtendedPrice");
			ltxSQL.Append(",LI.CustomerExtendedPrice");
			ltxSQL.Append(",LI.CustomerPrice");
			ltxSQL.Append(",LI.ManufacturerExtendedPrice");
			ltxSQL.Append(",LI.ManufacturerPrice");
			ltxSQL.Append(",LI.ManufacturerExtendedCost");
			ltxSQL.Append(",LI.ManufacturerCost");
			ltxSQL.Append(",LI.ConfiguratorID");
			ltxSQL.Append(",LI.ConfiguratorType");
			ltxSQL.Append(",LI.LineItemOrder");
			ltxSQL.Append(",LI.LeadTime");
			ltxSQL.Append(",LI.PurchasingStatus");
			ltxSQL.Append(",LI.ManufacturingStatus");
			ltxSQL.Append(",LI.ExpectedReleaseToManufacturingDateSmall");
			ltxSQL.Append(",LI.ReleasedToManufacturingDateSmall");
			ltxSQL.Append(",LI.StartByDateSmall");
			ltxSQL.Append(",LI.ExpectedPurchaseDateSmall");
			ltxSQL.Append(",LI.PurchaseDateSmall");
			ltxSQL.Append(",LI.ShipDateSmall");
			ltxSQL.Append(",LI.DateInvoiced");
			ltxSQL.Append(",LI.DateShipped");
			ltxSQL.Append(",LI.LastRevisionDate");
			ltxSQL.Append(",LI.AssemblyType");
			ltxSQL.Append(",LI.IsPKGenerated");
			ltxSQL.Append(",LI.OverrideDealerPriceTiny");
			ltxSQL.Append(",LI.OverrideDealerDiscountTiny");
			ltxSQL.Append(",LI.OverrideCustomerPriceTiny");
			ltxSQL.Append(",LI.ZeroPriceTiny");
			ltxSQL.Append(",LI.DPPositive");
			ltxSQL.Append(",LI.DPNegative");
			ltxSQL.Append(",LI.RushOrderTiny");
			ltxSQL.Append(",LI.DealerMarkupPct");
			ltxSQL.Append(",LI.DealerMarkupAmt");
			ltxSQL.Append(",LI.UnitDrawingHashCode");
			ltxSQL.Append(",LI.UnitDrawingHashCodeCheckDigit");
			ltxSQL.Append(",LI.CustomerListPrice");
			ltxSQL.Append(",LI.CustomerDiscountableAmount");
			ltxSQL.Append(",LI.Deleted");
			ltxSQL.Append(",LI.TaskID");
			ltxSQL.Append(",LI.JambDepth");
			ltxSQL.Append(",LI.JambDepthText");
			ltxSQL.Append(",LI.Taxable");
			ltxSQL.Append(",LI.Discountable");
			ltxSQL.Append(",LI.Commissionable");
			ltxSQL.Append(",LI.PreFinished");
			ltxSQL.Append(",LI.RoughOpeningWidth");
			ltxSQL.Append(",LI.RoughOpeningHeight");
			ltxSQL.Append(",LI.MaximumQty");
			ltxSQL.Append(",LI.CustomLineType");
			ltxSQL.Append(",LI.PartNumber");
			ltxSQL.Append(",LI.CreatedByInternalUser");
			ltxSQL.Append(",LI.DealerQuotePrice");
			ltxSQL.Append(",LI.CustomerListPriceService");
			ltxSQL.Append(",LI.DealerQuotePriceLocked");
			ltxSQL.Append(",LI.CustomerListPriceLocked");
			ltxSQL.Append(",LI.DealerPriceLocked");
			ltxSQL.Append(",LI.CustomerPriceLocked");
			ltxSQL.Append(",LI.PriceAdjustmentPct");
			ltxSQL.Append(",LI.IsManagedAccessory");
			ltxSQL.Append(",LI.ManagedAccessoryCode");
			ltxSQL.Append(",LI.NeedsCustomColor");
			ltxSQL.Append(",LI.CustomColorComp");
			ltxSQL.Append(",LI.CustomColorType");
			ltxSQL.Append(",LI.PKNotes");
			ltxSQL.Append(",LI.CanHaveServiceCharge");
			ltxSQL.Append(",LI.LineLevel");
			ltxSQL.Append(",LI.ProjectName");
			ltxSQL.Append(",LI.PONumber");
			ltxSQL.Append(",LI.CPRNumber");
			ltxSQL.Append(",LI.CustomerDeliveryDate");
			ltxSQL.Append(",LI.ReasonCode");
			ltxSQL.Append(",LI.ResponsibilityCode");
			ltxSQL.Append(",LI.RefOrderNum");
			ltxSQL.Append(",LI.RefSpacerNum");
			ltxSQL.Append(",LI.RefItemNum");
			ltxSQL.Append(",LI.RefSequenceNum");
			ltxSQL.Append(",LI.ReasonCodeDate");
			ltxSQL.Append(",LI.ServiceCharge");
			ltxSQL.Append(",LI.LastModified");
			ltxSQL.Append(",LI.GLCode");
			ltxSQL.Append(",LI.RestockPct");
			ltxSQL.Append(",LI.SourceLineItem");
			ltxSQL.Append(",LI.DescriptionXML");
			ltxSQL.Append(",LI.OSMCount");
			ltxSQL.Append(",LI.Installable");
			ltxSQL.Append(",LI.OrderDate");
			ltxSQL.Append(",LI.OverriddenDealerPrice");
			ltxSQL.Append(",LI.ApplyDiscToOverriddenDealerPrice");
			ltxSQL.Append(",LI.BackOrderTiny");
			ltxSQL.Append(",LI.LastRepriceDate");
			ltxSQL.Append(",LI.InstallationCharge");
			ltxSQL.Append(",LI.CustomTextField1");
			ltxSQL.Append(",LI.IsScreen");
			ltxSQL.Append(",LI.DelayedReleaseStatus");
			ltxSQL.Append(",LI.ManufacturerPricingLocked");
			ltxSQL.Append(",LineItemsSpecialOrderUnit.OnceSpecialOrderApproved");
			ltxSQL.Append(",LI.DealerTaxable");
			ltxSQL.Append(",LI.DealerTaxableLocked");
			ltxSQL.Append(",LI.TaxableLocked");
			ltxSQL.Append(",LI.PriceChangeType");
			ltxSQL.Append(",LI.ClientSKUID");
			ltxSQL.Append(",LI.ClientSKUVersion");
			ltxSQL.Append(",LI.ManufacturingNotRequired");
			ltxSQL.Append(",LI.IsDoor");
			ltxSQL.Append(",LI.PKCustomSetupCharge");
			ltxSQL.Append(",LI.UseLinealFeet");
			ltxSQL.Append(",LI.PKGeneratedLineID");
			ltxSQL.Append(",LI.UserContext");
			ltxSQL.Append(",LI.LockType");
			ltxSQL.Append(",LI.ProductCodeLocked");
			ltxSQL.Append(",LI.HiddenLine");
			ltxSQL.Append(",LI.ProductTypeID");
			ltxSQL.Append(",LI.IndependentCustomerPrice");
			ltxSQL.Append(",LI.ManufacturingBranchID");
			ltxSQL.Append(",LI.ShippingBranchID");
			ltxSQL.Append(",LI.Tax1ClientsTaxCodeID");
			ltxSQL.Append(",LI.Tax2ClientsTaxCodeID");
			ltxSQL.Append(",LI.Tax3ClientsTaxCodeID");
			ltxSQL.Append(",LI.Tax4ClientsTaxCodeID");
			ltxSQL.Append(",LI.PrintSupp");
			ltxSQL.Append(",LI.ContractAdjustedQuantity");
			ltxSQL.Append(",LI.PKPreFinished");
			ltxSQL.Append(",LI.VendorIndependentCanceled");
			ltxSQL.Append(",LI.PackageName");
			ltxSQL.Append(",LI.PackageNumber");
			ltxSQL.Append(",LI.SentToBackendSystem");
			// The comma is appended on its own because the column text after it is chosen at run
			// time.
			ltxSQL.Append(",");
			// The NULL alias keeps a column named BomXMLComp in the result either way. Code that
			// reads it by name still finds it, and the BOM data is not sent when it is not wanted.
			ltxSQL.Append(LoadBOMXML ? "LI.BomXMLComp" : "NULL AS BomXMLComp");
			ltxSQL.Append(",LI.PricingComplete");
			ltxSQL.Append(",LI.BackorderSource");
			ltxSQL.Append(",LI.OriginalCustomerPrice");
			ltxSQL.Append(",LI.FrameHeight");
			ltxSQL.Append(",LI.FrameWidth");
			ltxSQL.Append(",LI.ExtendedInstallWarranty");
			ltxSQL.Append(",LI.PKExtendedInstallWarranty");
			ltxSQL.Append(",LI.CustomLineName");
			ltxSQL.Append(",LI.IsRemake");
			ltxSQL.Append(",LI.OriginalOrderNumber");
			ltxSQL.Append(",LineItemsSpecialOrderUnit.SpecialOrderGlass");
			ltxSQL.Append(",LineItemsSpecialOrderUnit.SpecialOrderWoodType");
			ltxSQL.Append(",LineItemsSpecialOrderUnit.SpecialOrderSize");
			ltxSQL.Append(",LineItemsSpecialOrderUnit.SpecialOrderGrilles");
			ltxSQL.Append(",LineItemsSpecialOrderUnit.SpecialOrderAccessory");
			ltxSQL.Append(",LineItemsSpecialOrderUnit.SpecialOrderOther");
			ltxSQL.Append(",LineItemsSpecialOrderUnit.SpecialOrderLeadTime");
			ltxSQL.Append(",LI.CustomerPricingOption");
			ltxSQL.Append(",LineItemsSpecialOrderUnit.SpecialOrderChangesInternalNotesComp");
			// LoadLineItemSchemaVersionTwo reads this value and passes it to loaders whose
			// deferred conversion has completed.
			ltxSQL.Append(",LI.LineItemIDInt");
			// Quote mode returns many rows, so it adds the master, parent and own ids so each row
			// can be matched to its item. The single-item path already holds the LineItemID it
			// asked for.
			if (ForQuote)
			{
				ltxSQL.Append(",LI.LineItemMasterID");
				ltxSQL.Append(",LI.ParentLineItemID");
				ltxSQL.Append(",LI.LineItemID");
			}
			ltxSQL.Append(" FROM LineItems LI ");
			// Left outer joins keep a line item even when it has no row in a side table; those
			// columns then come back NULL. Each join matches on LineItemID alone, so one item
			// yields one row per matching side-table row.
			ltxSQL.Append(" left outer join LineItemsIntegrationData on LineItemsIntegrationData.LineItemID = LI.LineItemID");
			ltxSQL.Append(" left outer join LineItemsColor on LineItemsColor.LineItemID = LI.LineItemID");
			ltxSQL.Append(" left outer join LineItemsLimitations on LineItemsLimitations.LineItemID = LI.LineItemID");
			ltxSQL.Append(" left outer join LineItemsSpecialOrderUnit on LineItemsSpecialOrderUnit.LineItemID = LI.LineItemID");
			ltxSQL.Append(" left outer join LineItemsUnitDrawingImage on LineItemsUnitDrawingImage.LineItemID = LI.LineItemID");
			ltxSQL.Append(" left outer join LineItemsNotes on LineItemsNotes.LineItemID = LI.LineItemID");
			if (ForQuote)
			{
				// The inner join drops any line item whose LineItemMasterID has no master row, and
				// it exposes QuoteID for the filter.
				ltxSQL.Append(" INNER JOIN LineItemMaster LIM ON LI.LineItemMasterID = LIM.LineItemMasterID");
				ltxSQL.Append(" WHERE LIM.QuoteID = @ID");
				// Only the multi-row quote form needs an order. LineItemOrder sets the sequence in
				// which the reader returns the items.
				ltxSQL.Append(" ORDER BY LI.LineItemOrder");
			}
			else
			{
				// Here @ID is compared directly with the item's own key, so at most the rows for
				// that one item match.
				ltxSQL.Append(" WHERE LI.LineItemID = @ID");
			}
			return ltxSQL.ToString();
		}

		/// <summary>
		/// Fills lineItem in place from its stored row and then from its child tables. The
		/// LineItemID must already be set. lineItemTablesInUse chooses which child tables are
		/// queried, and loadingOptions can skip the unit drawing load. If no row is found, the
		/// object is left unchanged.
		/// </summary>
		private void LoadLineItemSchemaVersionTwo(clsLineItem lineItem, SqlConnection pplusConn, LineItemTables lineItemTablesInUse, ZALDETIA.IDataAccess.LineLoadingOptions loadingOptions)
		{
			// Set once a row is read. Every child load below is skipped when it stays false.
			bool lItemFound = false;
			// Set by FillLineItemObject through ref. It is one of the conditions for loading the
			// drawing.
			bool drawingHashExists = false;

			using (SqlCommand sqlCommand = pplusConn.CreateCommand())
			{
				// The timeout applies only to this command. The drawing-hash loader gets
				// CommandTimeOut passed to it separately.
				sqlCommand.CommandTimeout = CommandTimeOut;
				// BOM XML is loaded only when a config exists, client-side BOM generation is on,
				// and either the code runs from the application or the external-users setting is
				// on. For example, a null AppConfig gives false, so the query selects NULL AS
				// BomXMLComp.
				bool thisIsWindowsApp = AppConfig != null && AppConfig.GenerateBOMOnClientMachine && (RunningFromApplication || AppConfig.GenerateBOMOnClientMachineForExternalUsers);
				sqlCommand.CommandText = GenerateLineItemLoadingSQLV2(false, thisIsWindowsApp);

				// AddWithValue infers the SQL parameter type from the .NET type of LineItemID.
				sqlCommand.Parameters.AddWithValue("@ID", lineItem.LineItemID);
				// Stays null when no row is found or the column holds NULL. Loaders then receive
				// null in place of the integer id.
				long? lineItemIDInt = null;
				using (SqlDataReader sqlReader = sqlCommand.ExecuteReader())
				{
					// Only the first row is read; any further rows are ignored.
					if (sqlReader.Read())
					{
						lItemFound = true;
						FillLineItemObject(lineItem, sqlReader, ref drawingHashExists);
						// The DBNull check comes first because Convert.ToInt64 throws
						// InvalidCastException when given DBNull.Value.
						if (sqlReader["LineItemIDInt"] != System.DBNull.Value)
						{
							lineItemIDInt = Convert.ToInt64(sqlReader["LineItemIDInt"]);
						}
					}
				}

				// The reader is disposed before this block runs. The loaders below issue their own
				// commands on pplusConn, and without multiple active result sets a connection
				// allows only one open reader.
				if (lItemFound)
				{
					// The drawing loads only when loading is not skipped, the row reported a hash,
					// and UnitDrawingHashCode is non-null and non-empty.
					if (!loadingOptions.SkipLoadingUnitDrawings && drawingHashExists && (lineItem.UnitDrawingHashCode != null) && (lineItem.UnitDrawingHashCode.Length) > 0)
					{
						lineItem.SerializedDrawingPrimesNative = RemoteDataAccessSQLStatic.LoadUnitDrawingHash(lineItem.UnitDrawingHashCode, lineItem.UnitDrawingHashCheckDigit, pplusConn, CommandTimeOut);
					}

					// Each flag test masks one bit. For example, if lineItemTablesInUse holds only
					// LineItemDiscountCodes, the discounts test gives 0, so Discounts becomes an
					// empty list and no query is issued.
					lineItem.Discounts = ((lineItemTablesInUse & LineItemTables.LineItemDiscounts) == 0) ? new clsNameValueVisibleList() : LoadLineItemDiscounts(lineItem.LineItemID, pplusConn);
					// Price modifiers have no flag check and are always queried. The integer id
					// goes to the loader only after the LineItemPriceMods conversion has
					// completed; before that it receives null.
					lineItem.PricingModifiers = LoadLineItemPriceMods(lineItem.LineItemID, pplusConn, HasDeferredConversionCompleted(DeferredConversion.LineItemPriceMods) ? lineItemIDInt : null);
					lineItem.DiscountCodes = ((lineItemTablesInUse & LineItemTables.LineItemDiscountCodes) == 0) ? new DiscountCodeList() : LoadLineItemDiscountCodes(lineItem.LineItemID, pplusConn);
					// Same pattern as the discounts line, except that the loader also gets the
					// integer id once the customer price mod conversion has completed.
					lineItem.PricingModifiersCustomer = ((lineItemTablesInUse & LineItemTables.LineItemCustomerPriceMods) == 0)
						? new clsNameValueVisibleList()
						: LoadLineItemCustomerPriceMods(lineItem.LineItemID, pplusConn, HasDeferredConversionCompleted(DeferredConversion.LineItemCustomerPriceMods) ? lineItemIDInt : null);
					// When the accessory table is not in use, both lists are set to new empty
					// instances, so neither keeps values from before the load.
					if ((lineItemTablesInUse & LineItemTables.LineItemAccessoryManagement) == 0)
					{
						lineItem.ManagedAccessoryCodeList = new System.Collections.Generic.List<string>();
						lineItem.ManagedAccessoryInformationList = new LineItemManagedAccessoryInformationList();
					}
					else
					{
						LoadLineItemManagedAccessoriesInformation(lineItem, pplusConn);
					}
					// Cost mods follow the flag-or-empty rule, with no integer id.
					lineItem.CostMods = ((lineItemTablesInUse & LineItemTables.LineItemCostMods) == 0) ? new clsNameValueVisibleList() : LoadLineItemCostMods(lineItem.LineItemID, pplusConn);
					// This line has no else branch. When the bit is clear, the item's existing
					// two-step company discount data is left as it was.
					if ((lineItemTablesInUse & LineItemTables.LineItemTwoStepCompanyDiscounts) != 0) LoadLineItemTwoStepCompanyDiscounts(lineItem, pplusConn);
					// Set to an empty list before the conditional load, so it is empty when the
					// promotions bit is clear.
					lineItem.AppliedPromotions = new AppliedPromotionList();
					if ((lineItemTablesInUse & LineItemTables.LineItemPromotions) != 0)
						LoadLineItemPromotions(lineItem, pplusConn, HasDeferredConversionCompleted(DeferredConversion.LineItemPromotions) ? lineItemIDInt : null);
					// Customer promotions need both the ShowPromotionalCustomerPricing setting and
					// their own table bit. Passing the integer id depends on the
					// LineItemPromotions conversion check, the same one used on the line above.
					if (AppConfig != null && AppConfig.ShowPromotionalCustomerPricing && ((lineItemTablesInUse & LineItemTables.LineItemCustomerPromotions) != 0))
						LoadLineItemAppliedCustomerPromotions(lineItem, pplusConn, HasDeferredConversionCompleted(DeferredConversion.LineItemPromotions) ? lineItemIDInt : null);
				}
			}
		}
		#endregion
	}
}
