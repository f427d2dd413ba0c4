/*
 * Reads assignment comments and simple-rule descriptions from the rule tables, and stores the
 * value rules that make up a select-case structure. Each comment lookup builds a SELECT by joining
 * strings: for every context object that exists it adds an equality filter, and for every one that
 * does not it adds an IS NULL filter. It runs the query through ExecuteSQLQuery on
 * Settings.ConnectionString and returns the first row's comment, or an empty string when no row
 * matches. Each simple-rule method picks a window or department rule type from the base unit's
 * type and returns every matching Description from BOM_Rules joined to SimpleRules.
 * BuildSelectCaseLogicValueRules inserts the select rule, then each case's option and value rules,
 * then the final rule, and writes each new ID back before linking that rule to its function,
 * procedure or nested select case.
 */
using System;
using System.Data;
using System.Collections.Generic;
using ZALDETIA.BOMGenerator.Logic;
using ZALDETIA.BOMGenerator.Logic.BaseObjects;
using ZALDETIA.BOMGenerator.Logic.DataObjects;
using ZALDETIA.BOMGenerator.Logic.DataObjects.ValueObjects;
using SysWinForms = System.Windows.Forms;
using WeltaRiaEditor.PKScriptGenerator;

namespace ZALDETIA.BOMGenerator.Logic
{
    public partial class AdvancedHelperClass
    {
        #region AssemblyPartToValueRules

        /// <summary>
        /// Public entry point that passes all three arguments unchanged to
        /// p_GetAssemblyPartToValueAssignmentComments and returns its result.
        /// </summary>
        public string GetAssemblyPartToValueAssignmentComments(Part oPart, BaseUnit oBaseUnit, Assembly oAssembly)
        {
            return p_GetAssemblyPartToValueAssignmentComments(oPart, oBaseUnit, oAssembly);
        }

        #endregion

        #region AssemblyPartIDToValueRules
        /// <summary>
        /// Finds the comment of the rule row that matches this exact combination of part, base unit
        /// and assembly. A null context is matched with IS NULL, not treated as a wildcard. For
        /// example, passing only a part finds only rows whose ShortDescID and AssemblyID are both
        /// NULL, and skips rows made for a particular assembly. oPart is read without a check, so
        /// it must not be null.
        /// </summary>
        private string p_GetAssemblyPartIDToValueAssignmentComments(Part oPart, BaseUnit oBaseUnit, Assembly oAssembly)
        {
            string strRetVal = "";
            DataSet dsTemp;

            string sqlStmt = "SELECT * FROM " + Settings.AssemblyPartIDToValueRuleTableName +
                " WHERE apid2vr_PartID = " + oPart.ID;

            // ObjectExists chooses between the two filters. The base unit's ID goes into the
            // ShortDescID column.
            if (HelperRoutines.ObjectExists(oBaseUnit))
                sqlStmt += " AND apid2vr_ShortDescID = " + oBaseUnit.ID;
            else
                sqlStmt += " AND apid2vr_ShortDescID IS NULL";
            if (HelperRoutines.ObjectExists(oAssembly))
                sqlStmt += " AND apid2vr_AssemblyID = " + oAssembly.ID;
            else
                sqlStmt += " AND apid2vr_AssemblyID IS NULL";

            // The query has no ORDER BY, so when several rows match, the one taken as Rows[0] is
            // whichever the database returns first. No table, or an empty table, leaves the result
            // as "".
            dsTemp = ExecuteSQLQuery(Settings.ConnectionString, sqlStmt);
            if (dsTemp.Tables.Count > 0 && dsTemp.Tables[0].Rows.Count > 0)
            {
                DataRow drAssign = dsTemp.Tables[0].Rows[0];
                // A NULL comment column is a DBNull, and its ToString gives an empty string, so
                // the caller cannot tell a NULL comment from a missing row.
                strRetVal = drAssign["apid2vr_AssignmentComments"].ToString();
            }
            return strRetVal;
        }
        /// <summary>
        /// Each overload passes null for every context it leaves out, and the private method turns
        /// each null into an IS NULL filter.
        /// </summary>
        public string GetAssemblyPartIDToValueAssignmentComments(Part oPart)
        {
            return p_GetAssemblyPartIDToValueAssignmentComments(oPart, null, null);
        }
        public string GetAssemblyPartIDToValueAssignmentComments(Part oPart, BaseUnit oBaseUnit)
        {
            return p_GetAssemblyPartIDToValueAssignmentComments(oPart, oBaseUnit, null);
        }
        public string GetAssemblyPartIDToValueAssignmentComments(Part oPart, Assembly oAssembly)
        {
            return p_GetAssemblyPartIDToValueAssignmentComments(oPart, null, oAssembly);
        }
        public string GetAssemblyPartIDToValueAssignmentComments(Part oPart, BaseUnit oBaseUnit, Assembly oAssembly)
        {
            return p_GetAssemblyPartIDToValueAssignmentComments(oPart, oBaseUnit, oAssembly);
        }

        #endregion

        #region PartInstructionToValue
        /// <summary>
        /// Works like the part-ID lookup, with the instruction as the required key and three
        /// optional contexts. The instruction is read without a check, so it must not be null. Any
        /// optional context that is not passed has to be NULL in the row for that row to match.
        /// </summary>
        private string p_GetPartInstructionToValueAssignmentComments(Instruction oInstruction, BaseUnit oBaseUnit, Assembly oAssembly, Part oPart)
        {
            string strRetVal = "";
            DataSet dsTemp;

            string sqlStmt = "SELECT * FROM " + Settings.PartInstructionToValueRuleTableName +
                " WHERE pi2vr_InstructionID = " + oInstruction.ID;

            if (HelperRoutines.ObjectExists(oBaseUnit))
                sqlStmt += " AND pi2vr_ShortDescID = " + oBaseUnit.ID;
            else
                sqlStmt += " AND pi2vr_ShortDescID IS NULL";

            if (HelperRoutines.ObjectExists(oAssembly))
                sqlStmt += " AND pi2vr_AssemblyID = " + oAssembly.ID;
            else
                sqlStmt += " AND pi2vr_AssemblyID IS NULL";

            // The part filter is the last AND condition. It follows the same rule: an equal ID
            // when the part exists, IS NULL when it does not.
            if (HelperRoutines.ObjectExists(oPart))
                sqlStmt += " AND pi2vr_PartID = " + oPart.ID;
            else
                sqlStmt += " AND pi2vr_PartID IS NULL";

            // Only the first matching row is read, and an empty result gives "".
            dsTemp = ExecuteSQLQuery(Settings.ConnectionString, sqlStmt);
            if (dsTemp.Tables.Count > 0 && dsTemp.Tables[0].Rows.Count > 0)
            {
                DataRow drAssign = dsTemp.Tables[0].Rows[0];
                strRetVal = drAssign["pi2vr_AssignmentComments"].ToString();
            }
            return strRetVal;
        }
        /// <summary>
        /// The eight overloads cover every combination of base unit, assembly and part. Each one
        /// fills the contexts it leaves out with null.
        /// </summary>
        public string GetPartInstructionToValueAssignmentComments(Instruction oInstruction)
        {
            return p_GetPartInstructionToValueAssignmentComments(oInstruction, null, null, null);
        }
        public string GetPartInstructionToValueAssignmentComments(Instruction oInstruction, BaseUnit oBaseUnit)
        {
            return p_GetPartInstructionToValueAssignmentComments(oInstruction, oBaseUnit, null, null);
        }
        public string GetPartInstructionToValueAssignmentComments(Instruction oInstruction, Assembly oAssembly)
        {
            return p_GetPartInstructionToValueAssignmentComments(oInstruction, null, oAssembly, null);
        }
        public string GetPartInstructionToValueAssignmentComments(Instruction oInstruction, Part oPart)
        {
            return p_GetPartInstructionToValueAssignmentComments(oInstruction, null, null, oPart);
        }
        public string GetPartInstructionToValueAssignmentComments(Instruction oInstruction, BaseUnit oBaseUnit, Assembly oAssembly)
        {
            return p_GetPartInstructionToValueAssignmentComments(oInstruction, oBaseUnit, oAssembly, null);
        }
        public string GetPartInstructionToValueAssignmentComments(Instruction oInstruction, BaseUnit oBaseUnit, Part oPart)
        {
            return p_GetPartInstructionToValueAssignmentComments(oInstruction, oBaseUnit, null, oPart);
        }
        public string GetPartInstructionToValueAssignmentComments(Instruction oInstruction, Assembly oAssembly, Part oPart)
        {
            return p_GetPartInstructionToValueAssignmentComments(oInstruction, null, oAssembly, oPart);
        }
        public string GetPartInstructionToValueAssignmentComments(Instruction oInstruction, BaseUnit oBaseUnit, Assembly oAssembly, Part oPart)
        {
            return p_GetPartInstructionToValueAssignmentComments(oInstruction, oBaseUnit, oAssembly, oPart);
        }

        #endregion

        #region Select Cases
        /// <summary>
        /// Stores the select rule, every case's option and value rules, and the final rule, in that
        /// order. Each stored rule gets its new ID and its relationship rows. The result is never
        /// set to false, so the method returns true unless an exception is thrown. A nested
        /// select-case rule is linked through AddSelectCaseToValueRuleRelationships, but its own
        /// case elements are not stored by this call.
        /// </summary>
        public bool BuildSelectCaseLogicValueRules(SelectCaseCompoundLogic oSelectCaseLogic)
        {
            Boolean blnRetVal = true;
            // One variable receives the scalar result of every AddValueRule call. It is only read
            // right after a call that returned true, so each ID comes from the insert just made.
            Object objReturnID = null;

            //Add the main Select Case rule
            if (p_BuildableValueRule(oSelectCaseLogic.SelectValueRule))
            {
                // AddValueRule inserts the row and returns the new identity through objReturnID.
                // The ID is set on the rule object before the relationship methods receive it.
                if (AddValueRule(oSelectCaseLogic.SelectValueRule, ref objReturnID))
                {
                    oSelectCaseLogic.SelectValueRule.ID = objReturnID.ToString();
                    IValueRule value = oSelectCaseLogic.SelectValueRule;
                    // Only function-lookup rules, stored-procedure rules and select-case compound
                    // rules get a relationship row here. Any other rule type, such as a standard
                    // or custom-logic rule or an if-then-else compound rule, is inserted without
                    // any link.
                    switch (value.RuleType)
                    {
                        case ValueRuleTypes.FunctionLookup:
                            AddValueRuleToVirtualFunctionRelationship(value, ((FunctionLookupValueRule)value).AssignedFunction);
                            break;
                        case ValueRuleTypes.StoredProcedure:
                            AddValueRuleToStoredProcedureRelationship(value, ((StoredProcedureValueRule)value).AssignedStoredProcedure);
                            break;
                        case ValueRuleTypes.Compound:
                            // These casts assume that every rule with type Compound implements
                            // ICompoundValueRule, and that every rule with compound type
                            // SelectCase is a SelectCaseCompoundLogic.
                            switch (((ICompoundValueRule)value).CompoundValueRuleType)
                            {
                                case CompoundValueRuleTypes.SelectCase:
                                    AddSelectCaseToValueRuleRelationships((SelectCaseCompoundLogic)value);
                                    break;
                            }
                            break;
                    }
                }
            }

            //Add all of the Case elements 
            foreach (CaseElement oCase in oSelectCaseLogic.CaseElements)
            {
                // The option rule of each case is stored before its value rule, and both go
                // through the same build, insert and link steps.
                if (p_BuildableValueRule(oCase.CaseOptionValueRule))
                {
                    if (AddValueRule(oCase.CaseOptionValueRule, ref objReturnID))
                    {
                        oCase.CaseOptionValueRule.ID = objReturnID.ToString();
                        IValueRule value = oCase.CaseOptionValueRule;
                        switch (value.RuleType)
                        {
                            case ValueRuleTypes.FunctionLookup:
                                AddValueRuleToVirtualFunctionRelationship(value, ((FunctionLookupValueRule)value).AssignedFunction);
                                break;
                            case ValueRuleTypes.StoredProcedure:
                                AddValueRuleToStoredProcedureRelationship(value, ((StoredProcedureValueRule)value).AssignedStoredProcedure);
                                break;
                            case ValueRuleTypes.Compound:
                                switch (((ICompoundValueRule)value).CompoundValueRuleType)
                                {
                                    case CompoundValueRuleTypes.SelectCase:
                                        AddSelectCaseToValueRuleRelationships((SelectCaseCompoundLogic)value);
                                        break;
                                }
                                break;
                        }
                    }
                }
                // The case's value rule is checked on its own, so a case can have its option
                // stored and its value skipped, or the reverse.
                if (p_BuildableValueRule(oCase.CaseValueValueRule))
                {
                    if (AddValueRule(oCase.CaseValueValueRule, ref objReturnID))
                    {
                        oCase.CaseValueValueRule.ID = objReturnID.ToString();
                        IValueRule value = oCase.CaseValueValueRule;
                        switch (value.RuleType)
                        {
                            case ValueRuleTypes.FunctionLookup:
                                AddValueRuleToVirtualFunctionRelationship(value, ((FunctionLookupValueRule)value).AssignedFunction);
                                break;
                            case ValueRuleTypes.StoredProcedure:
                                AddValueRuleToStoredProcedureRelationship(value, ((StoredProcedureValueRule)value).AssignedStoredProcedure);
                                break;
                            case ValueRuleTypes.Compound:
                                switch (((ICompoundValueRule)value).CompoundValueRuleType)
                                {
                                    case CompoundValueRuleTypes.SelectCase:
                                        AddSelectCaseToValueRuleRelationships((SelectCaseCompoundLogic)value);
                                        break;
                                }
                                break;
                        }
                    }
                }
            }

            //Add the final value                        
            if (p_BuildableValueRule(oSelectCaseLogic.FinalValueRule))
            {
                // The final rule is stored last, after all of the case rules, and follows the same
                // build, insert and link steps.
                if (AddValueRule(oSelectCaseLogic.FinalValueRule, ref objReturnID))
                {
                    oSelectCaseLogic.FinalValueRule.ID = objReturnID.ToString();
                    IValueRule value = oSelectCaseLogic.FinalValueRule;
                    switch (value.RuleType)
                    {
                        case ValueRuleTypes.FunctionLookup:
                            AddValueRuleToVirtualFunctionRelationship(value, ((FunctionLookupValueRule)value).AssignedFunction);
                            break;
                        case ValueRuleTypes.StoredProcedure:
                            AddValueRuleToStoredProcedureRelationship(value, ((StoredProcedureValueRule)value).AssignedStoredProcedure);
                            break;
                        case ValueRuleTypes.Compound:
                            switch (((ICompoundValueRule)value).CompoundValueRuleType)
                            {
                                case CompoundValueRuleTypes.SelectCase:
                                    AddSelectCaseToValueRuleRelationships((SelectCaseCompoundLogic)value);
                                    break;
                            }
                            break;
                    }
                }
            }

            // This is always true at this point, because nothing in the method sets it to false.
            return blnRetVal;
        }
        #endregion


        #region Private Methods

        /// <summary>
        /// Decides whether a rule should be inserted. Rules flagged Standard are skipped, and so is
        /// any rule of type None; every other rule is built. For example, a non-standard
        /// FunctionLookup rule gives true, and a standard one gives false. Standard is read
        /// directly, so the rule must not be null.
        /// </summary>
        private Boolean p_BuildableValueRule(IValueRule oValueRule)
        {
            Boolean blnRetVal = true;
            if (oValueRule.Standard)
                blnRetVal = false;
            switch (oValueRule.RuleType)
            {
                case ValueRuleTypes.None:
                    blnRetVal = false;
                    break;
            }
            return blnRetVal;
        }
                #endregion

        #region SimpleRuleComments

        /// <summary>
        /// Returns the descriptions of the exclusion rules for this base unit and assembly.
        /// InheritedList is inserted as it is into IN (...), so it must be a comma-separated list
        /// of IDs, such as 3,7,12. A row matches when its short-description target is in that list
        /// or is NULL. Unlike the other simple-rule lookups, the assembly has to match exactly, and
        /// a NULL assembly target does not match.
        /// </summary>
        public string[] GetAllAssemblyExclusionSimpleRuleComments(BaseUnit SourceBaseUnit, Assembly SourceAssembly, string InheritedList)
        {
            List<string> lstTec = new List<string>();
            string sqlStmt;
            SimpleRuleTypes SourceRuleType;
            // Every base unit type other than Window uses the department rule type.
            if (SourceBaseUnit.Type == BaseUnitTypes.Window)
            {
                SourceRuleType = SimpleRuleTypes.WindowAssemblyUnitExclusion;
            }
            else
            {
                SourceRuleType = SimpleRuleTypes.DepartmentAssemblyUnitExclusion;
            }

            // The rule type enum is written as its integer value, so the number stored in
            // SimpleRules.Type has to match the enum.
            sqlStmt = "SELECT Description FROM BOM_Rules INNER JOIN SimpleRules ON(BOM_Rules.br_SimpleRuleID = SimpleRules.ID)"
                + " WHERE (br_TargetShortDescID IN (" + InheritedList + ") OR br_TargetShortDescID IS NULL) AND (br_TargetAssemblyID = " + SourceAssembly.ID + ") AND Type = " + (int)SourceRuleType;

            DataSet dstTemp;
            dstTemp = ExecuteSQLQuery(Settings.ConnectionString, sqlStmt);

            // This reads Tables[0] without checking the table count. No matching rows gives an
            // empty array, and the descriptions keep the order the query returns them in.
            foreach (DataRow drTemp in dstTemp.Tables[0].Rows)
            {
                lstTec.Add(drTemp["Description"].ToString());
            }
            return lstTec.ToArray();//end of function
        }
        /// <summary>
        /// The instruction target has to match exactly. The assembly target can be this assembly or
        /// NULL, so a rule written for any assembly also applies.
        /// </summary>
        public string[] GetAllAssemblyInstructionExclusionSimpleRuleComments(BaseUnit SourceBaseUnit, Assembly SourceAssembly, Instruction SourceInstruction, string InheritedList)
        {
            List<string> lstTec = new List<string>();
            string sqlStmt;
            SimpleRuleTypes SourceRuleType;
            if (SourceBaseUnit.Type == BaseUnitTypes.Window)
            {
                SourceRuleType = SimpleRuleTypes.WindowAssmInstrExclusion;
            }
            else
            {
                SourceRuleType = SimpleRuleTypes.DepartmentAssmInstrExclusion;
            }

            // For example, with InheritedList "3,7", assembly 12 and instruction 5, a rule
            // targeting short description 7, any assembly (NULL) and instruction 5 matches. The
            // same rule with instruction 6 does not match.
            sqlStmt = "SELECT Description FROM BOM_Rules INNER JOIN SimpleRules ON(BOM_Rules.br_SimpleRuleID = SimpleRules.ID)"
                + " WHERE (br_TargetShortDescID IN (" + InheritedList + ") OR br_TargetShortDescID IS NULL) AND (br_TargetAssemblyID = " + SourceAssembly.ID + " OR br_TargetAssemblyID IS NULL) AND (br_TargetAssmInstrID = " + SourceInstruction.ID + ") AND Type = " + (int)SourceRuleType;

            DataSet dstTemp;
            dstTemp = ExecuteSQLQuery(Settings.ConnectionString, sqlStmt);

            foreach (DataRow drTemp in dstTemp.Tables[0].Rows)
            {
                lstTec.Add(drTemp["Description"].ToString());
            }
            return lstTec.ToArray();//end of function
        }
        /// <summary>
        /// Uses the same filters as the instruction exclusion lookup. Only the rule type changes,
        /// here to the window or department instruction value assignment.
        /// </summary>
        public string[] GetAllAssemblyInstructionValueSimpleRuleComments(BaseUnit SourceBaseUnit, Assembly SourceAssembly, Instruction SourceInstruction, string InheritedList)
        {
            List<string> lstTec = new List<string>();
            string sqlStmt;

            SimpleRuleTypes SourceRuleType;
            if (SourceBaseUnit.Type == BaseUnitTypes.Window)
            {
                SourceRuleType = SimpleRuleTypes.WindowUnitAssemblyInstrValueAssignment;
            }
            else
            {
                SourceRuleType = SimpleRuleTypes.DepartmentUnitAssemblyInstrValueAssignment;
            }

            sqlStmt = "SELECT Description FROM BOM_Rules INNER JOIN SimpleRules ON(BOM_Rules.br_SimpleRuleID = SimpleRules.ID)"
                + " WHERE (br_TargetShortDescID IN (" + InheritedList + ") OR br_TargetShortDescID IS NULL) AND (br_TargetAssemblyID = " + SourceAssembly.ID + " OR br_TargetAssemblyID IS NULL) AND (br_TargetAssmInstrID = " + SourceInstruction.ID + ") AND Type = " + (int)SourceRuleType;

            DataSet dstTemp;
            dstTemp = ExecuteSQLQuery(Settings.ConnectionString, sqlStmt);

            foreach (DataRow drTemp in dstTemp.Tables[0].Rows)
            {
                lstTec.Add(drTemp["Description"].ToString());
            }
            return lstTec.ToArray();//end of function

        }
        /// <summary>
        /// Filters on the routing code. The routing code has to match exactly, and the assembly can
        /// match or be NULL.
        /// </summary>
        public string[] GetAllAssemblyRoutingCodeExclusionSimpleRuleComments(BaseUnit SourceBaseUnit, Assembly SourceAssembly, RoutingCode SourceRoutingCode, string InheritedList)
        {
            List<string> lstTec = new List<string>();
            string sqlStmt;

            SimpleRuleTypes SourceRuleType;
            if (SourceBaseUnit.Type == BaseUnitTypes.Window)
            {
                SourceRuleType = SimpleRuleTypes.WindowAssmRoutingExclusion;
            }
            else
            {
                SourceRuleType = SimpleRuleTypes.DepartmentAssmRoutingExclusion;
            }

            sqlStmt = "SELECT Description FROM BOM_Rules INNER JOIN SimpleRules ON(BOM_Rules.br_SimpleRuleID = SimpleRules.ID)"
                + " WHERE (br_TargetShortDescID IN (" + InheritedList + ") OR br_TargetShortDescID IS NULL) AND (br_TargetAssemblyID = " + SourceAssembly.ID + " OR br_TargetAssemblyID IS NULL) AND (br_TargetRoutingCodeID = " + SourceRoutingCode.ID + ") AND Type = " + (int)SourceRuleType;

            DataSet dstTemp;
            dstTemp = ExecuteSQLQuery(Settings.ConnectionString, sqlStmt);

            foreach (DataRow drTemp in dstTemp.Tables[0].Rows)
            {
                lstTec.Add(drTemp["Description"].ToString());
            }
            return lstTec.ToArray();//end of function   
        }
        /// <summary>
        /// Returns the part exclusion descriptions. The part has to match exactly, and the assembly
        /// can match or be NULL.
        /// </summary>
        public string[] GetAllAssemblyPartExclusionSimpleRuleComments(BaseUnit SourceBaseUnit, Assembly SourceAssembly, Part SourcePart, string InheritedList)
        {
            List<string> lstTec = new List<string>();
            string sqlStmt;
            SimpleRuleTypes SourceRuleType;
            if (SourceBaseUnit.Type == BaseUnitTypes.Window)
            {
                SourceRuleType = SimpleRuleTypes.WindowAssmPartExclusion;
            }
            else
            {
                SourceRuleType = SimpleRuleTypes.DepartmentAssmPartExclusion;
            }

            sqlStmt = "SELECT Description FROM BOM_Rules INNER JOIN SimpleRules ON(BOM_Rules.br_SimpleRuleID = SimpleRules.ID)"
                + " WHERE (br_TargetShortDescID IN (" + InheritedList + ") OR br_TargetShortDescID IS NULL) AND (br_TargetAssemblyID = " + SourceAssembly.ID + " OR br_TargetAssemblyID IS NULL) AND (br_TargetPartID = " + SourcePart.ID + ") AND Type = " + (int)SourceRuleType;

            DataSet dstTemp;
            dstTemp = ExecuteSQLQuery(Settings.ConnectionString, sqlStmt);

            foreach (DataRow drTemp in dstTemp.Tables[0].Rows)
            {
                lstTec.Add(drTemp["Description"].ToString());
            }
            return lstTec.ToArray();//end of function
        }
        /// <summary>
        /// Uses the same filters as the part exclusion lookup, and differs only in the rule type,
        /// which is the part-ID value assignment type.
        /// </summary>
        public string[] GetAllAssemblyPartIDSimpleRuleComments(BaseUnit SourceBaseUnit, Assembly SourceAssembly, Part SourcePart, string InheritedList)
        {
            List<string> lstTec = new List<string>();
            string sqlStmt;
            SimpleRuleTypes SourceRuleType;
            if (SourceBaseUnit.Type == BaseUnitTypes.Window)
            {
                SourceRuleType = SimpleRuleTypes.WindowAssmPartIDValueAssignment;
            }
            else
            {
                SourceRuleType = SimpleRuleTypes.DepartmentAssmPartIDValueAssignment;
            }

            sqlStmt = "SELECT Description FROM BOM_Rules INNER JOIN SimpleRules ON(BOM_Rules.br_SimpleRuleID = SimpleRules.ID)"
                + " WHERE (br_TargetShortDescID IN (" + InheritedList + ") OR br_TargetShortDescID IS NULL) AND (br_TargetAssemblyID = " + SourceAssembly.ID + " OR br_TargetAssemblyID IS NULL) AND (br_TargetPartID = " + SourcePart.ID + ") AND Type = " + (int)SourceRuleType;

            DataSet dstTemp;
            dstTemp = ExecuteSQLQuery(Settings.ConnectionString, sqlStmt);

            foreach (DataRow drTemp in dstTemp.Tables[0].Rows)
            {
                lstTec.Add(drTemp["Description"].ToString());
            }
            return lstTec.ToArray();//end of function
        }
        /// <summary>
        /// Uses the same filters as the part exclusion lookup, with the part value assignment rule
        /// type.
        /// </summary>
        public string[] GetAllAssemblyPartValueSimpleRuleComments(BaseUnit SourceBaseUnit, Assembly SourceAssembly, Part SourcePart, string InheritedList)
        {
            List<string> lstTec = new List<string>();
            string sqlStmt;

            SimpleRuleTypes SourceRuleType;
            if (SourceBaseUnit.Type == BaseUnitTypes.Window)
            {
                SourceRuleType = SimpleRuleTypes.WindowAssmPartValueAssignment;
            }
            else
            {
                SourceRuleType = SimpleRuleTypes.DepartmentAssmPartValueAssignment;
            }

            sqlStmt = "SELECT Description FROM BOM_Rules INNER JOIN SimpleRules ON(BOM_Rules.br_SimpleRuleID = SimpleRules.ID)"
                + " WHERE (br_TargetShortDescID IN (" + InheritedList + ") OR br_TargetShortDescID IS NULL) AND (br_TargetAssemblyID = " + SourceAssembly.ID + " OR br_TargetAssemblyID IS NULL) AND (br_TargetPartID = " + SourcePart.ID + ") AND Type = " + (int)SourceRuleType;

            DataSet dstTemp;
            dstTemp = ExecuteSQLQuery(Settings.ConnectionString, sqlStmt);

            foreach (DataRow drTemp in dstTemp.Tables[0].Rows)
            {
                lstTec.Add(drTemp["Description"].ToString());
            }
            return lstTec.ToArray();//end of function   

        }
        /// <summary>
        /// Filters on the part instruction. Here the part target can also be NULL, so a rule made
        /// for one instruction on any part applies to every part. The instruction target has to
        /// match exactly.
        /// </summary>
        public string[] GetAllPartInstructionExclusionSimpleRuleComments(BaseUnit SourceBaseUnit, Assembly SourceAssembly, Part SourcePart, Instruction SourceInstruction, string InheritedList)
        {
            List<string> lstTec = new List<string>();
            string sqlStmt;
            SimpleRuleTypes SourceRuleType;
            if (SourceBaseUnit.Type == BaseUnitTypes.Window)
            {
                SourceRuleType = SimpleRuleTypes.WindowPartInstrExclusion;
            }
            else
            {
                SourceRuleType = SimpleRuleTypes.DepartmentPartInstrExclusion;
            }

            sqlStmt = "SELECT Description FROM BOM_Rules INNER JOIN SimpleRules ON(BOM_Rules.br_SimpleRuleID = SimpleRules.ID)"
                + " WHERE (br_TargetShortDescID IN (" + InheritedList + ") OR br_TargetShortDescID IS NULL) AND (br_TargetAssemblyID = " + SourceAssembly.ID + " OR br_TargetAssemblyID IS NULL) AND (br_TargetPartID = " + SourcePart.ID + " OR br_TargetPartID IS NULL) AND (br_TargetPartInstrID = " + SourceInstruction.ID + ") AND Type = " + (int)SourceRuleType;

            DataSet dstTemp;
            dstTemp = ExecuteSQLQuery(Settings.ConnectionString, sqlStmt);

            foreach (DataRow drTemp in dstTemp.Tables[0].Rows)
            {
                lstTec.Add(drTemp["Description"].ToString());
            }

            return lstTec.ToArray();//end of function
        }
        /// <summary>
        /// Uses the same filters as the part instruction exclusion lookup, with the part
        /// instruction value assignment rule type.
        /// </summary>
        public string[] GetAllPartInstructionValueSimpleRuleComments(BaseUnit SourceBaseUnit, Assembly SourceAssembly, Part SourcePart, Instruction SourceInstruction, string InheritedList)
        {
            List<string> lstTec = new List<string>();
            string sqlStmt;

            SimpleRuleTypes SourceRuleType;
            if (SourceBaseUnit.Type == BaseUnitTypes.Window)
            {
                SourceRuleType = SimpleRuleTypes.WindowPartInstrValueAssignment;
            }
            else
            {
                SourceRuleType = SimpleRuleTypes.DepartmentPartInstrValueAssignment;
            }

            sqlStmt = "SELECT Description FROM BOM_Rules INNER JOIN SimpleRules ON(BOM_Rules.br_SimpleRuleID = SimpleRules.ID)"
                + " WHERE (br_TargetShortDescID IN (" + InheritedList + ") OR br_TargetShortDescID IS NULL) AND (br_TargetAssemblyID = " + SourceAssembly.ID + " OR br_TargetAssemblyID IS NULL) AND (br_TargetPartID = " + SourcePart.ID + " OR br_TargetPartID IS NULL) AND (br_TargetPartInstrID = " + SourceInstruction.ID + ") AND Type = " + (int)SourceRuleType;

            DataSet dstTemp;
            dstTemp = ExecuteSQLQuery(Settings.ConnectionString, sqlStmt);

            foreach (DataRow drTemp in dstTemp.Tables[0].Rows)
            {
                lstTec.Add(drTemp["Description"].ToString());
            }
            return lstTec.ToArray();//end of function
        }

        #endregion

        /// <summary>
        /// To Avoid access errors on BaseUnit Table
        /// </summary>
        public bool AddBaseUnit(BaseUnit SourceBaseUnit)
        {
            // The new key comes back through the ref argument into this local and is then dropped,
            // so callers get only the success flag.
            object NewRCPKId = null;
            return AddBaseUnit(SourceBaseUnit, ref NewRCPKId);
        }
    }
}
