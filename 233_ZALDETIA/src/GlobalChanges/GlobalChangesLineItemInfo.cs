/*
 * Lets the user pick line items of a quote and apply one set of line values to all of them at
 * once: PO number, project, reason and responsibility codes, reference numbers, reason date,
 * comment and the installed-by-manufacturer flag. The constructor stores the quote, application
 * object, programming-points hooks and quote discount, then fills the line list and shows or hides
 * each group box according to configuration and user security. On Load an empty list closes the
 * form with Cancel. Apply checks the input, asks the LineItemInfoCanSave hook, writes only the
 * non-empty values onto the matching lines in the quote, re-prices lines that get a reason code,
 * reports the changed lines to a hook and closes with OK.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using WeltaRia.ProgrammingPoints;

namespace ZALDETIA.GlobalChanges
{
    /// <summary>
    /// This form is used to display all the line items that AFTER global line item
    /// info changes should be applied to.
    /// </summary>
    public partial class GlobalChangesLineItemInfo : System.Windows.Forms.Form
    {
        #region Class Level Variables

        /// <summary>
        /// Set up in the constructor to open a fixed help topic for this form when help is
        /// requested.
        /// </summary>
        private	HelpProvider hpHelpProvider;

        private const string HELP_FILE_NAME = "CenterPoint.chm";
        /// <summary>
        /// Page inside the help file above; SetHelpKeyword together with HelpNavigator.Topic opens
        /// it directly.
        /// </summary>
        private const string HELP_FILE_TOPIC = "CenterPoint/Global_Changes/Global_Changes_Line_Item_Info_Form.htm";
        /// <summary>
        /// Quote whose line items are listed and then changed in place by Apply.
        /// </summary>
        private ZALDETIA.CommonLibrary.Quotation.clsQuotation m_oQuote = null;
        private ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration m_oAppConfig = null;
        private ZALDETIA.IDataAccess.IDataAccess m_oDataAccess = null;
        private ZALDETIA.ApplicationObject.clsApplicationObject m_oAppObject = null;
        /// <summary>
        /// Replaced by the constructor argument; passed to CanUpdateQuoteDiscount and
        /// UpdateDealerPrice when a reason code re-prices a line.
        /// </summary>
        private float m_fQuoteDiscount = 1;
        /// <summary>
        /// Hooks called before saving (LineItemInfoCanSave), around margin updates, for the
        /// tiered-pricing check and after the changes are applied.
        /// </summary>
        private AProgrammingPoints m_oProgrammingPoints = null;

        /// <summary>
        /// One list box entry; liID is the key Apply uses to find the matching clsLineItem in the
        /// quote.
        /// </summary>
        private class LineItem
        {
            public Guid limID;
            public int limNumber;
            public Guid liID;
            public int liNumber;
            public string liDescription;

            /// <summary>
            /// Supplies the text the list box shows. For example, limNumber 3, liNumber 2 and
            /// description "Door unit" give "3-2 - Door unit". A liNumber of -1 drops the line part
            /// ("3 - Door unit"), and an empty or null description gives only "3-2" or "3".
            /// </summary>
            public override string ToString()
            {
                if (liDescription != null && liDescription.ToString().Length > 0)
                {
                    if (liNumber != -1)
                        return limNumber.ToString() + "-" + liNumber.ToString() + " - " + liDescription.Replace("\n", "").Replace("\r", "").Replace("\t", "");
                    else
                        return limNumber.ToString() + " - " + liDescription.Replace("\n", "").Replace("\r", "").Replace("\t", "");
                }
                else
                {
                    if (liNumber != -1)
                        return limNumber.ToString() + "-" + liNumber.ToString();
                    else
                        return limNumber.ToString();
                }
            }
        }
        #endregion Class Level Variables

        #region Constructor

        /// <summary>
        /// AppObject must not be null, because AppConfig and DataAccess are read from it before
        /// Initialize runs.
        /// </summary>
        public GlobalChangesLineItemInfo(Icon icon, 
                                         clsQuotation oQ, 
                                         clsApplicationObject AppObject, 
                                         AProgrammingPoints ProgrammingPoints, 
                                         float fQuoteDiscount)
        {
            // Must run first, because Initialize fills the controls it creates.
            InitializeComponent();

            // Help
            hpHelpProvider = new HelpProvider();
            // The title-bar help button only appears when the form's MinimizeBox and MaximizeBox
            // are both false.
            HelpButton = true;

            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);
            // Help

            this.Icon = icon;
            // These fields must be set before Initialize: InitializeLineNumbers reads m_oQuote and
            // m_oAppConfig, and LoadCodes reads m_oDataAccess.
            m_oQuote = oQ;
            m_oAppObject = AppObject;
            m_oAppConfig = AppObject.AppConfig;
            m_oDataAccess = AppObject.DataAccess;
            m_fQuoteDiscount = fQuoteDiscount;
            m_oProgrammingPoints = ProgrammingPoints;

            // Runs in the constructor, so the list box is already filled when the Load handler
            // checks whether it is empty.
            Initialize(); 
        }

        #endregion Constructor

        #region Methods

        private void Initialize()
        {
            InitializeLineNumbers();
            InitSections();
        }

        private void InitSections()
        {
            // The project group is only hidden; its text boxes stay empty, and Apply treats empty
            // values as no change.
            this.gbxProjectInfo.Visible = m_oAppObject.AppConfig.ShowLineItemProjectInfo;

            // The codes group shows only when configuration enables it and ValidateSecurity
            // returns false for that key. The combos are loaded only in this case; when the group
            // is hidden they stay empty, SelectedItem stays null and Apply leaves the codes alone.
            if (m_oAppObject.AppConfig.LineItemInfoShowCodes && !m_oAppObject.User.ValidateSecurity("MayNotSeeCodesInfoOnLIInfoScreen"))
            {
                gbCodes.Visible = true;
                LoadCodes();
            }
            else
            {
                gbCodes.Visible = false;
            }
            bool visible = m_oAppObject.AppConfig.ShowLineItemInstallationInfo;
            this.gbInstallation.Visible= visible;

            if (visible)
            {
                // Editable only when the quote header is installable and the user may change the
                // installable flag. If the group is hidden, the combo keeps its default state and
                // Apply leaves Installable as it is unless an index above 0 is selected.
                cboInstalledByManufacturer.Enabled = m_oQuote.QuoteHeader.IsInstallable() && m_oAppObject.UserCanChangeInstallableFlag(m_oQuote);
            }
         
           
        }

        /// <summary>
        /// Fills both code combos, each led by a blank entry with ID -1; reason codes are filtered
        /// to those with AllowOnOrderEntry. It then clears the reference fields, the comment and
        /// the date tick, so the codes group starts empty.
        /// </summary>
        private void LoadCodes()
        {
            ZALDETIA.CommonLibrary.ReasonCodeList oReasonCodeList = m_oDataAccess.GetReasonCodes(false, false, false, false, false, true);

            // Create a blank for our dropdownlist.
            ZALDETIA.CommonLibrary.ReasonCode oBlankReasonCode = new ZALDETIA.CommonLibrary.ReasonCode();
            // An ID of -1 marks the blank entry; ValidateData only checks reason-code rules when
            // the ID is 0 or more.
            oBlankReasonCode.ID = -1;
            oBlankReasonCode.Code = "";

            // Redrawing is suspended while items are added and resumed by EndUpdate below.
            this.cboReasonCode.BeginUpdate();
            this.cboReasonCode.Items.Add(oBlankReasonCode);
            foreach (ZALDETIA.CommonLibrary.ReasonCode oReasonCode in oReasonCodeList)
            {
                if (oReasonCode.AllowOnOrderEntry == true)
                {
                    this.cboReasonCode.Items.Add(oReasonCode);
                }
            }
            // With no selection, SelectedItem is null until the user picks something. Picking the
            // blank entry gives a non-null item with ID -1.
            this.cboReasonCode.SelectedIndex = -1;
            this.cboReasonCode.EndUpdate();

            ZALDETIA.CommonLibrary.ResponsibilityCodeList oResponsibilityCodeList = m_oDataAccess.GetResponsibilityCodes();

            // Create a blank for our dropdownlist.
            ZALDETIA.CommonLibrary.ResponsibilityCode oBlankResponsibilityCode = new ZALDETIA.CommonLibrary.ResponsibilityCode();
            oBlankResponsibilityCode.ID = -1;
            oBlankResponsibilityCode.Code = "";

            this.cboResponsibilityCode.BeginUpdate();
            this.cboResponsibilityCode.Items.Add(oBlankResponsibilityCode);
            foreach (ZALDETIA.CommonLibrary.ResponsibilityCode oResponsibilityCode in oResponsibilityCodeList)
            {
                this.cboResponsibilityCode.Items.Add(oResponsibilityCode);
            }
            this.cboResponsibilityCode.SelectedIndex = -1;
            this.cboResponsibilityCode.EndUpdate();

            this.txtRefSpacerNum.Text = "";
            this.txtRefItemNum.Text = "";
            this.txtRefOrderNum.Text = "";
            this.txtRefSequenceNum.Text = "";
            this.txtComment.Text = "";
            // The designer turns on the picker's check box, so the date counts only when the user
            // ticks it; ValidateData and Apply read Value only when Checked is true.
            this.dtReason.Checked = false;
        }

        /// <summary>
        /// Lists line items from each master in the quote, skipping masters for which
        /// HasAssessmentWithoutConfiguration returns true. With ShowFirstLIOnlyOnLIControl set,
        /// only lines numbered 0 are listed; otherwise every line is listed. Description is used
        /// without a null check.
        /// </summary>
        private void InitializeLineNumbers()
        {
            foreach (clsLineItemMaster oLIM in m_oQuote)
            {
                if (!oLIM.HasAssessmentWithoutConfiguration())
                {
                    if (m_oAppConfig.ShowFirstLIOnlyOnLIControl == true)
                    {
                        Guid limID = oLIM.LineItemMasterID;
                        int limNumber = oLIM.NumberForDisplay;
                        foreach (clsLineItem oLI in oLIM)
                        {
                            if (oLI.Number == 0)
                            {
                                LineItem oNewLI = new LineItem();
                                oNewLI.limID = limID;
                                oNewLI.limNumber = limNumber;
                                oNewLI.liID = oLI.LineItemID;
                                oNewLI.liNumber = oLI.Number;
                                // Line breaks and tabs become spaces so each entry fits on one
                                // list row.
                                oNewLI.liDescription = oLI.Description.Replace('\n', ' ').Replace('\r', ' ').Replace('\t', ' ');
                                this.listBoxLineItems.Items.Add(oNewLI);
                            }
                        }
                    }
                    else
                    {
                        Guid limID = oLIM.LineItemMasterID;
                        int limNumber = oLIM.NumberForDisplay;
                        foreach (clsLineItem oLI in oLIM)
                        {
                            LineItem oNewLI = new LineItem();
                            oNewLI.limID = limID;
                            oNewLI.limNumber = limNumber;
                            oNewLI.liID = oLI.LineItemID;
                            oNewLI.liNumber = oLI.Number;
                            oNewLI.liDescription = oLI.Description.Replace('\n', ' ').Replace('\r', ' ').Replace('\t', ' ');
                            this.listBoxLineItems.Items.Add(oNewLI);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// All rules apply only when a real reason code (ID 0 or more) is selected, so other fields
        /// can be changed without one. After that come a required responsibility code, then a
        /// reference number (the user can override this one), then a date, then a comment. Each
        /// check runs only while bReturn is still true, so the user sees at most one failure
        /// message or question per click.
        /// </summary>
        private bool ValidateData()
        {
            //
            // Returns True if the data to be submitted is valid, False if not.
            //

            bool bReturn = true;

            // Only do validation if a reason code has been spec'd. Otherwise, the user can be updating
            // other info onto the line item.
            ZALDETIA.CommonLibrary.ReasonCode oSelectedReasonCode = (ZALDETIA.CommonLibrary.ReasonCode)this.cboReasonCode.SelectedItem;
            // The null test comes first, so ID is never read from a null selection; the cast on
            // the line before yields null without throwing.
            if (this.cboReasonCode.SelectedItem != null && oSelectedReasonCode.ID >= 0)
            {
                ZALDETIA.CommonLibrary.ResponsibilityCode oSelectedResponsibilityCode = (ZALDETIA.CommonLibrary.ResponsibilityCode)this.cboResponsibilityCode.SelectedItem;

                // Validate a responsibility code is entered
                if (oSelectedResponsibilityCode == null || oSelectedResponsibilityCode.ID < 0)
                {
                    ZALDETIA.CommonLibrary.ZALDETIABox.Show(PrefsGlobalChangesResources.Strings.YouMustEnterAResponsibilityCodeBeforeContinuing, PrefsGlobalChangesResources.Strings.ValidationFailure);
                    bReturn = false;
                }

                // Either a reference order number or a reference spacer number is enough; Trim
                // makes whitespace-only text count as empty. Answering Yes continues with the
                // remaining checks.
                if (bReturn && oSelectedReasonCode.ReferenceRequired)
                {
                    if (txtRefOrderNum.Text.Trim().Length == 0 && 
                        txtRefSpacerNum.Text.Trim().Length == 0)
                    {
                        DialogResult dlg;
                        dlg = MessageBox.Show(PrefsGlobalChangesResources.Strings.AReferenceOrderNumberOrReferenceSpacerCodeShouldBeEnteredBeforeSubmittingWouldYouLikeToContinueAnyway, 
                            PrefsGlobalChangesResources.Strings.ValidationFailure, 
                            MessageBoxButtons.YesNo, 
                            MessageBoxIcon.Question);
                        if (dlg == DialogResult.No)
                        {
                            bReturn = false;
                        }
                    }
                }

                if (bReturn && oSelectedReasonCode.MfgDateRequired)
                {
                    // The date must be ticked in the picker's check box and must not equal
                    // DateTime.MinValue.
                    if (dtReason.Checked == true && dtReason.Value != System.DateTime.MinValue)
                    {
                        // Pass
                        DateTime dt = dtReason.Value;
                    }
                    else
                    {
                        ZALDETIA.CommonLibrary.ZALDETIABox.Show(PrefsGlobalChangesResources.Strings.YouMustSelectAReasonCodeDateBeforeContinuing, PrefsGlobalChangesResources.Strings.ValidationFailure);
                        bReturn = false;
                    }
                }

                if (bReturn && oSelectedReasonCode.CommentRequired)
                {
                    // The text is not trimmed here, so a comment of only spaces passes this check.
                    if (this.txtComment.Text == null || this.txtComment.Text.Length == 0)
                    {
                        ZALDETIA.CommonLibrary.ZALDETIABox.Show(PrefsGlobalChangesResources.Strings.ACommentIsRequiredForThisReasonCode, PrefsGlobalChangesResources.Strings.ValidationFailure);
                        bReturn = false;
                    }
                }
            }

            return bReturn;
        }

        /// <summary>
        /// In MultiExtended mode, setting SelectedIndex adds that item to the selection, so the
        /// loop selects every entry; -1 clears the whole selection. Apply reads only SelectedItems,
        /// so later manual selection changes win over this check box.
        /// </summary>
        private void checkBox1_CheckedChanged(object sender, System.EventArgs e)
        {
            if (this.chkApplyToAll.Checked == true)
            {
                for (int i = 0; i < this.listBoxLineItems.Items.Count; i++)
                {
                    this.listBoxLineItems.SelectedIndex = i;
                }
            }
            else
            {
                this.listBoxLineItems.SelectedIndex = -1;
            }
        }

        /// <summary>
        /// Apply runs four gates in order: a non-empty selection, at least one value entered,
        /// ValidateData, and the LineItemInfoCanSave hook. If any gate fails, the form stays open
        /// with nothing changed.
        /// </summary>
        private void butApply_Click(object sender, System.EventArgs e)
        {
            // Assure that the user does want to apply changes to all the "Selected" lines.
            if (listBoxLineItems.SelectedItems.Count == 0)
            {
                // The form stays open so the user can select lines.
                ZALDETIA.CommonLibrary.ZALDETIABox.Show(PrefsGlobalChangesResources.Strings.PleaseSelectTheLineNumbersThatYouWantTheseChangesToAffect, PrefsGlobalChangesResources.Strings.Error);
                return;
            }

            // Assure that the user actually wants to apply some changes.
            if (this.txtPONumber.Text.Trim().Length == 0 &&
                this.txtProject.Text.Trim().Length == 0 &&
                this.cboReasonCode.SelectedItem == null &&
                this.cboResponsibilityCode.SelectedItem == null &&
                this.dtReason.Checked == false &&
                this.txtRefItemNum.Text.Length == 0 &&
                this.txtRefOrderNum.Text.Length == 0 &&
                this.txtRefSequenceNum.Text.Length == 0 &&
                this.txtRefSpacerNum.Text.Length == 0 &&
                this.txtComment.Text.Length == 0 &&
                this.cboInstalledByManufacturer.SelectedIndex  == 0)
            {
                // Reached only when both text fields are blank, neither combo has a selection, the
                // date is unticked, the reference and comment fields are empty and the
                // installation combo is at index 0. Picking a blank code entry counts as input,
                // because SelectedItem is then non-null.
                ZALDETIA.CommonLibrary.ZALDETIABox.Show(PrefsGlobalChangesResources.Strings.PleaseSelectTheChangesThatYouWantMade, PrefsGlobalChangesResources.Strings.Error);
                return;
            }

            // The hook below is asked only when local validation passes.
            bool bValidateData = this.ValidateData();

            if (bValidateData)
            {
                // Only the four trimmed reference numbers are passed to the hook along with the
                // quote and application object; the capacity of 4 matches them. A false result
                // stops the apply.
                Dictionary<string, object> dicFormValues = new Dictionary<string, object>(4);
                dicFormValues.Add("ReferenceOrder#", this.txtRefOrderNum.Text.Trim());
                dicFormValues.Add("ReferenceItem#", this.txtRefItemNum.Text.Trim());
                dicFormValues.Add("ReferenceSequence#", this.txtRefSequenceNum.Text.Trim());
                dicFormValues.Add("ReferenceSpacer#", this.txtRefSpacerNum.Text.Trim());
                bValidateData = m_oProgrammingPoints.LineItemInfoCanSave(m_oQuote, null, null, m_oAppObject, dicFormValues);
            }

            // Update the data if it's valid
            if (bValidateData)
            {
                // Trimmed once; an empty value keeps each line's existing PO number or project.
                string sPONumber = this.txtPONumber.Text.Trim();
                string sProject = this.txtProject.Text.Trim();

                // Gathers every changed line for the AfterApplyGlobalChangesLineItemInfo hook.
                List<clsLineItem> updatedLines = new List<clsLineItem>(this.listBoxLineItems.Items.Count);

                // Computed once per apply and passed to every margin update below.
                bool useCustomerListPriceCodes = this.m_oAppObject.UseCustomerListPriceCodes(this.m_oQuote.ClientID);
               
                // Loop thru selected items
                foreach (LineItem oLI in this.listBoxLineItems.SelectedItems)
                {
                    // Get the matching line in the quote to update.
                    foreach (clsLineItemMaster oLIM in (ArrayList)m_oQuote.LineItemMasters)
                    {
                        // Once the selected entry's line is found, this flag stops the search
                        // through further masters, so each entry updates at most one line.
                        bool bFound = false;
                        foreach (clsLineItem oLine in oLIM.LineItems)
                        {
                            // Lines are matched by LineItemID, so the list entries stay valid even
                            // if numbering differs.
                            if (oLI.liID == oLine.LineItemID)
                            {
                                if (sPONumber.Length > 0)
                                {
                                    oLine.PONumber = sPONumber;
                                }
                                if (sProject.Length > 0)
                                {
                                    oLine.ProjectName = sProject;
                                }
                                // Any selection is written, including the blank entry, which sets
                                // ReasonCode to -1 and still goes through the pricing path below.
                                if (this.cboReasonCode.SelectedItem != null)
                                {
                                    ZALDETIA.CommonLibrary.ReasonCode oReasonCode = (ZALDETIA.CommonLibrary.ReasonCode)this.cboReasonCode.SelectedItem;
                                    if (oReasonCode != null)
                                    {
                                        oLine.ReasonCode = oReasonCode.ID;

                                        // DiscountPct is a percentage, so 15 becomes 0.15. The
                                        // dealer price is updated only if this override returns
                                        // true, and margins are recalculated only if that update
                                        // also returns true.
                                        if (Pricing.OverrideDealerDiscounts(oLine, oReasonCode.DiscountPct / 100.0, true, PriceModOverrideType.Code, true))
                                        {
                                            bool canUpdateQuoteDiscount = HelperClasses.PricingHelper.CanUpdateQuoteDiscount(m_fQuoteDiscount, m_oQuote, m_oAppObject);
                                            if (Pricing.UpdateDealerPrice(oLine, m_fQuoteDiscount, canUpdateQuoteDiscount, m_oAppObject.AppConfig.DiscountUserEnteredParts))
                                            {
                                                DoesTieredPricingExistForBrandParameters oDoesTieredPricingExistForBrandParameters = new DoesTieredPricingExistForBrandParameters(m_oQuote, oLIM.BrandID);
                                                // Without tiered pricing for the brand (as reported
                                                // by the hook) and on the line, only this line's
                                                // margin is recalculated, wrapped in the Before and
                                                // After margin hooks. Otherwise every master
                                                // returned for the brand is re-priced through the
                                                // tiered-promotion helper, once per matching
                                                // selected line.
                                                if (!m_oProgrammingPoints.DoesTieredPricingExistForBrand(oDoesTieredPricingExistForBrandParameters) && !oLine.DoesTieredPricingExist())
                                                {
                                                    BeforeUpdateMarginParameters oBeforeUpdateMarginParameters = new BeforeUpdateMarginParameters(BeforeUpdateMarginParametersTypes.LineItemInfo, m_oQuote, oLIM, oLine, m_oAppObject);
                                                    m_oProgrammingPoints.BeforeUpdateMargin(oBeforeUpdateMarginParameters);
                                                    
                                                    m_oAppObject.UpdateMarginFromQuote(oLIM, oLine, m_oQuote, true, false, useCustomerListPriceCodes);
                                                    
                                                    AfterUpdateMarginParameters oAfterUpdateMarginParameters = new AfterUpdateMarginParameters(AfterUpdateMarginParametersTypes.LineItemInfo, m_oQuote, oLIM, oLine, m_oAppObject);
                                                    m_oProgrammingPoints.AfterUpdateMargin(oAfterUpdateMarginParameters);
                                                }
                                                else
                                                {
                                                    LineItemMasterList liLineItemMasterList = m_oQuote.GetLineItemMastersToReprice(oLIM.BrandID);
                                                    HelperClasses.PricingHelper.UpdateMarginWithTieredPromotion(m_oProgrammingPoints, m_oQuote, m_oAppObject, useCustomerListPriceCodes, liLineItemMasterList, oLIM.BrandID);
                                                }
                                            }
                                        }
                                    }
                                }
                                // The blank entry writes -1 as the responsibility code.
                                if (this.cboResponsibilityCode.SelectedItem != null)
                                {
                                    ZALDETIA.CommonLibrary.ResponsibilityCode oResponsibilityCode = (ZALDETIA.CommonLibrary.ResponsibilityCode)this.cboResponsibilityCode.SelectedItem;
                                    if (oResponsibilityCode != null)
                                    {
                                        oLine.ResponsibilityCode = oResponsibilityCode.ID;
                                    }
                                }
                                // These reference values are written untrimmed, unlike the trimmed
                                // copies given to the hook above.
                                if (this.txtRefSpacerNum.Text.Length > 0)
                                {
                                    oLine.RefSpacerNum = this.txtRefSpacerNum.Text;
                                }
                                if (this.txtRefItemNum.Text.Length > 0)
                                {
                                    oLine.RefItemNum = this.txtRefItemNum.Text;
                                }
                                if (this.txtRefOrderNum.Text.Length > 0)
                                {
                                    oLine.RefOrderNum = this.txtRefOrderNum.Text;
                                }
                                if (this.txtRefSequenceNum.Text.Length > 0)
                                {
                                    oLine.RefSequenceNum = this.txtRefSequenceNum.Text;
                                }
                                // The same condition ValidateData uses for a valid date.
                                if (this.dtReason.Checked == true &&
                                    this.dtReason.Value != System.DateTime.MinValue)
                                {
                                    oLine.ReasonCodeDate = this.dtReason.Value;
                                }

                                if (this.txtComment.Text.Length > 0)
                                {
                                    oLine.Comment = this.txtComment.Text;
                                }
                                // Index 2 sets Installable and index 1 sets NotInstallable. Index
                                // 0 and -1 (nothing picked) leave the flag alone.
                                if(this.cboInstalledByManufacturer.SelectedIndex > 0) //Update if a change does not = "No Change"
                                {
                                    // Lines marked InstallShip keep their value for any choice.
                                    if (oLine.Installable != Installable.InstallShip)//Don't change it if it is Install/Ship
                                    {
                                        if (cboInstalledByManufacturer.SelectedIndex == 2)
                                        {
                                            oLine.Installable = Installable.Installable;
                                        }
                                        else
                                        {
                                            // A SellInstall line also keeps its value when
                                            // NotInstallable is chosen.
                                            if(oLine.Installable != Installable.SellInstall)
                                            oLine.Installable = Installable.NotInstallable;
                                        }
                                    }
                                }
                                // Added once for each selected entry that found its line.
                                updatedLines.Add(oLine);
                                bFound = true;
                                break;
                            }						
                        }
                        if (bFound)
                        {
                            break;
                        }
                    }
                }

                // The hook is skipped when no selected entry matched a line.
                if (updatedLines.Count > 0)
                {
                    AfterApplyGlobalChangesLineItemInfoInfo parameters = new AfterApplyGlobalChangesLineItemInfoInfo(this.m_oAppObject, this.m_oQuote, updatedLines);
                    this.m_oProgrammingPoints.AfterApplyGlobalChangesLineItemInfo(parameters);
                }

                // Setting DialogResult closes the modal form; the caller sees OK only after
                // changes were written.
                this.DialogResult = DialogResult.OK;
            }
        }

        /// <summary>
        /// The list was filled in the constructor. If it is empty, the user is told so and Cancel
        /// closes a modally shown form before any input.
        /// </summary>
        private void GlobalChangesLineItemInfo_Load(object sender, System.EventArgs e)
        {
            if (this.listBoxLineItems.Items.Count < 1)
            {
                ZALDETIA.CommonLibrary.ZALDETIABox.Show(PrefsGlobalChangesResources.Strings.ThereAreNoLinesThatAllowGlobalPricingChanges, PrefsGlobalChangesResources.Strings.GlobalPricingChanges);
                this.DialogResult = DialogResult.Cancel;
            }
        }
        #endregion Methods
    }
}
