using System;
using System.Collections.Generic;
using System.Xml;
using System.Xml.XPath;
using System.Globalization;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary.Quotation
{
    public partial class clsQuotation : WELLERIABinarySerialization
    {
        #region Public Functions
        /// <summary>
        /// Reprices the quote and sets the DiscountAmount:
        /// Opperates off the values contained in the Quote and its LineItemMasters.
        /// </summary>
        public double CalculateDiscountAmount()
        {
            // calc discount amount
            double dExtendedListPrice = 0.0;
            double dExtendedCustomerPrice = 0.0;
            double dCPCMarkup = 0;

            m_dDiscountAmount = 0;

            foreach (clsLineItemMaster oLIM in this)
            {// loop through all LIMs
                foreach (clsLineItem oLI in oLIM)
                {// loop through all LIs
                    // The totals are passed by ref and accumulate across all lines, so the
                    // discount is computed once from the quote-wide sums. For example, list 1000
                    // and customer 850 give a discount of 150.
                    Pricing.GetExtPricingForNetTarget(oLI, QuoteType == QuoteTypes.TwoStep, ref dExtendedListPrice, ref dExtendedCustomerPrice, ref dCPCMarkup, ref dCPCMarkup);
                }
            }

            // The discount is reset above, so calling this method again never adds to an earlier
            // result.
            m_dDiscountAmount = dExtendedListPrice - dExtendedCustomerPrice;

            //Ref: SOD #17103 - Assure DiscountAmount is negative if MarkupType = Discount.
            if (MarkupType == MarkupTypes.Discount)
                m_dDiscountAmount = -m_dDiscountAmount;

            // Rounding happens after the sign flip. AwayFromZero rounds 2.345 to 2.35 and -2.345
            // to -2.35.
            if (m_RoundPricesBeforeStoring)
                m_dDiscountAmount = Math.Round(m_dDiscountAmount, 2, MidpointRounding.AwayFromZero);

            return m_dDiscountAmount;
        }
        #endregion

        #region Properties

        [DealerXMLExport(true, false, true, "Payment Discount Percent")]
        public double PaymentDiscountPercent
        {
            get { return m_dPaymentDiscountPercent; }
            set
            {
                // A precision of -1 means no rounding. Any other value is the number of decimal
                // places, for example 2 turns 7.125 into 7.13.
                if (m_iPercentRoundingPrecision != -1)
                    m_dPaymentDiscountPercent = Math.Round(value, m_iPercentRoundingPrecision, MidpointRounding.AwayFromZero);
                else
                    m_dPaymentDiscountPercent = value;
            }
        }

        [DealerXMLExport(true, false, true, "Payment Discount Amount")]
        public double PaymentDiscountAmount
        {
            get { return m_dPaymentDiscountAmount; }
            set
            {
                // Amounts are rounded to 2 places only when rounding before storing is on.
                // Otherwise the value is stored unrounded.
                if (m_RoundPricesBeforeStoring)
                    m_dPaymentDiscountAmount = Math.Round(value, 2, MidpointRounding.AwayFromZero);
                else
                    m_dPaymentDiscountAmount = value;
            }
        }

        [DealerXMLExport(true, false, true, "Tax Rate Percent")]
        public double TaxRatePercent
        {
            get { return m_dTaxRatePercent; }
            set
            {
                if (m_iPercentRoundingPrecision != -1)
                    m_dTaxRatePercent = Math.Round(value, m_iPercentRoundingPrecision, MidpointRounding.AwayFromZero);
                else
                    m_dTaxRatePercent = value;
            }
        }

        [DealerXMLExport(true, false, true, "Tax Rate Amount")]
        public double TaxRateAmount
        {
            get { return m_dTaxRateAmount; }
            set
            {
                if (m_RoundPricesBeforeStoring)
                    m_dTaxRateAmount = Math.Round(value, 2, MidpointRounding.AwayFromZero);
                else
                    m_dTaxRateAmount = value;
            }
        }

        [DealerXMLExport(true, false, true, "Deposit Information")]
        public PaymentInformation DepositInformation
        {
            get { return m_oDepositInformation; }
            set { m_oDepositInformation = value; }
        }

        [DealerXMLExport(true, false, true, "Payment Information")]
        public PaymentInformation PaymentInformation
        {
            get { return m_oPaymentInformation; }
            set { m_oPaymentInformation = value; }
        }

        /// <summary>
        /// StartedAsPO:
        /// This property is set when the CurrentQuote is instantiated and remains
        /// set to its originating value no matter what happens to the QuoteDocumentType.
        /// Because the FilteredLineItemMasters List is initialized purely from 
        /// data in the Database, the QuoteTypeDocument of the Quote instantiated from
        /// that data is correct.
        /// </summary>
        [DealerXMLExport(true, false, true, "StartedAsPO")]
        public bool StartedAsPO
        {
            get { return m_bStartedAsPO; }
            set { m_bStartedAsPO = value; }
        }

        [DealerXMLExport(false, true, false, "WarrantyInfo")]
        public QuoteWarrantyInfo WarrantyInfo
        {
            get { return m_oWarrantyInfo; }
            set { m_oWarrantyInfo = value; }
        }

        [DealerXMLExport(false, true, false, "POOrderRoutingID")]
        public int POOrderRoutingID
        {
            get { return m_iPOOrderRoutingID; }
            set { m_iPOOrderRoutingID = value; }
        }

        [DealerXMLExport(true, false, true, "SpecialRoutingCharge")]
        public double SpecialRoutingCharge
        {
            get { return m_dSpecialRoutingCharge; }
            set
            {
                if (m_RoundPricesBeforeStoring)
                    m_dSpecialRoutingCharge = Math.Round(value, 2, MidpointRounding.AwayFromZero);
                else
                    m_dSpecialRoutingCharge = value;
            }
        }

        /// <summary>
        /// Gets or sets the list of quote discounts (used by web marketing API's)
        ///</summary>
        [DealerXMLExport(false, false, false, "")]
        public QuoteDiscountList QuoteDiscounts { get; set; }

        [DealerXMLExport(true, false, true, "ShipFullOrder")]
        public bool ShipFullOrder
        {
            get { return m_bShipFullOrder; }
            set { m_bShipFullOrder = value; }
        }

        [DealerXMLExport(true, false, false, "")]
        public TouchQuoteData TouchQuote { get; set; }

        /// <summary>
        /// Client defined disclaimer for the quote, does not have to equal the dealer entered disclaimer
        /// </summary>
        [DealerXMLExport(true, false, true, "ClientDisclaimerID")]
        public int ClientDisclaimerID
        {
            get { return m_iClientDisclaimerID; }
            set { m_iClientDisclaimerID = value; }
        }

        [DealerXMLExport(true, false, true, "PackedForExport")]
        public bool PackedForExport
        {
            get { return m_bPackedForExport; }
            set { m_bPackedForExport = value; }
        }

        /// <summary>
        /// Used for Special Order Approvals. 
        ///  Value is True when quote has been approved by salesperson, and made a transaction.
        /// </summary>
        [DealerXMLExport(true, false, false, "SpecialOrderApproval")]
        public bool SpecialOrderApproval
        {
            get { return m_bSpecialOrderApproval; }
            set { m_bSpecialOrderApproval = value; }
        }

        /// <summary>
        /// Used for Special Order Approvals. 
        ///  Value is True when quote contains 1 or more special order related line items.
        /// </summary>
        [DealerXMLExport(true, false, false, "SpecialOrderQuote")]
        public bool SpecialOrderQuote
        {
            get { return m_bSpecialOrderQuote; }
            set { m_bSpecialOrderQuote = value; }
        }

        /// <summary>
        /// Used for Special Order Approvals. 
        /// Value if True when the user has visited the Review tab on quote.
        /// </summary>
        [DealerXMLExport(true, false, false, "SpecialOrderUserRequestedReview")]
        public bool SpecialOrderUserRequestedReview
        {
            get { return m_bSpecialOrderUserRequestedReview; }
            set { m_bSpecialOrderUserRequestedReview = value; }
        }

        [DealerXMLExport(true, true, false, "NextItemID")]
        public int NextItemID
        {
            get { return m_iNextItemID; }
            set { m_iNextItemID = value; }
        }

        [DealerXMLExport(true, true, true, "NextChildNumber")]
        [Obsolete("Use the SQL table QuoteChildNumbers")]
        public int NextChildNumber
        {
            get { return m_iNextChildNumber; }
            set { m_iNextChildNumber = value; }
        }

        [DealerXMLExport(true, true, false, "IsInvoiced")]
        public bool IsInvoiced
        {
            get { return m_bIsInvoiced; }
            set { m_bIsInvoiced = value; }
        }

        [DealerXMLExport(true, false, false, "SpecialOrderStatusID")]
        public int SpecialOrderStatusID
        {
            get { return m_iSpecialOrderStatusID; }
            set { m_iSpecialOrderStatusID = value; }
        }

        [DealerXMLExport(true, false, false, "SpecialOrderWorkStatus")]
        public SpecialOrderWorkStatuses SpecialOrderWorkStatus
        {
            get { return m_eSpecialOrderWorkStatus; }
            set { m_eSpecialOrderWorkStatus = value; }
        }

        [DealerXMLExport(true, false, false, "SpecialOrderExtraFieldsXml")]
        public string SpecialOrderExtraFieldsXml
        {
            get { return m_sSpecialOrderExtraFieldsXml; }
            set { m_sSpecialOrderExtraFieldsXml = value; }
        }

        [DealerXMLExport(true, false, false, "SpecialOrderProcessComplete")]
        public bool SpecialOrderProcessComplete
        {
            get { return m_bSpecialOrderProcessComplete; }
            set { m_bSpecialOrderProcessComplete = value; }
        }

        [DealerXMLExport(true, false, false, "SpecialOrderApprovalNotes")]
        public string SpecialOrderApprovalNotes
        {
            get { return m_sSpecialOrderApprovalNotes; }
            set { m_sSpecialOrderApprovalNotes = value; }
        }

        /// <summary>
        /// The file name of the attachment file to be sent with a special order approval email notification.
        /// </summary>
        [DealerXMLExport(true, false, false, "SpecialOrderAttachmentFileName")]
        public string SpecialOrderAttachmentFileName
        {
            get { return m_sSpecialOrderAttachmentFileName; }
            set
            {
                //NOTE: there's a size constraint on a database field for this property. Make sure we don't exceed the 100 character limit.
                if (value != null && value.Length > 100)
                    m_sSpecialOrderAttachmentFileName = value.Substring(0, 100);
                else
                    m_sSpecialOrderAttachmentFileName = value;
            }
        }

        /// <summary>
        /// The data of the attachment file to be sent with a special order approval email notification.
        /// </summary>
        [DealerXMLExport(true, false, false, "SpecialOrderAttachmentData")]
        public byte[] SpecialOrderAttachmentData
        {
            get { return m_btSpecialOrderAttachmentData; }
            set { m_btSpecialOrderAttachmentData = value; }
        }

        [DealerXMLExport(true, false, false, "SpecialOrderAttachmentFileNameMulti")]
        public string[] SpecialOrderAttachmentFileNameMulti
        {
            get { return m_sSpecialOrderAttachmentFileNameMulti; }
            set { m_sSpecialOrderAttachmentFileNameMulti = value; }
        }

        [DealerXMLExport(true, false, false, "SpecialOrderAttachmentDataMulti")]
        public byte[][] SpecialOrderAttachmentDataMulti
        {
            get { return m_btSpecialOrderAttachmentDataMulti; }
            set { m_btSpecialOrderAttachmentDataMulti = value; }
        }

        [DealerXMLExport(true, false, false, "ShipHash")]
        public string ShipHash
        {
            get { return m_sShipHash; }
            set { m_sShipHash = value; }
        }

        public List<Guid> LoadedLineItemMasterIDs
        {
            get { return m_alLoadedLineItemMasterIDs; }
            set { m_alLoadedLineItemMasterIDs = value; }
        }

        public List<Guid> DeleteLineItemMasterIDs
        {
            get { return m_alDeleteLineItemMasterIDs; }
            set { m_alDeleteLineItemMasterIDs = value; }
        }

        /// <summary>
        /// Used for Special Order Approvals. 
        ///  Value is True when quote contains 1 or more special order related line items.
        /// </summary>
        [DealerXMLExport(true, false, false, "SpecialOrderQuote")]
        public bool SpecialOrderQuoteSoft
        {
            get { return m_bSpecialOrderQuoteSoft; }
            set { m_bSpecialOrderQuoteSoft = value; }
        }

        [DealerXMLExport(true, false, false, "SpecialOrderExpireDate")]
        public DateTime SpecialOrderExpireDate
        {
            get { return m_dtSpecialOrderExpireDate; }
            set { m_dtSpecialOrderExpireDate = value; }
        }

        [DealerXMLExport(true, false, false, "SpecialOrderQuantityReapproval")]
        public bool SpecialOrderQuantityReapproval
        {
            get { return m_bSpecialOrderQuantityReapproval; }
            set { m_bSpecialOrderQuantityReapproval = value; }
        }

        [DealerXMLExport(true, false, false, "ShipDateExclusions")]
        public ShipDateExclusionDictionary ShipDateExclusions
        {
            get { return m_dcShipDateExclusions; }
            set { m_dcShipDateExclusions = value; }
        }

        [DealerXMLExport(true, false, false, "ShipDateLocked")]
        public bool ShipDateLocked
        {
            get { return m_bShipDateLocked; }
            set { m_bShipDateLocked = value; }
        }

        #endregion


        /// <summary>
        /// Iterates through the LineItemMastersLoadedWhenQuoteWasLoaded and copies the LineItemMaster IDs to
        /// the m_alLoadedLineItemMasterIDs (we then record which ones got deleted when the quote is to 
        /// be updated, or inserted into the database).
        /// This needs to be called after the quote has been saved to the database.
        /// </summary>
        /// <param name="DeletedLinesOnly">This parameter controls the refresh strategy of the Loaded LineItemMasterIDs.
        /// When true, the function will not clear the Loaded LineItemMasterIDs before refreshing current delete lines.
        /// This is meant to be used in Optimistic Transactions as a mechanism to update the Loaded LIM List to ensure 
        /// that no unwanted LIMs are missed during deletion.</param>
        public void SetLoadedLineItemMasters(bool DeletedLinesOnly)
        {
            // A full refresh first replaces the loaded IDs with the current lines. With
            // DeletedLinesOnly, the existing IDs are kept and only deletion IDs are merged in.
            if (!DeletedLinesOnly)
            {
                m_alLoadedLineItemMasterIDs.Clear();
                foreach (clsLineItemMaster oLIM in this.LineItemMasters)
                    m_alLoadedLineItemMasterIDs.Add(oLIM.LineItemMasterID);
            }

            // Contains checks keep each ID in the list once, even when it appears in both the
            // delete IDs and the delete list.
            foreach (Guid oLineItemMasterID in m_alDeleteLineItemMasterIDs)
            {
                if (!m_alLoadedLineItemMasterIDs.Contains(oLineItemMasterID))
                    m_alLoadedLineItemMasterIDs.Add(oLineItemMasterID);
            }

            if (DeletedLinesOnly)
            {
                foreach (clsLineItemMaster oLIM in this.LineItemMasterListToDelete)
                {
                    if (!m_alLoadedLineItemMasterIDs.Contains(oLIM.LineItemMasterID))
                        m_alLoadedLineItemMasterIDs.Add(oLIM.LineItemMasterID);
                }
            }
        }

        private static string BuildXPathExpression(XmlNode node)
        {
            string xpath = null;
            if (node.Name.IndexOf("#") < 0)
                xpath = node.Name;

            if (node.ParentNode != null)
            {
                if (xpath != null && xpath.Length > 0)
                    xpath = BuildXPathExpression(node.ParentNode) + "/" + xpath;
                else
                    xpath = BuildXPathExpression(node.ParentNode);
            }

            return xpath;
        }

        // recursive call to process each node that has children
        // the values of the "node" are not processed by this function, only the
        // parent nodes
        private static void ProcessChildren(XmlNode node, XmlDocument oldXML, HistoryEntryDetailHeaderList list)
        {
            if (node.HasChildNodes)
            {
                foreach (XmlNode child in node.ChildNodes)
                {
                    if (!child.HasChildNodes)
                        ProcessNode(child, oldXML, list);
                    else
                        ProcessChildren(child, oldXML, list);
                }
            }
            else
            {
                ProcessNode(node, oldXML, list);
            }
        }

        /// <summary>
        /// Tests whether price has been overriden on any line item in the quote.
        /// </summary>
        /// <returns></returns>
        public bool HasOverRiddenPrice()
        {
            bool bHasOverRiddenPrice = false;
            foreach (clsLineItemMaster oLIM in LineItemMasters)
            {
                foreach (clsLineItem oLI in oLIM.LineItems)
                {
                    // The break leaves only the inner loop. The outer loop keeps running, but the
                    // result stays true once it has been set.
                    if (oLI.HasOverRiddenPrice())
                    {
                        bHasOverRiddenPrice = true;
                        break;
                    }
                }
            }
            return bHasOverRiddenPrice;
        }

        /// <summary>
        /// Tests whether the customer price has been overridden on any line item in the quote.
        /// </summary>
        /// <returns></returns>
        public bool HasOverRiddenCustomerPrice()
        {
            bool bHasOverRiddenPrice = false;
            foreach (clsLineItemMaster oLIM in this.LineItemMasters)
            {
                foreach (clsLineItem oLI in oLIM.LineItems)
                {
                    //Skip order lines where the parent order has already been used as the package line, as the customer price and quantity for those lines doesn't matter.
                    if (oLI.SpecialOrderUnit || oLI.OverrideCustomerPrice == false)
                        continue;

                    bHasOverRiddenPrice = true;
                    break;
                }

                // The inner break only leaves the line loop, so this check also stops the outer
                // loop.
                if (bHasOverRiddenPrice == true)
                    break;
            }

            return bHasOverRiddenPrice;
        }

        /// <summary>
        /// Returns true if the quote has any special order data. Used to track the progress of the special order. If all of the special order quote fields are set
        /// too their default values, then false will be returned.
        /// </summary>
        /// <returns></returns>
        public bool HasSpecialOrderData()
        {
            //Note: the checks to see if the special order fields have been modified from default values and needed.

            if (this.SpecialOrderApproval == true)
                return true;

            if (this.SpecialOrderApprovalNotes != null && this.SpecialOrderApprovalNotes.Length > 0)
                return true;

            if (this.SpecialOrderAttachmentFileName != null && this.SpecialOrderAttachmentFileName.Length > 0)
                return true;

            if (this.SpecialOrderAttachmentFileNameMulti != null && this.SpecialOrderAttachmentFileNameMulti.Length != 0)
                return true;

            if (this.SpecialOrderAttachmentData != null && this.SpecialOrderAttachmentData.Length != 0)
                return true;

            if (this.SpecialOrderExtraFieldsXml != null && this.SpecialOrderExtraFieldsXml.Length > 0)
                return true;

            if (this.SpecialOrderProcessComplete == true)
                return true;

            if (this.SpecialOrderQuote == true)
                return true;

            // A status ID of 0 or less counts as not set.
            if (this.SpecialOrderStatusID > 0)
                return true;

            if (this.SpecialOrderUserRequestedReview == true)
                return true;

            // Any work status other than None counts as special order data.
            if (this.SpecialOrderWorkStatus != SpecialOrderWorkStatuses.None)
                return true;

            if (this.SpecialOrderQuoteSoft == true)
                return true;

            if (this.SpecialOrderQuantityReapproval == true)
                return true;

            // DateTime.MinValue is treated as "no expiry date set".
            if (SpecialOrderExpireDate != DateTime.MinValue)
                return true;

            return false;
        }

        /// <summary>
        /// This method returns a clone of the current quote that is ready to be stored in the srh.CloneOrder method.
        ///  If CloneLineItems is true: the clone will contain a list of clsLineItemMasters reassigned to new PKIDs as needed.
        ///  If CloneDeletedItems is true: the clone will contain an additional list of deleted clsLineItemMasters reassigned to new PKIDs as needed.
        /// </summary>
        /// <param name="CloneLineItems">Indicates whether to clone the LineItemMasterList.</param>
        /// <param name="CloneDeletedItems">Indicates whether to clone the DeletedLineItemMasterList.</param>
        public clsQuotation SmartClone(bool CloneLineItems, bool CloneDeletedItems)
        {
            return this.SmartClone(CloneLineItems, CloneDeletedItems, null, null, true, true, true);
        }


        /// <summary>
        /// This method returns a clone of the current quote that is ready to be stored in the srh.CloneOrder method.
        ///  If CloneLineItems is true: the clone will contain a list of clsLineItemMasters reassigned to new PKIDs as needed.
        ///  If CloneDeletedItems is true: the clone will contain an additional list of deleted clsLineItemMasters reassigned to new PKIDs as needed.
        /// </summary>
        /// <param name="CloneLineItems">Indicates whether to clone the LineItemMasterList.</param>
        /// <param name="CloneDeletedItems">Indicates whether to clone the DeletedLineItemMasterList.</param>
        /// <param name="LIMsToCopy">List of LineItemMaster to select from this quote</param>
        /// <param name="NewLIMQuantities">Dictionary of LineItemMasterID and the new quantity for THAT specific line item</param>
        /// <param name="GenerateNewLineItemMasterIDs">Indicates whether new unique LineItemMasterIDs will be generated for cloned LineItemMasters.</param>
        /// <param name="GenerateNewLineItemIDs">Indicates whether new unique LineItemIDs will be generated for cloned LineItems.</param>
        /// <param name="SetMasterIDAsOriginalID">Indicates whether to update the LineItemMaster.LineItemMasterOriginalID to the source LineItemMaster.LineItemMasterID of the LI to be cloned. Always true when the GenerateNewLineItemMasterIDs parameters is true.</param>
        public clsQuotation SmartClone(bool CloneLineItems, bool CloneDeletedItems, List<Guid> LIMsToCopy, Dictionary<Guid, float> NewLIMQuantities, bool GenerateNewLineItemMasterIDs, bool GenerateNewLineItemIDs, bool SetMasterIDAsOriginalID)
        {
            return this.SmartClone(CloneLineItems, CloneDeletedItems, LIMsToCopy, NewLIMQuantities, GenerateNewLineItemMasterIDs, GenerateNewLineItemIDs, SetMasterIDAsOriginalID, false);
        }

        /// <summary>
        /// This method returns a clone of the current quote that is ready to be stored in the srh.CloneOrder method.
        ///  If CloneLineItems is true: the clone will contain a list of clsLineItemMasters reassigned to new PKIDs as needed.
        ///  If CloneDeletedItems is true: the clone will contain an additional list of deleted clsLineItemMasters reassigned to new PKIDs as needed.
        /// </summary>
        /// <param name="CloneLineItems">Indicates whether to clone the LineItemMasterList.</param>
        /// <param name="CloneDeletedItems">Indicates whether to clone the DeletedLineItemMasterList.</param>
        /// <param name="LIMsToCopy">List of LineItemMaster to select from this quote</param>
        /// <param name="NewLIMQuantities">Dictionary of LineItemMasterID and the new quantity for THAT specific line item</param>
        /// <param name="GenerateNewLineItemMasterIDs">Indicates whether new unique LineItemMasterIDs will be generated for cloned LineItemMasters.</param>
        /// <param name="GenerateNewLineItemIDs">Indicates whether new unique LineItemIDs will be generated for cloned LineItems.</param>
        /// <param name="SetMasterIDAsOriginalID">Indicates whether to update the LineItemMaster.LineItemMasterOriginalID to the source LineItemMaster.LineItemMasterID of the LI to be cloned. Always true when the GenerateNewLineItemMasterIDs parameters is true.</param>
        /// <param name="UseLatestQuoteHashCodeVersion">Should this quote use a newer type/version of hash code</param>
        public clsQuotation SmartClone(bool CloneLineItems, 
                                       bool CloneDeletedItems, 
                                       List<Guid> LIMsToCopy, 
                                       Dictionary<Guid, float> NewLIMQuantities, 
                                       bool GenerateNewLineItemMasterIDs, 
                                       bool GenerateNewLineItemIDs, 
                                       bool SetMasterIDAsOriginalID,
                                       bool UseLatestQuoteHashCodeVersion)
        {
            // The copy constructor builds the header-level copy. Lines are added below only when
            // requested.
            clsQuotation oClone = new clsQuotation(this);

            if (UseLatestQuoteHashCodeVersion)
                oClone.HashCodeTypeVersion = QuoteHashTypeStatic.LatestHashTypeVersion;

            //Null out the relationship to the original quote template
            //  when the quote is cloned. This way we can do comparisons
            //  against the stored quote to see if it needs to be updated.
            oClone.QuoteTemplateID = 0;

            if (CloneLineItems)
            {
                //Counter for LINumbers
                int iLIMCounter = 0;

                //Clone the Items (from the accessible LineItemMasterList)
                foreach (clsLineItemMaster oLIM in this)
                {
                    if (LIMsToCopy == null || LIMsToCopy.Contains(oLIM.LineItemMasterID))
                    {
                        // if we are allowing renumbering of the lines
                        // those booked will then need to be incremented past the GetNextLineNumber
                        // if those booked lines are in the same order as the above lines
                        int iLINumber;
                        // Without manual renumbering, the first copied line takes the quote's
                        // starting number and each later line takes the clone's next free number.
                        // This keeps the copied lines sequential even when LIMsToCopy skips some
                        // lines. With manual renumbering, the source number is kept.
                        if (!AllowManualLineRenumbering)
                        {
                            if (iLIMCounter == 0)
                                iLINumber = m_iLineNumberStart;
                            else
                                iLINumber = oClone.NextLineItemMasterNumber;
                        }
                        else
                        {
                            iLINumber = oLIM.Number;
                        }

                        // The SmartClone overload used for deleted lines below takes only a
                        // number, so ID regeneration applies here to live lines only.
                        clsLineItemMaster oTempLIM = oLIM.SmartClone(iLINumber, GenerateNewLineItemMasterIDs, GenerateNewLineItemIDs, SetMasterIDAsOriginalID);
                        
                        //If a new quantity has been specified for the cloned line, then set it.
                        if (NewLIMQuantities != null && NewLIMQuantities.ContainsKey(oLIM.LineItemMasterID))
                            oTempLIM.SetPricesQuantity(NewLIMQuantities[oLIM.LineItemMasterID], true, true);

                        oClone.AddLineItemMaster(oTempLIM);
                        iLIMCounter++;
                    }
                }
                //Now record this quote's existing LIM ids so we know to delete them on save
                this.SetLoadedLineItemMasters(false);
            }
            if (CloneDeletedItems)
            {
                //Counter for LINumbers
                int iDLIMCounter = 0;

                //Now handle the deleted items
                foreach (clsLineItemMaster oLIM in LineItemMasterListToDelete)
                {
                    if (iDLIMCounter == 0)
                        oClone.AddLineItemMaster(oLIM.SmartClone(m_iLineNumberStart));
                    else
                        oClone.AddLineItemMaster(oLIM.SmartClone(oClone.NextLineItemMasterNumber));
                    iDLIMCounter++;
                }
            }

            //clone the header so we don't have dirty state going past a save
            oClone.QuoteHeader = this.QuoteHeader.SmartClone();

            oClone.TestCodes = TestCodes.Clone();

            return oClone;
        }

        public clsQuotation SmartClone()
        {
            return this.SmartClone(true, false, null, null, true, true, true);
        }

        public clsQuotation SmartClone(bool CloneLineItems)
        {
            return this.SmartClone(CloneLineItems, false);
        }

        public void CloneDeletedLines(clsQuotation Quote, bool SaveDeletedFlag)
        {
            // Each deleted line is renumbered to the target quote's next number, and the Deleted
            // flag is set the same way on the master and on all its lines.
            foreach (clsLineItemMaster oLine in LineItemMasterListToDelete)
            {
                clsLineItemMaster oTempLIM = oLine.SmartClone(Quote.NextLineItemMasterNumber);
                oTempLIM.Deleted = SaveDeletedFlag;

                foreach (clsLineItem oLI in oTempLIM.LineItems)
                    oLI.Deleted = SaveDeletedFlag;

                Quote.AddLineItemMaster(oTempLIM);
            }
        }

        /// <summary>
        /// Determines if all Line items in a given order have already been booked with the same custom Hashcode. This will be used
        /// to determine if locked lines should be updated on reCalc.
        /// </summary>
        public bool AllLIMsAlreadyBookedWithSameCustomHash()
        {
            // With no LineItemMasters, the result is true.
            bool allLinesBookedAndUnchanged = true;

            foreach (clsLineItemMaster oLIM in LineItemMasters)
            {
                // A LIM whose current custom hash differs from the hash recorded at integration
                // has changed since booking, so the answer is false at once.
                if ((oLIM.CustomHashCode != oLIM.CustomIntegrationHashCode))
                {
                    allLinesBookedAndUnchanged = false;
                    break;
                }


                foreach (clsLineItem oLine in oLIM.LineItems)
                {
                    // A package line is a booked PO line numbered 0 with a zero order quantity but
                    // a nonzero quote quantity. When one is found, the rest of this LIM's lines
                    // are not checked and the LIM counts as booked.
                    if (oLine.POLineItem != null && oLine.Number == 0 && oLine.POLineItem.OrderQty == 0 && oLine.Quantity != 0 && oLine.POLineItem.BookDate != DateTime.MinValue)
                    {
                        allLinesBookedAndUnchanged = true; //package line
                        break;
                    }
                    else if (oLine.POLineItem == null || oLine.POLineItem.BookDate == DateTime.MinValue)
                    {
                        allLinesBookedAndUnchanged = false;
                        break;
                    }
                }

                if (!allLinesBookedAndUnchanged)
                    break;
            }

            return allLinesBookedAndUnchanged;
        }

        /// <summary>
        /// Calculates the total dealer price on all line items. Optionally includes packing charge.
        /// If optionally included, it will either use quantity, or no quantity.
        /// </summary>
        /// <param name="PackingChargeInHandling">If optionally included, it will either use quantity, or no quantity.</param>
        /// <param name="PackingChargeUseQuantity">If true: packaging charge is factored in per line item quantity. If false: packaging charge is flat per line item count.</param>
        /// <returns></returns>
        public double GetTotalDealerPrice(bool PackingChargeInHandling, bool PackingChargeUseQuantity)
        {
            double dTotal = 0.0;

            foreach (clsLineItemMaster oLIM in this.LineItemMasters)
            {
                foreach (clsLineItem oLine in oLIM.LineItems)
                {
                    // Deleted and canceled lines are left out of the dealer total.
                    if (!oLine.Deleted && oLine.Canceled == CanceledStatus.False)
                    {
                        dTotal += (oLine.DealerPrice * oLine.Quantity);

                        // The packing charge is added here only when it is not part of handling.
                        // For example, a charge of 5 on a line with quantity 3 adds 15 per
                        // quantity, or 5 if it is flat.
                        if (!PackingChargeInHandling && oLine.PackingCharge > 0)
                            dTotal += PackingChargeUseQuantity ? (oLine.PackingCharge * oLine.Quantity) : oLine.PackingCharge;
                    }
                }
            }

            if (this.SetupCharges != null)
                dTotal += SetupCharges.GetDealerPrice();

            // Handling, misc, shipping, the two taxes and the surtax are added once per quote, not
            // per line.
            dTotal += (this.TotalDealerH + this.TotalDealerMisc + this.TotalDealerSH + this.TotalDealerTax1 + this.TotalDealerTax2 + Convert.ToDouble(this.TotalSurtaxAmt));

            return dTotal;
        }

        ///<summary>
        /// Returns the total dollar amount of all cash deposits associated with this quote.
        ///</summary>
        public decimal CashDepositsTotal(bool includeIncomplete)
        {
            // With no payments, the total is 0.
            if (this.QuotePayments != null)
                return QuotePayments.GetPaymentTotal(this, includeIncomplete);

            return 0;
        }

        ///<summary>
        /// Returns the total dollar amount of all cash deposits associated with this quote.
        ///</summary>
        public decimal CashDepositsTotal()
        {
            return this.CashDepositsTotal(false);
        }

        /// <summary>
        /// Determines what order type should be selected for this quote based on it's 
        /// HardcodedType attribute and whether the quote is a return quote or service quote.
        /// </summary>
        /// <param name="alOrderTypes">Dealer's OrderTypeList</param>
        public OrderType GetHardcodedOrderType(OrderTypeList alOrderTypes)
        {
            OrderType oOrderType = null;
            OrderTypeHardcodedType eHardType = OrderTypeHardcodedType.None;
            // Returns and service orders combine into ServiceQuoteWithReturns. Returns alone give
            // ReturnQuote, and a service order alone gives ServiceQuote.
            if (this.ContainsReturns)
                eHardType = OrderTypeHardcodedType.ReturnQuote;
            if (this.ChildType == ChildQuoteTypes.ServiceOrder)
            {
                if (eHardType == OrderTypeHardcodedType.ReturnQuote)
                    eHardType = OrderTypeHardcodedType.ServiceQuoteWithReturns;
                else
                    eHardType = OrderTypeHardcodedType.ServiceQuote;
            }

            // if no hardcoded hard type...no point in iterating
            if (eHardType != OrderTypeHardcodedType.None)
            {
                foreach (OrderType oType in alOrderTypes)
                {
                    if (oType.HardcodedType == eHardType)
                    {
                        oOrderType = oType;
                        break;
                    }
                    // if needed order type is ServiceQuoteWithReturns and matching type not found, try the
                    // generic service quote...it will be good enough
                    else if (eHardType == OrderTypeHardcodedType.ServiceQuoteWithReturns && oType.HardcodedType == OrderTypeHardcodedType.ServiceQuote)
                    {
                        oOrderType = oType;
                    }
                }
            }
            // Null is returned when the quote needs no hardcoded type or the list has no matching
            // type.
            return oOrderType;
        }

        /// <summary>
        /// Locks lines in the order that have any branded products for which the brand is not
        /// on the list.
        /// </summary>
        /// <param name="brandsAllowed">null means no users perms assigned, implying no risk of denying access</param>
        public void LockLinesWithDisallowedBrands(List<int> brandsAllowed)
        {
            // A null list means no brand permissions are assigned, so no lines are locked. An
            // empty list is not null, so every branded line with a brand is checked.
            if (brandsAllowed == null) return;

            foreach (clsLineItemMaster pLIM in LineItemMasters)
            {
                // Only branded LIMs are checked. When one is disallowed, every line in that LIM is
                // locked, not just the line with the disallowed brand.
                if (pLIM.Branded && LineHasDisallowedBrand(pLIM, brandsAllowed))
                {
                    foreach (clsLineItem pLI in pLIM.LineItems)
                        pLI.IsLocked = true;
                }
            }

        }

        public void OnSetQuoteDirty(bool heavy, clsQuotation quote)
        {
            // Nothing happens when no handler is attached.
            if (QuoteSetDirty != null)
                QuoteSetDirty(heavy, quote);
        }

        /// <summary>
        /// Lists the LIMs whose cultures disagree with the given culture ID
        /// </summary>
        /// <param name="iCultureID"></param>
        /// <returns></returns>
        public List<Guid> GetLIMsInDifferentCulture(int iCultureID)
        {
            List<Guid> dlError = new List<Guid>();
            foreach (clsLineItemMaster pLIM in LineItemMasters)
            {
                // Lines in the invariant culture count as matching any culture.
                if (pLIM.PKCultureID != iCultureID && pLIM.PKCultureID != CultureInfo.InvariantCulture.LCID)
                    dlError.Add(pLIM.LineItemMasterID);
            }
            return dlError;
        }

        /// <summary>
        /// Reports whether the quote's lead times have all been calculated.
        /// </summary>
        public bool LeadTimesComplete()
        {
            foreach (clsLineItemMaster pLIM in LineItemMasters)
            {
                foreach (clsLineItem pLI in pLIM.LineItems)
                {
                    if (pLI.ConfiguratorType == ConfiguratorTypes.WindowAndDoor && !pLI.IsPKGenerated && 
                        pLI.LeadTime == LeadTimeStatic.LEAD_TIME_NOT_CALCULATED && !pLI.Deleted && pLI.Canceled != CanceledStatus.True)
                        return false;
                    foreach (clsLineItem pMLI in pLI.LineItems)
                    {
                        if (pMLI.ConfiguratorType == ConfiguratorTypes.WindowAndDoor && !pMLI.IsPKGenerated && 
                            pMLI.LeadTime == LeadTimeStatic.LEAD_TIME_NOT_CALCULATED && !pMLI.Deleted && pMLI.Canceled != CanceledStatus.True)
                            return false;
                    }
                }
            }
            return true;
        }

        public ZALDETIA.CommonLibrary.Preferences.QuotingPreferences GetPricingPreferences()
        {
            ZALDETIA.CommonLibrary.Preferences.QuotingPreferences pricingPreferences
                = new ZALDETIA.CommonLibrary.Preferences.QuotingPreferences()
                {
                    MarginAmt = this.MarginAmtPreference,
                    MarginPct = this.MarginPctPreference,

                    CPCMarkupAmt = this.CPCMarginAmtPreference,
                    CPCMarkupPct = this.CPCMarginPctPreference,

                    Tax1 = this.Tax1Preference,
                    Tax2 = this.Tax2Preference,

                    FreightAmt = this.FreightAmtPreference,
                    FreightPct = this.FreightPctPreference,
                    LaborAmt = this.LaborAmtPreference,
                    LaborPct = this.LaborPctPreference,
                    FreightTaxable = this.FreightTaxablePreference,
                    LaborTaxable = this.LaborTaxablePreference,

                    TwoStepMarkupAmt = this.TwoStepMarginAmtPreference,
                    TwoStepMarkupPct = this.TwoStepMarginPctPreference,

                    DiscountCodes = this.DiscountCodePreferences,
                    MarkupTypeFromDealerPoint = this.MarkupTypeFromDealerPoint,
                    PricingProfileID = this.PricingProfile == null ? null : (int?)this.PricingProfile.ProfileID
                };


            return pricingPreferences;
        }

        /// <summary>
        /// Returns whether or not any lines on the quote have been impacted by any applied promotions.
        /// Logic copied from ZALDETIA.MarketingSystem.Components.PromotionRules.cs:IsQuoteQual(clsQuotation cur_quote)
        /// to cover the case of an exact quantity match with a promotion being impacted by a different line on quote.
        /// </summary>
        public bool HasAppliedPromotions()
        {
            bool hasAppliedPromotions = false;
            foreach (clsLineItemMaster LIM in this.LineItemMasters)
            {
                foreach (clsLineItem LI in LIM.LineItems)
                {
                    if (LI.AppliedPromotions.Count > 0)
                    {
                        hasAppliedPromotions = true;
                        break;
                    }
                    // Child lines of each line are also checked for applied promotions, one level
                    // down.
                    foreach (clsLineItem localLine in LI.LineItems)
                    {
                        if (localLine.AppliedPromotions.Count > 0)
                        {
                            hasAppliedPromotions = true;
                            break;
                        }
                    }
                    if (hasAppliedPromotions)
                        break;
                }
                if (hasAppliedPromotions)
                    break;
            }
            return hasAppliedPromotions;
        }

        public bool HasAppliedTieredPromotions()
        {
            bool hasAppliedTieredPromotions = false;
            foreach (clsLineItemMaster LIM in this.LineItemMasters)
            {
                if (LIM.DoesTieredPricingExist())
                {
                    hasAppliedTieredPromotions = true;
                    break;
                }
            }
            return hasAppliedTieredPromotions;
        }

        /// <summary>
        /// If true, VSI should pass quantity through to warehouse(s), preventing reduction of requests
        /// by local inventory calculations. 
        /// </summary>
        public bool ForceReorderFromVendor { get; set; }

        /// <summary>
        /// If true, the fabric install warranty should be for 3 years, instead of a lifetime.
        /// </summary>
        public bool ExtendedInstallWarranty { get; set; }

        #region QuoteMethods

        [DealerXMLExport(true, false, true, "Development Fund Status")]
        public DevFundStatuses DevFundStatus
        {
            get { return m_eDevFundStatus; }
            set { m_eDevFundStatus = value; }
        }

        [DealerXMLExport(true, false, true, "Development Fund Date")]
        public DateTime DevFundDate
        {
            get { return m_dtDevFundDate; }
            set { m_dtDevFundDate = value; }
        }

        [DealerXMLExport(true, false, true, "Development Fund Calculated Value")]
        public decimal DevFundEst
        {
            get { return m_decDevFundEst; }
            set { m_decDevFundEst = value; }
        }

        public List<string> AssociatedProductGroups
        {
            get { return m_lAssociatedProductGroups; }
            set { m_lAssociatedProductGroups = value; }
        }

        public List<string> BaseProductGroups
        {
            get { return m_lBaseProductGroups; }
            set { m_lBaseProductGroups = value; }
        }
        #endregion

        /// <summary>
        /// Indicates whether or not the quote is a shell created from the quote template creation tool
        /// </summary>
        public bool QuoteShell { get; set; }

        /// <summary>
        /// Tracks the number of times that a quote was loaded for the purpose of ordering, so we can guage how much
        /// impact we were making with the IsOrdering flag.
        /// </summary>
        public int NumberOfTimesOrdered { get; set; }

        /// <summary>
        /// What are we building
        /// </summary>
        public WebContainerType WebContainerType { get; set; }

        #region Brand Total Methods

        /// <summary>
        /// Gets the brand total for every brand in the quote
        /// </summary>
        /// <returns>A brand to Brand Total Dictionary</returns>
        public BrandTotalList GetBrandTotals()
        {
            // The cast picks the list overload, so the null argument is not ambiguous with the
            // clsLineItemMaster overload. Guid.Empty means no line is removed.
            return GetBrandTotals((LineItemMasterList)null, Guid.Empty);
        }

        /// <summary>
        /// Gets the brand total for a given brand within the quote
        /// </summary>
        /// <param name="brandID">The brand to get the total for</param>
        /// <returns>The brand total grouping for the order. A non empty BrandTotal will be returned even if there are no items with the brand.</returns>
        public BrandTotal GetBrandTotal(int brandID)
        {
            // A brand with no lines still gets a zeroed BrandTotal, never null.
            BrandTotal retVal = new BrandTotal();

            foreach (clsLineItemMaster currentLineItemMaster in this.LineItemMasters)
            {
                if (currentLineItemMaster.BrandID == brandID)
                {
                    // The master quantity is added once per LIM, while the prices are summed per
                    // line using each line's own quantity.
                    float quantity = currentLineItemMaster.Quantity;
                    double customerListPrice = 0;
                    double customerPrice = 0;

                    foreach (clsLineItem li in currentLineItemMaster.LineItems)
                    {
                        customerListPrice += Pricing.ComputeExtendedPrice(li.Quantity, li.CustomerListPrice);
                        customerPrice += Pricing.ComputeExtendedPrice(li.Quantity, li.CustomerPrice);
                    }

                    retVal.Quantity += quantity;
                    retVal.CustomerListPrice += customerListPrice;
                    retVal.CustomerPrice += customerPrice;
                }
            }

            return retVal;
        }

        public BrandTotal GetBrandTotal(LineItemMasterList oLineItemMasters)
        {
            BrandTotal retVal = new BrandTotal();

            // Every LIM in the given list is summed whatever its brand, unlike the brand ID
            // overload.
            foreach (clsLineItemMaster currentLineItemMaster in oLineItemMasters)
            {
                float quantity = currentLineItemMaster.Quantity;
                double customerListPrice = 0;
                double customerPrice = 0;

                foreach (clsLineItem li in currentLineItemMaster.LineItems)
                {
                    customerListPrice += Pricing.ComputeExtendedPrice(li.Quantity, li.CustomerListPrice);
                    customerPrice += Pricing.ComputeExtendedPrice(li.Quantity, li.CustomerPrice);
                }

                retVal.Quantity += quantity;
                retVal.CustomerListPrice += customerListPrice;
                retVal.CustomerPrice += customerPrice;
            }

            return retVal;
        }

        /// <summary>
        /// Gets the brand total for every brand within the quote with an additional line item
        /// </summary>
        /// <param name="additionalLineItem">The line item to add</param>
        /// <returns>A dictionary of book to brand totals</returns>
        public BrandTotalList GetBrandTotals(clsLineItemMaster additionalLineItem)
        {
            LineItemMasterList additionalLineItems = new LineItemMasterList();
            additionalLineItems.Add(additionalLineItem);

            return GetBrandTotals(additionalLineItems, Guid.Empty);
        }

        /// <summary>
        /// Gets the brand total for every brand within the quote with an additional line item
        /// </summary>
        /// <param name="additionalLineItem">The line item to add</param>
        /// <param name="lineItemMasterIDToRemove">the line item to be removed from the total if the line is edited after being added for repricing.</param>
        /// <returns>A dictionary of book to brand totals</returns>
        public BrandTotalList GetBrandTotals(clsLineItemMaster additionalLineItem, Guid lineItemMasterIDToRemove)
        {
            LineItemMasterList additionalLineItems = new LineItemMasterList();
            additionalLineItems.Add(additionalLineItem);

            return GetBrandTotals(additionalLineItems, lineItemMasterIDToRemove);
        }

        /// <summary>
        /// Gets the brand total for every brand with the quote with the added line items
        /// </summary>
        /// <param name="additionalLineItems">The line items to add</param>
        /// <returns>A dictionary of book to brand totals</returns>
        public BrandTotalList GetBrandTotals(LineItemMasterList additionalLineItems)
        {
            return GetBrandTotals(additionalLineItems, Guid.Empty);
        }

        /// <summary>
        /// Gets the brand total for every brand within the quote with an additional list of line items, where LIMs will be removed if 
        /// they match the Guid.
        /// </summary>
        /// <param name="additionalLineItems">The line items to add</param>
        /// <param name="lineItemMasterIDToRemove">the line item to be removed from the total if the line is edited after being added for repricing.</param>
        /// <returns>A dictionary of book to brand totals</returns>
        public BrandTotalList GetBrandTotals(LineItemMasterList additionalLineItems, Guid lineItemMasterIDToRemove)
        {
            LineItemMasterList allLineItemMasters = new LineItemMasterList();
            BrandTotalList retVal = new BrandTotalList();
            BrandTotal brandTotal = null;

            int brandID;
            float quantity;
            double customerListPrice;
            double customerPrice;
            clsLineItemMaster lineItemMasterToRemove = null;

            // The totals work on a new list, so appending the additional lines never changes the
            // quote's own LineItemMasters.
            allLineItemMasters.AddRange(this.LineItemMasters);

            // The line to remove is found among the quote's own lines before the additional lines
            // are appended. If the ID also appears on an added line, that added line is never the
            // one skipped.
            if (lineItemMasterIDToRemove != Guid.Empty)
            {
                foreach (clsLineItemMaster currentLineItemMater in allLineItemMasters)
                {
                    if (currentLineItemMater.LineItemMasterID == lineItemMasterIDToRemove)
                    {
                        lineItemMasterToRemove = currentLineItemMater;
                        break;
                    }
                }
            }

            if (additionalLineItems != null && additionalLineItems.Count > 0)
                allLineItemMasters.AddRange(additionalLineItems);

            foreach (clsLineItemMaster currentLineItemMaster in allLineItemMasters)
            {
                brandTotal = null;

                // Reference equality is deliberate. It skips only the quote's own instance of the
                // line being edited, so an added copy with the same LineItemMasterID is still
                // counted, and an edited line is not counted twice.
                if (!object.ReferenceEquals(currentLineItemMaster, lineItemMasterToRemove)) //I know this looks wrong, but we need to reference equals on the object
                {
                    brandID = currentLineItemMaster.BrandID;
                    quantity = currentLineItemMaster.Quantity;
                    customerListPrice = 0;
                    customerPrice = 0;

                    foreach (clsLineItem li in currentLineItemMaster.LineItems)
                    {
                        customerListPrice += Pricing.ComputeExtendedPrice(li.Quantity, li.CustomerListPrice);
                        customerPrice += Pricing.ComputeExtendedPrice(li.Quantity, li.CustomerPrice);
                    }

                    // Totals are keyed by BrandID, and lines of the same brand are summed. For
                    // example, two lines of brand 7 with quantities 2 and 3 give one entry of
                    // quantity 5.
                    if (retVal.ContainsKey(brandID))
                    {
                        brandTotal = retVal[brandID];

                        brandTotal.Quantity = (brandTotal.Quantity + quantity);
                        brandTotal.CustomerListPrice = (brandTotal.CustomerListPrice + customerListPrice);
                        brandTotal.CustomerPrice = (brandTotal.CustomerPrice + customerPrice);
                    }
                    else
                    {
                        brandTotal = new BrandTotal(quantity, customerListPrice, customerPrice);
                        retVal.Add(brandID, brandTotal);
                    }
                }
            }

            return retVal;
        }

        /// <summary>
        ///  Examines the current quote's line items for that that match the current brand id
        ///  or don't match any of the current customers brand
        /// </summary>
        /// <param name="brandID">The brand id being examined</param>
        public LineItemMasterList GetLineItemMastersToReprice(int brandID)
        {
            return GetLineItemMastersToReprice(brandID, false);
        }

        /// <summary>
        ///  Examines the current quote's line items for that that match the current brand id
        ///  or don't match any of the current customers brand
        /// </summary>
        /// <param name="brandID">The brand id being examined</param>
        /// <param name="hasTieredPromotions">Indicates whether the brand id applies to a brand with tier promotions assigned</param>
        public LineItemMasterList GetLineItemMastersToReprice(int brandID, bool hasTieredPromotions)
        {
            LineItemMasterList retVal = new LineItemMasterList();

            foreach (clsLineItemMaster oLIM in this.LineItemMasters)
            {
                if (oLIM.BrandID == brandID)
                {
                    // With tiered promotions, only this brand's lines that have tiered pricing are
                    // returned. Otherwise every line of the brand is returned.
                    if (hasTieredPromotions)
                    {
                        if (oLIM.DoesTieredPricingExist())
                        {
                            retVal.Add(oLIM);
                        }
                    }
                    else
                    {
                        retVal.Add(oLIM);
                    }
                }
            }

            return retVal;
        }

        public bool DoesTieredPricingExistForBrand(int brandID)
        {
            bool tieredPromoExists = false;

            foreach (CustomerPriceItem priceItem in this.CustomerPriceItems)
            {
                // Type is a flag set, so a price item counts as tiered when the Tiered bit is set
                // alongside any other flags.
                if (priceItem.BrandID == brandID && (priceItem.Type & CustomerPriceItem.Types.Tiered) == CustomerPriceItem.Types.Tiered)
                {
                    tieredPromoExists = true;
                    break;
                }
            }

            return tieredPromoExists;
        }

        #endregion
    }
}
