/*
 * Edits one centralized product filter rule: a rule that shows or hides one catalog item for a set
 * of clients and client groupings over a date range. The constructor finds a window-and-door
 * configurator, and through it every combo reads catalog lists for the current brand. When an
 * existing rule is given, it is loaded into the form. Picking a target in cboTarget shows the
 * matching panels and fills the first combo. Each later selection fills the next combo down,
 * ending in the answer list. On save, the selections are turned back into object IDs, a
 * LinkedObjectsForProductGroups target type and a readable description. The rule is then stored,
 * and RuleForAdmin is exposed to the caller.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CallOldParadigm;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.CentralizedProductFiltering;
using ZALDETIA.CommonLibrary.ProductGroups;
using WeltaRia;
using ZALDETIA.AdministrativeUI.AdministrativeUIresources;

namespace ZALDETIA.AdministrativeUI
{
    public partial class FormCentralizedProductFilterRuleEdit : Form
    {
        /// <summary>
        /// Catalog access object; null when no window-and-door configurator exists, and every
        /// catalog-driven handler and the catalog part of LoadRuleIntoForm check for that and do
        /// nothing.
        /// </summary>
        CallConfigurator m_oCNP;
        /// <summary>
        /// Application object supplying the remote SQL data access used to load and save rules and
        /// the client naming used in the save error message.
        /// </summary>
        clsApplicationObject m_oAppObject;
        /// <summary>
        /// Brand passed to every catalog query so the lists only hold items for that brand.
        /// </summary>
        private int m_iBrandID = -1;
        /// <summary>
        /// Stays -1 for a new rule or a copy, so the save call receives -1; set to the loaded
        /// rule's ID only when editing.
        /// </summary>
        private int m_iRuleID = -1;
        /// <summary>
        /// Taken from the loaded rule when editing, passed to the save call, and overwritten by
        /// that call's out parameter so RuleForAdmin reports the stored order.
        /// </summary>
        private int m_iRuleOrder;
        /// <summary>
        /// Null until a save succeeds; the caller reads it after the dialog returns OK to show the
        /// new or changed rule in its list.
        /// </summary>
        public CentralizedProductFilterRuleForAdmin RuleForAdmin { get; private set; }
        /// <summary>
        /// Full series/window set list for the brand, loaded once by HandleSeriesOrWindowSet and
        /// read by SelectSeriesFromDropDown, LoadWindowSets and the brochure branch of
        /// LoadRuleIntoForm.
        /// </summary>
        SeriesWindowSetInfoList lSeriesWindowSetInfo;
        /// <summary>
        /// Fixed four-entry list built by LoadMullQuestions; SetSelectedMullQuestion selects from
        /// it by position, so its order must match the positions used there.
        /// </summary>
        NameIDList oMullQuestions;
        /// <summary>
        /// Wires the form's title-bar help button to a topic in the compiled help file named below.
        /// </summary>
        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

        /// <summary>
        /// ReadOnly only takes effect when a rule is loaded, because EnableReadOnlyMode is called
        /// from LoadRuleIntoForm; a new rule (RuleID -1) always opens editable.
        /// </summary>
        public FormCentralizedProductFilterRuleEdit(clsApplicationObject AppObject, Icon Icon, int BrandID, 
            int RuleID, int ClientHierarchyID, bool AllClients, bool AddAsCopy, bool bReadOnly, string overridePath)
        {
            // Must run first so the designer-created controls exist before the help provider,
            // panels and combos are touched below.
            InitializeComponent();
            //setup help
            //initialize all controls
            hpHelpProvider = new HelpProvider();
            HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            // Panels for targets that need them are shown later by cboTarget_SelectedIndexChanged
            // or LoadRuleIntoForm; starting hidden keeps the save validation from demanding a
            // dimension, series or window set that was never offered.
            pnlDimension.Visible = false;
            pnlSeries.Visible = false;
            pnlWindowSets.Visible = false;

            m_iBrandID = BrandID;
            m_oAppObject = AppObject;
            this.Icon = Icon;
            RuleForAdmin = null;

            ConfiguratorStruct oPlatformConfigurator = null;
            // The first configurator of the window and door type (0) is used. If there is none, m_oCNP stays
            // null and every catalog handler does nothing.
            foreach (ConfiguratorStruct oConfigurator in AppObject.RemoteDataAccessSQL.GetAllConfigurators())
            {
                if (oConfigurator.ConfiguratorType == (int)ConfiguratorTypes.WindowAndDoor)
                {
                    oPlatformConfigurator = oConfigurator;
                    break;
                }
            }
            // The configurator is put in constraints mode and told not to apply brand version
            // filtering, so the lists come from the catalog for the given override path rather
            // than from the normal brand-filtered view.
            if (oPlatformConfigurator != null)
            {
                m_oCNP = new CallConfigurator(oPlatformConfigurator, AppObject, null, null);
                m_oCNP.DataAccessMode = ConfiguratorDataAccessModes.Constraints;
                m_oCNP.RespectBrandVersionFilteringRule = false;
                m_oCNP.CenterPointOverridePath = overridePath;
            }

            // The hierarchy control must be initialized before LoadRuleIntoForm, which hands it
            // the rule's client conditions at its end.
            ctrlCGHierarchy.Initialize(AppObject, AllClients, true, false, true, true, true, true);

            //add empty item to target list so the combo displays blank initially
            cboTarget.Items.Insert(0, new NameGuidValue());
            // -1 means a new rule, so the form stays empty apart from the defaults set in the
            // designer, such as Hide being checked.
            if (RuleID != -1)
            {
                LoadRuleIntoForm(RuleID, ClientHierarchyID, AllClients, AddAsCopy, bReadOnly);
            }
            btnSave.Update();
            btnCancel.Update();
            ctrlCGHierarchy.ExpandTopLevelRows();
        }


        /// <summary>
        /// Restores every control from a stored rule. Setting a combo's selection fires its
        /// SelectedIndexChanged handler, which fills the next combo down, so each step below relies
        /// on the previous one having filled the list it searches. When a stored item is no longer
        /// in the catalog, the user is told and the remaining levels are left unselected.
        /// </summary>
        void LoadRuleIntoForm(int RuleID, int ClientHierarchyID, bool AllClients, bool AddAsCopy, bool bReadOnly)
        {
            CentralizedProductFilterRule oRule = m_oAppObject.RemoteDataAccessSQL.LoadCentralizedProductFilterRule(RuleID, AllClients);
            CentralizedProductFilterRule oRuleToUse = null;

            // A copy keeps all conditions of the source rule but gets RuleID -1 and keeps the
            // default window title, so saving creates a new rule instead of overwriting the
            // source.
            if (AddAsCopy)
            {
                oRuleToUse = new CentralizedProductFilterRule(oRule);
                oRuleToUse.RuleID = m_iRuleID = -1;
            }
            else //edit rule
            {
                m_iRuleID = RuleID;
                m_iRuleOrder = oRule.RuleOrder;
                oRuleToUse = oRule;                
                this.Text = AdministrativeUIresources.Strings.EditProductFilterRule;                                
            }
            dtpStartDate.Value = oRuleToUse.EffectiveDate;
            // An end date on the date of the small-datetime maximum means the rule never ends;
            // that case is shown as an unchecked end picker preset to the start date, so checking
            // it later starts from a sensible value.
            if (oRuleToUse.EndDate.Date == oRuleToUse.EndDate.MaxValueForSmallDateTime().Date)
            {                
                dtpEndDate.Value = oRuleToUse.EffectiveDate;
                dtpEndDate.Checked = false;
            }
            else
            {
                dtpEndDate.Value = oRuleToUse.EndDate;
                dtpEndDate.Checked = true;
            }

            // Read-only mode is applied before the catalog lists are loaded; disabling a combo
            // does not stop code from setting its selection, so the stored values still appear.
            if (bReadOnly)
            {
                EnableReadOnlyMode(bReadOnly);
            }

            // Without a configurator none of the catalog lists can be built, so only the dates,
            // read-only state and nothing else are restored.
            if (m_oCNP == null)
                return;
            Guid? gGuidID = new Guid?();
            // Each case picks the target entry, which runs cboTarget_SelectedIndexChanged and
            // shows the right panels, then selects the stored items level by level. NotVisible…
            // types and their plain counterparts share a case because they differ only in whether
            // an answer was chosen.
            switch (oRuleToUse.TargetType)
            {
                //brochure
                case LinkedObjectsForProductGroups.Brochure:
                    // A brochure rule stores a series in ObjectIDInt1 and a window set in
                    // ObjectIDInt2; both are restored through the series/window set panels.
                    cboTarget.SelectedIndex = (int)TargetType.SeriesWindowSets;
                    HandleSeriesOrWindowSet();
                    
                    if (oRuleToUse.ObjectIDInt1 != null)
                    {
                        if (oRuleToUse.ObjectIDInt2 != null)
                        {
                            // Selecting the series runs cboSeries_SelectedIndexChanged, which
                            // fills cboWindowSet, so the window set can then be looked up among
                            // the combo items.
                            SelectSeriesFromDropDown(oRuleToUse);
                            if (lSeriesWindowSetInfo.ActiveSeries.Any(oItem => oItem.iWindowSetID.Equals(oRuleToUse.ObjectIDInt2)))
                            {
                                SeriesWindowSetInfo oSeriesWindowsetInfo = lSeriesWindowSetInfo.ActiveSeries
                                    .Where(oItem => oItem.iWindowSetID.Equals(oRuleToUse.ObjectIDInt2)).Select(oItem => oItem).First();
                                foreach (var oItem in cboWindowSet.Items)
                                {
                                    // The first item of cboWindowSet is the plain NA string, not a
                                    // SeriesWindowSetInfo, so it is skipped before casting.
                                    if (!oItem.Equals(AdministrativeUIresources.Strings.NA))
                                    {
                                        if ((oItem as SeriesWindowSetInfo).iWindowSetID.Equals(oSeriesWindowsetInfo.iWindowSetID))
                                        {
                                            cboWindowSet.SelectedItem = oItem;
                                            break;
                                        }
                                    }
                                }                                
                            }
                            else
                            {
                                MessageBox.Show(this, AdministrativeUIresources.Strings.WindowSetLongerExistsInTheCatalog);
                            }
                        }
                    }
                    break;
                //series
                case LinkedObjectsForProductGroups.Series:
                    cboTarget.SelectedIndex = (int)TargetType.SeriesWindowSets;
                    HandleSeriesOrWindowSet();
                    // The series is only looked up when the rule has one and there are catalog
                    // series to choose from; otherwise the series combo is left blank.
                    if (oRuleToUse.ObjectIDInt1 != null && lSeriesWindowSetInfo.Count > 0 && cboSeries.Items.Count > 0)
                    {
                        SelectSeriesFromDropDown(oRuleToUse);
                    }
                    break;
                case LinkedObjectsForProductGroups.NotVisibleWindowQGroupQuestions:
                case LinkedObjectsForProductGroups.WindowQuestions:
                    pnlQuestionGroup.Visible = true;
                    pnlQuestion.Visible = true;
                    pnlAnswer.Visible = true;
                    pnlDimension.Visible = false;

                    cboTarget.SelectedIndex = (int)TargetType.WindowQuestionsAnswers;
                    NameGuidValueList oWinQGrpList = m_oCNP.GetWindowQuestionGroupsForBrand(m_iBrandID);
                    // Window questions are stored without their group, so the group is looked up
                    // from the question ID; ObjectIDGuid1 is cast without a null check, so such
                    // rules must hold a question GUID.
                    gGuidID = m_oCNP.GetQuestionGroupForWindowQuestion((Guid)oRuleToUse.ObjectIDGuid1, m_iBrandID);
                    if (gGuidID != null)
                    {
                        // The else-if chain stops at the first level that can no longer be found,
                        // showing one message; selecting the group fills cboQuestion and selecting
                        // the question fills cboAnswer, which is why the later calls pass a null
                        // list.
                        if (!SetComboBoxItems(gGuidID, cboQuestionGroup, oWinQGrpList))
                            MessageBox.Show(this, AdministrativeUIresources.Strings.WindowQuestionGroupNoLongerExistsInTheCatalog, this.Text);
                        else if (!SetComboBoxItems(oRuleToUse.ObjectIDGuid1, cboQuestion, null))
                            MessageBox.Show(this, AdministrativeUIresources.Strings.WindowQuestionNoLongerExistsInTheCatalog, this.Text);
                        else if ((oRuleToUse.ObjectIDGuid2 != null) && !SetComboBoxItems(oRuleToUse.ObjectIDGuid2, cboAnswer, null))
                            MessageBox.Show(this, AdministrativeUIresources.Strings.WindowAnswerNoLongerExistsInTheCatalog, this.Text);
                    }
                    else
                        MessageBox.Show(this, AdministrativeUIresources.Strings.WindowQuestionGroupNoLongerExistsInTheCatalog, this.Text);
                    break;
                case LinkedObjectsForProductGroups.NotVisibleWrapQGroupQuestions:
                case LinkedObjectsForProductGroups.WrappingQuestions:
                    pnlQuestionGroup.Visible = true;
                    pnlQuestion.Visible = true;
                    pnlAnswer.Visible = true;
                    pnlDimension.Visible = false;

                    cboTarget.SelectedIndex = (int)TargetType.WrappingQuestionsAnswers;
                    NameGuidValueList oWrapQGrpList = m_oCNP.GetWrappingQuestionGroupsForBrand(m_iBrandID);
                    // Same three-level restore as the window question case, using the wrapping
                    // question catalog.
                    gGuidID = m_oCNP.GetQuestionGroupForWrappingQuestion((Guid)oRuleToUse.ObjectIDGuid1, m_iBrandID);
                    if (gGuidID != null)
                    {
                        if (!SetComboBoxItems(gGuidID, cboQuestionGroup, oWrapQGrpList))
                            MessageBox.Show(this, AdministrativeUIresources.Strings.WrappingQuestionGroupNoLongerExistsInTheCatalog, this.Text);
                        else if (!SetComboBoxItems(oRuleToUse.ObjectIDGuid1, cboQuestion, null))
                            MessageBox.Show(this, AdministrativeUIresources.Strings.WrappingQuestionNoLongerExistsInTheCatalog, this.Text);
                        else if ((oRuleToUse.ObjectIDGuid2 != null) && !SetComboBoxItems(oRuleToUse.ObjectIDGuid2, cboAnswer, null))
                            MessageBox.Show(this, AdministrativeUIresources.Strings.WrappingAnswerNoLongerExistsInTheCatalog, this.Text);
                    }
                    else
                        MessageBox.Show(this, AdministrativeUIresources.Strings.WrappingQuestionGroupNoLongerExistsInTheCatalog, this.Text);
                    break;
                case LinkedObjectsForProductGroups.NotVisibleWindowsetQuestions:
                case LinkedObjectsForProductGroups.WindowsetQuestions:
                    pnlQuestionGroup.Visible = false;
                    pnlQuestion.Visible = true;
                    pnlAnswer.Visible = true;
                    pnlDimension.Visible = false;

                    cboTarget.SelectedIndex = (int)TargetType.WindowsetQuestionsAnswers;
                    // Windowset questions have no group level, so the question list is passed in
                    // directly and the group panel stays hidden.
                    NameGuidValueList oWindowsetQList = m_oCNP.GetWindowsetQuestionsForBrand(m_iBrandID);
                    if (!SetComboBoxItems(oRuleToUse.ObjectIDGuid1, cboQuestion, oWindowsetQList))
                        MessageBox.Show(this, AdministrativeUIresources.Strings.WindowsetQuestionNoLongerExistsInTheCatalog, this.Text);
                    else if ((oRuleToUse.ObjectIDGuid2 != null) && !SetComboBoxItems(oRuleToUse.ObjectIDGuid2, cboAnswer, null))
                        MessageBox.Show(this, AdministrativeUIresources.Strings.WindowsetAnswerNoLongerExistsInTheCatalog, this.Text);
                    break;
                case LinkedObjectsForProductGroups.NotVisibleGrilleAppQuestions:
                case LinkedObjectsForProductGroups.GrilleAppQuestions:
                    pnlQuestionGroup.Visible = false;
                    pnlQuestion.Visible = true;
                    pnlAnswer.Visible = true;
                    pnlDimension.Visible = false;

                    cboTarget.SelectedIndex = (int)TargetType.GrilleAppQuestionsAnswers;
                    // Grille app questions follow the same two-level pattern as windowset
                    // questions.
                    NameGuidValueList oGrilleAppQList = m_oCNP.GetGrilleAppQuestionsForBrand(m_iBrandID);
                    if (!SetComboBoxItems(oRuleToUse.ObjectIDGuid1, cboQuestion, oGrilleAppQList))
                        MessageBox.Show(this, AdministrativeUIresources.Strings.GrilleAppQuestionNoLongerExistsInTheCatalog, this.Text);
                    else if ((oRuleToUse.ObjectIDGuid2 != null) && !SetComboBoxItems(oRuleToUse.ObjectIDGuid2, cboAnswer, null))
                        MessageBox.Show(this, AdministrativeUIresources.Strings.GrilleAppAnswerNoLongerExistsInTheCatalog, this.Text);
                    break;
                //grille app
                case LinkedObjectsForProductGroups.GrilleApp:
                case LinkedObjectsForProductGroups.NotVisibleGrilleApp:
                    pnlQuestionGroup.Visible = false;
                    pnlQuestion.Visible = true;
                    pnlAnswer.Visible = true;
                    pnlDimension.Visible = false;

                    cboTarget.SelectedIndex = (int)TargetType.GrilleAppsAnswers;
                    // cboQuestion holds only the single placeholder added by
                    // cboTarget_SelectedIndexChanged; selecting it runs
                    // cboQuestion_SelectedIndexChanged, which fills cboAnswer with the grille
                    // apps, so the stored integer ID can be found.
                    cboQuestion.SelectedIndex = 0;
                    if ((oRuleToUse.ObjectIDInt2 != null) && !SetComboBoxItems(oRuleToUse.ObjectIDInt2, cboAnswer, null))
                        MessageBox.Show(this, AdministrativeUIresources.Strings.GrilleAppNoLongerExistsInTheCatalog, this.Text);
                    break;
                //grille pattern
                case LinkedObjectsForProductGroups.GrillePattern:
                case LinkedObjectsForProductGroups.NotVisibleGrillePattern:
                    pnlQuestionGroup.Visible = false;
                    pnlQuestion.Visible = true;
                    pnlAnswer.Visible = true;
                    pnlDimension.Visible = false;

                    cboTarget.SelectedIndex = (int)TargetType.GrillePatternsAnswers;
                    // Same placeholder step as the grille app case, with the answers being grille
                    // patterns.
                    cboQuestion.SelectedIndex = 0;
                    if ((oRuleToUse.ObjectIDInt2 != null) && !SetComboBoxItems(oRuleToUse.ObjectIDInt2, cboAnswer, null))
                        MessageBox.Show(this, AdministrativeUIresources.Strings.GrillPatternNoLongerExistsInTheCatalog, this.Text);
                    break;
                //mull question and answer
                case LinkedObjectsForProductGroups.NotVisibleMullHOptionAnswer:
                case LinkedObjectsForProductGroups.MullOptionAnswerH:
                case LinkedObjectsForProductGroups.NotVisibleMullVOptionAnswer:
                case LinkedObjectsForProductGroups.MullOptionAnswerV:
                    pnlQuestionGroup.Visible = false;
                    pnlQuestion.Visible = true;
                    pnlAnswer.Visible = true;
                    pnlDimension.Visible = false;

                    cboTarget.SelectedIndex = (int)TargetType.MullQuestionsAnswers;
                    // The mull question is not stored as an ID; it is recovered from the target
                    // type, and selecting it loads the matching answer list. Value answers are
                    // GUIDs, hence ObjectIDGuid2 here.
                    SetSelectedMullQuestion(oRuleToUse.TargetType);
                    if ((oRuleToUse.ObjectIDGuid2 != null) && !SetComboBoxItems(oRuleToUse.ObjectIDGuid2, cboAnswer, null))
                        MessageBox.Show(this, AdministrativeUIresources.Strings.MullValueNoLongerExistsInTheCatalog, this.Text);
                    break;
                //mull question and answer
                case LinkedObjectsForProductGroups.MullOptionH:
                case LinkedObjectsForProductGroups.MullOptionV:
                case LinkedObjectsForProductGroups.NotVisibleMullHOption:
                case LinkedObjectsForProductGroups.NotVisibleMullVOption:
                    pnlQuestionGroup.Visible = false;
                    pnlQuestion.Visible = true;
                    pnlAnswer.Visible = true;
                    pnlDimension.Visible = false;

                    cboTarget.SelectedIndex = (int)TargetType.MullQuestionsAnswers;
                    SetSelectedMullQuestion(oRuleToUse.TargetType);
                    // Mull option answers are integer IDs, so this case matches ObjectIDInt2
                    // against a NameID list instead of a GUID.
                    if ((oRuleToUse.ObjectIDInt2 != null) && !SetComboBoxItems(oRuleToUse.ObjectIDInt2, cboAnswer, null as NameIDList))
                        MessageBox.Show(this, AdministrativeUIresources.Strings.MullOptionNoLongerExistsInTheCatalog, this.Text);
                    break;
                //mull extensible question and answer

                case LinkedObjectsForProductGroups.NotVisibleMullExtensibleQuestions:
                case LinkedObjectsForProductGroups.MullExtensibleQuestions:
                    pnlQuestionGroup.Visible = false;
                    pnlQuestion.Visible = true;
                    pnlAnswer.Visible = true;
                    pnlDimension.Visible = false;

                    cboTarget.SelectedIndex = (int)TargetType.MullExtensibleQuestionsAnswers;
                    // Extensible mull questions and answers are both integer IDs; selecting the
                    // question loads its answers before the answer lookup.
                    if (!SetComboBoxItems(oRuleToUse.ObjectIDInt1, cboQuestion, null as NameIDList))
                        MessageBox.Show(this, AdministrativeUIresources.Strings.MullQuestionNoLongerExistsInTheCatalog, this.Text);
                    else if ((oRuleToUse.ObjectIDInt2 != null) && !SetComboBoxItems(oRuleToUse.ObjectIDInt2, cboAnswer, null as NameIDList))
                        MessageBox.Show(this, AdministrativeUIresources.Strings.MullAnswerNoLongerExistsInTheCatalog, this.Text);
                    break;

                case LinkedObjectsForProductGroups.WindowDimension:
                case LinkedObjectsForProductGroups.NotVisibleWindowDimension:
                    pnlQuestionGroup.Visible = false;
                    pnlQuestion.Visible = false;
                    pnlDimension.Visible = true;
                    pnlAnswer.Visible = true;

                    cboTarget.SelectedIndex = (int)TargetType.WindowDimensionsAnswers;
                    // Dimension targets use the dimension panel in place of the question panel;
                    // selecting the dimension runs cboDimension_SelectedIndexChanged, which fills
                    // the answers.
                    NameGuidValueList oWindowDimensionList = m_oCNP.GetWindowDimensionsForBrand(m_iBrandID);
                    if (!SetComboBoxItems(oRuleToUse.ObjectIDGuid1, cboDimension, oWindowDimensionList))
                        MessageBox.Show(this, AdministrativeUIresources.Strings.WindowDimensionNoLongerExistsInTheCatalog, this.Text);
                    else if ((oRuleToUse.ObjectIDGuid2 != null) && !SetComboBoxItems(oRuleToUse.ObjectIDGuid2, cboAnswer, null))
                        MessageBox.Show(this, AdministrativeUIresources.Strings.WindowDimensionAnswerNoLongerExistsInTheCatalog, this.Text);

                    break;
                case LinkedObjectsForProductGroups.NotVisibleWindowsetDimension:
                case LinkedObjectsForProductGroups.WindowsetDimension:
                    pnlQuestionGroup.Visible = false;
                    pnlQuestion.Visible = false;
                    pnlDimension.Visible = true;
                    pnlAnswer.Visible = true;

                    cboTarget.SelectedIndex = (int)TargetType.WindowsetDimensionsAnswers;
                    NameGuidValueList oWindowsetDimensionList = m_oCNP.GetWindowsetDimensionsForBrand(m_iBrandID);
                    if (!SetComboBoxItems(oRuleToUse.ObjectIDGuid1, cboDimension, oWindowsetDimensionList))
                        MessageBox.Show(this, AdministrativeUIresources.Strings.WindowsetDimensionNoLongerExistsInTheCatalog, this.Text);
                    else if ((oRuleToUse.ObjectIDGuid2 != null) && !SetComboBoxItems(oRuleToUse.ObjectIDGuid2, cboAnswer, null))
                        MessageBox.Show(this, AdministrativeUIresources.Strings.WindowsetDimensionAnswerNoLongerExistsInTheCatalog, this.Text);

                    break;
            }

            //action
            if (oRuleToUse.ActionType == CentralizedProductFilteringActions.show)
                rdbShow.Checked = true;
            else
                rdbHide.Checked = true;

            // Client and client grouping conditions are restored last, once the target and action
            // are in place.
            ctrlCGHierarchy.LoadRuleIntoForm(ClientHierarchyID, oRuleToUse);
        }

        /// <summary>
        /// Shows the rule's series in cboSeries when it is an active catalog series. Otherwise it
        /// says either that the series exists but is not active, or that it is gone. In those cases
        /// cboSeries stays unselected, and save will refuse until one is chosen.
        /// </summary>
        private void SelectSeriesFromDropDown(CentralizedProductFilterRule oRuleToUse)
        {
            // ObjectIDInt1 is an int?, so Equals compares the boxed value; a null ID matches
            // nothing and falls through to the last message.
            if (lSeriesWindowSetInfo.ActiveSeries
                    .Any(oItem => oItem.iSeriesID.Equals(oRuleToUse.ObjectIDInt1)))
            {
                cboSeries.SelectedItem = lSeriesWindowSetInfo
                    .Where(oItem => oItem.iSeriesID.Equals(oRuleToUse.ObjectIDInt1)).Select(oItem => oItem).First();                
            }
            else if (lSeriesWindowSetInfo.Except(lSeriesWindowSetInfo.ActiveSeries).Any
                (oItem => oItem.iSeriesID.Equals(oRuleToUse.ObjectIDInt1)))
            {
                MessageBox.Show(this, AdministrativeUIresources.Strings.SeriesActiveInTheCatalog);
            }
            else
            {
                MessageBox.Show(this, AdministrativeUIresources.Strings.SeriesLongerExistsInTheCatalog);                
            }
        }

        /// <summary>
        /// Values mirror cboTarget indexes after the blank item is inserted at 0, so reordering the
        /// designer items or this enum breaks the casts of SelectedIndex throughout the form.
        /// </summary>
        enum TargetType
        {
            Unspecified = 0,
            GrilleAppsAnswers = 1,
            GrilleAppQuestionsAnswers = 2,
            GrillePatternsAnswers = 3,
            MullExtensibleQuestionsAnswers = 4,
            MullQuestionsAnswers = 5,            
            SeriesWindowSets = 6,            
            WindowDimensionsAnswers = 7,
            WindowQuestionsAnswers = 8,
            WindowsetDimensionsAnswers = 9,
            WindowsetQuestionsAnswers = 10,
            WrappingQuestionsAnswers = 11                      
        }

        /// <summary>
        /// IDs of the four fixed mull questions built in LoadMullQuestions; option questions return
        /// integer answers and value questions return GUID answers.
        /// </summary>
        enum MullQuestion
        {
            MullOptionH = 1,
            MullValueH = 2,
            MullOptionV = 3,
            MullValueV = 4
        }

        /// <summary>
        /// Runs whenever the target changes, including when LoadRuleIntoForm sets it. It clears
        /// every dependent combo, shows the panels for the new target and loads the first list. The
        /// blank item at index 0 matches no case, so choosing it only clears the combos.
        /// </summary>
        private void cboTarget_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (cboTarget.SelectedItem != null && m_oCNP != null)
            {
                this.Cursor = Cursors.WaitCursor;
                cboQuestionGroup.Items.Clear();
                cboQuestion.Items.Clear();
                cboDimension.Items.Clear();
                cboAnswer.Items.Clear();

                NameGuidValueList oCommonList = null;
                NameIDList oMullExtensibleList = null;

                switch((TargetType)cboTarget.SelectedIndex)
                {
                    case TargetType.SeriesWindowSets:
                        // Clears any bound data source on the window set combo before series
                        // loading; its items are filled later by LoadWindowSets.
                        cboWindowSet.DataSource = null;
                        HandleSeriesOrWindowSet();
                        break;
                    case TargetType.WindowQuestionsAnswers:
                        pnlQuestionGroup.Visible = true;
                        pnlQuestion.Visible = true;
                        pnlAnswer.Visible = true;
                        pnlDimension.Visible = false;
                        pnlSeries.Visible = false;
                        pnlWindowSets.Visible = false;

                        oCommonList = m_oCNP.GetWindowQuestionGroupsForBrand(m_iBrandID);
                        break;
                    case TargetType.WrappingQuestionsAnswers:
                        pnlQuestionGroup.Visible = true;
                        pnlQuestion.Visible = true;
                        pnlAnswer.Visible = true;
                        pnlDimension.Visible = false;
                        pnlSeries.Visible = false;
                        pnlWindowSets.Visible = false;

                        oCommonList = m_oCNP.GetWrappingQuestionGroupsForBrand(m_iBrandID);
                        break;
                    case TargetType.WindowsetQuestionsAnswers:
                        pnlQuestionGroup.Visible = false;
                        pnlQuestion.Visible = true;
                        pnlAnswer.Visible = true;
                        pnlDimension.Visible = false;
                        pnlSeries.Visible = false;
                        pnlWindowSets.Visible = false;

                        oCommonList = m_oCNP.GetWindowsetQuestionsForBrand(m_iBrandID);
                        break;

                    case TargetType.GrilleAppQuestionsAnswers:
                        pnlQuestionGroup.Visible = false;
                        pnlQuestion.Visible = true;
                        pnlAnswer.Visible = true;
                        pnlDimension.Visible = false;
                        pnlSeries.Visible = false;
                        pnlWindowSets.Visible = false;

                        oCommonList = m_oCNP.GetGrilleAppQuestionsForBrand(m_iBrandID);
                        break;
                    case TargetType.GrilleAppsAnswers:
                        pnlQuestionGroup.Visible = false;
                        pnlQuestion.Visible = true;
                        pnlAnswer.Visible = true;
                        pnlDimension.Visible = false;
                        pnlSeries.Visible = false;
                        pnlWindowSets.Visible = false;

                        // Grille apps have no real question, so a single placeholder entry with an
                        // empty GUID stands in for it and cboQuestion_SelectedIndexChanged
                        // supplies the answers.
                        oCommonList = new NameGuidValueList();
                        oCommonList.Add(new NameGuidValue(Guid.Empty, AdministrativeUIresources.Strings.GrilleType, AdministrativeUIresources.Strings.GrilleType));
                        break;
                    case TargetType.GrillePatternsAnswers:
                        pnlQuestionGroup.Visible = false;
                        pnlQuestion.Visible = true;
                        pnlAnswer.Visible = true;
                        pnlDimension.Visible = false;
                        pnlSeries.Visible = false;
                        pnlWindowSets.Visible = false;

                        oCommonList = new NameGuidValueList();
                        oCommonList.Add(new NameGuidValue(Guid.Empty, AdministrativeUIresources.Strings.GrillePattern,
                                                          AdministrativeUIresources.Strings.GrillePattern));
                        break;

                    case TargetType.MullQuestionsAnswers:
                        pnlQuestionGroup.Visible = false;
                        pnlQuestion.Visible = true;
                        pnlAnswer.Visible = true;
                        pnlDimension.Visible = false;
                        pnlSeries.Visible = false;
                        pnlWindowSets.Visible = false;

                        // Mull questions are a fixed local list rather than a catalog query, so
                        // oCommonList stays null and the placeholder and common-list steps below
                        // are skipped.
                        LoadMullQuestions();                                               
                        break;

                    case TargetType.MullExtensibleQuestionsAnswers:
                        pnlQuestionGroup.Visible = false;
                        pnlQuestion.Visible = true;
                        pnlAnswer.Visible = true;
                        pnlDimension.Visible = false;
                        pnlSeries.Visible = false;
                        pnlWindowSets.Visible = false;

                        oMullExtensibleList = m_oCNP.GetMullExtensibleQuestionsForBrand(m_iBrandID);
                        break;

                    case TargetType.WindowDimensionsAnswers:
                        pnlQuestionGroup.Visible = false;
                        pnlQuestion.Visible = false;
                        pnlAnswer.Visible = true;
                        pnlDimension.Visible = true;
                        pnlSeries.Visible = false;
                        pnlWindowSets.Visible = false;

                        oCommonList = m_oCNP.GetWindowDimensionsForBrand(m_iBrandID);
                        break;

                    case TargetType.WindowsetDimensionsAnswers:
                        pnlQuestionGroup.Visible = false;
                        pnlQuestion.Visible = false;
                        pnlAnswer.Visible = true;
                        pnlDimension.Visible = true;
                        pnlSeries.Visible = false;
                        pnlWindowSets.Visible = false;

                        oCommonList = m_oCNP.GetWindowsetDimensionsForBrand(m_iBrandID);
                        break;
                }
                // The extensible list holds integer IDs, so it needs the NameID overload and
                // returns before the GUID-based filling below.
                if (oMullExtensibleList != null)
                {
                    SetComboBoxItems((int?)null, cboQuestion, oMullExtensibleList);
                    this.Cursor = Cursors.Default;
                    return;
                }
                if (oCommonList != null)
                {
                    // The placeholder is added directly, bypassing SetComboBoxItems, which would
                    // drop an entry whose name is blank; for these two targets the user still has
                    // to pick the placeholder to load answers.
                    if ((cboTarget.SelectedIndex == ((int)TargetType.GrilleAppsAnswers)) || (cboTarget.SelectedIndex == ((int)TargetType.GrillePatternsAnswers)))
                    {
                        cboQuestion.Items.Add(oCommonList[0]);
                        this.Cursor = Cursors.Default;
                        return;
                    }

                    // Only the topmost visible level is filled; for example,
                    // WindowQuestionsAnswers shows the group panel, so the list goes into
                    // cboQuestionGroup and questions arrive once a group is chosen.
                    if (pnlQuestionGroup.Visible)
                        SetComboBoxItems(null as Guid?, cboQuestionGroup, oCommonList);
                    else if (pnlQuestion.Visible)
                        SetComboBoxItems(null as Guid?, cboQuestion, oCommonList);
                    else if (pnlDimension.Visible)
                        SetComboBoxItems(null as Guid?, cboDimension, oCommonList);

                }
                this.Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Switches the form to the series/window set layout, hiding all question, dimension and
        /// answer panels. The brand's series are loaded only while cboSeries is empty, so later
        /// switches back to this target reuse the list already loaded.
        /// </summary>
        private void HandleSeriesOrWindowSet()
        {
            pnlQuestionGroup.Visible = false;
            pnlQuestion.Visible = false;
            pnlAnswer.Visible = false;
            pnlDimension.Visible = false;
            pnlSeries.Visible = true;
            pnlWindowSets.Visible = true;

            if (cboSeries.Items.Count == 0)
            {
                // Keeps the full list, inactive entries included, so SelectSeriesFromDropDown can
                // tell an inactive series from a deleted one.
                lSeriesWindowSetInfo = m_oCNP.GetSeriesForBrand(m_iBrandID);
                // The combo gets one entry per series: null entries are dropped, duplicates are
                // removed with SeriesWindowSetInfoComparer, and the rest are sorted by display
                // name.
                foreach (var oSeriesWindowSetInfo in EnumHelpers.CreateFromEnumerable<SeriesWindowSetInfoList, SeriesWindowSetInfo>(
                                 lSeriesWindowSetInfo.ActiveSeries.Where(oItem => oItem != null).Distinct(new SeriesWindowSetInfoComparer()))
                             .OrderBy(oItem => oItem.sSeriesDisplayName).ToList())
                {
                    cboSeries.Items.Add(oSeriesWindowSetInfo);
                }
                cboSeries.DisplayMember = nameof(SeriesWindowSetInfo.sSeriesDisplayName);
                cboSeries.ValueMember = nameof(SeriesWindowSetInfo.iSeriesID);
                // Starts with no series selected, so no window sets load until the user or
                // LoadRuleIntoForm picks one.
                cboSeries.SelectedIndex = -1;
            }
        }

        /// <summary>
        /// Fills cboQuestion with the questions of the chosen group and empties the answers, so an
        /// answer from the previous group cannot remain selected. Only the window and wrapping
        /// targets use groups; for any other target the question list stays null and nothing is
        /// added.
        /// </summary>
        private void cboQuestionGroup_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (cboQuestionGroup.SelectedItem != null && m_oCNP != null)
            {
                this.Cursor = Cursors.WaitCursor;
                cboQuestion.Items.Clear();
                cboAnswer.Items.Clear();
                cboDimension.Items.Clear();
                pnlQuestion.Visible = true;
                pnlAnswer.Visible = true;
                pnlDimension.Visible = false;

                Guid gSelectedQGroup = (cboQuestionGroup.SelectedItem as NameGuidValue).ID;
                NameGuidValueList oQuestionList = null;

                if (cboTarget.SelectedIndex == ((int)TargetType.WindowQuestionsAnswers))
                    oQuestionList = m_oCNP.GetWindowQuestionsForBrand(gSelectedQGroup, m_iBrandID);
                else if (cboTarget.SelectedIndex == ((int)TargetType.WrappingQuestionsAnswers))
                    oQuestionList = m_oCNP.GetWrappingQuestionsForBrand(gSelectedQGroup, m_iBrandID);

                SetComboBoxItems(null as Guid?, cboQuestion, oQuestionList);
                this.Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Rebuilds cboAnswer for the chosen question with NA as the first entry. The answer list
        /// comes from the catalog call for the current target. NA stays selected afterwards, so by
        /// default a rule targets the question as a whole rather than one answer.
        /// </summary>
        private void cboQuestion_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (cboQuestion.SelectedItem != null && m_oCNP != null)
            {
                this.Cursor = Cursors.WaitCursor;
                cboAnswer.Items.Clear();
                cboAnswer.Items.Add(AdministrativeUIresources.Strings.NA);
                // Mull and placeholder items are not NameGuidValue, so they map to Guid.Empty; the
                // Guid cast below is only reached for targets whose questions are GUID items.
                Guid? gSelectedQuestion = (cboQuestion.SelectedItem is NameGuidValue) ? (cboQuestion.SelectedItem as NameGuidValue).ID : Guid.Empty;
                NameGuidValueList oAnswerList = null;
                NameIDList oUnnamedAnswerList = null;
                switch ((TargetType)cboTarget.SelectedIndex)
                {
                    case TargetType.WindowQuestionsAnswers:
                        oAnswerList = m_oCNP.GetWindowAnswersForBrand((Guid)gSelectedQuestion, m_iBrandID);
                        break;
                    case TargetType.WrappingQuestionsAnswers:
                        oAnswerList = m_oCNP.GetWrappingAnswersForBrand((Guid)gSelectedQuestion, m_iBrandID);
                        break;
                    case TargetType.WindowsetQuestionsAnswers:
                        oAnswerList = m_oCNP.GetWindowsetAnswersForBrand((Guid)gSelectedQuestion, m_iBrandID);
                        break;
                    case TargetType.GrilleAppQuestionsAnswers:
                        oAnswerList = m_oCNP.GetGrilleAppAnswersForBrand((Guid)gSelectedQuestion, m_iBrandID);
                        break;
                    case TargetType.GrilleAppsAnswers:
                        oUnnamedAnswerList = m_oCNP.GetGrilleAppsForBrand(m_iBrandID);
                        break;
                    case TargetType.GrillePatternsAnswers:
                        oUnnamedAnswerList = m_oCNP.GetGrillePatternsForBrand(m_iBrandID);
                        break;

                    //mull questions                    
                    case TargetType.MullQuestionsAnswers:                    
                        NameID nmSelectedMullQuestion = (cboQuestion.SelectedItem as NameID);
                        Int32 iMullQuestion = nmSelectedMullQuestion.ID;
                        int iSelectedMullOrientation = 0;

                        // Option questions get integer mull answers filtered by orientation in the
                        // catalog query; for example question 3 (MullOptionV) asks for vertical
                        // mulls.
                        if (iMullQuestion == (int)MullQuestion.MullOptionV || iMullQuestion == (int)MullQuestion.MullOptionH)
                        {
                            iSelectedMullOrientation = iMullQuestion == (int)MullQuestion.MullOptionV ? (int)MullOrientations.Vertical :
                                                                                                   (int)MullOrientations.Horizontal;
                            oUnnamedAnswerList = m_oCNP.GetMullsForBrand(m_iBrandID, iSelectedMullOrientation);
                        }

                        if (iMullQuestion == (int)MullQuestion.MullValueV || iMullQuestion == (int)MullQuestion.MullValueH)
                        {
                            // For value questions the orientation is read from the display text:
                            // only the vertical value label gives Vertical, and any other text
                            // gives Horizontal.
                            iSelectedMullOrientation = cboQuestion.SelectedItem.ToString() == AdministrativeUIresources.Strings.MullVerticalValue ? 
                                (int)MullOrientations.Vertical : (int)MullOrientations.Horizontal;

                            // Mull values come back for both orientations; only those whose Value
                            // string equals the orientation number are kept.
                            oAnswerList = new NameGuidValueList(m_oCNP.GetMullValuesForBrand(m_iBrandID).Cast<NameGuidValue>().Where(x => 
                                x.Value == iSelectedMullOrientation.ToString()).ToList());                            
                        }
                        break;

                        //extensible mull questions
                    case TargetType.MullExtensibleQuestionsAnswers:
                        Int32 iMullExtensibleQuestion = (cboQuestion.SelectedItem as NameID).ID;
                        oUnnamedAnswerList = m_oCNP.GetMullExtensibleAnswersForBrand(iMullExtensibleQuestion, m_iBrandID);
                        break;
                }

                // GUID answers take precedence; integer answers are used only when no GUID list
                // was built for this target.
                if (oAnswerList != null)
                    SetComboBoxItems(null as Guid?, cboAnswer, oAnswerList);
                else if (oUnnamedAnswerList != null)
                    SetComboBoxItems(null as int?, cboAnswer, oUnnamedAnswerList);
                cboAnswer.SelectedItem = cboAnswer.Items[0];
                this.Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Rebuilds cboAnswer for the chosen dimension, as the question handler does, with NA first
        /// and selected. Only the window and windowset dimension targets load answers; other
        /// targets leave just NA.
        /// </summary>
        private void cboDimension_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (cboTarget.SelectedItem != null && m_oCNP != null)
            {
                this.Cursor = Cursors.WaitCursor;
                cboAnswer.Items.Clear();
                cboAnswer.Items.Add(AdministrativeUIresources.Strings.NA);
                // Assumes every dimension item is a NameGuidValue; the dimension lists are only
                // filled from GUID catalog lists.
                Guid gSelectedDimension = (cboDimension.SelectedItem as NameGuidValue).ID;
                NameGuidValueList oAnswerList = null;

                if (cboTarget.SelectedIndex == (int)TargetType.WindowDimensionsAnswers)
                    oAnswerList = m_oCNP.GetWindowDimensionAnswersForBrand(gSelectedDimension, m_iBrandID);
                else if (cboTarget.SelectedIndex == (int)TargetType.WindowsetDimensionsAnswers)
                    oAnswerList = m_oCNP.GetWindowsetDimensionAnswersForBrand(gSelectedDimension, m_iBrandID);

                SetComboBoxItems(null as Guid?, cboAnswer, oAnswerList);
                cboAnswer.SelectedItem = cboAnswer.Items[0];
                this.Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Checks the selections in a fixed order and stops at the first problem. It then builds
        /// the rule from the controls and lets the hierarchy control add its client conditions. The
        /// rule is saved only when at least one client or grouping produced a description, and only
        /// then does the dialog close with OK.
        /// </summary>
        private void btnSave_Click(object sender, EventArgs e)
        {
            if (pnlQuestionGroup.Visible && cboQuestionGroup.SelectedItem == null)
            {
                MessageBox.Show(this, AdministrativeUIresources.Strings.YouMustSelectAQuestionGroupAndQuestionBeforeSaving, this.Text,
                    MessageBoxButtons.OK, MessageBoxIcon.Hand);
                return;
            }
            else if (pnlQuestion.Visible && cboQuestion.SelectedItem == null)
            {
                MessageBox.Show(this, AdministrativeUIresources.Strings.YouMustSelectAQuestionBeforeSaving, this.Text,
                    MessageBoxButtons.OK, MessageBoxIcon.Hand);
                return;
            }
            else if (pnlDimension.Visible && cboDimension.SelectedItem == null)
            {
                MessageBox.Show(this, AdministrativeUIresources.Strings.YouMustSelectADimensionBeforeSaving, this.Text,
                    MessageBoxButtons.OK, MessageBoxIcon.Hand);
                return;
            }
            else if (pnlSeries.Visible && cboSeries.SelectedItem == null)
            {
                MessageBox.Show(this, AdministrativeUIresources.Strings.YouMustSelectASeriesBeforeSaving, this.Text,
                    MessageBoxButtons.OK, MessageBoxIcon.Hand);
                return;
            }            
            else if (dtpEndDate.Checked && (dtpStartDate.Value.Date > dtpEndDate.Value.Date))
            {
                MessageBox.Show(this, AdministrativeUIresources.Strings.RuleCannotEndBeforeStart, this.Text,
                    MessageBoxButtons.OK, MessageBoxIcon.Hand);
                return;
            }
            
            else if (pnlWindowSets.Visible && cboWindowSet.SelectedItem == null)
            {
                MessageBox.Show(this, AdministrativeUIresources.Strings.YouMustSelectAWindowsetBeforeSaving, this.Text,
                    MessageBoxButtons.OK, MessageBoxIcon.Hand);
                return;
            }

            else if ((cboTarget.SelectedIndex == (int)TargetType.MullQuestionsAnswers) && (cboAnswer.SelectedIndex == 0))
            {
                MessageBox.Show(this, AdministrativeUIresources.Strings.YouMustSelectAnswerForMullQuesion, this.Text,
                    MessageBoxButtons.OK, MessageBoxIcon.Hand);
                return;
            }

            this.Cursor = Cursors.WaitCursor;

            String sTargetName = string.Empty;
            CentralizedProductFilterRule oRule = new CentralizedProductFilterRule();
            oRule.RuleID = m_iRuleID;
            oRule.RuleOrder = m_iRuleOrder;
            // Hide is the stored action whenever its radio is checked; any other state saves Show.
            oRule.ActionType = rdbHide.Checked ? CentralizedProductFilteringActions.hide : CentralizedProductFilteringActions.show;
            // Sets the object IDs and target type on oRule and returns the text describing what
            // the rule hides or shows.
            FillProductFilterRuleProperties(oRule, ref sTargetName);

            //build condition objects
            oRule.ClientIds = new List<Guid>();
            oRule.ClientGroupingIds = new List<Guid>();
            String sConditionDescription = string.Empty;
            // The hierarchy control adds the chosen client and grouping IDs to oRule and writes a
            // description of them; an empty description means nothing was chosen.
            ctrlCGHierarchy.Save(ref oRule, ref sConditionDescription);
            if (sConditionDescription != string.Empty)
            {
                RuleForAdmin = new CentralizedProductFilterRuleForAdmin();
                RuleForAdmin.AllClients = ctrlCGHierarchy.ApplyToAllClientsChkBxChecked();
                // The selected hierarchy item is cast to ClientGroupingHierarchy without a check,
                // so the control must return that type.
                RuleForAdmin.ClientHierarchyID = ((ClientGroupingHierarchy)ctrlCGHierarchy.GetHierarchySelectedItem()).ID;
                RuleForAdmin.ConditionDescription = sConditionDescription;
                RuleForAdmin.TargetActionDescription = sTargetName;
                RuleForAdmin.EffectiveDate = dtpStartDate.Value;
                // An unchecked end picker is stored as the small-datetime maximum, the same value
                // LoadRuleIntoForm reads back as "no end date".
                if (dtpEndDate.Checked != true)
                {
                    RuleForAdmin.EndDate = RuleForAdmin.EndDate.MaxValueForSmallDateTime();
                }
                else
                {
                    RuleForAdmin.EndDate = dtpEndDate.Value;
                }
                
                // The stored rule ID and its order are written back, so the caller can place the
                // rule in its list without reloading.
                RuleForAdmin.RuleID = m_oAppObject.RemoteDataAccessSQL.SaveCentralizedProductFilterRule(oRule, RuleForAdmin, m_iBrandID, out m_iRuleOrder);
                RuleForAdmin.RuleOrder = m_iRuleOrder;
                this.Cursor = Cursors.Default;
                DialogResult = DialogResult.OK;
            }
            else
            {
                this.Cursor = Cursors.Default;
                // The message template receives the configured singular client name in lower case.
                MessageBox.Show(this, string.Format(AdministrativeUIresources.Strings.YouMustSelectAClientGroupingBeforeSaving,
                    m_oAppObject.AppConfig.SystemNameClientSingular.ToLower()), this.Text, MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }            
        }

        /// <summary>
        /// Closes without saving; RuleForAdmin stays null and the button's designer DialogResult is
        /// Cancel.
        /// </summary>
        private void btnCancel_Click(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// Puts the viewing title on the form and disables every input and the save button; the
        /// cancel button is left enabled so the dialog can still be closed.
        /// </summary>
        private void EnableReadOnlyMode(bool bReadOnly)
        {
            this.Text = AdministrativeUIresources.Strings.ViewProductFilterRule;            
            ctrlCGHierarchy.SetGridReadonly(bReadOnly);            
            btnSave.Enabled = !bReadOnly;

            rdbHide.Enabled = !bReadOnly;
            rdbShow.Enabled = !bReadOnly;
            cboAnswer.Enabled = !bReadOnly;
            cboTarget.Enabled = !bReadOnly;
            cboQuestion.Enabled = !bReadOnly;
            cboQuestionGroup.Enabled = !bReadOnly;
            cboDimension.Enabled = !bReadOnly;
            cboSeries.Enabled = !bReadOnly;
            cboWindowSet.Enabled = !bReadOnly;
            dtpEndDate.Enabled = !bReadOnly;
            dtpStartDate.Enabled = !bReadOnly;
        }

        /// <summary>
        /// Builds the four fixed mull questions and appends them to cboQuestion; the IDs match the
        /// MullQuestion enum, and their order must match the indexes in SetSelectedMullQuestion.
        /// </summary>
        private void LoadMullQuestions()
        {
            oMullQuestions = new NameIDList();
            oMullQuestions.Add(new NameID { ID = 1, Name = AdministrativeUIresources.Strings.MullHorizontalOption });
            oMullQuestions.Add(new NameID { ID = 2, Name = AdministrativeUIresources.Strings.MullHorizontalValue });
            oMullQuestions.Add(new NameID { ID = 3, Name = AdministrativeUIresources.Strings.MullVerticalOption });
            oMullQuestions.Add(new NameID { ID = 4, Name = AdministrativeUIresources.Strings.MullVerticalValue });

            cboQuestion.Items.AddRange(oMullQuestions.ToArray());
        }

        /// <summary>
        /// Maps a stored mull target type back to its question: index 0 horizontal option, 1
        /// horizontal value, 2 vertical option, 3 vertical value. Requires LoadMullQuestions to
        /// have run, which selecting the mull target does; selecting the question loads its
        /// answers.
        /// </summary>
        private void SetSelectedMullQuestion(LinkedObjectsForProductGroups eType)
        {
            if (eType == LinkedObjectsForProductGroups.NotVisibleMullHOption || 
                eType == LinkedObjectsForProductGroups.MullOptionH)            
                cboQuestion.SelectedItem = oMullQuestions[0];

            if (eType == LinkedObjectsForProductGroups.NotVisibleMullHOptionAnswer || 
                eType == LinkedObjectsForProductGroups.MullOptionAnswerH)            
                cboQuestion.SelectedItem = oMullQuestions[1];

            if (eType == LinkedObjectsForProductGroups.NotVisibleMullVOption ||
                eType == LinkedObjectsForProductGroups.MullOptionV)            
                cboQuestion.SelectedItem = oMullQuestions[2];

            if (eType == LinkedObjectsForProductGroups.NotVisibleMullVOptionAnswer || 
                eType == LinkedObjectsForProductGroups.MullOptionAnswerV)            
                cboQuestion.SelectedItem = oMullQuestions[3];            
        }

        /// <summary>
        /// Reads the selected answer, and for most targets the question or dimension, into the
        /// rule's four object ID fields. The names go out through the ref strings. All four fields
        /// are assigned at the end, so any level not read is stored as null.
        /// </summary>
        private void FillProductFilterRuleProperties(CentralizedProductFilterRule oRule, TargetType targetType, 
            ref string sQuestionName, ref string sAnswerName)
        {
            //init vars
            sQuestionName = string.Empty;
            sAnswerName = string.Empty;
            Guid? gGuidObjId1 = new Guid?();
            Guid? gGuidObjId2 = new Guid?();
            int? iIntObjId1 = new int?();
            int? iIntObjId2 = new int?();

            //get answerIDs and names
            if (cboAnswer.SelectedItem != null)
            {
                if (cboAnswer.SelectedItem is NameGuidValue)
                {
                    NameGuidValue nmgAnswer = (NameGuidValue)cboAnswer.SelectedItem;
                    gGuidObjId2 = nmgAnswer.ID;
                    sAnswerName = nmgAnswer.Name;
                }
                else if (cboAnswer.SelectedItem is NameID)
                {
                    NameID nmAnswer = (NameID)cboAnswer.SelectedItem;
                    iIntObjId2 = nmAnswer.ID;
                    sAnswerName = nmAnswer.Name;
                }
            }

            // For mull, grille app and grille pattern targets the question is a fixed or
            // placeholder entry whose meaning is carried by the target type, so no question ID is
            // stored.
            if (targetType != TargetType.MullQuestionsAnswers &&
                targetType != TargetType.GrilleAppsAnswers &&
                targetType != TargetType.GrillePatternsAnswers)
            {
                //get question ID and name
                if (pnlQuestion.Visible && cboQuestion.SelectedItem != null)
                {
                    if (cboQuestion.SelectedItem is NameGuidValue)
                    {
                        NameGuidValue nmgQuestion = (NameGuidValue)cboQuestion.SelectedItem;
                        gGuidObjId1 = nmgQuestion.ID;
                        sQuestionName = nmgQuestion.Name;
                    }
                    else if (cboQuestion.SelectedItem is NameID)
                    {
                        NameID nmQuestion = (NameID)cboQuestion.SelectedItem;
                        iIntObjId1 = nmQuestion.ID;
                        sQuestionName = nmQuestion.Name;
                    }
                }
                else if (pnlDimension.Visible && cboDimension.SelectedItem != null && cboDimension.SelectedItem is NameGuidValue)
                {
                    NameGuidValue nmgQuestion = (NameGuidValue)cboDimension.SelectedItem;
                    gGuidObjId1 = nmgQuestion.ID;
                    sQuestionName = nmgQuestion.Name;
                }
            }
            oRule.ObjectIDGuid1 = gGuidObjId1;
            oRule.ObjectIDGuid2 = gGuidObjId2;
            oRule.ObjectIDInt1 = iIntObjId1;
            oRule.ObjectIDInt2 = iIntObjId2;
        }

        /// <summary>
        /// Dispatches on the selected target to fill the rule's IDs, choose the stored
        /// LinkedObjectsForProductGroups value and build the action description. The "Show" or
        /// "Hide" word comes from the checked radio's text. The target type is chosen from whether
        /// an answer ID was stored, so the same target saves as one of two values.
        /// </summary>
        private void FillProductFilterRuleProperties(CentralizedProductFilterRule oRule, ref string sActionDescription)
        {            
            sActionDescription = string.Empty;            
            string sQuestionGroupName = string.Empty;

            string sQuestionName = string.Empty;
            string sAnswerName = string.Empty;
            string sActionType = rdbShow.Checked ? rdbShow.Text : rdbHide.Text;

            switch ((TargetType)cboTarget.SelectedIndex)
            {
                case TargetType.WindowQuestionsAnswers:
                    if (cboQuestionGroup.SelectedItem != null)
                        sQuestionGroupName = (cboQuestionGroup.SelectedItem as NameGuidValue).Name;

                    FillProductFilterRuleProperties(oRule, TargetType.WindowQuestionsAnswers, ref sQuestionName,
                        ref sAnswerName);
                    // For example a window question saved with NA has no ObjectIDGuid2 and is
                    // stored as WindowQuestions; with an answer chosen it is stored as
                    // NotVisibleWindowQGroupQuestions.
                    oRule.TargetType = oRule.ObjectIDGuid2 == null ? LinkedObjectsForProductGroups.WindowQuestions : 
                        LinkedObjectsForProductGroups.NotVisibleWindowQGroupQuestions;

                    // With no answer the description names group, question and action; with an
                    // answer it also names the answer.
                    if (string.IsNullOrEmpty(sAnswerName))                    
                        sActionDescription = string.Format(AdministrativeUIresources.Strings.HideQuestionGroupQuestion, 
                            sQuestionGroupName ,sQuestionName ,sActionType);
                    
                    else                    
                        sActionDescription = string.Format(AdministrativeUIresources.Strings.HideQuestionGroupQuestionAnswer, 
                            sQuestionGroupName, sQuestionName, sAnswerName, sActionType);                    
                    break;
                case TargetType.WrappingQuestionsAnswers:
                    if (cboQuestionGroup.SelectedItem != null)
                        sQuestionGroupName = (cboQuestionGroup.SelectedItem as NameGuidValue).Name;

                    FillProductFilterRuleProperties(oRule, TargetType.WrappingQuestionsAnswers, ref sQuestionName,
                        ref sAnswerName);
                    oRule.TargetType = oRule.ObjectIDGuid2 == null ? LinkedObjectsForProductGroups.WrappingQuestions : 
                        LinkedObjectsForProductGroups.NotVisibleWrapQGroupQuestions;

                    if (string.IsNullOrEmpty(sAnswerName))
                        sActionDescription = string.Format(AdministrativeUIresources.Strings.HideQuestionGroupQuestion, 
                            sQuestionGroupName, sQuestionName, sActionType);
                    else
                        sActionDescription = string.Format(AdministrativeUIresources.Strings.HideQuestionGroupQuestionAnswer, 
                            sQuestionGroupName, sQuestionName, sAnswerName, sActionType);
                    break;
                case TargetType.WindowsetQuestionsAnswers:
                    FillProductFilterRuleProperties(oRule, TargetType.WindowsetQuestionsAnswers, ref sQuestionName, 
                        ref sAnswerName);
                    oRule.TargetType = oRule.ObjectIDGuid2 == null ? LinkedObjectsForProductGroups.WindowsetQuestions : 
                        LinkedObjectsForProductGroups.NotVisibleWindowsetQuestions;

                    if (string.IsNullOrEmpty(sAnswerName))
                        sActionDescription = string.Format(AdministrativeUIresources.Strings.HideQuestion, 
                            sQuestionName, sActionType);
                    else
                        sActionDescription = string.Format(AdministrativeUIresources.Strings.HideQuestionAnswer, 
                            sQuestionName, sAnswerName, sActionType);
                    break;
                case TargetType.GrilleAppQuestionsAnswers:
                    FillProductFilterRuleProperties(oRule, TargetType.GrilleAppQuestionsAnswers, ref sQuestionName,
                        ref sAnswerName);
                    oRule.TargetType = oRule.ObjectIDGuid2 == null ? LinkedObjectsForProductGroups.GrilleAppQuestions : 
                        LinkedObjectsForProductGroups.NotVisibleGrilleAppQuestions;

                    if (string.IsNullOrEmpty(sAnswerName))
                        sActionDescription = string.Format(AdministrativeUIresources.Strings.HideGrilleAppQuestion, 
                            sQuestionName, sActionType);
                    else
                        sActionDescription = string.Format(AdministrativeUIresources.Strings.HideGrilleAppQustionAnswer, 
                            sQuestionName, sAnswerName, sActionType);
                    break;
                case TargetType.GrilleAppsAnswers:
                    FillProductFilterRuleProperties(oRule, TargetType.GrilleAppsAnswers, ref sQuestionName, ref sAnswerName);
                    // Grille app answers are integer IDs, so the target type is chosen from
                    // ObjectIDInt2 instead of the GUID field.
                    oRule.TargetType = oRule.ObjectIDInt2 == null ? LinkedObjectsForProductGroups.NotVisibleGrilleApp : 
                        LinkedObjectsForProductGroups.GrilleApp;

                    if (string.IsNullOrEmpty(sAnswerName))
                        sActionDescription = string.Format(AdministrativeUIresources.Strings.HideGrilleTypeQuestion,
                                                           sActionType);
                    else
                        sActionDescription = string.Format(AdministrativeUIresources.Strings.HideGrilleTypeAnswer, sAnswerName,
                                                           sActionType);                    
                    break;
                case TargetType.GrillePatternsAnswers:
                    FillProductFilterRuleProperties(oRule, TargetType.GrillePatternsAnswers, ref sQuestionName, ref sAnswerName);
                    oRule.TargetType = oRule.ObjectIDInt2 == null ? LinkedObjectsForProductGroups.NotVisibleGrillePattern :
                        LinkedObjectsForProductGroups.GrillePattern;

                    if (string.IsNullOrEmpty(sAnswerName))
                        sActionDescription = string.Format(AdministrativeUIresources.Strings.HideGrillePatternQuestion,
                                                           sActionType);
                    else
                        sActionDescription = string.Format(AdministrativeUIresources.Strings.HideGrillePatternAnswer, sAnswerName,
                                                           sActionType);
                    break;
                case TargetType.MullQuestionsAnswers:
                    FillProductFilterRuleProperties(oRule, TargetType.MullQuestionsAnswers, ref sQuestionName, ref sAnswerName);
                    // The mull question ID picks the target type and description; save has already
                    // refused the NA answer for this target.
                    sActionDescription = SetMullProperties((cboQuestion.SelectedItem as NameID).ID, sAnswerName, sActionType, ref oRule);                        
                    break;

                case TargetType.MullExtensibleQuestionsAnswers:
                    FillProductFilterRuleProperties(oRule, TargetType.MullExtensibleQuestionsAnswers, ref sQuestionName, ref sAnswerName);
                    oRule.TargetType = oRule.ObjectIDInt2 == null ? LinkedObjectsForProductGroups.NotVisibleMullExtensibleQuestions : 
                        LinkedObjectsForProductGroups.MullExtensibleQuestions;

                    if (string.IsNullOrEmpty(sAnswerName))
                        sActionDescription = string.Format(AdministrativeUIresources.Strings.HideQuestion, sQuestionName, sActionType);
                    else
                        sActionDescription = string.Format(AdministrativeUIresources.Strings.HideQuestionAnswer, sQuestionName, sAnswerName, sActionType);
                    break;

                case TargetType.WindowDimensionsAnswers:
                    FillProductFilterRuleProperties(oRule, TargetType.WindowDimensionsAnswers, ref sQuestionName, ref sAnswerName);
                    oRule.TargetType = oRule.ObjectIDGuid2 == null ? LinkedObjectsForProductGroups.WindowDimension : 
                        LinkedObjectsForProductGroups.NotVisibleWindowDimension;

                    if (string.IsNullOrEmpty(sAnswerName))
                        sActionDescription = string.Format(AdministrativeUIresources.Strings.HideWindowDimension,
                                                           sQuestionName, sActionType);
                    else
                        sActionDescription = string.Format(AdministrativeUIresources.Strings.HideWindowDimensionAnswer, sQuestionName,
                                                           sAnswerName, sActionType);
                    break;
                case TargetType.WindowsetDimensionsAnswers:
                    FillProductFilterRuleProperties(oRule, TargetType.WindowsetDimensionsAnswers, ref sQuestionName, ref sAnswerName);
                    oRule.TargetType = oRule.ObjectIDGuid2 == null ? LinkedObjectsForProductGroups.NotVisibleWindowsetDimension :
                        LinkedObjectsForProductGroups.WindowsetDimension;

                    if (string.IsNullOrEmpty(sAnswerName))
                        sActionDescription = string.Format(AdministrativeUIresources.Strings.HideWindowsetDimension,
                                                           sQuestionName, sActionType);
                    else
                        sActionDescription = string.Format(AdministrativeUIresources.Strings.HideWindowsetDimensionAnswer, sQuestionName,
                                                           sAnswerName, sActionType);
                    break;
                case TargetType.SeriesWindowSets:
                    SeriesWindowSetInfo oSeriesWindowSetInfo;
                    // The save validation has made sure a window set entry is selected; NA means
                    // the rule targets the whole series, otherwise the chosen window set.
                    if (cboWindowSet.SelectedItem.Equals(AdministrativeUIresources.Strings.NA))
                    {
                        oSeriesWindowSetInfo = (SeriesWindowSetInfo)cboSeries.SelectedItem;
                        FillProductFilterRulePropertiesForSeries(oRule, cboSeries.SelectedItem, LinkedObjectsForProductGroups.Series);
                        sActionDescription = string.Format(AdministrativeUIresources.Strings.HideSeriesQuestion, sActionType, oSeriesWindowSetInfo.sSeriesDisplayName);
                    }
                    else
                    {
                        oSeriesWindowSetInfo = (SeriesWindowSetInfo)cboWindowSet.SelectedItem;
                        FillProductFilterRulePropertiesForSeries(oRule, cboWindowSet.SelectedItem, LinkedObjectsForProductGroups.Brochure);
                        // A brochure rule keeps the series in ObjectIDInt1 and the window set in
                        // ObjectIDInt2, the fields LoadRuleIntoForm reads back.
                        oRule.ObjectIDInt2 = oSeriesWindowSetInfo.iWindowSetID;
                        sActionDescription = string.Format(AdministrativeUIresources.Strings.HideWindowsetQuestion, sActionType, oSeriesWindowSetInfo.sWindowSetName);
                    }
                    break;
            }            
        }

        /// <summary>
        /// Sets the rule's target type and, when an item was passed, the series ID taken from
        /// cboSeries. The series comes from cboSeries in both branches, so a brochure rule carries
        /// the series of the current series selection.
        /// </summary>
        private void FillProductFilterRulePropertiesForSeries(CentralizedProductFilterRule oRule, Object oSelectedItem, LinkedObjectsForProductGroups eProductGroup)
        {
            if (oSelectedItem != null)
            {
                SeriesWindowSetInfo oSeriesWindowSetInfo = cboSeries.SelectedItem as SeriesWindowSetInfo;

                if (oSeriesWindowSetInfo != null)
                    oRule.ObjectIDInt1 = oSeriesWindowSetInfo.iSeriesID;
            }
            oRule.TargetType = eProductGroup;
        }

        /// <summary>
        /// Appends the given items to the combo, dropping any whose trimmed name is empty and
        /// sorting the rest by name. It then selects the first item whose GUID equals gGuidID and
        /// returns true. It returns false when no ID is given or no item matches. A null list only
        /// searches items already present.
        /// </summary>
        private Boolean SetComboBoxItems(Guid? gGuidID, ComboBox cboSelection, NameGuidValueList oNameGuidValueList)
        {            
            if (oNameGuidValueList != null)
            {
                cboSelection.Items.AddRange(oNameGuidValueList.Cast<NameGuidValue>().Where(x => !string.IsNullOrEmpty(x.Name.Trim())).OrderBy(x => x.Name).ToArray());
            }

            if (gGuidID != null)
            {
                foreach (var oItem in cboSelection.Items)
                {
                    if (oItem is NameGuidValue)
                    {
                        // Setting SelectedItem raises the combo's SelectedIndexChanged, so the
                        // next level gets filled before this method returns.
                        if (((NameGuidValue)oItem).ID == gGuidID)
                        {
                            cboSelection.SelectedItem = oItem;
                            return true;
                        }
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Integer counterpart of the GUID overload: same filtering, sorting and first-match
        /// selection, using NameID items.
        /// </summary>
        private Boolean SetComboBoxItems(Int32? iIntID, ComboBox cboSelection, NameIDList oNameIDList)
        {

            if (oNameIDList != null)
            {
                cboSelection.Items.AddRange(oNameIDList.Where(x => !string.IsNullOrEmpty(x.Name.Trim()))
                    .OrderBy(x => x.Name).ToArray());
            }

            if (iIntID != null)
            {
                foreach (var oItem in cboSelection.Items)
                {
                    if (oItem is NameID)
                    {
                        if (((NameID)oItem).ID == iIntID)
                        {
                            cboSelection.SelectedItem = oItem;
                            return true;
                        }
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Chooses the mull target type from the question and from whether an answer ID is present,
        /// and returns the matching description. Options check the integer answer ID and values
        /// check the GUID answer ID, because those are the kinds of ID their answers carry. An ID
        /// outside 1 to 4 leaves the target type unchanged and returns an empty description.
        /// </summary>
        private string SetMullProperties(int iSelectedQuestion, string sAnswerName, string sActionType, ref CentralizedProductFilterRule oRule)
        {                 
            String sActionDescription = string.Empty;                        

            switch ((MullQuestion)iSelectedQuestion)
            {
                case MullQuestion.MullOptionH: //option level
                    oRule.TargetType = oRule.ObjectIDInt2 == null ? LinkedObjectsForProductGroups.NotVisibleMullHOption :
                        LinkedObjectsForProductGroups.MullOptionH;
                    sActionDescription = string.IsNullOrEmpty(sAnswerName) ? string.Format(AdministrativeUIresources.Strings.HideMullOption, sActionType) :
                                                                             string.Format(AdministrativeUIresources.Strings.HideMullOptionAnswer, sAnswerName, sActionType);
                    break;

                case MullQuestion.MullOptionV:                    
                    oRule.TargetType = oRule.ObjectIDInt2 == null ? LinkedObjectsForProductGroups.NotVisibleMullVOption :
                        LinkedObjectsForProductGroups.MullOptionV;
                    sActionDescription = string.IsNullOrEmpty(sAnswerName) ? string.Format(AdministrativeUIresources.Strings.HideMullOption, sActionType) :
                                                                             string.Format(AdministrativeUIresources.Strings.HideMullOptionAnswer, sAnswerName, sActionType);
                    break;

                case MullQuestion.MullValueH:
                    oRule.TargetType = oRule.ObjectIDGuid2 == null ? LinkedObjectsForProductGroups.NotVisibleMullHOptionAnswer :
                        LinkedObjectsForProductGroups.MullOptionAnswerH;
                    sActionDescription = string.IsNullOrEmpty(sAnswerName) ? string.Format(AdministrativeUIresources.Strings.HideMullValue ,sActionType) :
                                                                             string.Format(AdministrativeUIresources.Strings.HideMullValueAnswer, sAnswerName, sActionType);                    
                    break;
                case MullQuestion.MullValueV:
                    oRule.TargetType = oRule.ObjectIDGuid2 == null ? LinkedObjectsForProductGroups.NotVisibleMullVOptionAnswer :
                        LinkedObjectsForProductGroups.MullOptionAnswerV;
                    sActionDescription = string.IsNullOrEmpty(sAnswerName) ? string.Format(AdministrativeUIresources.Strings.HideMullValue, sActionType) :
                                                                             string.Format(AdministrativeUIresources.Strings.HideMullValueAnswer, sAnswerName, sActionType);                    
                    break;
            }
            return sActionDescription;
        }

        /// <summary>
        /// Loads the window sets for a newly chosen series, but only on the series target and only
        /// for a real series; an ID of -1 is skipped.
        /// </summary>
        private void cboSeries_SelectedIndexChanged(object sender, EventArgs e)
        {
            if ((cboTarget.SelectedIndex == (int)TargetType.SeriesWindowSets) && (cboSeries.SelectedItem != null) 
                && ((SeriesWindowSetInfo)cboSeries.SelectedItem).iSeriesID != -1)
            {
                LoadWindowSets();
            }
        }

        /// <summary>
        /// Rebuilds cboWindowSet with the active entries of the selected series, sorted by window
        /// set name. It then puts NA at the top and selects it, so by default a rule applies to the
        /// whole series.
        /// </summary>
        private void LoadWindowSets()
        {
            cboWindowSet.Items.Clear();            
            foreach (var oSeriesWindowSetInfo in lSeriesWindowSetInfo.ActiveSeries.Where(oItem =>
                             oItem.iSeriesID.Equals(((SeriesWindowSetInfo)cboSeries.SelectedItem).iSeriesID))
                         .Select(oItem => oItem).OrderBy(oItem => oItem.sWindowSetName).ToList())
            {
                cboWindowSet.Items.Add(oSeriesWindowSetInfo);
            }
            
            cboWindowSet.DisplayMember = nameof(SeriesWindowSetInfo.sWindowSetName);
            cboWindowSet.ValueMember = nameof(SeriesWindowSetInfo.iWindowSetID);
            //Add NA at top
            if(!cboWindowSet.Items.Contains(AdministrativeUIresources.Strings.NA))
            {
                cboWindowSet.Items.Insert(0, AdministrativeUIresources.Strings.NA);
            }
            cboWindowSet.SelectedItem = AdministrativeUIresources.Strings.NA;
        }
    }
}
