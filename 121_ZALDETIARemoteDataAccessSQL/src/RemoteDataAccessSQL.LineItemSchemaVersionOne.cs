/*
 * Fills an existing clsLineItem from its single row in the LineItems table, left-joined to
 * LineItemsNotes, and then from the child tables that hold its discounts, pricing and cost
 * modifiers and managed accessories. One select brings back every column. A read loop copies each
 * non-null column onto oLI, converting types, unpacking zipped columns, normalising wrapped
 * integration-data XML and choosing between compressed and plain forms of drawings, BOM and
 * routing text. After the reader is closed, and only if a row was found, it may load the unit
 * drawing by its hash. Each child collection is then either queried or set to an empty list,
 * according to the LineItemTables flags. The class's CommandTimeOut and
 * HasDeferredConversionCompleted are read along the way.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;
using System.Data.SqlClient;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using System.Xml;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using ZALDETIA.LocalDataAccess;
using ZALDETIA.StockUnitDataAccess;
using ResourceSchedulingDataAccess;

namespace ZALDETIA.RemoteDataAccessSQL
{
    /// <summary>
    /// Summary description for RemoteDataAccessSQL.
    /// </summary>
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        #region method for loading of LineItems schema version 1

        /// <summary>
        /// Works entirely by mutating oLI and returns nothing. oLI.LineItemID must already be set,
        /// and pplusConn must be open, because ExecuteReader is called on it directly.
        /// LineItemTablesInUse is a bit set of LineItemTables flags that decides which child tables
        /// are queried. loadingOptions.SkipLoadingUnitDrawings only suppresses the deferred
        /// hash-based drawing load. If no row matches, oLI keeps every value it had and no child
        /// table is read.
        /// </summary>
        private void LoadLineItemSchemaVersionOne(clsLineItem oLI, SqlConnection pplusConn,
            LineItemTables LineItemTablesInUse,
            LineLoadingOptions loadingOptions)
        {
            // Becomes true only once Read has returned a row; after the reader closes it gates
            // every child-table load, so a missing line item causes no further queries.
            bool bHascolumns = false;
            MemoryStream s;
            // Scratch buffer reused for the unit drawing image, the plain unit drawing and the
            // plain special unit drawing, each of which overwrites it.
            byte[] vData = null;
            // Created once per call, outside the read loop, so every row read appends its twelve
            // Field values to this same list before it is given to oLI.ExtraFields.
            ArrayList vExtraFields = new();
            string vCF;
            // Set only when both UnitDrawingComp and UnitDrawing are null; it then triggers the
            // load by UnitDrawingHashCode after the reader has been closed.
            bool bLoadUnitDrawing = false;
            // Integer form of the line item id. It stays null when the column is null or no row is
            // read, and it is passed to the price-mod loaders only when the matching deferred
            // conversion has completed.
            long? LI_IDI = null;

            // The left outer join makes a line item with no LineItemsNotes row still return one
            // row, with Notes as DBNull. Every column the loop reads by name must appear in this
            // select list, because the reader's string indexer throws IndexOutOfRangeException for
            // a name that is not in the result.
            SqlCommand cmdLineItem = new SqlCommand("Select LineItems.LineItemID, LineItemMasterID, LineItemName, LineColor, LineItemsNotes.Notes, " +
                                                      " UnitDrawingComp, UnitDrawing, UnitDrawingImage, SpecialUnitDrawingComp, " +
                                                      " SpecialUnitDrawing, SpecialUnitDrawingSet, Description, ExtraData, SpecialOrderChangesDocument, " +
                                                      " SpecialOrderBOMComp, SpecialOrderBOM, specialOrderStatus, SpecialOrderOpened, SpecialOrderStatusID, " +
                                                      " SpecialOrderRoutingComp, SpecialOrderRouting, SpecialOrderIntegrationData, SpecialOrderUnit, " +
                                                      " SpecialOrderApproval, SpecialOrderCanCopy, SpecialUnitPricingSet, MarginPreferencesSet, " +
                                                      " SpecialOrderDate, SpecialOrderChangesNotApproved, SpecialOrderApprovalDate, SpecialOrderProcessComplete, " +
                                                      " SpecialOrderEmailSent, SpecialOrderExpireDate, SpecialOrderAttachmentData, SpecialOrderAttachmentFileName, " +
                                                      " Quantity, lineitemquantity, ProductionStatus, PackingCharge, " +
                                                      " Canceled, QuantityCanHaveDecimal, SeqID, Comment, Room, ProductCode, ShippingMethodID, ShippingZoneID, Series, Family, " +
                                                      " UnitType, ShippingVolume, ConfigurationStatus, Warehouse, Category1, Category2, " +
                                                      " Category3, Category4, Category5, IntegrationID, Weight, SendToManufacturing, DealerFreight, " +
                                                      " DealerHandling, DealerMisc, LineNumber, PurchasingLeadTime, LimitationsXML, MarkupPct, MarkupAmt, " +
                                                      " TwoStepMarkupAmt, TwoStepMarkupPct, FreightCharge, Tax1, Tax2, Tax3, Tax4, ManufacturerFreight, " +
                                                      " FreightPct, LaborBucketAmt, LaborBucketPct, LaborTaxable,  FreightTaxable, IntegrationData, " +
                                                      " ListPrice, OriginalDealerPrice, OriginalListPrice, OriginalManufacturerPrice, " +
                                                      " Field1, Field2, Field3, Field4, Field5, Field6, Field7, Field8, Field9, Field10, Field11, Field12, " +
                                                      " CategoryCode, DealerPrice, DealerExtendedPrice, TwoStepPrice, TwoStepExtendedPrice, " +
                                                      " CustomerExtendedPrice, CustomerPrice, ManufacturerExtendedPrice, ManufacturerPrice, " +
                                                      " ManufacturerExtendedCost, ManufacturerCost, ConfiguratorID, ConfiguratorType, " +
                                                      " LineItemOrder, LeadTime, PurchasingStatus, ManufacturingStatus, ExpectedReleaseToManufacturingDate, " +
                                                      " ReleasedToManufacturingDate, StartByDate, ExpectedPurchaseDate, PurchaseDate, ShipDate, DateInvoiced, DateShipped, LastRevisionDate, AssemblyType, IsPKGenerated, " +
                                                      " OverrideDealerPrice, OverrideDealerDiscount, OverrideCustomerPrice, " +
                                                      " ZeroPrice, DPPositive, DPNegative, RushOrder, DealerMarkupPct, DealerMarkupAmt, UnitDrawingHashCode, UnitDrawingHashCodeCheckDigit, CustomerListPrice, CustomerDiscountableAmount, " +
                                                      " Deleted, taskid, JambDepth, JambDepthText, Taxable, Discountable, Commissionable, PreFinished, RoughOpeningWidth, RoughOpeningHeight, MaximumQty, CustomLineType, PartNumber, CreatedByInternalUser, " +
                                                      " DealerQuotePrice, CustomerListPriceService, DealerQuotePriceLocked, CustomerListPriceLocked, DealerPriceLocked, CustomerPriceLocked, PriceAdjustmentPct, IsManagedAccessory, ManagedAccessoryCode, " +
                                                      " PKNotes, CanHaveServiceCharge, ProjectName, PONumber, CPRNumber, CustomerDeliveryDate, ReasonCode, ResponsibilityCode, RefOrderNum, RefSpacerNum, RefItemNum, RefSequenceNum, ReasonCodeDate, " +
                                                      " LastModified " +
                                                      " ,GLCode, RestockPct, SourceLineItem, DescriptionXML, OSMCount, Installable," +
                                                      " OrderDate " +
                                                      ",OverriddenDealerPrice,ApplyDiscToOverriddenDealerPrice,BackorderTiny, BackorderSource, LastRepriceDate " +
                                                      ",InstallationCharge" +
                                                      ", CustomTextField1,IsScreen,DelayedReleaseStatus " +
                                                      ", ManufacturerPricingLocked " +
                                                      ", DealerTaxable, DealerTaxableLocked, TaxableLocked, PriceChangeType " +
                                                      ", ClientSKUID, ClientSKUVersion, ManufacturingNotRequired, IsDoor" +
                                                      ", PKCustomSetupCharge, UseLinealFeet, PKGeneratedLineID, ManufacturingBranchID, ShippingBranchID " +
                                                      ", UserContext " +
                                                      ", LockType " +
                                                      ", ProductCodeLocked " +
                                                      ", HiddenLine " +
                                                      ", ProductTypeID " +
                                                      ", IndependentCustomerPrice " +
                                                      ", Tax1ClientsTaxCodeID, Tax2ClientsTaxCodeID, Tax3ClientsTaxCodeID, Tax4ClientsTaxCodeID " +
                                                      ", PrintSupp " +
                                                      ", LineItemIDInt " +
                                                      " from LineItems " +
                                                      "left outer join LineItemsNotes on LineItemsNotes.LineItemID = LineItems.LineItemID " +
                                                      " where LineItems.LineItemid = @LineItemID", pplusConn)
            { CommandTimeout = CommandTimeOut, CommandType = CommandType.Text };
            // AddWithValue infers the SQL parameter type from the .NET type of oLI.LineItemID, so
            // the parameter is typed to match that property.
            cmdLineItem.Parameters.AddWithValue("@LineItemID", oLI.LineItemID);
            // While this reader is open, pplusConn cannot run another command unless multiple
            // active result sets are enabled. For this reason every follow-up query waits until
            // after Close.
            SqlDataReader rsLineItem = cmdLineItem.ExecuteReader();
            // Each row read assigns the properties again, so the values of the last row are the
            // ones that remain; with no row the body never runs.
            while (rsLineItem.Read())
            {
                // Records that a row existed, for the child-table loading after the loop.
                bHascolumns = true;


                // LineColor holds a comma-separated list. For example, "Red,,Blue" splits into
                // "Red", "", "Blue", and only "Red" and "Blue" are added to oLI.LineColors.
                if (rsLineItem["LineColor"] != DBNull.Value)
                {
                    // Split never produces null entries; consecutive, leading or trailing commas
                    // produce empty strings, which the length test below discards.
                    string[] x = ((string) rsLineItem["LineColor"]).Split(",".ToCharArray());
                    foreach (var sItem in x)
                    {
                        if (sItem != null && sItem.Length > 0)
                        {
                            // Any exception thrown by LineColors.Add is swallowed, so one rejected
                            // colour neither stops the remaining colours nor the rest of the load.
                            try
                            {
                                oLI.LineColors.Add(sItem);
                            }
                            catch
                            {
                            }
                        }
                    }
                }

                // Every column below is tested against DBNull before it is read, so a null column
                // leaves the oLI property at whatever value it already had. Direct casts such as
                // (string) throw InvalidCastException if the column comes back as a different
                // type.
                if (rsLineItem["UnitDrawingHashCode"] != DBNull.Value)
                    oLI.UnitDrawingHashCode = (string) rsLineItem["UnitDrawingHashCode"];



                // The raw XML text is stored as-is, without parsing.
                if (rsLineItem["DescriptionXML"] != DBNull.Value)
                    oLI.DescriptionXML = (string) rsLineItem["DescriptionXML"];


                // Unboxed directly to int, so the column must be a SQL int. Together with
                // UnitDrawingHashCode it identifies the drawing fetched by LoadUnitDrawingHash
                // after the loop.
                if (rsLineItem["UnitDrawingHashCodeCheckDigit"] != DBNull.Value)
                    oLI.UnitDrawingHashCheckDigit = (int) rsLineItem["UnitDrawingHashCodeCheckDigit"];


                // The select list spells this column taskid. The reader's name lookup falls back
                // to a case-insensitive match, so "TaskID" resolves to the same column.
                if (rsLineItem["TaskID"] != DBNull.Value)
                    oLI.TaskID = (int) rsLineItem["TaskID"];

                if (rsLineItem["CustomerListPriceService"] != DBNull.Value)
                    oLI.CustomerListPriceService = Convert.ToDouble(rsLineItem["CustomerListPriceService"]);

                if (rsLineItem["DealerQuotePrice"] != DBNull.Value)
                    oLI.DealerQuotePrice = Convert.ToDouble(rsLineItem["DealerQuotePrice"]);

                // Convert.ToBoolean accepts a bit column, or a numeric one where 0 gives false and
                // any other value gives true.
                if (rsLineItem["DealerQuotePriceLocked"] != DBNull.Value)
                    oLI.DealerQuotePriceLocked = Convert.ToBoolean(rsLineItem["DealerQuotePriceLocked"]);

                if (rsLineItem["CustomerListPriceLocked"] != DBNull.Value)
                    oLI.CustomerListPriceLocked = Convert.ToBoolean(rsLineItem["CustomerListPriceLocked"]);

                if (rsLineItem["DealerPriceLocked"] != DBNull.Value)
                    oLI.DealerPriceLocked = Convert.ToBoolean(rsLineItem["DealerPriceLocked"]);

                if (rsLineItem["CustomerPriceLocked"] != DBNull.Value)
                    oLI.CustomerPriceLocked = Convert.ToBoolean(rsLineItem["CustomerPriceLocked"]);

                if (rsLineItem["ManufacturerPricingLocked"] != DBNull.Value)
                    oLI.ManufacturerPricingLocked = Convert.ToBoolean(rsLineItem["ManufacturerPricingLocked"]);

                // Unlike the other text columns, no conversion is applied; the value must be a
                // string or the cast throws.
                if (rsLineItem["LineItemName"] != DBNull.Value)
                    oLI.LineItemName = (string)rsLineItem["LineItemName"];

                // Both Number and OrigNumber are set from LineNumber, so OrigNumber starts out
                // equal to the loaded line number. When the column is null, both keep their
                // previous values.
                if (rsLineItem["LineNumber"] != DBNull.Value)
                {
                    oLI.Number = (int)(rsLineItem["LineNumber"]);
                    oLI.OrigNumber = oLI.Number;
                }

                // Unboxed as int, so the column must be a SQL int.
                if (rsLineItem["LineItemOrder"] != DBNull.Value)
                    oLI.LineItemOrder = (int)rsLineItem["LineItemOrder"];

                // These two columns are not tested for DBNull here; the raw value, DBNull
                // included, goes to LeadTimeStatic.GetLeadTimeFromDatabaseValue, which decides how
                // a null is handled.
                oLI.LeadTime = LeadTimeStatic.GetLeadTimeFromDatabaseValue(rsLineItem["LeadTime"]);
                oLI.PurchasingLeadTime = LeadTimeStatic.GetLeadTimeFromDatabaseValue(rsLineItem["PurchasingLeadTime"]);

                // The value is first unboxed to int, so the column must come back as a SQL int.
                // Convert.ToBoolean then maps 0 to false and any other value to true; for example,
                // 2 gives true.
                if (rsLineItem["RushOrder"] != DBNull.Value)
                    oLI.RushOrder = Convert.ToBoolean((int)rsLineItem["RushOrder"]);

                // The int is cast to the enum without validation, so a stored number not defined
                // in ProductionStatus is kept as that raw number.
                if (rsLineItem["ProductionStatus"] != DBNull.Value)
                    oLI.productionStatus = (ProductionStatus)(int)rsLineItem["ProductionStatus"];

                // Same int-to-enum cast as ProductionStatus; undefined numbers are kept unchanged.
                if (rsLineItem["Canceled"] != DBNull.Value)
                    oLI.Canceled = (CanceledStatus)(int)rsLineItem["Canceled"];

                // A direct DateTime unbox, so the column must be a date or datetime type; later
                // date columns use the more tolerant Convert.ToDateTime.
                if (rsLineItem["LastRepriceDate"] != DBNull.Value)
                    oLI.LastRepriceDate = (DateTime)rsLineItem["LastRepriceDate"];

                if (rsLineItem["PackingCharge"] != DBNull.Value)
                    oLI.PackingCharge = Convert.ToDouble(rsLineItem["PackingCharge"]);

                // Unboxed directly to Guid, so the column must be a uniqueidentifier; the same
                // holds for every other (Guid) cast in this loop.
                if (rsLineItem["ShippingZoneID"] != DBNull.Value)
                    oLI.ShippingZoneID = (Guid)rsLineItem["ShippingZoneID"];

                if (rsLineItem["Description"] != DBNull.Value)
                    oLI.Description = (string)rsLineItem["Description"];

                if (rsLineItem["LimitationsXML"] != DBNull.Value)
                    oLI.Limitations = (string)rsLineItem["LimitationsXML"];

                if (rsLineItem["Room"] != DBNull.Value)
                    oLI.Room = (string)rsLineItem["Room"];

                // Convert.ToSingle narrows the value to float, which keeps about seven significant
                // digits. For example, 1234567.89 is stored as 1234568.
                if (rsLineItem["Quantity"] != DBNull.Value)
                {
                    oLI.Quantity = Convert.ToSingle(rsLineItem["Quantity"]);
                }

                // LineItemQuantity is loaded separately from Quantity, with the same conversion to
                // float.
                if (rsLineItem["LineItemQuantity"] != DBNull.Value)
                    oLI.LineItemQuantity = Convert.ToSingle(rsLineItem["LineItemQuantity"]);

                if (rsLineItem["QuantityCanHaveDecimal"] != DBNull.Value)
                    oLI.QuantityCanHaveDecimal = Convert.ToBoolean(rsLineItem["QuantityCanHaveDecimal"]);

                if (rsLineItem["SeqID"] != DBNull.Value)
                    oLI.SeqID = (int)rsLineItem["SeqID"];

                // Comment is stored as compressed bytes and is turned back into the property value
                // with Zip.UnZipData.
                if (rsLineItem["Comment"] != DBNull.Value)
                    oLI.Comment = Zip.UnZipData((byte[])rsLineItem["Comment"]);

                if (rsLineItem["ProductCode"] != DBNull.Value)
                    oLI.ProductCode = (string)rsLineItem["ProductCode"];

                if (rsLineItem["Series"] != DBNull.Value)
                    oLI.Series = (string)rsLineItem["Series"];

                if (rsLineItem["Family"] != DBNull.Value)
                    oLI.Family = (string)rsLineItem["Family"];

                if (rsLineItem["UnitType"] != DBNull.Value)
                    oLI.UnitType = (string)rsLineItem["UnitType"];

                if (rsLineItem["ShippingVolume"] != DBNull.Value)
                    oLI.ShippingVolume = Convert.ToSingle(rsLineItem["ShippingVolume"]);

                // The int is cast to the enum without a range check, as with ProductionStatus.
                if (rsLineItem["ConfigurationStatus"] != DBNull.Value)
                    oLI.ConfigurationStatus = (ConfigurationStatus)(int)rsLineItem["ConfigurationStatus"];

                // The null test uses "Warehouse" and the read uses "warehouse"; the reader's
                // case-insensitive fallback makes both refer to the same column.
                if (rsLineItem["Warehouse"] != DBNull.Value)
                    oLI.Warehouse = (string)rsLineItem["warehouse"];

                if (rsLineItem["Category1"] != DBNull.Value)
                    oLI.Category1 = (string)rsLineItem["Category1"];

                if (rsLineItem["CustomerListPrice"] != DBNull.Value)
                    oLI.CustomerListPrice = Convert.ToDouble(rsLineItem["CustomerListPrice"]);

                // The value passes through ToString and Single.Parse before being widened to
                // double, so it keeps only float precision. For example, 12.345 becomes
                // 12.345000267028809. Both steps use the current culture, which keeps the decimal
                // separator consistent between them.
                if (rsLineItem["CustomerDiscountableAmount"] != DBNull.Value)
                    oLI.CustomerDiscountableAmount = (double)(Single.Parse(rsLineItem["CustomerDiscountableAmount"].ToString()));

                if (rsLineItem["Category2"] != DBNull.Value)
                    oLI.Category2 = (string)rsLineItem["Category2"];

                if (rsLineItem["Category3"] != DBNull.Value)
                    oLI.Category3 = (string)rsLineItem["Category3"];

                if (rsLineItem["Category4"] != DBNull.Value)
                    oLI.Category4 = (string)rsLineItem["Category4"];

                if (rsLineItem["Category5"] != DBNull.Value)
                    oLI.Category5 = (string)rsLineItem["Category5"];

                // Convert.ToString is used, so IntegrationID reads correctly whether the column
                // holds text or a number.
                if (rsLineItem["IntegrationID"] != DBNull.Value)
                    oLI.IntegrationID = Convert.ToString(rsLineItem["IntegrationID"]);

                // Weight is narrowed to float with Convert.ToSingle.
                if (rsLineItem["Weight"] != DBNull.Value)
                    oLI.Weight = Convert.ToSingle(rsLineItem["Weight"]);

                if (rsLineItem["SendToManufacturing"] != DBNull.Value)
                    oLI.SendToManufacturing = Convert.ToBoolean(rsLineItem["SendToManufacturing"]);

                if (rsLineItem["ShippingMethodID"] != DBNull.Value)
                    oLI.ShippingMethodID = (Guid)rsLineItem["ShippingMethodID"];

                // The direct (double) unbox requires a SQL float column for DealerFreight,
                // DealerHandling and DealerMisc; a decimal or money column here would throw
                // InvalidCastException.
                if (rsLineItem["DealerFreight"] != DBNull.Value)
                    oLI.DealerFreight = (double)rsLineItem["DealerFreight"];

                if (rsLineItem["DealerHandling"] != DBNull.Value)
                    oLI.DealerHandling = (double)rsLineItem["DealerHandling"];

                if (rsLineItem["DealerMisc"] != DBNull.Value)
                    oLI.DealerMisc = (double)rsLineItem["DealerMisc"];

                // Integration data can arrive wrapped in an extra <integrationdata> layer, either
                // escaped or literal. The branches below reduce both forms to a single
                // <integrationdata> element, and the final test turns empty forms into "".
                if (rsLineItem["IntegrationData"] != DBNull.Value)
                {
                    oLI.IntegrationData = (string)rsLineItem["IntegrationData"];

                    // Escaped form: the outer element's text is escaped XML. LoadXml parses it and
                    // InnerText returns the unescaped text. For example,
                    // "<integrationdata>&lt;integrationdata&gt;&lt;a/&gt;&lt;/integrationdata&gt;</integrationdata>"
                    // becomes "<integrationdata><a/></integrationdata>". Malformed XML makes
                    // LoadXml throw XmlException, which is not caught here.
                    if (oLI.IntegrationData.StartsWith("<integrationdata>&lt;integrationdata&gt;"))
                    {
                        XmlDocument oDoc = new();
                        oDoc.LoadXml(oLI.IntegrationData);
                        oLI.IntegrationData = oDoc.DocumentElement.InnerText;
                        // If the unescaped text holds no <integrationdata> tag, it is wrapped in
                        // one, so the stored value always has that root element.
                        if (oLI.IntegrationData.IndexOf("<integrationdata>") == -1)
                            oLI.IntegrationData = "<integrationdata>" + oLI.IntegrationData + "</integrationdata>";

                    }
                    else if (oLI.IntegrationData.StartsWith("<integrationdata><integrationdata>"))
                    {
                        // Literal nested form: Replace removes every opening and closing
                        // integrationdata tag, not only the outer pair. For example,
                        // "<integrationdata><integrationdata><a/></integrationdata></integrationdata>"
                        // becomes "<a/>", and the test further down wraps it once again.
                        string sIntegData = oLI.IntegrationData;
                        sIntegData = sIntegData.Replace("<integrationdata>", "");
                        sIntegData = sIntegData.Replace("</integrationdata>", "");
                        oLI.IntegrationData = sIntegData;
                        // If the stripped text begins with an escaped tag, the escaped tags are
                        // turned into real ones and the result is parsed. InnerText of its root is
                        // then wrapped in exactly one <integrationdata> element, which unescapes
                        // any entities left inside.
                        if (oLI.IntegrationData.StartsWith("&lt;integrationdata&gt;"))
                        {
                            oLI.IntegrationData = oLI.IntegrationData.Replace("&lt;integrationdata&gt;", "<integrationdata>");
                            oLI.IntegrationData = oLI.IntegrationData.Replace("&lt;/integrationdata&gt;", "</integrationdata>");
                            XmlDocument oDoc = new();
                            oDoc.LoadXml(oLI.IntegrationData);
                            oLI.IntegrationData = "<integrationdata>" + oDoc.DocumentElement.InnerText + "</integrationdata>";
                        }
                        // Guarantees the single wrapping element after the stripping above removed
                        // all of them.
                        if (oLI.IntegrationData.IndexOf("<integrationdata>") == -1)
                            oLI.IntegrationData = "<integrationdata>" + oLI.IntegrationData + "</integrationdata>";

                    }

                    // Empty forms are cleared to "". The first test lowercases the value and needs
                    // the self-closing tag at a position above 0, so a value that is exactly
                    // "<integrationdata />" is caught by the second test instead. The third test
                    // clears a value left holding only the escaped opening tag.
                    if (oLI.IntegrationData.ToLower().IndexOf("<integrationdata />") > 0
                        || oLI.IntegrationData == "<integrationdata />"
                        || oLI.IntegrationData == "<integrationdata>&lt;integrationdata&gt;")
                        oLI.IntegrationData = "";
                }


                // These blocks set TwoStepMarkupPct and TwoStepMarkupAmt. Other markup
                // amounts are read elsewhere in this method.
                if (rsLineItem["TwoStepMarkupPct"] != DBNull.Value)
                    oLI.TwoStepMarkupPct = Convert.ToSingle(rsLineItem["TwoStepMarkupPct"]);

                // Narrowed to float with Convert.ToSingle, like TwoStepMarkupPct.
                if (rsLineItem["TwoStepMarkupAmt"] != DBNull.Value)
                    oLI.TwoStepMarkupAmt = Convert.ToSingle(rsLineItem["TwoStepMarkupAmt"]);

                if (rsLineItem["Tax1"] != DBNull.Value)
                    oLI.Tax1 = Convert.ToDouble(rsLineItem["Tax1"]);

                if (rsLineItem["Tax2"] != DBNull.Value)
                    oLI.Tax2 = Convert.ToDouble(rsLineItem["Tax2"]);

                // The value is unboxed as Decimal and then converted, so the column must be
                // decimal or money; a float column would throw InvalidCastException. MarkupAmt,
                // FreightCharge and the price columns below use the same pattern.
                if (rsLineItem["ManufacturerFreight"] != DBNull.Value)
                    oLI.ManufacturerFreight = (double)(Decimal)rsLineItem["ManufacturerFreight"];

                if (rsLineItem["Tax3"] != DBNull.Value)
                    oLI.Tax3 = Convert.ToDouble(rsLineItem["Tax3"]);

                if (rsLineItem["Tax4"] != DBNull.Value)
                    oLI.Tax4 = Convert.ToDouble(rsLineItem["Tax4"]);

                // FreightPct, LaborBucketAmt and LaborBucketPct are narrowed to float with
                // Convert.ToSingle.
                if (rsLineItem["FreightPct"] != DBNull.Value)
                    oLI.FreightPct = Convert.ToSingle(rsLineItem["FreightPct"]);

                if (rsLineItem["LaborBucketAmt"] != DBNull.Value)
                    oLI.LaborBucketAmt = Convert.ToSingle(rsLineItem["LaborBucketAmt"]);

                if (rsLineItem["LaborBucketPct"] != DBNull.Value)
                    oLI.LaborBucketPct = Convert.ToSingle(rsLineItem["LaborBucketPct"]);

                if (rsLineItem["LaborTaxable"] != DBNull.Value)
                    oLI.LaborTaxable = Convert.ToBoolean(rsLineItem["LaborTaxable"]);

                if (rsLineItem["FreightTaxable"] != DBNull.Value)
                    oLI.FreightTaxable = Convert.ToBoolean(rsLineItem["FreightTaxable"]);

                if (rsLineItem["CategoryCode"] != DBNull.Value)
                    oLI.CategoryCode = (string)rsLineItem["CategoryCode"];

                // The changes document is kept as plain text, without unpacking.
                if (rsLineItem["SpecialOrderChangesDocument"] != DBNull.Value)
                    oLI.SpecialOrderChangesDocument = (string)rsLineItem["SpecialOrderChangesDocument"];

                if (rsLineItem["SpecialOrderDate"] != DBNull.Value)
                    oLI.SpecialOrderDate = (DateTime)rsLineItem["SpecialOrderDate"];

                // The attachment bytes are assigned directly as the byte[] object returned by the
                // reader.
                if (rsLineItem["SpecialOrderAttachmentData"] != DBNull.Value)
                    oLI.SpecialOrderAttachmentData = (byte[])rsLineItem["SpecialOrderAttachmentData"];

                // The column SpecialOrderAttachmentFileName feeds the property spelled
                // SpecialOrderAttachementFileName.
                if (rsLineItem["SpecialOrderAttachmentFileName"] != DBNull.Value)
                    oLI.SpecialOrderAttachementFileName = (string)rsLineItem["SpecialOrderAttachmentFileName"];

                if (rsLineItem["SpecialOrderUnit"] != DBNull.Value)
                    oLI.SpecialOrderUnit = Convert.ToBoolean(rsLineItem["SpecialOrderUnit"]);

                if (rsLineItem["SpecialOrderOpened"] != DBNull.Value)
                    oLI.SpecialOrderOpened = Convert.ToBoolean(rsLineItem["SpecialOrderOpened"]);

                if (rsLineItem["SpecialOrderApproval"] != DBNull.Value)
                    oLI.SpecialOrderApproval = Convert.ToBoolean(rsLineItem["SpecialOrderApproval"]);

                if (rsLineItem["SpecialOrderChangesNotApproved"] != DBNull.Value)
                    oLI.SpecialOrderChangesNotApproved = (string)rsLineItem["SpecialOrderChangesNotApproved"];

                if (rsLineItem["SpecialUnitPricingSet"] != DBNull.Value)
                    oLI.SpecialUnitPricingSet = Convert.ToBoolean(rsLineItem["SpecialUnitPricingSet"]);

                // The compressed column wins: the plain text column is read only when
                // SpecialOrderBOMComp is null. If both are null, SpecialOrderBOM is left
                // unchanged.
                if (rsLineItem["SpecialOrderBOMComp"] != DBNull.Value)
                    oLI.SpecialOrderBOM = Zip.UnZipData((byte[])rsLineItem["SpecialOrderBOMComp"]);
                else if (rsLineItem["SpecialOrderBOM"] != DBNull.Value)
                    oLI.SpecialOrderBOM = (string)rsLineItem["SpecialOrderBOM"];

                // Same preference as the BOM: SpecialOrderRoutingComp is unpacked when present,
                // otherwise the plain SpecialOrderRouting text is used.
                if (rsLineItem["SpecialOrderRoutingComp"] != DBNull.Value)
                    oLI.SpecialOrderRouting = Zip.UnZipData((byte[])rsLineItem["SpecialOrderRoutingComp"]);
                else if (rsLineItem["SpecialOrderRouting"] != DBNull.Value)
                    oLI.SpecialOrderRouting = (string)rsLineItem["SpecialOrderRouting"];
                // Notes comes from the joined LineItemsNotes table and is DBNull when no notes row
                // exists, in which case LINotes is left unchanged. Stored notes are compressed
                // bytes, unpacked with Zip.UnZipData.
                if (rsLineItem["Notes"] != DBNull.Value)
                    oLI.LINotes = Zip.UnZipData((byte[])rsLineItem["Notes"]);
                if (rsLineItem["SpecialOrderIntegrationData"] != DBNull.Value)
                    oLI.SpecialOrderIntegrationData = (string)rsLineItem["SpecialOrderIntegrationData"];

                // The column named specialOrderStatus in the select list is read here by the
                // case-insensitive name lookup and cast to the enum without a range check.
                if (rsLineItem["SpecialOrderStatus"] != DBNull.Value)
                    oLI.specialOrderStatus = (SpecialOrderStatus)(int)rsLineItem["SpecialOrderStatus"];

                if (rsLineItem["SpecialOrderApprovalDate"] != DBNull.Value)
                    oLI.SpecialOrderApprovalDate = Convert.ToDateTime(rsLineItem["SpecialOrderApprovalDate"]);

                if (rsLineItem["SpecialOrderEmailSent"] != DBNull.Value)
                    oLI.SpecialOrderEmailSent = Convert.ToDateTime(rsLineItem["SpecialOrderEmailSent"]);

                if (rsLineItem["SpecialOrderExpireDate"] != DBNull.Value)
                    oLI.SpecialOrderExpireDate = Convert.ToDateTime(rsLineItem["SpecialOrderExpireDate"]);

                if (rsLineItem["SpecialOrderCanCopy"] != DBNull.Value)
                    oLI.SpecialOrderCanCopy = Convert.ToBoolean(rsLineItem["SpecialOrderCanCopy"]);

                // Unboxed directly to Int32, so the column must be a SQL int.
                if (rsLineItem["SpecialOrderStatusID"] != DBNull.Value)
                    oLI.SpecialOrderStatusID = (Int32)rsLineItem["SpecialOrderStatusID"];

                if (rsLineItem["SpecialOrderProcessComplete"] != DBNull.Value)
                    oLI.SpecialOrderProcessComplete = Convert.ToBoolean(rsLineItem["SpecialOrderProcessComplete"]);

                //Creating ExtraField
                // This routine is used to read in the Extra Fields into the line items



                for (int j = 1; j <= 12; j++)
                {
                    // Field1 through Field12 are all in the select. The list is handed to oLI by
                    // reference.
                    if (rsLineItem["field" + j] != DBNull.Value)
                        vCF = (string)rsLineItem["field" + j];
                    else
                        vCF = "";
                    // DBNull becomes "", so every row appends exactly twelve entries in
                    // Field1..Field12 order. For example, if Field3 is null, entry index 2 is "".
                    vExtraFields.Add(vCF);
                }
                // Assigned after all twelve entries for this row have been appended.
                oLI.ExtraFields = vExtraFields;

                if (rsLineItem["ConfiguratorID"] != DBNull.Value)
                    oLI.ConfiguratorID = (Guid)rsLineItem["ConfiguratorID"];

                // The boxed value is unboxed straight to the enum. This succeeds only when the
                // column's .NET type matches the enum's underlying integral type exactly; for
                // example, a smallint column with an int-based enum throws InvalidCastException.
                if (rsLineItem["ConfiguratorType"] != DBNull.Value)
                    oLI.ConfiguratorType = (ConfiguratorTypes)rsLineItem["ConfiguratorType"];

                //Loading ExtraData
                if (rsLineItem["ExtraData"] != DBNull.Value)
                    oLI.ExtraData = (string)rsLineItem["ExtraData"];




                // MarkupPct is unboxed directly as double, so it needs a SQL float column, while
                // MarkupAmt on the next check is unboxed as Decimal.
                if (rsLineItem["MarkupPct"] != DBNull.Value)
                    oLI.MarkupPct = (double)rsLineItem["MarkupPct"];

                if (rsLineItem["MarkupAmt"] != DBNull.Value)
                    oLI.MarkupAmt = (double)(Decimal)rsLineItem["MarkupAmt"];

                if (rsLineItem["DealerMarkupPct"] != DBNull.Value)
                    oLI.DealerMarkupPct = Convert.ToDouble(rsLineItem["DealerMarkupPct"]);

                if (rsLineItem["DealerMarkupAmt"] != DBNull.Value)
                    oLI.DealerMarkupAmt = Convert.ToDouble(rsLineItem["DealerMarkupAmt"]);

                if (rsLineItem["FreightCharge"] != DBNull.Value)
                    oLI.FreightCharge = (double)(Decimal)rsLineItem["FreightCharge"];

                if (rsLineItem["ListPrice"] != DBNull.Value)
                    oLI.ListPrice = (double)(Decimal)rsLineItem["ListPrice"];

                if (rsLineItem["OriginalListPrice"] != DBNull.Value)
                    oLI.OriginalListPrice = Convert.ToDouble(rsLineItem["OriginalListPrice"]);

                if (rsLineItem["OriginalDealerPrice"] != DBNull.Value)
                    oLI.OriginalDealerPrice = Convert.ToDouble(rsLineItem["OriginalDealerPrice"]);

                if (rsLineItem["OverriddenDealerPrice"] != DBNull.Value)
                    oLI.OverriddenDealerPrice = Convert.ToDouble(rsLineItem["OverriddenDealerPrice"]);

                if (rsLineItem["ApplyDiscToOverriddenDealerPrice"] != DBNull.Value)
                    oLI.ApplyDiscToOverriddenDealerPrice = Convert.ToBoolean(rsLineItem["ApplyDiscToOverriddenDealerPrice"]);

                if (rsLineItem["OriginalManufacturerPrice"] != DBNull.Value)
                    oLI.OriginalManufacturerPrice = Convert.ToDouble(rsLineItem["OriginalManufacturerPrice"]);

                // DealerPrice through ManufacturerPrice are all unboxed as Decimal and then
                // converted to double.
                if (rsLineItem["DealerPrice"] != DBNull.Value)
                    oLI.DealerPrice = (double)(Decimal)rsLineItem["DealerPrice"];

                if (rsLineItem["DealerExtendedPrice"] != DBNull.Value)
                    oLI.DealerExtendedPrice = (double)(Decimal)rsLineItem["DealerExtendedPrice"];

                if (rsLineItem["TwoStepPrice"] != DBNull.Value)
                    oLI.TwoStepPrice = (double)(Decimal)rsLineItem["TwoStepPrice"];

                if (rsLineItem["TwoStepExtendedPrice"] != DBNull.Value)
                    oLI.TwoStepExtendedPrice = (double)(Decimal)rsLineItem["TwoStepExtendedPrice"];

                if (rsLineItem["CustomerExtendedPrice"] != DBNull.Value)
                    oLI.CustomerExtendedPrice = (double)(Decimal)rsLineItem["CustomerExtendedPrice"];

                if (rsLineItem["CustomerPrice"] != DBNull.Value)
                    oLI.CustomerPrice = (double)(Decimal)rsLineItem["CustomerPrice"];

                if (rsLineItem["ManufacturerExtendedPrice"] != DBNull.Value)
                    oLI.ManufacturerExtendedPrice = (double)(Decimal)rsLineItem["ManufacturerExtendedPrice"];

                if (rsLineItem["ManufacturerPrice"] != DBNull.Value)
                    oLI.ManufacturerPrice = (double)(Decimal)rsLineItem["ManufacturerPrice"];

                if (rsLineItem["ManufacturerCost"] != DBNull.Value)
                    oLI.ManufacturerCost = Convert.ToDouble(rsLineItem["ManufacturerCost"]);

                if (rsLineItem["ManufacturerExtendedCost"] != DBNull.Value)
                    oLI.ManufacturerExtendedCost = Convert.ToDouble(rsLineItem["ManufacturerExtendedCost"]);

                // PurchasingStatus and ManufacturingStatus stay plain ints rather than being cast
                // to enums, and they must be SQL int columns.
                if (rsLineItem["PurchasingStatus"] != DBNull.Value)
                    oLI.PurchasingStatus = (int)rsLineItem["PurchasingStatus"];

                if (rsLineItem["ManufacturingStatus"] != DBNull.Value)
                    oLI.ManufacturingStatus = (int)rsLineItem["ManufacturingStatus"];

                // The date columns from here on use Convert.ToDateTime, which also accepts a
                // string the current culture can parse.
                if (rsLineItem["ExpectedReleaseToManufacturingDate"] != DBNull.Value)
                    oLI.ExpectedReleaseToManufacturingDate = Convert.ToDateTime(rsLineItem["ExpectedReleaseToManufacturingDate"]);

                if (rsLineItem["ReleasedToManufacturingDate"] != DBNull.Value)
                    oLI.ReleasedToManufacturingDate = Convert.ToDateTime(rsLineItem["ReleasedToManufacturingDate"]);

                if (rsLineItem["StartByDate"] != DBNull.Value)
                    oLI.StartByDate = Convert.ToDateTime(rsLineItem["StartByDate"]);

                if (rsLineItem["ExpectedPurchaseDate"] != DBNull.Value)
                    oLI.ExpectedPurchaseDate = Convert.ToDateTime(rsLineItem["ExpectedPurchaseDate"]);

                if (rsLineItem["ShipDate"] != DBNull.Value)
                    oLI.ShipDate = Convert.ToDateTime(rsLineItem["ShipDate"]);

                if (rsLineItem["DateInvoiced"] != DBNull.Value)
                    oLI.DateInvoiced = Convert.ToDateTime(rsLineItem["DateInvoiced"]);

                if (rsLineItem["DateShipped"] != DBNull.Value)
                    oLI.DateShipped = Convert.ToDateTime(rsLineItem["DateShipped"]);

                if (rsLineItem["LastModified"] != DBNull.Value)
                    oLI.LastModified = Convert.ToDateTime(rsLineItem["LastModified"]);

                if (rsLineItem["OrderDate"] != DBNull.Value)
                    oLI.OrderDate = Convert.ToDateTime(rsLineItem["OrderDate"]);

                if (rsLineItem["LastRevisionDate"] != DBNull.Value)
                    oLI.LastRevisionDate = Convert.ToDateTime(rsLineItem["LastRevisionDate"]);


                if (rsLineItem["IsPKGenerated"] != DBNull.Value)
                    oLI.IsPKGenerated = Convert.ToBoolean(rsLineItem["IsPKGenerated"]);

                // Convert.ToInt32 accepts tinyint, smallint, int, or a bigint that fits, for
                // CustomLineType, PartNumber and ProductTypeID.
                if (rsLineItem["CustomLineType"] != DBNull.Value)
                    oLI.CustomLineType = Convert.ToInt32(rsLineItem["CustomLineType"]);

                if (rsLineItem["PartNumber"] != DBNull.Value)
                    oLI.PartNumber = Convert.ToInt32(rsLineItem["PartNumber"]);

                if (rsLineItem["ProductTypeID"] != DBNull.Value)
                    oLI.ProductTypeID = Convert.ToInt32(rsLineItem["ProductTypeID"]);

                if (rsLineItem["PONumber"] != DBNull.Value)
                    oLI.PONumber = (string)rsLineItem["PONumber"];

                if (rsLineItem["ProjectName"] != DBNull.Value)
                    oLI.ProjectName = (string)rsLineItem["ProjectName"];


                if (rsLineItem["CPRNumber"] != DBNull.Value)
                    oLI.CPRNumber = (string)rsLineItem["CPRNumber"];

                // A direct DateTime unbox, so CustomerDeliveryDate must be a date or datetime
                // column.
                if (rsLineItem["CustomerDeliveryDate"] != DBNull.Value)
                    oLI.CustomerDeliveryDate = (DateTime)rsLineItem["CustomerDeliveryDate"];


                if (rsLineItem["OSMCount"] != DBNull.Value)
                    oLI.OSMCount = Convert.ToInt32(rsLineItem["OSMCount"]);

                // Convert.ToInt32 is followed by an unchecked enum cast, so any integer type is
                // accepted and undefined values are kept.
                if (rsLineItem["Installable"] != DBNull.Value)
                    oLI.Installable = (Installable)Convert.ToInt32(rsLineItem["Installable"]);

                if (rsLineItem["InstallationCharge"] != DBNull.Value)
                    oLI.InstallationCharge = Convert.ToDouble(rsLineItem["InstallationCharge"]);

                if (rsLineItem["IsDoor"] != DBNull.Value)
                    oLI.IsDoor = Convert.ToBoolean(rsLineItem["IsDoor"]);

                if (rsLineItem["IsScreen"] != DBNull.Value)
                    oLI.IsScreen = Convert.ToBoolean(rsLineItem["IsScreen"]);

                // Same tolerant conversion to an enum as Installable.
                if (rsLineItem["DelayedReleaseStatus"] != DBNull.Value)
                    oLI.DelayedReleaseStatus = (DelayedReleaseStatus)Convert.ToInt32(rsLineItem["DelayedReleaseStatus"]);

                // The PriceAdjustmentPct column feeds PriceAdjustmentFactor unchanged, through
                // ToString and float.Parse in the current culture; for example, 15 stays 15, with
                // no division by 100.
                if (rsLineItem["PriceAdjustmentPct"] != DBNull.Value)
                    oLI.PriceAdjustmentFactor = float.Parse(rsLineItem["PriceAdjustmentPct"].ToString());

                // PriceChangeType is a Guid, so the column must be a uniqueidentifier.
                if (rsLineItem["PriceChangeType"] != DBNull.Value)
                    oLI.PriceChangeType = (System.Guid)rsLineItem["PriceChangeType"];

                // AssemblyType is converted with Convert.ToInt32 and then cast to AssemblyTypes
                // without validation.
                if (rsLineItem["AssemblyType"] != DBNull.Value)
                    oLI.AssemblyType = (AssemblyTypes)Convert.ToInt32(rsLineItem["AssemblyType"]);

                if (rsLineItem["PurchaseDate"] != DBNull.Value)
                    oLI.PurchaseDate = Convert.ToDateTime(rsLineItem["PurchaseDate"]);

                // This is one of the few columns whose null case also writes a value: a null
                // MarginPreferencesSet sets the property to true, rather than leaving it
                // unchanged.
                if (rsLineItem["MarginPreferencesSet"] != DBNull.Value)
                    oLI.MarginPreferencesSet = Convert.ToBoolean(rsLineItem["MarginPreferencesSet"]);
                else
                    oLI.MarginPreferencesSet = true;


                //Insert If Image Data Found
                if (rsLineItem["UnitDrawingImage"] != DBNull.Value)
                {
                    // The image column holds compressed bytes; Zip.UnZipDataByte returns the raw
                    // image bytes, which are then copied into a new MemoryStream.
                    vData = Zip.UnZipDataByte((byte[])rsLineItem["UnitDrawingImage"]);
                    s = new MemoryStream();
                    s.Write(vData, 0, vData.Length);
                    // The MemoryStream is not disposed here; GDI+ needs the source stream kept
                    // open for as long as the Bitmap built from it is in use.
                    oLI.SetImage(new Bitmap(s));
                }

                //If UnitDrawingComp And UnitDrawing found
                if (rsLineItem["UnitDrawingComp"] == DBNull.Value && rsLineItem["UnitDrawing"] == DBNull.Value)
                    bLoadUnitDrawing = true;
                else if (rsLineItem["UnitDrawingComp"] != DBNull.Value)
                {
                    // The compressed bytes are assigned as stored, without unpacking.
                    oLI.SerializedDrawingPrimesNative = (byte[])rsLineItem["UnitDrawingComp"];
                }
                else if (rsLineItem["UnitDrawing"] != DBNull.Value)
                {
                    // Convert.FromBase64String throws FormatException on text that is not valid
                    // base64.
                    vData = Convert.FromBase64String((string)rsLineItem["UnitDrawing"]);
                    s = new MemoryStream();
                    s.Write(vData, 0, vData.Length);
                    // The stream is handed over with its position at the end of the bytes just
                    // written.
                    oLI.SerializedDrawingPrimes = s;
                }



                //Check for SpecialUnitDrawingComp And SpecialUnitDrawing

                if (rsLineItem["SpecialUnitDrawingComp"] != DBNull.Value)
                {
                    // Special unit drawings follow the same preference, compressed bytes first and
                    // then base64 text, but have no hash-based load; if both columns are null, the
                    // property is left unchanged.
                    oLI.SpecialUnitDrawingNative = (byte[])rsLineItem["SpecialUnitDrawingComp"];
                }
                else if (rsLineItem["SpecialUnitDrawing"] != DBNull.Value)
                {
                    // Decoded and wrapped in a MemoryStream, the same way as the plain unit
                    // drawing.
                    vData = Convert.FromBase64String((string)rsLineItem["SpecialUnitDrawing"]);
                    s = new MemoryStream();
                    s.Write(vData, 0, vData.Length);
                    oLI.SpecialUnitDrawing = s;
                }


                // SpecialUnitDrawingSet is read separately from whether a special drawing column
                // held data.
                if (rsLineItem["SpecialUnitDrawingSet"] != DBNull.Value)
                    oLI.SpecialUnitDrawingSet = Convert.ToBoolean(rsLineItem["SpecialUnitDrawingSet"]);

                if (rsLineItem["OverrideDealerPrice"] != DBNull.Value)
                    oLI.OverrideDealerPrice = Convert.ToBoolean(rsLineItem["OverrideDealerPrice"]);

                if (rsLineItem["OverrideDealerDiscount"] != DBNull.Value)
                    oLI.OverrideDealerDiscount = Convert.ToBoolean(rsLineItem["OverrideDealerDiscount"]);

                if (rsLineItem["OverrideCustomerPrice"] != DBNull.Value)
                    oLI.OverrideCustomerPrice = Convert.ToBoolean(rsLineItem["OverrideCustomerPrice"]);

                if (rsLineItem["ZeroPrice"] != DBNull.Value)
                    oLI.ZeroPrice = Convert.ToBoolean(rsLineItem["ZeroPrice"]);

                // DPPositive and DPNegative are narrowed to float with Convert.ToSingle.
                if (rsLineItem["DPPositive"] != DBNull.Value)
                    oLI.DPPositive = Convert.ToSingle(rsLineItem["DPPositive"]);

                if (rsLineItem["DPNegative"] != DBNull.Value)
                    oLI.DPNegative = Convert.ToSingle(rsLineItem["DPNegative"]);

                if (rsLineItem["Deleted"] != DBNull.Value)
                    oLI.Deleted = Convert.ToBoolean(rsLineItem["Deleted"]);

                // JambDepth goes through ToString and Single.Parse in the current culture, like
                // CustomerDiscountableAmount; the rough-opening sizes and MaximumQty use the same
                // route.
                if (rsLineItem["JambDepth"] != DBNull.Value)
                    oLI.JambDepth = Single.Parse(rsLineItem["JambDepth"].ToString());

                // Read with ToString, so any column type is turned into text.
                if (rsLineItem["JambDepthText"] != DBNull.Value)
                    oLI.JambDepthText = rsLineItem["JambDepthText"].ToString();

                if (rsLineItem["PKGeneratedLineID"] != DBNull.Value)
                    oLI.PKGeneratedLineID = (string)rsLineItem["PKGeneratedLineID"];

                if (rsLineItem["ManufacturingBranchID"] != DBNull.Value)
                    oLI.ManufacturingBranchID = (Guid)rsLineItem["ManufacturingBranchID"];

                if (rsLineItem["ShippingBranchID"] != DBNull.Value)
                    oLI.ShippingBranchID = (Guid)rsLineItem["ShippingBranchID"];

                // The column Taxable feeds CustomerIsTaxable; further down, TaxableLocked feeds
                // CustomerTaxableLocked and DealerTaxable feeds DealerIsTaxable.
                if (rsLineItem["Taxable"] != DBNull.Value)
                    oLI.CustomerIsTaxable = System.Convert.ToBoolean(rsLineItem["Taxable"]);

                if (rsLineItem["Discountable"] != DBNull.Value)
                    oLI.Discountable = System.Convert.ToBoolean(rsLineItem["Discountable"]);

                if (rsLineItem["Commissionable"] != DBNull.Value)
                    oLI.Commissionable = System.Convert.ToBoolean(rsLineItem["Commissionable"]);

                if (rsLineItem["PreFinished"] != DBNull.Value)
                    oLI.PreFinished = System.Convert.ToBoolean(rsLineItem["PreFinished"]);

                // Parsed from text to float, so the value keeps about seven significant digits.
                if (rsLineItem["RoughOpeningWidth"] != DBNull.Value)
                    oLI.RoughOpeningWidth = Single.Parse(rsLineItem["RoughOpeningWidth"].ToString());

                if (rsLineItem["RoughOpeningHeight"] != DBNull.Value)
                    oLI.RoughOpeningHeight = Single.Parse(rsLineItem["RoughOpeningHeight"].ToString());

                if (rsLineItem["CreatedByInternalUser"] != DBNull.Value)
                    oLI.CreatedByInternalUser = System.Convert.ToBoolean(rsLineItem["CreatedByInternalUser"]);

                if (rsLineItem["IsManagedAccessory"] != DBNull.Value)
                    oLI.IsManagedAccessory = System.Convert.ToBoolean(rsLineItem["IsManagedAccessory"]);

                // ManagedAccessoryCode is the single code column; the full list of codes comes
                // from the accessory tables after the loop.
                if (rsLineItem["ManagedAccessoryCode"] != DBNull.Value)
                    oLI.ManagedAccessoryCode = rsLineItem["ManagedAccessoryCode"].ToString();

                if (rsLineItem["MaximumQty"] != DBNull.Value)
                    oLI.MaximumQty = Single.Parse(rsLineItem["MaximumQty"].ToString());

                // PKNotes is read as text with ToString, unlike the compressed Notes column.
                if (rsLineItem["PKNotes"] != DBNull.Value)
                    oLI.PKNotes = rsLineItem["PKNotes"].ToString();

                if (rsLineItem["DealerTaxable"] != DBNull.Value)
                    oLI.DealerIsTaxable = System.Convert.ToBoolean(rsLineItem["DealerTaxable"]);

                if (rsLineItem["DealerTaxableLocked"] != DBNull.Value)
                    oLI.DealerTaxableLocked = System.Convert.ToBoolean(rsLineItem["DealerTaxableLocked"]);


                if (rsLineItem["TaxableLocked"] != DBNull.Value)
                    oLI.CustomerTaxableLocked = System.Convert.ToBoolean(rsLineItem["TaxableLocked"]);

                if (rsLineItem["CanHaveServiceCharge"] != DBNull.Value)
                    oLI.CanHaveServiceCharge = System.Convert.ToBoolean(rsLineItem["CanHaveServiceCharge"]);

                // The BackorderTiny column feeds the Backordered property through
                // Convert.ToBoolean.
                if (rsLineItem["BackorderTiny"] != DBNull.Value)
                    oLI.Backordered = System.Convert.ToBoolean(rsLineItem["BackorderTiny"]);

                // ReasonCode and ResponsibilityCode become ints through Convert.ToInt32.
                if (rsLineItem["ReasonCode"] != DBNull.Value)
                    oLI.ReasonCode = System.Convert.ToInt32(rsLineItem["ReasonCode"]);

                if (rsLineItem["ResponsibilityCode"] != DBNull.Value)
                    oLI.ResponsibilityCode = System.Convert.ToInt32(rsLineItem["ResponsibilityCode"]);

                // The four Ref* columns are read with ToString, so numeric columns become their
                // text form.
                if (rsLineItem["RefOrderNum"] != DBNull.Value)
                    oLI.RefOrderNum = rsLineItem["RefOrderNum"].ToString();

                if (rsLineItem["RefSpacerNum"] != DBNull.Value)
                    oLI.RefSpacerNum = rsLineItem["RefSpacerNum"].ToString();

                if (rsLineItem["RefItemNum"] != DBNull.Value)
                    oLI.RefItemNum = rsLineItem["RefItemNum"].ToString();

                if (rsLineItem["RefSequenceNum"] != DBNull.Value)
                    oLI.RefSequenceNum = rsLineItem["RefSequenceNum"].ToString();

                // ReasonCodeDate is unboxed directly to DateTime.
                if (rsLineItem["ReasonCodeDate"] != DBNull.Value)
                    oLI.ReasonCodeDate = (DateTime)rsLineItem["ReasonCodeDate"];

                if (rsLineItem["GLCode"] != DBNull.Value)
                    oLI.GLCode = rsLineItem["GLCode"].ToString();

                if (rsLineItem["RestockPct"] != DBNull.Value)
                    oLI.RestockPct = Convert.ToDouble(rsLineItem["RestockPct"].ToString());

                // SourceLineItem must be a uniqueidentifier column.
                if (rsLineItem["SourceLineItem"] != DBNull.Value)
                    oLI.SourceLineItem = (Guid)rsLineItem["SourceLineItem"];

                // BackorderSource is read from the select list.
                if (rsLineItem["BackorderSource"] != DBNull.Value)
                {
                    oLI.BackorderSource = (Guid)rsLineItem["BackorderSource"];
                }

                // The value is read once into a local, so the null test and the int unbox share a
                // single indexer lookup; the column must be a SQL int.
                object oClientSKU = rsLineItem["ClientSKUID"];

                if (oClientSKU != DBNull.Value)
                    oLI.ClientSKUID = (int)oClientSKU;

                // Same single-lookup pattern as ClientSKUID, with an int unbox.
                object oClientSKUVersion = rsLineItem["ClientSKUVersion"];
                if (oClientSKUVersion != DBNull.Value)
                    oLI.ClientSKUVersion = (int)oClientSKUVersion;

                if (rsLineItem["CustomTextField1"] != DBNull.Value)
                    oLI.CustomTextField1 = (string)rsLineItem["CustomTextField1"];

                if (rsLineItem["ManufacturingNotRequired"] != DBNull.Value)
                    oLI.ManufacturingNotRequired = Convert.ToBoolean(rsLineItem["ManufacturingNotRequired"]);

                // The PKCustomSetupCharge column feeds HasPKCustomSetupCharge.
                if (rsLineItem["PKCustomSetupCharge"] != DBNull.Value)
                    oLI.HasPKCustomSetupCharge = Convert.ToBoolean(rsLineItem["PKCustomSetupCharge"]);

                if (rsLineItem["UseLinealFeet"] != DBNull.Value)
                    oLI.UseLinealFeet = Convert.ToBoolean(rsLineItem["UseLinealFeet"]);

                // A null UserContext falls back to UserContexts.Internal instead of leaving the
                // property unchanged; non-null values are converted to int and cast without
                // validation.
                if (rsLineItem["UserContext"] != DBNull.Value)
                    oLI.UserContext = (UserContexts)Convert.ToInt32(rsLineItem["UserContext"]);
                else
                    oLI.UserContext = UserContexts.Internal;

                // LockType is converted to int and cast to LineItemLockType; a null leaves it
                // unchanged.
                if (rsLineItem["LockType"] != DBNull.Value)
                    oLI.LockType = (LineItemLockType)Convert.ToInt32(rsLineItem["LockType"]);



                if (rsLineItem["ProductCodeLocked"] != DBNull.Value)
                    oLI.ProductCodeLocked = Convert.ToBoolean(rsLineItem["ProductCodeLocked"]);

                if (rsLineItem["HiddenLine"] != DBNull.Value)
                    oLI.HiddenLine = Convert.ToBoolean(rsLineItem["HiddenLine"]);

                if (rsLineItem["IndependentCustomerPrice"] != DBNull.Value)
                    oLI.IndependentCustomerPrice = Convert.ToBoolean(rsLineItem["IndependentCustomerPrice"]);

                // The four tax code ids are converted with Convert.ToInt32; each null column
                // leaves its property unchanged.
                if (rsLineItem["Tax1ClientsTaxCodeID"] != DBNull.Value)
                    oLI.Tax1ClientsTaxCodeID = Convert.ToInt32(rsLineItem["Tax1ClientsTaxCodeID"]);

                if (rsLineItem["Tax2ClientsTaxCodeID"] != DBNull.Value)
                    oLI.Tax2ClientsTaxCodeID = Convert.ToInt32(rsLineItem["Tax2ClientsTaxCodeID"]);

                if (rsLineItem["Tax3ClientsTaxCodeID"] != DBNull.Value)
                    oLI.Tax3ClientsTaxCodeID = Convert.ToInt32(rsLineItem["Tax3ClientsTaxCodeID"]);

                if (rsLineItem["Tax4ClientsTaxCodeID"] != DBNull.Value)
                    oLI.Tax4ClientsTaxCodeID = Convert.ToInt32(rsLineItem["Tax4ClientsTaxCodeID"]);

                // The PrintSupp column feeds PrintSuppressFlag.
                if (rsLineItem["PrintSupp"] != DBNull.Value)
                    oLI.PrintSuppressFlag = Convert.ToBoolean(rsLineItem["PrintSupp"]);

                // Convert.ToInt64 accepts int or bigint. The value is kept in a local and is used
                // only by the price-mod loaders after the loop.
                if (rsLineItem["LineItemIDInt"] != DBNull.Value)
                    LI_IDI = Convert.ToInt64(rsLineItem["LineItemIDInt"]);
            }
            // The reader must be closed before any follow-up query runs on pplusConn, because an
            // open reader blocks other commands on that connection.
            rsLineItem.Close();
            // When no row was read, none of the collections below are touched, so oLI keeps its
            // previous discounts, modifiers and drawing.
            if (bHascolumns)
            {
                // With SkipLoadingUnitDrawings set, a line item whose drawing columns were both
                // null is left with no serialized drawing.
                if (!loadingOptions.SkipLoadingUnitDrawings)
                {
                    //Deferred unitdrawing Loading
                    if (bLoadUnitDrawing && !String.IsNullOrEmpty(oLI.UnitDrawingHashCode))
                        oLI.SerializedDrawingPrimesNative = RemoteDataAccessSQLStatic.LoadUnitDrawingHash(oLI.UnitDrawingHashCode, oLI.UnitDrawingHashCheckDigit,
                            pplusConn, CommandTimeOut);
                }

                //Loading Line Item Discount

                if ((LineItemTablesInUse & LineItemTables.LineItemDiscounts) == 0)
                    oLI.Discounts = new NameValue.clsNameValueVisibleList();
                else
                    oLI.Discounts = LoadLineItemDiscounts(oLI.LineItemID, pplusConn);

                // PricingModifiers is loaded without any LineItemTables test. The integer id is
                // passed only once the optional schema-version-2 conversion has completed;
                // otherwise null is passed and the loader receives only the Guid-style LineItemID.
                oLI.PricingModifiers = LoadLineItemPriceMods(oLI.LineItemID, pplusConn, HasDeferredConversionCompleted(DeferredConversion.LineItemTableSchemaVersion2Optional) ? LI_IDI : null);
       

                // Discount codes follow the same pattern, with an empty DiscountCodeList when the
                // table is not in use.
                if ((LineItemTablesInUse & LineItemTables.LineItemDiscountCodes) == 0)
                    oLI.DiscountCodes = new NameValue.DiscountCodeList();
                else
                    oLI.DiscountCodes = LoadLineItemDiscountCodes(oLI.LineItemID, pplusConn);

                if ((LineItemTablesInUse & LineItemTables.LineItemCustomerPriceMods) == 0)
                    oLI.PricingModifiersCustomer = new NameValue.clsNameValueVisibleList();
                else
                    oLI.PricingModifiersCustomer = LoadLineItemCustomerPriceMods(oLI.LineItemID, pplusConn, HasDeferredConversionCompleted(DeferredConversion.LineItemTableSchemaVersion2Required) ? LI_IDI : null);


                //LineItem Managed Accessory
                if ((LineItemTablesInUse & LineItemTables.LineItemAccessoryManagement) == 0)
                {
                    // When the accessory table is not in use, both the code list and the
                    // information list are reset to empty; otherwise the loader fills oLI itself
                    // instead of returning a value.
                    oLI.ManagedAccessoryCodeList = new List<string>();
                    oLI.ManagedAccessoryInformationList = new LineItemManagedAccessoryInformationList();
                }
                else
                    LoadLineItemManagedAccessoriesInformation(oLI, pplusConn);

                //Loading cost mods
                if ((LineItemTablesInUse & LineItemTables.LineItemCostMods) == 0)
                    oLI.CostMods = new NameValue.clsNameValueVisibleList();
                else
                    oLI.CostMods = LoadLineItemCostMods(oLI.LineItemID, pplusConn);

            }

        }
        #endregion
    }
}
