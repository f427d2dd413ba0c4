/*
 * Turns the rows of the conditions grid into a tree of SimpleRule objects on SourceRule, and keeps
 * the grid's case grouping in order. UpdateRuleConditions deletes the stored child rules of
 * SourceRule and clears its condition fields. It then walks the grid rows, filling a working rule
 * from each row and starting a fresh rule whenever a field repeats; the rules of one case are
 * collected as anded rules, and each finished case is pushed as an or rule. The grid helpers add
 * cases, remove rows or whole cases, put placeholder rows into empty cases and regroup the grid,
 * always through GroupAndKeepCollapseState, which saves each case's expanded state in
 * m_dicCollapseState keyed by case number and restores it after Group. GetFieldAuxValue builds a
 * position key from up to four tree node keys of tvAvailableFields.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using TenTec.Windows.iGridLib;
using WeltaRia;
using WeltaRiaEditor.PKScriptGenerator;
using WeltaRiaEditor.TemplatesLogicCore;

namespace WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.ConditionControls
{
    public partial class StandardConditionControl : BaseControl
    {
        #region Private Methods

        /// <summary>
        /// Rebuilds the conditions of SourceRule from iGridConditions; the ShowValidationMessage
        /// parameter is not read here. Rows in one grid case become an AND chain and separate cases
        /// become OR branches. The rule built from the last row ends up as the root rule, carrying
        /// both lists.
        /// </summary>
        private void UpdateRuleConditions(bool ShowValidationMessage)
        {
            string sValue, sAuxValue;
            BOMLookupColumnTypes iColumnType;
            TemplateTypes iTemplateType;
            SimpleRuleQuestionTypes iSourceQuestionType;
            string[] auxValues;
            // Set once a question, grille or dimension row has filled the working rule's Source,
            // so that the next such row starts a new rule; each rule holds a single source.
            bool bPreserveMultiQuestionRules = false;

            // m_iNumOfAndOrRules is reset here and is not otherwise touched in this method.
            m_iNumOfAndOrRules = 0;

            // Remove existing ors first
            if (SourceRule.OrRules != null)
            {
                // Child rules with an ID above zero are deleted through CoreRoutines before the
                // lists are replaced; rules with an ID of zero or less are not passed to
                // DeleteRule and go away with the old lists.
                foreach (SimpleRule oOrRule in SourceRule.OrRules)
                {
                    if (oOrRule.AndedRules != null)
                    {
                        // Each or branch holds its own and chain, so those children are deleted
                        // before the branch itself.
                        foreach (SimpleRule oAndRule in oOrRule.AndedRules)
                        {
                            if (oAndRule.ID > 0)
                            {
                                CoreRoutines.DeleteRule(oAndRule);
                            }
                        }
                    }
                    if (oOrRule.ID > 0)
                    {
                        CoreRoutines.DeleteRule(oOrRule);
                    }
                }
            }

            // Remove existing ands next
            if (SourceRule.AndedRules != null)
            {
                foreach (SimpleRule oAndRule in SourceRule.AndedRules)
                {
                    if (oAndRule.ID > 0)
                    {
                        CoreRoutines.DeleteRule(oAndRule);
                    }
                }
            }


            // Fresh empty lists replace the old ones; the loop below does not add to these, as the
            // new lists are built in oCurAndedRules and oCurOrRules and hung on the root at the
            // end.
            SourceRule.AndedRules = new SimpleRuleList();
            SourceRule.OrRules = new SimpleRuleList();

            // Every condition field goes back to its unset value so only fields present in the
            // grid survive the rebuild; the loop's "already set" checks compare against these same
            // unset values.
            SourceRule.SeriesID = 0;
            SourceRule.ProductType = ProductTypes.NotSpecified;
            SourceRule.Shape = WindowTypes.NotSet;
            SourceRule.BaseProductType = ProductTypes.NotSpecified;
            SourceRule.ProductConfiguration = ProductConfigurations.None;
            SourceRule.SubUnitType = SubUnitTypes.NotSpecified;
            SourceRule.SubUnitName = null;
            SourceRule.CustomConditionFunctionID = 0;
            SourceRule.CustomConditionFunction = null;
            SourceRule.CustomSizing = CustomSizings.NotSpecified;
            SourceRule.WindowLocation = StandardWindowLocations.NotSpecified;
            SourceRule.ShapeGroup = ShapeGroups.NotSpecified;

            // The ID of the current condition designation is kept so it can be put back on the
            // rebuilt root rule after ConditionTypes is replaced with the default set.
            int iConditionID = SourceRule.ConditionTypes.ID;
            SourceRule.ConditionTypes = SimpleRuleConditionDesignations.GetDefault();

            // For BOM rules the target fields that the grid can supply as conditions are cleared
            // as well: the part only for include and exclude rule types, the assembly for the
            // listed costing, pricing, hardware, commodity, fab and include or exclude types, and
            // the base unit for every BOM rule.
            if (CoreRoutines.IsBOMRule(SourceRule))
            {
                switch (SourceRule.RuleType)
                {
                    case SimpleRuleTypes.Include:
                    case SimpleRuleTypes.Exclude:
                    case SimpleRuleTypes.ConditionalInclude:
                    case SimpleRuleTypes.ConditionalExclude:
                        ((BOMRule)SourceRule).TargetPartID = 0;
                        ((BOMRule)SourceRule).TargetPart = null;
                        break;
                }
                switch (SourceRule.RuleType)
                {
                    case SimpleRuleTypes.SetCosting:
                    case SimpleRuleTypes.SetMaterialCost:
                    case SimpleRuleTypes.SetLaborCost:
                    case SimpleRuleTypes.SetFab:
                    case SimpleRuleTypes.Include:
                    case SimpleRuleTypes.Exclude:
                    case SimpleRuleTypes.ConditionalInclude:
                    case SimpleRuleTypes.ConditionalExclude:
                    case SimpleRuleTypes.SetPricing:
                    case SimpleRuleTypes.SetPricingMargin:
                    case SimpleRuleTypes.SetPricingGroup:
                    case SimpleRuleTypes.SetPricingFactor:
                    case SimpleRuleTypes.SetHardware:
                    case SimpleRuleTypes.CopyHardware:
                    case SimpleRuleTypes.SetCommodity:
                    case SimpleRuleTypes.FabLock:
                        ((BOMRule)SourceRule).TargetAssemblyID = 0;
                        ((BOMRule)SourceRule).TargetAssembly = null;
                        break;
                }
                ((BOMRule)SourceRule).TargetBaseUnitID = 0;
                ((BOMRule)SourceRule).TargetBaseUnit = null;
            }

            // Casting to int drops any fractional part of the order, so 3.7 becomes 3.0 and -2.5
            // becomes -2.0.
            SourceRule.RuleOrder = Convert.ToSingle((int)SourceRule.RuleOrder);
            // Working lists: oCurAndedRules collects the rules of the case being read, oCurOrRules
            // collects finished cases.
            SimpleRuleList oCurAndedRules = new SimpleRuleList();
            SimpleRuleList oCurOrRules = new SimpleRuleList();

            // The working rule that rows write into; it is replaced whenever a row needs a field
            // that is already set on it.
            SimpleRule oRuleToUse = SetupNewRuleToUse();

            foreach (iGRow row in iGridConditions.Rows)
            {
                // Only condition rows are read, skipping group header rows and the placeholder
                // rows that stand in for empty cases. Every Normal row must carry a tag, since
                // ToString is called on it.
                if (row.Type == iGRowType.Normal && row.Tag.ToString() != "PlaceHolderRow")
                {
                    // The tag is a caret-separated list: index 1 holds the lookup column type
                    // (empty for fields picked by name), index 2 the question type, template type
                    // or custom function ID, and index 3 onward the question or dimension GUID,
                    // names and condition type, or the custom function name.
                    auxValues = row.Tag.ToString().Split("^".ToCharArray());                    
                    if (row.Cells["Value"].Value != null)
                    {
                        // Value holds the stored key or code that is converted to an ID or enum
                        // below, while Text is the displayed text, used as the name of BOM objects
                        // and of grille answers.
                        sValue = row.Cells["Value"].Value.ToString();
                        sAuxValue = row.Cells["Value"].Text;
                    }
                    else
                    {
                        sValue = null;
                        sAuxValue = null;
                    }
                    string sFieldType = "";

                    // An empty column type means the field is recognised by the text of its Field
                    // cell in the else branch.
                    if (auxValues[1] != "")
                    {
                        // Convert.ToInt32 throws if the tag text is not a number, so each typed
                        // row must carry a numeric column type.
                        iColumnType = (BOMLookupColumnTypes)Convert.ToInt32(auxValues[1]);
                        switch (iColumnType)
                        {
                            case BOMLookupColumnTypes.BOM:
                                // If the target already exists start a new Rule (only one of each type per rule, special case for before, after or in)
                                iSourceQuestionType = (SimpleRuleQuestionTypes)Convert.ToInt32(auxValues[2]);
                                switch (iSourceQuestionType)
                                {
                                    // Each target can appear once per rule. Rows with assembly 10
                                    // and then assembly 12 give two rules, one per assembly, while
                                    // assembly 10 followed by part 5 share one rule.
                                    case SimpleRuleQuestionTypes.TargetAssembly:
                                        if (((BOMRule)oRuleToUse).TargetAssemblyID != 0)
                                        {
                                            oRuleToUse = SetupNewRuleToUse();
                                            // The new rule's Source is empty, so the flag resets
                                            // with it; the same reset follows every
                                            // SetupNewRuleToUse call in this loop.
                                            bPreserveMultiQuestionRules = false;
                                        }
                                        ((BOMRule)oRuleToUse).TargetAssemblyID = Convert.ToInt32(sValue);
                                        ((BOMRule)oRuleToUse).TargetAssembly = new WeltaRiaEditor.PKScriptGenerator.BOMAssembly(Convert.ToInt32(sValue), sAuxValue);
                                        sFieldType = "TargetAssembly";
                                        break;
                                    case SimpleRuleQuestionTypes.TargetBaseUnit:
                                        if (((BOMRule)oRuleToUse).TargetBaseUnitID != 0)
                                        {
                                            oRuleToUse = SetupNewRuleToUse();
                                            bPreserveMultiQuestionRules = false;
                                        }

                                        ((BOMRule)oRuleToUse).TargetBaseUnitID = Convert.ToInt32(sValue);
                                        ((BOMRule)oRuleToUse).TargetBaseUnit = new WeltaRiaEditor.PKScriptGenerator.BOMBaseUnit(Convert.ToInt32(sValue), sAuxValue);
                                        sFieldType = "TargetBaseUnit";
                                        break;
                                    case SimpleRuleQuestionTypes.TargetPart:
                                        if (((BOMRule)oRuleToUse).TargetPartID != 0)
                                        {
                                            oRuleToUse = SetupNewRuleToUse();
                                            bPreserveMultiQuestionRules = false;
                                        }

                                        ((BOMRule)oRuleToUse).TargetPartID = Convert.ToInt32(sValue);
                                        ((BOMRule)oRuleToUse).TargetPart = new WeltaRiaEditor.PKScriptGenerator.BOMPart(Convert.ToInt32(sValue), sAuxValue);
                                        sFieldType = "TargetPart";
                                        break;
                                }
                                break;
                            case BOMLookupColumnTypes.Template:
                                iTemplateType = (TemplateTypes)Convert.ToInt32(auxValues[2]);
                                switch (iTemplateType)
                                {
                                    // Template rows follow the same pattern: a template kind
                                    // already set on the working rule starts a new rule before the
                                    // value is stored.
                                    case TemplateTypes.Series:
                                        if (oRuleToUse.SeriesID != 0)
                                        {
                                            oRuleToUse = SetupNewRuleToUse();
                                            bPreserveMultiQuestionRules = false;
                                        }
                                        oRuleToUse.SeriesID = Convert.ToInt32(sValue);
                                        sFieldType = "Series Template";
                                        break;
                                    case TemplateTypes.ProductType:
                                        if (oRuleToUse.ProductType != ProductTypes.NotSpecified)
                                        {
                                            oRuleToUse = SetupNewRuleToUse();
                                            bPreserveMultiQuestionRules = false;
                                        }
                                        oRuleToUse.ProductType = (ProductTypes)Convert.ToInt32(sValue);
                                        sFieldType = "Product Type Template";
                                        break;
                                    case TemplateTypes.Shape:
                                        if (oRuleToUse.Shape != WindowTypes.NotSet)
                                        {
                                            oRuleToUse = SetupNewRuleToUse();
                                            bPreserveMultiQuestionRules = false;
                                        }
                                        oRuleToUse.Shape = (WindowTypes)Convert.ToInt32(sValue);
                                        sFieldType = "Shape Template";
                                        break;
                                    case TemplateTypes.BaseProductType:
                                        if (oRuleToUse.BaseProductType != ProductTypes.NotSpecified)
                                        {
                                            oRuleToUse = SetupNewRuleToUse();
                                            bPreserveMultiQuestionRules = false;
                                        }                                        
                                        oRuleToUse.BaseProductType = (ProductTypes)Convert.ToInt32(sValue);
                                        sFieldType = "Base Product Type Template";
                                        break;
                                    case TemplateTypes.ProductConfiguration:
                                        if (oRuleToUse.ProductConfiguration != ProductConfigurations.None)
                                        {
                                            oRuleToUse = SetupNewRuleToUse();
                                            bPreserveMultiQuestionRules = false;
                                        }
                                        oRuleToUse.ProductConfiguration = (ProductConfigurations)Convert.ToInt32(sValue);
                                        sFieldType = "Product Configuration Template";
                                        break;
                                    case TemplateTypes.SubUnitType:
                                        if (oRuleToUse.SubUnitType != SubUnitTypes.NotSpecified)
                                        {
                                            oRuleToUse = SetupNewRuleToUse();
                                            bPreserveMultiQuestionRules = false;
                                        }
                                        oRuleToUse.SubUnitType = (SubUnitTypes)Convert.ToInt32(sValue);
                                        sFieldType = "Sub Unit Type Template";
                                        break;
                                }
                                break;
                            // Question, grille and dimension rows all write into the single Source
                            // of the rule, so once one has filled it a new rule is started.
                            case BOMLookupColumnTypes.Question:
                            case BOMLookupColumnTypes.GrilleApp:
                            case BOMLookupColumnTypes.GrillePattern:
                            case BOMLookupColumnTypes.Dimension:
                                if (bPreserveMultiQuestionRules)
                                {
                                    oRuleToUse = SetupNewRuleToUse();
                                    bPreserveMultiQuestionRules = false;
                                }
                                if (iColumnType == BOMLookupColumnTypes.Question)
                                {
                                    // Question tags carry the GUID at index 3, the group name at
                                    // 4, the question name at 5 and the condition type at 6; an
                                    // unparsable GUID or number throws here.
                                    oRuleToUse.Source.QuestionID = new Guid(auxValues[3]);
                                    oRuleToUse.Source.GroupName = auxValues[4];
                                    oRuleToUse.Source.QuestionName = auxValues[5];
                                    oRuleToUse.Source.QuestionConditionType = (QuestionConditionTypes)Int32.Parse(auxValues[6]);
                                    oRuleToUse.Source.Type = (SimpleRuleQuestionTypes)Convert.ToInt32(auxValues[2]);
                                    if (m_bSetVisibilityColumnData)
                                    {
                                        // The visibility cell is cast to bool, so it must hold a
                                        // bool whenever m_bSetVisibilityColumnData is set.
                                        oRuleToUse.Source.CheckVisibility = (bool)row.Cells[COLKEY_VISIBILITY].Value;
                                    }
                                    // Multi-choice conditions compare by answer name. Free text and
                                    // free numeric conditions compare by answer value. Any
                                    // other condition type stores neither.
                                    switch (oRuleToUse.Source.QuestionConditionType)
                                    {
                                        case QuestionConditionTypes.MultiChoiceAnswer:
                                            oRuleToUse.Source.AnswerName = sValue;
                                            break;
                                        case QuestionConditionTypes.FreeText:
                                        case QuestionConditionTypes.FreeNumeric:
                                            oRuleToUse.Source.AnswerValue = sValue;
                                            break;
                                    }
                                    sFieldType = "Simple Rule Question";
                                }
                                else if (iColumnType == BOMLookupColumnTypes.GrilleApp)
                                {
                                    // Grille rows keep both the stored value and the displayed
                                    // text, and set no question GUID.
                                    oRuleToUse.Source.AnswerValue = sValue;
                                    oRuleToUse.Source.AnswerName = sAuxValue;
                                    oRuleToUse.Source.Type = SimpleRuleQuestionTypes.GrilleApp;
                                    sFieldType = "Grille App";
                                }
                                else if (iColumnType == BOMLookupColumnTypes.GrillePattern)
                                {
                                    oRuleToUse.Source.AnswerValue = sValue;
                                    oRuleToUse.Source.AnswerName = sAuxValue;
                                    oRuleToUse.Source.Type = SimpleRuleQuestionTypes.GrillePattern;
                                    sFieldType = "Grille Pattern";
                                }
                                else if (iColumnType == BOMLookupColumnTypes.Dimension)
                                {
                                    // Dimension tags are one entry shorter than question tags:
                                    // GUID at 3, name at 4 and condition type at 5.
                                    oRuleToUse.Source.DimensionID = new Guid(auxValues[3]);
                                    oRuleToUse.Source.DimensionName = auxValues[4];
                                    oRuleToUse.Source.QuestionConditionType = (QuestionConditionTypes)Int32.Parse(auxValues[5]);
                                    oRuleToUse.Source.Type = (SimpleRuleQuestionTypes)Convert.ToInt32(auxValues[2]);
                                    if (m_bSetVisibilityColumnData)
                                    {
                                        oRuleToUse.Source.CheckVisibility = (bool)row.Cells[COLKEY_VISIBILITY].Value;
                                    }
                                    switch (oRuleToUse.Source.QuestionConditionType)
                                    {
                                        case QuestionConditionTypes.MultiChoiceAnswer:
                                            oRuleToUse.Source.AnswerName = sValue;
                                            break;
                                        case QuestionConditionTypes.FreeText:
                                        case QuestionConditionTypes.FreeNumeric:
                                            oRuleToUse.Source.AnswerValue = sValue;
                                            break;
                                    }
                                    sFieldType = "Simple Rule Dimension";
                                }                                
                                // Marks the Source as filled so the next question, grille or
                                // dimension row begins a new rule.
                                if (bPreserveMultiQuestionRules == false)
                                {
                                    bPreserveMultiQuestionRules = true;
                                }
                                break;
                            case BOMLookupColumnTypes.CustomFunction:
                                // If the target already exists start a new Rule (only one of each type per rule, special case for before, after or in)
                                if (oRuleToUse.CustomConditionFunctionID != 0)
                                {
                                    oRuleToUse = SetupNewRuleToUse();
                                    bPreserveMultiQuestionRules = false;
                                }

                                // The function ID and name come from the row tag, not from the
                                // Value cell.
                                oRuleToUse.CustomConditionFunctionID = Convert.ToInt32(auxValues[2]);
                                oRuleToUse.CustomConditionFunction = new WeltaRiaEditor.PKScriptGenerator.CustomFunction(Convert.ToInt32(auxValues[2]), auxValues[3], CustomFunctionTypes.Condition);
                                sFieldType = "Custom Function";
                                break;
                        }
                    }
                    else
                    {
                        // These four fields are matched by the Field cell's text; a row whose text
                        // matches none leaves sFieldType empty, and no condition slot is set
                        // below.
                        if (row.Cells["Field"].Value.ToString() == "Sub Unit Name")
                        {
                            if (oRuleToUse.SubUnitName != null)
                            {
                                oRuleToUse = SetupNewRuleToUse();
                                bPreserveMultiQuestionRules = false;
                            }

                            // SubUnitName uses null as its unset value, unlike the enum fields,
                            // which use NotSpecified.
                            oRuleToUse.SubUnitName = sValue;
                            sFieldType = "Sub Unit Name";
                        }
                        else if (row.Cells["Field"].Value.ToString() == "Custom Sizing")
                        {
                            if (oRuleToUse.CustomSizing != CustomSizings.NotSpecified)
                            {
                                oRuleToUse = SetupNewRuleToUse();
                                bPreserveMultiQuestionRules = false;
                            }

                            oRuleToUse.CustomSizing = (CustomSizings)Convert.ToInt32(sValue);
                            sFieldType = "Custom Sizing";
                        }
                        else if (row.Cells["Field"].Value.ToString() == "Window Location")
                        {
                            if (oRuleToUse.WindowLocation != StandardWindowLocations.NotSpecified)
                            {
                                oRuleToUse = SetupNewRuleToUse();
                                bPreserveMultiQuestionRules = false;
                            }
                            oRuleToUse.WindowLocation = (StandardWindowLocations)Convert.ToInt32(sValue);
                            sFieldType = "Window Location";
                        }
                        else if (row.Cells["Field"].Value.ToString() == "Shape Type")
                        {
                            if (oRuleToUse.ShapeGroup != ShapeGroups.NotSpecified)
                            {
                                oRuleToUse = SetupNewRuleToUse();
                                bPreserveMultiQuestionRules = false;
                            }
                            oRuleToUse.ShapeGroup = (ShapeGroups)Convert.ToInt32(sValue);
                            sFieldType = "Shape Type";
                        }
                    }

                    // The Relationship text must be a ConditionTypes member name; Enum.Parse
                    // throws on any other text.
                    string sRowJoinOperation = row.Cells["Relationship"].Value.ToString();
                    ConditionTypes myRelationship = (ConditionTypes)Enum.Parse(typeof(ConditionTypes), sRowJoinOperation);

                    // sFieldType picks which slot of the working rule's ConditionTypes takes the
                    // relationship. All four source kinds share SourceQuestionCondition because
                    // they share the one Source.
                    switch (sFieldType)
                    {
                        case "Series Template":
                            oRuleToUse.ConditionTypes.SeriesCondition = myRelationship;
                            break;
                        case "Product Type Template":
                            oRuleToUse.ConditionTypes.ProductTypeCondition = myRelationship;
                            break;
                        case "Shape Template":
                            oRuleToUse.ConditionTypes.ShapeCondition = myRelationship;
                            break;
                        case "Base Product Type Template":
                            oRuleToUse.ConditionTypes.BaseProductTypeCondition = myRelationship;
                            break;
                        case "Product Configuration Template":
                            oRuleToUse.ConditionTypes.ProductConfigurationCondition = myRelationship;
                            break;
                        case "Sub Unit Type Template":
                            oRuleToUse.ConditionTypes.SubUnitTypeCondition = myRelationship;
                            break;
                        case "Simple Rule Question":
                        case "Simple Rule Dimension":
                        case "Grille App":
                        case "Grille Pattern":
                            oRuleToUse.ConditionTypes.SourceQuestionCondition = myRelationship;
                            break;
                        case "Sub Unit Name":
                            oRuleToUse.ConditionTypes.SubUnitNameCondition = myRelationship;
                            break;
                        case "Custom Sizing":
                            oRuleToUse.ConditionTypes.CustomSizingCondition = myRelationship;
                            break;
                        case "Custom Function":
                            oRuleToUse.ConditionTypes.CustomConditionCondition = myRelationship;
                            break;
                        case "Window Location":
                            oRuleToUse.ConditionTypes.WindowLocationCondition = myRelationship;
                            break;
                        case "TargetAssembly":
                            oRuleToUse.ConditionTypes.TargetAssemblyCondition = myRelationship;
                            break;
                        case "TargetBaseUnit":
                            oRuleToUse.ConditionTypes.TargetBaseUnitCondition = myRelationship;
                            break;
                        case "TargetPart":
                            oRuleToUse.ConditionTypes.TargetPartCondition = myRelationship;
                            break;
                        case "Shape Type":
                            oRuleToUse.ConditionTypes.ShapeGroupCondition = myRelationship;
                            break;
                    }


                    // Deal with And or Or execution
                    if (row.Index < (iGridConditions.Rows.Count - 1) && iGridConditions.Rows[row.Index + 1].Type == iGRowType.Normal)
                    {
                        // A following Normal row means the case goes on, so the working rule joins
                        // the and chain as an evaluated rule. Contains keeps a rule that several
                        // rows fill from being added twice.
                        if (!oCurAndedRules.Contains(oRuleToUse))
                        {
                            oRuleToUse.Action = SRActions.Evaluate;
                            oCurAndedRules.Add(oRuleToUse);
                        }
                    }
                    else if (row.Index < (iGridConditions.Rows.Count - 1))
                    {
                        // Move it to the Or Rules and reset for another And Rule
                        if (oCurAndedRules.Contains(oRuleToUse))
                        {
                            // The next row is a group header, so this case ends here. The working
                            // rule is taken out of the chain because it becomes the head of the or
                            // branch rather than one of its members.
                            oCurAndedRules.Remove(oRuleToUse);
                        }
                        // The chain is handed over and then replaced, not cleared, since the
                        // branch keeps that list. Example: rows header 1, A, B, header 2, C, where
                        // A and B are questions. A's rule joins the chain, B starts a new rule and
                        // at the header becomes an or branch with A anded, and C, the last row,
                        // becomes the root below.
                        oRuleToUse.AndedRules = oCurAndedRules;
                        oCurAndedRules = new SimpleRuleList();
                        oRuleToUse.Action = SRActions.None;
                        oCurOrRules.Add(oRuleToUse);
                        oRuleToUse = SetupNewRuleToUse();
                        bPreserveMultiQuestionRules = false;
                    }
                }
            }

            // Check the last one
            if (oCurAndedRules.Contains(oRuleToUse))
            {
                // The last grid row takes neither branch above, so its rule is still the working
                // rule. It is removed from both lists because it becomes the root and must not
                // also be its own child.
                oCurAndedRules.Remove(oRuleToUse);
            }
            if (oCurOrRules.Contains(oRuleToUse))
            {
                oCurOrRules.Remove(oRuleToUse);
            }
            // The root takes SourceRule's action, ID and saved condition designation ID, so it
            // keeps the identity of the rule being edited while the or and and lists hang beneath
            // it.
            oRuleToUse.Action = SourceRule.Action;
            oRuleToUse.ID = SourceRule.ID;
            oRuleToUse.ConditionTypes.ID = iConditionID;
            oRuleToUse.OrRules = oCurOrRules;
            oRuleToUse.AndedRules = oCurAndedRules;
            // Runs last, once the ID, action, condition ID and both lists are already set on the
            // root.
            CopyCommonRuleProperties(oRuleToUse, SourceRule);
        }

        /// <summary>
        /// Builds a position key for a field from up to four tree node keys, one level per key,
        /// each written as a prefix plus the node index padded to four digits. Example: sNode1 at
        /// index 2 and sNode2 at index 15, with sNode3 and sNode4 empty, gives PN0002SN0015. An
        /// empty key ends the path; a key that is not found appends PNDELETED or SNDELETED and ends
        /// it.
        /// </summary>
        private string GetFieldAuxValue(string sNode1, string sNode2, string sNode3, string sNode4)
        {
            string sAuxValue = "";

            // The TreeNodeCollection string indexer looks a node up by its key and returns null
            // when none matches, which these null checks depend on.
            if (sNode1 != "" && tvAvailableFields.Nodes[sNode1] != null)
            {
                // Product Info Node
                sAuxValue = "PN" + tvAvailableFields.Nodes[sNode1].Index.ToString().PadLeft(4, '0');
                if (sNode2 != "" && tvAvailableFields.Nodes[sNode1].Nodes[sNode2] != null)
                {
                    // Product Info Sub Node
                    sAuxValue += "SN" + tvAvailableFields.Nodes[sNode1].Nodes[sNode2].Index.ToString().PadLeft(4, '0');
                    if (sNode3 != "" && tvAvailableFields.Nodes[sNode1].Nodes[sNode2].Nodes[sNode3] != null)
                    {
                        // Product Info Sub Node Sub Node
                        sAuxValue += "SN" + tvAvailableFields.Nodes[sNode1].Nodes[sNode2].Nodes[sNode3].Index.ToString().PadLeft(4, '0');
                        if (sNode4 != "" && tvAvailableFields.Nodes[sNode1].Nodes[sNode2].Nodes[sNode3].Nodes[sNode4] != null)
                        {
                            // Product Info Sub Node Sub Node Sub Node (Dimensions have gotten this deep)
                            sAuxValue += "SN" + tvAvailableFields.Nodes[sNode1].Nodes[sNode2].Nodes[sNode3].Nodes[sNode4].Index.ToString().PadLeft(4, '0');
                        }
                        else if (sNode4 != "")
                        {
                            sAuxValue += "SNDELETED";
                        }
                    }
                    else if (sNode3 != "")
                    {
                        sAuxValue += "SNDELETED";
                    }
                }
                else if (sNode2 != "")
                {
                    sAuxValue += "SNDELETED";
                }
            }
            else if (sNode1 != "")
            {
                sAuxValue += "PNDELETED";
            }
            return sAuxValue;
        }

        /// <summary>
        /// Starts a new OR case: bumps the case counter, adds a read-only placeholder row carrying
        /// the new case number, selects it and regroups so the case appears under its own header.
        /// </summary>
        private void AddCase()
        {
            m_iCurrentCase++;
            iGRow newRow = iGridConditions.Rows.Add();
            newRow.ReadOnly = iGBool.True;
            newRow.Cells["Case"].Value = m_iCurrentCase;
            newRow.Cells["Field"].Value = "Add a condition to this case";
            newRow.Tag = "PlaceHolderRow";
            iGridConditions.Cols["Case"].Text = "OR Case";
            SelectNewCondition(newRow);
            GroupAndKeepCollapseState();
        }

        /// <summary>
        /// Records, for each group header row, whether it is expanded, keyed by the Case value of
        /// the row right below it. Only the first header seen for a case is kept, and a header with
        /// no row below is skipped.
        /// </summary>
        private void SaveCollapseState()
        {
            foreach (iGRow row in iGridConditions.Rows)
            {
                if (row.Type != iGRowType.Normal)
                {
                    if (iGridConditions.Rows.Count > row.Index + 1 && iGridConditions.Rows[row.Index + 1].Cells["Case"].Value != null && !m_dicCollapseState.ContainsKey(iGridConditions.Rows[row.Index + 1].Cells["Case"].Value.ToString()))
                    {
                        m_dicCollapseState.Add(iGridConditions.Rows[row.Index + 1].Cells["Case"].Value.ToString(), row.Expanded);
                    }
                }
            }
        }

        /// <summary>
        /// Applies the saved states to the regrouped headers by the same case key, labels the first
        /// header, then empties the dictionary so the next save starts clean.
        /// </summary>
        private void RestoreCollapseState()
        {
            foreach (iGRow row in iGridConditions.Rows)
            {
                if (row.Type != iGRowType.Normal)
                {
                    if (iGridConditions.Rows.Count > row.Index && m_dicCollapseState.ContainsKey(iGridConditions.Rows[row.Index + 1].Cells["Case"].Value.ToString()))
                    {
                        row.Expanded = m_dicCollapseState[iGridConditions.Rows[row.Index + 1].Cells["Case"].Value.ToString()];
                    }
                }
            }

            if (iGridConditions.Rows.Count > 0 && iGridConditions.Rows[0].Type != iGRowType.Normal)
            {
                // Gives the first header the same "Case: n" text form that RemoveSelectedRow
                // parses.
                iGridConditions.Rows[0].Cells[-1].Value = "Case: 1";
            }

            m_dicCollapseState = new Dictionary<string, bool>();
        }

        /// <summary>
        /// Regrouping is wrapped in a save and a restore so each case keeps its expanded or
        /// collapsed state; the order of the three calls matters, as the restore reads what the
        /// save stored.
        /// </summary>
        private void GroupAndKeepCollapseState()
        {
            SaveCollapseState();
            iGridConditions.Group();
            RestoreCollapseState();
        }

        /// <summary>
        /// Clears every selected cell and row first so that only the new row's Field cell ends up
        /// selected, then makes it the current row and focuses the grid.
        /// </summary>
        private void SelectNewCondition(iGRow oNewRow)
        {
            foreach (iGCell cell in iGridConditions.SelectedCells)
            {
                cell.Selected = false;
            }
            foreach (iGRow row in iGridConditions.SelectedRows)
            {
                row.Selected = false;
            }
            oNewRow.Cells["Field"].Selected = true;
            iGridConditions.CurRow = oNewRow;
            iGridConditions.Focus();
        }

        /// <summary>
        /// Removes the current row. A condition row is removed on its own, and its case gets a
        /// placeholder if left empty; a group header removes every condition row of its case before
        /// CleanUpCases runs. A placeholder row is not removed here. The grid is regrouped
        /// afterwards whenever there is a current row.
        /// </summary>
        private void RemoveSelectedRow()
        {
            if (iGridConditions.CurRow != null)
            {
                if (iGridConditions.CurRow.Type == iGRowType.Normal)
                {
                    if (iGridConditions.CurRow.Tag.ToString() != "PlaceHolderRow")
                    {
                        // The case number is read before removal since the row is gone afterwards;
                        // the cell must hold an int for this cast.
                        int iCaseToAddTo = (int)iGridConditions.CurRow.Cells["Case"].Value;
                        iGridConditions.Rows.RemoveAt(iGridConditions.CurRow.Index);
                        AddPlaceHolderIfNeeded(iCaseToAddTo);
                    }
                }
                else
                {
                    string currentCase = "";
                    // The header text has the form "Case: n"; skipping the colon and the space
                    // after it leaves the case number, so "Case: 3" gives 3.
                    currentCase = iGridConditions.CurRow.Cells[-1].Value.ToString().Substring(iGridConditions.CurRow.Cells[-1].Value.ToString().IndexOf(':') + 2);
                    // Walks from the last row down to the header so that each RemoveAt only shifts
                    // rows already visited.
                    for (int i = iGridConditions.Rows.Count - 1; i >= iGridConditions.CurRow.Index; i--)
                    {
                        if (iGridConditions.Rows[i].Type == iGRowType.Normal && iGridConditions.Rows[i].Cells["Case"].Value.ToString() == currentCase)
                        {
                            iGridConditions.Rows.RemoveAt(i);
                        }
                    }
                    CleanUpCases();
                }
                GroupAndKeepCollapseState();
            }
        }

        /// <summary>
        /// Adds a read-only placeholder row for iCaseToAddTo when no Normal row of that case is
        /// left, so an emptied case still shows in the grid. Placeholder rows count as Normal rows
        /// here, so a case that still has one does not get another.
        /// </summary>
        private void AddPlaceHolderIfNeeded(int iCaseToAddTo)
        {
            bool bAtLeastOne = false;
            foreach (iGRow row in iGridConditions.Rows)
            {
                // The Case cell is unboxed as int, so every Normal row must hold an int there.
                if (row.Type == iGRowType.Normal && (int)row.Cells["Case"].Value == iCaseToAddTo)
                {
                    bAtLeastOne = true;
                    break;
                }
            }
            if (!bAtLeastOne)
            {
                iGRow newRow = iGridConditions.Rows.Add();
                newRow.ReadOnly = iGBool.True;
                newRow.Cells["Case"].Value = iCaseToAddTo;
                newRow.Cells["Field"].Value = "Add a condition to this case";
                newRow.Tag = "PlaceHolderRow";
            }
        }

        #endregion
    }
}
