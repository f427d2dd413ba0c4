/*
 * Fills the invoice creator's fields for one quote: quote totals, client notes as XML, setup
 * charge and terms text, installation charge totals, and each line item master with its picture
 * and additional drawings. It also parses the report options and converts dimensions for display.
 * Most methods turn values into display strings (money through the "c" currency format) and store
 * them in instance fields, so each call overwrites what the previous quote or line item master
 * left there. SetupLineItemMaster reads Scale, bNoScale and the picture sizes, which
 * SetupReportOptions sets. The Direct3D cache shared by a quote's drawings is released by
 * DisposeQuote, while the additional drawings are released by DisposeLineItemMaster and
 * DisposeLineItem.
 */
using System;
using System.CodeDom;
using System.Collections.Generic;
using System.Diagnostics;
using System.Text;
using System.Xml;
using System.Data;
using System.IO;
using System.Collections;
using System.Drawing;
using System.ComponentModel;
using System.Globalization;
using ZALDETIA.IInvoiceCreator;
using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.DealerVendor;
using DorroTo.RenderControl.Primes;
using DorroTo.RenderControl;
using System.Linq;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Brands;

namespace WeltaRia
{
    public partial class BaseInvoiceCreator : ZALDETIA.IInvoiceCreator.IInvoiceCreator
    {
        /// <summary>
        /// Builds the pricing parameters and returns the totals computed by Pricing.GetQuoteTotals.
        /// With an application object present, that object supplies the parameters for this quote;
        /// otherwise a default parameter object is used with only the two-step flag set.
        /// </summary>
        protected CommonLibrary.QuotePricingTotals GetQuoteTotals(ZALDETIA.CommonLibrary.Quotation.clsQuotation QuoteData)
        {
            QuotePricingParams oParams = null;
            if (m_oAppObject != null)
            {
                oParams = m_oAppObject.GetQuotePricingParams(QuoteData);
            }
            else
            {
                oParams = new QuotePricingParams();
                // Two-step pricing is on only for a two-step quote seen by a user who is not
                // two-step: m_bTwoStepQuote true with m_bTwoStepUser false gives true, while both
                // true gives false.
                oParams.UseTwoStepPrice = m_bTwoStepQuote && !m_bTwoStepUser;
            }

            return ZALDETIA.CommonLibrary.Pricing.GetQuoteTotals(QuoteData, oParams);
        }

        /// <summary>
        /// Returns the client's notes as indented XML: a clientnotes root holding one clientnote
        /// element per note, each with notetype, entrydate, note and extrafield1 text elements. No
        /// XML declaration is written because WriteStartDocument is never called.
        /// </summary>
        private string GetClientNotes(System.Guid ClientID)
        {
            CommonLibrary.ClientNoteList NoteList = DataAccessObject.GetClientNotes(ClientID);
            StringBuilder sNotes = new System.Text.StringBuilder();
            // The writer appends into sNotes through the StringWriter, so the builder holds the
            // finished XML once the writer is flushed.
            XmlTextWriter oXmlWriter = new XmlTextWriter(new StringWriter(sNotes));
            oXmlWriter.Formatting = System.Xml.Formatting.Indented;

            oXmlWriter.WriteStartElement("clientnotes");
            // The root element is written even for an empty list, giving an empty clientnotes
            // element.
            if (NoteList.Count > 0)
            {
                foreach (ZALDETIA.CommonLibrary.ClientNote oNote in NoteList)
                {
                    oXmlWriter.WriteStartElement("clientnote");

                    oXmlWriter.WriteStartElement("notetype");
                    oXmlWriter.WriteString(oNote.NoteType.ToString());
                    oXmlWriter.WriteEndElement();

                    oXmlWriter.WriteStartElement("entrydate");
                    oXmlWriter.WriteString(oNote.EntryDate.ToString());
                    oXmlWriter.WriteEndElement();

                    oXmlWriter.WriteStartElement("note");
                    oXmlWriter.WriteString(oNote.Note);
                    oXmlWriter.WriteEndElement();

                    oXmlWriter.WriteStartElement("extrafield1");
                    oXmlWriter.WriteString(oNote.ExtraField1);
                    oXmlWriter.WriteEndElement();

                    oXmlWriter.WriteEndElement();
                }

            }
            oXmlWriter.WriteEndElement();

            // Flush and Close come before reading sNotes so that no buffered output is missing
            // from the returned string.
            oXmlWriter.Flush();
            oXmlWriter.Close();

            return sNotes.ToString();
        }

        /// <summary>
        /// Copies one setup charge into the SetupCharge* string fields. Money values use the
        /// current culture's "c" format, for example 12.5 becomes "$12.50" under en-US.
        /// Percentages, taxable flags, taxes and Custom use plain ToString, and the dealer vendor
        /// ID is assigned unchanged.
        /// </summary>
        protected virtual void SetupQuoteSetupCharge(SetupCharge sc)
        {
            SetupChargeID = sc.SetupChargeID.ToString();
            SetupChargeName = sc.Name;
            SetupChargeDescription = sc.Description;
            SetupChargeListPrice = sc.ListPrice.ToString("c");
            SetupChargeDealerPrice = sc.DealerPrice.ToString("c");
            SetupChargeCustomerPrice = sc.CustomerPrice.ToString("c");
            SetupChargeFreightCharge = sc.FreightCharge.ToString("c");
            SetupChargeFreightPct = sc.FreightPct.ToString();
            SetupChargeLaborBucketAmt = sc.LaborBucketAmt.ToString("c");
            SetupChargeLaborBucketPct = sc.LaborBucketPct.ToString();
            SetupChargeLaborTaxable = sc.LaborTaxable.ToString();
            SetupChargeFreightTaxable = sc.FreightTaxable.ToString();
            SetupChargeTwoStepPrice = sc.TwoStepPrice.ToString("c");
            SetupChargeTax1 = sc.Tax1.ToString();
            SetupChargeTax2 = sc.Tax2.ToString();
            SetupChargeTax3 = sc.Tax3.ToString();
            SetupChargeTax4 = sc.Tax4.ToString();
            SetupChargeCustom = sc.Custom.ToString();
            SetupChargeDealerFreight = sc.DealerFreight.ToString("c");
            SetupChargeDealerHandling = sc.DealerHandling.ToString("c");
            SetupChargeDealerMisc = sc.DealerMisc.ToString("c");
            SetupChargeDealerVendorID = sc.DealerVendorID;
        }

        /// <summary>
        /// Loads the client's terms, conditions and warranty texts from the first row of the first
        /// table returned by GetClientBilling2. Each column holds Base64 text that is decoded as
        /// UTF-8. A DBNull column, or no row at all, leaves the matching property with the value it
        /// already had. A value that is not valid Base64 makes Convert.FromBase64String throw a
        /// FormatException, which is not caught here.
        /// </summary>
        protected virtual void SetupTermFields(Guid clientID)
        {
            DataSet termConditionDs = DataAccessObject.GetClientBilling2(clientID);

            if (termConditionDs.Tables[0].Rows.Count > 0)
            {
                if (termConditionDs.Tables[0].Rows[0]["ProposalTermsConditions"] != DBNull.Value)
                {
                    this.ProposalTermsConditions = Encoding.UTF8.GetString((Convert.FromBase64String((string)termConditionDs.Tables[0].Rows[0]["ProposalTermsConditions"])));
                }

                if (termConditionDs.Tables[0].Rows[0]["ContractTermsConditions"] != DBNull.Value)
                {
                    this.ContractTermsConditions = Encoding.UTF8.GetString((Convert.FromBase64String((string)termConditionDs.Tables[0].Rows[0]["ContractTermsConditions"])));
                }

                if (termConditionDs.Tables[0].Rows[0]["ManufacturerWarranty"] != DBNull.Value)
                {
                    this.ManufacturerWarranty = Encoding.UTF8.GetString((Convert.FromBase64String((string)termConditionDs.Tables[0].Rows[0]["ManufacturerWarranty"])));
                }

                if (termConditionDs.Tables[0].Rows[0]["ClientWarranty"] != DBNull.Value)
                {
                    this.ClientWarranty = Encoding.UTF8.GetString((Convert.FromBase64String((string)termConditionDs.Tables[0].Rows[0]["ClientWarranty"])));
                }
            }
        }

        /// <summary>
        /// Sums the installation charge totals of every line item in every line item master,
        /// separately for dealer and customer, and stores each sum as a currency string in the
        /// InstallChargesQuote* fields. Line items with a null or empty charge list add nothing, so
        /// a quote without install charges yields zero in every field, such as "$0.00" under en-US.
        /// </summary>
        protected virtual void SetupQuoteInstallChargeTotals(clsQuotation quoteData)
        {
            decimal userDealerLaborTotal = 0;
            decimal userDealerMaterialTotal = 0;
            decimal userDealerLaborTaxTotal = 0;
            decimal userDealerMaterialTaxTotal = 0;
            decimal userDealerTaxTotal = 0;
            decimal userDealerPreTaxTotal = 0;
            decimal userDealerTotal = 0;
            decimal userDealerDiscountTotal = 0;
            decimal userCustomerDiscountTotal = 0;
            decimal userCustomerLaborTotal = 0;
            decimal userCustomerMaterialTotal = 0;
            decimal userCustomerLaborTaxTotal = 0;
            decimal userCustomerMaterialTaxTotal = 0;
            decimal userCustomerTaxTotal = 0;
            decimal userCustomerPreTaxTotal = 0;
            decimal userCustomerTotal = 0;

            //loop through line items and get install charges.
            foreach (clsLineItemMaster item in quoteData.LineItemMasters)
            {
                foreach (clsLineItem li in item.LineItems)
                {
                    if (li.InstallationCharges != null &&
                        li.InstallationCharges.Count > 0)
                    {
                        // ComputePricing runs on each charge list with the line item, the quote's
                        // markup type and the user context before any of that list's totals are
                        // read, so the sums use the totals as they stand after that call.
                        li.InstallationCharges.ComputePricing(li, false, quoteData.MarkupType, false, UserContexts.User);
                        userDealerLaborTotal += li.InstallationCharges.DealerLaborTotal;
                        userDealerMaterialTotal += li.InstallationCharges.DealerMaterialTotal;
                        userDealerLaborTaxTotal += li.InstallationCharges.DealerLaborTaxTotal;
                        userDealerMaterialTaxTotal += li.InstallationCharges.DealerMaterialTaxTotal;
                        userDealerTaxTotal += li.InstallationCharges.DealerTaxTotal;
                        userDealerPreTaxTotal += li.InstallationCharges.DealerPreTaxTotal;
                        userDealerTotal += li.InstallationCharges.DealerTotal;
                        userCustomerDiscountTotal += li.InstallationCharges.GetCustomerQuoteDiscountTotal();
                        userDealerDiscountTotal += li.InstallationCharges.GetDealerQuoteDiscountTotal();

                        userCustomerLaborTotal += li.InstallationCharges.CustomerLaborTotal;
                        userCustomerMaterialTotal += li.InstallationCharges.CustomerMaterialTotal;
                        userCustomerLaborTaxTotal += li.InstallationCharges.CustomerLaborTaxTotal;
                        userCustomerMaterialTaxTotal += li.InstallationCharges.CustomerMaterialTaxTotal;
                        userCustomerTaxTotal += li.InstallationCharges.CustomerTaxTotal;
                        userCustomerPreTaxTotal += li.InstallationCharges.CustomerPreTaxTotal;
                        userCustomerTotal += li.InstallationCharges.CustomerTotal;
                    }
                }
            }



            // Formatting happens once, after all sums are complete, so the "c" format rounds only
            // the final totals for display and not each line item's share.
            InstallChargesQuoteDealerLaborTotal = userDealerLaborTotal.ToString("c");
            InstallChargesQuoteDealerMaterialTotal = userDealerMaterialTotal.ToString("c");
            InstallChargesQuoteDealerLaborTaxTotal = userDealerLaborTaxTotal.ToString("c");
            InstallChargesQuoteDealerMaterialTaxTotal = userDealerMaterialTaxTotal.ToString("c");
            InstallChargesQuoteDealerTaxTotal = userDealerTaxTotal.ToString("c");
            InstallChargesQuoteDealerPreTaxTotal = userDealerPreTaxTotal.ToString("c");
            InstallChargesQuoteDealerTotal = userDealerTotal.ToString("c");

            InstallChargesQuoteCustomerLaborTotal = userCustomerLaborTotal.ToString("c");
            InstallChargesQuoteCustomerMaterialTotal = userCustomerMaterialTotal.ToString("c");
            InstallChargesQuoteCustomerLaborTaxTotal = userCustomerLaborTaxTotal.ToString("c");
            InstallChargesQuoteCustomerMaterialTaxTotal = userCustomerMaterialTaxTotal.ToString("c");
            InstallChargesQuoteCustomerTaxTotal = userCustomerTaxTotal.ToString("c");
            InstallChargesQuoteCustomerPreTaxTotal = userCustomerPreTaxTotal.ToString("c");
            InstallChargesQuoteCustomerTotal = userCustomerTotal.ToString("c");
            InstallChargesQuoteCustomerDiscountTotal = userCustomerDiscountTotal.ToString("c");
            InstallChargesQuoteDealerDiscountTotal = userDealerDiscountTotal.ToString("c");
        }

        /// <summary>
        /// Fills the LIM* fields for one line item master: text and identity fields, brand and
        /// vendor names, totals via CalculateTotalPricesForLIM, a Base64 PNG picture in
        /// LIMImageFilename, and the array of additional drawings. Prices start at zero and
        /// LIMConfiguratorPKVersion starts at "0" so values from the previous master are not
        /// carried over. The real version is set only at the very end.
        /// </summary>
        protected virtual void SetupLineItemMaster(clsQuotation QuoteData, clsLineItemMaster oLIM)
        {
            System.IO.StreamWriter oErrWriter;
            bool ImageToRender = false;

            // Reset values; CalculateTotalPricesForLIM is called after these resets.
            double Price = 0.00;
            LIMTotalPrice = Price.ToString("c");
            LIMTotalGrossPrice = Price.ToString("c");
            LIMDealerNetPrice = Price.ToString("c");
            LIMCompanyNetPrice = Price.ToString("c");
            LIMCustomerNetPrice = Price.ToString("c");
            LIMDescription = oLIM.Description;
            LIMQTY = oLIM.Quantity.ToString();
            LIMLeadtime = oLIM.LeadTime.ToString();
            LIMRoom = oLIM.Room;
            LIMLineNumber = oLIM.NumberForDisplay.ToString();
            LIMLineQuantity = oLIM.LineItems.Count.ToString();
            LIMField1 = String.Empty;
            LIMField2 = String.Empty;
            LIMField3 = String.Empty;
            LIMField4 = String.Empty;
            LIMField5 = String.Empty;
            LIMField6 = String.Empty;
            LIMField7 = String.Empty;
            LIMField8 = String.Empty;
            LIMField9 = String.Empty;
            LIMField10 = String.Empty;
            LIMFieldXML = String.Empty;
            LIMConfiguratorPKVersion = "0";
            LIMItemID = oLIM.ItemID.ToString();
            LIMToken = oLIM.Token;
            sLIMDescriptionXML = oLIM.DescriptionXML;
            sFromQuoteTemplate = oLIM.isFromQuoteTemplate.ToString();
            LIMWeight = 0;
            int brandID = oLIM.BrandID;
            BrandID = brandID.ToString();
            // A brand ID of 0 gives an empty name. Otherwise the name is looked up from the
            // configurator type and from the product knowledge version of the master's
            // configurator version.
            BrandName = brandID == 0 ? "" : this.DataAccessObject.GetBrandName(Convert.ToInt32(this.DataAccessObject.GetConfiguratorType(oLIM.ConfiguratorID)), this.DataAccessObject.GetVersionInfo(oLIM.ConfiguratorVersion).PKVersion, brandID);
            PKVendorBackendName = string.Empty;
            if (brandID > 0)
            {
                // The backend name comes from the cached brand list; a brand ID not found there
                // leaves it empty.
                var brand = this.m_alAllBrands.FirstOrDefault(cpb => cpb.BrandID == brandID);
                if (brand != null)
                {
                    PKVendorBackendName = brand.PKVendorBackendName;
                }
            }
            LIMVendorName = string.Empty;
            // The vendor name is looked up only when dealer vendors are loaded and the master has
            // a positive vendor ID; otherwise it stays empty.
            if (m_lDealerVendors != null && m_lDealerVendors.Count > 0 && oLIM.DealerVendor.VendorID > 0)
            {
                DealerVendorDefinition oVendor = m_lDealerVendors.GetVendor(oLIM.DealerVendor.VendorID);
                if (oVendor != null)
                {
                    LIMVendorName = oVendor.Name;
                }

            }

            if (oLIM.ClientSKU != null)
            {
                LIMClientSKUNumber = oLIM.ClientSKU.SKUNumber;
            }
            else
            {
                LIMClientSKUNumber = string.Empty;
            }

            // After the totals, the picture is chosen in this order. First, a stored image is used
            // when saving line item images is configured and an image exists. Next, a drawing is
            // rendered from the primes. Next, the stored image is used again when the
            // configuration is absent or saving is off. Otherwise there is no picture. Each
            // picture branch needs PictureGraphic to be set.
            CalculateTotalPricesForLIM(oLIM);

            //Do not regenerate image if it already exists
            if (this.m_oAppConfig != null &&
                this.m_oAppConfig.SaveLineItemImage &&
                oLIM.Image != null &&
                this.m_oReportOptions.PictureGraphic)
                ImageToRender = true;
            // Check if user has specified that Primes should be used rather than 
            // Images for the report.
            else if (this.m_oReportOptions.PictureGraphic && oLIM.SerializedDrawingPrimesNative != null)
            // Generate Image from primes
            {
                // ImageOverRidePath is static state shared by all rendering. The old value is
                // saved here and restored in the finally block, even when rendering throws, so a
                // vendor's image path does not leak into later line items.
                string oldOverRideImagePath = Controls.RenderControl.Primes.DrawRegion.RegionImage.ImageOverRidePath;
                try
                {
                    //Set to Dealer Vendor Images if there is an override.
                    if (m_lDealerVendors != null && m_lDealerVendors.Count > 0 && oLIM.DealerVendor.VendorID > 0)
                    {
                        DealerVendorDefinition oVendor = m_lDealerVendors.GetVendor(oLIM.DealerVendor.VendorID);
                        if (oVendor != null)
                        {
                            // A null path keeps the current override.
                            string imagesPath = oVendor.GetWindowAndDoorConfiguratorImagesPath();
                            if (imagesPath != null)
                            {
                                Controls.RenderControl.Primes.DrawRegion.RegionImage.ImageOverRidePath = imagesPath;
                            }
                        }
                    }
                    // The renderer takes the LI* display flags and the quote's shared Direct3D
                    // cache, which is passed by reference.
                    RenderDrawing oDrawing = new RenderDrawing();
                    oDrawing.HideTextPrimes = this.LIHideTextPrimes;
                    oDrawing.WireOnly = this.LIWireOnly;
                    oDrawing.BlackOnWhite = this.LIBlackOnWhite;
                    oDrawing.UseDirect3DCache(ref this.m_oDirect3DCache);

                    try
                    {
                        // A conversion failure is written to error.log and rendering continues.
                        // new StreamWriter(path) overwrites that file, so only the latest error is
                        // kept there.
                        oDrawing.PrimeContainers = new PrimeConverter().ConvertStreamToPrimes(oLIM.SerializedDrawingPrimes);
                    }
                    catch (Exception ex)
                    {
                        oErrWriter = new System.IO.StreamWriter("error.log");
                        oErrWriter.WriteLine(ex.Message + ex.StackTrace);
                        oErrWriter.Close();
                    }

                    oDrawing.ImagePPI = this.ImagePPI;
                    // With scaled thumbnails, ScaleImage gets Scale as the starting height and
                    // width scaling along with the picture sizes from the report options. It can
                    // change m_iResHeight and m_iResWidth through ref, and those sizes then set
                    // the bitmap sizes below and in the stored image path.
                    if (bScaledThumbnails)
                    {
                        ImageScalingHeight = Scale;
                        ImageScalingWidth = Scale;
                        ZALDETIA.CommonLibrary.UI.ImageHelpers.ScaleImage(oDrawing, bNoScale, fPictureHeight, fPictureWidth, ImagePPI, m_oAppConfig.ResolutionHeight, m_oAppConfig.ResolutionWidth, ref ImageScalingHeight, ref ImageScalingWidth, ref m_iResHeight, ref m_iResWidth);

                    }
                    oDrawing.HideDimensions = this.LIHideDimensions;
                    // Check if this line item has a special unit, if it does, use 
                    // it instead.
                    if (oLIM.SpecialUnitDrawingSet && oLIM.SpecialUnitDrawingNative != null && oLIM.SpecialUnitDrawingNative.Length > 0)
                    {
                        try
                        {
                            // A special unit drawing that is set and non-empty replaces the normal
                            // rendering and is converted straight to Base64 at the current
                            // resolution; on failure the picture is left empty.
                            ArrayList prims = new PrimeConverter().ConvertStreamToPrimes(oLIM.SpecialUnitDrawing);
                            LIMImageFilename = new PrimeConverter().PrimesToBase64(prims, this.m_iResWidth, this.m_iResHeight);
                        }
                        catch (Exception ex)
                        {
                            oErrWriter = new System.IO.StreamWriter("error.log");
                            oErrWriter.WriteLine(ex.Message + ex.StackTrace);
                            oErrWriter.Close();
                            LIMImageFilename = "";
                        }
                    }
                    else
                    {
                        try
                        {
                            // Renders the drawing into a bitmap of m_iResWidth by m_iResHeight and
                            // encodes it as Base64 PNG; the using blocks dispose both the bitmap
                            // and the graphics. On failure the error is logged and
                            // LIMImageFilename keeps its earlier value.
                            using (System.Drawing.Image oImage = new Bitmap(m_iResWidth, m_iResHeight))
                            {
                                using (System.Drawing.Graphics gfx = System.Drawing.Graphics.FromImage(oImage))
                                {
                                    oDrawing.DrawOnMe(gfx, oImage.Width, oImage.Height, true, oDrawing.WireOnly);

                                    LIMImageFilename = ToPngBase64(oImage);
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            oErrWriter = new System.IO.StreamWriter("error.log");
                            oErrWriter.WriteLine(ex.Message + ex.StackTrace);
                            oErrWriter.Close();
                        }
                    }
                }
                finally
                {
                    // Restores the override path saved before rendering.
                    Controls.RenderControl.Primes.DrawRegion.RegionImage.ImageOverRidePath = oldOverRideImagePath;
                }
            }
            // Use the icon image saved onto the line item
            else if (oLIM.Image != null && this.m_oReportOptions.PictureGraphic)
            {
                ImageToRender = true;
            }
            else
            {
                LIMImageFilename = "";
            }
            if (ImageToRender)
            {
                // Resizes the stored image to the current resolution and encodes it as Base64 PNG.
                using (Image sImage = new Bitmap(oLIM.GetImage(), this.m_iResWidth, this.m_iResHeight))
                {
                    LIMImageFilename = ToPngBase64(sImage);
                }
            }
            // Additional drawings are built only when the master has some and the report options
            // ask for them. An entry marked Primary reuses the master's own primes instead of its
            // own.
            if (oLIM.AdditionalDrawings.Count > 0 && this.m_oReportOptions.RenderLIMAdditionalDrawings)
            {
                List<InvoiceDrawing> additional = new List<InvoiceDrawing>();
                foreach (LineItemDrawing drawing in oLIM.AdditionalDrawings)
                {
                    additional.Add(new InvoiceDrawing((drawing.Primary ? oLIM.SerializedDrawingPrimes : drawing.SerializedDrawingPrimes),
                        drawing.Name, drawing.Windows, this.LIMHideDimensions, this.LIMHideTextPrimes,
                        this.LIMWireOnly, this.LIMBlackOnWhite, this.AdditionalDrawingWidth, this.AdditionalDrawingHeight, ref this.m_oDirect3DCache));
                }
                // This replaces the previous array without disposing it; DisposeLineItemMaster
                // disposes the drawings.
                this.LimAdditionalDrawings = additional.ToArray();
            }
            else
            {
                // An empty array rather than null, so DisposeLineItemMaster and any loop over it
                // simply see no entries.
                this.LimAdditionalDrawings = new InvoiceDrawing[0];
            }
            // The real configurator version replaces the "0" set at the start only if the method
            // gets this far.
            LIMConfiguratorPKVersion = oLIM.ProductKnowledgeVer.ToString();
            LIMVendorIndependentPricing = oLIM.VendorIndependentPricing.ToString();
        }

        /// <summary>
        /// Disposes the Direct3D cache shared by the quote's drawings and clears the field so it is
        /// not disposed twice.
        /// </summary>
        public virtual void DisposeQuote()
        {
            if (this.m_oDirect3DCache != null)
            {
                this.m_oDirect3DCache.Dispose();
            }
            this.m_oDirect3DCache = null;
        }

        /// <summary>
        /// Disposes each additional drawing of the current line item master and clears the array; a
        /// second call does nothing because the field is then null.
        /// </summary>
        public virtual void DisposeLineItemMaster()
        {
            if (LimAdditionalDrawings != null)
            {
                foreach (InvoiceDrawing drawing in this.LimAdditionalDrawings)
                {
                    drawing.Dispose();
                }
                LimAdditionalDrawings = null;
            }
        }

        /// <summary>
        /// Disposes and clears LIAdditionalDrawings in the same way, so a second call does nothing.
        /// </summary>
        public virtual void DisposeLineItem()
        {
            if (LIAdditionalDrawings != null)
            {
                foreach (InvoiceDrawing drawing in this.LIAdditionalDrawings)
                {
                    drawing.Dispose();
                }
                LIAdditionalDrawings = null;
            }
        }

        /// <summary>
        /// Reads ReportOptionsXml to set the drawing Scale, bNoScale and the picture width and
        /// height, then copies display flags from the report options. Null or empty XML skips the
        /// parsing and leaves those values as they were; malformed XML makes LoadXml throw.
        /// </summary>
        private void SetupReportOptions()
        {
            if (!String.IsNullOrEmpty(m_oReportOptions.ReportOptionsXml))
            {
                XmlDocument oDoc = new XmlDocument();
                oDoc.LoadXml(m_oReportOptions.ReportOptionsXml);
                XmlNode oRoot = oDoc.DocumentElement;
                // Only the root element's XML is saved back, which drops any declaration or
                // content outside the root.
                m_oReportOptions.ReportOptionsXml = oRoot.OuterXml;
                if (this.m_oAppConfig != null)
                {
                    // Default scale before the options apply: metric backends get 1/10 = 0.1,
                    // others 0.0416. Without app configuration, Scale keeps its current value.
                    if (m_oAppConfig.BackendType == ZALDETIA.CommonLibrary.ManufacturerMeasurementTypes.Metric)
                    {
                        this.Scale = (1f / 10f);
                    }
                    else
                    {
                        this.Scale = 0.0416f;
                    }
                }

                if (oRoot != null)
                {
                    // bNoScale stays true unless one of the scale options below is applied.
                    bNoScale = true;
                    foreach (XmlNode oNode in oRoot.ChildNodes)
                    {
                        // Width and Height are parsed with the invariant culture, so "2.5" reads
                        // as 2.5 in any locale; text that fails to parse sets the field to 0. The
                        // continue skips the Checked test for this node.
                        if (oNode.Name == "PictureSizes")
                        {
                            foreach (XmlNode picNode in oNode.ChildNodes)
                            {
                                if (picNode.Name == "Width")
                                {
                                    Single.TryParse(picNode.InnerText, NumberStyles.Float, CultureInfo.InvariantCulture, out fPictureWidth);
                                }
                                else if (picNode.Name == "Height")
                                {
                                    Single.TryParse(picNode.InnerText, NumberStyles.Float, CultureInfo.InvariantCulture, out fPictureHeight);
                                }
                            }
                            continue;
                        }
                        // The Checked text is read with Convert.ToBoolean, which accepts "true" or
                        // "false" in any case and throws FormatException for other text. Only
                        // checked scale options apply, and a later match overwrites an earlier
                        // one, including those under Categories.
                        if (oNode.SelectSingleNode("Checked") != null && Convert.ToBoolean(oNode.SelectSingleNode("Checked").InnerText))
                        {
                            switch (oNode.Name)
                            {
                                case "EighthInchScale":
                                    // Casting 1 to float first makes the division floating point,
                                    // since integer 1/8 would be 0: 1/8/12 is about 0.0104, and
                                    // 1/4/12 is about 0.0208.
                                    this.Scale = (float)1 / 8 / 12;
                                    bNoScale = false;
                                break;
                                case "QuarterInchScale":
                                    this.Scale = (float)1 / 4 / 12;
                                    bNoScale = false;
                                    break;
                                case "HalfInchScale":
                                    this.Scale = (float)1 / 2 / 12;
                                    bNoScale = false;
                                    break;
                                case "MetricScale":
                                    this.Scale = (float)1 / 10;
                                    bNoScale = false;
                                    break;
                            }
                         }
                        else if (oNode.Name == "Categories")
                        {
                            // Under Categories any child with a scale name applies without a
                            // Checked test, and again the last one wins.
                            foreach (XmlNode catNode in oNode.ChildNodes)
                            {
                                switch (catNode.Name)
                                {
                                    case "EighthInchScale":
                                        this.Scale = (float)1 / 8 / 12;
                                        bNoScale = false;
                                        break;
                                    case "QuarterInchScale":
                                        this.Scale = (float)1 / 4 / 12;
                                        bNoScale = false;
                                        break;
                                    case "HalfInchScale":
                                        this.Scale = (float)1 / 2 / 12;
                                        bNoScale = false;
                                        break;
                                    case "MetricScale":
                                        this.Scale = (float)1 / 10;
                                        bNoScale = false;
                                        break;
                                }
                            }
                        }
                    }
                }
            }
            // These flags are copied on every call, even when the XML was empty.
            this.LIHideDimensions = m_oReportOptions.ImageDimensions;
            ShowQA = m_oReportOptions.ShowQA;
            ShowUnitConfig = m_oReportOptions.ShowUnitConfig;
            this.bIncludeDrawingPrimes = m_oReportOptions.IncludeDrawingPrimes;
        }

        /// <summary>
        /// Returns the override as text when one is set, otherwise the stored measurement
        /// preference.
        /// </summary>
        private string GetDisplayMeasurementType()
        {
            return this.DisplayMeasurementTypeOverride == null ? this.sMeasurementDisplayPref : this.DisplayMeasurementTypeOverride.ToString();
        }

        /// <summary>
        /// Converts a dimension string from the backend measurement type to the display type
        /// through GeneralMath.MeasurementConversion. Without app configuration, the backend type
        /// is passed as null and the tolerance as 0.
        /// </summary>
        public string MeasurementConversion(string dimension)
        {
            string backEndPref = m_oAppConfig == null ? null : m_oAppConfig.BackendType.ToString();
            int iTolerance = m_oAppConfig == null ? 0 : m_oAppConfig.DrawingTolerance;
            return ZALDETIA.CommonLibrary.GeneralMath.MeasurementConversion(dimension, backEndPref, GetDisplayMeasurementType(), iTolerance);
        }

        /// <summary>
        /// Converts width and height for display into OutputDimensions and keeps the unconverted
        /// pair in OutputDimensionsRaw, both joined by " X "; inputs "36" and "48" give the raw
        /// value "36 X 48".
        /// </summary>
        private void PerformMeasurementConversionForDimension(string InputWidth, string InputHeight, ref string OutputDimensions, ref string OutputDimensionsRaw)
        {
            string NewWidth = string.Empty;
            string NewHeight = string.Empty;

            try
            {
                // A failed conversion falls back to the input text, so one bad dimension does not
                // stop the other from converting.
                NewWidth = MeasurementConversion(InputWidth);                
            }
            catch
            {
                NewWidth = InputWidth;
            }

            try
            {
                NewHeight = MeasurementConversion(InputHeight);
            }
            catch
            {
                NewHeight = InputHeight;
            }


            //if either dim is ""
            if (string.IsNullOrEmpty(NewWidth) || string.IsNullOrEmpty(NewHeight))
            {
                // If either converted side is null or empty, both outputs are cleared instead of
                // showing half a dimension.
                OutputDimensions = string.Empty;
                OutputDimensionsRaw = string.Empty;
                return;
            }
            
            OutputDimensions = NewWidth + " X " + NewHeight;
            OutputDimensionsRaw = InputWidth + " X " + InputHeight;
        }
    }
}
