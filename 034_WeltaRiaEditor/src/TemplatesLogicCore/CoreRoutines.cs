/*
 * Loads rules from the database at the connection string in the current system settings, sorts
 * rule types into BOM, pricing and drawing groups, and builds English descriptions of rules.
 * GetRulesByType picks a loader by type: BOM types go through BOMRuleList, the two drawing types
 * through ADrawingRule, and all other types through SimpleRuleList itself. The classifiers take
 * either a rule or a bare type, and the description builders use IsBOMRule to decide when a rule
 * may be cast to BOMRule. GenerateDescription is the public entry point: it joins an action
 * phrase, its value clauses and the condition text from GenerateConditionDescription, then writes
 * the sentence into the rule's Description.
 */
namespace WeltaRiaEditor.TemplatesLogicCore
{
    using System;
    using System.Collections.Generic;

    using WeltaRiaEditor.PKScriptGenerator;

	//-------------------------------------------------------------------------
	// Class containing routines used repeatedly throughout CoreLib.
	//-------------------------------------------------------------------------

	public partial class CoreRoutines 
	{ 

		//---------------------------------------------------------------------
		// Creates a SimpleRuleList object that contains all the rules of a 
		// specific type from the Pricing database.
		//---------------------------------------------------------------------

        public static SimpleRuleList GetRulesByType(
			SimpleRuleTypes TargetType)
		{
			// Every branch adds its rules to this one list, so the caller gets a SimpleRuleList
			// whichever loader ran.
			SimpleRuleList TempList = new SimpleRuleList();

			// The BOM cases below are the same eighteen types that IsBOMRule accepts. A type added
			// to only one of the two lists would be loaded by one path but classified by the
			// other.
			switch (TargetType)
			{
				// BOM rule types.

				case SimpleRuleTypes.HSActivationRule: 
                case SimpleRuleTypes.HSDeactivationRule:
                case SimpleRuleTypes.PartSubstitutionRule: 
                case SimpleRuleTypes.HardwareSubstitutionRule: 
                case SimpleRuleTypes.AddHardwareRule: 
                case SimpleRuleTypes.AddPartRule: 
                case SimpleRuleTypes.SubstitutePartRule: 
                case SimpleRuleTypes.AddAssemblyRule: 
                case SimpleRuleTypes.SubstituteAssemblyRule: 
                case SimpleRuleTypes.AssemblySubstitutionRule: 
                case SimpleRuleTypes.AlternatePartRule: 
                case SimpleRuleTypes.AlternateHardwareRule: 
                case SimpleRuleTypes.FuzzyComputeALGORule: 
                case SimpleRuleTypes.PartParameterQuantityCalculationRule: 
                case SimpleRuleTypes.AssemblyParameterQuantityCalculationRule: 
                case SimpleRuleTypes.PartMUOMQuantityCalculationRule: 
                case SimpleRuleTypes.AssemblyMUOMQuantityCalculationRule: 
                case SimpleRuleTypes.ItemQuantityCalculationRule:
                    {
                        // BOM rules are loaded through their own list type together with a
                        // BOMSupportRecords built on the same connection string, then copied one
                        // by one into the general list.
                        BOMRuleList BOMRules = new BOMRuleList();
                        BOMSupportRecords BOMSupportRecords = new BOMSupportRecords(CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString);

                        // The single TargetType is passed through, so only rules of that one BOM
                        // type are requested.
                        BOMRules.LoadFromDB(
                            CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString,
                            TargetType,
                            BOMSupportRecords,
                            null,
                            false,
                            true);

                        // Each item is read as a BOMRule and added unchanged. The BOMRuleList is
                        // discarded once this loop ends.
                        foreach (BOMRule Rule in BOMRules)
                        {
                            TempList.Add(Rule);
                        }

                        break;
                    }

                //Drawing rule types.
                case SimpleRuleTypes.DrawingRule:
                    {
                        // The loop variable is typed ADrawingRule, so each returned item is cast
                        // to that type as it is added.
                        foreach (ADrawingRule Rule in ADrawingRule.GetAllFromDatabase(
                            CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString, SimpleRuleTypes.DrawingRule))
                        {
                            TempList.Add(Rule);
                        }

                        break;
                    }

                // This loop casts each item to SetParameterValueDrawingRule, not to the base
                // drawing type used above.
                case SimpleRuleTypes.SetDrawingParameterValue:
                    {
                        // All set-parameter rules are loaded, whatever parametric each one is
                        // assigned to.
                        foreach (SetParameterValueDrawingRule Rule in ADrawingRule.GetAllFromDatabase(
                            CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString, SimpleRuleTypes.SetDrawingParameterValue))
                        {
                            TempList.Add(Rule);
                        }
                        break;
                    }

				// Pricing types, and any type not handled above, are loaded by SimpleRuleList's
				// own LoadFromDB with only the connection string and the type.
				default:
				{
					TempList.LoadFromDB(
						CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString,
						TargetType);

					break;
				}
			}

			// The list is returned as it is, with no rules in it if the load found none.
			return TempList;
		}

        /// <summary>
        /// Loads the pricing rules of one source type that belong to the pricing book given by
        /// PricingBookID.
        /// </summary>
        public static PricingRuleList GetPricingRules(
            SimpleRuleTypes SourceType,
            int PricingBookID
            )
        { 
            // The rules are loaded into Rules, and each one is then added to this second list,
            // which is the one returned.
            PricingRuleList TempList = new PricingRuleList();

            PricingRuleList Rules = new PricingRuleList();

            Rules.LoadFromDB(CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString, SourceType, PricingBookID);

            foreach (PricingRule Rule in Rules)
            {
                TempList.Add(Rule);
            }

            return TempList;
        }

        /// <summary>
        /// Returns the set-parameter drawing rules whose parameter is assigned to the parametric
        /// with the given ID. Each call reads every such rule from the database again and filters
        /// them in memory.
        /// </summary>
        public static List<SetParameterValueDrawingRule> GetSetParametricValueRules(int ParametricID)
        {
            List<SetParameterValueDrawingRule> ReturnList = new List<SetParameterValueDrawingRule>();

            // Unlike the SetDrawingParameterValue case in GetRulesByType, which keeps every rule,
            // this loop keeps only the matches.
            foreach(SetParameterValueDrawingRule Rule in ADrawingRule.GetAllFromDatabase(
                CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString, SimpleRuleTypes.SetDrawingParameterValue))
            {
                // Each rule's Parameter and its AssignedParametric are read with no null check,
                // and the match is by ID equality only.
                if (Rule.Parameter.AssignedParametric.ID == ParametricID)
                {
                    // Rules are kept in database order. An ID with no matching rules gives an
                    // empty list, not null.
                    ReturnList.Add(Rule);
                }
            }

            // The caller gets a new List each call, separate from any loader collection.
            return ReturnList;
        }

		//-------------------------------------------------------------------------
		// Determines whether the provided rule is a BOM rule or not.
		//-------------------------------------------------------------------------

        public static bool IsBOMRule(SimpleRule SourceRule)
        {
            // Classifies by the rule's RuleType only, so any rule object whose type is in the BOM
            // list counts as a BOM rule.
            return IsBOMRule(SourceRule.RuleType);
        }

        /// <summary>
        /// Returns true only for the eighteen BOM types listed here, the same set that
        /// GetRulesByType sends to BOMRuleList. Callers rely on a true result before they cast a
        /// rule to BOMRule.
        /// </summary>
        public static bool IsBOMRule(SimpleRuleTypes SourceType)
		{
			switch (SourceType)
			{
				case SimpleRuleTypes.HSActivationRule:               
                case SimpleRuleTypes.HSDeactivationRule:             
                case SimpleRuleTypes.PartSubstitutionRule:           
                case SimpleRuleTypes.HardwareSubstitutionRule:       
                case SimpleRuleTypes.AddHardwareRule:                
                case SimpleRuleTypes.AddPartRule:                    
                case SimpleRuleTypes.SubstitutePartRule:             
                case SimpleRuleTypes.AddAssemblyRule:                
                case SimpleRuleTypes.SubstituteAssemblyRule:         
                case SimpleRuleTypes.AssemblySubstitutionRule:       
                case SimpleRuleTypes.AlternatePartRule:              
                case SimpleRuleTypes.AlternateHardwareRule:          
                case SimpleRuleTypes.FuzzyComputeALGORule:           
                case SimpleRuleTypes.PartParameterQuantityCalculationRule:      
                case SimpleRuleTypes.AssemblyParameterQuantityCalculationRule:  
                case SimpleRuleTypes.PartMUOMQuantityCalculationRule:           
                case SimpleRuleTypes.AssemblyMUOMQuantityCalculationRule:       
                case SimpleRuleTypes.ItemQuantityCalculationRule:    
				{
					return true;
				}

				default:
				{
					return false;
				}
			}
		}

		//-------------------------------------------------------------------------
		// Determines whether the provided rule is a pricing rule or not.
		//-------------------------------------------------------------------------

        public static bool IsPricingRule(SimpleRule SourceRule)
        {
            // Forwards the rule's RuleType to the type-based overload below.
            return IsPricingRule(SourceRule.RuleType);
        }

		/// <summary>
		/// Only Pricing and MDataPricingRule count as pricing types; every other type returns
		/// false.
		/// </summary>
		public static bool IsPricingRule(SimpleRuleTypes SourceType)
		{
			switch (SourceType)
			{
				case SimpleRuleTypes.Pricing: 
				case SimpleRuleTypes.MDataPricingRule:
				{
					return true;
				}

				default:
				{
					return false;
				}
			}
		}

		//-------------------------------------------------------------------------
		// Determines whether the provided rule is a drawing rule or not.
		//-------------------------------------------------------------------------

        public static bool IsDrawingRule(SimpleRule SourceRule)
        {
            // Forwards the rule's RuleType to the type-based overload below.
            return IsDrawingRule(SourceRule.RuleType);
        }

		/// <summary>
		/// Only DrawingRule and SetDrawingParameterValue count as drawing types, matching the two
		/// drawing cases in GetRulesByType.
		/// </summary>
		public static bool IsDrawingRule(SimpleRuleTypes SourceType)
		{
			switch (SourceType)
			{
				case SimpleRuleTypes.DrawingRule: 
                case SimpleRuleTypes.SetDrawingParameterValue: 
				{
					return true;
				}

				default:
				{
					return false;
				}
			}
		}

        //-------------------------------------------------------------------------
        // Escapes certain characters in SQL strings.  Should be used on any
        // user-provided data, i.e. any time we use IUserInput outside of strict
        // parsing code.
        //-------------------------------------------------------------------------

        public static string GetSQLSafeString(string SourceString)
        {
            // Only the single quote is changed. For example, it's becomes it''s, and no other
            // character is touched.
            string RetString = SourceString;

            RetString = RetString.Replace("'", "''");

            return RetString;
        }

		//-------------------------------------------------------------------------
		// Generates a description of the provided rule's assembly condition(s).
		//-------------------------------------------------------------------------

        private static string GenerateAssemblyConditionDescription(SimpleRule Rule)
        { 
            // An empty result means no assembly clause applies. GenerateConditionDescription uses
            // that to decide on commas and on whether to add " that are".
            string Desc = "";

            // The cast to BOMRule below depends on this type check passing first.
            if (IsBOMRule(Rule))
            {
                BOMRule TempRule = (BOMRule)Rule;

                if (TempRule.TargetAssembly != null)
                {
                    // This list holds every BOM type except AddAssemblyRule and
                    // SubstituteAssemblyRule. For those two types the assembly is the action's
                    // target, which GenerateDescription puts into the action phrase instead.
                    switch (Rule.RuleType)
                    {
                        case SimpleRuleTypes.AddHardwareRule:
                        case SimpleRuleTypes.AddPartRule:
                        case SimpleRuleTypes.AlternateHardwareRule:
                        case SimpleRuleTypes.AlternatePartRule:
                        case SimpleRuleTypes.AssemblyMUOMQuantityCalculationRule:
                        case SimpleRuleTypes.AssemblyParameterQuantityCalculationRule:
                        case SimpleRuleTypes.AssemblySubstitutionRule:
                        case SimpleRuleTypes.FuzzyComputeALGORule:
                        case SimpleRuleTypes.HardwareSubstitutionRule:
                        case SimpleRuleTypes.HSActivationRule:
                        case SimpleRuleTypes.HSDeactivationRule:
                        case SimpleRuleTypes.ItemQuantityCalculationRule:
                        case SimpleRuleTypes.PartMUOMQuantityCalculationRule:
                        case SimpleRuleTypes.PartParameterQuantityCalculationRule:
                        case SimpleRuleTypes.PartSubstitutionRule:
                        case SimpleRuleTypes.SubstitutePartRule:
                            {
                                // Unlike the base unit check, an assembly ID of zero still counts
                                // as set here.
                                if (TempRule.TargetAssemblyID >= 0)
                                {
                                    if (Rule.ConditionTypes.TargetAssemblyCondition == ConditionTypes.NotEqual)
                                    {
                                        Desc += " not";
                                    }

                                    // The clause starts with a space, so it can follow " that are"
                                    // directly. For example, a NotEqual condition on a Frame
                                    // assembly gives " not on the Frame assembly".
                                    Desc += " on the " + TempRule.TargetAssembly.Name + " assembly";
                                }

                                break;
                            }
                    }
                }
            }

            return Desc;
        }

		//-------------------------------------------------------------------------
		// Generates a description of the provided rule's base unit condition(s).
		//-------------------------------------------------------------------------

        private static string GenerateBaseUnitConditionDescription(SimpleRule Rule)
        {
            // An empty result means the rule has no base unit clause.
            string Desc = "";

            if (IsBOMRule(Rule))
            {

                BOMRule TempRule = (BOMRule)Rule;

                // Both the loaded object and an ID above zero are required, so a base unit ID of
                // zero adds no clause.
                if (TempRule.TargetBaseUnit != null && TempRule.TargetBaseUnitID > 0)
                {
                    if (Rule.ConditionTypes.TargetBaseUnitCondition == ConditionTypes.NotEqual)
                    {
                        Desc += " not";
                    }

                    // Gives a clause such as " on the X base unit", or " not on the X base unit"
                    // for a NotEqual condition.
                    Desc += " on the " + TempRule.TargetBaseUnit.Name + " base unit";
                }
            }

            return Desc;
        }

		//-------------------------------------------------------------------------
		// Generates a description of the provided rule's part condition(s).
		//-------------------------------------------------------------------------

        private static string GeneratePartConditionDescription(SimpleRule Rule)
        { 
            // An empty result means the rule has no part clause.
            string Desc = "";

            if (IsBOMRule(Rule))
            {
                BOMRule TempRule = (BOMRule)Rule;

                if (TempRule.TargetPart != null)
                {
                    // Only these four part-based types describe the part as a condition. For
                    // AddHardwareRule, the alternate types, FuzzyComputeALGORule and
                    // ItemQuantityCalculationRule, GenerateDescription uses the part as the action
                    // target instead.
                    switch (Rule.RuleType)
                    {
                        case SimpleRuleTypes.AddPartRule:
                        case SimpleRuleTypes.SubstitutePartRule:
                        case SimpleRuleTypes.PartMUOMQuantityCalculationRule:
                        case SimpleRuleTypes.PartParameterQuantityCalculationRule:
                            {
                                // An ID of zero or more counts as set, and the loaded TargetPart
                                // must also be non-null.
                                if (TempRule.TargetPartID >= 0)
                                {
                                    if (Rule.ConditionTypes.TargetPartCondition == ConditionTypes.NotEqual)
                                    {
                                        Desc += " not";
                                    }

                                    // Gives a clause such as " on the X part", or with " not"
                                    // before it for a NotEqual condition.
                                    Desc += " on the " + TempRule.TargetPart.Name + " part";
                                }

                                break;
                            }
                    }
                }
            }

            return Desc;
        }

		//-------------------------------------------------------------------------
		// Puts a human readable description of the provided rule's condition(s)
		//-------------------------------------------------------------------------

        private static string GenerateConditionDescription(SimpleRule Rule)
        {
            // Each string collects one kind of condition across the rule and all its anded rules,
            // so that clauses of the same kind end up next to each other.
            string Desc = "", CondStr = "", MidCondStr = "", AssmCondStr = "", PartCondStr = "", BaseCondStr = "", Temp = "";

            // Rules with no action get none of the unit text built below, and at most the QA
            // condition text further down.
            if (Rule.Action != SRActions.None)
            {
                // CondStr starts as "for", which is three characters long. That is why the comma
                // checks below test Length > 3 and not Length > 0.
                CondStr = "for";

                if (Rule.AndedRules != null)
                {
                    // For each anded rule, the five kinds of fragment are built and appended to
                    // their own strings. A comma goes in only when both the new piece and the text
                    // before it are non-empty.
                    foreach (SimpleRule AndedRule in Rule.AndedRules)
                    {
                        string AndedCondDesc = GenerateRulePreConditionDescription(AndedRule);

                        // The comma is added only once CondStr holds more than the starting "for".
                        // This stops text like "for," when the first pre-condition is the first
                        // real content.
                        if (AndedCondDesc.Length > 0 && CondStr.Length > 3)
                            CondStr += ",";

                        CondStr += AndedCondDesc;

                        string AndedMidCondDesc = GenerateRuleMidConditionDescription(AndedRule);

                        if (AndedMidCondDesc.Length > 0 && MidCondStr.Length > 0)
                            MidCondStr += ",";

                        MidCondStr += AndedMidCondDesc;

                        string AndedPartCondDesc = GeneratePartConditionDescription(AndedRule);

                        if (AndedPartCondDesc.Length > 0 && PartCondStr.Length > 0)
                            PartCondStr += ",";

                        PartCondStr += AndedPartCondDesc;

                        string AndedAssmCondDesc = GenerateAssemblyConditionDescription(AndedRule);

                        if (AndedAssmCondDesc.Length > 0 && AssmCondStr.Length > 0)
                            AssmCondStr += ",";

                        AssmCondStr += AndedAssmCondDesc;

                        string AndedBaseCondDesc = GenerateBaseUnitConditionDescription(AndedRule);

                        if (AndedBaseCondDesc.Length > 0 && BaseCondStr.Length > 0)
                            BaseCondStr += ",";

                        BaseCondStr += AndedBaseCondDesc;
                    } // foreach
                }

                // The rule's own fragments come after those of its anded rules, so anded
                // conditions come first in each group.
                string PreCondDesc = GenerateRulePreConditionDescription(Rule);

                if (PreCondDesc.Length > 0 && CondStr.Length > 3)
                    CondStr += ",";

                // " units" is always appended, even when no pre-condition text exists. That gives
                // "for units" in the plain case.
                CondStr += PreCondDesc + " units";

                string MidCondDesc = GenerateRuleMidConditionDescription(Rule);

                if (MidCondDesc.Length > 0 && MidCondStr.Length > 0)
                    MidCondStr += ",";

                MidCondStr += MidCondDesc;

                // For example, an anded part clause " on the X part" followed by this rule's " not
                // on the Y part" gives " on the X part, not on the Y part".
                string PartCondDesc = GeneratePartConditionDescription(Rule);

                if (PartCondDesc.Length > 0 && PartCondStr.Length > 0)
                    PartCondStr += ",";

                PartCondStr += PartCondDesc;

                string AssmCondDesc = GenerateAssemblyConditionDescription(Rule);

                if (AssmCondDesc.Length > 0 && AssmCondStr.Length > 0)
                    AssmCondStr += ",";

                AssmCondStr += AssmCondDesc;

                string BaseCondDesc = GenerateBaseUnitConditionDescription(Rule);

                if (BaseCondDesc.Length > 0 && BaseCondStr.Length > 0)
                    BaseCondStr += ",";

                BaseCondStr += BaseCondDesc;

                // Commas are placed between groups, not only within them. For example, part text "
                // on the X part" and assembly text " on the Y assembly" become " on the X part, on
                // the Y assembly".
                if (PartCondStr.Length > 0 && AssmCondStr.Length > 0)
                    AssmCondStr = "," + AssmCondStr;

                // The base unit group gets a leading comma whenever a part or assembly group comes
                // before it.
                if (PartCondStr.Length > 0 || AssmCondStr.Length > 0)
                    if (BaseCondStr.Length > 0)
                        BaseCondStr = "," + BaseCondStr;

                Desc += CondStr + MidCondStr;

                // " that are" is added only when at least one part, assembly or base unit clause
                // exists.
                if (PartCondStr.Length > 0 || AssmCondStr.Length > 0 || BaseCondStr.Length > 0)
                    Desc += " that are" + PartCondStr + AssmCondStr + BaseCondStr;
            }

            // QA condition text is added whether or not the rule has an action, and only when the
            // rule has a Source.
            if (Rule.Source != null)
            {
                Temp = GenerateQARuleConditionDescription(Rule, true);

                if (!string.IsNullOrEmpty(Temp))
                    Desc += Temp;
            }

            // Special cases.

            if (Desc == "for units that are" || Desc == "for units")
                Desc = "for all units";

            // When nothing was built at all, for example when there is no action and no Source,
            // this returns an empty string.
            return Desc;
        }

		//-------------------------------------------------------------------------
		// Puts a human readable description of the provided rule's condition(s)
		//-------------------------------------------------------------------------

        public static void GenerateDescription(SimpleRule Rule)
        {
            // Each or-rule's condition is followed by " or ", and the rule's own condition comes
            // last. Or-rules A and B with the rule's condition C give "A or B or C".
            string CondDesc = string.Empty;

            if (Rule.OrRules != null)
            {
                foreach (SimpleRule Rul in Rule.OrRules)
                {
                    CondDesc += GenerateConditionDescription(Rul);

                    CondDesc += " or ";
                }
            }

            CondDesc += GenerateConditionDescription(Rule);

            string Desc = string.Empty;

            string ActionType = string.Empty;

            string ActionTarget = string.Empty;

            // Desc receives a template with a {TARGET} placeholder. An action not listed in the
            // switch leaves Desc empty.
            if (Rule.Action != SRActions.None)
            {
                switch (Rule.Action)
                {
                    case SRActions.RemovePart:
                        {
                            Desc = "Remove the {TARGET} from the BOM";

                            break;
                        }

                    case SRActions.AddPart:
                        {
                            Desc = "Add the {TARGET} back to the BOM";

                            break;
                        }

                    case SRActions.Set:
                        {
                            Desc = "Set the {TARGET} equal to";

                            break;
                        }

                    case SRActions.PlusEquals:
                        {
                            Desc = "Increase the {TARGET} by";

                            break;
                        }

                    case SRActions.MinusEquals:
                        {
                            Desc = "Decrease the {TARGET} by";

                            break;
                        }

                    case SRActions.TimesEquals:
                        {
                            Desc = "Multiply the {TARGET} by";

                            break;
                        }

                    case SRActions.DivideEquals:
                        {
                            Desc = "Divide the {TARGET} by";

                            break;
                        }

                    case SRActions.ConcatenateA2B:
                        {
                            Desc = "Suffix the {TARGET} with";

                            break;
                        }

                    case SRActions.ConcatenateB2A:
                        {
                            Desc = "Prefix the {TARGET} with";

                            break;
                        }
                }

                // Find the action.

                if (IsBOMRule(Rule))
                {
                    // Value clauses are appended in a fixed order: custom function, lookup table,
                    // standard value, then virtual function. Each one present is added, so a rule
                    // with several gives several clauses one after another.
                    BOMRule TempRule = (BOMRule)Rule;

                    if (TempRule.CustomValueFunction != null)
                    {
                        Desc += " the return value of the " + TempRule.CustomValueFunction.Name + " custom function";
                    }

                    if (TempRule.LookupTable != null)
                    {
                        Desc += " the return value of the " + TempRule.LookupTable.Name + " look up table";
                    }

                    if (TempRule.StandardValue != null && TempRule.StandardValue.Length > 0)
                    {
                        // The standard value is wrapped in double quotes and added only when it is
                        // non-empty.
                        Desc += " \"" + TempRule.StandardValue + "\"";
                    }

                    if (TempRule.VirtualFunction != null)
                    {
                        Desc += " the return value of the " + TempRule.VirtualFunction.FunctionName + " function";

                        if (TempRule.VirtualFunctionArgs != null && TempRule.VirtualFunctionArgs.Length > 0)
                        {
                            Desc += " with arguments of ";

                            // Arguments are separated by " and". Arguments a and b give " with
                            // arguments of  a and b".
                            for (int i = 0; i < TempRule.VirtualFunctionArgs.Length; ++i)
                            {
                                if (i > 0)
                                    Desc += " and";

                                Desc += " " + TempRule.VirtualFunctionArgs[i];
                            }                           
                        }
                    }

                    // ActionTarget is assigned by a chain of checks, and a later match replaces an
                    // earlier one. The order of precedence runs assembly instruction, then part
                    // instruction, routing code, part and assembly, with assembly last and so
                    // winning.
                    if (TempRule.TargetAssmInstr != null && TempRule.TargetAssmInstrID >= 0)
                    {
                        ActionTarget = TempRule.TargetAssmInstr.Name + " assembly instruction";
                    }

                    if (TempRule.TargetPartInstr != null && TempRule.TargetPartInstrID >= 0)
                    {
                        ActionTarget = TempRule.TargetPartInstr.Name + " part instruction";
                    }

                    if (TempRule.TargetRoutingCode != null && TempRule.TargetRoutingCodeID >= 0)
                    {
                        ActionTarget = TempRule.TargetRoutingCode.Name + " routing code";
                    }

                    // Which part wording is used depends on the rule type. Part types not listed
                    // here leave ActionTarget as an earlier instruction or routing code target, or
                    // empty.
                    if (TempRule.TargetPart != null)
                    {
                        switch (Rule.RuleType)
                        {
                            case SimpleRuleTypes.FuzzyComputeALGORule:
                            case SimpleRuleTypes.ItemQuantityCalculationRule:
                                {
                                    if (TempRule.TargetPartID >= 0)
                                    {
                                        ActionTarget = " part value for the " + TempRule.TargetPart.Name + " part";
                                    }

                                    break;
                                }

                            case SimpleRuleTypes.AlternatePartRule:
                            case SimpleRuleTypes.AlternateHardwareRule:
                                {
                                    if (TempRule.TargetPartID >= 0)
                                    {
                                        ActionTarget = TempRule.TargetPart.Name + " part ID";
                                    }

                                    break;
                                }

                            case SimpleRuleTypes.AddHardwareRule:
                            case SimpleRuleTypes.HardwareSubstitutionRule:
                                {
                                    if (TempRule.TargetPartID >= 0)
                                    {
                                        ActionTarget = TempRule.TargetPart.Name + " part";
                                    }

                                    break;
                                }
                        }
                    }

                    // The assembly becomes the target only for AddAssemblyRule and
                    // SubstituteAssemblyRule, the two types that
                    // GenerateAssemblyConditionDescription leaves out.
                    if (TempRule.TargetAssembly != null)
                    {
                        switch (Rule.RuleType)
                        {
                            case SimpleRuleTypes.AddAssemblyRule:
                            case SimpleRuleTypes.SubstituteAssemblyRule:
                                {
                                    if (TempRule.TargetAssemblyID >= 0)
                                    {
                                        ActionTarget = "the " + TempRule.TargetAssembly.Name + " assembly";
                                    }

                                    break;
                                }
                        }
                    }
                }
            }

            // The placeholder is replaced even when ActionTarget is empty, so no literal {TARGET}
            // is ever left in the output.
            Desc = Desc.Replace("{TARGET}", ActionTarget);

            // The action phrase and condition text are joined by one space and end with a period.
            // When the rule has no action, Desc is empty, so the result starts with the space.
            Rule.Description = Desc + " " + CondDesc + ".";
        }
    }
}
