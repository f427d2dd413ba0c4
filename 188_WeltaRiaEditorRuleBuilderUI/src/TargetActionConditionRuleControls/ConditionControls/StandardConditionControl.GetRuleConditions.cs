/*
 * Fills the conditions grid with the current conditions of a rule being edited. It checks each
 * condition field of the given SimpleRule and, for each one that is set, calls the matching
 * Populate helper to add a grid row. Most identifiers count as unset at zero, ProductConfiguration
 * and SubUnitType at -1, and SubUnitName and Source at null. Question sources are routed by
 * question type or condition type. Target rows for BOM-style rules are then added, chosen by
 * SourceRule.RuleType. Last, the rows are grouped, a placeholder may be removed, and the grid is
 * sorted by the Field column.
 */
using System;
using System.Windows.Forms;
using TenTec.Windows.iGridLib;
using WeltaRiaEditor.PKScriptGenerator;
using WeltaRiaEditor.TemplatesLogicCore;
using WeltaRia;

namespace WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.ConditionControls
{
    /// <summary>
    /// control used to describe conditions of a standard type of rule.
    /// </summary>
    public partial class StandardConditionControl : BaseControl
    {
        /// <summary>
        /// Grid that receives every condition row added below; its sort order is reset and
        /// reapplied at the end of GetRuleConditions.
        /// </summary>
        private iGrid iGridConditions;
        /// <summary>
        /// Method that handles the parsing of all the conditions of a rule for editing.
        /// </summary>
        private void GetRuleConditions(SimpleRule Rule)
        {
            // Each field below gets its own independent check, so a rule with several conditions
            // set gets one row for each of them.
            if (Rule.SeriesID != 0)
            {
                PopulateTemplateConditionRow(Rule, "Series", TemplateTypes.Series, Rule.SeriesID);
            }

            if (Rule.ProductType != 0)
            {
                PopulateTemplateConditionRow(Rule, "Product Type", TemplateTypes.ProductType, Rule.ProductType);
            }

            if (Rule.Shape != 0)
            {
                PopulateTemplateConditionRow(Rule, "Shape", TemplateTypes.Shape, Rule.Shape);
            }

            if (Rule.ShapeGroup != 0)
            {
                // ShapeGroup, CustomSizing and WindowLocation are passed as int and have their own
                // helpers, unlike the template-based rows that take a TemplateTypes value.
                PopulateShapeTypeConditionRow(Rule, (int)Rule.ShapeGroup);
            }

            // Here -1 marks the field as unset rather than 0, so a configuration cast to 0 still
            // produces a row.
            if ((int)Rule.ProductConfiguration != -1)
            {
                PopulateTemplateConditionRow(Rule, "Product Configuration", TemplateTypes.ProductConfiguration, Rule.ProductConfiguration);
            }

            if (Rule.BaseProductType != 0)
            {
                PopulateTemplateConditionRow(Rule, "Base Product Type", TemplateTypes.BaseProductType, Rule.BaseProductType);
            }

            if ((int)Rule.SubUnitType != -1)
            {
                PopulateTemplateConditionRow(Rule, "Sub Unit Type", TemplateTypes.SubUnitType, Rule.SubUnitType);
            }

            // Only null skips this row, since the test is a reference check and not a check on the
            // string's content.
            if (Rule.SubUnitName != null)
            {
                PopulateSubUnitNameConditionRow(Rule, "Sub Unit Name", Rule.SubUnitName);
            }

            if (Rule.CustomSizing != 0)
            {
                PopulateCustomSizingConditionRow(Rule, (int)Rule.CustomSizing);
            }

            if (Rule.WindowLocation != 0)
            {
                PopulateWindowLocationConditionRow(Rule, (int)Rule.WindowLocation);
            }

            if (Rule.CustomConditionFunctionID != 0)
            {
                // When the ID is set but the function object is null, the user gets a warning and
                // no row is added for it.
                if (Rule.CustomConditionFunction == null)
                {
                    MessageBox.Show("A custom condition that was assigned to this rule no longer exists, so it has been cleared from the rule definition.  " +
                        "If you need to determine what might have happened to this condition, cancel out of the rule builder form and check the description of the rule that is displayed.",
                        "Add/Edit Rules", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
                else
                {
                    // The function ID is handed over as a string, with the function's Name as the
                    // row's label.
                    PopulateCustomConditionRow(Rule, Rule.CustomConditionFunction.Name, Rule.CustomConditionFunctionID.ToString());
                }
            }

            //we have to parse the rule specifically and handle the case where they have a complex rule.
            if (Rule.Source != null)
            {
                // Grille and GrillePattern questions always take the grille row, whatever their
                // QuestionConditionType is.
                if (Rule.Source.Type == SimpleRuleQuestionTypes.Grille || Rule.Source.Type == SimpleRuleQuestionTypes.GrillePattern)
                {
                    PopulateGrilleConditionRow(Rule, Rule.Source);
                }
                else
                {
                    // Condition types other than these three fall through the switch and add no
                    // question row.
                    switch (Rule.Source.QuestionConditionType)
                    {
                        case QuestionConditionTypes.MultiChoiceAnswer:
                            PopulateMultiChoiceQuestionConditionRow(Rule, Rule.Source);
                            break;
                        case QuestionConditionTypes.FreeText:
                            PopulateFreeTextQuestionConditionRow(Rule, Rule.Source);
                            break;
                        case QuestionConditionTypes.FreeNumeric:
                            PopulateFreeNumericQuestionConditionRow(Rule, Rule.Source);
                            break;
                    }
                }
            }

            //target-specific conditions!
            switch (SourceRule.RuleType)
            {
                // This switch reads SourceRule.RuleType rather than the Rule parameter. For every
                // type listed, Rule is cast with "as BOMRule", so it is expected to be a BOMRule
                // here.
                case SimpleRuleTypes.BOMQuantity:
                case SimpleRuleTypes.AutoBOMAddition:
                case SimpleRuleTypes.AutoAssemblyReplacement:
                case SimpleRuleTypes.AutoPartReplacement:
                case SimpleRuleTypes.AutoBaseDrilling:
                case SimpleRuleTypes.AutoPartHiding:
                case SimpleRuleTypes.AutoPartForceHiding:
                case SimpleRuleTypes.AutoPartShowing:
                case SimpleRuleTypes.AutoPartForceShowing:
                case SimpleRuleTypes.AutoSubPartAddition:
                case SimpleRuleTypes.UserSubPartAddition:
                case SimpleRuleTypes.DisallowanceBOMTree:
                case SimpleRuleTypes.DisallowanceBOMTreeForceHiding:
                case SimpleRuleTypes.AutoPartReflexivePriceModifier:
                case SimpleRuleTypes.AutoPartReflexiveDefinition:
                case SimpleRuleTypes.AutoPartReflexiveQuantity:
                case SimpleRuleTypes.AutoSubAssemblyOmission:
                case SimpleRuleTypes.AutoSubPartOmission:
                case SimpleRuleTypes.AutoExactSubAssemblyReplacement:
                case SimpleRuleTypes.AutoExactSubPartReplacement:
                case SimpleRuleTypes.ShopDrawingQuantityFormulaCondition:
                case SimpleRuleTypes.DrillingDefinition:
                case SimpleRuleTypes.DrillingHole:
                case SimpleRuleTypes.DrillingRectangle:
                case SimpleRuleTypes.DeleteDrillingDefinition:
                case SimpleRuleTypes.DeleteDrillingHoles:
                case SimpleRuleTypes.DeleteDrillingHolesRectangle:

                    // An assembly ID above zero means a target assembly is set. The new question
                    // carries only its Type, which tells the helper what kind of target row to
                    // build.
                    if ((Rule as BOMRule).TargetAssemblyID > 0)
                    {
                        SimpleRuleQuestion targetBomAssemblyComponentQuestion = new SimpleRuleQuestion();
                        targetBomAssemblyComponentQuestion.Type = SimpleRuleQuestionTypes.TargetAssembly;
                        PopulateSecondaryTargetConditionRow(Rule as BOMRule, targetBomAssemblyComponentQuestion);
                    }
                    break;
            }

            switch (SourceRule.RuleType)
            {
                // These four types also appear in the previous switch, so a rule of one of them
                // can get both a target assembly row and a target part row.
                case SimpleRuleTypes.AutoPartReplacement:
                case SimpleRuleTypes.AutoPartReflexiveDefinition:
                case SimpleRuleTypes.AutoExactSubPartReplacement:
                case SimpleRuleTypes.DeleteDrillingHoles:
                    if ((Rule as BOMRule).TargetPartID > 0)
                    {
                        SimpleRuleQuestion bomPartComponentQuestion = new SimpleRuleQuestion();
                        bomPartComponentQuestion.Type = SimpleRuleQuestionTypes.TargetPart;
                        PopulateSecondaryTargetConditionRow(Rule as BOMRule, bomPartComponentQuestion);
                        break;
                    }
                    break;
            }

            // IsBOMRule is checked before the cast, so this row depends only on the rule being a
            // BOM rule with a base unit ID above zero, and not on its rule type.
            if (CoreRoutines.IsBOMRule(Rule) && (Rule as BOMRule).TargetBaseUnitID > 0)
            {
                SimpleRuleQuestion baseUnitComponentQuestion = new SimpleRuleQuestion();
                baseUnitComponentQuestion.Type = SimpleRuleQuestionTypes.TargetBaseUnit;
                PopulateSecondaryTargetConditionRow(Rule as BOMRule, baseUnitComponentQuestion);
            }

            // Grouping and placeholder removal run only after every row has been added, so the
            // grid's final layout covers all of the rows.
            GroupAndKeepCollapseState();
            RemovePlaceHolderIfNeeded(1);

            // Clearing first makes "Field" the only sort key, so keys left from an earlier call
            // cannot come before it.
            iGridConditions.SortObject.Clear();

            iGridConditions.SortObject.Add("Field", iGSortOrder.Ascending, iGSortType.String);

            // The sort runs last, after grouping, so the rows end up in ascending string order of
            // their Field values.
            iGridConditions.Sort();
        }
    }
}
