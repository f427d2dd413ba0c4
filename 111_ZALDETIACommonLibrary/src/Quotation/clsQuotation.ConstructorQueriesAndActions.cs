#region Using statements

using System;
using System.Collections;
using System.Collections.Generic;
using System.Data.SqlTypes;
using System.Data.SqlClient;
using System.Xml.Linq;
using System.Xml.XPath;
using System.Xml.Serialization;
using System.Linq;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;

using ZALDETIA.CommonLibrary.ABTesting;

using TraceTool;
using ZALDETIA.CommonLibrary.Hashing;


using WeltaRia.WebCommon;


#endregion

namespace ZALDETIA.CommonLibrary.Quotation
{
    /// <summary>
    /// Summary description for Quotation.
    /// </summary>
    public partial class clsQuotation : WELLERIABinarySerialization
    {
        #region Constructor

        public clsQuotation(PersonalInfoTag oPIT)
        {
            this.oPIT = oPIT;

            gQuotationID = Guid.NewGuid();

            gClientID = Guid.Empty;
            m_gParentClientID = Guid.Empty;

            sQuotationName = CommonLibraryResources.Strings.Unassigned;
            sProjectName = CommonLibraryResources.Strings.Unassigned;
            ProjectID = -1;
            ProjectInfo = new ProjectData();
            OrderVerificationFields = new CustomOrderVerificationFields();
            m_sQuotationAddress = CommonLibraryResources.Strings.Unassigned;
            QuoteDiscounts = new QuoteDiscountList();
            QuoteDiscountTotal = new QuoteDiscountTotals();
            TouchQuote = new TouchQuoteData();

            sxmlCertification = EMPTY_XML;   //starts out empty
            sxmlAcknowledgement = EMPTY_XML;

            sAdditionalFields = "";
            sDropNumber = "";

            sPreferences = null; // will be filled with default values next...

            PricingProfileID = null;

            m_lQuotePayments = new QuotePaymentList();

            m_oQuoteShippingInfo = new QuoteShippingInfo();
            m_alLoadedLineItemMasterIDs = new List<Guid>();
            m_alDeleteLineItemMasterIDs = new List<Guid>();
            ChangeOrderNumber = 0;
            RevisionNumber = -1;

            LinePKAttributes = new clsNameValueList();
            m_alQuoteAttachments = new QuoteAttachmentList();
            m_alDealerVendors = new DealerVendorQuoteList();

            status = QuoteStatus.None;
            m_eManufacturingStatus = ZALDETIA.CommonLibrary.Scheduling.ScheduledStatus.NotScheduled;
            location = QuoteLocations.Normal;
            quotedataversion = 1;
            ViewPhotos = new FENMEROWebViewPhotoList();
            sUserQuoteNumber = "";
            sPONumber = "";
            m_sCPRNumber = "";
            sDealerPONumber = "";
            gJobSiteID = Guid.Empty;
            sTrackingNumber = "";

            sQuoteFlagMessage = "";
            QuoteErrorMessage = "";

            // The creation date is kept if it was already set and defaults to today otherwise.
            if (dtCreationDate == DateTime.MinValue)
                dtCreationDate = DateTime.Today;
            dtDateRequested = DateTime.Today;
            dtOrderDate = DateTime.Today;
            dtShipDate = DateTime.MinValue;
            dtLoadDate = DateTime.MinValue;
            dtCompletionDate = DateTime.MinValue;
            dtFirstOrderDate = DateTime.MinValue;
            PriceLockExpiration = DateTime.MinValue;
            PriceLockReference = DateTime.MinValue;

            WebCustomerID = 0;

            m_iPOStatusCode = 0;
            m_eCanceled = CanceledStatus.False;

            m_btNewQuoteQuestionValues = null;
            m_sToken = "";

            m_bPrefinishSelected = false;
            m_bPrefinishDefaulted = false;

            PromotionID = 0;
            gShippingMethodID = Guid.Empty;

            m_bIsAlternateQuote = false;

            dtLastServerUpdate = DateTime.MinValue;

            QuoteError = QuoteErrors.None;
            eQuoteFlag = QuoteFlags.None;

            bDepositRequired = false;
            bDepositReceived = false;
            bRush = false;
            m_bHold = false;
            RemoveOrderHolds = false;
            bSkipCreditHold = false;

            bQuoteHeaderFieldsChanged = false;
            eFOB = ZALDETIA.CommonLibrary.FOB.NONE;
            bReadOnly = false;
            sIntegrationID = "";
            sIntegrationID2 = "";
            iIntegrationIDINT = 0;
            iIntegrationIDINT2 = 0;
            sDropNumber = "";
            dtOrderAcknowledgementDate = DateTime.MinValue;
            etOrderAcknowledgementType = OrderAcknowledgementTypes.None;
            bSendOrderAcknowledgement = false;

            oLineItemMasterList = new LineItemMasterList(this);
            // Intialize the line item master objects list.
            LineItemMasterListToDelete = new LineItemMasterList();
            alAllLineItemMasters = new ArrayList();

            alSetupCharges = new SetupChargeList();

            TotalFreightCharges = 0.0;

            TotalSalesTax = 0.0;
            TotalDealerTax1 = 0.0;
            TotalDealerTax2 = 0.0;
            TotalDealerSH = 0.0;
            TotalDealerH = 0.0;
            TotalDealerMisc = 0.0;

            TotalDealerHOverRide = false;
            TotalDealerMiscOverRide = false;
            TotalDealerSHOverRide = false;
            TotalDealerTax1OverRide = false;
            TotalDealerTax2OverRide = false;
            gShippingMethodID = Guid.Empty;

            Custom1Tiny = 0;
            Custom2Tiny = 0;
            Custom3Tiny = 0;
            Custom4Tiny = 0;
            Custom5Tiny = 0;
            Custom6Tiny = 0;

            // sPreferences is left null just above so that ResetPreferences fills in the defaults
            // here.
            this.ResetPreferences();

            alAdditionalDiscounts = new clsNamefValueList();

            oShippingInfo = null;
            markupType = MarkupTypes.Markup;
            m_eMarkupTypeFromDealerPoint = MarkupTypes.Neither;

            qtQuoteType = QuoteTypes.Normal;
            ChildType = ChildQuoteTypes.None;
            gTwoStepCompanyID = Guid.Empty;

            alParentQuotes = new QuoteRelationShipList();
            alChildQuotes = new QuoteRelationShipList();

            AllLineItemMasters = new ArrayList();
            LineItemMasters = new LineItemMasterList(this);

            alSpecialHeaderData = new clsNameValueList();
            m_alTouchTimePreferences = new LineItemTouchTimeList();

            //call ClearExtraFields() to initialize the party fields.
            this.ClearExtraFields();

            // Initialize the new data contracts here 
            oQuoteHeader = new clsQuoteHeader();
            client = new ClientsStruct();
            m_oProjOwner = new ClientsStruct();
            lineitems = new EDILineItemsStruct();
            m_sNotes = "";
            m_oOpportunity = new Opportunity();


            // Initialize the new member variables declared for Managed LIM Accessories
            m_ManagedAccessories = new List<ManagedAccessory>();
            m_bManagedAccessoriesDirty = false;


            #region Initialize Export System Collections

            m_iWindowStore = -1;

            sPayTermsCode = "";
            sSalesRepCode = "";

            // These two dates use the SQL smalldatetime minimum rather than DateTime.MinValue.
            m_dtSiteMeasurementDate = SQLHelper.GetMinSmallDateTime();
            m_iSiteMeasurementStatus = SiteMeasurementStatuses.None;

            m_iEventID = 0;

            WarrantyInfo = new QuoteWarrantyInfo();
            
            #endregion
            
            m_dtStartQuoteDate = DateTime.MinValue;
            m_dtStartOrderDate = DateTime.MinValue;
            m_dtStartShipDate = DateTime.MinValue;

            m_dtStopQuoteDate = DateTime.MinValue;
            m_dtStopOrderDate = DateTime.MinValue;
            m_dtStopShipDate = DateTime.MinValue;

            SpecialRoutingCharge = 0.0;
            ShipFullOrder = false;
            PackedForExport = false;
            ClientDisclaimerID = -1;
            POOrderRoutingID = -1;
            m_dtCustomerDeliveryDate = DateTime.MinValue;

            #region Special Order defaults

            m_fPriceAdjustmentFactor = 1;
            m_bSpecialOrderApproval = false;
            m_bSpecialOrderQuote = false;
            m_bSpecialOrderUserRequestedReview = false;
            m_iSpecialOrderStatusID = 0;
            m_eSpecialOrderWorkStatus = SpecialOrderWorkStatuses.None;
            m_sSpecialOrderExtraFieldsXml = "";
            m_bSpecialOrderProcessComplete = false;
            m_sSpecialOrderApprovalNotes = "";
            m_sSpecialOrderAttachmentFileName = null;
            m_btSpecialOrderAttachmentData = null;
            m_sSpecialOrderAttachmentFileNameMulti = null;
            m_btSpecialOrderAttachmentDataMulti = null;
            m_bSpecialOrderQuoteSoft = false;
            m_dtSpecialOrderExpireDate = DateTime.MinValue;
            m_bSpecialOrderQuantityReapproval = false;
            m_sShipHash = "";

            m_iCustomerTaxCodeID = -1;

            #endregion

            m_dtPriceProtectionDate = DateTime.MinValue;
            m_PriceProtection = false;
            m_ePriceProtectionStatus = PriceProtectionStatuses.None;

            #region Credit Memo Defaults
            // Item and child numbering both start at 1.
            m_iNextItemID = 1;
            m_iNextChildNumber = 1;
            m_bIsInvoiced = false;
            m_dRestockPct = 0;

            m_CreditPriorYear = false;
            m_CreditInternal = false;
            m_sCreditRGA = "";
            m_sCreditMemoNumber = "";
            m_sCreditComments = "";
            m_dCreditCashDiscountPct = 0;
            m_sInvoiceID = "";
            m_dCreditDiffAmt1 = 0;
            m_dCreditDiffAmt2 = 0;
            m_dCreditDiffAmt3 = 0;
            #endregion
            
            m_SpecialOrderEngineerOnOrder = false;
            m_dtEngineeringDate = DateTime.MinValue;
            m_gSpecialOrderAssignedToUserID = Guid.Empty;
            m_gSpecialOrderOwnerUserID = Guid.Empty;

            m_dtFirstSentToEngineeringDate = SQLHelper.GetMinSmallDateTime();


            m_gSourceQuoteID = Guid.Empty; 

            m_bMadeDirtyByClickingMainToolbar = false;

            m_dtOrderDateTime = DateTime.MinValue;

            m_bPartialDataOnly = false;

            m_dSessionDefaultDiscount = 0;

            m_eQuoteVerificationStatus = QuoteVerificationStatuses.None;
            m_gQuoteVerificationStatusModifiedUserID = Guid.Empty;
            m_gQuoteVerificationCompletedUserID = Guid.Empty;
            m_bForceQuoteVerification = false;

            m_oPreServerProcessingStatus = QuoteStatus.None;
            m_dELRDFromServer = DateTime.MinValue;

            m_eConstructionType = QuoteConstructionType.NotSpecified;
            m_eConstructionSubType = QuoteConstructionSubType.NotSpecified;

            m_iBusinessSegmentID = 0;
            m_iOrderType = 0;
            m_iCurrencyID = 0;

            m_mTotalSurtaxAmt = 0.0m;
            m_mTotalSurtaxLimit = 0.0m;
            m_mTotalSurtaxRate = 0.0m;

            m_dtLastQuoteHeaderChange = DateTime.MinValue;

            m_bXMLEDIImport = false;
            m_eServiceType = ServiceTypes.NotSpecified;
            m_bPKCustomSetupChargeRemoved = false;
            m_bAllLinesPastLRD = false;

            m_oWorkflowInfo = new QuoteWFInfo();
            m_oTemplateInfo = new TemplateInfo();

            m_lInsuranceCharges = new InsuranceChargeList();

            m_dtRetentionBillDate = DateTime.MinValue;
            m_ShippingBranchID = Guid.Empty;

            TwoStepCompanyMarkupPriceType = TwoStepCompanyMarkupPriceTypes.NotSet;
            TwoStepCompanyDiscounts = new TwoStepCompanyDiscountList();
            ShipDateExclusions = new ShipDateExclusionDictionary();
            ShipDateLocked = false;
            m_dTotalDealerPrice = 0;
            m_dTotalTwoStepPrice = 0;
            m_dTotalCustomerPrice = 0;

            #region InitializeQuoteDiscounts

            QuoteDiscounts = new QuoteDiscountList();

            #endregion

            #region InitializeTouchQuote

            TouchQuote = new TouchQuoteData();

            #endregion

            IsNewQuote = false;
            QuoteShell = false;

            #region Initialize Ordering Fields

            NumberOfTimesOrdered = 0;

            #endregion

            #region Initalize Test Codes

            TestCodes = new ABTestCodeCollection();

            #endregion

            #region HashCodeTypeVersion

            HashCodeTypeVersion = QuoteHashCodeTypeVersion.Legacy;

            #endregion
        }

        #endregion

        #region Queries 

        /// <summary>
        /// Returns true as soon as one master has an assessment without a configuration. An empty
        /// quote returns false.
        /// </summary>
        public bool HasAssessmentLineWithoutConfiguration()
        {
            if (LineItemMasterCount() > 0)
            {
                foreach (clsLineItemMaster lim in LineItemMasters)
                {
                    if (lim.HasAssessmentWithoutConfiguration())
                        return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Determines if a quotation needs to have Touchquote PKs updated.
        /// </summary>
        /// <returns></returns>
        public bool NeedsTouchQuotePKUpdates()
        {
            foreach (clsLineItemMaster lim in LineItemMasters)
            {
                // If we have any line's without the touch quote intact,
                // we need to do the touch quote work.
                if (lim.TouchQuote == null)
                {
                    return true;
                }
                // A product ID of 0 is treated the same as missing touch-quote data. One such line
                // is enough to require the update.
                if (lim.TouchQuote.ProductId == 0)
                {
                    return true;
                }                
            }

            return false;
        }

        public bool HasSpecialOrderLines()
        {
            bool hasSpecialOrderLines = false;
            foreach (clsLineItemMaster lim in LineItemMasters)
            {
                // Stops at the first master with a special-order unit. An empty quote returns
                // false.
                if (lim.HasSpecialOrderUnit())
                {
                    hasSpecialOrderLines = true;
                    break;
                }
            }
            return hasSpecialOrderLines;
        }

        public bool HasSpecialOrderLinesWithNoSetPrices()
        {
            bool hasSpecialOrderLinesWithNoSetPrices = false;
            foreach (clsLineItemMaster lim in LineItemMasters)
            {
                if (lim.HasSpecialOrderLinesWithNoSetPrices())
                {
                    hasSpecialOrderLinesWithNoSetPrices = true;
                    break;
                }
            }
            return hasSpecialOrderLinesWithNoSetPrices;
        }
        #endregion


        #region Actions

        /// <summary>
        /// Sets properties in child line item for template quotes option (three or more child quotes)
        /// </summary>
        /// <param name="ChildLineItem">Child Line Item</param>
        /// <param name="ParentLineItem">Parent Line Item</param>
        private void SetLineItemInChildQuote(clsLineItem ChildLineItem, clsLineItem ParentLineItem, bool ForceResetQuantity)
        {
            // Each child line records which parent line it came from, so the two quotes stay
            // linked line for line.
            ChildLineItem.SourceLineItem = ParentLineItem.LineItemID;
            // Screen lines always get a zero quantity, even when ForceResetQuantity is false.
            // Deeper levels are called with false, so there only screens are zeroed and other
            // nested lines keep their quantities.
            if (ForceResetQuantity || ChildLineItem.IsScreen )
                ChildLineItem.Quantity = 0;

            if (ChildLineItem.LineItems != null)
            {
                for (int i = 0; i < ChildLineItem.LineItems.Count; i++)
                {
                    // Child and parent lines are paired by position at every nesting level. This
                    // recursion assumes the cloned line tree has exactly the same shape as the
                    // parent's; a parent with fewer sub-lines would throw here.
                    SetLineItemInChildQuote(ChildLineItem.LineItems[i], ParentLineItem.LineItems[i], false);
                }
            }
        }

        /// <summary>
        /// The order of precedence is the effective date (an override or the configured default),
        /// then today if no first order date is set, then the order date. The result always has a
        /// value, unlike EffectiveDate.
        /// </summary>
        public DateTime GetDiscountEffectiveDate()
        {
            // the effective date if it exists.
            DateTime? ed = this.EffectiveDate;
            if(!ed.HasValue)
            {
                // if the first order date has not been assigned the use todays date.
                if (FirstOrderDate == DateTime.MinValue)
                    ed = DateTime.Now.Date;
                else // else use the order date
                    ed = OrderDate;
            }
            return ed.Value;
        }

        /// <summary>
        /// Create a Child Quote.
        /// </summary>
        /// <param name="Type"></param>
        /// <returns></returns>
        public clsQuotation CreateChildQuote(ChildQuoteTypes Type)
        {
            return this.CreateChildQuote(Type, false);
        }

        /// <summary>
        /// Create a Child Quote.
        /// </summary>
        /// <param name="Type"></param>
        /// <returns></returns>
        public clsQuotation CreateChildQuote(ChildQuoteTypes Type, bool KeepVendorIndependentPricing)
        {
            // The clone must keep the same line item masters in the same order as this quote. The
            // loop below pairs child and parent masters by index, so a clone that reorders or
            // drops masters would link lines to the wrong source.
            clsQuotation q = this.SmartClone(true, false, null, null, true, true, true, true);

            for (int i = 0; i < LineItemMasters.Count; i++)
            {
                clsLineItemMaster childLIM = q.LineItemMasters[i];
                clsLineItemMaster parentLIM = LineItemMasters[i];

                //For REVISION, MOE check for their unit configuration string
                //Let's fix it 
                string ucstr = childLIM.UnitConfiguration;
                if (!string.IsNullOrEmpty(ucstr))
                {
                    string error = string.Empty;
                    bool error1;
                    childLIM.UnitConfiguration =
                        UnitConfigHash.FixUnitConfig(childLIM, ucstr, ref error, out error1, EnablePOFunctionality);
                    }

                // Links the child master back to its parent master. The child starts with zero
                // quantity, so nothing is counted twice between parent and child.
                childLIM.SourceLineItemMaster = parentLIM.LineItemMasterID;
                childLIM.Quantity = 0;

                for (int j = 0; j < childLIM.LineItems.Count; j++)
                {
                    // Top-level lines are forced to zero quantity. Their sub-lines go through the
                    // recursion with the force flag off.
                    this.SetLineItemInChildQuote((clsLineItem)childLIM.LineItems[j], (clsLineItem)parentLIM.LineItems[j], true);
                }

                // Only Return children mark their masters as returns. ContractAdjustment shares
                // the charge reset below but is not marked as a return.
                if (Type == ChildQuoteTypes.Return)
                {
                    childLIM.ReturnLIM = ReturnLIMTypes.Return;
                }

                // Dealer freight, handling and misc are cleared only on the master's direct lines.
                // Nested lines keep their dealer charges.
                if (Type == ChildQuoteTypes.Return || Type == ChildQuoteTypes.ContractAdjustment)
                {
                    foreach (clsLineItem li in childLIM.LineItems)
                    {
                        li.DealerFreight = 0;
                        li.DealerHandling = 0;
                        li.DealerMisc = 0;
                    }
                }
            }
            //remove all the setup charges here
            q.SetupCharges.Clear();
            q.QuotePayments.Clear();

            //now only xml can do this delta work.
            //fix the child quotes here
            PersonalInfoTag pit = q.PIT;
            pit.gUserID = Guid.Empty;
            q.PIT = pit;
            q.ChildType = Type;
            // A MinValue server update time marks the child as never having been saved to the
            // server.
            q.LastServerUpdate = DateTime.MinValue;

            // Integration keys and the user quote number are cleared so the child does not share
            // external identifiers with its source.
            q.IntegrationID = String.Empty;
            q.IntegrationID2 = String.Empty;
            q.IntegrationIDINT = 0;
            q.IntegrationIDINT2 = 0;

            q.UserQuoteNumber = String.Empty;

            // The child starts as a fresh quote dated today with no first order date. Unless an
            // override is set, that makes its pricing effective date fall back to today.
            q.Status = QuoteStatus.None;
            q.CreationDate = DateTime.Today;
            q.FirstOrderDate = DateTime.MinValue;
            q.OrderDate = DateTime.Today;
            // SourceQuoteID is the only link back to this quote after ChildQuotes and ParentQuotes
            // are cleared below.
            q.SourceQuoteID = this.QuotationID;
            q.DateRequested = DateTime.MinValue;

            q.ManufacturingStatus = ZALDETIA.CommonLibrary.Scheduling.ScheduledStatus.NotScheduled;
            q.PriceLockExpiration = DateTime.MinValue;
            q.PriceLockReference = DateTime.MinValue;
            q.WebCustomerID = 0;

            q.ShipDate = DateTime.MinValue;
            q.CompletionDate = DateTime.MinValue;
            q.LoadDate = DateTime.MinValue;

            // ShipDateControl elements are removed from the header XML so the child does not
            // inherit ship date controls.
            if (q.QuoteHeader != null && q.QuoteHeader.QuoteHeaderXML != null)
            {
                try
                {
                    // If the header XML does not parse, the empty catch leaves it unchanged and
                    // the child is still returned.
                    XDocument doc = XDocument.Parse(q.QuoteHeader.QuoteHeaderXML);
                    var q1 =
                        from node in doc.Descendants("ShipDateControl")
                        select node;
                    q1.ToList<XElement>().ForEach(x => x.Remove());
                    q.QuoteHeader.QuoteHeaderXML = doc.ToString();
                }
                catch
                {

                }
            }
            // Print and Revision children stay editable and drop dealer vendors. TemplateOption
            // children do the same and also get the QuoteTemplate status. Every other type,
            // including Return, Copy and ContractAdjustment, is read-only.
            if (Type == ChildQuoteTypes.Print ||
                Type == ChildQuoteTypes.Revision)
            {
                q.ReadOnly = false;
                q.DealerVendors.Clear();
            }
            else if (Type == ChildQuoteTypes.TemplateOption)
            {
                q.ReadOnly = false;
                q.status = QuoteStatus.QuoteTemplate;
                q.DealerVendors.Clear();
            }
            else
                q.ReadOnly = true;


            // The child starts with no relationships of its own.
            q.ChildQuotes.Clear();
            q.ParentQuotes.Clear();

            // Runs after the header and line changes above. The flag decides whether
            // vendor-independent pricing survives the reset.
            q.ResetLIMFieldsForChildQuote(KeepVendorIndependentPricing);

            // ASO-4281
            q.CurrencyID = CurrencyID;
            q.QuoteVerificationStatus = QuoteVerificationStatuses.None;

            // BIR-7198 -Reset Times Ordered to 0 for new copies
            q.NumberOfTimesOrdered = 0;

            return q;
        }

        /// <summary>
        /// Each distinct stop type appears once, in the order it is first found.
        /// </summary>
        public List<StopTypeEnum> GetAllStopTypesForLIM()
        {
            List<StopTypeEnum> types = new List<StopTypeEnum>();
            foreach (clsLineItemMaster lim in LineItemMasters)
            {
                if (!types.Contains(lim.StopType))
                {
                    types.Add(lim.StopType);
                }
            }
            return types;
        }

        #endregion

        #region Private Fields

        #region ShortCutProperties
        /// <summary>
        /// clsUnitsTotalInfo.RoundPricesBeforeStoring 
        /// </summary>
        private static bool m_RoundPricesBeforeStoring = false;
        /// <summary>
        /// Set to FALSE by default for old quotations and TRUE after we see an updated server (the request will include this value).
        /// </summary>
        public static bool RoundPricesBeforeStoring
        {
            get { return m_RoundPricesBeforeStoring; }
            set { m_RoundPricesBeforeStoring = value; }
        }

        /// <summary>
        /// clsUnitsTotalInfo.PercentRoundingPrecision
        /// </summary>
        private static int m_iPercentRoundingPrecision = 2;
        /// <summary>
        /// Set to 2 for old quotations and the value we are using as default for new quotations.
        /// </summary>
        public static int PercentRoundingPrecision
        {
            get { return m_iPercentRoundingPrecision; }
            set { m_iPercentRoundingPrecision = value; }
        }

        /// <summary>
        /// clsUnitsTotalInfo.GrossMarginRoundingPrecision
        /// </summary>
        private static int m_iGrossMarginRoundingPrecision = 2;
        /// <summary>
        /// Set to 2 for old quotations and the value we are using as default for new quotations.
        /// </summary>
        public static int GrossMarginRoundingPrecision
        {
            get { return m_iGrossMarginRoundingPrecision; }
            set { m_iGrossMarginRoundingPrecision = value; }
        }

        /// <summary>
        /// LineNumberSeed
        /// </summary>
        private static int m_iLineNumberSeed = 1;
        /// <summary>
        /// LineNumberSeed
        /// </summary>
        public static int LineNumberSeed
        {
            get { return m_iLineNumberSeed; }
            set { m_iLineNumberSeed = value; }
        }

        /// <summary>
        /// AllowManualLineRenumbering
        /// </summary>
        private static bool m_bAllowManualLineRenumbering = true;
        /// <summary>
        /// AllowManualLineRenumbering
        /// </summary>
        public static bool AllowManualLineRenumbering
        {
            get { return m_bAllowManualLineRenumbering; }
            set { m_bAllowManualLineRenumbering = value; }
        }

        /// <summary>
        /// clsLineItem.DisableLineRenumberingForSpecialOrder
        /// </summary>
        private static bool m_bDisableLineRenumberingForSpecialOrder = false;
        /// <summary>
        /// clsLineItem.DisableLineRenumberingForSpecialOrder
        /// </summary>
        public static bool DisableLineRenumberingForSpecialOrder
        {
            get { return m_bDisableLineRenumberingForSpecialOrder; }
            set { m_bDisableLineRenumberingForSpecialOrder = value; }
        }

        /// <summary>
        /// SentinelConstants.RetainOriginalShipDateOnAlternate
        /// </summary>
        private static bool m_bRetainOriginalShipDateOnAlternate = false;
        /// <summary>
        /// SentinelConstants.RetainOriginalShipDateOnAlternate
        /// </summary>
        public static bool RetainOriginalShipDateOnAlternate
        {
            get { return m_bRetainOriginalShipDateOnAlternate; }
            set { m_bRetainOriginalShipDateOnAlternate = value; }
        }

        /// <summary>
        /// flag to determine which scenario each book effects ( Its generally depends on  
        /// PriceLockExpiration effective date/ FirstOrdeDate/MinValue(set to today's date)
        /// 0 -( Its generally depends on  PriceLockExpiration effective date/ MinValue(set to today's date)
        /// 1 -Today's Date
        /// 2 -FirstOrderDate
        /// </summary>
        private static int m_iDefaultQuoteEffectiveDate = 0;
        /// <summary>
        /// flag to determine which scenario each book effects ( Its generally depends on  
        /// PriceLockExpiration effective date/ FirstOrdeDate/MinValue(set to today's date)
        /// 0 -( Its generally depends on  PriceLockExpiration effective date/ MinValue(set to today's date)
        /// 1 -Today's Date
        /// 2 -FirstOrderDate
        /// </summary>
        public static int DefaultEffectiveDate
        {
            get { return m_iDefaultQuoteEffectiveDate; }
            set { m_iDefaultQuoteEffectiveDate = value; }
        }

        // the flag determines if the effective date has been overridden.
        private bool m_bIsEffectiveDateOverridden = false;
        /// <summary>
        /// determines if the quote effective date is overridden.
        /// </summary>
        public bool IsEffectiveDateOverridden
        {
            get { return m_bIsEffectiveDateOverridden; }
            set { m_bIsEffectiveDateOverridden = value; }
        }

        /// <summary>
        /// 2014-Mar-10 : While Changing order date -> Get the EffectiveDate value from Quote Header XMK
        /// </summary>
        public void InitializeQuoteEffectiveDate()
        {
            if (this.QuoteHeader != null)
            {
                string quoteEffDateFromDB = this.QuoteHeader.GetStandardQuoteHeaderNodeValue("QuoteEffectiveDate");
                DateTime tempDate = DateTime.MinValue;

                // Only a parseable, non-MinValue header value counts as an override. An empty or
                // unparseable value clears the override flag, so EffectiveDate goes back to the
                // computed default.
                if (!string.IsNullOrEmpty(quoteEffDateFromDB) && DateTime.TryParse(quoteEffDateFromDB, out tempDate) && tempDate != DateTime.MinValue)
                {
                    this.EffectiveDate = tempDate;
                    this.IsEffectiveDateOverridden = true;
                }
                else
                {
                    this.EffectiveDate = null;
                    this.IsEffectiveDateOverridden = false;
                }
            }

            // The special header date falls back to DateRequested when no effective date results.
            // This includes mode 0 with no price lock.
            SetSpecialHeaderDataDate("EffectiveDate", this.EffectiveDate ?? this.DateRequested);
        }

        /// <summary>
        /// The overridden effective date is nullable and also paired with
        /// m_bIsEffectiveDateOverridden; any code that sets one should keep the other in step,
        /// since the flag and the null state can otherwise disagree.
        /// </summary>
        private DateTime? m_oOverriddenEffectiveDate;
        /// <summary>
        /// when auto refresh in QBE book the current flag is set to 'default' and its get effected by
        /// PriceLockExpiration effective date/ FirstOrdeDate/MinValue(set to today's date)
        /// </summary>
        public DateTime? EffectiveDate
        {
            get
            {
                // While overridden, the stored value is returned even if it is null. The setter
                // alone does not turn the override on; IsEffectiveDateOverridden must also be set.
                if (m_bIsEffectiveDateOverridden)
                    return m_oOverriddenEffectiveDate;
                return this.DefaultEffectiveDateValue;
            }
            set
            {
                m_oOverriddenEffectiveDate = value;
            }
        }

        /// <summary>
        /// the default effective date to be used in the quotation.
        /// </summary>
        public DateTime? DefaultEffectiveDateValue
        {
            get
            {
                DateTime? dEffective = null;
                // A price lock always takes priority over the DefaultEffectiveDate setting.
                if (PriceLockExpiration != DateTime.MinValue)
                    dEffective = GetPriceLockEffectiveReferenceDate();
                else
                {
                    // Mode 0, and any value other than 1 or 2, yields null here. Callers then
                    // apply their own fallback.
                    switch (m_iDefaultQuoteEffectiveDate)
                    {
                        case 1: //today's date
                            dEffective = DateTime.Today;
                            break;
                        case 2: //first order date
                            // Mode 2 uses OrderDate once a first order date exists, not
                            // FirstOrderDate itself. For example, a quote first ordered earlier
                            // and re-ordered today with OrderDate set to today resolves to today.
                            dEffective = (FirstOrderDate == DateTime.MinValue) ?
                                    (DateTime?)DateTime.Today : OrderDate;
                            break;
                    }
                }
                return dEffective;
            }
        }

        #endregion

        #region LinePKAttribute

        /// <summary>
        /// Sentinel doesn't have this quote information when it creates the XML. Filled in 
        /// once the XML comes back to the QuoteServer.
        /// </summary>
        public clsNameValueList LinePKAttributes
        {
            get { return m_oLinePKAttributes; }
            set { m_oLinePKAttributes = value; }
        }

        /// <summary>
        /// Call this to generate the cut size information from all the lines of the quote and store it in the LinePKAttributes property,
        /// which you must call LinePKAttributes.Clear() on first if you want this value to be totally accurate.
        /// </summary>
        /// <returns>The number of totals calculated.</returns>
        public int UpdateLinePKAttributes()
        {
            // Looping over the product/assessment/composite/standard level iline's
            Stack<clsLineItem> linesToCheck = new Stack<clsLineItem>();

            // A dictonary to maintain a pairing of both PK position keys and the total square footage for each key. 
            Dictionary<string, float> totalSquareFootagePerPosition = new Dictionary<string, float>();

            // For each LIM in the quotation...
            foreach (object lim in LineItemMasters)
            {
                // ...push all ilines in 
                foreach(clsLineItem line in (clsLineItemMaster)lim)
                {
                    linesToCheck.Push(line);
                }
            }

            while (linesToCheck.Count > 0)
            {
                clsLineItem line = linesToCheck.Pop();

                // If the line has a dealer price override or is not a standard line, skip the (rest of the) loop and continue to the next line item (if available)
                if (line.ConfiguratorType != ConfiguratorTypes.WindowAndDoor || line.OverrideDealerPrice)
                {
                    continue;
                }

                // Composite lines can not have cut size values
                if (line.Number > 0 && !line.UnitType.ToLower().Contains("composite"))
                {
                    // Get the cut sizes from the line extra fields

                    foreach (clsNameValue pk in line.ExtraDataClass.ExtraFields)
                    {
                        float aggregatedSquareFootagePerPosition = 0f;
                        float squareFootagePerPosition = 0f;
                        float totalSquareFootage = 0f;

                        // Ensure value is a valid float
                        if (float.TryParse(pk.Value, out squareFootagePerPosition))
                        {
                            // POs utilize different price points than standard ilines
                            if (line.POLineItem != null)
                            {
                                // PO lines are multiplied by the PO order quantity instead of the
                                // line quantity. For example, 2.5 per unit times an OrderQty of 4
                                // adds 10 to that position.
                                totalSquareFootage = squareFootagePerPosition * line.POLineItem.OrderQty;
                            }
                            else
                            {
                                totalSquareFootage = squareFootagePerPosition * line.Quantity;
                            }

                            // Totals for the same position name accumulate across all lines. For
                            // example, 10 from one line plus 6 from another gives 16.
                            if (totalSquareFootagePerPosition.TryGetValue(pk.Name, out aggregatedSquareFootagePerPosition))
                            {
                                totalSquareFootagePerPosition[pk.Name] += totalSquareFootage;
                            }
                            else
                            {
                                totalSquareFootagePerPosition.Add(pk.Name, totalSquareFootage);
                            }
                        }
                    }
                }

                // Push the line child lines for checking.
                foreach (clsLineItem childLine in line.LineItems)
                {
                    linesToCheck.Push(childLine);
                }
            }

            // Existing attributes are replaced only after the walk finishes, so the result holds
            // only the freshly computed totals.
            LinePKAttributes.Clear();

            // Add key pairs to the LinePKAttributes
            foreach (KeyValuePair<string, float> pair in totalSquareFootagePerPosition)
            {
                // Totals are stored as float text in the current culture's format.
                LinePKAttributes.Add(new clsNameValue(pair.Key, pair.Value.ToString()));
            }

            // Returns the number of distinct positions. A quote with no qualifying lines clears
            // the list and returns 0.
            return LinePKAttributes.Count;
        }

        #endregion

        #region Custom Fields

        private byte m_btCustom1Tiny;
        public byte Custom1Tiny
        {
            get { return m_btCustom1Tiny; }
            set { m_btCustom1Tiny = value; }
        }

        private byte m_btCustom2Tiny;
        public byte Custom2Tiny
        {
            get { return m_btCustom2Tiny; }
            set { m_btCustom2Tiny = value; }
        }

        private byte m_btCustom3Tiny;
        public byte Custom3Tiny
        {
            get { return m_btCustom3Tiny; }
            set { m_btCustom3Tiny = value; }
        }

        private byte m_btCustom4Tiny;
        public byte Custom4Tiny
        {
            get { return m_btCustom4Tiny; }
            set { m_btCustom4Tiny = value; }
        }

        private byte m_btCustom5Tiny;
        public byte Custom5Tiny
        {
            get { return m_btCustom5Tiny; }
            set { m_btCustom5Tiny = value; }
        }

        private byte m_btCustom6Tiny;
        public byte Custom6Tiny
        {
            get { return m_btCustom6Tiny; }
            set { m_btCustom6Tiny = value; }
        }

        #endregion

        #region DALVALIO Line Numbering Settings

        /// <summary>
        /// Line Number starting value, default to 1, used by DALVALIO to control the lien numbering format
        /// </summary>
        private static int m_iLineNumberStart = 1; // clsSession.DefaultLineNumberStart
        /// <summary>
        /// Line Number starting value, default to 1, used by DALVALIO to control the lien numbering format
        /// </summary>
        public static int LineNumberStart
        {
            get { return m_iLineNumberStart; }
            set { m_iLineNumberStart = value; }
        }

        /// <summary>
        /// To denote line with each line have it's own unique minor line number, default to false; 
        /// used by DALVALIO to control the lien numbering format
        /// </summary>
        private static bool m_bUniqueMinorLineNumber = false; // clsSession.DefaultUniqueMinorLineNumber
        /// <summary>
        /// To denote line with each line have it's own unique minor line number, default to false; 
        /// used by DALVALIO to control the lien numbering format
        /// </summary>
        public static bool UniqueMinorLineNumber
        {
            get { return m_bUniqueMinorLineNumber; }
            set { m_bUniqueMinorLineNumber = value; }
        }

        private static bool m_bEnablePOFunctionality = true; // clsSession.DefaultEnablePOFunctionality
        public static bool EnablePOFunctionality
        {
            get { return m_bEnablePOFunctionality; }
            set { m_bEnablePOFunctionality = value; }
        }

        #endregion

        #region DALVALIO Multi Column Buying

        public void ResetUnitConfigurationSerialize()
        {
            foreach (clsLineItemMaster lim in LineItemMasters)
            {
                lim.ResetUnitConfigurationSerialize();
            }
        }

        public void ResetUnitDrawingSerialize()
        {
            foreach (clsLineItemMaster lim in LineItemMasters)
            {
                lim.ResetUnitDrawingSerialize();
            }
        }

        #endregion DALVALIO Multi Column Buying

        /// <summary>
        /// Sort of the List is called only once after the lines are fetched from the server.
        /// It is not called anywhere. When Copy/Move/Add is called, a line is always put at the end of the list.
        /// </summary>
        public void Sort()
        {
            if (LineItemMasters != null)
            {
#pragma warning disable 612, 618
                LineItemMasters.Sort(new LineItemMasterComparer());
#pragma warning restore 612, 618
            }
        }

        #region Public Element/UI Accessors

        /// <summary>
        /// will return the lineitem master object "else" it will return null
        /// </summary>
        /// <param name="ID">ID of the object to look for</param>
        public clsLineItemMaster GetLineItemMaster(Guid ID)
        {
            return LineItemMasters.GetLineItemMaster(ID);
        }

        public void SetCustomLineItemControlVisibility(bool visible)
        {
            foreach (clsLineItemMaster lineItemMaster in this.LineItemMasters)
            {
                lineItemMaster.SetCustomLineItemControlVisibility(visible);
            }
        }

        public void SetChildLineItemVisible(bool visible)
        {
            foreach (clsLineItemMaster lineItemMaster in this.LineItemMasters)
            {
                lineItemMaster.SetChildLineItemVisible(visible);
            }
        }

        /// <summary>
        /// will return the lineitem object "else" it will return null
        /// Doesn't provide the LIM it was found in.
        /// </summary>
        /// <param name="lineitemID">ID of the object to look for</param>
        public clsLineItem GetLineItem(Guid lineitemID)
        {
            clsLineItem item = null;

            foreach (clsLineItemMaster lim in LineItemMasters)
            {
                item = lim.GetLineItem(lineitemID);
                if (item != null)
                    break;
            }

            return item;
        }

        /// <summary>
        /// will return the lineitem object "else" it will return null
        /// Also provides the LIM that the line was found in.
        /// </summary>
        /// <param name="lineitemID">ID of the object to look for</param>
        public clsLineItem GetLineItem(Guid lineitemID, out clsLineItemMaster LIM)
        {
            clsLineItem item = null;

            LIM = null;

            foreach (clsLineItemMaster lim in LineItemMasters)
            {
                // LIM is assigned before each lookup. When the line is not found, the method
                // returns null but LIM holds the last master, or null if there are no masters.
                LIM = lim;              // remember the LIM is at every itteration and pass it back.
                item = lim.GetLineItem(lineitemID);
                if (item != null)
                    break;
            }

            return item;
        }

        public DateTime EarliestLastRevisionDate
        {
            get
            {
                // With partial data the value comes from the server, because the lines may not be
                // loaded.
                if (this.PartialDataOnly)
                {
                    return m_dELRDFromServer;
                }
                else
                {
                    // MaxValue acts as a sentinel for "none found". Lines with a MinValue date are
                    // ignored, and only direct lines of each master are checked.
                    DateTime earliestLastRevisionDate = DateTime.MaxValue;

                    // We want to iterate through all the line items in the other checking 
                    // if it date is the earliest
                    foreach (clsLineItemMaster lim in LineItemMasters)
                    {
                        foreach (clsLineItem li in lim.LineItems)
                        {
                            // Check if this revision date is earlier than the current earliest
                            if (li.EarliestLastRevisionDate != DateTime.MinValue &&
                                li.EarliestLastRevisionDate < earliestLastRevisionDate)
                            {
                                earliestLastRevisionDate = li.EarliestLastRevisionDate;
                            }
                        }
                    }

                    // This should only be the case if no lines are on the quote.
                    if (earliestLastRevisionDate == DateTime.MaxValue)
                        earliestLastRevisionDate = DateTime.MinValue;

                    return earliestLastRevisionDate;
                }
            }
            set { m_dELRDFromServer = value; }
        }

        public DateTime EarliestLastRevisionDateFromServer
        {
            set { this.m_dELRDFromServer = value; }
        }

        public bool AllLinesPastLRD
        {
            get
            {
                if (this.PartialDataOnly)
                {
                    return this.m_bAllLinesPastLRD;
                }
                else
                {
                    bool allLinesPastLastRevisionDate = true;
                    // Loop through all lines in quote to see if they are past LRD.
                    // If any line up to and including layer 1 is NOT then it equates
                    // that all lines are NOT past LRD, we do not care about
                    // anything after layer 1 so it is cut off as layer 2 and anything
                    // past layer 2 is irrelevant
                    // We cannot check the whole quote because we need to
                    // know if all lines are past LRD, not if any single or
                    // more than one lines are past the LRD
                    if (LineItemMasters.Count > 0)
                    {
                        // The break only leaves the inner while loop. The outer loop keeps
                        // scanning other masters, but the result cannot return to true once it is
                        // false.
                        foreach (clsLineItemMaster lim in LineItemMasters)
                        {
                            Stack<clsLineItem> linesToCheck = new Stack<clsLineItem>();
                            foreach (clsLineItem li in lim.LineItems)
                            {
                                linesToCheck.Push(li);
                            }

                            while (linesToCheck.Count > 0)
                            {
                                // We are only concerned about 1 and TBDs
                                clsLineItem line = linesToCheck.Pop();
                                // Unnumbered lines are not judged, but their child lines are still
                                // pushed and checked.
                                if (line.Number > 0)
                                {
                                    // A line with no revision date, or one later than today,
                                    // counts as not past. A date equal to today counts as past.
                                    if (line.LastRevisionDate == DateTime.MinValue ||
                                        line.LastRevisionDate > DateTime.Today)
                                    {
                                        allLinesPastLastRevisionDate = false;
                                        break;
                                    }
                                }
                                // We want to check all the accessory bs only
                                foreach (clsLineItem childLine in line.LineItems)
                                {
                                    linesToCheck.Push(childLine);
                                }
                            }
                        }
                    }
                    else
                    {
                        // A quote with no masters is never reported as all past.
                        allLinesPastLastRevisionDate = false;
                    }

                    return allLinesPastLastRevisionDate;
                }
            }
            set
            {
                this.m_bAllLinesPastLRD = value;
            }
        }


        public bool HasMyBuildLine
        {
            get
            {
                foreach (clsLineItemMaster lim in LineItemMasters)
                {
                    if (lim.MyBuild.HasData())
                        return true;
                }

                return false;
            }
        }

        private bool m_bHasLineItemControlMessages = false;
        public bool HasLineItemControlMessages
        {
            get
            {
                bool hasLineItemControlMessages = false;
                foreach (clsLineItemMaster lim in LineItemMasters)
                {
                    if (lim.IHaveLineItemControlMessages())
                    {
                        hasLineItemControlMessages = true;
                        break;
                    }
                }
                return hasLineItemControlMessages;
            }
        }
        #endregion

        #region Quote Information

        private DateTime m_dtCustomerDeliveryDate;
        public DateTime CustomerDeliveryDate
        {
            get { return m_dtCustomerDeliveryDate; }
            set { m_dtCustomerDeliveryDate = value; }
        }

        public Guid MyBuildTokenId
        {
            get;
            set;
        }

        private bool m_bForceQuoteVerification;
        public bool ForceQuoteVerification
        {
            get
            {
                return m_bForceQuoteVerification;
            }
            set
            {
                m_bForceQuoteVerification = value;
            }
        }

        /// <summary>
        /// summary
        /// </summary>
        public QuoteVerificationStatuses QuoteVerificationStatus
        {
            get { return m_eQuoteVerificationStatus; }
            set { m_eQuoteVerificationStatus = value; }
        }

        /// <summary>
        /// Status of quote that is stored in workflow queue
        /// </summary>
        public int WorkflowQueueQuoteStatus
        {
            get { return m_iWorkflowQueueStatus; }
            set { m_iWorkflowQueueStatus = value; }
        }

        public DateTime WorkflowQueueLastChangedDate
        {
            get { return m_dWorkflowQueueLastChangedDate; }
            set { m_dWorkflowQueueLastChangedDate = value; }
        }

        private Guid m_gQuoteVerificationCompletedUserID = Guid.Empty;
        /// <summary>
        /// summary
        /// </summary>
        public Guid QuoteVerificationCompletedUserID
        {
            get { return m_gQuoteVerificationCompletedUserID; }
            set { m_gQuoteVerificationCompletedUserID = value; }
        }

        private Guid m_gQuoteVerificationStatusModifiedUserID = Guid.Empty;
        /// <summary>
        /// summary
        /// </summary>
        public Guid QuoteVerificationStatusModifiedUserID
        {
            get { return m_gQuoteVerificationStatusModifiedUserID; }
            set { m_gQuoteVerificationStatusModifiedUserID = value; }
        }

        public decimal TotalSurtaxAmt
        {
            get
            {
                return m_mTotalSurtaxAmt;
            }
            set
            {
                // With rounding on, the value is rounded to two places with midpoints away from
                // zero. For example, 1.005m is stored as 1.01m, where banker's rounding would give
                // 1.00m. The flag is static, so it applies to every quotation in the process.
                if (clsQuotation.RoundPricesBeforeStoring)
                {
                    m_mTotalSurtaxAmt = decimal.Round(value, 2, MidpointRounding.AwayFromZero);
                }
                else
                {
                    m_mTotalSurtaxAmt = value;
                }
            }
        }
        #endregion

        #endregion
    }
}
