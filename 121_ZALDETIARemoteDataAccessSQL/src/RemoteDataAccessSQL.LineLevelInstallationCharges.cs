/*
 * Saves and loads installation charges attached to individual quote line items, along with each
 * charge's price ranges and each line's width and height overrides. Saving writes each dirty
 * charge through a stored procedure, then any width or height override, then can refresh the line
 * item master's hash code and the quote's last-server-update stamp. All of these steps run on one
 * connection and transaction supplied by the retry wrapper. Loading works per quote: one query
 * buffers the non-deleted charges with their line item IDs, and a second buffers the ranges for
 * those charge IDs. Ranges are attached to matching charges by type, then charges and overrides
 * are pushed into line items found in a caller-supplied map keyed by line item ID. The Dirty flag
 * is the shared state between the two save methods: the private one writes only dirty charges, and
 * the public one clears the flags only after the wrapper returns.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Data.SqlTypes;
using System.Data;
using ZALDETIA.CommonLibrary;
using ZALDETIA.IDataAccess;
using System.Globalization;
using ZALDETIA.CommonLibrary.Quotation;
using FENMERO.ParadigmSqlRetry.SqlServer;
using Newtonsoft.Json;



namespace ZALDETIA.RemoteDataAccessSQL
{
    /// <summary>
    /// Class for handling all SQL stuff
    /// </summary>
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
		#region Installation charges

		/// <summary>
		/// Save ranges for a installation
		/// </summary>
		/// <param name="installCharge"></param>
		private void InstallationChargeRangesSave(InstallationCharge installCharge, SqlConnection sqlConn, SqlTransaction trans)
		{
			//delete existing ranges
			using (SqlCommand delRanges = new SqlCommand("DELETE FROM InstallationRanges WHERE ChargeID = @ChargeID", sqlConn, trans))
			{
				// Every existing range row for this charge is removed first, so the inserts below
				// replace the whole set rather than merging into it. If both range lists are
				// empty, the charge is left with no ranges. The delete runs inside the caller's
				// transaction, so a later failure rolls it back together with the inserts.
				delRanges.Parameters.AddWithValue("@ChargeID", installCharge.ChargeID);
				delRanges.ExecuteNonQuery();
			}

			// One stored procedure command is prepared once and executed once per range; only the
			// parameter values change between executions.
			using (SqlCommand cmd = new SqlCommand("InstallationRangeSave", sqlConn, trans))
			{
				cmd.CommandType = CommandType.StoredProcedure;

				// The charge ID is the same for every range row, so it is bound once here instead
				// of inside the loops.
				SqlParameter chargeId = new SqlParameter("@ChargeID", SqlDbType.BigInt);
				chargeId.Value = installCharge.ChargeID;
				cmd.Parameters.Add(chargeId);

				// Type, bounds and prices get no value here; each loop iteration assigns all of
				// them before executing, so no value carries over from the previous row.
				SqlParameter pType = new SqlParameter("@RangeType", DbType.Int32);
				cmd.Parameters.Add(pType);

				SqlParameter minBound = new SqlParameter("@MinimumBound", DbType.Decimal);
				cmd.Parameters.Add(minBound);

				SqlParameter maxBound = new SqlParameter("@MaximumBound", DbType.Decimal);
				cmd.Parameters.Add(maxBound);

				SqlParameter customerPrice = new SqlParameter("@CustomerPrice", SqlDbType.Money);
				cmd.Parameters.Add(customerPrice);

				SqlParameter dealerPrice = new SqlParameter("@DealerPrice", SqlDbType.Money);
				cmd.Parameters.Add(dealerPrice);

				//  save the material ranges
				foreach (InstallationRange range in installCharge.MaterialRanges)
				{
					// Material ranges are written before labor ranges, and each row is tagged with
					// its type so the loader can split them back into the two lists.
					pType.Value = InstallationRangeTypes.Material;
					minBound.Value = range.MinimumBound;
					maxBound.Value = range.MaximumBound;
					dealerPrice.Value = range.DealerPrice;
					customerPrice.Value = range.CustomerPrice;

					// Each execution writes one row, so duplicate entries in a list become
					// duplicate rows.
					cmd.ExecuteNonQuery();
				}

				//  save the labor ranges
				foreach (InstallationRange range in installCharge.LaborRanges)
				{
					// These are the same parameter objects as in the material loop, re-tagged as
					// labor, with every value overwritten before each execution.
					pType.Value = InstallationRangeTypes.Labor;
					minBound.Value = range.MinimumBound;
					maxBound.Value = range.MaximumBound;
					dealerPrice.Value = range.DealerPrice;
					customerPrice.Value = range.CustomerPrice;

					//save it
					cmd.ExecuteNonQuery();
				}
			}
		}

		/// <summary>
		/// Saves individual line item level charges and the charge dimension overrides.
		/// </summary>
		/// <param name="LineItemID">The LineItemID of the line item containing the installation charges to save</param>
		/// <param name="InstallationCharges">The installation charges to save</param>
		public override void SaveLineLevelInstallationCharges(Guid LineItemID, ChargeList InstallationCharges, bool UpdateLIMHashCode, Guid LineItemMasterID, string HashCode, Guid QuoteID)
		{
			//  save the line item installation charges, and then the charge height and width overrides

			m_oRetry.ExecuteWithRetry((SqlConnection conn, SqlTransaction trans) =>
			{
				// All database work runs on the connection and transaction handed in by the retry
				// wrapper, so the charge rows, the dimension overrides and the hash updates
				// succeed or fail together.
				SaveLineLevelInstallationCharges(LineItemID, InstallationCharges, UpdateLIMHashCode, LineItemMasterID, HashCode, QuoteID, conn, trans);
			});

			// Dirty flags are cleared only after the wrapper returns. If the delegate runs again,
			// it still sees every charge that needed saving. If the wrapper throws, this loop is
			// skipped and the flags stay set for a later save.
			foreach (Charge charge in InstallationCharges)
				charge.Dirty = false;

		}

		/// <summary>
		/// Saves individual line item level charges and the charge dimension overrides.
		/// </summary>
		/// <param name="LineItemID">The LineItemID of the line item containing the installation charges to save</param>
		/// <param name="InstallationCharges">The installation charges to save</param>
		private void SaveLineLevelInstallationCharges(Guid LineItemID, ChargeList InstallationCharges, bool UpdateLIMHashCode, Guid LineItemMasterID, string HashCode, Guid QuoteID, SqlConnection pplusConn, SqlTransaction trans)
		{
			//  the command and bool we'll use to determine when to save the height and width overrides
			SqlCommand cmd = null;
			// Becomes true once at least one dirty charge has been written. It gates the hash-code
			// update at the end, so a call that changes only dimension overrides never touches the
			// hash.
			bool commit = false;

			//  save the line item installation charges
			cmd = new SqlCommand("InstallationLineLevelChargesSave", pplusConn, trans);
				// The command and all its parameters are built once and reused for every dirty
				// charge in the loop below.
				cmd.CommandType = CommandType.StoredProcedure;

				cmd.Parameters.AddWithValue("@LineItemID", LineItemID);
				// The four override parameters are fixed at zero for every row this method writes;
				// no charge value ever feeds them.
				cmd.Parameters.AddWithValue("@OverrideDealerPrice", 0m);
				cmd.Parameters.AddWithValue("@OverrideCustomerPrice", 0m);
				cmd.Parameters.AddWithValue("@OverriddenDealerPrice", 0m);
				cmd.Parameters.AddWithValue("@OverriddenCustomerPrice", 0m);

				// The remaining parameters get their values per charge inside the loop, and each
				// name must match a parameter of the stored procedure.
				SqlParameter PChargeID = new SqlParameter("@ChargeID", SqlDbType.BigInt);
				cmd.Parameters.Add(PChargeID);

				SqlParameter PUserContext = new SqlParameter("@UserContext", SqlDbType.Int);
				cmd.Parameters.Add(PUserContext);

				SqlParameter PPriceType = new SqlParameter("@PriceType", SqlDbType.Int);
				cmd.Parameters.Add(PPriceType);

				SqlParameter PIsOverrideCharge = new SqlParameter("@IsOverrideCharge", SqlDbType.Bit);
				cmd.Parameters.Add(PIsOverrideCharge);

				SqlParameter PDiscountable = new SqlParameter("@Discountable", SqlDbType.Bit);
				cmd.Parameters.Add(PDiscountable);

				SqlParameter PListPrice = new SqlParameter("@ListPrice", SqlDbType.Money);
				cmd.Parameters.Add(PListPrice);

				SqlParameter PDealerPrice = new SqlParameter("@DealerPrice", SqlDbType.Money);
				cmd.Parameters.Add(PDealerPrice);

				SqlParameter PCustomerPrice = new SqlParameter("@CustomerPrice", SqlDbType.Money);
				cmd.Parameters.Add(PCustomerPrice);

				SqlParameter PMarkupPct = new SqlParameter("@MarkupPct", SqlDbType.Money);
				cmd.Parameters.Add(PMarkupPct);

				SqlParameter PMarkupAmt = new SqlParameter("@MarkupAmt", SqlDbType.Money);
				cmd.Parameters.Add(PMarkupAmt);

				SqlParameter PDealerMarkupPct = new SqlParameter("@DealerMarkupPct", SqlDbType.Money);
				cmd.Parameters.Add(PDealerMarkupPct);

				SqlParameter PDealerMarkupAmt = new SqlParameter("@DealerMarkupAmt", SqlDbType.Money);
				cmd.Parameters.Add(PDealerMarkupAmt);

				SqlParameter PTax1 = new SqlParameter("@Tax1", SqlDbType.Money);
				cmd.Parameters.Add(PTax1);

				SqlParameter PTax2 = new SqlParameter("@Tax2", SqlDbType.Money);
				cmd.Parameters.Add(PTax2);

				SqlParameter PTax3 = new SqlParameter("@Tax3", SqlDbType.Money);
				cmd.Parameters.Add(PTax3);

				SqlParameter PTax4 = new SqlParameter("@Tax4", SqlDbType.Money);
				cmd.Parameters.Add(PTax4);

				SqlParameter PDealerExtendedPrice = new SqlParameter("@DealerExtendedPrice", SqlDbType.Money);
				cmd.Parameters.Add(PDealerExtendedPrice);

				SqlParameter PCustomerExtendedPrice = new SqlParameter("@CustomerExtendedPrice", SqlDbType.Money);
				cmd.Parameters.Add(PCustomerExtendedPrice);

				SqlParameter PCustomerIsTaxable = new SqlParameter("@CustomerIsTaxable", SqlDbType.Bit);
				cmd.Parameters.Add(PCustomerIsTaxable);

				SqlParameter PDealerIsTaxable = new SqlParameter("@DealerIsTaxable", SqlDbType.Bit);
				cmd.Parameters.Add(PDealerIsTaxable);

				// @Quantity carries the customer-side quantity; the dealer-side quantity goes to
				// @DealerQuantity instead.
				SqlParameter PCustomerChargeQuantity = new SqlParameter("@Quantity", SqlDbType.Money);
				cmd.Parameters.Add(PCustomerChargeQuantity);

				SqlParameter PLastEditDate = new SqlParameter("@LastEditDate", SqlDbType.DateTime);
				cmd.Parameters.Add(PLastEditDate);

				SqlParameter PCreateDate = new SqlParameter("@CreateDate", SqlDbType.DateTime);
				cmd.Parameters.Add(PCreateDate);

				SqlParameter pDealerTax = new SqlParameter("@DealerTaxSelection", SqlDbType.Int);
				cmd.Parameters.Add(pDealerTax);

				SqlParameter pCustomerTax = new SqlParameter("@CustomerTaxSelection", SqlDbType.Int);
				cmd.Parameters.Add(pCustomerTax);

				SqlParameter pApplyMarkups = new SqlParameter("@ApplyMarkups", SqlDbType.Bit);
				cmd.Parameters.Add(pApplyMarkups);

				SqlParameter pApplyDealerMarkups = new SqlParameter("@ApplyDealerMarkups", SqlDbType.Bit);
				cmd.Parameters.Add(pApplyDealerMarkups);

				SqlParameter pTotalDealer = new SqlParameter("@TotalDealerPrice", SqlDbType.Money);
				cmd.Parameters.Add(pTotalDealer);

				SqlParameter pTotalCustomer = new SqlParameter("@TotalCustomerPrice", SqlDbType.Money);
				cmd.Parameters.Add(pTotalCustomer);

				SqlParameter pInvoiceable = new SqlParameter("@Invoiceable", SqlDbType.Bit);
				cmd.Parameters.Add(pInvoiceable);

				SqlParameter pNeedsIntegration = new SqlParameter("@NeedsIntegration", SqlDbType.Bit);
				cmd.Parameters.Add(pNeedsIntegration);

				SqlParameter pDeleted = new SqlParameter("@Deleted", SqlDbType.Bit);
				cmd.Parameters.Add(pDeleted);

				SqlParameter PDealerChargeType = new SqlParameter("@DealerChargeType", SqlDbType.TinyInt);
				cmd.Parameters.Add(PDealerChargeType);

				SqlParameter PDealerMaterialType = new SqlParameter("@DealerMaterialType", SqlDbType.TinyInt);
				cmd.Parameters.Add(PDealerMaterialType);

				SqlParameter PDealerMaterialPrice = new SqlParameter("@DealerMaterialPrice", SqlDbType.Money);
				cmd.Parameters.Add(PDealerMaterialPrice);

				SqlParameter PDealerMaterialPercent = new SqlParameter("@DealerMaterialPercent", SqlDbType.Decimal);
				cmd.Parameters.Add(PDealerMaterialPercent);

				SqlParameter PDealerMaterialUsesChargeQty = new SqlParameter("@DealerMaterialUsesChargeQty", SqlDbType.Bit);
				cmd.Parameters.Add(PDealerMaterialUsesChargeQty);

				SqlParameter PDealerLaborType = new SqlParameter("@DealerLaborType", SqlDbType.TinyInt);
				cmd.Parameters.Add(PDealerLaborType);

				SqlParameter PDealerLaborPrice = new SqlParameter("@DealerLaborPrice", SqlDbType.Money);
				cmd.Parameters.Add(PDealerLaborPrice);

				SqlParameter PDealerLaborPercent = new SqlParameter("@DealerLaborPercent", SqlDbType.Decimal);
				cmd.Parameters.Add(PDealerLaborPercent);

				SqlParameter PDealerLaborUsesChargeQty = new SqlParameter("@DealerLaborUsesChargeQty", SqlDbType.Bit);
				cmd.Parameters.Add(PDealerLaborUsesChargeQty);

				SqlParameter PDealerQuantityType = new SqlParameter("@DealerQuantityType", SqlDbType.TinyInt);
				cmd.Parameters.Add(PDealerQuantityType);

				SqlParameter PDealerQuantity = new SqlParameter("@DealerQuantity", SqlDbType.Decimal);
				cmd.Parameters.Add(PDealerQuantity);

				SqlParameter PCustomerChargeType = new SqlParameter("@CustomerChargeType", SqlDbType.TinyInt);
				cmd.Parameters.Add(PCustomerChargeType);

				SqlParameter PCustomerMaterialType = new SqlParameter("@CustomerMaterialType", SqlDbType.TinyInt);
				cmd.Parameters.Add(PCustomerMaterialType);

				SqlParameter PCustomerMaterialPrice = new SqlParameter("@CustomerMaterialPrice", SqlDbType.Money);
				cmd.Parameters.Add(PCustomerMaterialPrice);

				SqlParameter PCustomerMaterialPercent = new SqlParameter("@CustomerMaterialPercent", SqlDbType.Decimal);
				cmd.Parameters.Add(PCustomerMaterialPercent);

				SqlParameter PCustomerMaterialUsesChargeQty = new SqlParameter("@CustomerMaterialUsesChargeQty", SqlDbType.Bit);
				cmd.Parameters.Add(PCustomerMaterialUsesChargeQty);

				SqlParameter PCustomerLaborType = new SqlParameter("@CustomerLaborType", SqlDbType.TinyInt);
				cmd.Parameters.Add(PCustomerLaborType);

				SqlParameter PCustomerLaborPrice = new SqlParameter("@CustomerLaborPrice", SqlDbType.Money);
				cmd.Parameters.Add(PCustomerLaborPrice);

				SqlParameter PCustomerLaborPercent = new SqlParameter("@CustomerLaborPercent", SqlDbType.Decimal);
				cmd.Parameters.Add(PCustomerLaborPercent);

				SqlParameter PCustomerLaborUsesChargeQty = new SqlParameter("@CustomerLaborUsesChargeQty", SqlDbType.Bit);
				cmd.Parameters.Add(PCustomerLaborUsesChargeQty);

				SqlParameter PCustomerQuantityType = new SqlParameter("@CustomerQuantityType", SqlDbType.TinyInt);
				cmd.Parameters.Add(PCustomerQuantityType);

				SqlParameter PChargeName = new SqlParameter("@ChargeName", SqlDbType.VarChar);
				cmd.Parameters.Add(PChargeName);

				SqlParameter PCategoryName = new SqlParameter("@CategoryName", SqlDbType.VarChar);
				cmd.Parameters.Add(PCategoryName);

				// Only charges flagged Dirty are sent and clean ones are skipped entirely. This
				// includes charges flagged Deleted, so a deletion reaches the database only if
				// that charge is also dirty.
				foreach (Charge charge in InstallationCharges)
				{
					if (charge.Dirty)
					{
						// Every parameter is assigned for every dirty charge, so nothing from the
						// previously written charge can leak into this row.
						PChargeID.Value = charge.ChargeID;
						PUserContext.Value = charge.UserContext;
						PPriceType.Value = charge.PriceType;
						PIsOverrideCharge.Value = charge.IsOverrideCharge;
						PDiscountable.Value = charge.Discountable;
						PListPrice.Value = charge.ListPrice;
						PDealerPrice.Value = charge.DealerPrice;
						PCustomerPrice.Value = charge.CustomerPrice;
						PMarkupPct.Value = charge.MarkupPct;
						PMarkupAmt.Value = charge.MarkupAmt;
						PDealerMarkupPct.Value = charge.DealerMarkupPct;
						PDealerMarkupAmt.Value = charge.DealerMarkupAmt;

						PTax1.Value = charge.Tax1;
						PTax2.Value = charge.Tax2;
						PTax3.Value = charge.Tax3;
						PTax4.Value = charge.Tax4;
						PDealerExtendedPrice.Value = charge.DealerExtendedPrice;
						PCustomerExtendedPrice.Value = charge.CustomerExtendedPrice;
						PCustomerIsTaxable.Value = charge.CustomerIsTaxable;

						PDealerIsTaxable.Value = charge.DealerIsTaxable;

						PCustomerChargeQuantity.Value = charge.CustomerChargeQuantity;
						// Both dates are taken from the charge as they are; this method does not
						// stamp LastEditDate or CreateDate itself.
						PLastEditDate.Value = charge.LastEditDate;
						PCreateDate.Value = charge.CreateDate;

						pDealerTax.Value = charge.DealerTaxSelection;
						pCustomerTax.Value = charge.CustomerTaxSelection;
						pApplyMarkups.Value = charge.ApplyMarkups;
						pApplyDealerMarkups.Value = charge.ApplyDealerMarkups;

						pTotalDealer.Value = charge.TotalDealerPrice;
						pTotalCustomer.Value = charge.TotalCustomerPrice;
						pInvoiceable.Value = charge.Invoiceable;
						pNeedsIntegration.Value = charge.NeedsIntegration;
						pDeleted.Value = charge.Deleted;
						PDealerChargeType.Value = charge.DealerChargeType;
						PDealerMaterialType.Value = charge.DealerMaterialType;
						PDealerMaterialPrice.Value = charge.DealerMaterialPrice;
						PDealerMaterialPercent.Value = charge.DealerMaterialPercent;
						PDealerMaterialUsesChargeQty.Value = charge.DealerMaterialUsesChargeQty;
						PDealerLaborType.Value = charge.DealerLaborType;
						PDealerLaborPrice.Value = charge.DealerLaborPrice;
						PDealerLaborPercent.Value = charge.DealerLaborPercent;
						PDealerLaborUsesChargeQty.Value = charge.DealerLaborUsesChargeQty;
						PDealerQuantityType.Value = charge.DealerQuantityType;
						// The dealer quantity is read from DealerChargeQuantity, while @Quantity
						// above is read from CustomerChargeQuantity.
						PDealerQuantity.Value = charge.DealerChargeQuantity;
						PCustomerChargeType.Value = charge.CustomerChargeType;
						PCustomerMaterialType.Value = charge.CustomerMaterialType;
						PCustomerMaterialPrice.Value = charge.CustomerMaterialPrice;
						PCustomerMaterialPercent.Value = charge.CustomerMaterialPercent;
						PCustomerMaterialUsesChargeQty.Value = charge.CustomerMaterialUsesChargeQty;
						PCustomerLaborType.Value = charge.CustomerLaborType;
						PCustomerLaborPrice.Value = charge.CustomerLaborPrice;
						PCustomerLaborPercent.Value = charge.CustomerLaborPercent;
						PCustomerLaborUsesChargeQty.Value = charge.CustomerLaborUsesChargeQty;
						PCustomerQuantityType.Value = charge.CustomerQuantityType;

						PChargeName.Value = charge.ChargeName;
						// A null or empty category name is sent as a single space, so "" becomes "
						// ". ChargeName is passed through unchanged.
						PCategoryName.Value = string.IsNullOrEmpty(charge.CategoryName) ? " " : charge.CategoryName;

						//save it
						cmd.ExecuteNonQuery();
						// The flag is cleared by the caller once the whole save has completed.

						commit = true;
					}
				}

				//  once we are done with the installation charges,  save the charge height and width overrides
				if (!double.IsNaN(InstallationCharges.WidthOverride) || !double.IsNaN(InstallationCharges.HeightOverride))
				{
					//  create the command
					cmd = new SqlCommand("LineItemInstallationChargeDimensionOverridesSave", pplusConn, trans);

					// NaN marks an absent dimension override. This block runs when at least one of
					// width or height is set, and it runs whether or not any charge was dirty.
					cmd.CommandType = CommandType.StoredProcedure;

					//  add the LineItemID, which is the only thing not optional
					cmd.Parameters.Add(new SqlParameter("@LineItemID", LineItemID));

					//  add the width and height overrides only if they are not double.NaN
					if (!double.IsNaN(InstallationCharges.WidthOverride))
					{
						// Only a set dimension is passed. For example, width 36 with height NaN
						// sends @LineItemID and @WidthOverride but no @HeightOverride parameter.
						cmd.Parameters.AddWithValue("@WidthOverride", InstallationCharges.WidthOverride);
					}

					if (!double.IsNaN(InstallationCharges.HeightOverride))
					{
						// Height is checked independently of width, so either one can be sent
						// alone.
						cmd.Parameters.AddWithValue("@HeightOverride", InstallationCharges.HeightOverride);
					}

					//  save it
					cmd.ExecuteNonQuery();
				}
			

			// Update Hashcodes, but only in response to saves
			if (commit & UpdateLIMHashCode)
				if (LineItemMasterID != Guid.Empty && !string.IsNullOrEmpty(HashCode))
				{
					// Reached only when a charge was written, the caller asked for a hash update,
					// the master ID is not Guid.Empty and the hash string is non-empty. If any of
					// these fails, neither the hash nor the last-update stamp is written.
					cmd = new SqlCommand("UpdateLIMHashCode", pplusConn, trans);
						cmd.CommandType = CommandType.StoredProcedure;

						cmd.Parameters.AddWithValue("@LineItemMasterID", LineItemMasterID);
						cmd.Parameters.AddWithValue("@HashCode", HashCode);

						// The new hash is stored in the same transaction as the charge rows, so it
						// is kept only if the whole save succeeds.
						cmd.ExecuteNonQuery();

					// After the hash, the quote's last-server-update stamp is refreshed in the
					// same transaction.
					cmd = new SqlCommand("UpdateLastServerUpdate", pplusConn, trans);
						cmd.CommandType = CommandType.StoredProcedure;

						// Server time is read over the same connection and transaction and
						// formatted with the invariant culture. The string therefore always
						// follows the year-month-day, 24-hour pattern regardless of the thread's
						// culture settings.
						cmd.Parameters.AddWithValue("@LastServerUpdate", GetServerTime(pplusConn, trans).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture));
						cmd.Parameters.AddWithValue("@QuoteID", QuoteID);
						// The name of this method is passed as the detail text recorded with the
						// stamp.
						cmd.Parameters.AddWithValue("@AdditionalDetail", "SaveLineLevelInstallationCharges");

						cmd.ExecuteNonQuery();
				}

		}

		/// <summary>
		/// Loads every non-deleted line-level installation charge for a quote and adds it to the
		/// matching line item in childLineMapping. It runs on conn without a transaction, and
		/// charges whose line item is not in the map are dropped.
		/// </summary>
		private void LoadQuoteLineLevelInstallationCharges(SqlConnection conn, Guid QuoteID, Dictionary<Guid, LineItemMetaData> childLineMapping)
		{
			//  use a list of tuples to store the information
			List<Tuple<Guid, Charge>> charges = new List<Tuple<Guid, Charge>>();

			//  step 1: load all the charges
			using (SqlCommand cmd = conn.CreateCommand())
			{
				// The left joins to the master charge and category tables keep a line charge even
				// when no master row matches; ChargeName and CategoryName then come back null. The
				// line's own stored names come back separately as OriginalChargeName and
				// OriginalCategoryName. The inner joins limit rows to line items whose master
				// belongs to the quote, Deleted = 1 rows are excluded, and rows come back in
				// creation-date order.
				cmd.CommandText = "SELECT liic.ChargeID," +
                                    "liic.UserContext," +
                                    "liic.PriceType," +
                                    "liic.IsOverrideCharge," +
                                    "liic.Discountable," +
                                    "liic.ListPrice," +
                                    "liic.DealerPrice," +
                                    "liic.CustomerPrice," +
                                    "liic.MarkupPct," +
                                    "liic.MarkupAmt," +
                                    "liic.DealerMarkupPct," +
                                    "liic.DealerMarkupAmt," +
                                    "liic.Tax1," +
                                    "liic.Tax2," +
                                    "liic.Tax3," +
                                    "liic.Tax4," +
                                    "liic.DealerExtendedPrice," +
                                    "liic.CustomerExtendedPrice," +
                                    "liic.CustomerIsTaxable," +
                                    "liic.DealerIsTaxable," +
                                    "liic.Quantity," +
                                    "liic.CreateDate," +
                                    "liic.LastEditDate," +
                                    "liic.DealerTaxSelection," +
                                    "liic.CustomerTaxSelection," +
                                    "liic.ApplyMarkups," +
                                    "liic.ApplyDealerMarkups," +
                                    "liic.TotalDealerPrice," +
                                    "liic.TotalCustomerPrice," +
                                    "liic.Invoiceable," +
                                    "liic.NeedsIntegration," +
                                    "liic.Deleted," +
                                    "ichg.ChargeName," +
                                    "icat.CategoryName," +
                                    "liic.DealerChargeType," +
                                    "liic.DealerMaterialType," +
                                    "liic.DealerMaterialPrice," +
                                    "liic.DealerMaterialPercent," +
                                    "liic.DealerMaterialUsesChargeQty," +
                                    "liic.DealerLaborType," +
                                    "liic.DealerLaborPrice," +
                                    "liic.DealerLaborPercent," +
                                    "liic.DealerLaborUsesChargeQty," +
                                    "liic.DealerQuantityType," +
                                    "liic.DealerQuantity," +
                                    "liic.CustomerChargeType," +
                                    "liic.CustomerMaterialType," +
                                    "liic.CustomerMaterialPrice," +
                                    "liic.CustomerMaterialPercent," +
                                    "liic.CustomerMaterialUsesChargeQty," +
                                    "liic.CustomerLaborType," +
                                    "liic.CustomerLaborPrice," +
                                    "liic.CustomerLaborPercent," +
                                    "liic.CustomerLaborUsesChargeQty," +
                                    "liic.CustomerQuantityType," +
                                    "liic.ChargeName AS OriginalChargeName," +
                                    "liic.CategoryName AS OriginalCategoryName," +
                                    "li.LineItemID" +
                                    " FROM LineItemInstallationCharges liic LEFT JOIN InstallationChargesV2 as ichg " +
                                    "ON liic.ChargeID = ichg.InstallationChargeID " +
                                    "LEFT JOIN InstallationCategories icat ON ichg.CategoryID = icat.ID " +
                                    "INNER JOIN LineItems LI ON LI.LineItemID = liic.LineItemID INNER JOIN LineItemMaster LIM ON LI.LineItemMasterID = LIM.LineItemMasterID " +
                                    "WHERE LIM.QuoteID = @QuoteID AND liic.Deleted <> 1" +
                                    " ORDER BY liic.createdate";
				// Uses the class-wide CommandTimeOut value rather than the provider default.
				cmd.CommandTimeout = CommandTimeOut;

				cmd.Parameters.AddWithValue("@QuoteID", QuoteID);

				using (SqlDataReader reader = cmd.ExecuteReader())
				{
					while (reader.Read())
					{
						// Rows are buffered as (line item ID, charge) pairs. The reader is
						// disposed before the ranges query runs on the same connection.
						Guid lineItemID = (Guid)reader["LineItemID"];
						charges.Add(new Tuple<Guid, Charge>(lineItemID, ReadLineItemInstallationCharge(reader)));
					}
				}
			}

			// With no charges, the ranges query and the matching step are skipped, and step 4 has
			// nothing to add.
			if (charges.Count > 0)
			{
				//  step 2: load all applicable installation ranges to set in the charges
				List<Tuple<int, InstallationRange>> ranges = new List<Tuple<int, InstallationRange>>();

				// The column-list constant is formatted with the "IR." alias, and IR.ChargeID is
				// appended for matching. The subquery selects charge IDs from the quote's line
				// charges without a Deleted filter, so a range is read if any line charge of the
				// quote uses its ID, but it attaches only to charges loaded above.
				using (SqlCommand cmd = conn.CreateCommand())
				{
					//  set up the where clause
					cmd.CommandText = "SELECT " + string.Format(LINE_ITEM_INSTALLATION_RANGE_COLUMNS, "IR.") + ",IR.ChargeID FROM InstallationRanges IR WHERE IR.ChargeID IN (SELECT LIIC.ChargeID FROM LineItemInstallationCharges LIIC " +
                                      "INNER JOIN LineItems LI ON LI.LineItemID = LIIC.LineItemID INNER JOIN LineItemMaster LIM ON LIM.LineItemMasterID = LI.LineItemMasterID " +
                                      "WHERE LIM.QuoteID = @QuoteID) ORDER BY IR.MinimumBound";
					cmd.CommandTimeout = CommandTimeOut;

					cmd.Parameters.AddWithValue("@QuoteID", QuoteID);

					using (SqlDataReader reader = cmd.ExecuteReader())
					{
						while (reader.Read())
						{
							// ChargeID is converted to Int32 and becomes the key compared against
							// each loaded charge's ChargeID. Because rows arrive ordered by
							// MinimumBound, each charge's lists end up sorted by lower bound.
							int chargeID = Convert.ToInt32(reader["ChargeID"]);
							ranges.Add(new Tuple<int, InstallationRange>(chargeID, ReadInstallationRange(reader)));
						}
					}
				}

				//  step 3: add all of the ranges to the relevant charges
				foreach (Tuple<int, InstallationRange> range in ranges)
				{
					// This is a plain nested scan: with 50 ranges and 20 charges it makes up to
					// 1000 comparisons. Each range is added to every matching charge.
					foreach (Tuple<Guid, Charge> charge in charges)
					{
						// The same InstallationRange object is added to every charge with this ID.
						// Charges on different line items that share a ChargeID therefore share
						// range instances, and a change made through one charge shows up in the
						// others.
						if (charge.Item2.ChargeID.Equals(range.Item1))
						{
							// A range whose type is neither Labor nor Material matches its charge
							// but is not added to either list.
							if (range.Item2.Type == InstallationRangeTypes.Labor)
							{
								charge.Item2.LaborRanges.Add(range.Item2);
							}
							else if (range.Item2.Type == InstallationRangeTypes.Material)
							{
								charge.Item2.MaterialRanges.Add(range.Item2);
							}
						}
					}
				}
			}

			//  step 4: set the charges into the line items
			foreach (Tuple<Guid, Charge> charge in charges)
			{
				// Charges are added in creation-date order. Any whose line item ID has no entry in
				// childLineMapping is skipped without error.
				LineItemMetaData line;
				if (childLineMapping.TryGetValue(charge.Item1, out line))
				{
					line.LineItemObject.InstallationCharges.Add(charge.Item2);
				}
			}
		}

		/// <summary>
		/// Reads the width and height overrides for every line item of the quote and copies the
		/// non-null values onto the line items found in childLineMapping.
		/// </summary>
		private void LoadQuoteLineLevelInstallationChargeDimensionOverrides(SqlConnection conn, Guid QuoteID, Dictionary<Guid, LineItemMetaData> childLineMapping)
		{
			List<Tuple<Guid, double?, double?>> overrides = new List<Tuple<Guid, double?, double?>>();

			using (SqlCommand cmd = conn.CreateCommand())
			{
				cmd.CommandText = "SELECT " + string.Format(LINE_ITEM_INSTALLATION_CHARGE_DIMENSION_OVERRIDES_COLUMNS, "LIICDO.") +
                                    ",LI.LineItemID FROM LineItemInstallationChargeDimensionOverrides LIICDO " +
                                    "INNER JOIN LineItems LI ON LI.LineItemID = LIICDO.LineItemID INNER JOIN LineItemMaster LIM ON LIM.LineItemMasterID = LI.LineItemMasterID " +
                                    "WHERE LIM.QuoteID = @QuoteID";
				// The query has no ORDER BY. If a line item has more than one row, values from
				// rows read later overwrite those read earlier, one dimension at a time.
				cmd.CommandTimeout = CommandTimeOut;

				cmd.Parameters.AddWithValue("@QuoteID", QuoteID);

				using (SqlDataReader reader = cmd.ExecuteReader())
				{
					while (reader.Read())
					{
						double? width = null;
						double? height = null;

						// Ordinal 0 is read as width and ordinal 1 as height, so the column
						// constant must list them in that order. Each value is read as a decimal
						// and converted to double, and a database null stays null here.
						if (reader[0] != DBNull.Value)
							width = Convert.ToDouble(reader.GetDecimal(0));

						if (reader[1] != DBNull.Value)
							height = Convert.ToDouble(reader.GetDecimal(1));

						// The line item ID is read by name because it follows the formatted column
						// list.
						Guid lineItemID = (Guid)reader["LineItemID"];

						// Rows are buffered and applied only after the reader has been disposed.
						overrides.Add(new Tuple<Guid, double?, double?>(lineItemID, width, height));
					}
				}
			}

			foreach (Tuple<Guid, double?, double?> data in overrides)
			{
				LineItemMetaData line;
				if (childLineMapping.TryGetValue(data.Item1, out line))
				{
					// A null column leaves the line's existing override untouched instead of
					// resetting it, so width and height are applied independently.
					if (data.Item2.HasValue)
						line.LineItemObject.InstallationCharges.WidthOverride = data.Item2.Value;

					if (data.Item3.HasValue)
						line.LineItemObject.InstallationCharges.HeightOverride = data.Item3.Value;
				}
			}
		}
		#endregion Installation charges
	}
}
