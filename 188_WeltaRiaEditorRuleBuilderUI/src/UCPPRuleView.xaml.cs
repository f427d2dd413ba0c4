/*
 * Hosts a rule list for one category of rules and lets the user search, add, copy, edit and delete
 * those rules and check them for errors. The constructor fills the rule-type combo box for the
 * chosen view type and attaches one RVPKRuleCollection to rvRules, both as its ItemsSource and
 * through RuleView.SetRuleCollection. Every later handler gets that shared collection back with
 * RuleView.GetRuleCollection. They read the selected rule type from cbxRuleType, the price book
 * from the collection, and the parametric ID from CurrentParametricID. After a rule is changed or
 * saved, the usual sequence is LoadRulesFromDB, then FireCollectionChanged, then
 * btnSearch_Click(null, null), so that both the list and any open search results show the database
 * state. Search results are built in code as a Grid placed in row 1 of grdMain, and
 * HideSearchResults finds that Grid again by its row.
 */
using System;

using WeltaRiaEditor.PKScriptGenerator;
using WeltaRiaEditor.TemplatesLogicCore;
using WeltaRiaEditor.RuleBuilder.UI.Forms;
using System.Windows.Input;
using System.Windows;
using System.Collections.Generic;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Shapes;
using System.Windows.Markup;
using System.Windows.Documents;
using System.IO;
using System.Xml;


namespace WeltaRiaEditor.RuleBuilder.UI
{
    /// <summary>
    /// Interaction logic for RuleView.xaml
    /// </summary>
    public partial class UCPPRuleView : System.Windows.Controls.UserControl
    {

        /// <summary>
        /// Gets or sets the type of the R VPK rule view.
        /// </summary>
        /// <value>
        /// The type of the R VPK rule view.
        /// </value>
        public ZALDETIARuleViewTypes RuleViewType
        {
            get;
            set;
        }
        /// <summary>
        /// Gets or sets the connection string.
        /// </summary>
        /// <value>
        /// The connection string.
        /// </value>
        public string ConnectionString
        {
            get;
            set;
        }
        /// <summary>
        /// Gets or sets the current parametric ID.
        /// </summary>
        /// <value>
        /// The current parametric ID.
        /// </value>
        public int CurrentParametricID {
            get { return m_iCurrentParametricID; }
            set { 
                // Only a different value triggers the reload, so assigning the current ID again
                // costs no database round trip.
                if (value != m_iCurrentParametricID){
                    //Load the parametric id, change the collection..
                    m_iCurrentParametricID = value;
                   // The collection is fetched from the attached property set in the constructor
                   // rather than from a field, the same way every other handler reaches it.
                   RVPKRuleCollection NuCol = (RuleView.GetRuleCollection(this.rvRules)) as RVPKRuleCollection;
                    // The ID is copied into the collection before loading, because LoadRulesFromDB
                    // has no parameter and has to read the new ID from the collection.
                    NuCol.CurrentParametricID = m_iCurrentParametricID;
                    NuCol.LoadRulesFromDB();
                    // Loading alone does not update the view; firing the change notification is
                    // what makes rvRules redraw with the reloaded rules.
                    NuCol.FireCollectionChanged();
 
                }
            }
        }

        /// <summary>
        /// Backing field for CurrentParametricID. It starts at 0, so assigning 0 before any other
        /// value counts as no change and loads nothing.
        /// </summary>
        private int m_iCurrentParametricID;

        /// <summary>
        /// Initializes a new instance of the <see cref="UCPPRuleView"/> class.
        /// </summary>
        /// <param name="RVType">Type of the RV.</param>
        /// <param name="ConnString">The conn string.</param>
        public UCPPRuleView(ZALDETIARuleViewTypes RVType, string ConnString)
        {
            // InitializeComponent must run first, because it creates rvRules, cbxRuleType and the
            // other named controls used in the rest of the constructor.
            InitializeComponent();
            this.RuleViewType = RVType;
            this.ConnectionString = ConnString;

            //set up the viewmodel
            RVPKRuleCollection myCol = new RVPKRuleCollection(this.ConnectionString);
            // The same collection instance is used both as the items source and as the attached
            // RuleCollection value, so changes made through either one show up in the list.
            this.rvRules.ItemsSource = myCol;
            // Every handler below reads the collection back through RuleView.GetRuleCollection, so
            // this call must happen before any of them can run.
            RuleView.SetRuleCollection(this.rvRules, myCol);

            // Each entry pairs the text shown to the user with the rule type the handlers read
            // back through SelectedItem. A view type with no case here, such as one handled by
            // default, leaves the combo box empty.
            switch (this.RuleViewType)
            {
                case ZALDETIARuleViewTypes.QnAFiltering:
                    // For example, the Q&A filtering view offers three types, and the first of
                    // them, WindowQAFilter, becomes the initial selection once SelectedIndex is
                    // set to 0 below.
                    cbxRuleType.Items.Add(new KeyValuePair<string, SimpleRuleTypes>("Window Q&A Filtering Rules", SimpleRuleTypes.WindowQAFilter));
                    cbxRuleType.Items.Add(new KeyValuePair<string, SimpleRuleTypes>("Wrapping Q&A Filtering Rules", SimpleRuleTypes.WrappingQAFilter));
                    cbxRuleType.Items.Add(new KeyValuePair<string, SimpleRuleTypes>("Grille App Q&A Filtering Rules", SimpleRuleTypes.GrilleAppQAFilter));
                    break;
                case ZALDETIARuleViewTypes.GrilleAppPatternFiltering:
                    cbxRuleType.Items.Add(new KeyValuePair<string, SimpleRuleTypes>("Grille App & Pattern Filter", SimpleRuleTypes.GrilleAppAndPatternFilter));
                    break;
                case ZALDETIARuleViewTypes.QnADefaulting:
                    cbxRuleType.Items.Add(new KeyValuePair<string, SimpleRuleTypes>("Window Q&A Defaulting Rules", SimpleRuleTypes.WindowQADefault));
                    cbxRuleType.Items.Add(new KeyValuePair<string, SimpleRuleTypes>("Grille App Defaulting Rules", SimpleRuleTypes.GrilleAppDefault));
                    cbxRuleType.Items.Add(new KeyValuePair<string, SimpleRuleTypes>("Grille Pattern Defaulting Rules", SimpleRuleTypes.GrillePatternDefault));
                    cbxRuleType.Items.Add(new KeyValuePair<string, SimpleRuleTypes>("Grille App Q&A Defaulting Rules", SimpleRuleTypes.GrilleAppQADefault));
                    break;
                case ZALDETIARuleViewTypes.WindowTransform:
                    cbxRuleType.Items.Add(new KeyValuePair<string, SimpleRuleTypes>("Window Transform Rules", SimpleRuleTypes.WindowTransform));
                    break;

                case ZALDETIARuleViewTypes.Pricing:
                    cbxRuleType.Items.Add(new KeyValuePair<string, SimpleRuleTypes>("Pricing Rules", SimpleRuleTypes.Pricing));
                    cbxRuleType.Items.Add(new KeyValuePair<string, SimpleRuleTypes>("Price Book Changes", SimpleRuleTypes.SwitchPriceBook));
                    break;

                // The BOM view offers eighteen types, Window and Wrapping variants of nine kinds
                // each. UpdateRuleDefaults groups these same types to choose an action and a
                // default target.
                case ZALDETIARuleViewTypes.BOM:
                    cbxRuleType.Items.Add(new KeyValuePair<string, SimpleRuleTypes>("Window Assembly Exclusion", SimpleRuleTypes.WindowAssemblyExclusion));
                    cbxRuleType.Items.Add(new KeyValuePair<string, SimpleRuleTypes>("Window Assembly Instruction Exclusion", SimpleRuleTypes.WindowAssmInstrExclusion));
                    cbxRuleType.Items.Add(new KeyValuePair<string, SimpleRuleTypes>("Window Assembly Instruction Value", SimpleRuleTypes.WindowAssmInstrValue));
                    cbxRuleType.Items.Add(new KeyValuePair<string, SimpleRuleTypes>("Window Part Code", SimpleRuleTypes.WindowPartCode));
                    cbxRuleType.Items.Add(new KeyValuePair<string, SimpleRuleTypes>("Window Part Exclusion", SimpleRuleTypes.WindowPartExclusion));
                    cbxRuleType.Items.Add(new KeyValuePair<string, SimpleRuleTypes>("Window Part Instruction Exclusion", SimpleRuleTypes.WindowPartInstrExclusion));
                    cbxRuleType.Items.Add(new KeyValuePair<string, SimpleRuleTypes>("Window Part Instruction Value", SimpleRuleTypes.WindowPartInstrValue));
                    cbxRuleType.Items.Add(new KeyValuePair<string, SimpleRuleTypes>("Window Part Value", SimpleRuleTypes.WindowPartValue));
                    cbxRuleType.Items.Add(new KeyValuePair<string, SimpleRuleTypes>("Window Routing Code Exclusion", SimpleRuleTypes.WindowRoutingCodeExclusion));
                    cbxRuleType.Items.Add(new KeyValuePair<string, SimpleRuleTypes>("Wrapping Assembly Exclusion", SimpleRuleTypes.WrappingAssemblyExclusion));
                    cbxRuleType.Items.Add(new KeyValuePair<string, SimpleRuleTypes>("Wrapping Assembly Instruction Exclusion", SimpleRuleTypes.WrappingAssmInstrExclusion));
                    cbxRuleType.Items.Add(new KeyValuePair<string, SimpleRuleTypes>("Wrapping Assembly Instruction Value", SimpleRuleTypes.WrappingAssmInstrValue));
                    cbxRuleType.Items.Add(new KeyValuePair<string, SimpleRuleTypes>("Wrapping Part Code", SimpleRuleTypes.WrappingPartCode));
                    cbxRuleType.Items.Add(new KeyValuePair<string, SimpleRuleTypes>("Wrapping Part Exclusion", SimpleRuleTypes.WrappingPartExclusion));
                    cbxRuleType.Items.Add(new KeyValuePair<string, SimpleRuleTypes>("Wrapping Part Instruction Exclusion", SimpleRuleTypes.WrappingPartInstrExclusion));
                    cbxRuleType.Items.Add(new KeyValuePair<string, SimpleRuleTypes>("Wrapping Part Instruction Value", SimpleRuleTypes.WrappingPartInstrValue));
                    cbxRuleType.Items.Add(new KeyValuePair<string, SimpleRuleTypes>("Wrapping Part Value", SimpleRuleTypes.WrappingPartValue));
                    cbxRuleType.Items.Add(new KeyValuePair<string, SimpleRuleTypes>("Wrapping Routing Code Exclusion", SimpleRuleTypes.WrappingRoutingCodeExclusion));
                    
                    break;
                case ZALDETIARuleViewTypes.DrawingParametrics:
                    cbxRuleType.Items.Add(new KeyValuePair<string, SimpleRuleTypes>("Parameter Value Rules", SimpleRuleTypes.SetDrawingParameterValue));
                    break;
                case ZALDETIARuleViewTypes.DrawingRules:
                    cbxRuleType.Items.Add(new KeyValuePair<string, SimpleRuleTypes>("Switch Drawing Parametric", SimpleRuleTypes.SwitchDrawingParametric));
                    break;
                default:
                    break;
            }
            // Every handler casts cbxRuleType.SelectedItem to KeyValuePair<string,
            // SimpleRuleTypes>, so selecting the first entry here gives them a value to read.
            this.cbxRuleType.SelectedIndex = 0;

            // The four rvRules events are wired only after the collection and the rule type have
            // been set up, because each handler depends on both.
            this.rvRules.EditRule += new RuleView.EditRuleHandler(this.rvRules_EditRule);
            this.rvRules.DeleteRule += new RuleView.DeleteRuleHandler(this.rvRules_DeleteRule);
            this.rvRules.NewRule += new RuleView.NewRuleHandler(this.rvRules_NewRule);
            this.rvRules.CopyRule += new RuleView.CopyRuleHandler(this.rvRules_CopyRule);
        }
        /// <summary>
        /// Handles the CopyRule event of the rvRules control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="WeltaRiaEditor.RuleBuilder.UI.CopyRuleArgs"/> instance containing the event data.</param>
        private void rvRules_CopyRule(object sender, CopyRuleArgs e)
        {
            // Stays null until one of the branches below picks the concrete rule class that
            // DeepCopy will fill.
            SimpleRule baseRule = null;

            // The pricebook and the current parametric ID narrow which stored rule is loaded for
            // e.SourceRuleID, in the same way as in the edit and delete handlers.
            int PricebookID = (RuleView.GetRuleCollection(this.rvRules) as RVPKRuleCollection).PricebookID;
            SimpleRule SourceRule = PKRuleViewUtility.LoadZALDETIARuleFromDB(e.SourceRuleID, ((KeyValuePair<string, SimpleRuleTypes>)cbxRuleType.SelectedItem).Value, PricebookID, this.CurrentParametricID, ConnectionString);

            // The rule is validated before IsRuleValid is asked for its error list. Errors are
            // only reported; the copy still goes ahead so the user can correct it in the dialog.
            CoreRoutines.ValidateRule(SourceRule);
            String[] Errors;
            if (!CoreRoutines.IsRuleValid(SourceRule, out Errors))
            {
                // Builds one message with the header line and one error per line; for example,
                // errors A and B give the header, then A, then B, each followed by a newline.
                string message = "The following errors were found on this rule:" + Environment.NewLine;
                foreach (string err in Errors)
                    message += err + Environment.NewLine;
                DisplayHostMessage(message, false);
            }

            // The copy is given the same concrete class as its source (BOM, pricing, one of the
            // two drawing rule classes, or a plain SimpleRule), so that DeepCopy can carry over
            // the fields specific to that class.
            if (CoreRoutines.IsBOMRule(SourceRule))
                baseRule = new BOMRule();
            else if (CoreRoutines.IsPricingRule(SourceRule))
                baseRule = new PricingRule();
            else if (CoreRoutines.IsDrawingRule(SourceRule))
                switch (SourceRule.RuleType)
                {
                    case SimpleRuleTypes.SwitchDrawingParametric:
                        baseRule = new SetParametricDrawingRule();
                        break;
                    case SimpleRuleTypes.SetDrawingParameterValue:
                        baseRule = new SetParameterValueDrawingRule();
                        break;
                }
            else
                baseRule = new SimpleRule();

            // DeepCopy fills baseRule from SourceRule; everything after this changes only the
            // copy.
            baseRule.DeepCopy(SourceRule);

            // Rule orders are handed out from DesiredOrder in steps of 0.01. For example, with
            // DesiredOrder 5, one OR branch that has two ANDed rules, and one ANDed rule on the
            // base: 5.00 and 5.01 go to the branch's ANDed rules, 5.02 to the branch, 5.03 to the
            // base's ANDed rule, and 5.04 to the base rule.
            float CurrentOrder = e.DesiredOrder;

            // Inside each OR branch the ANDed rules are numbered before the branch itself, so the
            // children come before their parent in the ordering.
            foreach (SimpleRule r in baseRule.OrRules)
            {

                if (r.AndedRules != null)
                {
                    foreach (SimpleRule ar in r.AndedRules)
                    {
                        // -1 is the same ID that rvRules_NewRule gives a rule that has not been
                        // saved yet. It is set on the rule, its Source, its Target and its
                        // ConditionTypes, so the copy keeps none of the source's stored IDs.
                        ar.ID = -1;
                        ar.RuleOrder = CurrentOrder;
                        CurrentOrder += 0.01f;
                        // Source and Target may be missing on some rules, so they are checked for
                        // null before their IDs are reset.
                        if (ar.Source != null)
                        ar.Source.ID = -1;
                        if (ar.Target != null)
                        ar.Target.ID = -1;
                        ar.ConditionTypes.ID = -1;
                    }
                }
                r.ID = -1;
                r.RuleOrder = CurrentOrder;
                CurrentOrder += 0.01f;
                if (r.Source != null)
                r.Source.ID = -1;
                if (r.Target != null)
                r.Target.ID = -1;
                r.ConditionTypes.ID = -1;
            }

            // The base rule's own ANDed rules are numbered after all the OR branches and before
            // the base rule.
            if (baseRule.AndedRules != null)
            {
                foreach (SimpleRule ar in baseRule.AndedRules)
                {
                    ar.ID = -1;
                    ar.RuleOrder = CurrentOrder;
                    CurrentOrder += 0.01f;
                    if (ar.Source != null)
                    ar.Source.ID = -1;
                    if (ar.Target != null)
                    ar.Target.ID = -1;
                    ar.ConditionTypes.ID = -1;
                }
            }


            // The top-level rule's IDs are cleared last, in the same way as its children's.
            baseRule.ID = -1;

            // The base rule gets the last order handed out. CurrentOrder is not advanced after
            // this, because nothing else needs a number.
            baseRule.RuleOrder = CurrentOrder;
            if(baseRule.Source!= null)
            baseRule.Source.ID = -1;
            if (baseRule.Target != null)
            baseRule.Target.ID = -1;
            baseRule.ConditionTypes.ID = -1;


            // The copy is opened in the details dialog. Nothing is saved unless the user confirms
            // with OK.
            RuleDetailsForm RF = new RuleDetailsForm();

            RF.SourceRule = baseRule;
            if (RF.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                // BOM rules get their description from GenerateDescription, which returns nothing
                // used here. Other rule types have the string returned by GenerateRuleDescription
                // assigned to them.
                if (CoreRoutines.IsBOMRule(RF.SourceRule))
                    CoreRoutines.GenerateDescription(RF.SourceRule);
                else
                    RF.SourceRule.Description = CoreRoutines.GenerateRuleDescription(RF.SourceRule);

                string sID;
                // SaveRule reports the stored ID as a string through sID.
                CoreRoutines.SaveRule(RF.SourceRule, out sID);

                // Only a non-empty ID replaces the rule's -1. A string that is not a number makes
                // int.Parse throw.
                if (sID != null)
                    if (sID.Length > 0)
                        RF.SourceRule.ID = int.Parse(sID);

                // The saved ID is passed back through the event arguments; btnAddRule_Click, for
                // example, uses the ID to select the new rule.
                e.ID = RF.SourceRule.ID;
                RVPKRuleCollection RVCol = (RuleView.GetRuleCollection(this.rvRules) as RVPKRuleCollection);

                // Reloading is optional, so a caller that creates several rules in a row can
                // decide when the list is refreshed.
                if (e.RefreshRulesAfterCreation)
                {
                    RVCol.LoadRulesFromDB();
                    RVCol.FireCollectionChanged();

                    // Runs the search again with the current text, so the results pane lists the
                    // reloaded nodes rather than ones that may be out of date.
                    this.btnSearch_Click(null, null);
                }
            }
        }



        /// <summary>
        /// Handles the NewRule event of the rvRules control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="WeltaRiaEditor.RuleBuilder.UI.NewRuleArgs"/> instance containing the event data.</param>
        private void rvRules_NewRule(object sender, NewRuleArgs e)
        {
            // Stays null until the selected rule type decides which class is created.
            SimpleRule newRule = null;

            // The rule class comes from the selected combo entry, not from an existing rule: BOM
            // and pricing types get their own classes, the two drawing types get theirs, and every
            // other type gets a plain SimpleRule.
            if (CoreRoutines.IsBOMRule(((KeyValuePair<string, SimpleRuleTypes>)cbxRuleType.SelectedItem).Value))
                newRule = new BOMRule();
            else if (CoreRoutines.IsPricingRule(((KeyValuePair<string, SimpleRuleTypes>)cbxRuleType.SelectedItem).Value))
                newRule = new PricingRule();
            else
                switch (((KeyValuePair<string, SimpleRuleTypes>)cbxRuleType.SelectedItem).Value)
                {
                    case SimpleRuleTypes.SwitchDrawingParametric:
                        newRule = new SetParametricDrawingRule();
                        break;
                    case SimpleRuleTypes.SetDrawingParameterValue:
                        newRule = new SetParameterValueDrawingRule();
                        break;
                    default:
                        newRule = new SimpleRule();
                        break;
                }



            // -1 marks the rule as not yet saved. The real ID comes back from SaveRule below.
            newRule.ID = -1;
            // RuleType must be set before ValidateRule and UpdateRuleDefaults, since the defaults
            // that are filled in depend on the type.
            newRule.RuleType = ((KeyValuePair<string, SimpleRuleTypes>)cbxRuleType.SelectedItem).Value;
            newRule.RuleOrder = e.DesiredOrder;
            // The rule starts with an empty ANDed list instead of null, so the dialog can add
            // conditions to it.
            newRule.AndedRules = new SimpleRuleList();

            // The rule is validated first, and UpdateRuleDefaults validates it again once the
            // default action and target are set.
            CoreRoutines.ValidateRule(newRule);
            this.UpdateRuleDefaults(newRule);


            // The form works on newRule itself, so the description and save steps below act on the
            // object shown in the dialog.
            RuleDetailsForm RF = new RuleDetailsForm();
            RF.SourceRule = newRule;
            if (RF.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                if (CoreRoutines.IsBOMRule(newRule))
                    CoreRoutines.GenerateDescription(newRule);
                else
                    newRule.Description = CoreRoutines.GenerateRuleDescription(newRule);

                string sID;
                // The ID comes back as a string and is parsed only when it is non-empty, the same
                // as in the copy handler.
                CoreRoutines.SaveRule(newRule, out sID);

                if (sID != null)
                    if (sID.Length > 0)
                        newRule.ID = int.Parse(sID);
                
                
                // The new ID is reported to the caller even when no refresh follows.
                e.ID = newRule.ID;

                // The list is refreshed only when the caller asked for it.
                if (e.RefreshRulesAfterCreation)
                {
                    RVPKRuleCollection RVCol = (RuleView.GetRuleCollection(this.rvRules) as RVPKRuleCollection);
                    RVCol.LoadRulesFromDB();
                    RVCol.FireCollectionChanged();
                    this.btnSearch_Click(null, null);
                }

            }
        }


        /// <summary>
        /// Handles the DeleteRule event of the rvRules control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="WeltaRiaEditor.RuleBuilder.UI.EditRuleArgs"/> instance containing the event data.</param>
        private void rvRules_DeleteRule(object sender, EditRuleArgs e)
        {
            // The rule is loaded with the same selection as for editing, so the confirmation
            // message can show its stored ID.
            int PricebookID = (RuleView.GetRuleCollection(this.rvRules) as RVPKRuleCollection).PricebookID;
            SimpleRule SourceRule = PKRuleViewUtility.LoadZALDETIARuleFromDB(e.RuleID, ((KeyValuePair<string, SimpleRuleTypes>)cbxRuleType.SelectedItem).Value, PricebookID, this.CurrentParametricID, ConnectionString);

            // Nothing is deleted unless the user answers Yes in the WinForms confirmation box.
            if (System.Windows.Forms.MessageBox.Show("Are you sure you would like to delete rule " + SourceRule.ID.ToString() + "?", "Delete Confirmation", System.Windows.Forms.MessageBoxButtons.YesNo) == System.Windows.Forms.DialogResult.Yes)
            {
                // After deletion, the list is reloaded and the search is run again, so the deleted
                // rule disappears from both the list and any open results.
                CoreRoutines.DeleteRule(SourceRule);

                RVPKRuleCollection RVCol = (RuleView.GetRuleCollection(this.rvRules) as RVPKRuleCollection);
                RVCol.LoadRulesFromDB();
                RVCol.FireCollectionChanged();
                this.btnSearch_Click(null, null);
            }


        }


        /// <summary>
        /// Handles the EditRule event of the rvRules control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="WeltaRiaEditor.RuleBuilder.UI.EditRuleArgs"/> instance containing the event data.</param>
        private void rvRules_EditRule(object sender, EditRuleArgs e)
        {
            // Declared outside the try block so that the dialog can still be shown after the
            // finally block has reset the cursor.
            RuleDetailsForm RF;
            try
            {
                // Shows a wait cursor while the rule is loaded and validated. The finally block
                // resets it even if loading throws, and in that case the exception skips the
                // dialog.
                Mouse.OverrideCursor = System.Windows.Input.Cursors.Wait;

                int PricebookID = (RuleView.GetRuleCollection(this.rvRules) as RVPKRuleCollection).PricebookID;
                SimpleRule SourceRule = PKRuleViewUtility.LoadZALDETIARuleFromDB(e.RuleID, ((KeyValuePair<string, SimpleRuleTypes>)cbxRuleType.SelectedItem).Value, PricebookID, this.CurrentParametricID, ConnectionString);
                // The rule is validated before its errors are listed, as in the copy handler.
                // Errors are only shown, and the rule still opens for editing.
                CoreRoutines.ValidateRule(SourceRule);

                RF = new RuleDetailsForm();
                String[] Errors;
                if (!CoreRoutines.IsRuleValid(SourceRule, out Errors))
                {
                    string message = "The following errors were found on this rule:" + Environment.NewLine;
                    foreach (string err in Errors)
                        message += err + Environment.NewLine;
                    DisplayHostMessage(message, false);
                }
                // The form receives the loaded and validated rule; this happens inside the try
                // block, so RF is assigned before the cursor is reset.
                RF.SourceRule = SourceRule;
            }
            finally
            {
                Mouse.OverrideCursor = null;
            }

            {
                // The dialog runs after the cursor has been reset, so the user does not see a wait
                // cursor while editing.
                if (RF.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                {
                    if (CoreRoutines.IsBOMRule(RF.SourceRule))
                        CoreRoutines.GenerateDescription(RF.SourceRule);
                    else
                        RF.SourceRule.Description = CoreRoutines.GenerateRuleDescription(RF.SourceRule);

                    string sID;
                    // Saving an edited rule uses the same ID handling as new rules: a non-empty
                    // returned ID replaces the rule's ID.
                    CoreRoutines.SaveRule(RF.SourceRule, out sID);

                    if (sID != null)
                        if (sID.Length > 0)
                            RF.SourceRule.ID = int.Parse(sID);

                    // Unlike the new and copy paths, editing always reloads and searches again
                    // after OK, because there is no refresh flag.
                    RVPKRuleCollection RVCol = (RuleView.GetRuleCollection(this.rvRules) as RVPKRuleCollection);
                    RVCol.LoadRulesFromDB();
                    RVCol.FireCollectionChanged();
                    this.btnSearch_Click(null, null);
                }
            }
        }


        /// <summary>
        /// Handles the Click event of the btnExpand control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.Windows.RoutedEventArgs"/> instance containing the event data.</param>
        private void btnExpand_Click(object sender, RoutedEventArgs e)
        {
            // Expanding happens in the shared collection; the rule nodes hold the expanded state,
            // not the control.
            RVPKRuleCollection RVCol = (RuleView.GetRuleCollection(this.rvRules) as RVPKRuleCollection);
            RVCol.ExpandAll();
        }
        /// <summary>
        /// Handles the Click event of the btnCollapse control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.Windows.RoutedEventArgs"/> instance containing the event data.</param>
        private void btnCollapse_Click(object sender, RoutedEventArgs e)
        {
            // Collapsing, like expanding, works on the shared collection.
            RVPKRuleCollection RVCol = (RuleView.GetRuleCollection(this.rvRules) as RVPKRuleCollection);
            RVCol.CollapseAll();
        }

        /// <summary>
        /// Handles the Click event of the btnSearch control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.Windows.RoutedEventArgs"/> instance containing the event data.</param>
        private void btnSearch_Click(object sender, RoutedEventArgs e)
        {
            // The old results pane is removed first, so row 1 of grdMain never holds more than one
            // pane. Other handlers call this method with null arguments to refresh the search.
            HideSearchResults();
            this.RunRuleSearch(this.txtSearch.Text);
        }
        /// <summary>
        /// Runs the rule search.
        /// </summary>
        /// <param name="SearchString">The search string.</param>
        private void RunRuleSearch(string SearchString)
        {

            // An empty search string builds no pane and only hides any existing results.
            if (SearchString.Length > 0)
            {

                RVPKRuleCollection RVCol = (RuleView.GetRuleCollection(this.rvRules) as RVPKRuleCollection);
                // Matches are looked up using txtSearch.Text. btnSearch_Click passes that same
                // text in as SearchString, so both refer to the same value.
                List<ARuleNode> Nodes = RVCol.GetMatchingItems(this.txtSearch.Text);

                ListView lv = new ListView();
                GridView view = new GridView();

                Grid searchPane = new Grid();

                // Each column of rvRules is rebuilt with the same header, width and cell template,
                // so result rows look like rows in the main list. A header that is not a string
                // becomes null here.
                GridViewColumnCollection currcol = RuleView.GetColumnCollection(this.rvRules);
                foreach (GridViewColumn col in currcol)
                {
                    string colname = col.Header as string;
                    GridViewColumn gvc = new GridViewColumn();
                    gvc.Header = colname;
                    gvc.Width = col.Width;
                    gvc.CellTemplate = col.CellTemplate;
                    view.Columns.Add(gvc);
                }

                // Column reordering is turned off because these columns are copies of the main
                // view's columns.
                view.AllowsColumnReorder = false;

                // The results list has a fixed height of 250 and a left margin of 100. The margin
                // leaves room for the 100-wide "Search Results:" label in the same grid cell.
                lv.Height = 250;
                lv.SelectionMode = System.Windows.Controls.SelectionMode.Single;
                lv.View = view;
                lv.Margin = new Thickness(100, 0, 25, 0);
                lv.ItemsSource = Nodes;
                // Choosing a result moves the selection to that node in rvRules; see
                // lv_SelectionChanged.
                lv.SelectionChanged += new SelectionChangedEventHandler(lv_SelectionChanged);


                // Horizontal alignment is set twice; the second assignment, Stretch, is the one
                // that stays.
                lv.SetValue(HorizontalAlignmentProperty, HorizontalAlignment.Left);
                lv.HorizontalAlignment = System.Windows.HorizontalAlignment.Stretch;

                // The style makes each ListViewItem align its content to the top, so rows with
                // cells of different heights still line up at the top.
                Style s = new Style(typeof(ListView));

                Setter st = new Setter(Control.VerticalContentAlignmentProperty, VerticalAlignment.Top);
                s.Setters.Add(new Setter(ListView.ItemContainerStyleProperty, new Style(typeof(ListViewItem)){Setters = { st } }));
                lv.Style = s;

                searchPane.Children.Add(lv);

                TextBlock resLabel = new TextBlock();
                resLabel.Text = "Search Results:";
                resLabel.FontSize = 16;
                resLabel.TextWrapping = TextWrapping.Wrap;
                // The wrapping label fits in the 100-unit left margin of the list.
                resLabel.Width = 100;

                resLabel.VerticalAlignment = System.Windows.VerticalAlignment.Top;
                resLabel.HorizontalAlignment = System.Windows.HorizontalAlignment.Left;


                searchPane.Children.Add(resLabel);

                // Declare a Button and set some properties
                Button btn = new Button();
                btn.HorizontalAlignment = System.Windows.HorizontalAlignment.Right;
                btn.VerticalAlignment = System.Windows.VerticalAlignment.Top;
                 // The button content is a 2-unit border around a Path loaded from inline XAML.
                 // Its data draws two crossing diagonals in a 10 by 10 box, which forms an X close
                 // glyph.
                 Border b = new Border(){BorderThickness= new Thickness(2)};
                 b.Child = XamlReader.Load(new XmlTextReader(new StringReader("<Path xmlns=\"http://schemas.microsoft.com/winfx/2006/xaml/presentation\" Stroke=\"Black\" StrokeThickness=\"2\" SnapsToDevicePixels=\"True\" Data=\"M 0,0 L 10,10 M 10,0 L 0,10\"/>"))) as System.Windows.Shapes.Path;
                 btn.Content = b;

                // Clicking the X clears the search text and removes the pane.
                btn.Click += new RoutedEventHandler(oBT_Click);
                searchPane.Children.Add(btn);


                // HideSearchResults finds the pane by Grid.Row 1, so the pane must be given this
                // row before it is added.
                searchPane.SetValue(Grid.RowProperty, 1);
                this.grdMain.Children.Add(searchPane);
            }
            else
                this.HideSearchResults();
        }

        /// <summary>
        /// The text box is cleared first, so a later search does not rebuild the pane that is being
        /// removed here.
        /// </summary>
        private void oBT_Click(object sender, RoutedEventArgs e)
        {
            this.txtSearch.Text = "";
            HideSearchResults();
        }
        /// <summary>
        /// Hides the search results.
        /// </summary>
        private void HideSearchResults()
        {
            // Elements that have no row set report the default row 0, so only elements explicitly
            // placed in row 1 are looked at. The loop stops right after removing the pane, so it
            // never continues enumerating a collection it has just changed.
            foreach (UIElement el in this.grdMain.Children)
                if ((int)el.GetValue(Grid.RowProperty) == 1)
                {
                        ( el as Grid).Children.Clear();
                    this.grdMain.Children.Remove(el);
                    break;
                }
        }

        /// <summary>
        /// Handles the SelectionChanged event of the lv control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.Windows.Controls.SelectionChangedEventArgs"/> instance containing the event data.</param>
        private void lv_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // Only an added ARuleNode is acted on; a selection that was cleared has no added items
            // and does nothing.
            if (e.AddedItems.Count > 0 && e.AddedItems[0] is ARuleNode)
            {
                ((ARuleNode)e.AddedItems[0]).IsExpanded = true;
                this.rvRules.ScrollIntoView((ARuleNode)e.AddedItems[0]);
                this.rvRules.ScrollIntoView((ARuleNode)e.AddedItems[0]);
                ((ARuleNode)e.AddedItems[0]).IsSelected = true;
            }
        }

        /// <summary>
        /// Handles the SelectionChanged event of the cbxRuleType control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.Windows.Controls.SelectionChangedEventArgs"/> instance containing the event data.</param>
        private void cbxRuleType_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // The selected enum value is stored in the collection as an int, and the loads at the
            // end of this method use it.
            RVPKRuleCollection RVCol = (RuleView.GetRuleCollection(this.rvRules) as RVPKRuleCollection);
            RVCol.PrimaryRuleTypeID = (int)((KeyValuePair<string, SimpleRuleTypes>)e.AddedItems[0]).Value;


            // Pricing types show the price-book toolbar and need a price book chosen before rules
            // can be loaded.
            if (CoreRoutines.IsPricingRule(((KeyValuePair<string, SimpleRuleTypes>)e.AddedItems[0]).Value))
            {
                tlbPricing.Visibility = System.Windows.Visibility.Visible;

                List<KeyValuePair<string, int>> PricebooksFromDB = PKRuleViewUtility.LoadZALDETIAPriceBookInfoFromDB();

                // Without price books, an error is sent through RuleView.ErrorCMD as a plain
                // string, and the method returns before loading groups or rules.
                if (PricebooksFromDB.Count == 0)
                {
                    RuleView.ErrorCMD.Execute("Can not access pricing rules with no price books defined.", null);
                    return;
                }

                // -1 means no earlier price book was selected. It keeps a user's choice across a
                // reload of the combo box list.
                int SelectedPricebookID = -1;

                if (this.cbxPricebooks.SelectedItem != null)
                    SelectedPricebookID = (int)this.cbxPricebooks.SelectedValue;

                this.cbxPricebooks.ItemsSource = PricebooksFromDB;
                // The list starts at its first entry and then goes back to the earlier ID if that
                // ID is still listed. For example, if the earlier ID was 7 and the new list
                // includes 7, then 7 is selected again; if not, the first entry stays selected.
                this.cbxPricebooks.SelectedIndex = 0;

                if (SelectedPricebookID != -1)
                    foreach (KeyValuePair<string, int> kvp in this.cbxPricebooks.Items)
                        if (kvp.Value == SelectedPricebookID)
                        {
                            this.cbxPricebooks.SelectedValue = SelectedPricebookID;
                            break;
                        }
                // The collection's price book is taken from the combo box after the selection has
                // been restored, so the loads below use the book that is shown.
                RVCol.PricebookID = (int)this.cbxPricebooks.SelectedValue;
                // Removing the handler before adding it again means this branch never attaches
                // cbxPricebooks_SelectionChanged more than once, however many times it runs.
                this.cbxPricebooks.SelectionChanged -= new System.Windows.Controls.SelectionChangedEventHandler(this.cbxPricebooks_SelectionChanged);
                this.cbxPricebooks.SelectionChanged += new System.Windows.Controls.SelectionChangedEventHandler(this.cbxPricebooks_SelectionChanged);
            }
            else
                if (((KeyValuePair<string, SimpleRuleTypes>)e.AddedItems[0]).Value == SimpleRuleTypes.SetDrawingParameterValue
                    || ((KeyValuePair<string, SimpleRuleTypes>)e.AddedItems[0]).Value == SimpleRuleTypes.SwitchDrawingParametric)
                {
                    // Non-pricing types use -2 as the collection's price book and hide the pricing
                    // toolbar. The price-book change handler is detached so it cannot reload
                    // rules.
                    RVCol.PricebookID = -2;
                    this.tlbPricing.Visibility = Visibility.Collapsed;
                    this.cbxPricebooks.SelectionChanged -= this.cbxPricebooks_SelectionChanged;
                    // The two drawing rule types also hide the type-selection and search toolbars.
                    this.tlbTypeSelection.Visibility = Visibility.Collapsed;
                    this.tlbSearch.Visibility = Visibility.Collapsed;
                }
                else
                {
                    RVCol.PricebookID = -2;
                    this.tlbPricing.Visibility = Visibility.Collapsed;
                    this.cbxPricebooks.SelectionChanged -= this.cbxPricebooks_SelectionChanged;
                }
            // Groups are loaded before rules, and the view is notified after both. Search results
            // are hidden because they belonged to the previous rule type.
            RVCol.LoadGroupsFromDB();
            RVCol.LoadRulesFromDB();
            RVCol.FireCollectionChanged();
            HideSearchResults();
        }

        /// <summary>
        /// Handles the SelectionChanged event of the cbxPricebooks control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.Windows.Controls.SelectionChangedEventArgs"/> instance containing the event data.</param>
        private void cbxPricebooks_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // The newly selected price book replaces the collection's price book, and the rules
            // are reloaded for it.
            RVPKRuleCollection RVCol = (RuleView.GetRuleCollection(this.rvRules) as RVPKRuleCollection);
            RVCol.PricebookID = ((KeyValuePair<string, int>)e.AddedItems[0]).Value;
            RVCol.LoadRulesFromDB();
            RVCol.FireCollectionChanged();
            // Results from the previous price book are hidden after the reload.
            HideSearchResults();
        }
        /// <summary>
        /// Sets the pricebook.
        /// </summary>
        /// <param name="PriceBookID">The price book ID.</param>
        public void SetPricebook(int PriceBookID)
        {
            // Selects the entry whose value equals PriceBookID. If no entry matches, the current
            // selection is left as it is.
            foreach (KeyValuePair<string, int> kvp in this.cbxPricebooks.Items)
                if (kvp.Value == PriceBookID)
                {
                    // Setting SelectedItem raises SelectionChanged, so
                    // cbxPricebooks_SelectionChanged reloads rules whenever that handler is
                    // attached.
                    this.cbxPricebooks.SelectedItem = kvp;
                    break;
                }
        }
        /// <summary>
        /// Updates the rule defaults.
        /// </summary>
        /// <param name="SourceRule">The source rule.</param>
        public void UpdateRuleDefaults(SimpleRule SourceRule)
        {
            // The first switch sets only the action for BOM types: the exclusion types get
            // Exclude, and the code and value types get Set. The second switch fills in targets
            // and other defaults for each type.
            switch (((KeyValuePair<string, SimpleRuleTypes>)cbxRuleType.SelectedItem).Value)
            {
                case SimpleRuleTypes.WindowAssemblyExclusion:
                case SimpleRuleTypes.WrappingAssemblyExclusion:
                case SimpleRuleTypes.WindowAssmInstrExclusion:
                case SimpleRuleTypes.WrappingAssmInstrExclusion:
                case SimpleRuleTypes.WindowPartExclusion:
                case SimpleRuleTypes.WrappingPartExclusion:
                case SimpleRuleTypes.WindowPartInstrExclusion:
                case SimpleRuleTypes.WrappingPartInstrExclusion:
                case SimpleRuleTypes.WindowRoutingCodeExclusion:
                case SimpleRuleTypes.WrappingRoutingCodeExclusion:
                    SourceRule.Action = SRActions.Exclude;
                    break;
                case SimpleRuleTypes.WindowAssmInstrValue:
                case SimpleRuleTypes.WrappingAssmInstrValue:
                case SimpleRuleTypes.WindowPartCode:
                case SimpleRuleTypes.WrappingPartCode:
                case SimpleRuleTypes.WindowPartInstrValue:
                case SimpleRuleTypes.WrappingPartInstrValue:
                case SimpleRuleTypes.WindowPartValue:
                case SimpleRuleTypes.WrappingPartValue:
                    SourceRule.Action = SRActions.Set;
                    break;
            }
            switch (((KeyValuePair<string, SimpleRuleTypes>)cbxRuleType.SelectedItem).Value)
            {
                // Each BOM case below reads a lookup list and uses the first entry's Value, parsed
                // as an int, as the default target. An empty list leaves the target unset.
                case SimpleRuleTypes.WindowAssemblyExclusion:
                case SimpleRuleTypes.WrappingAssemblyExclusion:
                    // The cast to BOMRule depends on rvRules_NewRule having created a BOMRule for
                    // this type, which it does when CoreRoutines.IsBOMRule accepts the type.
                    KeyValuePair<string, string>[] BOMAssemblies = CoreRoutines.GetBOMAssemblies();

                    if (BOMAssemblies.Length > 0)
                        ((BOMRule)SourceRule).TargetAssemblyID = int.Parse(BOMAssemblies[0].Value);
                    break;
                case SimpleRuleTypes.WindowAssmInstrExclusion:
                case SimpleRuleTypes.WrappingAssmInstrExclusion:
                case SimpleRuleTypes.WindowAssmInstrValue:
                case SimpleRuleTypes.WrappingAssmInstrValue:
                    KeyValuePair<string, string>[] BOMAssemblyInstructions = CoreRoutines.GetBOMAssemblyInstructions();

                    if (BOMAssemblyInstructions.Length > 0)
                        ((BOMRule)SourceRule).TargetAssmInstrID = int.Parse(BOMAssemblyInstructions[0].Value);
                    break;
                case SimpleRuleTypes.WindowPartExclusion:
                case SimpleRuleTypes.WrappingPartExclusion:
                case SimpleRuleTypes.WindowPartCode:
                case SimpleRuleTypes.WrappingPartCode:
                case SimpleRuleTypes.WindowPartValue:
                case SimpleRuleTypes.WrappingPartValue:
                    KeyValuePair<string, string>[] BOMParts = CoreRoutines.GetBOMParts();

                    if (BOMParts.Length > 0)
                        ((BOMRule)SourceRule).TargetPartID = int.Parse(BOMParts[0].Value);
                    break;
                case SimpleRuleTypes.WindowPartInstrExclusion:
                case SimpleRuleTypes.WrappingPartInstrExclusion:
                case SimpleRuleTypes.WindowPartInstrValue:
                case SimpleRuleTypes.WrappingPartInstrValue:
                    KeyValuePair<string, string>[] BOMPartInstructions = CoreRoutines.GetBOMPartInstructions();

                    if (BOMPartInstructions.Length > 0)
                        ((BOMRule)SourceRule).TargetPartInstrID = int.Parse(BOMPartInstructions[0].Value);
                    break;
                case SimpleRuleTypes.WindowRoutingCodeExclusion:
                case SimpleRuleTypes.WrappingRoutingCodeExclusion:
                    KeyValuePair<string, string>[] BOMRoutingCodes = CoreRoutines.GetBOMRoutingCodes();

                    if (BOMRoutingCodes.Length > 0)
                        ((BOMRule)SourceRule).TargetRoutingCodeID = int.Parse(BOMRoutingCodes[0].Value);
                    break;
                // Q&A filter types get only an Exclude action by default.
                case SimpleRuleTypes.WindowQAFilter:
                case SimpleRuleTypes.WrappingQAFilter:
                case SimpleRuleTypes.GrilleAppQAFilter:
                    SourceRule.Action = SRActions.Exclude;
                    break;
                // This type sets the existing Target to a grille app with ID 0, unlike the
                // defaulting cases below, which create a new Target.
                case SimpleRuleTypes.GrilleAppAndPatternFilter:
                    SourceRule.Action = SRActions.Exclude;
                    SourceRule.Target.Type = SimpleRuleQuestionTypes.GrilleApp;
                    SourceRule.Target.GrilleAppID = 0;
                    break;
                case SimpleRuleTypes.Pricing:
                    // Pricing modifiers are read for the price book selected in the combo box. The
                    // rule gets the first modifier, that price book, a Set action and an Adder of
                    // 1.
                    KeyValuePair<string, string>[] PricingModifiers = CoreRoutines.GetPricingModifiers((int)this.cbxPricebooks.SelectedValue);

                    if (PricingModifiers.Length > 0)
                        ((PricingRule)SourceRule).TargetPriceModID = int.Parse(PricingModifiers[0].Value);

                    ((PricingRule)SourceRule).PriceBookID = (int)this.cbxPricebooks.SelectedValue;
                    ((SimpleRule)((PricingRule)SourceRule)).Action = SRActions.Set;
                    ((PricingRule)SourceRule).Adder = 1;
                    break;
                // Switching price books takes the same price book, action and Adder defaults as
                // pricing rules, but without a modifier target.
                case SimpleRuleTypes.SwitchPriceBook:
                    ((PricingRule)SourceRule).PriceBookID = (int)this.cbxPricebooks.SelectedValue;
                    ((SimpleRule)((PricingRule)SourceRule)).Action = SRActions.Set;
                    ((PricingRule)SourceRule).Adder = 1;
                    break;

                // The defaulting types replace Target with a new question of the matching type,
                // with ID 0.
                case SimpleRuleTypes.GrilleAppDefault:
                    SourceRule.Target = new SimpleRuleQuestion();
                    SourceRule.Target.Type = SimpleRuleQuestionTypes.GrilleApp;
                    SourceRule.Target.GrilleAppID = 0;
                    break;
                case SimpleRuleTypes.GrillePatternDefault:
                    SourceRule.Target = new SimpleRuleQuestion();
                    SourceRule.Target.Type = SimpleRuleQuestionTypes.GrillePattern;
                    SourceRule.Target.GrillePatternID = 0;
                    break;
                case SimpleRuleTypes.SwitchDrawingParametric:
                    // Drawing parametrics are read using the connection string from CoreSettings,
                    // not this control's ConnectionString, and the first one becomes the default.
                    ADrawingParametric[] Parametrics = ADrawingParametric.GetAllFromDatabase(CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString);

                    if (Parametrics.Length > 0)
                        ((SetParametricDrawingRule)SourceRule).Parametric = Parametrics[0];
                    break;
                case SimpleRuleTypes.SetDrawingParameterValue:
                    SourceRule.Action = SRActions.Set;
                    // Parameters are listed for CurrentParametricID, so the default parameter
                    // belongs to the parametric this view has loaded. The value starts at 0.
                    ADrawingParametricParameter[] ParametricParameters = ADrawingParametricParameter.GetAllFromDatabase(CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString, this.CurrentParametricID);

                    if (ParametricParameters.Length > 0)
                        ((SetParameterValueDrawingRule)SourceRule).Parameter = ParametricParameters[0];
                    ((SetParameterValueDrawingRule)SourceRule).FloatValue = 0;
                    break;
            }
            // The rule is validated again after the defaults are applied, because they change its
            // action and target.
            CoreRoutines.ValidateRule(SourceRule);
        }
        /// <summary>
        /// Handles the Click event of the btnGenerateDescriptions control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.Windows.RoutedEventArgs"/> instance containing the event data.</param>
        private void btnGenerateDescriptions_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                Mouse.OverrideCursor = System.Windows.Input.Cursors.Wait;
                // The scroll position is saved before reloading, so the user stays at the same
                // place in the list after the descriptions are regenerated.
                double ScrlPosition = this.rvRules.GetCurrentVerticalScrollOffset();

                int PricebookID = (RuleView.GetRuleCollection(this.rvRules) as RVPKRuleCollection).PricebookID;

                // Loads every stored rule of the selected type for the current price book, not
                // just the rules on screen, and generates all their descriptions.
                List<SimpleRule> RulesFromDB = PKRuleViewUtility.LoadAllZALDETIARulesFromDB(((KeyValuePair<string, SimpleRuleTypes>)cbxRuleType.SelectedItem).Value, PricebookID);
                PKRuleViewUtility.GenerateDescriptions(RulesFromDB);

                RVPKRuleCollection RVCol = (RuleView.GetRuleCollection(this.rvRules) as RVPKRuleCollection);
                RVCol.LoadRulesFromDB();
                RVCol.FireCollectionChanged();

                // The scroll position is restored after the collection change, and the search is
                // run again with the new descriptions.
                this.rvRules.SetCurrentVerticalScrollOffset(ScrlPosition);
                btnSearch_Click(null, null);

            }
            finally
            {
                // The wait cursor is reset even if loading or generating throws.
                Mouse.OverrideCursor = null;
            }
        }

        /// <summary>
        /// Checks for and set errors.
        /// </summary>
        /// <returns></returns>
        private int CheckForAndSetErrors()
        {

            // Validates every stored rule of the selected type and price book, marks the rules
            // with errors in the list, and returns how many there are.
            try
            {
                Mouse.OverrideCursor = System.Windows.Input.Cursors.Wait;


                RVPKRuleCollection RVCol = (RuleView.GetRuleCollection(this.rvRules) as RVPKRuleCollection);
                double ScrlPosition = this.rvRules.GetCurrentVerticalScrollOffset();

                // The selected rule is remembered so it can be selected again after the error
                // flags change the list; -2 means nothing was selected.
                int SelectedRuleID = RVCol.GetSelectedRuleID();
                int PricebookID = RVCol.PricebookID;

                List<SimpleRule> RulesFromDB = PKRuleViewUtility.LoadAllZALDETIARulesFromDB(((KeyValuePair<string, SimpleRuleTypes>)cbxRuleType.SelectedItem).Value, PricebookID);
                List<int> ErroredIDs = new List<int>();

                foreach (SimpleRule lrule in RulesFromDB)
                {
                    // Each rule is validated before IsRuleValid is checked, the same order used in
                    // the copy and edit paths. Only the IDs of failing rules are kept.
                    CoreRoutines.ValidateRule(lrule);
                    string[] Errors;
                    if (!CoreRoutines.IsRuleValid(lrule, out Errors))
                        ErroredIDs.Add(lrule.ID);

                }
                // The error flags are set on the rules already in the collection without reloading
                // them from the database, and then the view is notified.
                RVCol.SetErrorsInCurrentRules(ErroredIDs);
                RVCol.FireCollectionChanged();

                this.rvRules.SetCurrentVerticalScrollOffset(ScrlPosition);
                if (SelectedRuleID != -2)
                    RVCol.SelectItem(SelectedRuleID);

                this.btnSearch_Click(null, null);

                // For example, if three of ten rules fail, this returns 3 and btnCheckErrors_Click
                // reports "3 errors found.".
                return ErroredIDs.Count;
            }
            finally
            {
                Mouse.OverrideCursor = null;
            }


        }
        /// <summary>
        /// Handles the Click event of the btnAddRule control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.Windows.RoutedEventArgs"/> instance containing the event data.</param>
        private void btnAddRule_Click(object sender, RoutedEventArgs e)
        {
            // Builds the same arguments that rvRules sends for a new rule, with a refresh
            // requested and the collection's next free order.
            NewRuleArgs RuleArgs = new NewRuleArgs();
            RuleArgs.RefreshRulesAfterCreation = true;
            RVPKRuleCollection col = RuleView.GetRuleCollection(this.rvRules) as RVPKRuleCollection;
            RuleArgs.DesiredOrder = col.NextAvailableRuleOrder;
            // Calls the new-rule handler directly, so the dialog, the save and the reload all
            // finish before the lines below run.
            this.rvRules_NewRule(this.rvRules, RuleArgs);
            // Selects the ID that was returned in the arguments. This is the saved rule's ID when
            // the user confirmed the dialog.
            col.SelectItem(RuleArgs.ID);
            // double.MaxValue is the largest offset that can be passed, so the view is asked to
            // scroll to its end.
            this.rvRules.SetCurrentVerticalScrollOffset(double.MaxValue);
        }
        /// <summary>
        /// Handles the CanExecute event of the CommandBinding control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.Windows.Input.CanExecuteRoutedEventArgs"/> instance containing the event data.</param>
        private void CommandBinding_CanExecute(object sender, System.Windows.Input.CanExecuteRoutedEventArgs e)
        {
            // The bound command is always allowed. Marking the event handled stops it from routing
            // any further.
            e.CanExecute = true;
            e.Handled = true;
        }


        /// <summary>
        /// Handles the Executed event of the CommandBinding control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.Windows.Input.ExecutedRoutedEventArgs"/> instance containing the event data.</param>
        private void CommandBinding_Executed(object sender, System.Windows.Input.ExecutedRoutedEventArgs e)
        {
            ErrorCmdObject ecm = e.Parameter as ErrorCmdObject;
            // e.Parameter is usually an ErrorCmdObject. The pricing path in
            // cbxRuleType_SelectionChanged passes a plain string, which is shown as it is.
            if (ecm == null)
            {
                this.DisplayHostMessage(Convert.ToString(e.Parameter), false);
                return;
            }
            // For an ErrorCmdObject, its CloseWindow flag is passed on to the host along with the
            // message.
            this.DisplayHostMessage(ecm.Message, ecm.CloseWindow);
        }

        /// <summary>
        /// Handles the Click event of the btnCheckErrors control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.Windows.RoutedEventArgs"/> instance containing the event data.</param>
        private void btnCheckErrors_Click(object sender, RoutedEventArgs e)
        {
            // Runs the full check first; the count it returns is what the message shows.
            int ErrCount = CheckForAndSetErrors();
            DisplayHostMessage(ErrCount.ToString() + " errors found.", false);
        }
        /// <summary>
        /// Displays the host message.
        /// </summary>
        /// <param name="Message">The message.</param>
        /// <param name="CloseWindow">if set to <c>true</c> [close window].</param>
        public void DisplayHostMessage(string Message, bool CloseWindow)
        {
            // The hosting form is expected in Tag. When a host is there, it shows the message and
            // decides whether to close based on CloseWindow.
            FormRuleViewHost host = this.Tag as FormRuleViewHost;

            if (host != null)
            {
                host.DisplayError(Message, CloseWindow);
                return;
            }

            // Without a host, a WPF message box is shown and CloseWindow has no effect.
            MessageBox.Show(Message, "Rule Builder", MessageBoxButton.OK);
        }

        /// <summary>
        /// Handles the KeyDown event of the txtSearch control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.Windows.Input.KeyEventArgs"/> instance containing the event data.</param>
        private void txtSearch_KeyDown(object sender, KeyEventArgs e)
        {
            // In WPF, Key.Enter and Key.Return have the same value, so either test matches the
            // Enter key. Pressing it runs the same search as the search button.
            if (e.Key == Key.Enter || e.Key == Key.Return)
            {
                this.btnSearch_Click(null, null);
            }

        }

    }
}
