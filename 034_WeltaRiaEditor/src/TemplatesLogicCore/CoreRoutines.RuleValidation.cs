/*
 * Static helpers for simple rules and their BOM and pricing subtypes. They turn a rule's condition
 * tree into readable text, fill in display names and default target objects that the stored IDs
 * leave empty, and check the rule tree for references that no longer resolve. They also format the
 * validation messages into reports and compute the next free rule ID from the database.
 * IsRuleValid reports a pricing reference as missing whenever its object is still null, so running
 * ValidateRule first lets IDs that still appear in the price book's lists resolve instead of being
 * reported.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.Data;
using System.Data.SqlClient;
using WeltaRiaEditor.PKScriptGenerator;
using TenTec.Windows.iGridLib;

namespace WeltaRiaEditor.TemplatesLogicCore
{
    public partial class CoreRoutines
    {
        #region Public Methods

        /// <summary>
        /// Convenience overload that always passes true, so the returned text covers the rule's
        /// whole anded subtree and not just its own condition.
        /// </summary>
        public static string GenerateQARuleConditionDescription(SimpleRule SourceRule)
        {
            return GenerateQARuleConditionDescription(SourceRule, true);
        }

        /// <summary>
        /// Builds an English fragment for the rule's condition that begins with a space, for
        /// example " where the Color window question in the Exterior group is set to White". The
        /// fragment starts from the rule's Source question and then appends each anded child's
        /// fragment. With no Source and no anded rules it returns an empty string.
        /// </summary>
        public static string GenerateQARuleConditionDescription(SimpleRule SourceRule, bool LoopAndedRules)
        {
            string Result = "";

            // A rule without a Source contributes no text of its own, but its anded children can
            // still produce some below.
            if (SourceRule.Source != null)
            {
                // Condition stays empty for a pairing with no case below, such as a multi-choice
                // answer with LessThan. The frame chosen further down is still appended, so the
                // text then ends right after the question or dimension words.
                string Condition = "";

                switch (SourceRule.Source.QuestionConditionType)
                {
                    // Multi-choice conditions name the chosen answer by its display name, while
                    // free-text and numeric conditions show the raw AnswerValue.
                    case QuestionConditionTypes.MultiChoiceAnswer:
                        switch (SourceRule.ConditionTypes.SourceQuestionCondition)
                        {
                            case ConditionTypes.Equal:
                                Condition = "is set to " + SourceRule.Source.AnswerName;
                                break;
                            case ConditionTypes.NotEqual:
                                Condition = "is not set to " + SourceRule.Source.AnswerName;
                                break;
                        }
                        break;
                    // Free-text values are wrapped in double quotes, and only Equal and NotEqual
                    // are phrased.
                    case QuestionConditionTypes.FreeText:
                        switch (SourceRule.ConditionTypes.SourceQuestionCondition)
                        {
                            case ConditionTypes.Equal:
                                Condition = "equals \"" + SourceRule.Source.AnswerValue + "\"";
                                break;
                            case ConditionTypes.NotEqual:
                                Condition = "does not equal \"" + SourceRule.Source.AnswerValue + "\"";
                                break;
                        }
                        break;
                    // Numeric values appear without quotes, and this is the only question kind
                    // whose ordering comparisons get phrased.
                    case QuestionConditionTypes.FreeNumeric:
                        switch (SourceRule.ConditionTypes.SourceQuestionCondition)
                        {
                            case ConditionTypes.Equal:
                                Condition = "equals " + SourceRule.Source.AnswerValue;
                                break;
                            case ConditionTypes.NotEqual:
                                Condition = "does not equals " + SourceRule.Source.AnswerValue;
                                break;
                            case ConditionTypes.LessThan:
                                Condition = "is less than " + SourceRule.Source.AnswerValue;
                                break;
                            case ConditionTypes.LessThanOrEqual:
                                Condition = "is less than or equal to " + SourceRule.Source.AnswerValue;
                                break;
                            case ConditionTypes.GreaterThan:
                                Condition = "is greater than " + SourceRule.Source.AnswerValue;
                                break;
                            case ConditionTypes.GreaterThanOrEqual:
                                Condition = "is greater than or equal to " + SourceRule.Source.AnswerValue;
                                break;
                        }
                        break;
                }

                // The Source type picks the sentence frame. Question and dimension frames end with
                // the Condition built above. Grille app and grille pattern frames ignore Condition
                // and use AnswerName with "with" or "without".
                switch (SourceRule.Source.Type)
                {
                    case SimpleRuleQuestionTypes.WindowQuestion:
                        if (SourceRule.ConditionTypes.SourceQuestionCondition == ConditionTypes.Equal)
                        {
                            Result += " where the " + SourceRule.Source.QuestionName + " window question in the " + SourceRule.Source.GroupName + " group " + Condition;
                        }
                        else
                        {
                            Result += " where the " + SourceRule.Source.QuestionName + " window question in the " + SourceRule.Source.GroupName + " group " + Condition;
                        }
                        break;
                    case SimpleRuleQuestionTypes.WrappingQuestion:
                        if (SourceRule.ConditionTypes.SourceQuestionCondition == ConditionTypes.Equal)
                        {
                            Result += " where the " + SourceRule.Source.QuestionName + " wrapping question in the " + SourceRule.Source.GroupName + " group " + Condition;
                        }
                        else
                        {
                            Result += " where the " + SourceRule.Source.QuestionName + " wrapping question in the " + SourceRule.Source.GroupName + " group " + Condition;
                        }
                        break;
                    // Unlike the window and wrapping frames, the grille frame leaves out the group
                    // name.
                    case SimpleRuleQuestionTypes.Grille:
                        if (SourceRule.ConditionTypes.SourceQuestionCondition == ConditionTypes.Equal)
                        {
                            Result += " where the " + SourceRule.Source.QuestionName + " grille question " + Condition;
                        }
                        else
                        {
                            Result += " where the " + SourceRule.Source.QuestionName + " grille question " + Condition;
                        }
                        break;
                    // Any condition other than NotEqual reads as "with". An Equal rule on the app
                    // "Colonial" yields " with Colonial grilles", and a NotEqual one yields "
                    // without Colonial grilles".
                    case SimpleRuleQuestionTypes.GrilleApp:
                        if (SourceRule.ConditionTypes.SourceQuestionCondition != ConditionTypes.NotEqual)
                        {
                            Result += " with " + SourceRule.Source.AnswerName + " grilles";
                        }
                        else
                        {
                            Result += " without " + SourceRule.Source.AnswerName + " grilles";
                        }
                        break;
                    // Phrased in the same way as the grille app case above. An Equal rule on the
                    // pattern "Prairie" gives " with a Prairie grille pattern".
                    case SimpleRuleQuestionTypes.GrillePattern:
                        if (SourceRule.ConditionTypes.SourceQuestionCondition != ConditionTypes.NotEqual)
                        {
                            Result += " with a " + SourceRule.Source.AnswerName + " grille pattern";
                        }
                        else
                        {
                            Result += " without a " + SourceRule.Source.AnswerName + " grille pattern";
                        }
                        break;
                    // Dimension conditions name the dimension through DimensionName rather than
                    // QuestionName, and they have no group.
                    case SimpleRuleQuestionTypes.WindowDimension:
                        if (SourceRule.ConditionTypes.SourceQuestionCondition == ConditionTypes.Equal)
                        {
                            Result += " where the " + SourceRule.Source.DimensionName + " window dimension " + Condition;
                        }
                        else
                        {
                            Result += " where the " + SourceRule.Source.DimensionName + " window dimension " + Condition;
                        }
                        break;
                }
            }

            if (SourceRule.AndedRules != null)
            {
                // When false, only this rule's own fragment is returned. Children are always
                // described with true, so a child's own anded rules are always included.
                if (LoopAndedRules)
                {
                    foreach (SimpleRule AndedRule in SourceRule.AndedRules)
                    {
                        // Each child produces its own leading-space fragment, which is appended
                        // straight after " and".
                        string ChildDesc = GenerateQARuleConditionDescription(AndedRule, true);

                        // " and" is inserted only when both sides have text. " where the A window
                        // question in the G group is set to X" followed by a child " with Colonial
                        // grilles" becomes "... is set to X and with Colonial grilles". An empty
                        // child adds nothing.
                        if (Result.Length > 0 && ChildDesc.Length > 0)
                        {
                            Result = Result + " and";
                        }

                        Result = Result + ChildDesc;
                    }
                }
            }

            return Result;
        }

        /// <summary>
        /// Completes a rule in place and returns nothing. Pricing rules get their referenced price
        /// mods, lookups and variables built from the price book's name and ID lists. Listed action
        /// rule types get a Target object and a default target type. Grille app and pattern sources
        /// get their AnswerName from AnswerValue. References whose IDs are not found stay null, and
        /// IsRuleValid later reports them.
        /// </summary>
        public static void ValidateRule(SimpleRule SourceRule)
        {
            if (IsPricingRule(SourceRule))
            {
                // A direct cast, so IsPricingRule returning true for an object that is not a
                // PricingRule would throw InvalidCastException here.
                PricingRule ARule = (PricingRule)SourceRule;

                // Resolved only when an ID is set and no object is loaded yet, so a name that is
                // already present is never overwritten. The list pairs are name (Key) to ID text
                // (Value). ID 12 matches only the Value "12", and only ID and Name are filled on
                // the new object.
                if (ARule.TargetPriceModID > 0 && ARule.TargetPriceMod == null)
                {
                    foreach (KeyValuePair<string, string> pm in GetPricingModifiers(ARule.PriceBookID))
                    {
                        if (pm.Value == ARule.TargetPriceModID.ToString())
                        {
                            ARule.TargetPriceMod = new PriceMod();
                            ARule.TargetPriceMod.ID = ARule.TargetPriceModID;
                            ARule.TargetPriceMod.Name = pm.Key;
                            break;
                        }
                    }
                }

                // Same resolution as the target price mod, but for the price mod used as the
                // rule's value, looked up in the same price book's modifier list.
                if (ARule.ValuePriceModID > 0 && ARule.ValuePriceMod == null)
                {
                    foreach (KeyValuePair<string, string> pm in GetPricingModifiers(ARule.PriceBookID))
                    {
                        if (pm.Value == ARule.ValuePriceModID.ToString())
                        {
                            ARule.ValuePriceMod = new PriceMod();
                            ARule.ValuePriceMod.ID = ARule.ValuePriceModID;
                            ARule.ValuePriceMod.Name = pm.Key;
                            break;
                        }
                    }
                }

                // Pricing tables come from their own per-price-book list, matched by ID text in
                // the same way as the modifiers.
                if (ARule.ValuePricingLookupID > 0 && ARule.ValuePricingLookup == null)
                {
                    foreach (KeyValuePair<string, string> pt in GetPricingLookups(ARule.PriceBookID))
                    {
                        if (pt.Value == ARule.ValuePricingLookupID.ToString())
                        {
                            ARule.ValuePricingLookup = new PricingLookup();
                            ARule.ValuePricingLookup.ID = ARule.ValuePricingLookupID;
                            ARule.ValuePricingLookup.Name = pt.Key;
                            break;
                        }
                    }
                }

                // Pricing variables are resolved the same way, and the first pair whose Value
                // equals the ID text wins.
                if (ARule.ValuePricingVariableID > 0 && ARule.ValuePricingVariable == null)
                {
                    foreach (KeyValuePair<string, string> pv in GetPricingVariables(ARule.PriceBookID))
                    {
                        if (pv.Value == ARule.ValuePricingVariableID.ToString())
                        {
                            ARule.ValuePricingVariable = new PricingVariable();
                            ARule.ValuePricingVariable.ID = ARule.ValuePricingVariableID;
                            ARule.ValuePricingVariable.Name = pv.Key;
                            break;
                        }
                    }
                }
            }
            else
            {
                // Every rule that is not a pricing rule comes here, but only the action types
                // listed below are changed. All other rule types pass through untouched.
                switch (SourceRule.RuleType)
                {
                    case SimpleRuleTypes.UnsetSubfolder:
                    case SimpleRuleTypes.SetSubfolder:
                    case SimpleRuleTypes.ResetQANote:
                    case SimpleRuleTypes.SubfolderApply:
                    case SimpleRuleTypes.SubfolderMerge:
                    case SimpleRuleTypes.SubfolderOrMerge:
                    case SimpleRuleTypes.GrilleSetCell:
                    case SimpleRuleTypes.GrilleClearCell:
                    case SimpleRuleTypes.GrillePatternAppend:
                        // Creating an empty Target means IsRuleValid never reports "There is no
                        // target object instantiated" for these rule types once this method has
                        // run. The type defaulting below also always has an object to set.
                        if (SourceRule.Target == null)
                        {
                            SourceRule.Target = new SimpleRuleQuestion();
                            SourceRule.Target.QuestionName = "";
                            SourceRule.Target.AnswerName = "";
                            SourceRule.Target.AnswerValue = "";
                        }

                        // A type is filled in only while it is NotSet, so an explicitly chosen
                        // target type is kept. GrilleSetCell has no case in this switch, so its
                        // Target stays NotSet.
                        if (SourceRule.Target.Type == SimpleRuleQuestionTypes.NotSet)
                        {
                            switch (SourceRule.RuleType)
                            {
                                case SimpleRuleTypes.SetQANote:
                                    break;
                                case SimpleRuleTypes.SubfolderOrMerge:
                                case SimpleRuleTypes.SubfolderApply:
                                    SourceRule.Target.Type = SimpleRuleQuestionTypes.Grille;
                                    break;
                                case SimpleRuleTypes.SubfolderMerge:
                                case SimpleRuleTypes.SetSubfolder:
                                    SourceRule.Target.Type = SimpleRuleQuestionTypes.WindowQuestion;
                                    break;
                                case SimpleRuleTypes.UnsetSubfolder:
                                case SimpleRuleTypes.ResetQANote:
                                    SourceRule.Target.Type = SimpleRuleQuestionTypes.WrappingQuestion;
                                    break;
                                case SimpleRuleTypes.GrilleClearCell:
                                    SourceRule.Target.Type = SimpleRuleQuestionTypes.GrilleApp;
                                    break;
                                case SimpleRuleTypes.GrillePatternAppend:
                                    SourceRule.Target.Type = SimpleRuleQuestionTypes.GrillePattern;
                                    break;
                            }
                        }
                        break;
                }
            }

            // Source-side resolution runs for every kind of rule, pricing rules included.
            if (SourceRule.Source != null)
            {
                if (SourceRule.Source.Type == SimpleRuleQuestionTypes.GrilleApp)
                {
                    // The name is looked up only when it is empty and a value exists to search by.
                    // If no pair's Value matches, AnswerName stays empty and the description
                    // prints the frame with no name.
                    if (SourceRule.Source.AnswerName == null || SourceRule.Source.AnswerName == string.Empty)
                    {
                        if (SourceRule.Source.AnswerValue != null && SourceRule.Source.AnswerValue != string.Empty)
                        {
                            foreach (KeyValuePair<string, string> ga in GetGrilleApps())
                            {
                                if (ga.Value == SourceRule.Source.AnswerValue.ToString())
                                {
                                    SourceRule.Source.AnswerName = ga.Key;
                                    break;
                                }
                            }
                        }
                    }
                }

                // Grille patterns are resolved from their own list by the same value-to-name match
                // used for grille apps.
                if (SourceRule.Source.Type == SimpleRuleQuestionTypes.GrillePattern)
                {
                    if (SourceRule.Source.AnswerName == null || SourceRule.Source.AnswerName == string.Empty)
                    {
                        if (SourceRule.Source.AnswerValue != null && SourceRule.Source.AnswerValue != string.Empty)
                        {
                            foreach (KeyValuePair<string, string> ga in GetGrillePatterns())
                            {
                                if (ga.Value == SourceRule.Source.AnswerValue.ToString())
                                {
                                    SourceRule.Source.AnswerName = ga.Key;
                                    break;
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Collects every problem found in the rule and in its OR and anded children instead of
        /// stopping at the first one. Each time Result is set to false a message is added, and
        /// child failures always bring their messages up. So the method returns false exactly when
        /// Errors is non-empty, and Errors is an empty array for a valid rule.
        /// </summary>
        public static bool IsRuleValid(SimpleRule SourceRule, out string[] Errors)
        {
            bool Result = true;
            List<string> Errs = new List<string>();

            // Failures recorded while the rule, its target or its source were loaded are listed
            // first. Each has its stored message on the line after the heading.
            if (SourceRule.ErrorOnLookup)
            {
                Result = false;
                Errs.Add("There were errors during the loading of the rule:  \r\n" + SourceRule.LookupErrorMessage);
            }

            if (SourceRule.Target != null)
            {
                if (SourceRule.Target.ErrorOnLookup)
                {
                    Result = false;
                    Errs.Add("There were errors during the loading of the rule's target information:  \r\n" + SourceRule.Target.LookupErrorMessage);
                }
            }

            if (SourceRule.Source != null)
            {
                if (SourceRule.Source.ErrorOnLookup)
                {
                    Result = false;
                    Errs.Add("There were errors during the loading of the rule's source information:  \r\n" + SourceRule.Source.LookupErrorMessage);
                }
            }

            // Only one of the three branches runs. A rule is checked as a BOM rule, as a pricing
            // rule, or by its RuleType. In the BOM and pricing checks an ID of 0 or less means
            // "not used", and a positive ID with a null object means the referenced record was not
            // found.
            if (IsBOMRule(SourceRule))
            {
                BOMRule ARule = SourceRule as BOMRule;

                if (ARule.TargetBaseUnitID > 0 && ARule.TargetBaseUnit == null)
                {
                    Result = false;
                    Errs.Add("The base unit for this rule no longer exists");
                }

                if (ARule.TargetAssemblyID > 0 && ARule.TargetAssembly == null)
                {
                    Result = false;
                    Errs.Add("The assembly for this rule no longer exists");
                }

                if (ARule.TargetRoutingCodeID > 0 && ARule.TargetRoutingCode == null)
                {
                    Result = false;
                    Errs.Add("The routing code for this rule no longer exists");
                }

                if (ARule.TargetAssmInstrID > 0 && ARule.TargetAssmInstr == null)
                {
                    Result = false;
                    Errs.Add("The assembly instruction for this rule no longer exists");
                }

                if (ARule.TargetPartID > 0 && ARule.TargetPart == null)
                {
                    Result = false;
                    Errs.Add("The assembly part for this rule no longer exists");
                }

                if (ARule.TargetPartInstrID > 0 && ARule.TargetPartInstr == null)
                {
                    Result = false;
                    Errs.Add("The part instruction for this rule no longer exists");
                }

                // Virtual functions are checked against the list available for this rule's
                // RuleType. For ID 5 to pass, some pair's Value must be exactly "5".
                if (ARule.VirtualFunctionID > 0)
                {
                    bool VFIDListed = false;

                    foreach (KeyValuePair<string, string> vf in GetBOMVirtualFunctions(ARule.RuleType))
                    {
                        if (vf.Value == ARule.VirtualFunctionID.ToString())
                        {
                            VFIDListed = true;
                            break;
                        }
                    }

                    if (!VFIDListed)
                    {
                        Result = false;
                        Errs.Add("The virtual function for this rule is no longer available.");
                    }
                }
            }
            else if (IsPricingRule(SourceRule))
            {
                PricingRule PriceRule = SourceRule as PricingRule;

                // These pricing objects are the ones ValidateRule builds. If ValidateRule has not
                // run, every positive ID here is reported as missing even when it is still in the
                // price book.
                if (PriceRule.TargetPriceModID > 0 && PriceRule.TargetPriceMod == null)
                {
                    Result = false;
                    Errs.Add("The price mod used as the target for this rule no longer exists.");
                }

                if (PriceRule.ValuePriceModID > 0 && PriceRule.ValuePriceMod == null)
                {
                    Result = false;
                    Errs.Add("The price mod for this rule no longer exists.");
                }

                if (PriceRule.ValuePricingVariableID > 0 && PriceRule.ValuePricingVariable == null)
                {
                    Result = false;
                    Errs.Add("The pricing variable for this rule no longer exists.");
                }

                if (PriceRule.ValuePricingLookupID > 0 && PriceRule.ValuePricingLookup == null)
                {
                    Result = false;
                    Errs.Add("The pricing table for this rule no longer exists.");
                }
            }
            else
            {
                // SubfolderOrMerge is explicitly left without target checks. Rule types that have
                // no case here, such as ResetQANote, get no target checks either.
                switch (SourceRule.RuleType)
                {
                    case SimpleRuleTypes.SubfolderOrMerge:
                        break;
                    case SimpleRuleTypes.SetSubfolder:
                    case SimpleRuleTypes.UnsetSubfolder:
                    case SimpleRuleTypes.SubfolderApply:
                        // A CustomActionFunctionID of 0 means the rule acts on its Target. A
                        // positive ID means it calls a custom function instead, and only that
                        // function's presence is checked. A negative ID adds no error on either
                        // path.
                        if (SourceRule.CustomActionFunctionID == 0)
                        {
                            if (SourceRule.Target != null)
                            {
                                if (SourceRule.Target.GroupID == Guid.Empty && SourceRule.RuleType != SimpleRuleTypes.SubfolderApply)//Need this conditional because SubfolderApply rules won't have a group (legacy behavior)
                                {
                                    Result = false;
                                    Errs.Add("The question group for this rule no longer exists.");
                                }

                                // Targets marked QuestionGroupOnly only need a group, so a missing
                                // question ID is accepted for them.
                                if (SourceRule.Target.QuestionID == Guid.Empty && !SourceRule.Target.QuestionGroupOnly)
                                {
                                    Result = false;
                                    Errs.Add("The question for this rule no longer exists.");
                                }
                            }
                            else
                            {
                                // The two Justice "all future options" actions do not need a
                                // target, so a null Target is an error only for other actions.
                                if (SourceRule.Action != SRActions.JusticeRemoveAllFutureOptions && SourceRule.Action != SRActions.JusticeCheckAllFutureOptions)
                                {
                                    Result = false;
                                    Errs.Add("There is no target object instantiated on the simple rule.");
                                }
                            }
                        }
                        else
                        {
                            if (SourceRule.CustomActionFunctionID > 0)
                            {
                                if (SourceRule.CustomActionFunction == null)
                                {
                                    Result = false;
                                    Errs.Add("The custom action function for this rule no longer exists.");
                                }
                            }
                        }
                        break;
                    // Grille cell setting uses the same custom function split as above. The target
                    // side checks SourceMissing rather than group and question GUIDs.
                    case SimpleRuleTypes.GrilleSetCell:
                        if (SourceRule.CustomActionFunctionID == 0)
                        {
                            if (SourceRule.Target != null)
                            {
                                if (SourceRule.Target.SourceMissing)
                                {
                                    Result = false;
                                    Errs.Add("The grille app or pattern for this rule no longer exists.");
                                }
                            }
                            else
                            {
                                if (SourceRule.Action != SRActions.JusticeRemoveAllFutureOptions && SourceRule.Action != SRActions.JusticeCheckAllFutureOptions)
                                {
                                    Result = false;
                                    Errs.Add("There is no target object instantiated on the simple rule.");
                                }
                            }
                        }
                        else
                        {
                            if (SourceRule.CustomActionFunctionID > 0)
                            {
                                if (SourceRule.CustomActionFunction == null)
                                {
                                    Result = false;
                                    Errs.Add("The custom action function for this rule no longer exists.");
                                }
                            }
                        }
                        break;
                    // Grille clear and grille pattern append rules have no custom function path
                    // and are always judged by their target.
                    case SimpleRuleTypes.GrilleClearCell:
                        if (SourceRule.Target != null)
                        {
                            if (SourceRule.Target.SourceMissing)
                            {
                                Result = false;
                                Errs.Add("The grille app for this rule no longer exists.");
                            }
                        }
                        else
                        {
                            if (SourceRule.Action != SRActions.JusticeRemoveAllFutureOptions && SourceRule.Action != SRActions.JusticeCheckAllFutureOptions)
                            {
                                Result = false;
                                Errs.Add("There is no target object instantiated on the simple rule.");
                            }
                        }
                        break;
                    case SimpleRuleTypes.GrillePatternAppend:
                        if (SourceRule.Target != null)
                        {
                            if (SourceRule.Target.SourceMissing)
                            {
                                Result = false;
                                Errs.Add("The grille pattern for this rule no longer exists.");
                            }
                        }
                        else
                        {
                            if (SourceRule.Action != SRActions.JusticeRemoveAllFutureOptions && SourceRule.Action != SRActions.JusticeCheckAllFutureOptions)
                            {
                                Result = false;
                                Errs.Add("There is no target object instantiated on the simple rule.");
                            }
                        }
                        break;
                }
            }

            // Checks the condition side. Group and question GUIDs are checked for question
            // sources, and SourceMissing is checked for grille app and grille pattern sources.
            if (SourceRule.Source != null)
            {
                switch (SourceRule.Source.Type)
                {
                    case SimpleRuleQuestionTypes.WindowQuestion:
                    case SimpleRuleQuestionTypes.WrappingQuestion:
                    case SimpleRuleQuestionTypes.Grille:
                        // Grille questions are exempt from the group check, in line with the
                        // description text, which names no group for them.
                        if (SourceRule.Source.GroupID == Guid.Empty && SourceRule.Source.Type != SimpleRuleQuestionTypes.Grille)
                        {
                            Result = false;
                            Errs.Add("A question group for a question used in the condtion no longer exists.");
                        }

                        // As on the target side, a group-only source question does not need a
                        // question ID.
                        if (SourceRule.Source.QuestionID == Guid.Empty && !SourceRule.Source.QuestionGroupOnly)
                        {
                            Result = false;
                            Errs.Add("A question used in the condtion no longer exists.");
                        }
                        break;
                    case SimpleRuleQuestionTypes.GrilleApp:
                        if (SourceRule.Source.SourceMissing)
                        {
                            Result = false;
                            Errs.Add("A grille app used in the condtion no longer exists");
                        }
                        break;
                    case SimpleRuleQuestionTypes.GrillePattern:
                        if (SourceRule.Source.SourceMissing)
                        {
                            Result = false;
                            Errs.Add("A grille pattern used in the condtion no longer exists");
                        }
                        break;
                }
            }

            // OR alternatives are validated recursively, and their messages are added to this list
            // without a prefix. A flattened list therefore does not show which child a message
            // came from.
            foreach (SimpleRule OrRule in SourceRule.OrRules)
            {
                string[] ChildErrors;

                if (!IsRuleValid(OrRule, out ChildErrors))
                {
                    Result = false;

                    if (ChildErrors != null)
                    {
                        foreach (string Error in ChildErrors)
                        {
                            Errs.Add(Error);
                        }
                    }
                }
            }

            // Anded children are validated the same way, but only when the list exists.
            if (SourceRule.AndedRules != null)
            {
                foreach (SimpleRule AndedRule in SourceRule.AndedRules)
                {
                    string[] ChildErrors;

                    if (!IsRuleValid(AndedRule, out ChildErrors))
                    {
                        Result = false;

                        if (ChildErrors != null)
                        {
                            foreach (string Error in ChildErrors)
                            {
                                Errs.Add(Error);
                            }
                        }
                    }
                }
            }

            // The out array is assigned on every path, so the recursive callers above always
            // receive a non-null array.
            Errors = Errs.ToArray();

            return Result;
        }

        /// <summary>
        /// Returns an empty string for a valid rule. Otherwise it returns "Validation Errors:"
        /// followed by each message from IsRuleValid, each on its own CRLF-separated line.
        /// </summary>
        public static string GenerateErrorReport(SimpleRule SourceRule)
        {
            string Result = "";

            string[] Errors;

            if (!IsRuleValid(SourceRule, out Errors))
            {
                Result += "Validation Errors:";

                foreach (string Error in Errors)
                {
                    Result = Result + "\r\n" + Error;
                }
            }

            return Result;
        }

        /// <summary>
        /// Concatenates the reports of the invalid rules only, each under a "Rule #&lt;ID&gt;
        /// Errors" heading and a "---" line. Valid rules add nothing, and if every rule is valid
        /// the result is empty.
        /// </summary>
        public static string GenerateErrorReport(IEnumerable<SimpleRule> SourceRules)
        {
            string Result = "";

            foreach (SimpleRule SourceRule in SourceRules)
            {
                string RuleReport = GenerateErrorReport(SourceRule);

                if (RuleReport.Length > 0)
                {
                    // Each block ends with a blank line. Invalid rules 3 and 9 give "Rule #3
                    // Errors\r\n---\r\nValidation Errors:...\r\n\r\nRule #9 Errors..." followed by
                    // one more "\r\n\r\n".
                    Result = Result
                        + "Rule #" + SourceRule.ID.ToString()
                        + " Errors\r\n---\r\n" + RuleReport + "\r\n\r\n";
                }
            }

            if (Result.Length > 0)
            {
                // Removes the 4 characters of the final "\r\n\r\n", so blank lines appear only
                // between rule blocks. A non-empty result always ends with those characters.
                Result = Result.Substring(0, Result.Length - 4);
            }

            return Result;
        }

        /// <summary>
        /// Returns one more than the largest ID in SimpleRules, as text. If MAX(ID) is 41 the
        /// result is "42". MAX over an empty table yields NULL, which leads to "1".
        /// </summary>
        public static string GetSimpleRuleMaxID()
        {
            string MaxID = "";
            DataSet rs = new DataSet();

            rs = SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, "SELECT MAX(ID) AS MaxID FROM SimpleRules");

            if (rs.Tables[0].Rows[0]["MaxID"] != DBNull.Value && rs.Tables[0].Rows.Count > 0)
            {
                // Convert.ToInt32 throws if the stored maximum does not fit in an int, and adding
                // 1 to int.MaxValue wraps around in the default unchecked context.
                MaxID = Convert.ToString(Convert.ToInt32(rs.Tables[0].Rows[0]["MaxID"]) + 1);
            }
            else
            {
                MaxID = "1";
            }

            return MaxID;
        }

        /// <summary>
        /// Same next-ID calculation as GetSimpleRuleMaxID, but over br_ID in BOM_Rules, so an empty
        /// table again gives "1".
        /// </summary>
        public static string GetBOMRuleMaxID()
        {
            string MaxID = "";
            DataSet rs = new DataSet();

            rs = SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, "SELECT MAX(br_ID) AS MaxID FROM BOM_Rules");

            if (rs.Tables[0].Rows[0]["MaxID"] != DBNull.Value && rs.Tables[0].Rows.Count > 0)
            {
                MaxID = Convert.ToString(Convert.ToInt32(rs.Tables[0].Rows[0]["MaxID"]) + 1);
            }
            else
            {
                MaxID = "1";
            }

            return MaxID;
        }

        /// <summary>
        /// Same next-ID calculation over the ID column of PricingRules.
        /// </summary>
        public static string GetPricingRuleMaxID()
        {
            string MaxID = "";
            DataSet rs = new DataSet();

            rs = SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, "SELECT MAX(ID) AS MaxID FROM PricingRules");

            if (rs.Tables[0].Rows[0]["MaxID"] != DBNull.Value && rs.Tables[0].Rows.Count > 0)
            {
                MaxID = Convert.ToString(Convert.ToInt32(rs.Tables[0].Rows[0]["MaxID"]) + 1);
            }
            else
            {
                MaxID = "1";
            }

            return MaxID;
        }

        /// <summary>
        /// Same next-ID calculation over the ID column of DrawingRules. A table whose largest ID is
        /// 7 gives "8".
        /// </summary>
        public static string GetDrawingRuleMaxID()
        {
            string MaxID = "";
            DataSet rs = new DataSet();

            rs = SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, "SELECT MAX(ID) AS MaxID FROM DrawingRules");

            if (rs.Tables[0].Rows[0]["MaxID"] != DBNull.Value && rs.Tables[0].Rows.Count > 0)
            {
                MaxID = Convert.ToString(Convert.ToInt32(rs.Tables[0].Rows[0]["MaxID"]) + 1);
            }
            else
            {
                MaxID = "1";
            }

            return MaxID;
        }

        #endregion
    }
}
