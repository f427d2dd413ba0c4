/*
 * Manages the condition grid of a standard rule-condition editor: it builds new AND/OR sub-rules
 * from the source rule, loads a rule's OR and anded rules into grid rows grouped by case number,
 * validates and saves those rows, and handles copy, paste and moving rows between cases. Normal
 * condition rows carry a '^'-separated string in Tag, while rows tagged "PlaceHolderRow" keep an
 * otherwise empty case in the grid; most loops here skip placeholders and non-normal group rows.
 * The case counter m_iCurrentCase is shared by loading, CleanUpCases and case moves, and most
 * operations that renumber or remove rows finish by regrouping while keeping the collapse state.
 * The OnXxxChanged methods rebuild the available-field tree where needed and then invoke their
 * matching handler field if it is set.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using WeltaRiaEditor.TemplatesLogicCore;
using WeltaRiaEditor.PKScriptGenerator;
using TenTec.Windows.iGridLib;

namespace WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.ConditionControls
{
    public partial class StandardConditionControl
    {
        #region "Methods"

        /// <summary>
        /// Copies the rule-scope fields (series, product, shape, sub-unit, custom function, and the
        /// and/or rule collections) from one rule to another, plus the BOM target fields when the
        /// source is a BOM rule.
        /// </summary>
        private void CopyCommonRuleProperties(SimpleRule oSourceRule, SimpleRule oDestinationRule)
        {
            // Both rules are cast to BOMRule here, so the destination must be a BOMRule whenever
            // the source is one, or the cast throws; SetupNewRuleToUse meets this by creating a
            // BOMRule for BOM sources.
            if (CoreRoutines.IsBOMRule(oSourceRule))
            {
                ((BOMRule)oDestinationRule).TargetAssemblyID = ((BOMRule)oSourceRule).TargetAssemblyID;
                ((BOMRule)oDestinationRule).TargetAssembly = ((BOMRule)oSourceRule).TargetAssembly;
                ((BOMRule)oDestinationRule).TargetBaseUnitID = ((BOMRule)oSourceRule).TargetBaseUnitID;
                ((BOMRule)oDestinationRule).TargetBaseUnit = ((BOMRule)oSourceRule).TargetBaseUnit;
                ((BOMRule)oDestinationRule).TargetPartID = ((BOMRule)oSourceRule).TargetPartID;
                ((BOMRule)oDestinationRule).TargetPart = ((BOMRule)oSourceRule).TargetPart;
                ((BOMRule)oDestinationRule).TargetAssmInstrID = ((BOMRule)oSourceRule).TargetAssmInstrID;
                ((BOMRule)oDestinationRule).TargetAssmInstr = ((BOMRule)oSourceRule).TargetAssmInstr;
                ((BOMRule)oDestinationRule).TargetPartInstrID = ((BOMRule)oSourceRule).TargetPartInstrID;
                ((BOMRule)oDestinationRule).TargetPartInstr = ((BOMRule)oSourceRule).TargetPartInstr;
                ((BOMRule)oDestinationRule).TargetRoutingCodeID = ((BOMRule)oSourceRule).TargetRoutingCodeID;
                ((BOMRule)oDestinationRule).TargetRoutingCode = ((BOMRule)oSourceRule).TargetRoutingCode;
                
            }
            // These fields are copied for every rule type; SetupNewRuleToUse then overwrites
            // RuleOrder, ConditionTypes and Source with its own values.
            oDestinationRule.SeriesID = oSourceRule.SeriesID;
            oDestinationRule.ProductType = oSourceRule.ProductType;
            oDestinationRule.Shape = oSourceRule.Shape;
            oDestinationRule.BaseProductType = oSourceRule.BaseProductType;
            oDestinationRule.ProductConfiguration = oSourceRule.ProductConfiguration;
            oDestinationRule.SubUnitType = oSourceRule.SubUnitType;
            oDestinationRule.Source = oSourceRule.Source;
            oDestinationRule.CustomConditionFunctionID = oSourceRule.CustomConditionFunctionID;
            oDestinationRule.CustomConditionFunction = oSourceRule.CustomConditionFunction;
            oDestinationRule.SubUnitName = oSourceRule.SubUnitName;
            oDestinationRule.CustomSizing = oSourceRule.CustomSizing;
            oDestinationRule.WindowLocation = oSourceRule.WindowLocation;
            oDestinationRule.ShapeGroup = oSourceRule.ShapeGroup;
            oDestinationRule.ConditionTypes = oSourceRule.ConditionTypes;
            oDestinationRule.AndedRules = oSourceRule.AndedRules;
            oDestinationRule.OrRules = oSourceRule.OrRules;
            oDestinationRule.RuleOrder = oSourceRule.RuleOrder;
            oDestinationRule.RuleType = oSourceRule.RuleType;
        }

        /// <summary>
        /// Builds a blank sub-rule whose class matches SourceRule's kind (BOM, pricing, or one of
        /// two drawing rule types), copies the shared fields onto it, then resets it to a new rule
        /// with default conditions and an empty question.
        /// </summary>
        private SimpleRule SetupNewRuleToUse()
        {
            SimpleRule oRuleToReturn = new SimpleRule();

            if (CoreRoutines.IsBOMRule(SourceRule))
            {
                oRuleToReturn = new BOMRule();
            }
            else if (CoreRoutines.IsPricingRule(SourceRule))
            {
                oRuleToReturn = new PricingRule();
            }
            else if (CoreRoutines.IsDrawingRule(SourceRule))
            {
              // A drawing rule whose RuleType is neither of these two cases keeps the plain
              // SimpleRule created above.
              switch (SourceRule.RuleType)
              {
                case SimpleRuleTypes.SwitchDrawingParametric:
                {
                  oRuleToReturn = new SetParametricDrawingRule();
                  break;
                }
                case SimpleRuleTypes.SetDrawingParameterValue:
                {
                  oRuleToReturn = new SetParameterValueDrawingRule();
                  break;
                }
              }
            }

            // The copy has to come before the assignments below; run afterwards, it would put back
            // the source's RuleOrder, ConditionTypes and Source.
            CopyCommonRuleProperties(SourceRule, oRuleToReturn);

            // Orders each new rule just after its source, by hundredths of the running count: with
            // SourceRule.RuleOrder 5 and m_iNumOfAndOrRules 2, the new rule gets 5.02, and the
            // next call gives 5.03.
            oRuleToReturn.RuleOrder = SourceRule.RuleOrder + Convert.ToSingle((0.01 * m_iNumOfAndOrRules));
            oRuleToReturn.ConditionTypes = SimpleRuleConditionDesignations.GetDefault();
            // The ID is set to -1 rather than copied, so the new rule does not share the source
            // rule's ID.
            oRuleToReturn.ID = -1;
            oRuleToReturn.Source = new SimpleRuleQuestion();

            // Raised after use, so the first rule built from a count of 0 gets the source order
            // unchanged.
            m_iNumOfAndOrRules += 1;

            return oRuleToReturn;
        }

        /// <summary>
        /// Removes the placeholder row of the given case, but only once that case also holds at
        /// least one real condition row; a case with only a placeholder keeps it.
        /// </summary>
        private void RemovePlaceHolderIfNeeded(int iCaseToRemoveFrom)
        {
            int iRowIndex = -1;
            bool bWeHaveNormalRow = false;

            foreach (iGRow oRow in iGridConditions.Rows)
            {
                if (oRow.Type == iGRowType.Normal)
                {
                    // Assumes every normal row has a non-null Tag and a boxed int in its Case
                    // cell; either assumption failing throws here.
                    if ((int)oRow.Cells["Case"].Value == iCaseToRemoveFrom && oRow.Tag.ToString() != "PlaceHolderRow")
                    {
                        bWeHaveNormalRow = true;
                    }
                    if ((int)oRow.Cells["Case"].Value == iCaseToRemoveFrom && oRow.Tag.ToString() == "PlaceHolderRow")
                    {
                        iRowIndex = oRow.Index;
                    }
                }
                // Checked after every row, so removal happens as soon as both the real row and the
                // placeholder have been seen in either order; the break stops enumeration right
                // after Rows has been changed.
                if (iRowIndex != -1)
                {
                    if (bWeHaveNormalRow)
                    {
                        iGridConditions.Rows.RemoveAt(iRowIndex);
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Closes gaps in case numbering: every missing number from 1 to m_iCurrentCase is filled
        /// by shifting all higher cases down one, and m_iCurrentCase ends at the highest case still
        /// present.
        /// </summary>
        private void CleanUpCases()
        {
            var iLowestCaseNum = 0;
            for (int i = 1; i <= m_iCurrentCase; i++)
            {
                bool bFoundCase = false;
                foreach (iGRow oRow in iGridConditions.Rows)
                {
                    if (oRow.Type == iGRowType.Normal)
                    {
                        if ((int)oRow.Cells["Case"].Value == i)
                        {
                            bFoundCase = true;
                            iLowestCaseNum = i;
                            break;
                        }
                    }
                }

                // Example: rows in cases 1 and 3 with m_iCurrentCase 3; at i=2 no row is found,
                // case 3 becomes 2, i is stepped back so 2 is checked again, and the upper bound
                // drops to 2.
                if (bFoundCase == false)
                {
                    foreach (iGRow oRow in iGridConditions.Rows)
                    {
                        if (oRow.Type == iGRowType.Normal)
                        {
                            if ((int)oRow.Cells["Case"].Value > i)
                            {
                                oRow.Cells["Case"].Value = (int)oRow.Cells["Case"].Value - 1;
                            }
                        }
                    }

                    // Stepping i back re-examines the same number, which now holds the former next
                    // case; lowering m_iCurrentCase shrinks the loop bound so it stops at the new
                    // last case.
                    i--;
                    m_iCurrentCase--;
                }
            }

            // iLowestCaseNum holds the last case number found, which after renumbering is the
            // highest one; with no normal rows it stays 0, which resets the counter.
            m_iCurrentCase = iLowestCaseNum;

            GroupAndKeepCollapseState();
        }

        /// <summary>
        /// With no whole rows selected, copies the selected cells if the manager allows it;
        /// otherwise copies the selected real condition rows along with their Tag strings.
        /// </summary>
        private void DoCopy()
        {
            if (iGridConditions.SelectedRows.Count == 0)
            {
                if (iGridConditions.SelectedCells.Count != 0)
                {
                    var oCopyManager = new iGridCopyPasteManager();
                    if (oCopyManager.CanCopyCellsToClipboard(iGridConditions))
                    {
                        oCopyManager.CopyCellsToClipboard(iGridConditions);
                    }
                }
            }
            else
            {
                var oCopyMgr = new iGridCopyPasteManager();
                var oRowsToCopy = new List<iGRow>(iGridConditions.SelectedRows.Count);
                var oRowTags = new List<string>(iGridConditions.SelectedRows.Count);
                int i = 0;

                // Walking Rows rather than SelectedRows keeps the grid's order, and the two lists
                // are filled together so each tag stays at the same position as its row; group and
                // placeholder rows are left out.
                foreach (iGRow oRow in iGridConditions.Rows)
                {
                    if (oRow.Selected && oRow.Type == iGRowType.Normal && oRow.Tag.ToString() != "PlaceHolderRow")
                    {
                        oRowsToCopy.Add(oRow);
                        oRowTags.Add(oRow.Tag.ToString());
                        i++;
                    }
                }

                oCopyMgr.CopyRowsToClipboard(oRowsToCopy, oRowTags);
            }
        }

        /// <summary>
        /// Pastes full rows from the clipboard when it holds them, inserting new rows if InsertRows
        /// is true; otherwise pastes cells, unless an insert was asked for, which only shows a
        /// message.
        /// </summary>
        private void DoPaste(bool InsertRows)
        {
            // Committing the cell being edited first stops its pending value from being written
            // after, and on top of, the pasted data.
            iGridConditions.CommitEditCurCell();

            var oPasteMgr = new iGridCopyPasteManager();
            //Check if we can paste full rows from the clipboard
            if (oPasteMgr.CanPasteRowsFromClipboard(iGridConditions))
            {
                // The handlers are attached just for this one paste call and detached right after
                // it; only the row paste needs RequestRowForPaste.
                oPasteMgr.RequestRowForPaste += oPasteMgr_RequestRowForPaste;
                oPasteMgr.BeforeCommitPaste += oPasteMgr_BeforeCommitPaste;
                oPasteMgr.AfterCommitPaste += oPasteMgr_AfterCommitPaste;
                oPasteMgr.PasteRowsFromClipboard(iGridConditions, InsertRows);
                oPasteMgr.RequestRowForPaste -= oPasteMgr_RequestRowForPaste;
                oPasteMgr.BeforeCommitPaste -= oPasteMgr_BeforeCommitPaste;
                oPasteMgr.AfterCommitPaste -= oPasteMgr_AfterCommitPaste;
            }
            //If they tried to insert rows, check to see why they can't
            else if (InsertRows)
            {
                // An insert request with no full rows ends here, so a cell paste is never tried in
                // its place.
                MessageBox.Show(this, "You have not copied any full rows.", Text);
            }

            else if (oPasteMgr.CanPasteCellsFromClipboard(iGridConditions))
            {
                oPasteMgr.BeforeCommitPaste += oPasteMgr_BeforeCommitPaste;
                oPasteMgr.AfterCommitPaste += oPasteMgr_AfterCommitPaste;
                oPasteMgr.PasteCellsFromClipboard(iGridConditions);
                oPasteMgr.BeforeCommitPaste -= oPasteMgr_BeforeCommitPaste;
                oPasteMgr.AfterCommitPaste -= oPasteMgr_AfterCommitPaste;
            }

            // Runs on every path, the message path included, so grouping matches the rows and any
            // changed Case values.
            GroupAndKeepCollapseState();
        }

        /// <summary>
        /// Turns a cell into a gray, unselectable text cell; ReadOnly is left NotSet rather than
        /// True.
        /// </summary>
        private static void DisableCell(iGCell Cell)
        {
            Cell.Type = iGCellType.Text;
            Cell.BackColor = System.Drawing.Color.LightGray;
            Cell.ReadOnly = iGBool.NotSet;
            Cell.Selectable = iGBool.False;
        }

        /// <summary>
        /// Turns a cell into an editable check box holding the given boolean.
        /// </summary>
        private static void PopulateVisibilityCondition(bool oCondition, iGCell Cell)
        {
            Cell.Type = iGCellType.Check;
            Cell.ReadOnly = iGBool.False;
            Cell.ValueType = typeof (bool);
            Cell.Value = (bool) oCondition;
        }

        #endregion

        #region "Overriden Methods"
        /// <summary>
        /// Refreshes custom-function conditions after the available functions change: rows whose
        /// function no longer exists are removed, and rows whose function was renamed get the new
        /// name in their Tag and Field text.
        /// </summary>
        public override void ReloadCustomFunctions()
        {
            // At this time, I was feeling a little lazy to figure out if the removal of a return type requires an update to the name or the value,
            // so we'll just call a refresh of everything we get from the database.

            if (CustomFunctionType != CustomFunctionTypes.NotSet)
            {
                PopulateAvailableFieldTreeView(true, true);

                // Walks backwards so that RemoveAt only shifts rows that have already been
                // visited.
                for (int r = iGridConditions.Rows.Count - 1; r >= 0; r--)
                {
                    var oRow = iGridConditions.Rows[r];
                    if (oRow.Type == iGRowType.Normal && oRow.Tag.ToString() != "PlaceHolderRow")
                    {
                        // Tag segments used here: [1] is the lookup column type as an int (empty
                        // for none), [2] the custom function ID and [3] the function name stored
                        // when the row was made.
                        var tag = oRow.Tag.ToString().Split("^".ToCharArray());
                        if (tag[1] != "")
                        {
                            var iLookupType = (BOMLookupColumnTypes) Convert.ToInt32(tag[1]);
                            switch (iLookupType)
                            {
                                case BOMLookupColumnTypes.CustomFunction:
                                {
                                    var lID = Convert.ToInt32(tag[2]);
                                    var sName = CoreRoutines.GetCustomFunctionName(lID);
                                    var sOldVal = tag[3];
                                    if (sName == null)
                                    {
                                        // Function deleted, remove from collection
                                        var iCondition = Convert.ToInt32(oRow.Cells["Case"].Value);
                                        // The case number is read before the row is removed, so a
                                        // placeholder can be added if that case has just lost its
                                        // last condition.
                                        iGridConditions.Rows.RemoveAt(r);
                                        AddPlaceHolderIfNeeded(iCondition);
                                    }
                                    else if (sName != sOldVal)
                                    {
                                        // Only the name segment changes and the tag is joined back
                                        // with '^', so a tag ending "^12^Old" becomes "^12^New"
                                        // with every other segment kept as it was.
                                        tag[3] = sName;
                                        var oTagVal = tag[0];
                                        for (int i = 1; i <= tag.Length - 1; i++)
                                        {
                                            oTagVal = oTagVal + "^" + tag[i];
                                        }
                                        oRow.Tag = oTagVal;
                                        oRow.Cells["Field"].Value = "Custom function '" + sName + "' return value";
                                    }
                                    break;
                                }
                            }
                        }
                    }
                }

                GroupAndKeepCollapseState();
            }
        }
        
        /// <summary>
        /// Checks every condition row before saving and returns false on the first problem found,
        /// adding a message for it to ValidationErrors; one case produces a message but does not
        /// fail validation.
        /// </summary>
        public override bool AreRuleDetailsValid(SimpleRule SourceRule, ref RuleDetailValidationErrorManager ValidationErrors)
        {
            bool bIsValid = true;
            int iNumOfCases = 0;

            foreach (iGRow oRow in iGridConditions.Rows)
            {
                if (oRow.Type == iGRowType.Normal)
                {
                    // The count covers placeholder rows too, and the 100th normal row trips the
                    // limit check below.
                    iNumOfCases += 1;
                    if (oRow.Tag.ToString() == "PlaceHolderRow")
                    {
                        ValidationErrors.AddMessage("Case " + oRow.Cells["Case"].Value + " has no conditions. You must add a condition or remove the case before the rule can be saved.");
                        bIsValid = false;
                        break;
                    }
                    // A null Value is caught here before the cell loop, so the Value cell check
                    // below only fires for an empty string.
                    if (oRow.Cells["Value"].Value == null)
                    {
                        ValidationErrors.AddMessage("At least one condition does not have a value selected.  A rule cannot be saved with incomplete conditions.");
                        bIsValid = false;
                        break;
                    }
                    else if (iNumOfCases > 99)
                    {
                        ValidationErrors.AddMessage("The rule has too many conditions.  A rule cannot be saved with more than 99 conditions.");
                        bIsValid = false;
                        break;
                    }

                    foreach (iGCell oCell in oRow.Cells)
                    {
                        // After the first failing cell, the remaining cells of the row are
                        // skipped; later rows still get the placeholder, null-value and count
                        // checks but break out of their cell loop at once.
                        if (bIsValid == false)
                        {
                            break;
                        }
                        switch (oCell.ColKey)
                        {
                            case "Field":
                                if (oCell.Value == null || oCell.Value.ToString() == string.Empty)
                                {
                                    ValidationErrors.AddMessage("The condtion on row " + oRow.Index + " has no Field value.  This is most likely due to a question missing from the database.  You will have to remove this condition before the rule can be saved.");
                                    bIsValid = false;
                                }
                                break;
                            case "Relationship":
                                // A dropdown cell with a null AuxValue holds typed text that did
                                // not match any list item.
                                if (oCell.Value == null)
                                {
                                    ValidationErrors.AddMessage("No relationship type specified for the " + oRow.Cells["Field"].Value + " condition.");
                                    bIsValid = false;
                                }
                                else if (iGridHelper.GetCellDropDownControl(oCell) != null && oCell.AuxValue == null)
                                {
                                    ValidationErrors.AddMessage("Invalid relationship specified for the " + oRow.Cells["Field"].Value + " condition. Choose a value from the dropdown list.");
                                    bIsValid = false;
                                }
                                break;
                            case "Value":
                                if (oCell.Value == null || oCell.Value.ToString().Length <= 0)
                                {
                                    ValidationErrors.AddMessage("No value specified for the " + oRow.Cells["Field"].Value + " condition.");
                                    bIsValid = false;
                                }
                                else if (iGridHelper.GetCellDropDownControl(oCell) != null && oCell.AuxValue == null)
                                {
                                    ValidationErrors.AddMessage("Invalid value specified for the " + oRow.Cells["Field"].Value + " condition. Choose a value from the dropdown list.");
                                    bIsValid = false;
                                }
                                if (bIsValid == true)
                                {
                                    // Tag segment [5] holds the relationship as an int; if it is
                                    // missing or not a number, the catch below leaves it as
                                    // Equals, so the row gets the default checks.
                                    var oTagArray = oRow.Tag.ToString().Split("^".ToCharArray());
                                    var oRelationship = QuestionConditionTypes.Equals;

                                    try
                                    {
                                        oRelationship = (QuestionConditionTypes)int.Parse(oTagArray[5]);
                                    }
                                    catch
                                    {
                                        //don't worry about it
                                    }

                                    switch (oRelationship)
                                    {
                                        case QuestionConditionTypes.FreeNumeric:
                                            float oValue = 0.0f;
                                            // float.TryParse uses the current culture, so the
                                            // accepted decimal separator follows the user's
                                            // settings.
                                            if (!float.TryParse(oCell.Value.ToString(), out oValue))
                                            {
                                                ValidationErrors.AddMessage("A numeric value is required for numeric conditions.");
                                                bIsValid = false;
                                            }
                                            break;
                                        default:
                                            // Selects the list item whose text matches the cell
                                            // text; if none matches, the message is added but
                                            // bIsValid is not changed, so the rule can still be
                                            // saved.
                                            if(oCell.DropDownControl != null && oCell.DropDownControl.GetType() == typeof(iGDropDownList) && oCell.Text.Trim().Length > 0)
                                            {
                                                ((iGDropDownList)oCell.DropDownControl).SelectedItem = ((iGDropDownList)oCell.DropDownControl).GetItemByText(oCell.Text);
                                                if (((iGDropDownList)(oCell.DropDownControl)).SelectedItem == null)
                                                {
                                                    ValidationErrors.AddMessage("The entered value has leading or ending spacing.  The spacing will need to be removed from the Display Name and Backend Name before you'll be able to select it.");
                                                }
                                            }
                                            break;
                                    }
                                }
                                break;
                        }
                    }
                }
            }

            return bIsValid;
        }

        /// <summary>
        /// Stores the rule, shows the visibility column for SetVisibility rules, and loads
        /// conditions from the OR rules, then the anded rules, then the rule itself; it returns
        /// false if any data or inactive-value errors were collected along the way.
        /// </summary>
        public override bool LoadRuleDetails(SimpleRule SourceRule, ref RuleDetailLoadErrorManager LoadErrors)
        {
            var bIsValid = true;
            this.SourceRule = SourceRule;
            string strDataErrorMessage, strActiveErrorMessage;

            if (SourceRule.RuleType == SimpleRuleTypes.SetVisibility)
            {
                m_bSetVisibilityColumnData = true;
                iGridConditions.Cols[COLKEY_VISIBILITY].Visible = true;
            }

            // Each OR rule's anded rules are loaded before the OR rule itself, and m_iCurrentCase
            // is advanced after each OR rule, so each OR group is loaded under its own counter
            // value and the top-level rule's group is loaded last.
            if ((!(SourceRule.OrRules == null)))
            {
                foreach (SimpleRule oOrRule in SourceRule.OrRules)
                {
                    if ((!(oOrRule.AndedRules == null)))
                    {
                        foreach (SimpleRule oAndedRule in oOrRule.AndedRules)
                        {
                            GetRuleConditions(oAndedRule);
                        }
                    }
                    GetRuleConditions(oOrRule);
                    m_iCurrentCase += 1;
                }
            }

            if (((!(SourceRule.AndedRules == null))))
            {
                foreach (SimpleRule oAndedRule in SourceRule.AndedRules)
                {
                    GetRuleConditions(oAndedRule);
                }
            }

            GetRuleConditions(SourceRule);

            // An empty grid resets the counter that the OR loop may have advanced.
            if (iGridConditions.Rows.Count == 0)
            {
                m_iCurrentCase = 0;
            }

            // m_lDataErrors and m_lActiveErrors are filled during the GetRuleConditions calls;
            // each non-empty list becomes one message with a line per error.
            if ((m_lDataErrors != null) && (m_lDataErrors.Count > 0))
            {
                strDataErrorMessage = ("During the loading of the selected rule, there were data errors relating to the questions and answers selected in the rule\'s condition. " + "These are critical errors and should be corrected before attempting to run the rule:\r\n\r\n");
                foreach (var strError in m_lDataErrors)
                {
                    strDataErrorMessage = strDataErrorMessage + strError + "\r\n";
                }
                bIsValid = false;
                LoadErrors.AddMessage(strDataErrorMessage);
            }

            if ((m_lActiveErrors != null) && (m_lActiveErrors.Count > 0))
            {
                strActiveErrorMessage = ("During the loading of the selected rule, conditions were found that contain values that have been marked as inactive.  " + "This is not a critical error, however the value was likely marked inactive in error and should be reactivated:\r\n\r\n");
                foreach (var strError in m_lActiveErrors)
                {
                    strActiveErrorMessage = strActiveErrorMessage + strError + "\r\n";
                }
                // Inactive-value errors also make this method return false, even though their
                // message calls them non-critical.
                bIsValid = false;
                LoadErrors.AddMessage(strActiveErrorMessage);
            }

            return bIsValid;
        }

        /// <summary>
        /// Writes the grid conditions back through UpdateRuleConditions(false); any exception it
        /// throws becomes a save message and a false result instead of propagating.
        /// </summary>
        public override bool SaveDetailsToRule(SimpleRule SourceRule, ref RuleDetailSaveErrorManager SaveErrors)
        {
            bool bIsValid = true;

            try
            {
                UpdateRuleConditions(false);
            }
            catch (Exception ex)
            {
                bIsValid = false;
                SaveErrors.AddMessage("An error occured while update the rule conditions.  " + ex.Message);
            }

            return bIsValid;
        }
        #endregion

        #region "Events"

        #region "On Changed Methods"

        /// <summary>
        /// Rebuilds the field tree, with custom entries shown according to m_IncludeCustom, before
        /// invoking v, so handlers run against the updated tree.
        /// </summary>
        protected virtual void OnSourceRuleChanged()
        {
          PopulateAvailableFieldTreeView(true, m_IncludeCustom);

          if (v != null)
          {
            v(this, new EventArgs());
          }
        }

        /// <summary>
        /// Enables Assign only for a selected node that has a parent and matches one of the listed
        /// depths or names; root nodes always disable it. Assumes a node is selected, which holds
        /// when called from AfterSelect.
        /// </summary>
        protected virtual void OnCurrentAvailableFieldChanged()
        {
            if (tvAvailableFields.SelectedNode.Parent != null)
            {
                // TreeNode.Level counts from 0 at the roots, so this accepts any node three or
                // more levels below a root.
                if ((tvAvailableFields.SelectedNode.Level > 2 //level 2 are the category lookups like Model_Series or Part_Type
                    || tvAvailableFields.SelectedNode.Parent.Name == "CustomFunctions"
                    || tvAvailableFields.SelectedNode.Parent.Name == "GrilleQA"
                    || tvAvailableFields.SelectedNode.Name == "Series"
                    || tvAvailableFields.SelectedNode.Name == "ProductType"
                    || tvAvailableFields.SelectedNode.Name == "Shape"
                    || tvAvailableFields.SelectedNode.Name == "BaseProductType"
                    || tvAvailableFields.SelectedNode.Name == "ProductConfiguration"
                    || tvAvailableFields.SelectedNode.Name == "SubUnitType"
                    || tvAvailableFields.SelectedNode.Name == "GrilleApp"
                    || tvAvailableFields.SelectedNode.Name == "GrillePattern"
                    || tvAvailableFields.SelectedNode.Name == "SubUnitName"
                    || tvAvailableFields.SelectedNode.Name == "CustomSizing"
                    || tvAvailableFields.SelectedNode.Name == "WindowLocation"
                    || tvAvailableFields.SelectedNode.Name == "ShapeType"
                    || tvAvailableFields.SelectedNode.Parent.Name == "WindowDA"
                    || tvAvailableFields.SelectedNode.Parent.Name == "SecondaryTargets"))
                {
                    btnAssign.Enabled = true;
                }
                else
                {
                    btnAssign.Enabled = false;
                }
            }
            else
            {
                btnAssign.Enabled = false;
            }

            if (w != null)
            {
                w(this, new EventArgs());
            }
        }

        protected virtual void OnCurrentConditionsChanged(bool ShowValidationMessage)
        {
            if (x != null)
            {
                x(this, new EventArgs());
            }
        }

        /// <summary>
        /// Custom-function entries are only included in the rebuilt tree while a custom function
        /// type is set.
        /// </summary>
        protected virtual void OnCustomFunctionTypeChanged()
        {
            if (CustomFunctionType == CustomFunctionTypes.NotSet)
            {
                PopulateAvailableFieldTreeView(true, false);
            }
            else
            {
                PopulateAvailableFieldTreeView(true, true);
            }

            if (y != null)
            {
                y(this, new EventArgs());
            }
        }

        /// <summary>
        /// Each of these Show...Changed methods rebuilds the tree with custom entries included,
        /// whatever the custom function type, before invoking its own handler field.
        /// </summary>
        protected virtual void OnShowCustomSizingConditionsChanged()
        {
            PopulateAvailableFieldTreeView(true, true);
            if (z != null)
            {
                z(this, new EventArgs());
            }
        }

        protected virtual void OnShowWindowLocationConditionsChanged()
        {
            PopulateAvailableFieldTreeView(true, true);
            if (aa != null)
            {
                aa(this, new EventArgs());
            }
        }

        protected virtual void OnShowWindowQAConditionsChanged()
        {
            PopulateAvailableFieldTreeView(true, true);
            if (ab != null)
            {
                ab(this, new EventArgs());
            }
        }

        protected virtual void OnShowGrilleAppQAConditionsChanged()
        {
            PopulateAvailableFieldTreeView(true, true);
            if (ac != null)
            {
                ac(this, new EventArgs());
            }
        }

        protected virtual void OnShowWrappingQAConditionsChanged()
        {
          PopulateAvailableFieldTreeView(true, true);
          if (ad != null)
          {
            ad(this, new EventArgs());
          }
        }

        protected virtual void OnShowGrilleAppConditionsChanged()
        {
            PopulateAvailableFieldTreeView(true, true);
            if (ae != null)
            {
                ae(this, new EventArgs());
            }
        }

        protected virtual void OnShowGrillePatternConditionsChanged()
        {
            PopulateAvailableFieldTreeView(true, true);
            if (af != null)
            {
                af(this, new EventArgs());
            }
        }

        protected virtual void OnShowWindowDAConditionsChanged()
        {
            PopulateAvailableFieldTreeView(true, true);
            if (ag != null)
            {
                ag(this, new EventArgs());
            }
        }

        #endregion

        #region "Standard Events"

        #region "Controls Events"

        private void btnAssign_Click(object sender, EventArgs e)
        {
            AssignSelectedNode();
        }

        private void btnUnassign_Click(object sender, EventArgs e)
        {
            RemoveSelectedRow();
        }

        #endregion

        private void tvAvailableFields_AfterSelect(object sender, TreeViewEventArgs e)
        {
            OnCurrentAvailableFieldChanged();
        }

        /// <summary>
        /// Enter only assigns when the Assign button is enabled, so the keyboard follows the same
        /// node rules as OnCurrentAvailableFieldChanged.
        /// </summary>
        private void tvAvailableFields_KeyUp(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Return)
            {
                if (tvAvailableFields.SelectedNode != null)
                {
                    if (btnAssign.Enabled)
                    {
                        btnAssign_Click(sender, e);
                    }
                }
            }
        }

        /// <summary>
        /// A double-click follows the same enabled-button rule as Enter and the button itself.
        /// </summary>
        private void tvAvailableFields_DoubleClick(object sender, EventArgs e)
        {
            if (tvAvailableFields.SelectedNode != null)
            {
                if (btnAssign.Enabled)
                {
                    btnAssign_Click(sender, e);
                }
            }
        }

        /// <summary>
        /// Adding and removing rows pass false, while a cell value change passes true.
        /// </summary>
        private void iGridConditions_RowsAdded(object sender, DataGridViewRowsAddedEventArgs e)
        {
            OnCurrentConditionsChanged(false);
        }

        private void iGridConditions_CellValueChanged(object sender, DataGridViewCellEventArgs e)
        {
            OnCurrentConditionsChanged(true);
        }

        private void iGridConditions_RowsRemoved(object sender, DataGridViewRowsRemovedEventArgs e)
        {
            OnCurrentConditionsChanged(false);
        }

        private void tsbAddCase_Click(object sender, EventArgs e)
        {
            AddCase();
        }

        /// <summary>
        /// Moves the current item up one case: a real condition row moves into the previous case,
        /// while a group row swaps its whole case with the one before it. Case-1 rows, placeholders
        /// and case 1's group row are left alone.
        /// </summary>
        private void tsbMoveUp_Click(object sender, EventArgs e)
        {
            if (iGridConditions.CurRow != null)
            {
                if (iGridConditions.CurRow.Type == iGRowType.Normal && iGridConditions.CurRow.Tag.ToString() != "PlaceHolderRow" && (int)iGridConditions.CurRow.Cells["Case"].Value > 1)
                {
                    // The collapse state is saved before the Case value changes, because
                    // regrouping rebuilds the group rows.
                    SaveCollapseState();

                    iGridConditions.CurRow.Cells["Case"].Value = (int)iGridConditions.CurRow.Cells["Case"].Value - 1;

                    // A placeholder is added to the case the row left before the destination's
                    // placeholder is removed; the moved row is the real row that
                    // RemovePlaceHolderIfNeeded needs to find there.
                    AddPlaceHolderIfNeeded((int)iGridConditions.CurRow.Cells["Case"].Value + 1);
                    RemovePlaceHolderIfNeeded((int)iGridConditions.CurRow.Cells["Case"].Value);

                    iGridConditions.Group();

                    RestoreCollapseState();
                }
                else if (iGridConditions.CurRow.Type != iGRowType.Normal)
                {
                    // The case number is read from the group row's cell -1 text, starting two
                    // characters after the colon; a text ending ": 3" gives 3.
                    int iCaseNum = Convert.ToInt32(((String)iGridConditions.CurRow.Cells[-1].Value).Substring(((String)iGridConditions.CurRow.Cells[-1].Value).IndexOf(":") + 2));
                    if (iCaseNum > 1)
                    {
                        // This is a swap, not a shift: case N rows become N-1 and case N-1 rows
                        // become N, so no gap or merge appears.
                        foreach (iGRow oRow in iGridConditions.Rows)
                        {
                            if (oRow.Type == iGRowType.Normal)
                            {
                                if ((int)oRow.Cells["Case"].Value == iCaseNum)
                                {
                                    oRow.Cells["Case"].Value = iCaseNum - 1;
                                }
                                else if ((int)oRow.Cells["Case"].Value == iCaseNum - 1)
                                {
                                    oRow.Cells["Case"].Value = iCaseNum;
                                }
                            }
                        }

                        GroupAndKeepCollapseState();

                        // After regrouping, the group row for the new position N-1 is found and
                        // made current, so the moved group stays selected.
                        foreach (iGRow oRow in iGridConditions.Rows)
                        {
                            if (oRow.Type != iGRowType.Normal)
                            {
                                if (Convert.ToInt32(((String)oRow.Cells[-1].Value).Substring(((String)oRow.Cells[-1].Value).IndexOf(":") + 2)) == iCaseNum - 1)
                                {
                                    oRow.Cells[-1].Selected = true;
                                    iGridConditions.CurRow = oRow;
                                    break;
                                }
                            }
                        }
                    }
                }
            }
        }

        #endregion

        #endregion

    } // End Class

} // End Namespace
