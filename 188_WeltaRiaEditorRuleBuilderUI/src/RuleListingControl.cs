/*
 * Shows the rules of one selected rule type, optionally narrowed by price book or drawing
 * parametric, as an HTML page in an embedded WebBrowser, and lets the user add, insert, copy, edit
 * and delete them through a modal RuleDetailsForm. Loading runs on a worker thread through
 * BeginAsyncProcess, which fills pending lists; OnAsyncProcessCompleted then copies them into
 * CurrentRules and BadCurrentRules on the UI thread and calls UpdateRuleListing to rebuild the
 * page. Links in the page call this control's public methods through window.external. Each edit
 * action finishes by calling ReloadCurrentRulesFromCurrentType, so the page is always rebuilt from
 * a fresh load rather than patched. m_lState, m_iLastRuleID and m_iScrollPosition carry expansion,
 * highlight and scroll position from one rebuild to the next.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using System.Windows.Forms.Integration;
using System.Windows.Input;
using System.Windows.Media;
using WeltaRiaEditor.PKScriptGenerator;
using WeltaRiaEditor.RuleBuilder.UI.Forms;
using WeltaRiaEditor.TemplatesLogicCore;
using TenTec.Windows.iGridLib;


namespace WeltaRiaEditor.RuleBuilder.UI
{
    [System.Runtime.InteropServices.ComVisible(true)]
    public partial class RuleListingControl : BaseControl
    {

        /// <summary>
        /// Binds the three toolbar combos to their BindingLists, showing each pair's Key and
        /// returning its Value. It also makes the control the scripting object for the page, so
        /// later additions to those lists appear in the combos without rebinding.
        /// </summary>
        public RuleListingControl()
        {
            InitializeComponent();
            cbxRuleType.ComboBox.DisplayMember = "Key";
            cbxRuleType.ComboBox.ValueMember = "Value";
            // Binding to the live list means the host fills AvailableRuleTypes after construction
            // and the combo follows. Selection changes caused by that filling raise
            // cbxRuleType_SelectedIndexChanged like a user choice.
            cbxRuleType.ComboBox.DataSource = AvailableRuleTypes;

            cbxPriceBookID.ComboBox.DisplayMember = "Key";
            cbxPriceBookID.ComboBox.ValueMember = "Value";
            cbxPriceBookID.ComboBox.DataSource = AvailablePriceBookIDs;

            cbxParametricID.ComboBox.DisplayMember = "Key";
            cbxParametricID.ComboBox.ValueMember = "Value";
            cbxParametricID.ComboBox.DataSource = AvailableParametricIDs;

            // With the control as ObjectForScripting, window.external in the generated HTML
            // resolves to this object, which the ComVisible attribute on the class permits.
            // AddRule, EditRule, InsertRule, CopyRule, DeleteRule and HideTable are called by name
            // from onclick strings, so renaming them or changing their parameters breaks the
            // page's links without any compile error.
            wbRules.ObjectForScripting = this;
            AvailableRuleTypes.ListChanged += AvailableRuleTypes_ListChanged;
            AvailablePriceBookIDs.ListChanged += AvailablePriceBookIDs_ListChanged;
            AvailableParametricIDs.ListChanged += AvailableParametricIDs_ListChanged;
        }

        /// <summary>
        /// Pairs of display text and rule type offered in the rule type combo. The host fills it;
        /// CurrentRuleType reads the Value of whichever pair is selected.
        /// </summary>
        private BindingList<KeyValuePair<String, SimpleRuleTypes>> oAvailableRuleTypes = new BindingList<KeyValuePair<String, SimpleRuleTypes>>();
        public BindingList<KeyValuePair<String, SimpleRuleTypes>> AvailableRuleTypes { get { return oAvailableRuleTypes; } }

        /// <summary>
        /// The rules behind the current page, in page order. Page links pass an index into this
        /// list rather than a rule ID. An index is therefore only meaningful while the page and
        /// this list come from the same reload.
        /// </summary>
        private BindingList<SimpleRule> oCurrentRules = new BindingList<SimpleRule>();
        public BindingList<SimpleRule> CurrentRules { get { return oCurrentRules; } }

        /// <summary>
        /// Maps a rule ID to its validation messages joined by CRLF. A rule appears here only if
        /// IsRuleValid failed for it during the last reload. Entries colour rows red or orange,
        /// fill the Errors column and trigger the warning in EditRule.
        /// </summary>
        private Dictionary<int, String> oBadCurrentRules = new Dictionary<int, String>();
        public Dictionary<int, String> BadCurrentRules { get { return oBadCurrentRules; } }

        /// <summary>
        /// Prefixes of groups whose rows were shown the last time HideTable or
        /// ExpandOrContractAllRules ran, for example "tbl5 : " followed by a GUID.
        /// UpdateRuleListing calls HideTable for each entry after a rebuild.
        /// </summary>
        private List<String> m_lState = new List<string>();

        /// <summary>
        /// One more than the whole part of the highest RuleOrder seen while rendering, and never
        /// lowered. With rule orders 3 and 7.5 it becomes 4 and then 8. CreateNewRule and CopyRule
        /// start new rules here, which places them after every listed rule.
        /// </summary>
        private int m_iNewRuleOrder = 1;
        /// <summary>
        /// ID of the rule the user last added, edited or copied, or -1 for none. The next rebuild
        /// highlights that row and scrolls to it; -1 makes ScrollToRule restore m_iScrollPosition
        /// instead.
        /// </summary>
        private int m_iLastRuleID = -1;

        /// <summary>
        /// Pairs of display text and price book ID for the price book combo, filled by the host.
        /// </summary>
        private BindingList<KeyValuePair<String, int>> oAvailablePriceBookIDs = new BindingList<KeyValuePair<String, int>>();
        public BindingList<KeyValuePair<String, int>> AvailablePriceBookIDs { get { return oAvailablePriceBookIDs; } }

        /// <summary>
        /// Pairs of display text and parametric ID for the parametric combo, filled by the host.
        /// </summary>
        private BindingList<KeyValuePair<String, int>> oAvailableParametricIDs = new BindingList<KeyValuePair<String, int>>();
        public BindingList<KeyValuePair<String, int>> AvailableParametricIDs { get { return oAvailableParametricIDs; } }

        /// <summary>
        /// Command group passed to IOleCommandTarget.Exec in Find. Exec takes the GUID by ref,
        /// which is why it is held in a field rather than a constant.
        /// </summary>
        Guid cmdGuid = new Guid("ED016940-BD5B-11CF-BA4E-00C04FD70816");

        /// <summary>
        /// Returns the rule type of the selected combo pair. With nothing selected it returns 0,
        /// which AsyncReloadCurrentRulesFromCurrentType treats as "load nothing", so the page shows
        /// no rules.
        /// </summary>
        public SimpleRuleTypes CurrentRuleType
        {
            get
            {
                if (cbxRuleType.ComboBox.SelectedItem != null)
                    return ( (KeyValuePair<String, SimpleRuleTypes>) cbxRuleType.ComboBox.SelectedItem).Value;
                return (SimpleRuleTypes)0;

            }
        }

        /// <summary>
        /// Price book ID of the selected pair, or 0 when nothing is selected. Pricing loads and the
        /// defaults for new pricing rules both read this value.
        /// </summary>
        public int CurrentPriceBookID
        {
            get
            {
                if (cbxPriceBookID.ComboBox.SelectedItem != null)
                    return ((KeyValuePair<String, int>)cbxPriceBookID.ComboBox.SelectedItem).Value;
                return 0;
            }
            set
            {
                // Selecting by SelectedValue matches against the Value of each pair because
                // ValueMember is "Value". A change of selection raises
                // cbxPriceBookID_SelectedIndexChanged and may trigger a reload.
                cbxPriceBookID.ComboBox.SelectedValue = value;
            }
        }

        /// <summary>
        /// Parametric ID of the selected pair, or 0 when nothing is selected.
        /// SetDrawingParameterValue loads and defaults use it to pick the parameters of one
        /// parametric.
        /// </summary>
        public int CurrentParametricID
        {
            get
            {
                if(cbxParametricID.ComboBox.SelectedItem != null)
                    return ((KeyValuePair<String, int>)cbxParametricID.ComboBox.SelectedItem).Value;
                return 0;
            }
        }

        /// <summary>
        /// Optional icon for the rule dialogs opened by AddRule, EditRule and InsertRule. When it
        /// is null those methods use the parent form's icon instead.
        /// </summary>
        private System.Drawing.Icon oIcon;
        public System.Drawing.Icon Icon
        {
            get { return oIcon; }
            set
            {
                if (oIcon != value)
                {
                    oIcon = value;
                }
            }
        }

        /// <summary>
        /// When true, each change of rule type, price book or parametric selection starts a reload.
        /// When false, the host must call ReloadCurrentRulesFromCurrentType itself after changing
        /// selections.
        /// </summary>
        private bool bAutoReloadRules = true;
        [System.ComponentModel.DefaultValue(true)]
        public bool AutoReloadRules
        {
            get { return bAutoReloadRules; }
            set
            {
                if (bAutoReloadRules != value)
                {
                    bAutoReloadRules = value;
                }
            }
        }

        /// <summary>
        /// When true, OnCurrentRuleTypeChanged decides by rule type which of the price book and
        /// parametric pickers are visible. When false, the host controls their visibility through
        /// the Show properties.
        /// </summary>
        private bool bAutoFilterSelectionOptions = true;
        [System.ComponentModel.DefaultValue(true)]
        public bool AutoFilterSelectionOptions
        {
            get { return bAutoFilterSelectionOptions; }
            set
            {
                if (bAutoFilterSelectionOptions != value)
                {
                    bAutoFilterSelectionOptions = value;
                    OnAutoFilterSelectionOptionsStateChanged();
                }
            }
        }

        /// <summary>
        /// Shows or hides the rule type label and combo together through
        /// OnShowRuleTypeSelectionStateChanged. Hiding them does not change the selected rule type.
        /// </summary>
        private bool bShowRuleTypeSelection = true;
        [System.ComponentModel.DefaultValue(true)]
        public bool ShowRuleTypeSelection
        {
            get { return bShowRuleTypeSelection; }
            set
            {
                if (bShowRuleTypeSelection != value)
                {
                    bShowRuleTypeSelection = value;
                    OnShowRuleTypeSelectionStateChanged();
                }
            }
        }

        /// <summary>
        /// Shows or hides the price book label and combo. OnCurrentRuleTypeChanged overwrites this
        /// setting whenever AutoFilterSelectionOptions is on.
        /// </summary>
        private bool bShowPriceBookSelection = true;
        [System.ComponentModel.DefaultValue(true)]
        public bool ShowPriceBookSelection
        {
            get { return bShowPriceBookSelection; }
            set
            {
                if (bShowPriceBookSelection != value)
                {
                    bShowPriceBookSelection = value;
                    OnShowPriceBookSelectionStateChanged();
                }
            }
        }

        /// <summary>
        /// Shows or hides the parametric label and combo. Like the price book setting, the rule
        /// type filter overwrites it while AutoFilterSelectionOptions is on.
        /// </summary>
        private bool bShowDrawingParametricSelection = true;
        [System.ComponentModel.DefaultValue(true)]
        public bool ShowDrawingParametricSelection
        {
            get { return bShowDrawingParametricSelection; }
            set
            {
                if (bShowDrawingParametricSelection != value)
                {
                    bShowDrawingParametricSelection = value;
                    OnShowDrawingParametricSelectionStateChanged();
                }
            }
        }

        /// <summary>
        /// Controls the Add New Rule button and the start link shown on an empty page. The Insert
        /// and Copy links on each row ignore this setting.
        /// </summary>
        private bool bAllowNew = true;
        [System.ComponentModel.DefaultValue(true)]
        public bool AllowNew
        {
            get { return bAllowNew; }
            set
            {
                if (bAllowNew != value)
                {
                    bAllowNew = value;
                    OnAllowNewStateChanged();
                }
            }
        }

        /// <summary>
        /// Rebuilds the whole page from CurrentRules. Consecutive rules with the same target form
        /// one table with a clickable title row, a hidden column header row and hidden rule rows.
        /// Element IDs follow the pattern tbl{id} : {guid} with the suffix btn, hdr or
        /// rule{ruleID}id. HideTable, ScrollToRule, EnsureVisible and ExpandOrContractAllRules all
        /// find elements by those substrings, so change the ID format in every one of these places
        /// together.
        /// </summary>
        private void UpdateRuleListing()
        {
            int iVisibleTableCount = 0;
            System.Text.StringBuilder sb = new System.Text.StringBuilder();
            string sCurrentTargetName = String.Empty;
            string sCurrentTableID = String.Empty;
            string sTempTarget = String.Empty;
            string sTempID = String.Empty;
            // Each group gets a fresh GUID in its element IDs, so two separate runs of the same
            // target get distinct IDs. See the comparison below.
            string sTableGuid = System.Guid.NewGuid().ToString();

            sb.Append("<html><head><style>");
            sb.Append("BODY { font-family: gill, helvetica, sans-serif; font-size:9pt}");
            sb.Append("TABLE { border=\"0\" }");
            sb.Append("A:link {color:blue}");
            sb.Append("A:Visited {color:blue}");
            sb.Append("td{color:black; font-size:9pt;}");
            sb.Append("td.ID{font-style:italic;}");
            sb.Append("td.Header{font-weight: bold}");
            sb.Append("td.Description{}");
            sb.Append("td.Errors{}");
            sb.Append("td.Title{font-weight: bold; color:white}");
            sb.Append("td.Action{}");
            sb.Append("</style></head><body>");

            //Print Header
            if (CurrentRules.Count == 0 && AllowNew)
            {
                sb.Append("Start adding " + cbxRuleType.Text + " rules by clicking here: ");
                sb.Append("<a href='' onclick=\"window.external.AddRule()\">Add New Rule</a>");
            }

            //Print each of the rules
            for (int iLoop = 0; iLoop < CurrentRules.Count; iLoop++)
            {
                // sTempTarget and sTempID are not reset for each rule. A rule type that no case
                // below matches keeps the previous rule's values and so joins that rule's group.
                SimpleRule oCurrentRule = CurrentRules[iLoop];

                switch (oCurrentRule.RuleType)
                {
                    case SimpleRuleTypes.BOMProperty:
                    case SimpleRuleTypes.BOMPropertyEvalAndSet:
                        // All BOM and labor rule types are cast to BOMRule and grouped by the
                        // assembly, assembly instruction, part, part instruction or routing code
                        // they target.
                        sTempTarget = ((BOMRule)oCurrentRule).TargetAssembly.Name;
                        sTempID = Convert.ToString(((BOMRule)oCurrentRule).TargetAssembly.ID);
                        break;
                    case SimpleRuleTypes.BOMAssmInstrProperty:
                    case SimpleRuleTypes.BOMAssmInstrPropertyEvalAndSet:
                    case SimpleRuleTypes.LaborAssmProperty:
                    case SimpleRuleTypes.LaborAssmPropertyEvalAndSet:
                        sTempTarget = ((BOMRule)oCurrentRule).TargetAssmInstr.Name;
                        sTempID = Convert.ToString(((BOMRule)oCurrentRule).TargetAssmInstr.ID);
                        break;
                    case SimpleRuleTypes.PartProperty:
                    case SimpleRuleTypes.PartPropertyEvalAndSet:
                    case SimpleRuleTypes.BOMOptionsByPartInstrProperty:
                    case SimpleRuleTypes.BOMOptionsByPartInstrPropertyEvalAndSet:
                    case SimpleRuleTypes.LaborPartProperty:
                    case SimpleRuleTypes.LaborPartPropertyEvalAndSet:
                        sTempTarget = ((BOMRule)oCurrentRule).TargetPart.Name;
                        sTempID = Convert.ToString(((BOMRule)oCurrentRule).TargetPart.ID);
                        break;
                    case SimpleRuleTypes.PartInstrProperty:
                    case SimpleRuleTypes.PartInstrPropertyEvalAndSet:
                    case SimpleRuleTypes.BOMOptionsProperty:
                    case SimpleRuleTypes.BOMOptionsPropertyEvalAndSet:
                        sTempTarget = ((BOMRule)oCurrentRule).TargetPartInstr.Name;
                        sTempID = Convert.ToString(((BOMRule)oCurrentRule).TargetPartInstr.ID);
                        break;
                    case SimpleRuleTypes.LaborRoutingCodeProperty:
                    case SimpleRuleTypes.LaborRoutingCodePropertyEvalAndSet:
                        sTempTarget = ((BOMRule)oCurrentRule).TargetRoutingCode.Name;
                        sTempID = Convert.ToString(((BOMRule)oCurrentRule).TargetRoutingCode.ID);
                        break;
                    case SimpleRuleTypes.Pricing:
                        // A pricing rule whose price modifier did not resolve is grouped under
                        // "Unknown Price Mod" with key -1. All such rules in a row therefore share
                        // one table.
                        if (((PricingRule)oCurrentRule).TargetPriceMod != null)
                        {
                            sTempTarget = Convert.ToString(((PricingRule)oCurrentRule).TargetPriceMod.Name);
                            sTempID = Convert.ToString(((PricingRule)oCurrentRule).TargetPriceModID);
                        } else
                        {
                            sTempTarget = "Unknown Price Mod";
                            sTempID = "-1";
                        }
                        break;
                    case SimpleRuleTypes.PricingEvalAndSet:
                        sTempTarget = Convert.ToString("Price Book " + ((PricingRule)oCurrentRule).TargetPriceBookID);
                        sTempID = Convert.ToString(((PricingRule)oCurrentRule).TargetPriceBookID);
                        break;
                    case SimpleRuleTypes.Production:
                    case SimpleRuleTypes.Engineering:
                    case SimpleRuleTypes.Sales:
                        // Checks are tried in order: a custom function ID above 0 wins, then a
                        // question name, then a missing question that is not group-only, then a
                        // group name, and finally "Unknown" keyed by Target.ID. For example, a
                        // rule with function ID 0, an empty question name and QuestionGroupOnly
                        // true with group "Size" shows as "Size Question Group".
                        if (oCurrentRule.CustomActionFunctionID > 0)
                        {
                            // A function ID whose function no longer loads is shown as "*DELETED*
                            // Custom Function". Such a rule is still grouped by that ID.
                            if (oCurrentRule.CustomActionFunction is null)
                                sTempTarget = "*DELETED*";
                            else
                                sTempTarget = oCurrentRule.CustomActionFunction.Name;
                            sTempTarget += " Custom Function";
                            sTempID = Convert.ToString(oCurrentRule.CustomActionFunctionID);
                        } else if (oCurrentRule.Target.QuestionName.Length > 0)
                        {
                            sTempTarget = Convert.ToString(oCurrentRule.Target.QuestionName) + " Question";
                            sTempID = Convert.ToString(oCurrentRule.Target.QuestionID);
                        } else if (oCurrentRule.Target.QuestionName.Length <= 0 && !oCurrentRule.Target.QuestionGroupOnly)
                        {
                            sTempTarget = "Unknown/Missing Question";
                            sTempID = Convert.ToString(oCurrentRule.Target.QuestionID);
                        } else if(oCurrentRule.Target.GroupName.Length > 0)
                        {
                            sTempTarget = Convert.ToString(oCurrentRule.Target.GroupName) + " Question Group";
                            sTempID = Convert.ToString(oCurrentRule.Target.GroupID);
                        } else
                        {
                            sTempTarget = Convert.ToString("Unknown");
                            sTempID = Convert.ToString(oCurrentRule.Target.ID);
                        }
                        break;
                    case SimpleRuleTypes.ProductDisplayByAnswer:
                    case SimpleRuleTypes.ProductDisplayByGroup:
                    case SimpleRuleTypes.ProductDisplayByCustomAnswer:
                    case SimpleRuleTypes.DrawingDisplayByCustomAnswer:
                    case SimpleRuleTypes.DrawingDisplayByAnswer:
                        // Display rules are grouped by their question, except grille app and
                        // grille pattern targets, which use fixed titles keyed by the grille app
                        // or grille pattern ID.
                        switch (oCurrentRule.Target.Type)
                        {
                            case SimpleRuleQuestionTypes.GrilleApp:
                                sTempTarget = Convert.ToString("Default Grille App");
                                sTempID = Convert.ToString(oCurrentRule.Target.GrilleAppID);
                                break;
                            case SimpleRuleQuestionTypes.GrillePattern:
                                sTempTarget = Convert.ToString("Default Grille Pattern");
                                sTempID = Convert.ToString(oCurrentRule.Target.GrillePatternID);
                                break;
                            default:
                                sTempTarget = Convert.ToString(oCurrentRule.Target.QuestionName);
                                sTempID = Convert.ToString(oCurrentRule.Target.QuestionID);
                                break;
                        }                        
                        break;
                    case SimpleRuleTypes.ProductDisplayByAnswerEvalAndSet:
                        //If this is a custom function, then the name of the function must be printed
                        if (oCurrentRule.CustomActionFunctionID > 0)
                        {
                            if (!(oCurrentRule.CustomActionFunction is null))
                                sTempTarget = oCurrentRule.CustomActionFunction.Name;
                            else
                                sTempTarget = "*DELETED*";                            
                            sTempTarget += " Custom Function";
                            sTempID = Convert.ToString(oCurrentRule.CustomActionFunctionID);
                        }//Otherwise, we must print the name of the Grille App and Pattern
                        else
                        {
                            switch (oCurrentRule.Target.Type)
                            {
                                case SimpleRuleQuestionTypes.GrilleApp:
                                    int iGrilleAppID = -1;
                                    // A negative answer means every grille app. A non-negative
                                    // answer is looked up by value in the grille app list. If
                                    // nothing matches, the text stays "GAI" plus the raw answer,
                                    // for example "GAI12" for answer "12".
                                    if (int.TryParse(oCurrentRule.Target.AnswerValue, out iGrilleAppID))
                                    {
                                        //Check if this answer ID exists, otherwise mention that all Grille Apps will be affected
                                        if (iGrilleAppID < 0)
                                            sTempTarget = "All Grille Apps";
                                        else
                                        {
                                            // When more than one entry in the list has the same
                                            // value, the last match wins because the loop does not
                                            // stop early.
                                            sTempTarget = "GAI" + oCurrentRule.Target.AnswerValue;
                                            foreach (var sApp in CoreRoutines.GetGrilleApps())
                                                if (sApp.Value == oCurrentRule.Target.AnswerValue)
                                                    sTempTarget = sApp.Key + " Grille App";
                                        }
                                    }
                                    else
                                        sTempTarget = "Unknown";
                                    break;
                                case SimpleRuleQuestionTypes.GrillePattern:
                                    int iGrillePatternID = -1;
                                    // Same scheme as grille apps: a negative answer means all
                                    // patterns, and an unmatched value is shown as "GPI" followed
                                    // by the raw answer.
                                    if (int.TryParse(oCurrentRule.Target.AnswerValue, out iGrillePatternID))
                                    {
                                        //Check if this answer ID exists, otherwise mention that all Grille Patterns will be affected
                                        if (iGrillePatternID < 0)
                                            sTempTarget = "All Grille Patterns";
                                        else
                                        {
                                            sTempTarget = "GPI" + oCurrentRule.Target.AnswerValue;
                                            foreach (var sApp in CoreRoutines.GetGrillePatterns())
                                                if (sApp.Value == oCurrentRule.Target.AnswerValue)
                                                    sTempTarget = sApp.Key + " Grille Pattern";
                                        }
                                    }
                                    else
                                        sTempTarget = "Unknown";
                                    break;
                            }
                            //If this isn't a custom function, the target is just whatever the target value for this rule happens to be
                            sTempID = Convert.ToString(oCurrentRule.Target.AnswerValue);
                        }
                        break;
                    case SimpleRuleTypes.ProductDisplayByProductType:
                        // A nonzero product type takes precedence over the shape. Convert.ToString
                        // on an enum gives its member name for the title, and the int cast gives
                        // its number for the key.
                        if(oCurrentRule.TargetProductType != 0)
                        {
                            sTempTarget = Convert.ToString(oCurrentRule.TargetProductType);
                            sTempID = Convert.ToString((int)oCurrentRule.TargetProductType);
                        } else
                        {
                            sTempTarget = Convert.ToString(oCurrentRule.TargetShape);
                            sTempID = Convert.ToString((int)oCurrentRule.TargetShape);
                        }
                        break;
                    case SimpleRuleTypes.SwitchDrawingParametric:
                        // The `as` casts rely on SwitchDrawingParametric rules always being
                        // SetParametricDrawingRule instances. Rules built by CreateNewRule and
                        // CopyRule are of that class.
                        var oParametricRule = oCurrentRule as SetParametricDrawingRule;
                        sTempTarget = oParametricRule.Parametric.Name;
                        int iParametricID = oParametricRule.Parametric.ID;
                        sTempID = iParametricID.ToString();
                        break;
                    case SimpleRuleTypes.SetDrawingParameterValue:
                        var oParameterRule = oCurrentRule as SetParameterValueDrawingRule;
                        sTempTarget = oParameterRule.Parameter.Name;
                        int iParameterID = oParameterRule.Parameter.ID;
                        sTempID = iParameterID.ToString();
                        break;
                }
                // A target with an empty name is shown as deleted, keyed 0. Adjacent
                // deleted-target rules therefore share one table.
                if (sTempTarget == "")
                {
                    sTempTarget = "<i>*Target Deleted*</i>";
                    sTempID = "0";
                }

                // A new GUID is drawn whenever this rule's key differs from the open table's key.
                // The keys 5, 5, 7, 5 give tables "5 : G1" for the first two rules, then "7 : G2",
                // then "5 : G3". Returning to target 5 thus opens a separate table with unique
                // element IDs.
                if (sCurrentTableID != sTempID + " : " + sTableGuid.ToString())
                {
                    System.Guid oGuid = System.Guid.NewGuid();
                    sTableGuid = oGuid.ToString();
                }

                sTempID = sTempID + " : " + sTableGuid.ToString();
                // Opens a new table when the key changed. The previous table is closed only if one
                // was opened, because sCurrentTargetName stays empty until the first table starts.
                if (sCurrentTableID != sTempID)
                {
                    iVisibleTableCount++;

                    if (sCurrentTargetName != String.Empty)
                        sb.Append("</table><br>");
                    sb.Append("<table cellspacing='1' border='0' cellpadding='2' width='100%')\">");
                    // Clicking the [+] span toggles this group through HideTable with the group
                    // prefix. The title row has no id, so it always stays visible.
                    sb.Append("<tr><td class='Title' bgcolor=#000055 colspan=4><span id='tbl" + sTempID + "btn' style=\"font-family: courier new;\" onclick=\"window.external.HideTable('tbl" + sTempID + "')\" onmouseover=\"this.style.cursor='hand'\"><b>[+] </b></span>" + sTempTarget + " Related Rules</td></tr>");
                    sb.Append("<tr style='display:NONE' id='tbl" + sTempID + "hdr' width='100%' bgcolor=#CCDDDD valign=top>");
                    sb.Append("<td class='Header' width='12%'>ID</td>");
                    sb.Append("<td class='Header' width='45%'>Description</td>");
                    sb.Append("<td class='Header' width='15%'>Errors</td>");
                    sb.Append("<td width='25%' class='Header'>Action</td>");
                    sb.Append("</tr>");

                    sCurrentTargetName = sTempTarget;
                    sCurrentTableID = sTempID;
                }

                // Row colour: the last touched rule is orange if it has errors and yellow
                // otherwise. Any other rule with errors is red, and the rest are grey.
                string sCurrentColor = string.Empty;
                if (oCurrentRule.ID == m_iLastRuleID)
                {
                    if (BadCurrentRules.ContainsKey(oCurrentRule.ID))
                        sCurrentColor = "#FF9900";
                    else
                        sCurrentColor = "#FFFF99";
                }
                else if (BadCurrentRules.ContainsKey(oCurrentRule.ID))
                    sCurrentColor = "#FF0000";
                else
                    sCurrentColor = "#EEEEEE";
                // For rule 42 in group "5 : G1" the row id is "tbl5 : G1rule42id". The "rule" and
                // "id" markers let other methods find the group prefix and the rule.
                sb.Append("<tr style='display:NONE' id='tbl" + sTempID + "rule" + oCurrentRule.ID.ToString() + "id' bgcolor=" + sCurrentColor + " valign=top cellspacing=2><td class=\"ID\">");
                sb.Append(oCurrentRule.ID.ToString());
                sb.Append("</td><td class=\"Description\">");
                // The description is HTML-encoded, so markup in a description shows as text.
                sb.Append(System.Net.WebUtility.HtmlEncode(oCurrentRule.Description));
                // Error text goes into the cell as stored. The CRLF separators between messages
                // show as ordinary whitespace in HTML.
                sb.Append("</td><td class=\"Errors\">");
                if (BadCurrentRules.ContainsKey(oCurrentRule.ID))
                {
                    sb.Append(BadCurrentRules[oCurrentRule.ID]);
                }
                else
                { sb.Append("None"); }
                // Each action link passes iLoop, the position in CurrentRules, not the rule ID.
                // The int overloads of EditRule, CopyRule and DeleteRule use this index directly.
                sb.Append("</td><td class=\"Action\"><a href=\"\" onclick=\"window.external.EditRule(");
                sb.Append(iLoop.ToString());
                sb.Append(")\">Edit</a> <a href=\"\" onclick=\"window.external.InsertRule(");
                sb.Append(iLoop.ToString());
                sb.Append(")\">Insert</a> <a href=\"\" onclick=\"window.external.CopyRule(");
                sb.Append(iLoop.ToString());
                sb.Append(")\">Copy</a> <a href=\"\" onclick=\"window.external.DeleteRule(");
                sb.Append(iLoop.ToString());
                sb.Append(")\">Delete</a>");
                sb.Append("</td></tr>");
                // RuleOrder is a float and is truncated. An order of 7.5 yields a next order of 8.
                if (oCurrentRule.RuleOrder >= m_iNewRuleOrder)
                    m_iNewRuleOrder = (int)oCurrentRule.RuleOrder + 1;
            }
            sb.Append("</table></body></html>");
            // Setting DocumentText loads the page asynchronously. The loop pumps messages until
            // loading completes so that the DOM exists before HideTable and ScrollToRule search
            // it. Other queued UI events can also run during this loop.
            wbRules.DocumentText = sb.ToString();
            do
            {
                Application.DoEvents();
            } while (wbRules.ReadyState != WebBrowserReadyState.Complete);
            // sTempID still holds the last rule's group key. When exactly one group was rendered,
            // that group is added to m_lState so the replay below toggles it open.
            if (iVisibleTableCount == 1 && !m_lState.Contains("tbl" + sTempID))
                m_lState.Add("tbl" + sTempID);

            // HideTable clears and refills m_lState each time it runs. The loop therefore walks a
            // snapshot array, because enumerating the list itself while it changes would throw.
            string[] sItems = m_lState.ToArray();
            foreach (string sItem in sItems)
            {
                HideTable(sItem);
            }
            ScrollToRule(m_iLastRuleID);
        }

        /// <summary>
        /// Returns the COM DOM document of the browser. Any failure is rethrown as a general
        /// exception, which Find reports in a message box.
        /// </summary>
        private object GetDocument()
        {
            try
            {
                return wbRules.Document.DomDocument;
            }
            catch
            {
                throw new Exception("Cannot retrieve the document from the WebBrowser control.");
            }
        }

        /// <summary>
        /// Finds the row whose id contains "rule{RuleID}id". The trailing "id" keeps rule 4 from
        /// matching "rule14id". If that row is not shown, the method opens its group using the id
        /// text before "rule" and scrolls the row into view. With -1 it restores the saved body
        /// scroll offset instead.
        /// </summary>
        public void ScrollToRule(int RuleID)
        {
            HtmlDocument element = wbRules.Document;
            HtmlElementCollection elements = element.GetElementsByTagName("tr");
            if (RuleID != -1)
            {
                foreach (HtmlElement currentElement in elements)
                {
                    if (currentElement.Id != null && currentElement.Id.Contains("rule" + RuleID.ToString() + "id"))
                    {
                        if (!currentElement.Style.Contains("block"))
                            HideTable(currentElement.Id.Substring(0, currentElement.Id.IndexOf("rule")));
                        currentElement.ScrollIntoView(true);
                    }
                }
            }
            else
                wbRules.Document.Body.ScrollTop = m_iScrollPosition;
        }

        /// <summary>
        /// Toggles the rows of one group despite the method's name. Rows whose style contains
        /// "none" are shown, and the rest are hidden. The method also rebuilds m_lState: the named
        /// group is recorded when its header is shown, and any other group whose header style
        /// contains "block" is recorded as well. Finally it flips the group's span text between
        /// "[+] " and "[-] ".
        /// </summary>
        public void HideTable(String TableName)
        {
            HtmlDocument element = wbRules.Document;
            HtmlElementCollection elements = element.GetElementsByTagName("tr");
            m_lState.Clear();
            foreach (HtmlElement currentElement in elements)
            {
                if (currentElement.Id != null && (currentElement.Id.Contains(TableName + "rule") || currentElement.Id == TableName + "hdr"))
                {
                    if (currentElement.Style.Contains("none"))
                    {
                        currentElement.Style = "display:\"block\"";
                        if (currentElement.Id.Contains("hdr"))
                            m_lState.Add(TableName);
                    }
                    else
                    {
                        currentElement.Style = "display:\"none\"";
                    }
                }
                else
                {
                    if (currentElement.Style != null && currentElement.Style.Contains("block") && currentElement.Id.Contains("hdr"))
                        m_lState.Add(currentElement.Id.Substring(0, currentElement.Id.IndexOf("hdr")));
                }
            }
            elements = element.GetElementsByTagName("span");
            foreach (HtmlElement currentElement in elements)
            {
                if (currentElement.Id != null && currentElement.Id == TableName + "btn")
                {
                    if (currentElement.InnerText == "[+] ")
                        currentElement.InnerText = "[-] ";
                    else
                        currentElement.InnerText = "[+] ";
                }
            }
        }

        /// <summary>
        /// Calls HideTable for the group of every row matching the rule ID. This toggles the group
        /// whatever its current state, so a group that is already open gets closed.
        /// </summary>
        public void EnsureVisible(int RuleID)
        {
            HtmlDocument element = wbRules.Document;
            HtmlElementCollection elements = element.GetElementsByTagName("tr");
            foreach (HtmlElement currentElement in elements)
            {
                if (currentElement.Id != null && currentElement.Id.Contains("rule" + RuleID.ToString() + "id"))
                {
                    HideTable(currentElement.Id.Substring(0, currentElement.Id.IndexOf("rule")));
                }
            }
        }

        /// <summary>
        /// Sets every row whose id contains "tbl" (headers and rule rows) to shown or hidden, and
        /// sets every group's span to match. Expanding records every header's prefix in m_lState.
        /// Collapsing leaves m_lState empty, so the next rebuild replays nothing.
        /// </summary>
        public void ExpandOrContractAllRules(Boolean Expand)
        {
            HtmlDocument element = wbRules.Document;
            HtmlElementCollection elements = element.GetElementsByTagName("tr");
            m_lState.Clear();
            foreach (HtmlElement currentElement in elements)
            {
                if (currentElement.Id != null && currentElement.Id.Contains("tbl"))
                {
                    if (Expand)
                    {
                        currentElement.Style = "display:\"block\"";
                        if (currentElement.Id.Contains("hdr"))
                            m_lState.Add(currentElement.Id.Substring(0, currentElement.Id.IndexOf("hdr")));
                    }
                    else
                    {
                        currentElement.Style = "display:\"none\"";
                    }
                }
            }
            elements = element.GetElementsByTagName("span");
            foreach (HtmlElement currentElement in elements)
            {
                if (currentElement.Id != null && currentElement.Id.Contains("tbl"))
                {
                    if (Expand)
                        currentElement.InnerText = "[-] ";
                    else
                        currentElement.InnerText = "[+] ";
                }
            }
        }

        /// <summary>
        /// Sends command 1 in the cmdGuid group to the page's IOleCommandTarget, with the same
        /// object passed as input and output. Any failure, including one from GetDocument, is shown
        /// to the user rather than thrown.
        /// </summary>
        public void Find()
        {
            IOleCommandTarget target;
            object o = new object();
            try
            {
                target = (IOleCommandTarget)(this.GetDocument());
                target.Exec(ref cmdGuid, 1, 0, ref o, ref o);
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }

        /// <summary>
        /// Creates a blank rule of the class that matches CurrentRuleType. ID -1 marks it as
        /// unsaved, and its RuleOrder places it after every listed rule. The caller still has to
        /// run ValidateRule and UpdateRuleDefaults.
        /// </summary>
        public SimpleRule CreateNewRule()
        {
            SimpleRule oRule = null;
            if (CoreRoutines.IsBOMRule(CurrentRuleType))
                oRule = new BOMRule();
            else if(CoreRoutines.IsPricingRule(CurrentRuleType))
                oRule = new PricingRule();
            else if(CurrentRuleType is SimpleRuleTypes.SwitchDrawingParametric)
                oRule = new SetParametricDrawingRule();
            else if(CurrentRuleType is SimpleRuleTypes.SetDrawingParameterValue)
                oRule = new SetParameterValueDrawingRule();
            else
                oRule = new SimpleRule();
            oRule.ID = -1;
            oRule.RuleType = CurrentRuleType;
            oRule.RuleOrder = m_iNewRuleOrder;
            oRule.AndedRules = new SimpleRuleList();
            return oRule;
        }

        /// <summary>
        /// Fills a new rule with defaults for CurrentRuleType. The first switch picks Set or
        /// PlusEquals for BOM and labor types. The second switch points the rule at the first entry
        /// of the matching lookup list, when that list is not empty. Lookup values are parsed with
        /// int.Parse, so a non-numeric value throws; the calling method's catch reports it. The
        /// method ends by validating the rule again.
        /// </summary>
        public void UpdateRuleDefaults(SimpleRule SourceRule)
        {
            switch (CurrentRuleType)
            {
                case SimpleRuleTypes.BOMProperty:
                case SimpleRuleTypes.BOMPropertyEvalAndSet:
                case SimpleRuleTypes.BOMAssmInstrProperty:
                case SimpleRuleTypes.BOMAssmInstrPropertyEvalAndSet:
                case SimpleRuleTypes.PartProperty:
                case SimpleRuleTypes.PartPropertyEvalAndSet:
                case SimpleRuleTypes.PartInstrProperty:
                case SimpleRuleTypes.PartInstrPropertyEvalAndSet:
                case SimpleRuleTypes.LaborRoutingCodeProperty:
                case SimpleRuleTypes.LaborRoutingCodePropertyEvalAndSet:
                    SourceRule.Action = SRActions.Set;
                    break;
                case SimpleRuleTypes.LaborAssmProperty:
                case SimpleRuleTypes.LaborAssmPropertyEvalAndSet:
                case SimpleRuleTypes.LaborPartProperty:
                case SimpleRuleTypes.LaborPartPropertyEvalAndSet:
                case SimpleRuleTypes.BOMOptionsByPartInstrProperty:
                case SimpleRuleTypes.BOMOptionsByPartInstrPropertyEvalAndSet:
                case SimpleRuleTypes.BOMOptionsProperty:
                case SimpleRuleTypes.BOMOptionsPropertyEvalAndSet:
                    SourceRule.Action = SRActions.PlusEquals;
                    break;
            }
            switch (CurrentRuleType)
            {
                case SimpleRuleTypes.BOMProperty:
                case SimpleRuleTypes.BOMPropertyEvalAndSet:
                    KeyValuePair<String, String>[] aBOMAssembliesPlus = CoreRoutines.GetBOMAssemblies();
                    if (aBOMAssembliesPlus.Length > 0)
                    {
                        ((BOMRule)SourceRule).TargetAssemblyID = int.Parse(aBOMAssembliesPlus[0].Value);
                    }
                    break;
                case SimpleRuleTypes.BOMAssmInstrProperty:
                case SimpleRuleTypes.BOMAssmInstrPropertyEvalAndSet:
                case SimpleRuleTypes.LaborAssmProperty:
                case SimpleRuleTypes.LaborAssmPropertyEvalAndSet:
                    KeyValuePair<String, String>[] aBOMAssemblyInstructions = CoreRoutines.GetBOMAssemblyInstructions();
                    if (aBOMAssemblyInstructions.Length > 0)
                    {
                        ((BOMRule)SourceRule).TargetAssmInstrID = int.Parse(aBOMAssemblyInstructions[0].Value);
                    }
                    break;
                case SimpleRuleTypes.PartProperty:
                case SimpleRuleTypes.PartPropertyEvalAndSet:
                case SimpleRuleTypes.BOMOptionsByPartInstrProperty:
                case SimpleRuleTypes.BOMOptionsByPartInstrPropertyEvalAndSet:
                case SimpleRuleTypes.LaborPartProperty:
                case SimpleRuleTypes.LaborPartPropertyEvalAndSet:
                    KeyValuePair<String, String>[] aBOMParts = CoreRoutines.GetBOMParts();
                    if (aBOMParts.Length > 0)
                    {
                        ((BOMRule)SourceRule).TargetPartID = int.Parse(aBOMParts[0].Value);
                    }
                    break;
                case SimpleRuleTypes.PartInstrProperty:
                case SimpleRuleTypes.PartInstrPropertyEvalAndSet:
                case SimpleRuleTypes.BOMOptionsProperty:
                case SimpleRuleTypes.BOMOptionsPropertyEvalAndSet:
                    KeyValuePair<String, String>[] aBOMPartInstructions = CoreRoutines.GetBOMPartInstructions();
                    if (aBOMPartInstructions.Length > 0)
                    {
                        ((BOMRule)SourceRule).TargetPartInstrID = int.Parse(aBOMPartInstructions[0].Value);
                    }
                    break;
                case SimpleRuleTypes.LaborRoutingCodeProperty:
                case SimpleRuleTypes.LaborRoutingCodePropertyEvalAndSet:
                    KeyValuePair<String, String>[] aBOMRoutingCodes = CoreRoutines.GetBOMRoutingCodes();
                    if (aBOMRoutingCodes.Length > 0)
                    {
                        ((BOMRule)SourceRule).TargetRoutingCodeID = int.Parse(aBOMRoutingCodes[0].Value);
                    }
                    break;
                case SimpleRuleTypes.Production:
                case SimpleRuleTypes.Engineering:
                case SimpleRuleTypes.Sales:
                    // Production, Engineering and Sales rules get their Set action here in the
                    // second switch, because the first switch does not list them.
                    SourceRule.Action = SRActions.Set;
                    break;
                case SimpleRuleTypes.ProductDisplayByAnswerEvalAndSet:
                    SourceRule.Action = SRActions.Set;
                    SourceRule.Target.Type = SimpleRuleQuestionTypes.GrilleApp;
                    SourceRule.Target.GrilleAppID = 0;
                    break;
                case SimpleRuleTypes.Pricing:
                    // The first price modifier of the currently selected price book becomes the
                    // target. Every new pricing rule starts as PlusEquals with an adder of 1.
                    KeyValuePair<String, String>[] aPricingModifiers = CoreRoutines.GetPricingModifiers(CurrentPriceBookID);
                    if (aPricingModifiers.Length > 0)
                    {
                        ((PricingRule)SourceRule).TargetPriceModID = int.Parse(aPricingModifiers[0].Value);
                    }
                    ((PricingRule)SourceRule).PriceBookID = CurrentPriceBookID;
                    ((PricingRule)SourceRule).Action = SRActions.PlusEquals;
                    ((PricingRule)SourceRule).Adder = 1;
                    break;
                case SimpleRuleTypes.PricingEvalAndSet:
                    ((PricingRule)SourceRule).PriceBookID = CurrentPriceBookID;
                    ((PricingRule)SourceRule).Action = SRActions.PlusEquals;
                    ((PricingRule)SourceRule).Adder = 1;
                    break;
                case SimpleRuleTypes.DrawingDisplayByAnswer:
                    // Drawing display rules get a new question object, replacing any Target set up
                    // by ValidateRule, and point at grille app or grille pattern ID 0.
                    SourceRule.Target = new SimpleRuleQuestion();
                    SourceRule.Target.Type = SimpleRuleQuestionTypes.GrilleApp;
                    SourceRule.Target.GrilleAppID = 0;
                    break;
                case SimpleRuleTypes.DrawingDisplayByCustomAnswer:
                    SourceRule.Target = new SimpleRuleQuestion();
                    SourceRule.Target.Type = SimpleRuleQuestionTypes.GrillePattern;
                    SourceRule.Target.GrillePatternID = 0;
                    break;
                case SimpleRuleTypes.SwitchDrawingParametric:
                    // Reads the parametrics from the database on the UI thread. The first one
                    // becomes the default, and with none loaded the rule keeps whatever Parametric
                    // it already had.
                    var aLoadedParametrics = ADrawingParametric.GetAllFromDatabase(CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString);
                    if (aLoadedParametrics.Length > 0)
                        ((SetParametricDrawingRule)SourceRule).Parametric = aLoadedParametrics[0];
                    break;
                case SimpleRuleTypes.SetDrawingParameterValue:
                    SourceRule.Action = SRActions.PlusEquals;
                    // Only parameters of the selected parametric are offered. The first one
                    // becomes the default, and the value starts at 0.
                    var aLoadedParameters = ADrawingParametricParameter.GetAllFromDatabase(CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString, CurrentParametricID);
                    if (aLoadedParameters.Length > 0)
                        ((SetParameterValueDrawingRule)SourceRule).Parameter = aLoadedParameters[0];
                    ((SetParameterValueDrawingRule)SourceRule).FloatValue = 0;
                    break;
            }
            CoreRoutines.ValidateRule(SourceRule);
        }

        /// <summary>
        /// Creates, defaults and shows a new rule in the dialog. On OK it generates a description
        /// and saves the rule, reading the new ID from the save message. Errors are shown with
        /// their stack trace. The listing is reloaded whether the dialog was accepted, cancelled or
        /// failed.
        /// </summary>
        public void AddRule()
        {
            try
            {
                SimpleRule oNewRule = CreateNewRule();
                CoreRoutines.ValidateRule(oNewRule);
                UpdateRuleDefaults(oNewRule);

                RuleDetailsForm oRuleDetailsForm = new RuleDetailsForm();
                oRuleDetailsForm.AddEditTableLookup = this.AddEditTableLookup;
                if (Icon != null)
                    oRuleDetailsForm.Icon = Icon;
                else
                    oRuleDetailsForm.Icon = this.ParentForm.Icon;
                oRuleDetailsForm.SourceRule = oNewRule;

                // BOM rules have their description set inside GenerateDescription. Other rules
                // receive the string that GenerateRuleDescription returns.
                if (oRuleDetailsForm.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                {
                    if (CoreRoutines.IsBOMRule(oNewRule))
                        CoreRoutines.GenerateDescription(oNewRule);
                    else
                        oNewRule.Description = CoreRoutines.GenerateRuleDescription(oNewRule);

                    String sMessage;
                    // Save the rule in our loaded mod set
                    CoreRoutines.SaveRule(oNewRule, out sMessage);
                    // A non-empty save message is taken as the new rule ID. A message that is not
                    // a number makes int.Parse throw, which the catch below reports.
                    if(sMessage != null && sMessage.Length > 0)
                        oNewRule.ID = int.Parse(sMessage);
                    // The rule becomes the highlight target only when it has a real ID. The
                    // current scroll offset is saved for the case where no rule is highlighted.
                    if (oNewRule.ID != -1)
                    {
                        m_iLastRuleID = oNewRule.ID;
                        m_iScrollPosition = wbRules.Document.Body.ScrollTop;
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(this, ex.Message + "\r\n\r\n" + ex.StackTrace, "Editing Error");
            }
            // Runs after the catch as well, so the page always reflects the stored rules, even
            // after an error.
            ReloadCurrentRulesFromCurrentType();
        }

        /// <summary>
        /// Entry point for a row's Edit link. RuleIndex is the row's position in CurrentRules.
        /// </summary>
        public void EditRule(int RuleIndex)
        {
            EditRule(CurrentRules[RuleIndex]);
        }

        /// <summary>
        /// Asks for confirmation first if the rule failed validation. Answering No skips the dialog
        /// but still reloads. Once editing proceeds, the passed rule's ID becomes the highlight
        /// target whether the dialog was accepted or cancelled.
        /// </summary>
        public void EditRule(SimpleRule SourceRule)
        {
            bool bEdit = true;
            if (BadCurrentRules.ContainsKey(SourceRule.ID))
            {
                if (MessageBox.Show("This rule contains errors.  Are you sure you want to continue editing?", "Confirm Unsafe Edit", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) != DialogResult.Yes)
                    bEdit = false;
            }
            try
            {
                if (bEdit == true)
                {
                    CoreRoutines.ValidateRule(SourceRule);
                    RuleDetailsForm oRuleDetailsForm = new RuleDetailsForm();
                    oRuleDetailsForm.AddEditTableLookup = this.AddEditTableLookup;
                    if (Icon != null)
                        oRuleDetailsForm.Icon = Icon;
                    else
                        oRuleDetailsForm.Icon = this.ParentForm.Icon;
                    oRuleDetailsForm.SourceRule = SourceRule;

                    if (oRuleDetailsForm.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                    {
                        if (CoreRoutines.IsBOMRule(oRuleDetailsForm.SourceRule))
                            CoreRoutines.GenerateDescription(oRuleDetailsForm.SourceRule);
                        else
                            oRuleDetailsForm.SourceRule.Description = CoreRoutines.GenerateRuleDescription(oRuleDetailsForm.SourceRule);

                        String sMessage;
                        // Save the rule in our loaded mod set
                        CoreRoutines.SaveRule(oRuleDetailsForm.SourceRule, out sMessage);
                        if (sMessage != null && sMessage.Length > 0)
                            oRuleDetailsForm.SourceRule.ID = int.Parse(sMessage);
                    }
                    m_iLastRuleID = SourceRule.ID;
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(this, ex.Message + "\r\n\r\n" + ex.StackTrace, "Editing Error");
            }
            ReloadCurrentRulesFromCurrentType();
        }

        /// <summary>
        /// Entry point for a row's Delete link, again indexed into CurrentRules.
        /// </summary>
        public void DeleteRule(int RuleIndex)
        {
            DeleteRule(CurrentRules[RuleIndex]);
        }

        /// <summary>
        /// The rule is removed from CurrentRules and the highlight cleared only when the user
        /// confirms and CoreRoutines.DeleteRule reports success. A reload follows in every case.
        /// </summary>
        public void DeleteRule(SimpleRule SourceRule)
        {
            if(MessageBox.Show("Are you sure you would like to delete rule " + SourceRule.ID.ToString() + "?", "Confirm Rule Removal", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
                if (CoreRoutines.DeleteRule(SourceRule))
                {
                    CurrentRules.Remove(SourceRule);
                    m_iLastRuleID = -1;
                    m_iScrollPosition = wbRules.Document.Body.ScrollTop;
                }
            ReloadCurrentRulesFromCurrentType();
        }

        /// <summary>
        /// Creates a rule at the position of the rule at TargetIndex. It takes that rule's
        /// RuleOrder truncated to a whole number and, after saving, shifts later rules down by one.
        /// </summary>
        public void InsertRule(int TargetIndex)
        {
            try
            {
                SimpleRule oNewRule = CreateNewRule();
                oNewRule.RuleOrder = System.Convert.ToSingle((int)CurrentRules[TargetIndex].RuleOrder);
                CoreRoutines.ValidateRule(oNewRule);
                UpdateRuleDefaults(oNewRule);

                RuleDetailsForm oRuleDetailsForm = new RuleDetailsForm();
                if (Icon != null)
                    oRuleDetailsForm.Icon = Icon;
                else
                    oRuleDetailsForm.Icon = this.ParentForm.Icon;
                oRuleDetailsForm.SourceRule = oNewRule;
                oRuleDetailsForm.AddEditTableLookup = this.AddEditTableLookup;

                if (oRuleDetailsForm.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                {
                    if (CoreRoutines.IsBOMRule(oNewRule))
                        CoreRoutines.GenerateDescription(oNewRule);
                    else
                        oNewRule.Description = CoreRoutines.GenerateRuleDescription(oNewRule);

                    String sMessage;
                    // Save the rule in our loaded mod set
                    CoreRoutines.SaveRule(oNewRule, out sMessage);
                    if (sMessage != null && sMessage.Length > 0)
                        oNewRule.ID = int.Parse(sMessage);

                    // Builds a SQL ID list of the new rule and its AND and OR sub-rules, for
                    // example "(42,43,44)". This keeps the order shift from moving the rules just
                    // saved.
                    string sRules = string.Empty;
                    sRules = "(" + oNewRule.ID.ToString();
                    foreach (SimpleRule oAndedRule in oNewRule.AndedRules)
                    {
                        sRules = sRules + "," + oAndedRule.ID.ToString();
                    }
                    foreach (SimpleRule oOrRule in oNewRule.OrRules)
                    {
                        sRules = sRules + "," + oOrRule.ID.ToString();
                        foreach (SimpleRule oAndedRule in oOrRule.AndedRules)
                        {
                            sRules = sRules + "," + oAndedRule.ID.ToString();
                        }
                    }
                    sRules += ")";
                    // Every rule of the selected type with an order at or above the new rule's
                    // order moves up by one. Inserting at order 5 among rules ordered 5, 6 and 7
                    // leaves the new rule at 5 and the others at 6, 7 and 8.
                    CoreRoutines.SqlRoutines.ExecuteSQLNonQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString, "UPDATE SimpleRules SET RuleOrder = RuleOrder + 1 WHERE RuleOrder >= " + ((int)oNewRule.RuleOrder).ToString() + " AND Type = " + ((int)cbxRuleType.ComboBox.SelectedValue).ToString() + " AND ID NOT IN " + sRules);
                    if (oNewRule.ID != -1)
                    {
                        m_iLastRuleID = oNewRule.ID;
                        m_iScrollPosition = wbRules.Document.Body.ScrollTop;
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(this, ex.Message + "\r\n\r\n" + ex.StackTrace, "Editing Error");
            }
            ReloadCurrentRulesFromCurrentType();
        }

        /// <summary>
        /// Entry point for a row's Copy link, indexed into CurrentRules.
        /// </summary>
        public void CopyRule(int RuleIndex)
        {
            CopyRule(CurrentRules[RuleIndex]);
        }

        /// <summary>
        /// Deep copies the rule into a new object of the same class. It then resets every ID on the
        /// copy and its sub-rules to -1, so saving creates new records instead of overwriting the
        /// source.
        /// </summary>
        public void CopyRule(SimpleRule SourceRule)
        {
            SimpleRule oNewRule = null;
            if (CoreRoutines.IsBOMRule(SourceRule))
                oNewRule = new BOMRule();
            else if (CoreRoutines.IsPricingRule(SourceRule))
                oNewRule = new PricingRule();
            else if (CoreRoutines.IsDrawingRule(SourceRule))
                switch (SourceRule.RuleType)
                {
                    case SimpleRuleTypes.SwitchDrawingParametric:
                        oNewRule = new SetParametricDrawingRule();
                        break;
                    case SimpleRuleTypes.SetDrawingParameterValue:
                        oNewRule = new SetParameterValueDrawingRule();
                        break;
                }
            else
                oNewRule = new SimpleRule();
            oNewRule.DeepCopy(SourceRule);

            // New orders start at m_iNewRuleOrder and step by 0.01. Starting from 8, with one OR
            // rule holding one AND child plus one top-level AND rule, the child gets 8.00, the OR
            // rule 8.01, the AND rule 8.02 and the copy itself 8.03.
            float fRuleOrder = m_iNewRuleOrder;
            foreach (SimpleRule oOrRule in oNewRule.OrRules)
            {
                if (!(oOrRule.AndedRules is null))
                {
                    foreach (SimpleRule oAndedRule in oOrRule.AndedRules)
                    {
                        oAndedRule.ID = -1;
                        oAndedRule.RuleOrder = fRuleOrder;
                        fRuleOrder = fRuleOrder + (float)0.01;
                        if (!(oAndedRule.Source is null))
                            oAndedRule.Source.ID = -1;
                        if (!(oAndedRule.Target is null))
                            oAndedRule.Target.ID = -1;
                        oAndedRule.ConditionTypes.ID = -1;
                    }
                }
                oOrRule.ID = -1;
                oOrRule.RuleOrder = fRuleOrder;
                fRuleOrder = fRuleOrder + (float)0.01;
                if (!(oOrRule.Source is null))
                    oOrRule.Source.ID = -1;
                if (!(oOrRule.Target is null))
                    oOrRule.Target.ID = -1;
                oOrRule.ConditionTypes.ID = -1;
            }
            if (!(oNewRule.AndedRules is null))
            {
                foreach (SimpleRule oAndedRule in oNewRule.AndedRules)
                {
                    oAndedRule.ID = -1;
                    oAndedRule.RuleOrder = fRuleOrder;
                    fRuleOrder = fRuleOrder + (float)0.01;
                    if (!(oAndedRule.Source is null))
                        oAndedRule.Source.ID = -1;
                    if (!(oAndedRule.Target is null))
                        oAndedRule.Target.ID = -1;
                    oAndedRule.ConditionTypes.ID = -1;
                }
            }
            oNewRule.ID = -1;
            oNewRule.RuleOrder = fRuleOrder;
            if (!(oNewRule.Source is null))
                oNewRule.Source.ID = -1;
            if (!(oNewRule.Target is null))
                oNewRule.Target.ID = -1;
            oNewRule.ConditionTypes.ID = -1;

            // The copy dialog is given no icon, unlike the add, edit and insert dialogs.
            RuleDetailsForm oRuleDetailsForm = new RuleDetailsForm();
            oRuleDetailsForm.SourceRule = oNewRule;
            oRuleDetailsForm.AddEditTableLookup = this.AddEditTableLookup;
            String sMessage;
            if (oRuleDetailsForm.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                if (CoreRoutines.IsBOMRule(oRuleDetailsForm.SourceRule))
                    CoreRoutines.GenerateDescription(oRuleDetailsForm.SourceRule);
                else
                    oRuleDetailsForm.SourceRule.Description = CoreRoutines.GenerateRuleDescription(oRuleDetailsForm.SourceRule);

                // Save the rule in our loaded mod set
                CoreRoutines.SaveRule(oRuleDetailsForm.SourceRule, out sMessage);
                if(sMessage != null && sMessage.Length > 0)
                    oRuleDetailsForm.SourceRule.ID = int.Parse(sMessage);
                m_iLastRuleID = oRuleDetailsForm.SourceRule.ID;
            }
            else
            {
                // On cancel the source rule becomes the highlight target, so the reload scrolls
                // back to the rule that was copied.
                m_iLastRuleID = SourceRule.ID;
            }
            ReloadCurrentRulesFromCurrentType();
        }

        /// <summary>
        /// Locks the toolbar and starts a worker load. Current selections are passed as an object
        /// array read now, so the worker never reads the combos from its own thread. The return
        /// value of BeginAsyncProcess is ignored. The controls are re-enabled only in
        /// OnAsyncProcessCompleted.
        /// </summary>
        public void ReloadCurrentRulesFromCurrentType()
        {
            //Lockdown controls
            cbxRuleType.Enabled = false;
            cbxPriceBookID.Enabled = false;
            btnAddRule.Enabled = false;
            btnContractAll.Enabled = false;
            btnExpandAll.Enabled = false;
            btnSearch.Enabled = false;
            btnGenerateAllDescriptions.Enabled = false;

            //Kick off the Asynchronous loader
            BeginAsyncProcess("Reload Current Rules", "Loading Rules for Type...", 0, 0, AsyncReloadCurrentRulesFromCurrentType, new Object[] { CurrentRuleType, CurrentPriceBookID, CurrentParametricID });
        }

        #region Events
        public event EventHandler CurrentRuleTypeChanged;
        /// <summary>
        /// Runs when the rule type changes and on Load. Setting the Show properties changes picker
        /// visibility but does not trigger a reload. Any reload comes next, and subscribers are
        /// told last.
        /// </summary>
        protected virtual void OnCurrentRuleTypeChanged()
        {
            //Normalize options
            if(AutoFilterSelectionOptions)
            {
                switch(CurrentRuleType)
                {
                    case SimpleRuleTypes.Pricing:
                    case SimpleRuleTypes.PricingEvalAndSet:
                        ShowPriceBookSelection = true;
                        ShowDrawingParametricSelection = false;
                        break;
                    case SimpleRuleTypes.SetDrawingParameterValue:
                        ShowPriceBookSelection = false;
                        ShowDrawingParametricSelection = true;
                        break;
                    default:
                        ShowPriceBookSelection = false;
                        ShowDrawingParametricSelection = false;
                        break;
                }
            }

            if (AutoReloadRules) { ReloadCurrentRulesFromCurrentType(); }
            if (CurrentRuleTypeChanged != null) { CurrentRuleTypeChanged(this, new EventArgs()); }
        }

        public event EventHandler CurrentPriceBookIDChanged;
        /// <summary>
        /// Reloads for the new price book if allowed, then raises CurrentPriceBookIDChanged.
        /// </summary>
        protected virtual void OnCurrentPriceBookIDChanged()
        {
            if (AutoReloadRules) { ReloadCurrentRulesFromCurrentType(); }
            if (CurrentPriceBookIDChanged != null) { CurrentPriceBookIDChanged(this, new EventArgs()); }
        }

        public event EventHandler CurrentParametricIDChanged;
        /// <summary>
        /// Reloads for the new parametric if allowed, then raises CurrentParametricIDChanged.
        /// </summary>
        protected virtual void OnCurrentParametricIDChanged()
        {
            if (AutoReloadRules) { ReloadCurrentRulesFromCurrentType(); }
            if (CurrentParametricIDChanged != null) { CurrentParametricIDChanged(this, new EventArgs()); }
        }

        /// <summary>
        /// Runs on the UI thread through BeginInvoke. The running flag is cleared first so that the
        /// reload started by the description case is not refused.
        /// </summary>
        protected virtual void OnAsyncProcessCompleted(String ProcessName)
        {
            pnlAutoGeneratingDescriptionsMessage.Visible = false;

            bAsyncProcessRunnning = false;
            switch (ProcessName)
            {
                case "Reload Current Rules":
                    // The worker's lists are copied into the bound lists here on the UI thread.
                    // They are then set to null so that a later completion without a fresh load
                    // does not copy them again.
                    if (m_lPendingRules != null)
                    {
                        CurrentRules.Clear();
                        BadCurrentRules.Clear();
                        foreach (SimpleRule oRule in m_lPendingRules) CurrentRules.Add(oRule);
                        foreach (KeyValuePair<int, String> oPair in m_dPendingBadRules) BadCurrentRules.Add(oPair.Key, oPair.Value);
                        m_lPendingRules = null;
                        m_dPendingBadRules = null;
                    }
                    UpdateRuleListing();

                    cbxRuleType.Enabled = true;
                    cbxPriceBookID.Enabled = true;
                    btnAddRule.Enabled = AllowNew;
                    btnContractAll.Enabled = true;
                    btnExpandAll.Enabled = true;
                    btnSearch.Enabled = true;
                    // Generate All Descriptions is enabled only when rules exist. This keeps the
                    // progress maximum computed from the rule count at 0 or above.
                    if (CurrentRules.Count > 0)
                        btnGenerateAllDescriptions.Enabled = true;
                    break;
                case "Auto Generating Descriptions":
                    ReloadCurrentRulesFromCurrentType();

                    cbxRuleType.Enabled = true;
                    cbxPriceBookID.Enabled = true;
                    btnAddRule.Enabled = AllowNew;
                    btnContractAll.Enabled = true;
                    btnExpandAll.Enabled = true;
                    btnSearch.Enabled = true;
                    btnGenerateAllDescriptions.Enabled = true;
                    break;
            }
        }
        /// <summary>
        /// Accepts a progress style and a value, and may be called from the worker thread. Off the
        /// UI thread it reposts itself through BeginInvoke and returns. The value must lie within
        /// the bounds set by BeginAsyncProcess: for 5 rules the bounds are 0 to 4, matching the
        /// indices 0 to 4 that are reported.
        /// </summary>
        protected virtual void OnAsyncProgressUpdated(object[] SourceParams)
        {
            ProgressBarStyle oStyle = (ProgressBarStyle)SourceParams[0];
            int iValue = (int)SourceParams[1];

            if(pbProgress.InvokeRequired)
            {
                pbProgress.BeginInvoke(new AsyncVoidMethodCall<object[]>(OnAsyncProgressUpdated), new Object[] { new Object[] { oStyle, iValue } });
                return;
            }

            pbProgress.Value = iValue;
            pbProgress.Style = oStyle;
        }

        /// <summary>
        /// Does nothing in this class. Subclasses can override it to react when
        /// AutoFilterSelectionOptions changes.
        /// </summary>
        protected virtual void OnAutoFilterSelectionOptionsStateChanged()
        {

        }

        /// <summary>
        /// Keeps the rule type label and combo visibility in step with ShowRuleTypeSelection.
        /// </summary>
        protected virtual void OnShowRuleTypeSelectionStateChanged()
        {
            lblRuleType.Visible = ShowRuleTypeSelection;
            cbxRuleType.Visible = ShowRuleTypeSelection;
        }

        /// <summary>
        /// Keeps the price book label and combo visibility in step with ShowPriceBookSelection.
        /// </summary>
        protected virtual void OnShowPriceBookSelectionStateChanged()
        {
            lblPriceBook.Visible = ShowPriceBookSelection;
            cbxPriceBookID.Visible = ShowPriceBookSelection;
        }

        /// <summary>
        /// Keeps the parametric label and combo visibility in step with
        /// ShowDrawingParametricSelection.
        /// </summary>
        protected virtual void OnShowDrawingParametricSelectionStateChanged()
        {
            lblParametric.Visible = ShowDrawingParametricSelection;
            cbxParametricID.Visible = ShowDrawingParametricSelection;
        }

        /// <summary>
        /// Only the toolbar button follows AllowNew at once. The empty-page start link follows it
        /// at the next rebuild.
        /// </summary>
        protected virtual void OnAllowNewStateChanged()
        {
            btnAddRule.Enabled = AllowNew;
        }

        /// <summary>
        /// Body scroll offset saved before a reload and restored when no rule is highlighted.
        /// </summary>
        private int m_iScrollPosition = 0;
        /// <summary>
        /// Set by the worker to the lists it is filling, and read by OnAsyncProcessCompleted on the
        /// UI thread once the worker has finished.
        /// </summary>
        private List<SimpleRule> m_lPendingRules;
        private Dictionary<int, String> m_dPendingBadRules;
        #endregion
        /// <summary>
        /// Runs the rule type change logic, then returns focus to the combo.
        /// </summary>
        private void cbxRuleType_SelectedIndexChanged(object sender, EventArgs e)
        {
            OnCurrentRuleTypeChanged();
            cbxRuleType.Focus();
        }

        private void btnAddRule_Click(object sender, EventArgs e)
        { AddRule(); }

        private void btnExpandAll_Click(object sender, EventArgs e)
        {
            ExpandOrContractAllRules(true);
            wbRules.Focus();
        }

        private void btnContractAll_Click(object sender, EventArgs e)
        {
            ExpandOrContractAllRules(false);
            wbRules.Focus();
        }

        /// <summary>
        /// Expands every group before searching, so text in rows that would otherwise be hidden can
        /// be found.
        /// </summary>
        private void btnSearch_Click(object sender, EventArgs e)
        {
            ExpandOrContractAllRules(true);
            Find();
            wbRules.Focus();
        }

        /// <summary>
        /// On Load, applies the picker filter for the initial rule type and starts the first
        /// reload.
        /// </summary>
        private void RuleListingControl_Load(object sender, EventArgs e)
        { OnCurrentRuleTypeChanged(); }
        private void AvailableRuleTypes_ListChanged(object sender, ListChangedEventArgs e)
        {

        }

        /// <summary>
        /// Form passed on to every RuleDetailsForm this control opens.
        /// </summary>
        public System.Windows.Forms.Form AddEditTableLookup { get; set; }

        /// <summary>
        /// Copies CurrentRules into a separate list so the worker enumerates a collection that
        /// clearing CurrentRules cannot change. The rule objects themselves are still shared with
        /// CurrentRules. The toolbar stays locked until completion.
        /// </summary>
        private void btnGenerateAllDescriptions_Click(object sender, EventArgs e)
        {
            SimpleRuleList oWorkingRules = new SimpleRuleList();
            foreach (SimpleRule oRule in CurrentRules) oWorkingRules.Add(oRule);

            //Lockdown controls
            cbxRuleType.Enabled = false;
            cbxPriceBookID.Enabled = false;  
            btnAddRule.Enabled = false;
            btnContractAll.Enabled = false;
            btnExpandAll.Enabled = false;
            btnSearch.Enabled = false;
            btnGenerateAllDescriptions.Enabled = false;

            //Start the background process
            BeginAsyncProcess("Auto Generating Descriptions", "Auto Generating Descriptions...", 0, oWorkingRules.Count - 1, AsyncAutoGenerateDescriptions, oWorkingRules);
        }

        /// <summary>
        /// Worker thread body. It reports each rule's position, revalidates it, and regenerates and
        /// saves the description only if the rule is valid. Invalid rules are skipped without a
        /// message. Completion then reloads the listing so the page shows the saved descriptions.
        /// </summary>
        private void AsyncAutoGenerateDescriptions(SimpleRuleList SourceRules)
        {
            foreach (SimpleRule oRule in SourceRules)
            {
                OnAsyncProgressUpdated(new Object[] { ProgressBarStyle.Blocks, SourceRules.IndexOf(oRule) });
                CoreRoutines.ValidateRule(oRule);
                string[] sErrors;
                if (CoreRoutines.IsRuleValid(oRule, out sErrors))
                {
                    if (CoreRoutines.IsBOMRule(oRule))
                        CoreRoutines.GenerateDescription(oRule);
                    else
                        oRule.Description = CoreRoutines.GenerateRuleDescription(oRule);
                    string sNewID;
                    // Save the rule in our loaded mod set
                    CoreRoutines.SaveRule(oRule, out sNewID);
                    if (sNewID != null && sNewID.Length > 0)
                        oRule.ID = int.Parse(sNewID);
                }
            }
        }

        /// <summary>
        /// Flips the message label's visibility once per second, giving it a blinking effect.
        /// </summary>
        private void tmrAutoGeneratingDescriptionsBlink_Tick(object sender, EventArgs e)
        {
            lblAutoGeneratingDescriptionsMessage.Visible = !lblAutoGeneratingDescriptionsMessage.Visible;
            tmrAutoGeneratingDescriptionsBlink.Interval = 1000;
        }

        /// <summary>
        /// Ignores selection changes while the price book list is empty, so binding changes on an
        /// empty list do not start a reload.
        /// </summary>
        private void cbxPriceBookID_SelectedIndexChanged(object sender, EventArgs e)
        {
            if(AvailablePriceBookIDs.Count > 0)
                OnCurrentPriceBookIDChanged();
        }

        private void AvailablePriceBookIDs_ListChanged(object sender, ListChangedEventArgs e)
        {

        }

        private void AvailableParametricIDs_ListChanged(object sender, ListChangedEventArgs e)
        {

        }

        /// <summary>
        /// Same guard as the price book combo, applied to the parametric list.
        /// </summary>
        private void cbxParametricID_SelectedIndexChanged(object sender, EventArgs e)
        {
            if(AvailableParametricIDs.Count > 0)
                OnCurrentParametricIDChanged();
        }

        /// <summary>
        /// Lets only one background process run at a time. It is set when a process starts and
        /// cleared only in OnAsyncProcessCompleted on the UI thread.
        /// </summary>
        private bool bAsyncProcessRunnning = false;        
        /// <summary>
        /// Starts a delegate without input on a thread-pool thread through the delegate's
        /// BeginInvoke. It refuses, returning false, while another process runs or before the
        /// control's handle exists. The callback does not call EndInvoke; it only schedules
        /// completion.
        /// </summary>
        private bool BeginAsyncProcess(String ProcessName, String AsyncMessage, int ProgressMinimum, int ProgressMaximum, AsyncVoidMethodCall ProcessDelegate)
        {
            if(!bAsyncProcessRunnning && Created)
            {
                pnlAutoGeneratingDescriptionsMessage.Visible = true;
                lblAutoGeneratingDescriptionsMessage.Text = AsyncMessage;

                pbProgress.Minimum = ProgressMinimum;
                pbProgress.Maximum = ProgressMaximum;
                pbProgress.Style = ProgressBarStyle.Marquee;
                bAsyncProcessRunnning = true;

                ProcessDelegate.BeginInvoke(result =>
                {
                    if (Created)
                        BeginInvoke(new AsyncVoidMethodCall<String>(OnAsyncProcessCompleted), new Object[] { ProcessName });
                }, null);
                return true;
            }
            return false;
        }
        /// <summary>
        /// Same as the overload above, but passes UserData to the delegate. The callback calls
        /// EndInvoke so that an exception from the worker is rethrown. The exception is then shown
        /// in a message box on the UI thread. Completion is scheduled afterwards either way,
        /// provided the control still exists.
        /// </summary>
        private bool BeginAsyncProcess<TInput>(String ProcessName, String AsyncMessage, int ProgressMinimum, int ProgressMaximum, AsyncVoidMethodCall<TInput> ProcessDelegate, TInput UserData)
        {
            if (!bAsyncProcessRunnning && Created)
            {
                pnlAutoGeneratingDescriptionsMessage.Visible = true;
                lblAutoGeneratingDescriptionsMessage.Text = AsyncMessage;

                pbProgress.Minimum = ProgressMinimum;
                pbProgress.Maximum = ProgressMaximum;
                pbProgress.Style = ProgressBarStyle.Marquee;
                bAsyncProcessRunnning = true;

                ProcessDelegate.BeginInvoke(UserData, result =>
                {
                    try
                    {
                        ProcessDelegate.EndInvoke(result);
                    }
                    catch (Exception ex)
                    {
                        if (Created)
                            BeginInvoke(new Action(() => MessageBox.Show(this, ex.Message + "\r\n\r\n" + ex.StackTrace, ProcessName + " Error")));
                    }
                    if (Created)
                        BeginInvoke(new AsyncVoidMethodCall<String>(OnAsyncProcessCompleted), new Object[] { ProcessName });
                }, null);
                return true;
            }
            return false;
        }

        /// <summary>
        /// Runs on the worker thread. It fills new lists that completion copies into CurrentRules
        /// and BadCurrentRules on the UI thread. A rule type of 0 leaves both lists empty.
        /// </summary>
        private void AsyncReloadCurrentRulesFromCurrentType(Object[] SourceParams)
        {
            SimpleRuleTypes oCurrentType = (SimpleRuleTypes)SourceParams[0];
            int iCurrentPriceBookID = (int)SourceParams[1];
            int iCurrentParametricID = (int)SourceParams[2];

            List<SimpleRule> oLoadedRules = new List<SimpleRule>();
            Dictionary<int, String> oLoadedBadRules = new Dictionary<int, String>();
            // The pending lists are published before loading starts. If loading throws, completion
            // still swaps in whatever was loaded up to that point.
            m_lPendingRules = oLoadedRules;
            m_dPendingBadRules = oLoadedBadRules;
            this.OnAsyncProgressUpdated(new Object[] { ProgressBarStyle.Marquee, 0 });
            // For rule type 0 both lists stay empty, so completion clears the page.
            if (oCurrentType != 0)
            {
                SimpleRuleList oRuleList = new SimpleRuleList();
                try
                {
                    if (CoreRoutines.IsPricingRule(oCurrentType))
                    {
                        //Get a list of the rules
                        var oWorkingRules = CoreRoutines.GetPricingRules(oCurrentType, iCurrentPriceBookID);
                        //Foreach rule
                        foreach (var oRule in oWorkingRules.ToArray())
                        {
                            CoreRoutines.ValidateRule(oRule);
                            oRuleList.Add(oRule);
                        }
                    }
                    else if(oCurrentType is SimpleRuleTypes.SetDrawingParameterValue)
                    {
                        var oWorkingRules = CoreRoutines.GetSetParametricValueRules(iCurrentParametricID);
                        foreach(var oRule in oWorkingRules)
                        {
                            oRuleList.Add(oRule);
                        }
                    }
                    else
                    {
                        SimpleRuleList oRulesByType = CoreRoutines.GetRulesByType(oCurrentType);
                        foreach (SimpleRule oRule in oRulesByType.ToArray())
                        {
                            oRuleList.Add(oRule);
                        }
                    }
                }
                catch (Exception ex)
                {
                    // A load failure is reported here. The rules gathered so far are still
                    // validated and listed below.
                    MessageBox.Show("Error occured while loading rule list.\r\n\r\n" + ex.Message, "List Population Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
                foreach (SimpleRule oRule in oRuleList)
                {
                    CoreRoutines.ValidateRule(oRule);
                    oLoadedRules.Add(oRule);
                    string[] sErrors;
                    // Errors are joined with CRLF, so messages "A" and "B" are stored as "A",
                    // CRLF, "B". If two loaded rules share an ID, Dictionary.Add throws, and the
                    // generic BeginAsyncProcess shows that exception.
                    if (!CoreRoutines.IsRuleValid(oRule, out sErrors))
                    {
                        string sErrorStatement = "";
                        for (int iError = 0; iError < sErrors.Length; iError++)
                        {
                            if (iError > 0)
                                sErrorStatement += "\r\n";
                            sErrorStatement += sErrors[iError];
                        }
                        oLoadedBadRules.Add(oRule.ID, sErrorStatement);
                    }
                }
            }
        }              

        /// <summary>
        /// Opens the HTML report restricted to errors for the current rules. The toolbar button for
        /// it starts hidden.
        /// </summary>
        private void btnViewErrorReport_Click(object sender, EventArgs e)
        {
            HTMLReportForm loHTMLReportForm = new HTMLReportForm();
            loHTMLReportForm.SourceRules = CurrentRules;
            loHTMLReportForm.ReportOptions.DetailLevel = HTMLErrorReportDetailLevels.ErrorsOnly;
            loHTMLReportForm.ShowDialog(this);
        }
    }
}
