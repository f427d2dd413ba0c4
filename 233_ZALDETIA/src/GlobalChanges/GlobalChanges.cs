/*
 * Runs a dialog where the user picks preference answers to push onto many quote lines at once, and
 * turns those answers into per-brand change lists. Each preference group gets its own tab, and a
 * single property control is moved between the tabs and rebuilt from the selected group's headers
 * whenever the tab or an answer changes. Pending answers are kept in m_oGlobalChangesByBrand,
 * keyed by brand ID and matched by question name plus group name, so edits survive switching tabs.
 * Each rebuild runs a recursive filter that hides dependent questions and gives a controlling
 * question and its dependents the same background color. On Apply, the pending answers become
 * GlobalChange entries in Changes and are checked against the selected lines before
 * FillLinesAndPricingOnAccept is called.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;
using DorroTo.PropControl;
using QuestionTypes = WeltaRia.QuestionTypes;

namespace ZALDETIA.GlobalChanges
{
    public partial class GlobalChanges : AGlobalChangesForm
    {
        #region Private Constants
        private HelpProvider hpHelpProvider;    // this help provider is needed to control the online help application
        private const string HELP_FILE_NAME = "CenterPoint.chm"; // help file name
        /// <summary>
        /// Topic opened inside the help file when help is requested for this form.
        /// </summary>
        private const string HELP_FILE_TOPIC = "CenterPoint/Global_Changes/Global_Changes_Form.htm";
        #endregion

        #region Member Variables
        /// <summary>
        /// Ordered color palette filled by InitializeAvailableColors; GetNextColor takes the first
        /// entry not yet used in the current rebuild.
        /// </summary>
        private ArrayList alAvailableColors;
        /// <summary>
        /// Headers of the group whose tab is selected; InitializeProplist, IsNotFiltered and
        /// OnPropChanged all read the questions from here.
        /// </summary>
        private clsPrefHeaderList m_alHeaders;
        /// <summary>
        /// Brand of the selected group, used as the key into m_oGlobalChangesByBrand; it is 0 until
        /// the first group is selected.
        /// </summary>
        private int m_iCurrentBrandID;
        private string m_sCurrentGroupName;
        private string m_sCurrentBackendGroupName;
        /// <summary>
        /// Pending answers per brand. An entry belongs to a question when its Name equals the
        /// question's name and its GroupName equals m_sCurrentGroupName, so groups that share a
        /// brand share one list.
        /// </summary>
        private Dictionary<int, clsPreferencesList> m_oGlobalChangesByBrand;
        /// <summary>
        /// Index of the list item the tooltip last described; it starts at -1, meaning no item.
        /// </summary>
        private int m_iOldIndex;
        #endregion

        #region Constructor
        /// <summary>
        /// Layout is built first, then help, then the base Initialize, then the private Initialize
        /// that needs the groups. CheckAll is applied last so that lines already in the list get
        /// selected.
        /// </summary>
        public GlobalChanges(ApplicationObject.clsApplicationObject appObj, CommonLibrary.Quotation.clsQuotation Quote, CommonLibrary.ConfiguratorStruct CS, bool CheckAll, bool productChange, ParadigmPlus.ProgrammingPoints.AProgrammingPoints programmingPoints)
        {
            this.InitializeComponent();

            #region Help Initilization

            hpHelpProvider = new HelpProvider();

            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);

            #endregion

            // Starts with no hovered item, so the first mouse move over any item sets the tooltip.
            this.m_iOldIndex = -1;
            this.IsProductChange = productChange;

            Initialize(appObj, Quote, CS, programmingPoints);
            this.Initialize();
            if(CheckAll)
            {
                // Setting Checked raises checkBox1_CheckedChanged, which was wired in
                // InitializeComponent, and that handler selects every line.
                this.checkBox1.Checked = true;
            }
        }
        #endregion

        #region Public Methods

        /// <summary>
        /// Lines are stored as LineItem values, and the list shows each one through
        /// LineItem.ToString.
        /// </summary>
        public override void AddLineToList(LineItem LI)
        {
            this.listBox1.Items.Add(LI);
        }
        #endregion

        #region Protected Methods
        /// <summary>
        /// Copies the lines currently selected in the list, in list order; it returns an empty list
        /// when nothing is selected.
        /// </summary>
        protected override List<LineItem> GetChosenLines()
        {
            List<LineItem> Lines = new List<LineItem>();
            foreach(LineItem LI in this.listBox1.SelectedItems)
            {
                Lines.Add(LI);
            }

            return Lines;
        }
        #endregion

        #region Private Methods

        /// <summary>
        /// Sets up one empty pending list per distinct brand, one tab per group, and makes the
        /// first group current. With no groups, Apply is disabled and the property list is never
        /// built.
        /// </summary>
        private void Initialize()
        {
            this.m_oGlobalChangesByBrand = new Dictionary<int, clsPreferencesList>();
            foreach(PreferenceGroup oGroup in Groups)
            {
                // Several groups can share a brand ID; only the first one creates the list, so
                // every group's brand is guaranteed a key.
                if(!this.m_oGlobalChangesByBrand.ContainsKey(oGroup.BrandID))
                {
                    this.m_oGlobalChangesByBrand[oGroup.BrandID] = new clsPreferencesList();
                }
            }

            m_sCurrentGroupName = string.Empty;
            m_sCurrentBackendGroupName = string.Empty;
            m_iCurrentBrandID = 0;
            InitializeAvailableColors();
            if(Groups.Count > 0)
            {
                PreferenceGroup oGroup;
                TabPage oTab;
                for(int i = 0; i < Groups.Count; i++)
                {
                    oGroup = (PreferenceGroup)Groups[i];
                    oTab = new TabPage();
                    oTab.Tag = oGroup;
                    if(oGroup.GroupName == "")
                    {
                        // A group without a name is titled as the whole form when it is the only
                        // group, and gets the default tab name otherwise.
                        oTab.Text = Groups.Count == 1 ? PrefsGlobalChangesResources.Strings.GlobalChanges : PrefsGlobalChangesResources.Strings.TabNameDefault;
                    }
                    else
                    {
                        oTab.Text = oGroup.GroupName;
                    }
                    this.tcGlobalChanges.TabPages.Add(oTab);
                }

                PreferenceGroup oFirstGroup = Groups[0];

                this.m_sCurrentBackendGroupName = oFirstGroup.BackendName;
                this.m_sCurrentGroupName = oFirstGroup.GroupName;
                this.m_iCurrentBrandID = oFirstGroup.BrandID;
                this.m_alHeaders = oFirstGroup.Headers;
                // Index 0 still holds the designer's tabPage1, so index 1 is the tab for
                // Groups[0]. The control is moved there before tabPage1 is removed, after which
                // tab i matches Groups[i].
                this.propControl1.Parent = this.tcGlobalChanges.TabPages[1];
                this.tcGlobalChanges.TabPages.RemoveAt(0);
            }
            else
            {
                this.butApply.Enabled = false;
                return;
            }

            InitializeProplist();
        }

        /// <summary>
        /// Initialize the colors that can be used to propagate the filter changes.
        /// </summary>
        private void InitializeAvailableColors()
        {
            // Order matters: the first controlling question in a rebuild gets DarkGoldenrod, the
            // second gets Aqua, and so on.
            this.alAvailableColors = new ArrayList();
            this.alAvailableColors.Add(System.Drawing.Color.DarkGoldenrod);
            this.alAvailableColors.Add(System.Drawing.Color.Aqua);
            this.alAvailableColors.Add(System.Drawing.Color.Beige);
            this.alAvailableColors.Add(System.Drawing.Color.Brown);
            this.alAvailableColors.Add(System.Drawing.Color.Crimson);
            this.alAvailableColors.Add(System.Drawing.Color.DarkCyan);
            this.alAvailableColors.Add(System.Drawing.Color.Firebrick);
            this.alAvailableColors.Add(System.Drawing.Color.Gold);
            this.alAvailableColors.Add(System.Drawing.Color.Gray);
            this.alAvailableColors.Add(System.Drawing.Color.LawnGreen);
            this.alAvailableColors.Add(System.Drawing.Color.Lime);
            this.alAvailableColors.Add(System.Drawing.Color.Yellow);
        }


        /// <summary>
        /// Rebuilds the property control from m_alHeaders and the pending answers. It is called on
        /// start-up, after every answer change and on every tab switch, so filtering and colors
        /// always reflect the latest answers.
        /// </summary>
        private void InitializeProplist()
        {
            // Saves the control state and clears the control, which lets RestoreState at the end
            // put the view back after every category and attribute has been re-added.
            this.propControl1.SaveState();
            this.propControl1.ClearMe();
            this.propControl1.SuspendLayout();
            
            PropAttributeItem attribute;
            string control_value;
            // A fresh set of used colors on each rebuild, so colors are handed out again from the
            // start of the palette.
            ArrayList usedColors = new ArrayList();
            foreach(clsPrefHeader oPH in this.m_alHeaders)
            {
                foreach(clsPrefQuestion oPQ in oPH.Questions)
                {
                    // White means no color assigned yet, and IsNotFiltered relies on that.
                    // Resetting every question first keeps colors from an earlier rebuild from
                    // carrying over.
                    oPQ.Color = System.Drawing.Color.White;
                }
            }

            foreach(clsPrefHeader oPH in this.m_alHeaders)
            {
                #region Loop Through Headers
                System.Guid oCategory = this.propControl1.AddCategory(oPH.ToString());
                foreach(clsPrefQuestion oPQ in oPH.Questions)
                {
                    #region Check Question Filtering
                    // Questions hidden by a controlling answer are skipped entirely. IsNotFiltered
                    // may also set the color of this question and of the question that controls
                    // it.
                    if(IsNotFiltered(oPQ, usedColors))
                    {
                        #region Get Answer Value from This Group
                        // The value shown starts as the default answer, or as the no-change option
                        // when there is no default. A matching pending answer below replaces it.
                        if(oPQ.DefaultAnswer.Trim().Length > 0)
                        {
                            control_value = oPQ.DefaultAnswer;
                        }
                        else
                        {
                            control_value = PrefsGlobalChangesResources.Strings.NoChangeOption;
                        }

                        bool bHasValue = false;
                        foreach(clsPreferences oP in this.m_oGlobalChangesByBrand[this.m_iCurrentBrandID])
                        {
                            if((oPQ.Name == oP.Name) && (this.m_sCurrentGroupName == oP.GroupName))
                            {
                                // in this case the attirbute is a normal preferences attribute, just set value
                                oP.BrandID = this.m_iCurrentBrandID;
                                oP.BackendGroupName = this.m_sCurrentBackendGroupName;
                                control_value = oP.AnswerName;
                                bHasValue = true;
                                break;
                            }
                        }
                        #endregion

                        #region Add Property to Control
                        // Hidden questions get no attribute, but they still take part in filtering
                        // other questions.
                        if(oPQ.Visible)
                        {
                            attribute = new PropAttributeItem(oPQ.ToString(), control_value);
                            if(oPQ.QuestionType == QuestionTypes.ComboBox || oPQ.QuestionType == QuestionTypes.MultiColumnCombo)
                            {
                                attribute.Type = PropAttributeType.DropList;
                            }
                            else
                            {
                                attribute.Type = PropAttributeType.EditText;
                            }
                            // Picks up a color that IsNotFiltered set before this attribute
                            // existed, because SetPropertyColor only reaches attributes that are
                            // already in the control.
                            attribute.BackGroundColor = oPQ.Color;
                            if(oPQ.DefaultAnswer.Trim().Length == 0)
                            {
                                // The no-change choice is offered only to questions without a
                                // default answer; picking it removes the pending answer in
                                // OnPropChanged.
                                attribute.Values.Add(PrefsGlobalChangesResources.Strings.NoChangeOption);
                            }
                            else if(!bHasValue)
                            {
                                // A question with a default answer and no pending answer gets one
                                // recorded now, so Apply sends the default. Its AnswerValue is
                                // empty, and for the nomenclature brand question that makes the
                                // brand parse fail on Apply.
                                clsPreferences oP = new clsPreferences();
                                oP.Name = oPQ.Name;
                                oP.OverrideName = oPQ.ToString();
                                oP.AnswerName = control_value;
                                oP.OverrideQuestionAnswerName = control_value;
                                oP.AnswerValue = "";
                                oP.GroupName = this.m_sCurrentGroupName;
                                oP.HeaderName = oPH.Name;
                                oP.BrandID = this.m_iCurrentBrandID;
                                oP.BackendGroupName = this.m_sCurrentBackendGroupName;
                                this.m_oGlobalChangesByBrand[this.m_iCurrentBrandID].Add(oP);
                            }


                            // Visible answers with display text become choices. A blank choice is
                            // allowed only for a product change, and only when the answer's Name
                            // is blank too.
                            foreach(clsPrefAnswer oPA in oPQ.Answers)
                            {
                                if(oPA.Visible)
                                {
                                    string value = oPA.ToString();
                                    if(value.Trim().Length > 0)
                                    {
                                        attribute.Values.Add(value);
                                    }
                                    else 
                                        if(IsProductChange && oPA.Name.Trim().Length == 0)
                                    {
                                        attribute.Values.Add(value);
                                    }

                                }
                            }
                            // The Tag links the attribute back to its question, which
                            // OnPropChanged and SetPropertyColor both rely on.
                            attribute.Tag = oPQ;
                            this.propControl1.AddCategoryAttribute(oCategory, ref attribute);
                        }
                        #endregion
                    }
                    #endregion
                }
                #endregion
            }

            this.propControl1.ResumeLayout();
            this.propControl1.UpdateMe();
            this.propControl1.RestoreState();
        }

        /// <summary>
        /// Checks if the question should be filtered based on its observers and informs those observing it of its status. Also handles setting of the color.
        /// </summary>
        /// <param name="input">The question to check for filtering.</param>
        /// <param name="alUsedColors">The colors that have been used up to this point.</param>
        private bool IsNotFiltered(clsPrefQuestion input, ArrayList alUsedColors)
        {
            bool allow_display = true;

            foreach(clsPrefHeader oH in this.m_alHeaders)
            {
                foreach(clsPrefQuestion oPQ in oH.Questions)
                {
                    foreach(clsPrefAnswer oA in oPQ.Answers)
                    {
                        if(oA.AnswerFilter.Questions.Contains(input.Name))
                        {
                            // Example: question Q has answer A whose filter lists R, and Q's
                            // pending answer is A. If Q is still White it gets the next palette
                            // color, say DarkGoldenrod, and R is given that same color.
                            if(PreferenceHasThisAnswer(oPQ, oA) && !oPQ.Equals(input) && this.IsNotFiltered(oPQ, alUsedColors))
                            {
                                if(oPQ.Color == System.Drawing.Color.White)
                                {
                                    oPQ.Color = GetNextColor(alUsedColors);
                                    this.SetPropertyColor(oPQ);
                                }
                                input.Color = oPQ.Color;
                                this.SetPropertyColor(input);
                            }
                            else 
                                if(PreferenceNotSet(oPQ) && oPQ.DefaultAnswer == oA.Name && !oPQ.Equals(input) && this.IsNotFiltered(oPQ, alUsedColors))
                            {
                                if(oPQ.Color == System.Drawing.Color.White)
                                {
                                    oPQ.Color = GetNextColor(alUsedColors);
                                    this.SetPropertyColor(oPQ);
                                }
                                input.Color = oPQ.Color;
                                this.SetPropertyColor(input); 
                            }
                            else
                            {
                                allow_display = false;
                            }
                        }
                    }
                    // As soon as one controlling answer fails, the remaining questions and headers
                    // are skipped.
                    if(!allow_display)
                    {
                        break;
                    }
                }
                if(!allow_display)
                {
                    break;
                }
            }

            return allow_display;
        }

        /// <summary>
        /// The preference has not been set to anything else.
        /// </summary>
        private bool PreferenceNotSet(clsPrefQuestion oPQ)
        {
            // True when no pending answer exists for the question in the current group and brand.
            bool PrefNotSet = true;
            foreach(clsPreferences oP in this.m_oGlobalChangesByBrand[this.m_iCurrentBrandID])
            {
                if((oPQ.Name == oP.Name) && (this.m_sCurrentGroupName == oP.GroupName))
                {
                    PrefNotSet = false;
                    break;
                }
            }

            return PrefNotSet;
        }

        /// <summary>
        /// Only the first pending entry for the question is checked; if its answer differs, the
        /// result is false at once.
        /// </summary>
        private bool PreferenceHasThisAnswer(clsPrefQuestion oPQ, clsPrefAnswer oA)
        {
            bool HasThisAnswer = false;
            foreach(clsPreferences oP in this.m_oGlobalChangesByBrand[this.m_iCurrentBrandID])
            {
                if((oPQ.Name == oP.Name) && (this.m_sCurrentGroupName == oP.GroupName))
                {
                    if(oP.AnswerName == oA.Name)
                    {
                        HasThisAnswer = true;
                    }
                    break;
                }
            }
            return HasThisAnswer;
        }

        /// <summary>
        /// Finds the attributes tagged with the question and repaints them. The inner break stops
        /// after a match within each category, and the search goes on through the remaining
        /// categories.
        /// </summary>
        private void SetPropertyColor(clsPrefQuestion oPQ)
        {
            foreach(PropCategoryItem oPCI in this.propControl1.Categories)
            {
                foreach(PropAttributeItem oPAI in oPCI.AttributePropItems)
                {
                    if(oPAI.Tag.Equals(oPQ))
                    {
                        oPAI.BackGroundColor = oPQ.Color;
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Returns the first palette color not in alUsedColors and adds it to that list. Once all
        /// twelve colors are taken it returns White, which is also the uncolored value.
        /// </summary>
        private System.Drawing.Color GetNextColor(ArrayList alUsedColors)
        {
            System.Drawing.Color clrReturn = System.Drawing.Color.White;
            foreach(System.Drawing.Color oC in alAvailableColors)
            {
                if(!alUsedColors.Contains(oC))
                {
                    clrReturn = oC;
                    alUsedColors.Add(oC);
                    break;
                }
            }

            return clrReturn;
        }

        private void OnPropChanged(object o, PropChangeEventArgs e)
        {
            PropAttributeItem attribute = e.Attribute;
            // With no answer there is nothing to record.
            if(e.Answer == null)
            {
                return;
            }

            clsPrefQuestion question = (clsPrefQuestion)attribute.Tag;

            // Drops the existing pending answer for this question and group before anything else.
            // If the no-change option was chosen, the removal is the whole change.
            for(int i = 0; i < this.m_oGlobalChangesByBrand[this.m_iCurrentBrandID].Count; ++i)
            {
                clsPreferences oPref = this.m_oGlobalChangesByBrand[this.m_iCurrentBrandID][i];
                if(oPref.Name == question.Name && this.m_sCurrentGroupName == oPref.GroupName)
                {
                    this.m_oGlobalChangesByBrand[this.m_iCurrentBrandID].Remove(oPref);
                    break;
                }
            }


            if(attribute.Attribute != PrefsGlobalChangesResources.Strings.NoChangeOption)
            {
                bool bHasAnswer = false;
                clsPrefAnswer answer = new clsPrefAnswer();
                clsPreferences pref = new clsPreferences();
                pref.Name = question.Name;
                pref.OverrideName = question.ToString();
                pref.GroupName = this.m_sCurrentGroupName;
                pref.BrandID = this.m_iCurrentBrandID;
                pref.BackendGroupName = this.m_sCurrentBackendGroupName;
                // Looks up the chosen text among the question's answer names to find the answer
                // object and the header that holds the question.
                foreach(clsPrefHeader oHeader in this.m_alHeaders)
                {
                    foreach(clsPrefQuestion oQuestion in oHeader.Questions)
                    {
                        if(oQuestion.Name == pref.Name)
                        {
                            foreach(clsPrefAnswer oPrefAnswer in oQuestion.Answers)
                            {
                                if(oPrefAnswer.Name == attribute.Attribute)
                                {
                                    answer = oPrefAnswer;
                                    bHasAnswer = true;
                                    break;
                                }
                            }
                        }
                        if(bHasAnswer)
                        {
                            break;
                        }
                    }

                    if(bHasAnswer)
                    {
                        pref.HeaderName = oHeader.Name;
                        break;
                    }
                }

                if(bHasAnswer)
                {
                    pref.AnswerName = answer.Name;
                    pref.AnswerValue = answer.Value;
                    pref.OverrideQuestionAnswerName = answer.ToString();
                }
                else
                {
                    // Free text or an unmatched choice is stored as both the name and the value,
                    // and HeaderName stays unset.
                    pref.AnswerName = attribute.Attribute;
                    pref.AnswerValue = attribute.Attribute;
                }

                this.m_oGlobalChangesByBrand[this.m_iCurrentBrandID].Add(pref);

            }
            // Rebuilds the list, because the new answer can show, hide or recolor the questions
            // that depend on it.
            this.InitializeProplist();
        }


        /// <summary>
        /// Turns the pending answers into GlobalChange lists and checks that both changes and lines
        /// were chosen before the dialog is accepted.
        /// </summary>
        private void butApply_Click(object sender, EventArgs e)
        {
            bool bHasLines = this.listBox1.SelectedItems.Count != 0;
            bool bHasPrefs = false;

            this.Changes = new Dictionary<int, GlobalChangeList>();
            clsPrefQuestion nomenclatureBrandQuestion;

            //Make sure each group, in the quote, has a corresponding change list ready
            if(this.IsProductChange)
            {
                // A product change targets only the current tab's brand. Otherwise every group's
                // brand gets a list, so that Changes[oCP.BrandID] below always finds its key.
                this.Changes[m_iCurrentBrandID] = new GlobalChangeList();
            }
            else
            {
                foreach(PreferenceGroup oPG in this.Groups)
                {
                    if(!this.Changes.ContainsKey(oPG.BrandID))
                    {
                        this.Changes[oPG.BrandID] = new GlobalChangeList();
                    }
                }
            }

            //make sure the membership info is cleared out
            this.BrandIDSearchOption = -2;
            // -2 and 0 clear any brand and nomenclature picks left from an earlier Apply.
            this.NomenclatureID = 0;
            nomenclatureBrandQuestion = null;

            // For a product change, the selected tab's group supplies the nomenclature IDs, and
            // its first visible nomenclature brand question is looked up.
            if(this.IsProductChange && this.tcGlobalChanges.SelectedIndex >= 0)
            {
                PreferenceGroup Group = (PreferenceGroup)this.tcGlobalChanges.TabPages[this.tcGlobalChanges.SelectedIndex].Tag;

                this.NomenclatureBrandID = Group.BrandID;
                this.NomenclatureID = Group.NomenclatureID;

                //Search for the nomenclature brand question
                foreach(clsPrefHeader header in Group.Headers)
                {
                    foreach(clsPrefQuestion question in header.Questions)
                    {
                        if(question.IsNomenclatureBrandQuestion && question.Visible)
                        {
                            nomenclatureBrandQuestion = question;
                            break;
                        }
                    }
                    if(nomenclatureBrandQuestion != null)
                    {
                        break;
                    }
                }
            }

            foreach(int key in this.m_oGlobalChangesByBrand.Keys)
            {
                foreach(clsPreferences oCP in this.m_oGlobalChangesByBrand[key])
                {
                    if(this.IsProductChange)
                    {
                        // For a product change, only answers from the current group, backend group
                        // and brand are used; all others are skipped.
                        if(oCP.GroupName != this.m_sCurrentGroupName || oCP.BackendGroupName != this.m_sCurrentBackendGroupName || oCP.BrandID != this.m_iCurrentBrandID)
                        {
                            continue;
                        }
                        if(nomenclatureBrandQuestion != null && oCP.Name == nomenclatureBrandQuestion.Name)
                        {
                            int brandID;
                            // The nomenclature brand answer sets BrandIDSearchOption and is not
                            // turned into a GlobalChange. A value that does not parse as an
                            // integer, such as the empty value recorded for a default, is ignored.
                            if(!int.TryParse(oCP.AnswerValue, out brandID))
                            {
                                continue;
                            }

                            this.BrandIDSearchOption = brandID;
                            bHasPrefs = true;
                            continue;
                        }
                    }

                    GlobalChange oChange = new GlobalChange();
                    oChange.MatchUnanswered = true;

                    // The override name and answer are preferred when they are non-blank, with the
                    // plain name and answer name used otherwise.
                    if(oCP.OverrideName != null && oCP.OverrideName.Trim().Length > 0)
                        oChange.Name = oCP.OverrideName;
                    else
                        oChange.Name = oCP.Name;

                    if(oCP.OverrideQuestionAnswerName != null && oCP.OverrideQuestionAnswerName.Trim().Length > 0)
                        oChange.ReplacementValue = oCP.OverrideQuestionAnswerName;
                    else
                        oChange.ReplacementValue = oCP.AnswerName;

                    oChange.BrandID = oCP.BrandID;

                    oChange.GroupBackendName = oCP.BackendGroupName;
                    this.Changes[oCP.BrandID].Add(oChange);
                    bHasPrefs = true;
                }
            }

            // When either changes or lines are missing, the line collection is cleared before the
            // error message is shown.
            if(!bHasPrefs || !bHasLines)
                this.LIMCollection.Clear();

            if(!bHasPrefs && !bHasLines)
            {
                CommonLibrary.ZALDETIABox.Show(PrefsGlobalChangesResources.Strings.PleaseSelectTheChangesYouWantMadeAsWellAsTheLineNumbersYouWantChanged,
                    PrefsGlobalChangesResources.Strings.Error);
                return;
            }
            else if(!bHasPrefs)
            {
                CommonLibrary.ZALDETIABox.Show(PrefsGlobalChangesResources.Strings.PleaseSelectTheChangesThatYouWantMade,
                    PrefsGlobalChangesResources.Strings.Error);
                return;
            }
            else if(!bHasLines)
            {
                CommonLibrary.ZALDETIABox.Show(PrefsGlobalChangesResources.Strings.PleaseSelectTheLineNumbersThatYouWantTheseChangesToAffect,
                    PrefsGlobalChangesResources.Strings.Error);
                return;
            }

            // The dialog closes with OK only when FillLinesAndPricingOnAccept returns true;
            // otherwise it stays open.
            if(this.FillLinesAndPricingOnAccept())
            {
                DoSideEffects = true;               //this flag tells the main form that it should fire the side effect event
                this.DialogResult = DialogResult.OK;
            }
        }

        private void butCancel_Click(object sender, EventArgs e)
        {
            // Assigning a DialogResult closes a modal form.
            this.DialogResult = DialogResult.Cancel;
        }

        private void checkBox1_CheckedChanged(object sender, EventArgs e)
        {
            // In the designer's MultiExtended mode, each SelectedIndex assignment adds that item
            // to the selection, so the loop ends with every line selected. Assigning -1 clears all
            // selections.
            if(this.checkBox1.Checked)
            {
                for(int i = 0; i < this.listBox1.Items.Count; i++)
                {
                    this.listBox1.SelectedIndex = i;
                }
            }
            else
            {
                this.listBox1.SelectedIndex = -1;
            }
        }

        private void GlobalChanges_Load(object sender, EventArgs e)
        {
            // PropertyChanged is wired only on load, and Dispose unwires it again.
            this.propControl1.PropertyChanged += new PropControl.OnPropertyChangeHandler(OnPropChanged);
            
            // With no lines to change, the user is told, and the dialog is cancelled straight
            // away.
            if(this.listBox1.Items.Count < 1)
            {
                ZALDETIABox.Show(PrefsGlobalChangesResources.Strings.ThereAreNoLinesThatAllowGlobalChanges, PrefsGlobalChangesResources.Strings.GlobalChanges);
                this.DialogResult = DialogResult.Cancel;
            }
        }

        private void listBox1_MouseMove(object sender, MouseEventArgs e)
        {
            // IndexFromPoint returns -1 when the pointer is not over an item; that value turns the
            // tooltip off.
            int index = listBox1.IndexFromPoint(e.Location);
            // The tooltip is reset only when the hovered item changes, not on every mouse move.
            if(index < listBox1.Items.Count && index != this.m_iOldIndex)
            {
                this.m_iOldIndex = index;
                if(this.m_iOldIndex < 0 && this.ttpDescription != null)
                    this.ttpDescription.Active = false;
                else
                {
                    this.ttpDescription.Active = true;

                    LineItem li;
                    li = (LineItem)listBox1.Items[index];
                    this.ttpDescription.SetToolTip(this.listBox1, li.liDescription);
                }
            }
        }


        private void tcGlobalChanges_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Makes the selected tab's group current and rebuilds the shared control for it before
            // moving the control onto that page. Pending answers remain in
            // m_oGlobalChangesByBrand, so switching back shows earlier edits.
            TabPage page = this.tcGlobalChanges.TabPages[this.tcGlobalChanges.SelectedIndex];
            PreferenceGroup group = (PreferenceGroup)page.Tag;
            this.m_alHeaders = group.Headers;
            this.m_sCurrentGroupName = group.GroupName;
            this.m_sCurrentBackendGroupName = group.BackendName;
            this.m_iCurrentBrandID = group.BrandID;
            this.InitializeProplist();
            this.propControl1.Parent = page;
        }
        #endregion
    }
}
