/*
 * Builds history snapshots of quotes, line item masters and their line items, then compares an old
 * snapshot with a new one to produce history entries. The Create…HistoryXML methods turn each
 * object into HistoryGroups: named groups of display name, backend name and string value. Some of
 * them look names up through SharedSQLDataAccess on the caller's connection and transaction. The
 * Generate… methods load an earlier snapshot from XML and choose an action such as Add, Edit,
 * Copy, ReNumber, Canceled, Delete or NONE. They then attach field-level differences by matching
 * groups and entries on their backend names. Snapshots and comparisons must be produced with the
 * same formatting for the values to line up.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Globalization;
using System.Text;
using System.Xml;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.WebCommon;

namespace ZALDETIA.History
{
    /// <summary>
    /// Holds only the configuration and the format provider, so one instance can be reused for any
    /// number of quotes. Every database-backed lookup runs on the SqlConnection and SqlTransaction
    /// passed to each call, so the caller owns both and must keep them open for the whole call.
    /// </summary>
    internal class HistoryXMLCreation
    {
        private const int   COMMAND_TIMEOUT = 90;
        /// <summary>
        /// Prefix of every header produced for attribute differences. With unit number "2" the
        /// header reads "Unit Configuration | 2", which separates unit answers from the ordinary
        /// field groups.
        /// </summary>
        private const string UNIT_CONFIGURATION_NAME = "Unit Configuration";

        /// <summary>
        /// May be null. Most methods test it and fall back to defaults, such as the "Comment"
        /// title, the "Installation" label or no notes group entries. Some paths dereference it
        /// directly, so callers that reach those paths need a configuration.
        /// </summary>
        private clsApplicationConfiguration m_oAppConfig = null;
        /// <summary>
        /// Fixed to the invariant culture so that numbers and dates turn into the same text on
        /// every server. That keeps old and new snapshots comparable: a value of 1.5 is always
        /// "1.5" and never "1,5".
        /// </summary>
        private IFormatProvider             m_ipFormat   = null;
        /// <summary>
        /// The configuration is stored as given, without a copy or null check. The format provider
        /// is always the invariant culture, no matter what the caller passes.
        /// </summary>
        public HistoryXMLCreation(clsApplicationConfiguration appConfig)
        {
            m_oAppConfig        = appConfig;
            m_ipFormat          = CultureInfo.InvariantCulture;
        }

        #region LineItemMasterXML Creation
        /// <summary>
        /// Returns a fresh snapshot each time. Its master-level groups come first, then one
        /// LineItemHistory per line, registered by LineItemID. The comparison methods later look
        /// each line up by that same ID, so the ID used here has to match clsLineItem.LineItemID at
        /// comparison time.
        /// </summary>
        public LineItemMasterHistory CreateLineItemMasterHistoryXML(clsLineItemMaster lineItemMaster, SqlConnection conn, SqlTransaction trans)
        {
            LineItemMasterHistory limHistory    = new LineItemMasterHistory();
            LineItemHistory       lineHistory   = null;

            limHistory.LineNumberForDisplay     = lineItemMaster.NumberForDisplay;
            limHistory.AllLinesCanceled         = lineItemMaster.AllLinesCanceled;

            // Fills only the master-level groups in limHistory.History. Per-line groups go into
            // the separate LineItemHistory collection in the loop that follows.
            CreateLineItemMasterHistoryXML(limHistory, lineItemMaster, conn, trans);
            foreach (clsLineItem li in lineItemMaster.LineItems)
            {
                // The line is registered before its groups are filled. CreateLineItemHistoryXML
                // can then add child lines to the same flat collection, after their parent.
                lineHistory = limHistory.LineItemHistory.AddLineItemHistory(li.LineItemID, li.Number);
                CreateLineItemHistoryXML(limHistory, lineHistory, li, conn, trans);
            }

            return limHistory;
        }

        /// <summary>
        /// Builds three master groups: General, PK Information and Vendor Information. Only the
        /// vendor group touches the database, to turn the vendor ID into a name.
        /// </summary>
        private void CreateLineItemMasterHistoryXML(LineItemMasterHistory limHistory, clsLineItemMaster lineItemMaster, SqlConnection conn, SqlTransaction trans)
        {
            CreateLineItemMasterGeneralHistory      (limHistory.History, lineItemMaster);
            CreateLineItemPKInformationHistory      (limHistory.History, lineItemMaster);
            CreateLineItemMasterDealerVendorHistory (limHistory.History, lineItemMaster, conn, trans);
        }

        private void CreateLineItemPKInformationHistory(HistoryGroups hgs, clsLineItemMaster lim)
        {
            // The backend name "PKInformation" is the key GenerateHistoryDetail uses to pair this
            // group with the same group in an older master snapshot. Changing it would stop old
            // and new snapshots from matching.
            HistoryGroup      pkinformation = hgs.CreateGroup("PK Information", "PKInformation");
            pkinformation.HistoryEntries.AddEntry("Description"                            , lim.Description);
            pkinformation.HistoryEntries.AddEntry("PK Version"                         , lim.PKVersionNumber.ToString());
            pkinformation.HistoryEntries.AddEntry("Product Knowledge Version"              , lim.ProductKnowledgeVer.ToString());
            pkinformation.HistoryEntries.AddEntry("Last Product Knowledge Update Skip Status" , lim.LastPKUpdateSkipStatus.ToString());
        }

        private void CreateLineItemMasterGeneralHistory(HistoryGroups hgs, clsLineItemMaster lim)
        {
            HistoryGroup gen = hgs.CreateGroup("General", "General");
            gen.HistoryEntries.AddEntry("Deleted"      , lim.Deleted.ToString());
            // Numeric values use the invariant format so that the text compared in ProcessGroup
            // only changes when the value itself changes.
            gen.HistoryEntries.AddEntry("Quantity"     , lim.Quantity.ToString(m_ipFormat));
            gen.HistoryEntries.AddEntry("Reorder Flag" , lim.ReorderFlag.ToString(m_ipFormat));
        }

        private void CreateLineItemMasterDealerVendorHistory(HistoryGroups hgs, clsLineItemMaster lim, SqlConnection conn, SqlTransaction trans)
        {
            HistoryGroup  vendorInformation = hgs.CreateGroup("Vendor Information", "VendorInformation");
            // A vendor that is missing or has ID 0 or below is stored as the literal "None", and
            // no database lookup runs. Otherwise the stored value is the vendor's name, so
            // renaming a vendor shows up as a change on the next comparison.
            vendorInformation.HistoryEntries.AddEntry("Vendor", lim.DealerVendor != null && lim.DealerVendor.VendorID > 0 ? SharedSQLDataAccess.GetDealerVendorName(lim.DealerVendor.VendorID, conn, trans) : "None");
        }
        #endregion

        #region LineItemXML Creation
        /// <summary>
        /// Fills all groups of one line, then recurses into its child lines when
        /// GenerateLineItemHistoryForChildLines is on. Every child gets its own LineItemHistory in
        /// limHistory. The nesting is flattened, so children sit beside their parent and are looked
        /// up by their own LineItemID.
        /// </summary>
        public void CreateLineItemHistoryXML(LineItemMasterHistory limHistory, LineItemHistory liHistory, clsLineItem li, SqlConnection conn, SqlTransaction trans)
        {
            // Only CanceledStatus.True counts as canceled, and every other status is stored as
            // false. GenerateLineItemHistory compares this flag to detect the change to canceled.
            liHistory.Canceled = li.Canceled == CanceledStatus.True;
            
            // Each call adds one named group. The backend names must stay stable between versions
            // of the snapshot or comparisons will find no matching group.
            CreateLineItemManufacturerPricingHistory    (liHistory.History, li);
            CreateLineItemGeneralHistory                (liHistory.History, li, conn, trans);
            CreateLineItemPKInformationHistory          (liHistory.History, li);
            CreateLineItemIntegrationHistory            (liHistory.History, li);
            CreateLineItemCustomerPricingHistory        (liHistory.History, li);
            CreateLineItemDealerPricingHistory          (liHistory.History, li);
            CreateLineItemCustomUnitHistory             (liHistory.History, li);
            CreateLineItemTwoStepHistory                (liHistory.History, li);
            CreateLineItemPriceLockingHistory           (liHistory.History, li);
            CreatePOLineItemHistory                     (liHistory.History, li);
            CreateLineItemProductGroupInformation       (liHistory.History, li);
            CreateLineItemPriceOverridesHistory         (liHistory.History, li);
            CreateLineItemNotesHistory                  (liHistory.History, li);

            // Without a configuration, child lines are never snapshotted, and
            // GenerateLineItemHistory likewise never visits them.
            if(m_oAppConfig != null && m_oAppConfig.GenerateLineItemHistoryForChildLines)
            {
                LineItemHistory childHistory = null;
                foreach (clsLineItem child in li.LineItems)
                {
                    // Children are registered in the top-level limHistory, not under the parent's
                    // history. Because of that, GenerateLineItemHistory finds a child with a
                    // single ContainsKey on its ID.
                    childHistory = limHistory.LineItemHistory.AddLineItemHistory(child.LineItemID, child.Number);
                    CreateLineItemHistoryXML(limHistory, childHistory, child, conn, trans);
                }
            }
        }

        private void CreateLineItemPriceOverridesHistory(HistoryGroups hgs, clsLineItem li)
        {
            HistoryGroup overrides = hgs.CreateGroup("Pricing Overrides", "PricingOverrides");
            // "Override Customer Price" and "Override Dealer Price" are also written in the
            // customer and dealer pricing groups. Since groups are compared separately, one change
            // to those values yields a detail row in each group.
            overrides.HistoryEntries.AddEntry("Overridden Dealer Price"      , li.OverriddenDealerPrice.ToString());
            overrides.HistoryEntries.AddEntry("Override Customer Price"      , li.OverrideCustomerPrice.ToString());
            overrides.HistoryEntries.AddEntry("Override Dealer Discount"     , li.OverrideDealerDiscount.ToString());
            overrides.HistoryEntries.AddEntry("Override Dealer Price"        , li.OverrideDealerPrice.ToString());
        }

        private void CreateLineItemManufacturerPricingHistory(HistoryGroups hgs, clsLineItem li)
        {
            HistoryGroup mp = hgs.CreateGroup("Manufacturer Pricing", "ManufacturerPricing");
            // Six manufacturer price fields, all formatted with the invariant culture. A change in
            // any of them becomes its own detail row when snapshots are compared.
            mp.HistoryEntries.AddEntry("List Price"                  , li.ListPrice.ToString(m_ipFormat));
            mp.HistoryEntries.AddEntry("Manufacturer Cost"           , li.ManufacturerCost.ToString(m_ipFormat));
            mp.HistoryEntries.AddEntry("Manufacturer Extended Cost"  , li.ManufacturerExtendedCost.ToString(m_ipFormat));
            mp.HistoryEntries.AddEntry("Manufacturer Extended Price" , li.ManufacturerExtendedPrice.ToString(m_ipFormat));
            mp.HistoryEntries.AddEntry("Manufacturer Freight"        , li.ManufacturerFreight.ToString(m_ipFormat));
            mp.HistoryEntries.AddEntry("Manufacturer Price"          , li.ManufacturerPrice.ToString(m_ipFormat));
        }

        /// <summary>
        /// Reads the line's notes XML and turns each child element whose name contains digits into
        /// one entry. The display name comes from the configured note, and the element name is the
        /// backend key.
        /// </summary>
        private void CreateLineItemNotesHistory(HistoryGroups hgs, clsLineItem li)
        {
            HistoryGroup      notes = hgs.CreateGroup("Notes", "Notes");
            XmlDocument xd    = null;
            StringBuilder sbStringNoteNumberID = null;
            // With no configuration, or with empty or null notes, the group is created but left
            // empty. Notes then never yield differences.
            if(m_oAppConfig != null && li.LINotes != null && li.LINotes.Length > 0)
            {
                xd = new XmlDocument();
			    xd.LoadXml(li.LINotes);
			    // Only direct children of the root element are read. Deeper elements are not
			    // considered individually; they show up only inside their parent's InnerText.
			    foreach(XmlNode node in xd.DocumentElement.ChildNodes)
			    {
                    sbStringNoteNumberID = new StringBuilder();
				    // Collects every digit in the element name, wherever it appears. A name like
				    // "Note12" yields "12", and a name with no digits yields nothing and is
				    // skipped.
				    for(int i = 0; i < node.Name.Length; ++i)
				    {
					    if(Char.IsDigit(node.Name[i]))
						    sbStringNoteNumberID.Append(node.Name[i]);
				    }
                    if(sbStringNoteNumberID.Length > 0)
				    {
                        // The number is 1-based. "Note3" parses to 3 and selects
                        // QuoteNoteConfigs[2], the third configured note.
                        int intNoteNumberID = int.Parse(sbStringNoteNumberID.ToString());
                        QuoteNoteConfiguration qnc = m_oAppConfig.QuoteNoteConfigs[intNoteNumberID-1];
                        // The element name is the backend key and the configured note name is only
                        // the label. Renaming a note in configuration therefore changes the label
                        // but still matches the old snapshot's entry.
                        notes.HistoryEntries.AddEntry(qnc.Name, node.Name, node.InnerText);
                    }
			    }
            }
        }

        /// <summary>
        /// Records the general fields of a line. Dates are cut to "yyyy-MM-dd" and tagged with
        /// HistoryDetailHandling.Date. Shipping method is turned into a name with a database
        /// lookup, and two labels depend on configuration.
        /// </summary>
        private void CreateLineItemGeneralHistory(HistoryGroups hgs, clsLineItem li, SqlConnection conn, SqlTransaction trans)
        {
            HistoryGroup      g = hgs.CreateGroup("General", "General");
            g.HistoryEntries.AddEntry("Quantity"                  , li.Quantity.ToString(m_ipFormat));
            g.HistoryEntries.AddEntry("Calculate Price"           , li.CalculatePrice.ToString(m_ipFormat));
            g.HistoryEntries.AddEntry("Canceled"                  , li.Canceled.ToString());
            g.HistoryEntries.AddEntry("Configuration Status"      , li.ConfigurationStatus.ToString());
            // Only the date part is kept. Two values on the same day but at different times
            // produce the same text, so a time-only change yields no detail row.
            g.HistoryEntries.AddEntry("Order Date"                , li.OrderDate.ToString("yyyy-MM-dd", m_ipFormat), HistoryDetailHandling.Date);
            g.HistoryEntries.AddEntry("Project Name"              , li.ProjectName);
            g.HistoryEntries.AddEntry("PO Number"                 , li.PONumber);
            g.HistoryEntries.AddEntry("CPR Number"                , li.CPRNumber);
            g.HistoryEntries.AddEntry("Ship Date"                 , li.ShipDate.ToString("yyyy-MM-dd", m_ipFormat), HistoryDetailHandling.Date);
            g.HistoryEntries.AddEntry("Lead Time"                 , li.LeadTime.ToString(m_ipFormat));
            g.HistoryEntries.AddEntry("Line Item Quantity"        , li.LineItemQuantity.ToString(m_ipFormat));
            g.HistoryEntries.AddEntry("Number"                    , li.Number.ToString(m_ipFormat));
            g.HistoryEntries.AddEntry("Production Status"         , li.productionStatus.ToString());
            g.HistoryEntries.AddEntry("Purchasing Lead-Time"      , li.PurchasingLeadTime.ToString());
            g.HistoryEntries.AddEntry("Quantity Can Have Decimal" , li.QuantityCanHaveDecimal.ToString());
            if(m_oAppConfig != null)
            {
                // The display title comes from configuration, but the backend name is fixed at
                // "Comment". Changing CommentRoomFieldTitle therefore does not break matching
                // against older snapshots.
                g.HistoryEntries.AddEntry(m_oAppConfig.CommentRoomFieldTitle, "Comment", li.Room);
            }
            else
            {
                g.HistoryEntries.AddEntry("Comment", "Comment", li.Room);
            }

            // An empty shipping method ID is stored as an empty string without a lookup, so a line
            // without a method compares equal between snapshots.
            if (li.ShippingMethodID != Guid.Empty)
            { g.HistoryEntries.AddEntry("Shipping Method", SharedSQLDataAccess.GetShippingMethodName(li.ShippingMethodID, conn, trans)); }
            else
            { g.HistoryEntries.AddEntry("Shipping Method", string.Empty); }    

            g.HistoryEntries.AddEntry("Shipping Volume"           , li.ShippingVolume.ToString(m_ipFormat));
            g.HistoryEntries.AddEntry("Back Ordered"              , li.Backordered.ToString());
            g.HistoryEntries.AddEntry("Can Have Service Charge"   , li.CanHaveServiceCharge.ToString());
            g.HistoryEntries.AddEntry("Commissionable"            , li.Commissionable.ToString());
            g.HistoryEntries.AddEntry("Custom Color"              , li.CustomColor.ToString());
            g.HistoryEntries.AddEntry("Custom Color Type"         , li.CustomColorType);
            g.HistoryEntries.AddEntry("Custom Line Type"          , li.CustomLineType.ToString(m_ipFormat));
            g.HistoryEntries.AddEntry("Custom Text Field1"        , li.CustomTextField1);
            g.HistoryEntries.AddEntry("Delayed Release Status"    , li.DelayedReleaseStatus.ToString());
            g.HistoryEntries.AddEntry("Deleted"                   , li.Deleted.ToString());
            g.HistoryEntries.AddEntry("Discountable"              , li.Discountable.ToString());
            g.HistoryEntries.AddEntry("GLCode"                    , li.GLCode);
            g.HistoryEntries.AddEntry("Installable"               , li.Installable.ToString());
            // The label defaults to "Installation" and is replaced by InstallationChargeLabel when
            // a configuration exists. A label of "Setup" gives "Setup Charge".
            string title = "Installation";
            if (m_oAppConfig != null)
            {
                title = m_oAppConfig.InstallationChargeLabel;
            }
            // This uses the two-argument AddEntry, with the configurable label as the display
            // name.
            g.HistoryEntries.AddEntry(title + " Charge", li.InstallationCharge.ToString(m_ipFormat));

            g.HistoryEntries.AddEntry("Last Reprice Date"         , li.LastRepriceDate.ToString("yyyy-MM-dd", m_ipFormat), HistoryDetailHandling.Date);
            g.HistoryEntries.AddEntry("Limitations"               , li.Limitations);
            g.HistoryEntries.AddEntry("Lock Out ServiceFlag"      , li.LockOutServiceFlag.ToString());
            g.HistoryEntries.AddEntry("Managed AccessoryCode"     , li.ManagedAccessoryCode);
            g.HistoryEntries.AddEntry("Manufacturing Not Required", li.ManufacturingNotRequired.ToString());
            g.HistoryEntries.AddEntry("Maximum Qty"               , li.MaximumQty.ToString(m_ipFormat));
            g.HistoryEntries.AddEntry("Maximum Qty Enabled"       , li.MaximumQtyEnabled.ToString());
            g.HistoryEntries.AddEntry("Needs Custom Color"        , li.NeedsCustomColor.ToString());
            g.HistoryEntries.AddEntry("OSMCount"                  , li.OSMCount.ToString(m_ipFormat));
            g.HistoryEntries.AddEntry("Package Separate"          , li.PackageSeparate.ToString());
            g.HistoryEntries.AddEntry("Reason Code"               , li.ReasonCode.ToString(m_ipFormat));
            g.HistoryEntries.AddEntry("Reason Code Date"          , li.ReasonCodeDate.ToString("yyyy-MM-dd", m_ipFormat), HistoryDetailHandling.Date);
            g.HistoryEntries.AddEntry("RefItemNum"                , li.RefItemNum);
            g.HistoryEntries.AddEntry("RefOrderNum"               , li.RefOrderNum);
            g.HistoryEntries.AddEntry("RefSequenceNum"            , li.RefSequenceNum);
            g.HistoryEntries.AddEntry("RefSpacerNum"              , li.RefSpacerNum);
            g.HistoryEntries.AddEntry("Responsibility Code"       , li.ResponsibilityCode.ToString(m_ipFormat));
            g.HistoryEntries.AddEntry("Restock Pct"               , li.RestockPct.ToString(m_ipFormat));
            g.HistoryEntries.AddEntry("Rush Order"                , li.RushOrder.ToString());
            g.HistoryEntries.AddEntry("Service Charge"            , li.ServiceCharge.ToString(m_ipFormat));
            g.HistoryEntries.AddEntry("TaskID"                    , li.TaskID.ToString(m_ipFormat));
            g.HistoryEntries.AddEntry("Total SurtaxAmt"           , li.TotalSurtaxAmt.ToString(m_ipFormat));
            g.HistoryEntries.AddEntry("Zero Price"                , li.ZeroPrice.ToString());
        }

        /// <summary>
        /// Records product-knowledge fields, including fields read from li.ExtraDataClass. These
        /// are written as given, with no null check or formatting.
        /// </summary>
        private void CreateLineItemPKInformationHistory(HistoryGroups hgs, clsLineItem li)
        {
            HistoryGroup      pkInformation = hgs.CreateGroup("PK Information", "PKInformation");
            pkInformation.HistoryEntries.AddEntry("Category1"                     , li.Category1);
            pkInformation.HistoryEntries.AddEntry("Category2"                     , li.Category2);
            pkInformation.HistoryEntries.AddEntry("Category3"                     , li.Category3);
            pkInformation.HistoryEntries.AddEntry("Category4"                     , li.Category4);
            pkInformation.HistoryEntries.AddEntry("Category5"                     , li.Category5);
            pkInformation.HistoryEntries.AddEntry("Weight"                        , li.Weight.ToString(m_ipFormat));
            pkInformation.HistoryEntries.AddEntry("Send To Manufacturing"         , li.SendToManufacturing.ToString());
            pkInformation.HistoryEntries.AddEntry("Category Code"                 , li.CategoryCode);
            pkInformation.HistoryEntries.AddEntry("Description"                   , li.Description);
            pkInformation.HistoryEntries.AddEntry("Family"                        , li.Family);
            pkInformation.HistoryEntries.AddEntry("Product Code"                  , li.ProductCode);
            pkInformation.HistoryEntries.AddEntry("Series"                        , li.Series);
            pkInformation.HistoryEntries.AddEntry("Unit Type"                     , li.UnitType);
            pkInformation.HistoryEntries.AddEntry("Warehouse"                     , li.Warehouse);
            // ExtraDataClass is dereferenced for each of these entries, so this group needs the
            // line to carry that object.
            pkInformation.HistoryEntries.AddEntry("Air Infiltration 1"            , li.ExtraDataClass.AirInfiltration1);
            pkInformation.HistoryEntries.AddEntry("Air Infiltration 2"            , li.ExtraDataClass.AirInfiltration2);
            pkInformation.HistoryEntries.AddEntry("DPrating"                      , li.ExtraDataClass.DPrating);
            pkInformation.HistoryEntries.AddEntry("Long ConfigDesc"               , li.ExtraDataClass.LongConfigDesc);
            pkInformation.HistoryEntries.AddEntry("OverAll UnitSize"              , li.ExtraDataClass.OverAllUnitSize);
            pkInformation.HistoryEntries.AddEntry("Ro Height"                     , li.ExtraDataClass.RoHeight);
            pkInformation.HistoryEntries.AddEntry("Ro Width"                      , li.ExtraDataClass.RoWidth);
            pkInformation.HistoryEntries.AddEntry("Short ConfigDesc"              , li.ExtraDataClass.ShortConfigDesc);
            pkInformation.HistoryEntries.AddEntry("Solar HeatGain 1"              , li.ExtraDataClass.SolarHeatGain);
            pkInformation.HistoryEntries.AddEntry("Solar HeatGain 2"              , li.ExtraDataClass.SolarHeatGain2);
            pkInformation.HistoryEntries.AddEntry("U Value"                       , li.ExtraDataClass.UValue);
            pkInformation.HistoryEntries.AddEntry("U Value2"                      , li.ExtraDataClass.UValue2);
            pkInformation.HistoryEntries.AddEntry("Visible Light Transmittance"   , li.ExtraDataClass.VisibleLightTransmittance);
            pkInformation.HistoryEntries.AddEntry("Visible Light Transmittance 2" , li.ExtraDataClass.VisibleLightTransmittance2);
            pkInformation.HistoryEntries.AddEntry("WareHouse Location"            , li.ExtraDataClass.WareHouseLocation);
            pkInformation.HistoryEntries.AddEntry("Assembly Type"                 , li.AssemblyType.ToString());
            pkInformation.HistoryEntries.AddEntry("Jamb Depth"                    , li.JambDepth.ToString(m_ipFormat));
            pkInformation.HistoryEntries.AddEntry("Jamb Depth Text"               , li.JambDepthText);
            pkInformation.HistoryEntries.AddEntry("PK Notes"                      , li.PKNotes);
            pkInformation.HistoryEntries.AddEntry("Pre Finished"                  , li.PreFinished.ToString());
            pkInformation.HistoryEntries.AddEntry("Rough Opening Height"          , li.RoughOpeningHeight.ToString(m_ipFormat));
            pkInformation.HistoryEntries.AddEntry("Rough Opening Width"           , li.RoughOpeningWidth.ToString(m_ipFormat));
        }

        /// <summary>
        /// One entry for the external integration ID, stored as given.
        /// </summary>
        private void CreateLineItemIntegrationHistory   (HistoryGroups hgs, clsLineItem li)
        {
            HistoryGroup      integration = hgs.CreateGroup("Integration", "Integration");
            integration.HistoryEntries.AddEntry("IntegrationID", li.IntegrationID);
        }

        /// <summary>
        /// Records customer pricing. When ShowPromotionalCustomerPricing is on, it also adds one
        /// entry with all applied promotions joined into a single string.
        /// </summary>
        private void CreateLineItemCustomerPricingHistory(HistoryGroups hgs, clsLineItem li)
        {
            HistoryGroup      cp = hgs.CreateGroup("Customer Pricing", "CustomerPricing");
            cp.HistoryEntries.AddEntry("Customer Extended Price" , li.CustomerExtendedPrice.ToString(m_ipFormat));
            cp.HistoryEntries.AddEntry("Customer Price"          , li.CustomerPrice.ToString(m_ipFormat));
            cp.HistoryEntries.AddEntry("Freight Charge"          , li.FreightCharge.ToString(m_ipFormat));
            cp.HistoryEntries.AddEntry("Freight Pct"             , li.FreightPct.ToString(m_ipFormat));
            cp.HistoryEntries.AddEntry("Freight Taxable"         , li.FreightTaxable.ToString());
            cp.HistoryEntries.AddEntry("Labor Bucket Amt"        , li.LaborBucketAmt.ToString(m_ipFormat));
            cp.HistoryEntries.AddEntry("Labor Bucket Pct"        , li.LaborBucketPct.ToString(m_ipFormat));
            cp.HistoryEntries.AddEntry("Labor Taxable"           , li.LaborTaxable.ToString());
            cp.HistoryEntries.AddEntry("Markup Amount"           , li.MarkupAmt.ToString(m_ipFormat));
            cp.HistoryEntries.AddEntry("Markup Percent"          , li.MarkupPct.ToString(m_ipFormat));
            cp.HistoryEntries.AddEntry("Override Customer Price" , li.OverrideCustomerPrice.ToString());
            cp.HistoryEntries.AddEntry("Tax1"                    , li.Tax1.ToString(m_ipFormat));
            cp.HistoryEntries.AddEntry("Tax2"                    , li.Tax2.ToString(m_ipFormat));
            cp.HistoryEntries.AddEntry("Customer Is Taxable"     , li.CustomerIsTaxable.ToString());
            cp.HistoryEntries.AddEntry("Customer List Price"     , li.CustomerListPrice.ToString(m_ipFormat));
            cp.HistoryEntries.AddEntry("Customer List Price Service", li.CustomerListPriceService.ToString(m_ipFormat));
            // Without the flag, the "Customer Promotions" entry does not exist. ProcessGroup only
            // compares entries present in both snapshots, so switching the flag between snapshots
            // produces no detail row for promotions.
            if (m_oAppConfig != null && m_oAppConfig.ShowPromotionalCustomerPricing)
            {
                string pros = String.Empty;
                foreach (AppliedCustomerPromotion p in li.AppliedCustomerPromotions)
                {
                    // The separator is placed before every promotion except the first, so the
                    // result never starts or ends with " | ".
                    if (pros != String.Empty)
                    {
                        pros += " | ";
                    }
                    // Two promotions "Spring" saving 5 and "Bulk" saving 2.5 give "Spring (5) |
                    // Bulk (2.5)". No promotions gives an empty string.
                    pros += p.Description + " (" + p.Savings.ToString(m_ipFormat) + ")";
                }

                // Any change to the description, savings or order of promotions changes this
                // single string, so it appears as one combined detail row.
                cp.HistoryEntries.AddEntry("Customer Promotions", pros);
            }
        }

        /// <summary>
        /// Records dealer pricing amounts, taxability flags and override flags. Amounts use the
        /// invariant format, and booleans use their plain text form.
        /// </summary>
        private void CreateLineItemDealerPricingHistory(HistoryGroups hgs, clsLineItem li)
        {
            HistoryGroup      dp = hgs.CreateGroup("Dealer Pricing", "DealerPricing");
            dp.HistoryEntries.AddEntry("Dealer Extended Price"   , li.DealerExtendedPrice.ToString(m_ipFormat));
            dp.HistoryEntries.AddEntry("Dealer Freight"          , li.DealerFreight.ToString(m_ipFormat));
            dp.HistoryEntries.AddEntry("Dealer Handling"         , li.DealerHandling.ToString(m_ipFormat));
            dp.HistoryEntries.AddEntry("Dealer Misc"             , li.DealerMisc.ToString(m_ipFormat));
            dp.HistoryEntries.AddEntry("Dealer Freight Taxable"  , li.DealerFreightTaxable.ToString());
            dp.HistoryEntries.AddEntry("Dealer Handling Taxable" , li.DealerHandlingTaxable.ToString());
            dp.HistoryEntries.AddEntry("Dealer Misc Taxable"     , li.DealerMiscTaxable.ToString());
            dp.HistoryEntries.AddEntry("Dealer Price"            , li.DealerPrice.ToString(m_ipFormat));
            dp.HistoryEntries.AddEntry("Dealer Markup Amount"    , li.DealerMarkupAmt.ToString(m_ipFormat));
            dp.HistoryEntries.AddEntry("Dealer Markup Percent"   , li.DealerMarkupPct.ToString(m_ipFormat));
            dp.HistoryEntries.AddEntry("Override Dealer Price"   , li.OverrideDealerPrice.ToString());
            dp.HistoryEntries.AddEntry("Override Dealer Discount", li.OverrideDealerDiscount.ToString());
            dp.HistoryEntries.AddEntry("Packing Charge"          , li.PackingCharge.ToString(m_ipFormat));
            dp.HistoryEntries.AddEntry("Tax3"                    , li.Tax3.ToString(m_ipFormat));
            dp.HistoryEntries.AddEntry("Tax4"                    , li.Tax4.ToString(m_ipFormat));
            dp.HistoryEntries.AddEntry("Apply Discount To Overridden Dealer Price", li.ApplyDiscToOverriddenDealerPrice.ToString());
            dp.HistoryEntries.AddEntry("Dealer Quote Price"      , li.DealerQuotePrice.ToString(m_ipFormat));
            dp.HistoryEntries.AddEntry("Dealer Taxable Locked"   , li.DealerTaxableLocked.ToString());
        }

        /// <summary>
        /// Records special-order and custom-unit fields of a line. Its four date fields are cut to
        /// the day and tagged as dates.
        /// </summary>
        private void CreateLineItemCustomUnitHistory(HistoryGroups hgs, clsLineItem li)
        {
            HistoryGroup      customunit = hgs.CreateGroup("Custom Unit", "CustomUnit");
            customunit.HistoryEntries.AddEntry("SpecialOrder Approval"             , li.SpecialOrderApproval.ToString());
            // A DateTime that was never set formats as "0001-01-01" rather than an empty string,
            // and compares like any other value.
            customunit.HistoryEntries.AddEntry("SpecialOrder ApprovalDate"         , li.SpecialOrderApprovalDate.ToString("yyyy-MM-dd", m_ipFormat), HistoryDetailHandling.Date);
            customunit.HistoryEntries.AddEntry("SpecialOrder Can Copy"             , li.SpecialOrderCanCopy.ToString());
            customunit.HistoryEntries.AddEntry("SpecialOrder Changes Document"     , li.SpecialOrderChangesDocument);
            customunit.HistoryEntries.AddEntry("Special Order Changes Internal Notes", li.SpecialOrderChangesInternalNotes);
            customunit.HistoryEntries.AddEntry("SpecialOrder Changes Not Approved" , li.SpecialOrderChangesNotApproved);
            customunit.HistoryEntries.AddEntry("SpecialOrder Date"                 , li.SpecialOrderDate.ToString("yyyy-MM-dd", m_ipFormat), HistoryDetailHandling.Date);
            customunit.HistoryEntries.AddEntry("SpecialOrder Email Sent"           , li.SpecialOrderEmailSent.ToString(m_ipFormat));
            customunit.HistoryEntries.AddEntry("SpecialOrder ExpireDate"           , li.SpecialOrderExpireDate.ToString("yyyy-MM-dd", m_ipFormat), HistoryDetailHandling.Date);
            customunit.HistoryEntries.AddEntry("SpecialOrder Opened"               , li.SpecialOrderOpened.ToString());
            customunit.HistoryEntries.AddEntry("SpecialOrder Status"               , li.specialOrderStatus.ToString());
            customunit.HistoryEntries.AddEntry("Special OrderUnit"                 , li.SpecialOrderUnit.ToString());
            customunit.HistoryEntries.AddEntry("SpecialUnit DrawingSet"            , li.SpecialUnitDrawingSet.ToString());
            customunit.HistoryEntries.AddEntry("SpecialUnit PricingSet"            , li.SpecialUnitPricingSet.ToString());
            customunit.HistoryEntries.AddEntry("Once Special Order Approved"       , li.OnceSpecialOrderApproved.ToString());
            customunit.HistoryEntries.AddEntry("Special Order Approval Saved"      , li.SpecialOrderApprovalSaved.ToString());
            customunit.HistoryEntries.AddEntry("Special Order CustomField 1"       , li.SpecialOrderCustomField1.ToString());
            customunit.HistoryEntries.AddEntry("Special Order CustomField 2"       , li.SpecialOrderCustomField2.ToString());
        }

        /// <summary>
        /// Four two-step price fields, formatted with the invariant culture.
        /// </summary>
        private void CreateLineItemTwoStepHistory        (HistoryGroups hgs, clsLineItem li)
        {
            HistoryGroup      ts = hgs.CreateGroup("Two-Step Pricing", "TwoStepPricing");
            ts.HistoryEntries.AddEntry("TwoStep Extended Price" , li.TwoStepExtendedPrice.ToString(m_ipFormat));
            ts.HistoryEntries.AddEntry("TwoStep MarkupAmt"      , li.TwoStepMarkupAmt.ToString(m_ipFormat));
            ts.HistoryEntries.AddEntry("TwoStep MarkupPct"      , li.TwoStepMarkupPct.ToString(m_ipFormat));
            ts.HistoryEntries.AddEntry("TwoStep Price"          , li.TwoStepPrice.ToString(m_ipFormat));
        }

        /// <summary>
        /// Five lock flags, stored as text so a lock being turned on or off shows up as a detail
        /// row.
        /// </summary>
        private void CreateLineItemPriceLockingHistory   (HistoryGroups hgs, clsLineItem li)
        {
            HistoryGroup      priceLocking = hgs.CreateGroup("Price Locking", "PriceLocking");
            priceLocking.HistoryEntries.AddEntry("Dealer Price Locked"          , li.DealerPriceLocked.ToString());
            priceLocking.HistoryEntries.AddEntry("Manufacturer Pricing Locked"  , li.ManufacturerPricingLocked.ToString());
            priceLocking.HistoryEntries.AddEntry("Customer Price Locked"        , li.CustomerPriceLocked.ToString());
            priceLocking.HistoryEntries.AddEntry("CustomerListPriceLocked"      , li.CustomerListPriceLocked.ToString());
            priceLocking.HistoryEntries.AddEntry("DealerQuotePriceLocked"       , li.DealerQuotePriceLocked.ToString());
        }

        /// <summary>
        /// Reads its values from li.POLineItem, so the line must carry a purchase-order object for
        /// this group to be built.
        /// </summary>
        private void CreatePOLineItemHistory             (HistoryGroups hgs, clsLineItem li)
        {
            HistoryGroup      poInformation = hgs.CreateGroup("PO Information", "POInformation");
            poInformation.HistoryEntries.AddEntry("Integration Status 1"      , li.POLineItem.IntegrationStatus1.ToString());
            poInformation.HistoryEntries.AddEntry("Integration Status 2"      , li.POLineItem.IntegrationStatus2.ToString());
            poInformation.HistoryEntries.AddEntry("Invoiced"                  , li.POLineItem.Invoiced.ToString());
            poInformation.HistoryEntries.AddEntry("Order Qty"                 , li.POLineItem.OrderQty.ToString(m_ipFormat));
            poInformation.HistoryEntries.AddEntry("Original Translated Number", li.POLineItem.OrginalTranslatedNumber.ToString(m_ipFormat));
            poInformation.HistoryEntries.AddEntry("Rapid Response"            , li.POLineItem.RapidResponse.ToString());
            poInformation.HistoryEntries.AddEntry("Rapid Response Allowed"    , li.POLineItem.RapidResponseAllowed.ToString());
            poInformation.HistoryEntries.AddEntry("Shippable"                 , li.POLineItem.Shippable.ToString());
            poInformation.HistoryEntries.AddEntry("Shipped"                   , li.POLineItem.Shipped.ToString());
            poInformation.HistoryEntries.AddEntry("Special Notes"             , li.POLineItem.SpecialNotes);
            poInformation.HistoryEntries.AddEntry("Special Notes System"      , li.POLineItem.SpecialNotesSystem);
            poInformation.HistoryEntries.AddEntry("Status Code 1"             , li.POLineItem.StatusCode1.ToString(m_ipFormat));
            poInformation.HistoryEntries.AddEntry("Status Code 2"             , li.POLineItem.StatusCode2.ToString(m_ipFormat));
        }

        /// <summary>
        /// Six product-group window dates, each cut to the day and tagged as dates.
        /// </summary>
        private void CreateLineItemProductGroupInformation(HistoryGroups hgs, clsLineItem li)
        {
            HistoryGroup      pgi = hgs.CreateGroup("Product Group Information", "ProductGroupInformation");
            pgi.HistoryEntries.AddEntry("Start Quote Date", li.StartQuoteDate.ToString("yyyy-MM-dd", m_ipFormat), HistoryDetailHandling.Date);
            pgi.HistoryEntries.AddEntry("Start Order Date", li.StartOrderDate.ToString("yyyy-MM-dd", m_ipFormat), HistoryDetailHandling.Date);
            pgi.HistoryEntries.AddEntry("Start Ship Date" , li.StartShipDate.ToString("yyyy-MM-dd", m_ipFormat), HistoryDetailHandling.Date);
            pgi.HistoryEntries.AddEntry("Stop Quote Date" , li.StopQuoteDate.ToString("yyyy-MM-dd", m_ipFormat), HistoryDetailHandling.Date);
            pgi.HistoryEntries.AddEntry("Stop Order Date" , li.StopOrderDate.ToString("yyyy-MM-dd", m_ipFormat), HistoryDetailHandling.Date);
            pgi.HistoryEntries.AddEntry("Stop Ship Date"  , li.StopShipDate.ToString("yyyy-MM-dd", m_ipFormat), HistoryDetailHandling.Date);
        }

        /// <summary>
        /// This marks the entry as Copy and returns true when the original line belongs to a
        /// different quote than quoteID. A copy within the same quote changes nothing and returns
        /// false. If the source quote has no number, the note uses the configured retail-quote name
        /// instead. That call reads m_oAppConfig without a null check.
        /// </summary>
        private bool CreateLineItemHistoryNote(Guid originalLineItemID, Guid quoteID, ref HistoryEntryLineItem historyItem, SqlConnection conn, SqlTransaction trans)
        {
            // An empty originalLineItemID skips the lookup and stands for no quote. With a
            // non-empty quoteID it is therefore still recorded as Copy.
            bool IsCopy = false;
            Guid originalQuoteID = originalLineItemID == Guid.Empty ? Guid.Empty : SharedSQLDataAccess.GetQuoteID(originalLineItemID, conn, trans);
            // A copy inside the same quote leaves the action and note as the caller set them, so
            // the caller's own action stays in force.
            if (originalQuoteID != quoteID)
            {
                historyItem.HistoryAction = HistoryAction.Copy;
                // The note names the source quote's number when one exists. Otherwise it names the
                // configured retail-quote term through the unsaved-quote format string.
                string quoteNumber = SharedSQLDataAccess.GetQuoteNumber(originalQuoteID, conn, trans);
                if (!string.IsNullOrEmpty(quoteNumber))
                {
                    historyItem.Note = string.Format(Strings.LineItemCopiedFrom, quoteNumber);
                }
                else
                {
                    historyItem.Note = string.Format(Strings.LineItemCopiedFromUnsavedQuote, m_oAppConfig.SystemNameRetailQuoteSingularCaps);
                }
                IsCopy = true;
            }
            return IsCopy;
        }
        #endregion

        #region QuoteXML Creation

        /// <summary>
        /// Returns a new snapshot holding one group per section of the quote, in the order of these
        /// calls. Several sections turn IDs into names through the database, so the snapshot
        /// reflects names as they stood when it was taken.
        /// </summary>
        public QuoteHistory CreateQuoteHistoryXML(clsQuotation quote, SqlConnection conn, SqlTransaction trans)
        {
            QuoteHistory        qHistory   = new QuoteHistory();

            // The client name is looked up here, so renaming a client changes this entry on the
            // next snapshot even if the quote is unchanged.
            CreateClientInformationHistory  (qHistory.History, quote, conn, trans);
            CreateManufacturingDatesHistory (qHistory.History, quote);
            CreateGeneralInfoHistory        (qHistory.History, quote);
            CreateRequiredDataHistory       (qHistory.History, quote, conn, trans);
            CreatePreferencesHistory        (qHistory.History, quote);
            CreateQuoteInformationHistory   (qHistory.History, quote, conn, trans);
            CreateDealerTotalsHistory       (qHistory.History, quote);
            CreateCreditHistory             (qHistory.History, quote);
            CreateCustomFieldsHistory       (qHistory.History, quote);
            CreateQuoteNotesHistory         (qHistory.History, quote);
            CreateQuoteSiteMeasurementHistory(qHistory.History, quote);
            CreateQuoteSpecialOrderHistory   (qHistory.History, quote, conn, trans);
            CreateCustomOrderVerificationHistory(qHistory.History, quote);
            CreateQuoteDiscountHistory       (qHistory.History, quote);
            return qHistory;
        }

        /// <summary>
        /// The quote-level "Custom Unit" group. It shares display and backend names with the
        /// line-item group of that name, but the two live in separate snapshots and are never
        /// compared with each other.
        /// </summary>
        private void CreateQuoteSpecialOrderHistory       (HistoryGroups hgs, clsQuotation quote, SqlConnection conn, SqlTransaction trans)
        {
            HistoryGroup      cus = hgs.CreateGroup("Custom Unit", "CustomUnit");

            cus.HistoryEntries.AddEntry("Approval", quote.SpecialOrderApproval.ToString(m_ipFormat));
            cus.HistoryEntries.AddEntry("Notes", quote.SpecialOrderApprovalNotes.ToString(m_ipFormat));
            // Both user IDs are turned into user names through the database, so the entry stores a
            // name and not the ID.
            cus.HistoryEntries.AddEntry("Assigned To User", SharedSQLDataAccess.GetUserName(quote.SpecialOrderAssignedToUserID, conn, trans));
            cus.HistoryEntries.AddEntry("Engineer On Order", quote.SpecialOrderEngineerOnOrder.ToString(m_ipFormat));
            cus.HistoryEntries.AddEntry("Expire Date", quote.SpecialOrderExpireDate.ToString("yyyy-MM-dd", m_ipFormat), HistoryDetailHandling.Date);
            cus.HistoryEntries.AddEntry("Owner", SharedSQLDataAccess.GetUserName(quote.SpecialOrderOwnerUserID, conn, trans));
            cus.HistoryEntries.AddEntry("Process Complete", quote.SpecialOrderProcessComplete.ToString(m_ipFormat));
            cus.HistoryEntries.AddEntry("Quantity Reapproval", quote.SpecialOrderQuantityReapproval.ToString(m_ipFormat));
            cus.HistoryEntries.AddEntry("Is Special Order Quote", quote.SpecialOrderQuote.ToString(m_ipFormat));
            cus.HistoryEntries.AddEntry("Is Special Order Soft", quote.SpecialOrderQuoteSoft.ToString(m_ipFormat));
            cus.HistoryEntries.AddEntry("Status ID", quote.SpecialOrderStatusID.ToString(m_ipFormat));
            cus.HistoryEntries.AddEntry("User Requested Review", quote.SpecialOrderUserRequestedReview.ToString(m_ipFormat));
            cus.HistoryEntries.AddEntry("Work Status", quote.SpecialOrderWorkStatus.ToString());
        }
        /// <summary>
        /// Two entries: the measurement date cut to the day, and the status as its plain text form.
        /// </summary>
        private void CreateQuoteSiteMeasurementHistory    (HistoryGroups hgs, clsQuotation quote)
        {
            HistoryGroup      sm = hgs.CreateGroup("Site Measurement", "SiteMeasurement");
            sm.HistoryEntries.AddEntry("Site Measurement Date", quote.SiteMeasurementDate.ToString("yyyy-MM-dd", m_ipFormat), HistoryDetailHandling.Date);
            sm.HistoryEntries.AddEntry("Site Measurement Status", quote.SiteMeasurementStatus.ToString());
        }
        /// <summary>
        /// Same scheme as the line-item notes. Digits in each child element name of quote.Notes
        /// pick the 1-based configured note, the configured name is the label, and the element name
        /// is the backend key.
        /// </summary>
        private void CreateQuoteNotesHistory              (HistoryGroups hgs, clsQuotation quote)
        {
            HistoryGroup      notes = hgs.CreateGroup("Notes", "Notes");
            XmlDocument xd    = null;
            StringBuilder sbStringNoteNumberID = null;
            // With no configuration, or with empty or null notes, the group stays empty and quote
            // notes never produce differences.
            if(m_oAppConfig != null && quote.Notes != null && quote.Notes.Length >0 )
            {
                xd = new XmlDocument();
                xd.LoadXml(quote.Notes);
                foreach(XmlNode node in xd.DocumentElement.ChildNodes)
                {
                    sbStringNoteNumberID = new StringBuilder();
                    for(int i = 0; i < node.Name.Length; ++i)
                    {
                        if(Char.IsDigit(node.Name[i]))
                            sbStringNoteNumberID.Append(node.Name[i]);
                    }
                    if(sbStringNoteNumberID.Length > 0)
                    {
                        int intNoteNumberID = int.Parse(sbStringNoteNumberID.ToString());
                        // "QuoteNote2" selects QuoteNoteConfigs[1], the second configured note.
                        QuoteNoteConfiguration qnc = m_oAppConfig.QuoteNoteConfigs[intNoteNumberID-1];
                        notes.HistoryEntries.AddEntry(qnc.Name, node.Name, node.InnerText);
                    }
                }
            }
        }
        /// <summary>
        /// Six small custom values and the event ID, all in invariant format.
        /// </summary>
        private void CreateCustomFieldsHistory            (HistoryGroups hgs, clsQuotation quote)
        {
            HistoryGroup      cf = hgs.CreateGroup("Custom Fields", "CustomFields");
            cf.HistoryEntries.AddEntry("Custom 1 Tiny"    , quote.Custom1Tiny.ToString(m_ipFormat));
            cf.HistoryEntries.AddEntry("Custom 2 Tiny"    , quote.Custom2Tiny.ToString(m_ipFormat));
            cf.HistoryEntries.AddEntry("Custom 3 Tiny"    , quote.Custom3Tiny.ToString(m_ipFormat));
            cf.HistoryEntries.AddEntry("Custom 4 Tiny"    , quote.Custom4Tiny.ToString(m_ipFormat));
            cf.HistoryEntries.AddEntry("Custom 5 Tiny"    , quote.Custom5Tiny.ToString(m_ipFormat));
            cf.HistoryEntries.AddEntry("Custom 6 Tiny"    , quote.Custom6Tiny.ToString(m_ipFormat));
            cf.HistoryEntries.AddEntry("Event ID"         , quote.EventID.ToString(m_ipFormat));
        }
        /// <summary>
        /// One entry per discount. The key is the discount's ID, the label is its name and the
        /// value is the discount's own XML. Renaming a discount therefore still pairs it with its
        /// older entry.
        /// </summary>
        private void CreateQuoteDiscountHistory           (HistoryGroups hisGroups, clsQuotation quote)
        {
            HistoryGroup qd = hisGroups.CreateGroup("Quote Discounts", "QuoteDiscounts");
            
            foreach (QuoteDiscount q in quote.QuoteDiscounts)
            {
                StringBuilder sb = new StringBuilder();
                // The writer is flushed and closed before the builder is read, so the whole XML is
                // in sb when it is stored.
                XmlWriter x = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
                q.GetSerialization(x,true); x.Flush(); x.Close();
                // Because the value is the full serialized discount, any field change shows as one
                // detail row whose old and new values are whole XML strings.
                qd.HistoryEntries.AddEntry(q.Name, q.ID.ToString(), sb.ToString());
            }
        }
        /// <summary>
        /// Dereferences OrderVerificationFields for all three entries. The two dates are cut to the
        /// day and the verifier name is stored as given.
        /// </summary>
        private void CreateCustomOrderVerificationHistory (HistoryGroups hisGroups, clsQuotation quote)
        {
            HistoryGroup qd = hisGroups.CreateGroup("Order Verification Fields", "CustomOrderVerificationFields");
            qd.HistoryEntries.AddEntry("Verification Date", quote.OrderVerificationFields.VerificationDate.ToString("yyyy-MM-dd", m_ipFormat), HistoryDetailHandling.Date);
            qd.HistoryEntries.AddEntry("Verification Complete Date", quote.OrderVerificationFields.VerificationCompleteDate.ToString("yyyy-MM-dd", m_ipFormat), HistoryDetailHandling.Date);
            qd.HistoryEntries.AddEntry("Verifier Name", quote.OrderVerificationFields.VerifierName);
        }
        /// <summary>
        /// Credit fields of the quote: amounts in invariant format, text fields as given.
        /// </summary>
        private void CreateCreditHistory                  (HistoryGroups hgs, clsQuotation quote)
        {
            HistoryGroup      crd = hgs.CreateGroup("Credit", "Credit");
            crd.HistoryEntries.AddEntry("Credit/Cash Discount Pct", quote.CreditCashDiscountPct.ToString(m_ipFormat));
            crd.HistoryEntries.AddEntry("Credit Comments", quote.CreditComments);
            crd.HistoryEntries.AddEntry("Credit Diff Amt1", quote.CreditDiffAmt1.ToString(m_ipFormat));
            crd.HistoryEntries.AddEntry("Credit Diff Amt2", quote.CreditDiffAmt2.ToString(m_ipFormat));
            crd.HistoryEntries.AddEntry("Credit Diff Amt3", quote.CreditDiffAmt3.ToString(m_ipFormat));
            crd.HistoryEntries.AddEntry("CreditInternal", quote.CreditInternal.ToString(m_ipFormat));
            crd.HistoryEntries.AddEntry("Credit Memo Number", quote.CreditMemoNumber);
            crd.HistoryEntries.AddEntry("Credit Prior Year", quote.CreditPriorYear.ToString(m_ipFormat));
            crd.HistoryEntries.AddEntry("Credit RGA", quote.CreditRGA);
        }

        /// <summary>
        /// Dealer-level totals and their override values, plus a cash-deposits total rounded to two
        /// places.
        /// </summary>
        private void CreateDealerTotalsHistory            (HistoryGroups hgs, clsQuotation quote)
        {
            HistoryGroup      dt = hgs.CreateGroup("Dealer Totals", "DealerTotals");
            dt.HistoryEntries.AddEntry("Total Dealer Handling"          , quote.TotalDealerH.ToString(m_ipFormat));
            dt.HistoryEntries.AddEntry("Total Dealer Handling OverRide" , quote.TotalDealerHOverRide.ToString(m_ipFormat));
            dt.HistoryEntries.AddEntry("Total Dealer Misc"              , quote.TotalDealerMisc.ToString(m_ipFormat));
            dt.HistoryEntries.AddEntry("Total Dealer Misc OverRide"     , quote.TotalDealerMiscOverRide.ToString(m_ipFormat));
            dt.HistoryEntries.AddEntry("Total Dealer Shipping"          , quote.TotalDealerSH.ToString(m_ipFormat));
            dt.HistoryEntries.AddEntry("Total Dealer Shipping OverRide" , quote.TotalDealerSHOverRide.ToString(m_ipFormat));
            dt.HistoryEntries.AddEntry("Total Dealer Tax1 OverRide"     , quote.TotalDealerTax1OverRide.ToString(m_ipFormat));
            dt.HistoryEntries.AddEntry("Total Dealer Tax2 OverRide"     , quote.TotalDealerTax2OverRide.ToString(m_ipFormat));
            dt.HistoryEntries.AddEntry("Total Freight Charges"          , quote.TotalFreightCharges.ToString(m_ipFormat));
            dt.HistoryEntries.AddEntry("Total Sales Tax"                , quote.TotalSalesTax.ToString(m_ipFormat));

            // Whether incomplete payments count toward the deposit total depends on configuration,
            // and without one they are excluded. A total of 10.456 is stored as "10.46".
            if (m_oAppConfig != null)
                dt.HistoryEntries.AddEntry("Cash Deposits Total", Convert.ToString(Math.Round(quote.CashDepositsTotal(m_oAppConfig.IncludeIncompletePaymentsInTotals), 2), m_ipFormat));
            else
                dt.HistoryEntries.AddEntry("Cash Deposits Total", Convert.ToString(Math.Round(quote.CashDepositsTotal(false), 2), m_ipFormat));
            
        }
        /// <summary>
        /// General quote information. It includes two name lookups, for the two-step company and
        /// for the promotion when one is set.
        /// </summary>
        private void CreateQuoteInformationHistory        (HistoryGroups hgs, clsQuotation quote, SqlConnection conn, SqlTransaction trans)
        {
            HistoryGroup      qi = hgs.CreateGroup("Quote Information", "QuoteInformation");
            qi.HistoryEntries.AddEntry("Expiration Date"            , quote.ExpirationDate.ToString("yyyy-MM-dd", m_ipFormat), HistoryDetailHandling.Date);
            qi.HistoryEntries.AddEntry("Order Date"                 , quote.OrderDate.ToString("yyyy-MM-dd", m_ipFormat), HistoryDetailHandling.Date);
            qi.HistoryEntries.AddEntry("Quote Type"                 , quote.QuoteType.ToString());
            qi.HistoryEntries.AddEntry("Send Order Acknowledgement" , quote.SendOrderAcknowledgement.ToString(m_ipFormat));
            qi.HistoryEntries.AddEntry("Ship Date"                  , quote.ShipDate.ToString("yyyy-MM-dd", m_ipFormat), HistoryDetailHandling.Date);
            // The two-step company ID is always looked up, even when it is empty.
            qi.HistoryEntries.AddEntry("TwoStep Company"            , SharedSQLDataAccess.GetTwoStepCompanyName(quote.TwoStepCompanyID, conn, trans));
            qi.HistoryEntries.AddEntry("Book Date"                  , quote.BookDate.ToString("yyyy-MM-dd", m_ipFormat), HistoryDetailHandling.Date);
            qi.HistoryEntries.AddEntry("Business Segment"           , quote.BusinessSegment.ToString(m_ipFormat));
            qi.HistoryEntries.AddEntry("Cancled"                    , quote.Cancled.ToString());
            qi.HistoryEntries.AddEntry("ClientTaxCodeID"            , quote.ClientTaxCodeID.ToString(m_ipFormat));
            qi.HistoryEntries.AddEntry("Construction SubType"       , quote.ConstructionSubType.ToString());
            qi.HistoryEntries.AddEntry("Construction Type"          , quote.ConstructionType.ToString());
            qi.HistoryEntries.AddEntry("ContractDate"               , quote.ContractDate.ToString("yyyy-MM-dd", m_ipFormat), HistoryDetailHandling.Date);
            qi.HistoryEntries.AddEntry("Currency ID"                , quote.CurrencyID.ToString(m_ipFormat));
            qi.HistoryEntries.AddEntry("Customer Payment Terms ID"  , quote.CustomerPaymentTermsID.ToString(m_ipFormat));
            qi.HistoryEntries.AddEntry("Customer TaxCode ID"        , quote.CustomerTaxCodeID.ToString(m_ipFormat));
            qi.HistoryEntries.AddEntry("Forecast"                   , quote.Forecast.ToString(m_ipFormat));
            qi.HistoryEntries.AddEntry("InvoiceID"                  , quote.InvoiceID);
            qi.HistoryEntries.AddEntry("Is Alternate Quote"         , quote.IsAlternateQuote.ToString(m_ipFormat));
            qi.HistoryEntries.AddEntry("Is Invoiced"                , quote.IsInvoiced.ToString(m_ipFormat));
            qi.HistoryEntries.AddEntry("Lot"                        , quote.Lot.ToString(m_ipFormat));
            qi.HistoryEntries.AddEntry("Model"                      , quote.Model);
            qi.HistoryEntries.AddEntry("Order Type"                 , quote.OrderType.ToString(m_ipFormat));
            qi.HistoryEntries.AddEntry("Packed For Export"          , quote.PackedForExport.ToString(m_ipFormat));
            qi.HistoryEntries.AddEntry("Payment Discount Amount"    , quote.PaymentDiscountAmount.ToString(m_ipFormat));
            qi.HistoryEntries.AddEntry("Payment Discount Percent"   , quote.PaymentDiscountPercent.ToString(m_ipFormat));
            qi.HistoryEntries.AddEntry("PK CustomSetupCharge Removed", quote.PKCustomSetupChargeRemoved.ToString(m_ipFormat));
            qi.HistoryEntries.AddEntry("PO Status Code"             , quote.POStatusCode.ToString(m_ipFormat));
            qi.HistoryEntries.AddEntry("Prefinish Defaulted"        , quote.PrefinishDefaulted.ToString(m_ipFormat));
            qi.HistoryEntries.AddEntry("Prefinish Selected"         , quote.PrefinishSelected.ToString(m_ipFormat));
            qi.HistoryEntries.AddEntry("Price Book"                 , quote.PriceBook.ToString(m_ipFormat));
            qi.HistoryEntries.AddEntry("Read Only"                  , quote.ReadOnly.ToString(m_ipFormat));
            qi.HistoryEntries.AddEntry("Ship Full Order"            , quote.ShipFullOrder.ToString(m_ipFormat));
            qi.HistoryEntries.AddEntry("Special Routing Charge"     , quote.SpecialRoutingCharge.ToString(m_ipFormat));
            qi.HistoryEntries.AddEntry("Team Member"                , quote.TeamMember);

            // A promotion ID of 0 or below is stored as an empty string with no lookup, so quotes
            // without a promotion compare equal.
            if (quote.PromotionID > 0)
            {
                qi.HistoryEntries.AddEntry("Promotion", SharedSQLDataAccess.GetPromotionName(quote.PromotionID, conn, trans));
            }
            else
            {
                qi.HistoryEntries.AddEntry("Promotion", String.Empty);
            }
        }

        /// <summary>
        /// Markup, margin, freight, labor and tax preferences of the quote, in invariant format.
        /// The markup type and the disclaimer are stored as given.
        /// </summary>
        private void CreatePreferencesHistory             (HistoryGroups hgs, clsQuotation quote)
        {
            HistoryGroup      pf = hgs.CreateGroup("Preferences", "Preferences");
            pf.HistoryEntries.AddEntry("Disclaimer Preference", quote.DisclaimerPreference);
            pf.HistoryEntries.AddEntry("Freight Pct Preference", quote.FreightPctPreference.ToString(m_ipFormat));
            pf.HistoryEntries.AddEntry("Freight Taxable Preference", quote.FreightTaxablePreference.ToString(m_ipFormat));
            pf.HistoryEntries.AddEntry("Labor Amt Preference", quote.LaborAmtPreference.ToString(m_ipFormat));
            pf.HistoryEntries.AddEntry("Labor Pct Preference", quote.LaborPctPreference.ToString(m_ipFormat));
            pf.HistoryEntries.AddEntry("Labor Taxable Preference", quote.LaborTaxablePreference.ToString(m_ipFormat));
            pf.HistoryEntries.AddEntry("Margin Amt Preference", quote.MarginAmtPreference.ToString(m_ipFormat));
            pf.HistoryEntries.AddEntry("Margin Pct Preference", quote.MarginPctPreference.ToString(m_ipFormat));
            pf.HistoryEntries.AddEntry("Markup Type", quote.MarkupType.ToString());
            pf.HistoryEntries.AddEntry("Freight Amt Preference", quote.FreightAmtPreference.ToString(m_ipFormat));
            pf.HistoryEntries.AddEntry("Tax1 Preference"       , quote.Tax1Preference.ToString(m_ipFormat));
            pf.HistoryEntries.AddEntry("Tax2 Preference"       , quote.Tax2Preference.ToString(m_ipFormat));
            pf.HistoryEntries.AddEntry("TwoStep Margin Amt Preference", quote.TwoStepMarginAmtPreference.ToString(m_ipFormat));
            pf.HistoryEntries.AddEntry("TwoStep Margin Pct Preference", quote.TwoStepMarginPctPreference.ToString(m_ipFormat));
            pf.HistoryEntries.AddEntry("CPC Margin Amt Preference", quote.CPCMarginAmtPreference.ToString(m_ipFormat));
            pf.HistoryEntries.AddEntry("CPC Margin Pct Preference", quote.CPCMarginPctPreference.ToString(m_ipFormat));
        }

        /// <summary>
        /// The client ID is stored as the client's name, looked up through the database.
        /// </summary>
        private void CreateClientInformationHistory       (HistoryGroups hgs, clsQuotation quote, SqlConnection conn, SqlTransaction trans)
        {
            HistoryGroup      ci = hgs.CreateGroup("Client Information", "ClientInformation");
            ci.HistoryEntries.AddEntry("Client", SharedSQLDataAccess.GetClientName(quote.ClientID, conn, trans));
            ci.HistoryEntries.AddEntry("Dealer PO Number", quote.DealerPONumber);
        }

        /// <summary>
        /// Four manufacturing dates, each cut to the day and tagged as dates.
        /// </summary>
        private void CreateManufacturingDatesHistory      (HistoryGroups hgs, clsQuotation quote)
        {
            HistoryGroup      md = hgs.CreateGroup("Manufacturing Dates", "ManufacturingDates");
            md.HistoryEntries.AddEntry("Completion Date", quote.CompletionDate.ToString("yyyy-MM-dd", m_ipFormat), HistoryDetailHandling.Date);
            md.HistoryEntries.AddEntry("Customer Delivery Date", quote.CustomerDeliveryDate.ToString("yyyy-MM-dd", m_ipFormat), HistoryDetailHandling.Date);
            md.HistoryEntries.AddEntry("Engineering Date", quote.EngineeringDate.ToString("yyyy-MM-dd", m_ipFormat), HistoryDetailHandling.Date);
            md.HistoryEntries.AddEntry("First Engineering Date", quote.FirstSentToEngineeringDate.ToString("yyyy-MM-dd", m_ipFormat), HistoryDetailHandling.Date);
        }

        /// <summary>
        /// Fixed required fields first, then every usable node of the quote header XML, all in one
        /// "Required Data" group.
        /// </summary>
        private void CreateRequiredDataHistory            (HistoryGroups hgs, clsQuotation quote, SqlConnection conn, SqlTransaction trans)
        {
            HistoryGroup      rd = hgs.CreateGroup("Required Data", "RequiredData");
            rd.HistoryEntries.AddEntry("Date Requested", quote.DateRequested.ToString("yyyy-MM-dd", m_ipFormat), HistoryDetailHandling.Date);
            rd.HistoryEntries.AddEntry("PO Number"          , quote.PONumber);
            rd.HistoryEntries.AddEntry("CPR Number"         , quote.CPRNumber);
            rd.HistoryEntries.AddEntry("Drop Number"        , quote.DropNumber);
            rd.HistoryEntries.AddEntry("FOB"                , quote.FOB.ToString());
            rd.HistoryEntries.AddEntry("Load Date"          , quote.LoadDate.ToString("yyyy-MM-dd", m_ipFormat), HistoryDetailHandling.Date);
            rd.HistoryEntries.AddEntry("Pay Terms Code"     , quote.PayTermsCode);
            rd.HistoryEntries.AddEntry("Project Name"       , quote.ProjectName);
            rd.HistoryEntries.AddEntry("Quote Name"         , quote.QuotationName);
            rd.HistoryEntries.AddEntry("Rush"               , quote.Rush.ToString(m_ipFormat));
            rd.HistoryEntries.AddEntry("Hold"               , quote.Hold.ToString(m_ipFormat));
            rd.HistoryEntries.AddEntry("Skip Credit Hold"   , quote.SkipCreditHold.ToString(m_ipFormat));
            rd.HistoryEntries.AddEntry("Sales Rep Code"     , quote.SalesRepCode.ToString(m_ipFormat));
            // Shipping method and zone are turned into names with no empty-ID check here, unlike
            // the line-item shipping method.
            rd.HistoryEntries.AddEntry("Shipping Method"    , SharedSQLDataAccess.GetShippingMethodName(quote.ShippingMethodID, conn, trans));
            rd.HistoryEntries.AddEntry("Shipping Zone"      , SharedSQLDataAccess.GetShippingZoneName(quote.ShippingZoneID, conn, trans));
            rd.HistoryEntries.AddEntry("TrackingNumber"     , quote.TrackingNumber);
            // A null effective date is stored as an empty string instead of a formatted date.
            rd.HistoryEntries.AddEntry("Quote Effective Date", (quote.EffectiveDate == null)? "" : ((DateTime)quote.EffectiveDate).ToString("yyyy-MM-dd", System.Globalization.CultureInfo.InvariantCulture));
            // DateTime.MinValue stands for "not set" and is stored as an empty string, so an unset
            // expiration compares equal between snapshots.
            rd.HistoryEntries.AddEntry("Price Lock Expiration", (quote.PriceLockExpiration == DateTime.MinValue) ? String.Empty : quote.PriceLockExpiration.ToString("yyyy-MM-dd", m_ipFormat));
            rd.HistoryEntries.AddEntry("Price Lock Reference", (quote.PriceLockReference == DateTime.MinValue) ? String.Empty : quote.PriceLockReference.ToString("yyyy-MM-dd", m_ipFormat));           
            // Runs last, so header XML entries follow the fixed entries in the group.
            ProcessXMLForHistory(quote, rd);
        }

        /// <summary>
        /// Quote number, integration ID, deposit figures, acknowledgement data and restock
        /// percentage.
        /// </summary>
        private void CreateGeneralInfoHistory             (HistoryGroups hgs, clsQuotation quote)
        {
            HistoryGroup      gi = hgs.CreateGroup("General Info", "GeneralInfo");
            gi.HistoryEntries.AddEntry("Quote Number", quote.UserQuoteNumber);
            gi.HistoryEntries.AddEntry("Integration ID", quote.IntegrationID);
            gi.HistoryEntries.AddEntry("Deposit Received", quote.DepositReceived.ToString(m_ipFormat));
            gi.HistoryEntries.AddEntry("Deposit Required", quote.DepositRequired.ToString(m_ipFormat));
            gi.HistoryEntries.AddEntry("Order Acknowledgement Date", quote.OrderAcknowledgementDate.ToString("yyyy-MM-dd", m_ipFormat), HistoryDetailHandling.Date);
            gi.HistoryEntries.AddEntry("Order Acknowledgement Type", quote.OrderAcknowledgementType.ToString());
            gi.HistoryEntries.AddEntry("Authorization Number", quote.AuthorizationNumber);
            gi.HistoryEntries.AddEntry("Block", quote.Block);
            gi.HistoryEntries.AddEntry("Restock Pct", quote.RestockPct.ToString(m_ipFormat));
        }
        
        /// <summary>
        /// Turns the quote header XML into group entries. If there is no header or the XML is
        /// empty, nothing is added.
        /// </summary>
        private void ProcessXMLForHistory(clsQuotation quote, HistoryGroup hg)
        {
            if (quote.QuoteHeader != null && quote.QuoteHeader.QuoteHeaderXML != null && quote.QuoteHeader.QuoteHeaderXML.Length > 0)
            {
                XmlDocument xd = new XmlDocument();
                xd.LoadXml(quote.QuoteHeader.QuoteHeaderXML);
                // The document element itself is never recorded. The root name starts empty, so
                // backend names are built only from the names of elements below the root.
                ProcessNode(xd.DocumentElement, hg, String.Empty);
            }
        }
        /// <summary>
        /// Walks the children of node depth-first and adds one entry per usable element. Display
        /// names are "parent:child". Backend names join all element names from below the root with
        /// no separator, so equal names under different parents get distinct keys.
        /// </summary>
        private void ProcessNode(XmlNode node, HistoryGroup hg, string rootName)
        {
            foreach (XmlNode n in node.ChildNodes)
            {
                // Element names are matched case-sensitively, so "PONumber" would not hit the
                // "ponumber" case.
                string name = n.Name;
                switch (name)
                {
                    // Elements with these names produce no entry of their own. Several of them,
                    // such as ponumber, dropnumber, shippingmethod and shippingzone, are already
                    // recorded from quote properties in CreateRequiredDataHistory. Their element
                    // children are still walked by the recursion below.
                    case "ponumber":
                    case "shippingmethod":
                    case "tax1":
                    case "tax2":
                    case "tax3":
                    case "tax4":
                    case "dateneeded":
                    case "shippingbranch":
                    case "dropnumber":
                    case "shippingzone":
                    case "salespersonID":
                    case "QuoteEffectiveDate":
                        break;
                    // A commission element without attributes produces no entry.
                    case "commission":
                        if(n.Attributes != null && n.Attributes.Count > 0)
                        {
                            //Check to see if this is onee of the new commission nodes, do not process the old ones.
                            string commValue       = "100";
                            string salesRep        = "";
                            string salesRepID      = "";
                            if (n.Attributes["ID"] != null)
                            {
                                salesRepID = n.Attributes["ID"].Value;
                            }
                            if (n.Attributes["SalesRep"] != null)
                            {
                                salesRep = n.Attributes["SalesRep"].Value;
                            }
                            if (n.Attributes["Value"] != null)
                            {
                                commValue = n.Attributes["Value"].Value;
                            }
                            // For an ID of "7" and a sales rep "North" under the root, the label
                            // is "root:commission:North" and the key is "commission7". The key
                            // keeps one entry per sales rep.
                            hg.HistoryEntries.AddEntry(node.Name + ":" + n.Name + ":" + salesRep, rootName + n.Name + salesRepID, commValue);
                        }
                        break;
                    default:
                        // Any element with attributes is recorded by its first attribute's value
                        // only. Other attributes and the element's text are not part of the entry.
                        if (n.Attributes != null && n.Attributes.Count > 0)
                        {
                            string bn = node.Name + ":" + n.Name;
                            // For elements whose name contains "Configurable", a non-empty Name
                            // attribute becomes the label. The key is still built from the element
                            // name.
                            if(n.Name.Contains("Configurable") && n.Attributes["Name"] != null)
                            {
                                string nameAttrib = n.Attributes["Name"].Value;
                                if(!string.IsNullOrEmpty(nameAttrib))
                                {
                                    bn = node.Name + ":" + nameAttrib;
                                }
                            }
                            // Attributes[0] is whichever attribute comes first in the element,
                            // which may be the Name attribute itself.
                            hg.HistoryEntries.AddEntry(bn, rootName + n.Name, n.Attributes[0].Value);
                        }
                        else if (n.ChildNodes.Count == 0 || (n.ChildNodes.Count == 1 && n.ChildNodes[0].NodeType == XmlNodeType.Text))
                        {
                            // An element with no children, or only one text child, is a leaf. Its
                            // text is the value, and an empty element gives an empty string.
                            hg.HistoryEntries.AddEntry(node.Name + ":" + n.Name, rootName + n.Name, n.InnerText);
                        }
                        break;
                }
                // Any element with something other than a single text child is walked further,
                // whatever case matched above. For
                // <root><delivery><zone>North</zone></delivery></root> this adds the entry
                // "delivery:zone" with key "deliveryzone" and value "North".
                if (n.ChildNodes.Count > 0 && !(n.ChildNodes.Count == 1 && n.ChildNodes[0].NodeType == XmlNodeType.Text))
                {
                    ProcessNode(n, hg, rootName + n.Name);
                }
            }
        }

        #endregion

        /// <summary>
        /// Produces Delete entries for every master queued for deletion on the quote. Each master
        /// entry is followed by the entries for its direct lines.
        /// </summary>
        public HistoryEntryList GenerateDeletedLineItemMasterHistory(clsQuotation newQuote, Guid quoteHistoryID, SqlConnection conn, SqlTransaction trans)
        {
            HistoryEntryList hel = new HistoryEntryList();
            // An empty deletion list returns an empty list.
            foreach(clsLineItemMaster lim in newQuote.LineItemMasterListToDelete)
            {
                hel.AddRange(GenerateDeletedLineItemMasterHistory(lim, quoteHistoryID, newQuote.QuotationID, conn, trans));
                foreach(clsLineItem li in lim.LineItems)
                {
                    // Each line goes through the number filter in GenerateDeletedLineItemHistory,
                    // and the children of a line that passes may follow when child-line history is
                    // on.
                    hel.AddRange(GenerateDeletedLineItemHistory(lim, li, quoteHistoryID, newQuote.QuotationID, conn, trans)); 
                }
            }
            return hel;
        }
        
        /// <summary>
        /// Passes no snapshots and no attribute XML. In the private builder the Delete action only
        /// sets identity and numbers, so no details are attached.
        /// </summary>
        public HistoryEntryList GenerateDeletedLineItemMasterHistory(clsLineItemMaster lim, Guid quoteHistoryID, Guid quoteID, SqlConnection conn, SqlTransaction trans)
        {
            HistoryEntryList hel = new HistoryEntryList();
            hel.AddRange(GenerateLineItemMasterHistory(HistoryAction.Delete, quoteHistoryID, quoteID, lim, null, null, true, null, null, conn, trans));
            return hel;
        }

        public HistoryEntryList GenerateDeletedLineItemHistory(clsLineItemMaster lim, clsLineItem oLI, Guid quoteHistoryID, Guid quoteID, SqlConnection conn, SqlTransaction trans)
        {
            HistoryEntryList hel = new HistoryEntryList();
            // Lines numbered below zero are skipped unless configuration allows them. Because this
            // check wraps the call, a skipped line's children are skipped too, even though
            // GenerateLineItemHistory would still visit children of a line it filters out.
            if(oLI.Number >= 0 || (m_oAppConfig!=null && m_oAppConfig.GenerateLineItemHistoryForNumbersLessThanZero))
            {
                hel.AddRange(GenerateLineItemHistory(HistoryAction.Delete, quoteHistoryID, quoteID, lim, oLI, null, null, true, conn, trans));
            }
            return hel;
        }

        /// <summary>
        /// An empty or null old XML means there is no previous snapshot. That makes the quote
        /// Add or Copy instead of Edit, and no field details are produced.
        /// </summary>
        public HistoryEntry GenerateQuoteHistory(clsQuotation newQuote, QuoteHistory newQuoteHistory, string oldQuoteHistoryXML, HistoryAction? overrideHistoryAction, SqlConnection conn, SqlTransaction trans)
        {
            QuoteHistory oldQuoteHistory = null;
            // Both null and "" count as "no old snapshot", and deserialization is only tried on
            // real content.
            if (oldQuoteHistoryXML != null && oldQuoteHistoryXML.Length > 0)
            {
                oldQuoteHistory = new QuoteHistory();
                oldQuoteHistory.LoadSerialization(oldQuoteHistoryXML);
            }

            return GenerateQuoteHistory(newQuote, newQuoteHistory, oldQuoteHistory, overrideHistoryAction, conn, trans);
        }

        /// <summary>
        /// The action is chosen in this order: override, then Deleted gives Delete, then an
        /// old snapshot gives Edit, then a non-alternate quote with a source quote gives
        /// Copy, and otherwise Add. Sequence is set to 1 on every path except Delete.
        /// </summary>
        public HistoryEntry GenerateQuoteHistory(clsQuotation newQuote, QuoteHistory newQuoteHistory, QuoteHistory oldQuoteHistory, HistoryAction? overrideHistoryAction, SqlConnection conn, SqlTransaction trans)
        {
            // A new entry for the quote's ID. Its Status is always copied from the quote,
            // whichever action is chosen.
            HistoryEntry he = new HistoryEntry(newQuote.QuotationID);
            
            he.Status = newQuote.Status;

            // An override wins even over a Deleted status. If an old snapshot exists, field
            // details are still computed afterward.
            if (overrideHistoryAction.HasValue )
            {
                he.HistoryAction = (HistoryAction)overrideHistoryAction;
                he.Sequence = 1;
            }
            else if(newQuote.Status == QuoteStatus.Deleted)
            {
                // Sequence is left at the entry's default on this path.
                he.HistoryAction = HistoryAction.Delete;
            }
            else
            {
                if (oldQuoteHistory != null)
                {
                    he.HistoryAction = HistoryAction.Edit;
                }
                else
                {
                    // Alternate quotes also carry a source quote but are recorded as Add, not
                    // as copies.
                    if (newQuote.SourceQuoteID != Guid.Empty 
                        && !newQuote.IsAlternateQuote)
                    {
                        string quoteNumber = SharedSQLDataAccess.GetQuoteNumber(newQuote.SourceQuoteID, conn, trans);

                        he.HistoryAction = HistoryAction.Copy;
                        if (!string.IsNullOrEmpty(quoteNumber))
                        {
                            he.Note = string.Format(Strings.QuoteCopiedFrom, quoteNumber);
                        }
                        else
                        {
                            he.Note = string.Format(Strings.QuoteCopiedFromUnsavedQuote, m_oAppConfig.SystemNameRetailQuoteSingularCaps);
                        }
                    }
                    else
                    {
                        he.HistoryAction = HistoryAction.Add;
                    }
                }
                // Set after both Edit and the Add/Copy paths, so every non-override, non-delete
                // entry has sequence 1.
                he.Sequence = 1;
            }
            // Details need both the configuration flag and an old snapshot. A new, copied or
            // override entry without an old snapshot therefore carries no detail list.
            if(m_oAppConfig.GenerateQuoteHistoryDetail && oldQuoteHistory != null)
            {
                he.HistoryEntryDetailHeaderList = GenerateHistoryDetail(newQuoteHistory.History, oldQuoteHistory.History);
            }
            
            return he;
        }


        /// <summary>
        /// Compares two unit-configuration XML documents unit by unit. It returns one detail row
        /// per answer that was added, removed or changed, and an empty list when either document is
        /// null.
        /// </summary>
        private HistoryEntryDetailHeaderList GenerateHistoryDetailForUnitConfig(string newAttributeXML, string oldAttributeXML)
        {
            HistoryEntryDetailHeaderList headers = new HistoryEntryDetailHeaderList();
            // If either side is null there is nothing to pair, so no differences are reported even
            // when the other side has answers.
            if (newAttributeXML != null && oldAttributeXML != null)
            {
                AttributeDisplayData oldAttributeDisplayData = new AttributeDisplayData();
                AttributeDisplayData newAttributeDisplayData = new AttributeDisplayData();

                oldAttributeDisplayData.LoadSerialization(oldAttributeXML);
                newAttributeDisplayData.LoadSerialization(newAttributeXML);

                // Pairs rows by UnitNumber. Only the first old row with a matching number is used,
                // so duplicate unit numbers in the old XML are compared only once.
                foreach (AttributeDisplayRow newRow in newAttributeDisplayData.AttributeDisplayRows)
                {
                    bool hasExistingRow = false;
                    foreach (AttributeDisplayRow oldRow in oldAttributeDisplayData.AttributeDisplayRows)
                    {
                        // With old units "1","2" and new units "2","3", unit 2 is compared answer
                        // by answer. Unit 3 is handled below as wholly added, and unit 1 in the
                        // second pass as wholly removed.
                        if (newRow.UnitNumber == oldRow.UnitNumber)
                        {
                            hasExistingRow = true;
                            ProcessAttributeDisplayRows(headers, newRow, oldRow, newRow.UnitNumber);
                            break;
                        }
                    }
                    // A unit only in the new XML has all its answers reported as added, with an
                    // empty old value.
                    if (!hasExistingRow)
                    {
                        ProcessAttributeDisplayRows(headers, newRow, null, newRow.UnitNumber);
                    }
                }
                // A second pass finds units that exist only in the old XML. Matched units were
                // already handled, so they are not processed again.
                foreach (AttributeDisplayRow oldRow in oldAttributeDisplayData.AttributeDisplayRows)
                {
                    bool rowExisted = false;
                    foreach (AttributeDisplayRow newRow in newAttributeDisplayData.AttributeDisplayRows)
                    {
                        if (newRow.UnitNumber == oldRow.UnitNumber)
                        {
                            rowExisted = true;
                            break;
                        }
                    }
                    // All answers of a vanished unit are reported as removed, with an empty new
                    // value.
                    if (!rowExisted)
                    {
                        ProcessAttributeDisplayRows(headers, null, oldRow, oldRow.UnitNumber);
                    }
                }
            }

            return headers;
        }


        /// <summary>
        /// Pairs groups by backend name and compares their entries. Groups that exist only in the
        /// new or only in the old snapshot are skipped, so adding or dropping a whole group never
        /// yields detail rows.
        /// </summary>
        private HistoryEntryDetailHeaderList GenerateHistoryDetail(HistoryGroups newHistory, HistoryGroups oldHistory)
        {
            HistoryEntryDetailHeaderList headers = new HistoryEntryDetailHeaderList();
            foreach (HistoryGroup newHistoryGroup in newHistory.Values)
            {
                // A group that is missing from the old snapshot, for example one only created
                // under some configuration, is ignored rather than reported as new.
                if (oldHistory.ContainsKey(newHistoryGroup.BackendName))
                {
                    HistoryGroup oldHistoryGroup = oldHistory[newHistoryGroup.BackendName];
                    ProcessGroup(headers, newHistoryGroup, oldHistoryGroup);
                }
            }
            return headers;
        }

        /// <summary>
        /// Callers always pass at least one row. All detail rows go under the header "Unit
        /// Configuration | unit" with Ignore handling, and answers of "N/A" are treated as empty
        /// when a whole row or a single answer is added or removed.
        /// </summary>
        private void ProcessAttributeDisplayRows(HistoryEntryDetailHeaderList headers, AttributeDisplayRow newRow, AttributeDisplayRow oldRow, string unitLocation)
        {
            
            // A new unit: each real answer becomes a row going from empty to the answer.
            if (oldRow == null && newRow != null)
            {
                foreach (AttributeDisplayRecord newRecord in newRow.AttributeDisplay)
                {
                    // Placeholder answers are left out, so a new unit lists only answers that hold
                    // a value.
                    if(newRecord.AnswerName != "N/A")
                    {
                        headers.AddHistoryEntryDetail(UNIT_CONFIGURATION_NAME + " | " + unitLocation, HistoryDetailHandling.Ignore, newRecord.DisplayName, string.Empty, newRecord.AnswerName);
                    }
                }
            }
            else if (newRow == null && oldRow != null)
            {
                foreach (AttributeDisplayRecord oldRecord in oldRow.AttributeDisplay)
                {
                    if(oldRecord.AnswerName != "N/A")
                    {
                        headers.AddHistoryEntryDetail(UNIT_CONFIGURATION_NAME + " | " + unitLocation, HistoryDetailHandling.Ignore, oldRecord.DisplayName, oldRecord.AnswerName, string.Empty);
                    }
                }
            }
            else
            {
                // Both rows exist. Answers are paired by DisplayName, and answers present only in
                // the old row are not reported.
                foreach (AttributeDisplayRecord newRecord in newRow.AttributeDisplay)
                {
                    bool oldRecordExisted = false;
                    foreach (AttributeDisplayRecord oldRecord in oldRow.AttributeDisplay)
                    {
                        if (newRecord.DisplayName == oldRecord.DisplayName)
                        {
                            oldRecordExisted = true;

                            // Only a real difference yields a row. A change from a value to "N/A"
                            // is still reported here, unlike the add and remove cases.
                            if (newRecord.AnswerName != oldRecord.AnswerName)
                            {
                                headers.AddHistoryEntryDetail(UNIT_CONFIGURATION_NAME + " | " + unitLocation, HistoryDetailHandling.Ignore, newRecord.DisplayName, oldRecord.AnswerName, newRecord.AnswerName);
                            }
                            break;
                        }
                    }
                    // An answer that is new to this unit is reported as added unless it is "N/A".
                    if (!oldRecordExisted && newRecord.AnswerName != "N/A")
                    {
                        headers.AddHistoryEntryDetail(UNIT_CONFIGURATION_NAME + " | " + unitLocation, HistoryDetailHandling.Ignore, newRecord.DisplayName, string.Empty, newRecord.AnswerName);
                    }
                }
            }
        }

        /// <summary>
        /// Compares entries present in the new group with those of the same backend name in the old
        /// group. Entries that were added or removed produce no rows, only changed values do.
        /// </summary>
        private void ProcessGroup(HistoryEntryDetailHeaderList headers, HistoryGroup hgNew, HistoryGroup hgOld)
        {
            foreach (HistoryData d in hgNew.HistoryEntries.Values)
            {
                // Pairing on backend name lets a label change, such as a renamed note, still match
                // the old entry.
                if (hgOld.HistoryEntries.ContainsKey(d.BackendName))
                {
                    HistoryData dOld = hgOld.HistoryEntries[d.BackendName];
                    // Only a differing value yields a row. That is why the snapshot builders
                    // format numbers and dates with one fixed culture and pattern.
                    if (d.Data != dOld.Data)
                    {
                        // The header, label and handling come from the new snapshot, so a Date
                        // handling tag on the new entry applies to the row.
                        headers.AddHistoryEntryDetail(hgNew.DisplayName, d.Handling, d.DisplayName, dOld.Data, d.Data);
                    }
                }
            }
        }
        /// <summary>
        /// The hash codes and the old snapshot decide the action, checked in this order. If the
        /// hash without line numbers differs, the content changed, so the action is Edit. If only
        /// the hash with line numbers differs, the lines were just renumbered, so the action is
        /// ReNumber. If the old snapshot had lines not all canceled and now all are canceled, the
        /// action becomes Canceled and replaces either of the others. With no hash and no
        /// transition, the action stays Add. An override action skips all of these checks.
        /// </summary>
        public HistoryEntryList GenerateLineItemMasterHistory(Guid quoteID, Guid parentID, clsLineItemMaster lim, LineItemMasterHistory newLIMHistory, string oldLIMHistory, LineItemMasterHashCode hc, string oldAttributeXML, string newAttributeXML, HistoryAction? overrideHistoryAction, SqlConnection conn, SqlTransaction trans)
        {
            LineItemMasterHistory oldLIMHistory2 = null;
            // Null or empty text means there is no old snapshot. The overload then behaves as for
            // a new master, with no field details.
            if (oldLIMHistory != null && oldLIMHistory.Length > 0)
            {
                oldLIMHistory2 = new LineItemMasterHistory();
                oldLIMHistory2.LoadSerialization(oldLIMHistory);
            }
            return GenerateLineItemMasterHistory(quoteID, parentID, lim, newLIMHistory, oldLIMHistory2, hc, oldAttributeXML, newAttributeXML, overrideHistoryAction, conn, trans);
        }
        public HistoryEntryList GenerateLineItemMasterHistory(Guid quoteID, Guid parentID, clsLineItemMaster lim, LineItemMasterHistory newLIMHistory, LineItemMasterHistory oldLIMHistory, LineItemMasterHashCode hc, string oldAttributeXML, string newAttributeXML, HistoryAction? overrideHistoryAction, SqlConnection conn, SqlTransaction trans)
        {
            // Collects, in order: Delete entries for stray old lines, one master entry, then the
            // line entries. All line entries inherit the master's action unless a line-level rule
            // replaces it.
            HistoryEntryList    hel = new HistoryEntryList();
            // Add is the starting action. With no hash, no override and no cancel transition it
            // stays Add, even if an old snapshot exists.
            HistoryAction hAction = HistoryAction.Add;

            // An override fixes the action for the master and, through hAction, for every line
            // below.
            if (overrideHistoryAction != null)
            {
                hAction = (HistoryAction)overrideHistoryAction;
            }
            else
            {
                //See if resequence has taken place
                if (hc != null)
                {
                    // Compare the content hash first. A renumbering alone must not be reported as
                    // a modification, so ReNumber is reachable only when the content hash still
                    // matches.
                    if (hc.HashCodeNoLineItemNumbers != lim.HashCodeNoLineNumbers)
                    {
                        hAction = HistoryAction.Edit;
                    }
                    else if (hc.HashCodeLineNumbers != lim.HashCodeLineItemNumbers)
                    {
                        hAction = HistoryAction.ReNumber;
                    }
                }
                // This runs after the hash checks on purpose, so a cancel transition wins over
                // Edit or ReNumber. It fires only on the change from not-all-canceled to
                // all-canceled. Lines that were already canceled do not produce it again.
                if (oldLIMHistory != null && !oldLIMHistory.AllLinesCanceled && lim.AllLinesCanceled)
                {
                    hAction = HistoryAction.Canceled;
                }
            }

            //Go Through the old lim, see if there are any stray line items that do not have proper lim's
            //This is here to remove line items that are not properly deleted into the data stream
            if (oldLIMHistory != null)
            {
                // Each old line whose ID is no longer on the master gets a Delete entry, and these
                // entries are placed in the list ahead of the master entry.
                foreach (LineItemHistory oldLIHistory in oldLIMHistory.LineItemHistory.Values)
                {
                    // Lookup is by LineItemID, the same key the snapshot uses. A line that was
                    // re-created with a new ID shows as one deleted line and one added line.
                    if (lim.GetLineItem(oldLIHistory.LineItemID) == null)
                    {
                        // The stub carries only ID and number, which is all a Delete entry reads.
                        // processChildren is false, so the stub's child list is never walked.
                        hel.AddRange(GenerateLineItemHistory (HistoryAction.Delete, parentID, quoteID, lim, CreateLIForDelete(oldLIHistory), null, null,false, conn, trans));
                    }
                }
            }
            
            // The master entry is added before its lines, so the list always starts with the
            // LineItemMaster entry, followed by line entries in the order of lim.LineItems.
            hel.AddRange(GenerateLineItemMasterHistory(hAction, parentID, quoteID, lim, newLIMHistory, oldLIMHistory, true, oldAttributeXML, newAttributeXML, conn, trans));
            // Every line gets the master's action as a starting point. GenerateLineItemHistory may
            // then change it per line to Canceled, Add, Copy or NONE.
            foreach (clsLineItem li in lim.LineItems)
            {
                hel.AddRange(GenerateLineItemHistory(hAction, parentID, quoteID, lim, li, newLIMHistory, oldLIMHistory , true, conn, trans));
            }

            return hel;
        }

        /// <summary>
        /// Builds a minimal line from an old snapshot entry, setting only LineItemID and Number,
        /// for Delete entries of lines that no longer exist.
        /// </summary>
        private clsLineItem CreateLIForDelete(LineItemHistory lih)
        {
            clsLineItem oLI = new clsLineItem();
            oLI.LineItemID = lih.LineItemID;
            oLI.Number = lih.LineNumber;
            return oLI;
        }

        /// <summary>
        /// This builds the single LineItemMaster entry. Delete entries carry only identity and numbers.
        /// Otherwise, if there is no old snapshot, the master is new and may get a copy note. If
        /// both snapshots exist, field and unit-configuration differences plus any number change
        /// are attached. If neither exists, the action becomes NONE.
        /// </summary>
        private HistoryEntryList GenerateLineItemMasterHistory(HistoryAction action, Guid parentID, Guid quoteID, clsLineItemMaster lim, LineItemMasterHistory newLIMHistory, LineItemMasterHistory oldLIMHistory, bool processChildren, string oldAttributeXML, string newAttributeXML, SqlConnection conn, SqlTransaction trans)
        {
            HistoryEntryList    hel = new HistoryEntryList();
            HistoryEntryLineItem he = new HistoryEntryLineItem(LineItemHistoryTypes.LineItemMaster);

            // Every entry gets a fresh ID. The master's ID and display number go into LineItemID
            // and NewMasterNumber.
            he.ID                     = Guid.NewGuid ();
            he.HistoryAction          = action;
            he.LineItemID             = lim.LineItemMasterID;
            he.NewMasterNumber        = lim.NumberForDisplay;
            he.QuoteID                = quoteID;
            he.QuoteHistoryID = parentID;

        
            // Delete entries stop here, with identity and numbers only: no notes, no details and
            // no action change.
            if (action != HistoryAction.Delete)
            {
                if (newLIMHistory != null || oldLIMHistory != null)
                {
                    if (oldLIMHistory == null)
                    {
                        //This is a new Line Item, pull out the original line item ID and create a copy note
                        if (lim.OriginalLineItemMasterID != Guid.Empty)
                        {
                            // The copy note checks the quote of the original master's first line.
                            // If that master has no lines, the empty ID makes the entry count as
                            // coming from no quote.
                            List<Guid> lIIDList = SharedSQLDataAccess.GetLineItemIDsFromLineItemMasterID(conn, lim.OriginalLineItemMasterID, trans);
                            // Only the first returned ID is used. Every line of one master belongs
                            // to the same quote, so any of them would identify it.
                            Guid originalLineID = (lIIDList != null && lIIDList.Count > 0)? (Guid)lIIDList[0] : Guid.Empty;

                            CreateLineItemHistoryNote(originalLineID, quoteID, ref he, conn, trans);
                        }
                    }
                    else if (oldLIMHistory != null && newLIMHistory != null)
                    {
                        // Field details and unit-configuration details are combined into one list.
                        // Both depend on the GenerateLIHistory flag.
                        if(m_oAppConfig.GenerateLIHistory )
                        {
                            he.HistoryEntryDetailHeaderList = GenerateHistoryDetail(newLIMHistory.History, oldLIMHistory.History);
                            he.HistoryEntryDetailHeaderList.AddRange(GenerateHistoryDetailForUnitConfig(newAttributeXML, oldAttributeXML));
                        }

                        // Number changes are recorded even when no field changed. The detail row
                        // shows the old snapshot's display number against the current lim.Number.
                        if (lim.Number != lim.OrigNumber)
                        {
                            if (oldLIMHistory != null)
                            {
                                // OldMasterNumber comes from the old snapshot rather than
                                // lim.OrigNumber, so it reflects the number last recorded in
                                // history.
                                he.OldMasterNumber = oldLIMHistory.LineNumberForDisplay;
                                he.HistoryEntryDetailHeaderList.AddHistoryEntryDetail("General", HistoryDetailHandling.Ignore, "Line item number", oldLIMHistory.LineNumberForDisplay.ToString(), lim.Number.ToString());
                            }
                            else
                            {
                                he.OldMasterNumber = lim.OrigNumber;
                                he.HistoryEntryDetailHeaderList.AddHistoryEntryDetail("General", HistoryDetailHandling.Ignore, "Line item number", lim.OrigNumber.ToString(),lim.Number.ToString());
                            }
                        }
                    }
                    else
                    {
                        // Reached only when neither snapshot exists. The entry is still added,
                        // with the action NONE.
                        he.HistoryAction = HistoryAction.NONE;
                    }
                }
            }
            hel.Add(he);
            
            return hel;
        }

        /// <summary>
        /// Builds the entry for one line and, when child-line history is on, recursive entries for
        /// its children in depth-first order. Lines numbered below zero get no entry of their own
        /// unless configuration allows them.
        /// </summary>
        private HistoryEntryList GenerateLineItemHistory(HistoryAction action, Guid parentID, Guid quoteID, clsLineItemMaster lim, clsLineItem li, LineItemMasterHistory newLIMHistory, LineItemMasterHistory oldLIMHistory, bool processChildren, SqlConnection conn, SqlTransaction trans)
        {
            HistoryEntryList    hel = new HistoryEntryList();

            // The filter applies only to this line's own entry. Its children are still visited
            // below, each with its own number check.
            if (li.Number >= 0 || (m_oAppConfig != null && m_oAppConfig.GenerateLineItemHistoryForNumbersLessThanZero))
            {
                // Both the master and minor numbers are filled from current values. The Old
                // numbers are filled only when snapshot data allows it.
                HistoryEntryLineItem    he = new HistoryEntryLineItem(LineItemHistoryTypes.LineItem);

                he.ID                     = Guid.NewGuid ();
                he.HistoryAction          = action;
                he.LineItemID             = li.LineItemID;
                he.NewMasterNumber        = lim.NumberForDisplay;
                he.NewMinorNumber         = li.Number;
                he.QuoteID                = quoteID;
                he.QuoteHistoryID         = parentID;
              
                // Delete entries carry identity and numbers only. The nested cases below apply
                // only to other actions.
                if (action != HistoryAction.Delete)
                {
                    if (newLIMHistory != null || oldLIMHistory != null)
                    {                                        
                        LineItemHistory newLIHistory = null;
                        LineItemHistory oldLIHistory = null;

                        // The first case covers a line that is in the new snapshot and either
                        // there is no old snapshot or the old one has this line too. That covers
                        // both a brand-new master and an unchanged membership.
                        if (newLIMHistory != null && newLIMHistory.LineItemHistory.ContainsKey(li.LineItemID) && (oldLIMHistory == null || oldLIMHistory.LineItemHistory.ContainsKey(li.LineItemID)))
                        {
                            newLIHistory = newLIMHistory.LineItemHistory[li.LineItemID];

                            if (oldLIMHistory != null)
                            {
                                he.OldMasterNumber = oldLIMHistory.LineNumberForDisplay;
                                // Safe to index directly, because the condition above confirmed
                                // the old snapshot has this line ID whenever one exists.
                                oldLIHistory = oldLIMHistory.LineItemHistory[li.LineItemID];
                            }

                            if (oldLIHistory != null)
                            {
                                he.OldMinorNumber = oldLIHistory.LineNumber;
                                // Only the change from not canceled to True turns this
                                // line's entry into Canceled. A line that was already canceled
                                // keeps the action passed in.
                                if (!oldLIHistory.Canceled && li.Canceled == CanceledStatus.True)
                                {
                                    he.HistoryAction = HistoryAction.Canceled;
                                }
                            }
                            else
                            {
                                // Without an old snapshot, the old minor number equals the current
                                // one, so no renumbering is implied.
                                he.OldMinorNumber = li.Number;
                            }

                            // Field details need both the configuration flag and an old line
                            // snapshot. A line on a new master gets none.
                            if (m_oAppConfig.GenerateLIHistory && oldLIHistory != null)
                            {
                                he.HistoryEntryDetailHeaderList = GenerateHistoryDetail(newLIHistory.History, oldLIHistory.History);
                            }

                            // The copy note is only tried for lines on a master with no old
                            // snapshot. For lines added to an existing master, the next case
                            // handles it.
                            if (li.OriginalLineItemID != Guid.Empty && oldLIMHistory == null)
                            {
                                CreateLineItemHistoryNote(li.OriginalLineItemID, quoteID, ref he, conn, trans);
                            }
                        }
                        else if (newLIMHistory != null && newLIMHistory.LineItemHistory.ContainsKey(li.LineItemID) && oldLIMHistory!=null && !oldLIMHistory.LineItemHistory.ContainsKey(li.LineItemID))
                        {
                            // The second case covers a line in the new snapshot but missing from
                            // the existing old one, meaning it was added to a master that was
                            // already recorded.
                            newLIHistory = newLIMHistory.LineItemHistory[li.LineItemID];
                            he.OldMasterNumber = oldLIMHistory.LineNumberForDisplay;
                            // There is no earlier minor number, so the current number is used for
                            // both old and new.
                            he.OldMinorNumber = li.Number;
                            // A line added to an existing master becomes Add unless it came
                            // from a line in another quote. In that case CreateLineItemHistoryNote
                            // has already set Copy and the note.
                            if (li.OriginalLineItemID == Guid.Empty || !CreateLineItemHistoryNote(li.OriginalLineItemID, quoteID, ref he, conn, trans))
                            {
                                he.HistoryAction = HistoryAction.Add;
                            }
                        }
                        else
                        {
                            // The line is missing from the new snapshot, for example a child line
                            // snapshotted without child history. The entry is kept, with the
                            // action NONE.
                            he.HistoryAction = HistoryAction.NONE;
                        }
                    }
                }
                // The entry is added before any child entries, so each parent comes right before
                // its children in the result.
                hel.Add(he);
            }

            // Requires processChildren, a configuration and the child-line flag. Stub lines from
            // CreateLIForDelete are passed with processChildren false and never reach this loop.
            if (processChildren && m_oAppConfig != null && m_oAppConfig.GenerateLineItemHistoryForChildLines)
            {
                foreach (clsLineItem child in li.LineItems)
                {
                    // Children inherit the original action passed in, not any Canceled, Add or
                    // Copy this line's own entry changed to.
                    hel.AddRange(GenerateLineItemHistory(action, parentID, quoteID, lim, child, newLIMHistory, oldLIMHistory, processChildren, conn, trans));
                }
            }
            
            return hel;
        }
    }
}
