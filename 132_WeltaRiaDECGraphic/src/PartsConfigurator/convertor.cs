/*
 * Converts one catalog part into a new quote line item master holding exactly one line item,
 * filling its identity, description, quantities, images, configurator identity, date windows,
 * discounts and prices. The constructor stores the data access, the minor line number, the
 * configurator and version IDs, the product-knowledge version, the image folder and the app
 * configuration, and every conversion reuses them. ConvertPartToLIM first gets a list price,
 * either from the programming-points hook or from the part itself. It then gets a discounted price
 * through ApplyPartDiscount, unless the configuration uses additional charges, and hands both
 * prices to FillLineItemPrice and SetLineItemPrice, which write the rounded prices. In
 * additional-charges mode it also attaches a stock-unit DXF drawing and a unit configuration
 * unpacked from a password-protected zip PPX file, and at the end the programming-points hook may
 * adjust the finished line.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Windows;
using System.IO;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.PartsConfigurator;
using ZALDETIA.PartsConfigurator.Data;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Hashing;
using ZALDETIA.CommonLibrary.Quotation;
using DorroTo.RenderControl.Primes;
using DorroTo.RenderControl.DrawDXF;
using WeltaRia.ProgrammingPoints;
using System.Collections.Generic;
using ZALDETIA.ApplicationObject;

namespace WeltaRia.DecGraphic.PartsConfigurator
{
    public partial class Convertor
    {
        #region Variables

        /// <summary>
        /// Password that GetUnitConfigFromPPX uses to unzip PPX files.
        /// </summary>
        private const string cPassword = "<zip-password>";
        private IDataAccess m_oDA;
        /// <summary>
        /// Every line item created by this instance gets this same number; nothing in this class
        /// changes it.
        /// </summary>
        private int m_iNextMinorLineNumber;
        private Guid m_gConfiguratorID;
        private Guid m_gVersionID;
        /// <summary>
        /// Product-knowledge version for non-configurable parts; values below 1 are written as 1.
        /// </summary>
        private int m_iPKVersion;
        /// <summary>
        /// Base image folder; it must end with a path separator, because file names and relative
        /// brand folders are appended to it directly.
        /// </summary>
        private string m_sImagesPath;
        private PartsAppConfig m_AppConfig;

        #endregion

        #region Construction

        public Convertor(IDataAccess DA, int NextMinorLineNumber, Guid ConfiguratorID, Guid VersionID, int PKVersion, string ImagesPath,
            PartsAppConfig AppConfig)
        {
            m_iNextMinorLineNumber = NextMinorLineNumber;
            m_oDA = DA;
            m_gConfiguratorID = ConfiguratorID;
            m_gVersionID = VersionID;
            m_iPKVersion = PKVersion;
            m_sImagesPath = ImagesPath;
            m_AppConfig = AppConfig;
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// Builds a fresh master and line; the old master is only read, to carry over the line ID,
        /// notes, room, images and an overridden dealer price. Quote is passed by ref and forwarded
        /// to the discount and programming-points calls.
        /// </summary>
        public clsLineItemMaster ConvertPartToLIM(Part part, int BaseNumber, clsLineItemMaster oOldLIM
            , bool bKeepOverRidePricing, bool copyLI, ref clsQuotation Quote, 
            int Quantity, clsApplicationObject applicationObject, AProgrammingPoints programmingPoints)
        {
            // The client is used only to build the programming-points view of the part.
            ClientInfo DAClient = m_oDA.GetClient(0);//As of now this is single threaded so whatever data is associated over here is the only data that our dealer's client has

            clsLineItem oOldLI = null;
            // Only the first line item of the old master is consulted; a null or empty old master
            // is handled like a brand-new part.
            if (oOldLIM != null && oOldLIM.LineItems.Count > 0)
            {
                oOldLI = (clsLineItem)oOldLIM.LineItems[0];
            }
            //Declare new LIM
            clsLineItemMaster oLIM = new clsLineItemMaster(BaseNumber);
            //Declare new LI and add it to LIM
            clsLineItem oLI = new clsLineItem();
            oLI.LineItemOrder = 1;
            oLI.Number = m_iNextMinorLineNumber;
            // ID rules: with no old line, or when copying, the line gets a new GUID; when editing
            // without copying, it keeps the old line's ID. Notes are carried over in both old-line
            // cases.
            if (oOldLI == null)
            {
                oLI.LineItemID = Guid.NewGuid();
            }
            else
            {
                if (copyLI)
                {
                    oLI.LineItemID = Guid.NewGuid();
                }
                else
                {
                    oLI.LineItemID = oOldLI.LineItemID;
                }
                oLI.LINotes = oOldLI.LINotes;
            }
            // The line is attached before its fields are filled; the later writes go to the same
            // object.
            oLIM.AddLineItem(oLI);
            //Fill line item stuff
            oLI.ProductCode = part.PartNumber;
            // Programming-point parts get part number -1 instead of a catalog part ID.
            if (part.PartType == PartType.ProgrammingPointPart)
            {
                oLI.PartNumber = -1;
            }
            else
            {
                oLI.PartNumber = part.PartID;
            }
            oLI.ExtraFields[0] = part.UnitOfMeasure;
            //if it allows cut length we need to retain the cut length so we can reset it later
            //because settings PartUnitOfMeasureSource to quote causes an indirect set of the
            //cut length to 0
            if (part.AllowsCutLength)
            {
                oLI.LineItemQuantity = part.CutLength;
                oLIM.PartUnitOfMeasureSource = PartUnitOfMeasureSource.Quote;
            }
            else
            {
                oLIM.PartUnitOfMeasureSource = PartUnitOfMeasureSource.List;
            }
            // A negative lead time on the part leaves the line's lead time untouched.
            if (part.LeadTime >= 0)
            {
                oLI.LeadTime = part.LeadTime;
            }
            // Room comes from the old line when there is one, and the master always mirrors the
            // line's room.
            if (oOldLI != null)
            {
                oLI.Room = oOldLI.Room;
            }
            oLIM.Room = oLI.Room;
            oLIM.CallConfiguratorOnQtyChange = false;
            if (part.PartType == PartType.ProgrammingPointPart)
            {
                oLI.Description = part.Description;
            }
            else
            {
                // Example: part number "AB-1", description "Hinge", cut length 36 and unit "in"
                // give "AB-1", "Hinge" and "Length: 36 in" on three lines.
                if (part.AllowsCutLength)
                {
                    oLI.Description = part.PartNumber + "\r\n" + part.Description + "\r\nLength: " + part.CutLength.ToString() + " " + part.CutLengthUnitOfMeasure;
                }
                else
                {
                    oLI.Description = part.PartNumber + "\r\n" + part.Description;
                }
            }
            oLIM.Description = oLI.Description;
            // The master's price is set to 0 here and overwritten with the list price near the end
            // of the method.
            oLIM.LeadTime = -1;
            oLIM.Quantity = Quantity;
            oLIM.Price = 0;
            oLI.Quantity = Quantity;
            oLI.PackingCharge = 0;
          
            // Decimal quantities are allowed only when the configuration enables them, the part
            // allows them and the part has no cut length; a cut-length part is always false.
            oLIM.QuantityCanHaveDecimal = ((m_AppConfig.EnableFractionalQuantityParts && !part.AllowsCutLength && part.AllowsFractionalQuantity) ? true : false);
            oLI.QuantityCanHaveDecimal = oLIM.QuantityCanHaveDecimal;
            
            // Provisional type; the Configurable branch below sets it again in both cases.
            oLI.ConfiguratorType = ConfiguratorTypes.DACS;
            // The token name is looked up only for positive token IDs.
            if (part.TokenID > 0)
            {
                oLIM.Token = m_oDA.GetTokenNodeName(part.TokenID);
            }
            oLIM.BrandID = m_oDA.GetPKBrandID(part.BrandID, part.AdditionalDatabaseID);
            //Set the images if there are any
            if (oOldLI != null)
            {
                // When an old line exists its images are reused, and the part's PNG file is not
                // read.
                oLIM.SetImage(oOldLIM.GetImage());
                oLI.SetImage(oOldLI.GetImage());
            }
            else
            {
                if (part.ImageFileNamePNG.Length > 0)
                {
                    string BrandName = m_oDA.GetPKBrandName(part.BrandID, part.AdditionalDatabaseID); //Need to get file from brand folder
                    // Example: an images path ending in "img\" with brand "Oak" gives
                    // "img\..\OakImages\" plus the file name; with no brand name, the file is read
                    // straight from the images path.
                    string strPath = (!string.IsNullOrEmpty(BrandName) ? @"..\" + BrandName + "Images\\" : string.Empty);
                    string file = m_sImagesPath + strPath + part.ImageFileNamePNG;
                    // Any failure while loading the bitmap leaves both images unset and lets the
                    // conversion go on; on success the same Bitmap instance goes to both the line
                    // and the master.
                    try
                    {
                        System.Drawing.Bitmap b = new System.Drawing.Bitmap(file);
                        oLI.SetImage(b);
                        oLIM.SetImage(b);
                    }
                    catch { }
                }
            }
            // Configurable parts get empty configurator IDs, the ErrorCode type and version 0.
            // Other parts get this instance's IDs and a version of at least 1; for example, a
            // stored version of 0 becomes 1.
            if (part.Configurable)
            {
                oLI.ConfiguratorID = System.Guid.Empty;
                oLI.ConfiguratorType = ConfiguratorTypes.ErrorCode;
                oLIM.ProductKnowledgeVer = 0;
                oLIM.ConfiguratorID = System.Guid.Empty;
                oLIM.ConfiguratorVersion = System.Guid.Empty;
            }
            else
            {
                oLI.ConfiguratorID = m_gConfiguratorID;
                oLI.ConfiguratorType = ConfiguratorTypes.DACS;
                if (m_iPKVersion < 1)
                {
                    oLIM.ProductKnowledgeVer = 1;
                }
                else
                {
                    oLIM.ProductKnowledgeVer = m_iPKVersion;
                }
                oLIM.ConfiguratorID = m_gConfiguratorID;
                oLIM.ConfiguratorVersion = m_gVersionID;
            }
            // Date windows are written only when the part has a bounded availability date or
            // obsolete date. The quote and ship windows are left wide open, and the order window
            // uses the part's own dates.
            if (part.AvailableDate != DateTime.MinValue || part.ObsoleteDate != DateTime.MaxValue)
            {
                oLI.StartQuoteDate = new System.DateTime(2000, 1, 1);
                oLI.StopQuoteDate = System.DateTime.MaxValue;
                oLI.StartShipDate = System.DateTime.MinValue;
                oLI.StopShipDate = System.DateTime.MaxValue;
                oLI.StartOrderDate = part.AvailableDate;
                oLI.StopOrderDate = part.ObsoleteDate;
            }
            //Added discount code to the quote so we can create products
            // that are discounted at a higher rate than our normal discounts.
            if (!string.IsNullOrEmpty(part.DiscountCodeName))
            {
                // The discount code uses the master's brand ID resolved above, not the part's raw
                // brand ID.
                DiscountCode dc = new DiscountCode();
                dc.BrandID = oLIM.BrandID;
                dc.Name = part.DiscountCodeName;
                oLI.DiscountCodes.Add(dc);
            }

            // The list price comes from the programming-points hook when one is supplied,
            // otherwise from the part's own calculation converted to float.
            float listPrice = 0;
            if (programmingPoints != null)
            {
                CalculatePartConfiguratorPartPriceParams par = new CalculatePartConfiguratorPartPriceParams(Part.GetProgrammingPointsPart(part, DAClient), applicationObject, Quote);
                listPrice = programmingPoints.CalculatePartConfiguratorPartPrice(par);
            } else{
                listPrice = Convert.ToSingle(part.CalculateListPrice());
            }
            float fDiscountedPrice = 0;
            // In additional-charges mode no discount is applied, so the dealer price equals the
            // list price; otherwise ApplyPartDiscount also records each applied discount on the
            // line.
            if (m_AppConfig.PartConfiguratorBehaviorType == PartConfiguratorBehaviorType.UseAdditionalCharges)
            {
                fDiscountedPrice = listPrice;
            }
            else
            {
                fDiscountedPrice = ApplyPartDiscount(listPrice, m_oDA.GetDiscounts(part.AdditionalDatabaseID), oLI, part, ref Quote);
            }
            // This must come after the quantity is set, because SetLineItemPrice multiplies by
            // oLI.Quantity to get the extended prices.
            FillLineItemPrice(oLI, listPrice, fDiscountedPrice, oOldLI, bKeepOverRidePricing);
            /************************************************/
            /* Stock Units Info                            */
            /***********************************************/
            if (m_AppConfig.PartConfiguratorBehaviorType == PartConfiguratorBehaviorType.UseAdditionalCharges)
            {
                // Slots 3 and 4 hold the part number and the part's own calculated list price,
                // even when the hook supplied a different listPrice.
                oLI.ExtraFields[3] = part.PartNumber;
                oLI.ExtraFields[4] = part.CalculateListPrice().ToString();
                if (part.StockUnitDXFImage != null && part.StockUnitDXFImage.Length > 0)
                {
                    // The file path is the shared directory followed directly by the file name; a
                    // missing file throws and aborts the whole conversion.
                    FileInfo oDXFFile = new FileInfo(m_AppConfig.StockUnitDXFSharedDirectory + part.StockUnitDXFImage);
                    if (oDXFFile.Exists)
                    {
                        StreamReader oReader = File.OpenText(oDXFFile.FullName);
                        RenderDXF oDXFRender = new RenderDXF();
                        ArrayList alDrawing = oDXFRender.RenderDXFDrawing(oReader);
                        // The drawing is attached only when rendering yields at least one element,
                        // and the line and the master share the same stream.
                        if (alDrawing != null && alDrawing.Count > 0)
                        {
                            PrimeConverter oConverter = new PrimeConverter();
                            Stream oStream = oConverter.ConvertPrimeToStream(alDrawing);
                            oLI.SpecialUnitDrawing = oStream;
                            oLI.SpecialUnitDrawingSet = true;
                            oLIM.SpecialUnitDrawing = oLI.SpecialUnitDrawing;
                        }
                        oReader.Close();
                        oReader = null;
                    }
                    else
                    {
                        throw new ApplicationException("The DXF file " + oDXFFile.FullName + " does not exist.");
                    }
                }
                // The unzipped PPX text is fixed up against the master and replaces its
                // UnitConfiguration; an empty result leaves the configuration unchanged.
                if (part.StockUnitPPXName != null && part.StockUnitPPXName.Length > 0)
                {
                    string PPXFile = GetUnitConfigFromPPX(m_AppConfig.StockUnitPPXSharedDirectory + part.StockUnitPPXName);
                    if (PPXFile != null && PPXFile.Length > 0)
                    {
                        string strErrorMessage = string.Empty;
                        bool bAllConfigurationsUsed = true;
                        oLIM.UnitConfiguration = UnitConfigHash.FixUnitConfig(oLIM, PPXFile, ref strErrorMessage, out bAllConfigurationsUsed);
                    }
                }
            }
            /************************************************/
            /* End Stock Units Info                        */
            /************************************************/
            oLIM.Price = listPrice;
            // Installable flag and labor charge are copied from the part as they stand.
            oLI.Installable = part.Installable;
            oLI.DealerMisc = part.LaborCharge;

            // The custom conversion runs last, so it sees the fully filled line, and only when
            // both the application object and the hook are present.
            if(applicationObject != null && programmingPoints != null)
            {
                PartsConfiguratorCustomConversionParam pccc = new PartsConfiguratorCustomConversionParam(applicationObject, oLI, Part.GetProgrammingPointsPart(part, DAClient), PartsConfiguratorCustomConversionDirection.FromPartToLine, Quote);
                programmingPoints.PartsConfiguratorCustomConversion(pccc);
            }
            return oLIM;
        }

        #endregion

        #region Private Functions

        /// <summary>
        /// Throws if the file is missing; otherwise reads all its bytes and returns the unzipped
        /// text.
        /// </summary>
        private string GetUnitConfigFromPPX(string PPXFilePath)
        {
            if (!File.Exists(PPXFilePath))
            {
                throw new ApplicationException("The PPX file " + PPXFilePath + " does not exist.");
            }
            return (Zip.UnZipData(GetFile(PPXFilePath), cPassword));
        }

        /// <summary>
        /// Reads the whole file into an array sized to its length; Convert.ToInt32 throws an
        /// overflow exception for files larger than int.MaxValue bytes.
        /// </summary>
        private byte[] GetFile(string FileAndPath)
        {
            byte[] oReturn = null;

            FileStream oFS = new System.IO.FileStream(FileAndPath, FileMode.Open);
            BinaryReader oBR = new System.IO.BinaryReader(oFS);
            oReturn = new byte[oFS.Length];

            oBR.Read(oReturn, 0, Convert.ToInt32(oFS.Length));
            oBR.Close();
            oFS.Close();

            return oReturn;
        }

        /// <summary>
        /// Use line item manufacturer discounts to figure out final price
        /// </summary>
        private float ApplyPartDiscount(float listPrice, DiscountInfoList alDiscounts, clsLineItem oLI, Part part, ref clsQuotation Quote)
        {
            //listPrice will be the price of the stock unit

            float fDiscountsApplied = 0;
            // Bucket mode picks at most one discount bucket, whose percent is applied to the list
            // price.
            if (m_AppConfig.BucketDiscounting)
            {
                double dCurrentDiscountBucketValue = 0;
                // The bucket is chosen by the quote's configurator manufacturer total, falling
                // back to listPrice when there is no quote or the total is 0; for example, a zero
                // total and a list price of 250 use 250.
                if (Quote != null)
                {
                    dCurrentDiscountBucketValue = Quote.TotalManufacturerPriceInConfigurator;
                }
                if (dCurrentDiscountBucketValue == 0)
                {
                    dCurrentDiscountBucketValue = listPrice;
                }
                DiscountBucketList dblBuckets = new DiscountBucketList();
                DiscountBucket db;
                List<int> WindowTreeIDToCheckAgainst;
                if (alDiscounts != null)
                {
                    foreach (DiscountInfo di in alDiscounts)
                    {
                        foreach (DiscountBucket discountBucket in di.Buckets)
                        {
                            // Thresholds are inclusive: a value of 250 matches a 100–500 bucket
                            // but not a 500–1000 one. Matches keep their order, so the first
                            // matching bucket in a window wins.
                            if (dCurrentDiscountBucketValue >= discountBucket.LowThreshold && dCurrentDiscountBucketValue <= discountBucket.HighThreshold)
                            {
                                dblBuckets.Add(discountBucket);
                            }
                        }
                    }
                }
                db = null;
                /* Find Discount Bucket in the following order */
                /* Style/Shape Window */
                /* Product Window */
                /* Catalog Window */
                /* Brand Window */
                if (part.StyleShapeID != -1)
                {
                    // Each later window level is tried only when no earlier level matched and that
                    // level's ID is not -1.
                    WindowTreeIDToCheckAgainst = m_oDA.GetStyleWindowTreeIDs(part.StyleShapeID, part.AdditionalDatabaseID);
                    if (WindowTreeIDToCheckAgainst.Count > 0)
                    {
                        foreach (DiscountBucket discountBucket in dblBuckets)
                        {
                            if (WindowTreeIDToCheckAgainst.Contains(discountBucket.TreeID))
                            {
                                db = discountBucket;
                                break;
                            }
                        }
                    }
                }
                if (db == null && part.ProductID != -1)
                {
                    WindowTreeIDToCheckAgainst = m_oDA.GetProductWindowTreeIDs(part.ProductID, part.AdditionalDatabaseID);
                    if (WindowTreeIDToCheckAgainst.Count > 0)
                    {
                        foreach (DiscountBucket discountBucket in dblBuckets)
                        {
                            if (WindowTreeIDToCheckAgainst.Contains(discountBucket.TreeID))
                            {
                                db = discountBucket;
                                break;
                            }
                        }
                    }
                }
                if (db == null && part.CatalogID != -1)
                {
                    WindowTreeIDToCheckAgainst = m_oDA.GetCatalogWindowTreeIDs(part.CatalogID, part.AdditionalDatabaseID);
                    if (WindowTreeIDToCheckAgainst.Count > 0)
                    {
                        foreach (DiscountBucket discountBucket in dblBuckets)
                        {
                            if (WindowTreeIDToCheckAgainst.Contains(discountBucket.TreeID))
                            {
                                db = discountBucket;
                                break;
                            }
                        }
                    }
                }
                if (db == null && part.BrandID != -1)
                {
                    WindowTreeIDToCheckAgainst = m_oDA.GetBrandWindowTreeIDs(part.BrandID, part.AdditionalDatabaseID);
                    {
                        if (WindowTreeIDToCheckAgainst.Count > 0)
                        {
                            foreach (DiscountBucket discountBucket in dblBuckets)
                            {
                                if (WindowTreeIDToCheckAgainst.Contains(discountBucket.TreeID))
                                {
                                    db = discountBucket;
                                    break;
                                }
                            }
                        }
                    }
                }
                // Example: a list price of 250 with a 20 percent bucket records 50 and returns
                // 200. The configuration's discount name is used, or "Parts Discount" when it is
                // empty.
                if (db != null)
                {
                    float fDiscountedTotal = listPrice * db.DiscountPercent / 100;
                    fDiscountsApplied = fDiscountedTotal;
                    string strValue = fDiscountedTotal.ToString();
                    string strDiscountName = m_AppConfig.DiscountName;
                    if (strDiscountName == null || strDiscountName.Length == 0)
                    {
                        strDiscountName = "Parts Discount";
                    }
                    clsNameValueVisible oNVV = new clsNameValueVisible(strDiscountName, strValue, true, false, false, strValue);
                    oLI.Discounts.Add(oNVV);
                }
            }
            else
            {
                // Without buckets, the discount name comes from the part, or from the
                // configuration when the part has none; with no name or no discount list, the list
                // price is returned unchanged.
                string strDiscountName;
                if (string.IsNullOrEmpty(part.DiscountName))
                {
                    strDiscountName = m_AppConfig.DiscountName;
                }
                else
                {
                    strDiscountName = part.DiscountName;
                }
                if (strDiscountName != null && strDiscountName.Length > 0 && alDiscounts != null)
                {
                    /* This new logic is only non-buckets! */
                    foreach (clsNamefValue oNVF in alDiscounts)
                    {
                        // Names match case-insensitively and every match applies, so duplicate
                        // names add up. Values are fractions, not percents: a list price of 100
                        // with two 0.1 entries takes off 20 and returns 80.
                        if (oNVF.Name.Equals(strDiscountName, StringComparison.OrdinalIgnoreCase))
                        {
                            float newDiscount = listPrice * oNVF.Value;
                            fDiscountsApplied = fDiscountsApplied + newDiscount;
                            clsNameValueVisible oNVV = new clsNameValueVisible(strDiscountName, newDiscount.ToString(), true, false, false, newDiscount.ToString());
                            oLI.Discounts.Add(oNVV);
                        }
                    }
                }
            }
            return listPrice - fDiscountsApplied;
        }

        /// <summary>
        /// The dealer price is overridden only when an old line exists, that line had its dealer
        /// price overridden and the caller asks to keep it; even then, the original dealer price is
        /// the newly discounted price. The manufacturer price is always the list price.
        /// </summary>
        private void FillLineItemPrice(clsLineItem oLI, float listPrice, float discountedPrice, clsLineItem oOldLI, bool bKeepOverRidePricing)
        {
            float mfgPrice = 0;
            float dlrPrice = 0;
            if (oOldLI != null && oOldLI.OverrideDealerPrice && bKeepOverRidePricing)
            {
                mfgPrice = listPrice;
                dlrPrice = Convert.ToSingle(oOldLI.DealerPrice);
                oLI.OverrideDealerPrice = oOldLI.OverrideDealerPrice;
                SetLineItemPrice(oLI, listPrice, mfgPrice, dlrPrice, listPrice, mfgPrice, discountedPrice);
            }
            else
            {
                mfgPrice = listPrice;
                dlrPrice = discountedPrice;
                SetLineItemPrice(oLI, listPrice, mfgPrice, dlrPrice, listPrice, mfgPrice, discountedPrice);
            }
        }
        /// <summary>
        /// FindBasePrice matches names by prefix, so any modifier whose name starts with this text
        /// counts; it returns the first match or null.
        /// </summary>
        private const string BASE_PRICE = "Base Price";
        private clsNameValueVisible FindBasePrice(clsNameValueVisibleList pricingModifiers)
        {
            clsNameValueVisible oRetVal = null;

            for (int i = 0; i < pricingModifiers.Count; i++)
            {
                clsNameValueVisible oCurrent = (clsNameValueVisible)pricingModifiers[i];
                if (oCurrent.Name.StartsWith(BASE_PRICE))
                {
                    oRetVal = oCurrent;
                    break;
                }
            }
            return oRetVal;
        }

        private void SetLineItemPrice(clsLineItem oLI, float listPrice, float mfrPrice, float dlrPrice
            , float OrigListPrice, float OrigMfrPrice, float OrigDlrPrice)
        {
            // A base-price modifier is added only when none exists yet, so calling this again on
            // the same line does not duplicate it.
            if (m_AppConfig.AddPriceAsModifier)
            {
                if (FindBasePrice(oLI.PricingModifiers) == null)
                {
                    clsNameValueVisible oBasePrice = new clsNameValueVisible();
                    oBasePrice.Name = BASE_PRICE;
                    oBasePrice.Value = listPrice.ToString();
                    oBasePrice.OriginalValue = listPrice.ToString();
                    oLI.PricingModifiers.Add(oBasePrice);
                }
            }
            // Every stored price is rounded to 2 decimals using Math.Round's default to-even
            // rounding at midpoints, and the customer price always equals the dealer price.
            oLI.ListPrice = Math.Round(Convert.ToDouble(listPrice), 2);
            oLI.ManufacturerPrice = Math.Round(Convert.ToDouble(mfrPrice), 2);
            oLI.DealerPrice = Math.Round(Convert.ToDouble(dlrPrice), 2);
            oLI.CustomerPrice = Math.Round(Convert.ToDouble(dlrPrice), 2);

            oLI.OriginalDealerPrice = Math.Round(Convert.ToDouble(OrigDlrPrice), 2);
            oLI.OriginalListPrice = Math.Round(Convert.ToDouble(OrigListPrice), 2);
            oLI.OriginalManufacturerPrice = Math.Round(Convert.ToDouble(OrigMfrPrice), 2);

            // Extended prices multiply the already-rounded unit price by the quantity; for
            // example, 19.99 times 3 gives 59.97.
            oLI.ManufacturerExtendedPrice = Math.Round(oLI.ManufacturerPrice * oLI.Quantity, 2);
            oLI.DealerExtendedPrice = Math.Round(oLI.DealerPrice * oLI.Quantity, 2);
            oLI.CustomerExtendedPrice = Math.Round(oLI.CustomerPrice * oLI.Quantity, 2);
        }

        #endregion
    }
}
