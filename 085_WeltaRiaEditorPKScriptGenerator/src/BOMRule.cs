/*
 * Turns one joined BOM_Rules and SimpleRules row into a rule. The SimpleRule base reads the shared
 * rule data. The constructor then reads each BOM target column and resolves the IDs against the
 * lists in a BOMSupportRecords object. Missing records are reported through OnLookupErrorOccured
 * unless Silent is set. For rules other than And and Or, the rule type then decides which target
 * becomes TrueTargetID and TrueTargetName. SameCondition extends the base comparison with target
 * IDs, and Copy and DeepCopy clone a rule, recreating its nested And and Or rules as BOMRule
 * objects.
 */
using System;

namespace WeltaRiaEditor.PKScriptGenerator
{
    public class BOMRule : SimpleRule
    {
        /// <summary>
        /// Each target is kept as an ID plus the resolved record. The ID stays 0 when its column is
        /// NULL. The record stays null when the column is NULL, when no support list was given, or
        /// when no record has that ID.
        /// </summary>
        public int TargetBaseUnitID = 0;
        public BOMBaseUnit TargetBaseUnit = null;
        public int TargetAssemblyID = 0;
        public BOMAssembly TargetAssembly = null;
        public int TargetAssmInstrID = 0;
        public BOMInstruction TargetAssmInstr = null;
        public int TargetPartID = 0;
        public BOMPart TargetPart = null;
        public int TargetPartInstrID = 0;
        public BOMInstruction TargetPartInstr = null;
        public int TargetRoutingCodeID = 0;
        public BOMRoutingCode TargetRoutingCode = null;
        public int CustomValueFunctionID = 0;
        public CustomFunction CustomValueFunction = null;
        public int VirtualFunctionID = 0;
        public BOMVirtualFunction VirtualFunction = null;
        /// <summary>
        /// Pieces of br_VirtualFunctionArgs split on "::"; stays null when that column is NULL or
        /// when br_VirtualFunctionID is NULL, since the arguments are only read with an ID.
        /// </summary>
        public String[] VirtualFunctionArgs = null;
        public String StandardValue = null;
        /// <summary>
        /// Has no initializer, so it keeps the enum's zero value when br_RoundingDirection is NULL.
        /// </summary>
        public RoundingDirections RoundingDirection;
        public double RoundingPrecision = 0;
        public int LookupTableID = 0;
        public BOMLookupTable LookupTable = null;

        public int TrueTargetID = 0;    // the identifier of the different targets based on the type of rule
        /// <summary>
        /// Name of the record chosen as TrueTargetID; stays empty when that record was not resolved
        /// or the rule is an And or Or row.
        /// </summary>
        public string TrueTargetName = string.Empty;

        /// <summary>
        /// Creates an empty rule for Copy or DeepCopy to fill; the copy methods use it for each
        /// nested And and Or rule.
        /// </summary>
        public BOMRule()
        {
        }

        /// <summary>
        /// Reads from the row r is currently positioned on, which must carry the BOM_Rules columns
        /// named below. ID and Action come from SimpleRule and are used here only after the base
        /// constructor has run. When SupportRecs is null, no records are resolved and no
        /// missing-record messages are raised.
        /// </summary>
        public BOMRule(string ConnectionString,
                        System.Data.SqlClient.SqlDataReader r,
                        SimpleRuleTypes Type,
                        SimpleRuleQuestionList SourceQuestions,
                        BOMSupportRecords SupportRecs,
                        bool Silent)
            : base(ConnectionString, r, Type, SourceQuestions, null,
                        (SupportRecs == null ? null : SupportRecs.CustomConditions), null, Silent)
        {
            // Each optional target follows one pattern. A NULL column leaves ID 0 and no record.
            // Otherwise the ID is unboxed, so the column must be an int. When the matching support
            // list exists, the ID is resolved through it, and a missing record is reported unless
            // Silent is set.
            Object o = r["br_TargetShortDescID"];
            if (o != System.DBNull.Value)
            {
                this.TargetBaseUnitID = (int)o;
                if (SupportRecs != null && SupportRecs.BaseUnits != null)
                {
                    this.TargetBaseUnit = SupportRecs.BaseUnits.FindByID(this.TargetBaseUnitID);
                    if (this.TargetBaseUnit == null && !Silent)
                        OnLookupErrorOccured("The base unit record is missing for one of the rules. " + "Short description ID " + this.TargetBaseUnitID.ToString() + ", " + "rule ID " + this.ID.ToString());
                }
            }
            o = r["br_TargetShortDescCondition"];
            if (o != System.DBNull.Value)
                this.ConditionTypes.TargetBaseUnitCondition = (ConditionTypes)System.Convert.ToInt32(o);
            o = r["br_TargetAssemblyID"];
            if (o != System.DBNull.Value)
            {
                this.TargetAssemblyID = (int)o;
                if (SupportRecs != null && SupportRecs.Assemblies != null)
                {
                    this.TargetAssembly = SupportRecs.Assemblies.FindByID(this.TargetAssemblyID);
                    if (this.TargetAssembly == null && !Silent)
                        OnLookupErrorOccured("The assembly record is missing for one of the rules. " + "Assembly ID " + this.TargetAssemblyID.ToString() + ", " + "rule ID " + this.ID.ToString());
                }
            }
            o = r["br_TargetAssemblyCondition"];
            if (o != System.DBNull.Value)
                this.ConditionTypes.TargetAssemblyCondition = (ConditionTypes)System.Convert.ToInt32(o);
            o = r["br_TargetAssmInstrID"];
            if (o != System.DBNull.Value)
            {
                this.TargetAssmInstrID = (int)o;
                if (SupportRecs != null && SupportRecs.Instructions != null)
                {
                    this.TargetAssmInstr = SupportRecs.Instructions.FindByID(this.TargetAssmInstrID);
                    if (this.TargetAssmInstr == null && !Silent)
                        OnLookupErrorOccured("The instruction record is missing for one of the rules. " + "Instruction ID " + this.TargetAssmInstrID.ToString() + ", " + "rule ID " + this.ID.ToString());
                }
            }
            o = r["br_TargetPartID"];
            if (o != System.DBNull.Value)
            {
                this.TargetPartID = (int)o;
                if (SupportRecs != null && SupportRecs.Parts != null)
                {
                    this.TargetPart = SupportRecs.Parts.FindByID(this.TargetPartID);
                    if (this.TargetPart == null && !Silent)
                        OnLookupErrorOccured("The part record is missing for one of the rules. " + "Part ID " + this.TargetPartID.ToString() + ", " + "rule ID " + this.ID.ToString());
                }
            }
            o = r["br_TargetPartCondition"];
            if (o != System.DBNull.Value)
                this.ConditionTypes.TargetPartCondition = (ConditionTypes)System.Convert.ToInt32(o);
            // The part instruction is resolved against the same Instructions list as the assembly
            // instruction.
            o = r["br_TargetPartInstrID"];
            if (o != System.DBNull.Value)
            {
                this.TargetPartInstrID = (int)o;
                if (SupportRecs != null && SupportRecs.Instructions != null)
                {
                    this.TargetPartInstr = SupportRecs.Instructions.FindByID(this.TargetPartInstrID);
                    if (this.TargetPartInstr == null && !Silent)
                        OnLookupErrorOccured("The instruction record is missing for one of the rules. " + "Instruction ID " + this.TargetPartInstrID.ToString() + ", " + "rule ID " + this.ID.ToString());
                }
            }
            o = r["br_TargetRoutingCodeID"];
            if (o != System.DBNull.Value)
            {
                this.TargetRoutingCodeID = (int)o;
                if (SupportRecs != null && SupportRecs.RCodes != null)
                {
                    this.TargetRoutingCode = SupportRecs.RCodes.FindByID(this.TargetRoutingCodeID);
                    if (this.TargetRoutingCode == null && !Silent)
                        OnLookupErrorOccured("The routing code record is missing for one of the rules. " + "Routing code ID " + this.TargetRoutingCodeID.ToString() + ", " + "rule ID " + this.ID.ToString());
                }
            }
            o = r["br_CustomValueFunctionID"];
            if (o != System.DBNull.Value)
            {
                this.CustomValueFunctionID = (int)o;
                if (SupportRecs != null && SupportRecs.CustomValues != null)
                {
                    // Custom value functions are checked with ContainsKey before the indexer is
                    // used; a missing ID is reported unless Silent and leaves CustomValueFunction
                    // null.
                    if (SupportRecs.CustomValues.ContainsKey(this.CustomValueFunctionID))
                        this.CustomValueFunction = SupportRecs.CustomValues[this.CustomValueFunctionID];
                    else if (!Silent)
                        OnLookupErrorOccured("The custom function record is missing for one of the rules. " + "Custom function ID " + this.CustomValueFunctionID.ToString() + ", " + "rule ID " + this.ID.ToString());
                }
            }
            o = r["br_VirtualFunctionID"];
            if (o != System.DBNull.Value)
            {
                this.VirtualFunctionID = (int)o;
                // With StringSplitOptions.None, "a::b" gives two pieces and "a::::b" gives three,
                // the middle one empty.
                o = r["br_VirtualFunctionArgs"];
                if (o != System.DBNull.Value)
                    this.VirtualFunctionArgs = ((string)o).Split(new string[] { "::" }, System.StringSplitOptions.None);
                if (SupportRecs != null && SupportRecs.VirutalFunctions != null)
                {
                    this.VirtualFunction = SupportRecs.VirutalFunctions.FindByID(this.VirtualFunctionID);
                    if (this.VirtualFunction == null && !Silent)
                        OnLookupErrorOccured("The virtual function record is missing for one of the rules. " + "Virtual function ID " + this.VirtualFunctionID.ToString() + ", " + "rule ID " + this.ID.ToString());
                }
            }
            // br_Value is kept as text unchanged; NULL leaves StandardValue null.
            o = r["br_Value"];
            if (o != System.DBNull.Value)
                this.StandardValue = (string)o;
            o = r["br_RoundingDirection"];
            if (o != System.DBNull.Value)
                this.RoundingDirection = (RoundingDirections)System.Convert.ToInt32(o);
            o = r["br_RoundingPrecision"];
            // The unboxing cast requires the column to come back as a double, such as a SQL float
            // column.
            if (o != System.DBNull.Value)
                this.RoundingPrecision = (double)o;
            o = r["br_LookupTableID"];
            if (o != System.DBNull.Value)
            {
                this.LookupTableID = (int)o;
                if (SupportRecs != null && SupportRecs.LookupTables != null)
                {
                    this.LookupTable = SupportRecs.LookupTables.FindByID(this.LookupTableID);
                    if (this.LookupTable == null && !Silent)
                        OnLookupErrorOccured("The lookup table record is missing for one of the rules. " + "BOM_LookupTables ID " + this.LookupTableID.ToString() + ", " + "rule ID " + this.ID.ToString());
                    // A table that was found but has no columns gets its own message; a missing
                    // table raises only the first message.
                    if (this.LookupTable != null && this.LookupTable.Columns.Count == 0 && !Silent)
                        OnLookupErrorOccured("No columns have been specified for one of the lookup tables. " + "BOM_LookupTables ID " + this.LookupTableID.ToString());
                }
            }
            // TrueTargetID stays 0 and TrueTargetName stays empty for And and Or rows.
            if (this.Action != SRActions.And && this.Action != SRActions.Or)
                // these rules don't need a target
                switch (Type)
                {
                    // Each group of rule types picks the one target column that identifies its
                    // subject. BOMRuleList.LoadFromDB orders its query by the same column for the
                    // same groups, and SplitByTrueTarget relies on that order.
                    case SimpleRuleTypes.WindowAssemblyExclusion:
                    case SimpleRuleTypes.WrappingAssemblyExclusion:
                        this.TrueTargetID = this.TargetAssemblyID;
                        this.TrueTargetName = (this.TargetAssembly != null ? this.TargetAssembly.Name : "");
                        // A zero here means the required target column was NULL or held 0.
                        if (this.TrueTargetID == 0 && !Silent)
                            OnLookupErrorOccured("One of the assembly rules is missing its target assembly. This type of rule must have that target. " + "(rule ID " + this.ID.ToString() + ")");
                        break;
                    case SimpleRuleTypes.WindowAssmInstrExclusion:
                    case SimpleRuleTypes.WrappingAssmInstrExclusion:
                    case SimpleRuleTypes.WindowAssmInstrValue:
                    case SimpleRuleTypes.WrappingAssmInstrValue:
                        this.TrueTargetID = this.TargetAssmInstrID;
                        this.TrueTargetName = (this.TargetAssmInstr != null ? this.TargetAssmInstr.Name : "");
                        if (this.TrueTargetID == 0 && !Silent)
                            OnLookupErrorOccured("One of the assembly instruction rules is missing its target assembly instruction. This type of rule must have that target. " + "(rule ID " + this.ID.ToString() + ")");
                        break;
                    case SimpleRuleTypes.WindowPartExclusion:
                    case SimpleRuleTypes.WrappingPartExclusion:
                    case SimpleRuleTypes.WindowPartValue:
                    case SimpleRuleTypes.WrappingPartValue:
                    case SimpleRuleTypes.WindowPartCode:
                    case SimpleRuleTypes.WrappingPartCode:
                        // Part, part instruction and routing code cases leave TrueTargetName at
                        // its initial empty string when the record was not resolved. The assembly
                        // cases assign an empty name in the same situation.
                        this.TrueTargetID = this.TargetPartID;
                        if (this.TrueTargetID == 0 && !Silent)
                            OnLookupErrorOccured("One of the part rules is missing its target part. This type of rule must have that target. " + "(rule ID " + this.ID.ToString() + ")");
                        if (this.TargetPart != null)
                            this.TrueTargetName = this.TargetPart.Name;
                        break;
                    case SimpleRuleTypes.WindowPartInstrExclusion:
                    case SimpleRuleTypes.WrappingPartInstrExclusion:
                    case SimpleRuleTypes.WindowPartInstrValue:
                    case SimpleRuleTypes.WrappingPartInstrValue:
                        this.TrueTargetID = this.TargetPartInstrID;
                        if (this.TrueTargetID == 0 && !Silent)
                            OnLookupErrorOccured("One of the part instruction rules is missing its target part instruction. This type of rule must have that target. " + "(rule ID " + this.ID.ToString() + ")");
                        if (this.TargetPartInstr != null)
                            this.TrueTargetName = this.TargetPartInstr.Name;
                        break;
                    case SimpleRuleTypes.WindowRoutingCodeExclusion:
                    case SimpleRuleTypes.WrappingRoutingCodeExclusion:
                        this.TrueTargetID = this.TargetRoutingCodeID;
                        if (this.TrueTargetID == 0 && !Silent)
                            OnLookupErrorOccured("One of the routing code rules is missing its target routing code. This type of rule must have that target. " + "(rule ID " + this.ID.ToString() + ")");
                        if (this.TargetRoutingCode != null)
                            this.TrueTargetName = this.TargetRoutingCode.Name;
                        break;
                    // Unknown types are reported even when Silent is true, unlike the lookup
                    // messages above.
                    default:
                        OnLookupErrorOccured("Unrecognized BOM rule type " + Type.ToString());
                        break;
                }
        }

        /// <summary>
        /// Two rules match only if the base comparison holds and all five IDs are equal: base unit,
        /// assembly, assembly instruction, part and part instruction. Routing code, value, function
        /// and lookup fields are not compared. For example, targets 3/0/0/12/0 against 3/0/0/14/0
        /// give false. Once the base comparison succeeds, rule must be a BOMRule, or the cast
        /// throws.
        /// </summary>
        public override Boolean SameCondition(SimpleRule rule)
        {
            Boolean r = base.SameCondition(rule);
            if (r)
            {
                BOMRule bomRule = (BOMRule)rule;
                r = r && (this.TargetBaseUnitID == bomRule.TargetBaseUnitID);
                r = r && (this.TargetAssemblyID == bomRule.TargetAssemblyID);
                r = r && (this.TargetAssmInstrID == bomRule.TargetAssmInstrID);
                r = r && (this.TargetPartID == bomRule.TargetPartID);
                r = r && (this.TargetPartInstrID == bomRule.TargetPartInstrID);
            }
            return r;
        }

        /// <summary>
        /// Copies the base data first. Then OrRules and AndedRules are rebuilt as new lists of new
        /// BOMRule objects, each filled by Copy, so the two rules' nested lists are separate. The
        /// BOM fields are then assigned as they are, so resolved records and the
        /// VirtualFunctionArgs array are shared with the source. SourceObject must be a BOMRule,
        /// since those assignments read from it.
        /// </summary>
        public override void Copy(SimpleRule SourceObject)
        {
            base.Copy(SourceObject);

            BOMRule BOMSourceObject = SourceObject as BOMRule;

            // Every nested rule is copied through BOMRule.Copy, which in turn needs each nested
            // source to be a BOMRule.
            if (SourceObject.OrRules != null)
            {
                OrRules = new SimpleRuleList();
                foreach (SimpleRule r in SourceObject.OrRules)
                {
                    BOMRule copyRule = new BOMRule();
                    copyRule.Copy(r);
                    OrRules.Add(copyRule);
                }
            }
            if (SourceObject.AndedRules != null)
            {
                AndedRules = new SimpleRuleList();
                foreach (SimpleRule r in SourceObject.AndedRules)
                {
                    BOMRule copyRule = new BOMRule();
                    copyRule.Copy(r);
                    AndedRules.Add(copyRule);
                }
            }
            this.TargetBaseUnitID = BOMSourceObject.TargetBaseUnitID;
            this.TargetBaseUnit = BOMSourceObject.TargetBaseUnit;
            this.TargetAssemblyID = BOMSourceObject.TargetAssemblyID;
            this.TargetAssembly = BOMSourceObject.TargetAssembly;
            this.TargetAssmInstrID = BOMSourceObject.TargetAssmInstrID;
            this.TargetAssmInstr = BOMSourceObject.TargetAssmInstr;
            this.TargetPartID = BOMSourceObject.TargetPartID;
            this.TargetPart = BOMSourceObject.TargetPart;
            this.TargetPartInstrID = BOMSourceObject.TargetPartInstrID;
            this.TargetPartInstr = BOMSourceObject.TargetPartInstr;
            this.TargetRoutingCodeID = BOMSourceObject.TargetRoutingCodeID;
            this.TargetRoutingCode = BOMSourceObject.TargetRoutingCode;
            this.CustomValueFunctionID = BOMSourceObject.CustomValueFunctionID;
            this.CustomValueFunction = BOMSourceObject.CustomValueFunction;
            this.VirtualFunctionID = BOMSourceObject.VirtualFunctionID;
            this.VirtualFunction = BOMSourceObject.VirtualFunction;
            this.VirtualFunctionArgs = BOMSourceObject.VirtualFunctionArgs;
            this.StandardValue = BOMSourceObject.StandardValue;
            this.RoundingDirection = BOMSourceObject.RoundingDirection;
            this.RoundingPrecision = BOMSourceObject.RoundingPrecision;
            this.LookupTableID = BOMSourceObject.LookupTableID;
            this.LookupTable = BOMSourceObject.LookupTable;
        }

        /// <summary>
        /// Follows the same steps as Copy, but uses base.DeepCopy and DeepCopy on each nested rule.
        /// The BOM fields below are still assigned by reference, so records and the argument array
        /// remain shared with the source.
        /// </summary>
        public override void DeepCopy(SimpleRule SourceObject)
        {
            base.DeepCopy(SourceObject);

            BOMRule BOMSourceObject = SourceObject as BOMRule;

            if (SourceObject.OrRules != null)
            {
                OrRules = new SimpleRuleList();
                foreach (SimpleRule r in SourceObject.OrRules)
                {
                    BOMRule copyRule = new BOMRule();
                    copyRule.DeepCopy(r);
                    OrRules.Add(copyRule);
                }
            }
            if (SourceObject.AndedRules != null)
            {
                AndedRules = new SimpleRuleList();
                foreach (SimpleRule r in SourceObject.AndedRules)
                {
                    BOMRule copyRule = new BOMRule();
                    copyRule.DeepCopy(r);
                    AndedRules.Add(copyRule);
                }
            }
            this.TargetBaseUnitID = BOMSourceObject.TargetBaseUnitID;
            this.TargetBaseUnit = BOMSourceObject.TargetBaseUnit;
            this.TargetAssemblyID = BOMSourceObject.TargetAssemblyID;
            this.TargetAssembly = BOMSourceObject.TargetAssembly;
            this.TargetAssmInstrID = BOMSourceObject.TargetAssmInstrID;
            this.TargetAssmInstr = BOMSourceObject.TargetAssmInstr;
            this.TargetPartID = BOMSourceObject.TargetPartID;
            this.TargetPart = BOMSourceObject.TargetPart;
            this.TargetPartInstrID = BOMSourceObject.TargetPartInstrID;
            this.TargetPartInstr = BOMSourceObject.TargetPartInstr;
            this.TargetRoutingCodeID = BOMSourceObject.TargetRoutingCodeID;
            this.TargetRoutingCode = BOMSourceObject.TargetRoutingCode;
            this.CustomValueFunctionID = BOMSourceObject.CustomValueFunctionID;
            this.CustomValueFunction = BOMSourceObject.CustomValueFunction;
            this.VirtualFunctionID = BOMSourceObject.VirtualFunctionID;
            this.VirtualFunction = BOMSourceObject.VirtualFunction;
            this.VirtualFunctionArgs = BOMSourceObject.VirtualFunctionArgs;
            this.StandardValue = BOMSourceObject.StandardValue;
            this.RoundingDirection = BOMSourceObject.RoundingDirection;
            this.RoundingPrecision = BOMSourceObject.RoundingPrecision;
            this.LookupTableID = BOMSourceObject.LookupTableID;
            this.LookupTable = BOMSourceObject.LookupTable;
        }
    }
}
