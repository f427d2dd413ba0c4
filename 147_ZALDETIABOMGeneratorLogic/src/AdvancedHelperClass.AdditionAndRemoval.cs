/*
 * Writes and deletes rows in the BOM database by building SQL text from object IDs and running it
 * through ExecuteSQLNonQuery with the connection string held in oSettings. The addition methods
 * insert link rows between value rules and virtual functions, stored procedures or compound
 * select-case logic. The part-instruction additions forward to
 * p_AddPartInstructionToValueRuleRelationship, passing null in the slots a caller leaves out. The
 * removal methods either delete entity rows by ID or delete link rows matched on every scope
 * column, where a scope the caller does not supply must be NULL in the row. Each method that runs
 * SQL itself returns true only when ExecuteSQLNonQuery returns a value above zero; most table
 * names come from oSettings, and a few are literals.
 */
#region Using directives

using System.ComponentModel;
using System.Data.SqlClient;
using ZALDETIA.BOMGenerator.Logic.BaseObjects;
using ZALDETIA.BOMGenerator.Logic.Other;
using ZALDETIA.BOMGenerator.Logic.DataObjects.VirtualFunctionObjects;
using ZALDETIA.BOMGenerator.Logic.DataObjects.StoredProcedureObjects;
using ZALDETIA.BOMGenerator.Logic.DataObjects.ValueObjects;

#endregion

namespace ZALDETIA.BOMGenerator.Logic
{
    /// <summary>
    /// Default class for all Helper Routines
    /// </summary>
    public partial class AdvancedHelperClass
    {
        #region Addition
        /// <summary>
        /// The overloads of this name differ only in which scope objects they accept. Each passes
        /// its arguments to p_AddPartInstructionToValueRuleRelationship in the fixed order
        /// instruction, base unit, assembly, part, then value rule and comments. It puts null in
        /// every slot it does not take and returns that method's result unchanged. Here only the
        /// assembly scope is set.
        /// </summary>
        public bool AddPartInstructionToValueRuleRelationship(Instruction oInstruction, Assembly oAssembly, IValueRule oSourceValueRule, string AssignmentComments)
        {
            return p_AddPartInstructionToValueRuleRelationship(oInstruction, null, oAssembly, null, oSourceValueRule, AssignmentComments);
        }
        /// <summary>
        /// Only the part scope is set; the base unit and assembly slots are null.
        /// </summary>
        public bool AddPartInstructionToValueRuleRelationship(Instruction oInstruction, Part oPart, IValueRule oSourceValueRule, string AssignmentComments)
        {
            return p_AddPartInstructionToValueRuleRelationship(oInstruction, null, null, oPart, oSourceValueRule, AssignmentComments);
        }
        /// <summary>
        /// Base unit and assembly are set; the part slot is null.
        /// </summary>
        public bool AddPartInstructionToValueRuleRelationship(Instruction oInstruction, BaseUnit oBaseUnit, Assembly oAssembly, IValueRule oSourceValueRule, string AssignmentComments)
        {
            return p_AddPartInstructionToValueRuleRelationship(oInstruction, oBaseUnit, oAssembly, null, oSourceValueRule, AssignmentComments);
        }
        /// <summary>
        /// Base unit and part are set; the assembly slot is null.
        /// </summary>
        public bool AddPartInstructionToValueRuleRelationship(Instruction oInstruction, BaseUnit oBaseUnit, Part oPart, IValueRule oSourceValueRule, string AssignmentComments)
        {
            return p_AddPartInstructionToValueRuleRelationship(oInstruction, oBaseUnit, null, oPart, oSourceValueRule, AssignmentComments);
        }
        /// <summary>
        /// Assembly and part are set; the base unit slot is null.
        /// </summary>
        public bool AddPartInstructionToValueRuleRelationship(Instruction oInstruction, Assembly oAssembly, Part oPart, IValueRule oSourceValueRule, string AssignmentComments)
        {
            return p_AddPartInstructionToValueRuleRelationship(oInstruction, null, oAssembly, oPart, oSourceValueRule, AssignmentComments);
        }
        /// <summary>
        /// All three scope slots are filled, so nothing is defaulted to null here.
        /// </summary>
        public bool AddPartInstructionToValueRuleRelationship(Instruction oInstruction, BaseUnit oBaseUnit, Assembly oAssembly, Part oPart, IValueRule oSourceValueRule, string AssignmentComments)
        {
            return p_AddPartInstructionToValueRuleRelationship(oInstruction, oBaseUnit, oAssembly, oPart, oSourceValueRule, AssignmentComments);
        }
        /// <summary>
        /// Inserts one link row tying the value rule's ID to the virtual function's ID. When the
        /// function has parameters, it also stores their current values as one delimited string.
        /// The result is true only when ExecuteSQLNonQuery returns a value above zero.
        /// </summary>
        public bool AddValueRuleToVirtualFunctionRelationship(IValueRule oSourceValueRule, VirtualFunction oSourceVirtualFunction)
        {
            bool rBoolean = false;
            int iReturn = 0;
            string sSQL;

            // The table name comes from oSettings. Both IDs are appended as numbers, so no quoting
            // is applied to them.
            sSQL = "INSERT INTO " + oSettings.ValueRuleToVirtualFunctionTableName + " ";

            sSQL = sSQL + "(";
            sSQL = sSQL + "vr2vf_ValueRuleID";
            sSQL = sSQL + ", vr2vf_VirtualFunctionID";
            // The column list and the VALUES list must stay in step. Both test the same Count, so
            // with zero parameters the parameter column is left out of both and the insert names
            // only the two ID columns.
            if (oSourceVirtualFunction.FunctionParameters.Count > 0)
            {
                sSQL = sSQL + ", vr2vf_ParameterValuesString";
            }
            sSQL = sSQL + ") ";

            sSQL = sSQL + "VALUES (";
            sSQL = sSQL + oSourceValueRule.ID;
            sSQL = sSQL + ", " + oSourceVirtualFunction.ID;
            if (oSourceVirtualFunction.FunctionParameters.Count > 0)
            {
                // Every parameter value goes inside one single-quoted SQL literal. The opening
                // quote is written here and the closing quote after the loop.
                sSQL = sSQL + ", '";
                for (int iCounter = 0; iCounter < oSourceVirtualFunction.FunctionParameters.Count; iCounter++)
                {
                    // The separator goes before every value except the first. For example,
                    // parameter values A, B and C give the literal 'A::B::C', while a single value
                    // X gives 'X' with no separator.
                    if (iCounter > 0)
                    {
                        sSQL = sSQL + "::";
                    }
                    // Each value passes through HelperRoutines.MakeStringSQLSafe before it is
                    // placed inside the quotes. The values are read in list order, so the stored
                    // string keeps the order of FunctionParameters.
                    sSQL = sSQL + HelperRoutines.MakeStringSQLSafe(oSourceVirtualFunction.FunctionParameters[iCounter].ParameterValue);
                }
                sSQL = sSQL + "'";
            }
            sSQL = sSQL + ");";

            // The value returned by ExecuteSQLNonQuery is added to a counter that starts at zero,
            // so the status test below sees exactly that value.
            iReturn = iReturn + ExecuteSQLNonQuery(oSettings.ConnectionString, sSQL);

            //Determine status
            if (iReturn > 0)
            {
                rBoolean = true;
            }
            else
            {
                rBoolean = false;
            }

            return rBoolean;
        }
        /// <summary>
        /// Inserts one link row pairing the value rule's ID with the stored procedure's ID in the
        /// table named by oSettings. No extra columns are written, and the result is true only when
        /// ExecuteSQLNonQuery returns a value above zero.
        /// </summary>
        public bool AddValueRuleToStoredProcedureRelationship(IValueRule oSourceValueRule, StoredProcedure oSourceStoredProcedure)
        {
            bool rBoolean = false;
            int iReturn = 0;
            string sSQL;

            sSQL = "INSERT INTO " + oSettings.ValueRuleToStoredProcedureTableName + " ";

            sSQL = sSQL + "(";
            sSQL = sSQL + "vr2sp_ValueRuleID";
            sSQL = sSQL + ", vr2sp_StoredProcedureID";
            sSQL = sSQL + ") ";

            sSQL = sSQL + "VALUES (";
            sSQL = sSQL + oSourceValueRule.ID;
            sSQL = sSQL + ", " + oSourceStoredProcedure.ID;

            sSQL = sSQL + ");";

            iReturn = iReturn + ExecuteSQLNonQuery(oSettings.ConnectionString, sSQL);

            //Determine status
            if (iReturn > 0)
            {
                rBoolean = true;
            }
            else
            {
                rBoolean = false;
            }

            return rBoolean;
        }
        /// <summary>
        /// Collects every value rule used by the select-case logic and links each one to the
        /// compound rule's ID. This covers the select rule, the final rule, and each case element's
        /// option and value rules. All the links are built as INSERT ... SELECT statements that
        /// skip pairs already present, and the combined SQL text is run in one ExecuteSQLNonQuery
        /// call.
        /// </summary>
        public bool AddSelectCaseToValueRuleRelationships(SelectCaseCompoundLogic SourceSelectCaseLogic)
        {
            bool rBoolean = false;
            int iLoopCount = 0;
            // Caps the number of SELECT rows chained into one INSERT statement. Because of the
            // check after the increment below, each statement actually holds iLoopLimit + 1 rows,
            // which is 11 with this value.
            int iLoopLimit = 10;
            int iReturn = 0;
            string sSQL = "";
            IValueRuleList PotentialValueRuleList = new IValueRuleList();

            // A rule is linked when p_BuildableValueRule accepts it or its Standard flag is set.
            // Rules that fail both tests are left out of the list, and so they get no link row.
            if (p_BuildableValueRule(SourceSelectCaseLogic.SelectValueRule) || SourceSelectCaseLogic.SelectValueRule.Standard)
            {
                PotentialValueRuleList.Add(SourceSelectCaseLogic.SelectValueRule);
            }
            if (p_BuildableValueRule(SourceSelectCaseLogic.FinalValueRule) || SourceSelectCaseLogic.FinalValueRule.Standard)
            {
                PotentialValueRuleList.Add(SourceSelectCaseLogic.FinalValueRule);
            }

            // Both rules of every case element go through the same test, in element order. The
            // list order, and therefore the order of SELECT rows in the SQL, is select rule, final
            // rule, then each element's option rule followed by its value rule.
            foreach (CaseElement thisCaseElement in SourceSelectCaseLogic.CaseElements)
            {
                if (p_BuildableValueRule(thisCaseElement.CaseOptionValueRule) || thisCaseElement.CaseOptionValueRule.Standard)
                {
                    PotentialValueRuleList.Add(thisCaseElement.CaseOptionValueRule);
                }
                if (p_BuildableValueRule(thisCaseElement.CaseValueValueRule) || thisCaseElement.CaseValueValueRule.Standard)
                {
                    PotentialValueRuleList.Add(thisCaseElement.CaseValueValueRule);
                }
            }

            foreach (IValueRule thisValueRule in PotentialValueRuleList)
            {
                // A zero count marks the start of a new statement. This is true for the first rule
                // and again after each reset below, and in both cases a fresh INSERT header with
                // the two column names is written.
                if (iLoopCount == 0)
                {
                    sSQL = sSQL + "INSERT INTO " + oSettings.CompoundValueRuleToValueRuleTableName + " ";

                    sSQL = sSQL + "(";
                    sSQL = sSQL + "cr2vr_CompoundValueRuleID";
                    sSQL = sSQL + ", cr2vr_ValueRuleID";
                    sSQL = sSQL + ") ";
                }
                // Rows after the first in a statement are joined with UNION ALL. Each INSERT then
                // receives one combined result set whose row count equals the number of rules
                // chained into it.
                if (iLoopCount != 0)
                {
                    sSQL = sSQL + " UNION ALL";
                }
                // Each SELECT yields the pair (compound rule ID, value rule ID) only if no
                // matching row exists in the link table. Running this method again for the same
                // logic therefore adds only the pairs that are new.
                sSQL = sSQL + " SELECT " + SourceSelectCaseLogic.ID + ", " + thisValueRule.ID;
                sSQL = sSQL + " WHERE NOT EXISTS(SELECT * FROM " + oSettings.CompoundValueRuleToValueRuleTableName + " WHERE";
                sSQL = sSQL + " cr2vr_CompoundValueRuleID = " + SourceSelectCaseLogic.ID + " AND";
                sSQL = sSQL + " cr2vr_ValueRuleID = " + thisValueRule.ID;
                sSQL = sSQL + ")";

                iLoopCount++;
                // After the 11th row the count is 11, which exceeds 10, so the statement is closed
                // with a semicolon and the count resets. For example, 25 rules give statements of
                // 11, 11 and 3 rows. The last statement has no trailing semicolon unless the rule
                // count is a multiple of 11.
                if (iLoopCount > iLoopLimit)
                {
                    sSQL = sSQL + ";";
                    iLoopCount = 0;
                }
            }

            // All statements built above are sent as one text in a single call, so the status
            // reflects the value returned for the whole batch rather than for any single
            // statement.
            iReturn = iReturn + ExecuteSQLNonQuery(oSettings.ConnectionString, sSQL);

            //Determine status
            if (iReturn > 0)
            {
                rBoolean = true;
            }
            else
            {
                rBoolean = false;
            }

            return rBoolean;
        }
        #endregion

        #region Removal
        /// <summary>
        /// Deletes the base unit's row from the table named by ShortDescriptionIDTableName,
        /// matching on sd_ID. A null base unit skips all work and returns false.
        /// </summary>
        public bool RemoveBaseUnit(BaseUnit SourceBaseUnit)
        {
            bool rBoolean = false;
            int iReturn = 0;
            string sSQL;

            if (SourceBaseUnit != null)
            {
                sSQL = "DELETE FROM " + oSettings.ShortDescriptionIDTableName + " WHERE sd_ID = " + SourceBaseUnit.ID + ";";

                iReturn = iReturn + ExecuteSQLNonQuery(oSettings.ConnectionString, sSQL);

                // The base unit data set is reloaded after every attempted delete, whatever value
                // the delete returned. This happens before the status is decided, so the reload
                // runs even when the method returns false.
                ReloadBaseUnitDataSet();

                //Determine status
                if (iReturn > 0)
                {
                    rBoolean = true;
                }
                else
                {
                    rBoolean = false;
                }
            }

            return rBoolean;
        }
        /// <summary>
        /// Deletes the assembly's row by asm_ID. Unlike RemoveBaseUnit, there is no null check, and
        /// no data set is reloaded afterwards.
        /// </summary>
        public bool RemoveAssembly(Assembly SourceAssembly)
        {
            bool rBoolean = false;
            int iReturn = 0;
            string sSQL;

            sSQL = "DELETE FROM " + oSettings.AssemblyTableName + " WHERE asm_ID = " + SourceAssembly.ID + ";";

            iReturn = iReturn + ExecuteSQLNonQuery(oSettings.ConnectionString, sSQL);

            //Determine status
            if (iReturn > 0)
            {
                rBoolean = true;
            }
            else
            {
                rBoolean = false;
            }

            return rBoolean;
        }
        /// <summary>
        /// Deletes the instruction's row by inst_ID from the instruction table named in oSettings,
        /// and returns true only when ExecuteSQLNonQuery returns a value above zero.
        /// </summary>
        public bool RemoveInstruction(Instruction SourceInstruction)
        {
            bool rBoolean = false;
            int iReturn = 0;
            string sSQL;

            sSQL = "DELETE FROM " + oSettings.InstructionTableName + " WHERE inst_ID = " + SourceInstruction.ID + ";";

            iReturn = iReturn + ExecuteSQLNonQuery(oSettings.ConnectionString, sSQL);

            //Determine status
            if (iReturn > 0)
            {
                rBoolean = true;
            }
            else
            {
                rBoolean = false;
            }

            return rBoolean;
        }
        /// <summary>
        /// Deletes every unit-of-measure link for one instruction. Only the first list element is
        /// read, for its InstructionID; the other elements do not shape the SQL. The list must hold
        /// at least one element, because indexing an empty BindingList at 0 throws.
        /// </summary>
        public bool RemoveInstructionToUnitOfMeasure(BindingList<InstructToUOM> oUOMList)
        {
            bool ReturnValue = false;
            int Result = 0;

            // The table name is a literal here rather than a setting. Because the WHERE clause
            // matches only InstID, all rows for that instruction are removed, including rows whose
            // units are not in the list.
            string SQL = "DELETE FROM BOM_InstructionToUnitOfMeasure WHERE InstID = " + oUOMList[0].InstructionID.ToString() + ";";

            Result += ExecuteSQLNonQuery(oSettings.ConnectionString, SQL);

            // ReturnValue starts false and is set only here, so a zero return from
            // ExecuteSQLNonQuery leaves the method returning false.
            if (Result > 0)
            {
                ReturnValue = true;
            }

            return ReturnValue;
        }
        /// <summary>
        /// Deletes one unit of measure by its ID from the literal table BOM_UnitOfMeasure. The
        /// status rule is the same as in the other removal methods.
        /// </summary>
        public bool RemoveUnitOfMeasure(UnitOfMeasure oUOM)
        {
            bool ReturnValue = false;
            int Result = 0;

            string SQL = "DELETE FROM BOM_UnitOfMeasure WHERE ID = " + oUOM.ID.ToString() + ";";

            Result += ExecuteSQLNonQuery(oSettings.ConnectionString, SQL);

            if (Result > 0)
            {
                ReturnValue = true;
            }

            return ReturnValue;
        }
        /// <summary>
        /// Deletes the part's row by prt_ID from the part table named in oSettings.
        /// </summary>
        public bool RemovePart(Part SourcePart)
        {
            bool rBoolean = false;
            int iReturn = 0;
            string sSQL;

            sSQL = "DELETE FROM " + oSettings.PartTableName + " WHERE prt_ID = " + SourcePart.ID + ";";

            iReturn = iReturn + ExecuteSQLNonQuery(oSettings.ConnectionString, sSQL);

            //Determine status
            if (iReturn > 0)
            {
                rBoolean = true;
            }
            else
            {
                rBoolean = false;
            }

            return rBoolean;
        }
        /// <summary>
        /// Deletes one routing code by rc_ID. The table name is a literal, not a value from
        /// oSettings.
        /// </summary>
        public bool RemoveRoutingCode(RoutingCode SourceRoutingCode)
        {
            bool rBoolean = false;
            int iReturn = 0;
            string sSQL;

            sSQL = "DELETE FROM BOM_RoutingCodes WHERE rc_ID = " + SourceRoutingCode.ID + ";";

            iReturn = iReturn + ExecuteSQLNonQuery(oSettings.ConnectionString, sSQL);

            //Determine status
            if (iReturn > 0)
            {
                rBoolean = true;
            }
            else
            {
                rBoolean = false;
            }

            return rBoolean;
        }
        /// <summary>
        /// Deletes one assembly type by at_ID from the table named in oSettings.
        /// </summary>
        public bool RemoveAssemblyType(AssemblyType SourceAssemblyType)
        {
            bool rBoolean = false;
            int iReturn = 0;
            string sSQL;

            sSQL = "DELETE FROM " + oSettings.AssemblyTypeTableName + " WHERE at_ID = " + SourceAssemblyType.ID + ";";

            iReturn = iReturn + ExecuteSQLNonQuery(oSettings.ConnectionString, sSQL);

            //Determine status
            if (iReturn > 0)
            {
                rBoolean = true;
            }
            else
            {
                rBoolean = false;
            }

            return rBoolean;
        }
        /// <summary>
        /// Deletes one instruction type by it_ID from the table named in oSettings.
        /// </summary>
        public bool RemoveInstructionType(InstructionType SourceInstructionType)
        {
            bool rBoolean = false;
            int iReturn = 0;
            string sSQL;

            sSQL = "DELETE FROM " + oSettings.InstructionTypeTableName + " WHERE it_ID = " + SourceInstructionType.ID + ";";

            iReturn = iReturn + ExecuteSQLNonQuery(oSettings.ConnectionString, sSQL);

            //Determine status
            if (iReturn > 0)
            {
                rBoolean = true;
            }
            else
            {
                rBoolean = false;
            }

            return rBoolean;
        }
        /// <summary>
        /// Deletes one value rule by vr_ID. Link rows in the relationship tables are not touched by
        /// this statement.
        /// </summary>
        public bool RemoveValueRule(IValueRule oSourceValueRule)
        {
            bool rBoolean = false;
            int iReturn = 0;
            string sSQL;

            sSQL = "DELETE FROM " + oSettings.ValueRuleTableName + " WHERE vr_ID = " + oSourceValueRule.ID + ";";

            iReturn = iReturn + ExecuteSQLNonQuery(oSettings.ConnectionString, sSQL);

            //Determine status
            if (iReturn > 0)
            {
                rBoolean = true;
            }
            else
            {
                rBoolean = false;
            }

            return rBoolean;
        }
        /// <summary>
        /// Deletes one virtual function by vf_ID from the table named in oSettings.
        /// </summary>
        public bool RemoveVirtualFunction(VirtualFunction oSourceVirtualFunction)
        {
            bool rBoolean = false;
            int iReturn = 0;
            string sSQL;

            sSQL = "DELETE FROM " + oSettings.VirtualFunctionTableName + " WHERE vf_ID = " + oSourceVirtualFunction.ID + ";";

            iReturn = iReturn + ExecuteSQLNonQuery(oSettings.ConnectionString, sSQL);

            //Determine status
            if (iReturn > 0)
            {
                rBoolean = true;
            }
            else
            {
                rBoolean = false;
            }

            return rBoolean;
        }
        /// <summary>
        /// Deletes one stored procedure by sp_ID from the table named in oSettings.
        /// </summary>
        public bool RemoveStoredProcedure(StoredProcedure oSourceStoredProcedure)
        {
            bool rBoolean = false;
            int iReturn = 0;
            string sSQL;

            sSQL = "DELETE FROM " + oSettings.StoredProcedureTableName + " WHERE sp_ID = " + oSourceStoredProcedure.ID + ";";

            iReturn = iReturn + ExecuteSQLNonQuery(oSettings.ConnectionString, sSQL);

            //Determine status
            if (iReturn > 0)
            {
                rBoolean = true;
            }
            else
            {
                rBoolean = false;
            }

            return rBoolean;
        }
        #endregion

        #region Relationship: Short Description to...
        /// <summary>
        /// Deletes the link between a base unit and an assembly. Both IDs must match in the same
        /// row, so other assemblies linked to the same base unit stay in place.
        /// </summary>
        public bool RemoveShortDescToAssemblyRelationship(BaseUnit SourceBaseUnit, Assembly SourceAssembly)
        {
            bool rBoolean = false;
            int iReturn = 0;
            string sSQL;

            sSQL = "DELETE FROM " + oSettings.ShortDescriptionToAssemblyTableName +
                        " WHERE " +
                        "sd2asm_ShortDescID = " + SourceBaseUnit.ID +
                        " AND sd2asm_AssemblyID = " + SourceAssembly.ID;
            sSQL = sSQL + ";";

            iReturn = iReturn + ExecuteSQLNonQuery(oSettings.ConnectionString, sSQL);

            //Determine status
            if (iReturn > 0)
            {
                rBoolean = true;
            }
            else
            {
                rBoolean = false;
            }

            return rBoolean;
        }
        /// <summary>
        /// Deletes a base unit, assembly and instruction link only where all three IDs match in one
        /// row.
        /// </summary>
        public bool RemoveShortDescToAssemblyInstructionRelationship(BaseUnit SourceBaseUnit, Assembly SourceAssembly, Instruction SourceInstruction)
        {
            bool rBoolean = false;
            int iReturn = 0;
            string sSQL;

            sSQL = "DELETE FROM " + oSettings.ShortDescriptionToAssemblyInstructionTableName +
                        " WHERE " +
                        "sd2ai_ShortDescID = " + SourceBaseUnit.ID +
                        " AND sd2ai_AssemblyID = " + SourceAssembly.ID +
                        " AND sd2ai_InstructionID = " + SourceInstruction.ID;
            sSQL = sSQL + ";";

            iReturn = iReturn + ExecuteSQLNonQuery(oSettings.ConnectionString, sSQL);

            //Determine status
            if (iReturn > 0)
            {
                rBoolean = true;
            }
            else
            {
                rBoolean = false;
            }

            return rBoolean;
        }
        /// <summary>
        /// Deletes a base unit, assembly and part link only where all three IDs match in one row.
        /// </summary>
        public bool RemoveShortDescToAssemblyPartRelationship(BaseUnit SourceBaseUnit, Assembly SourceAssembly, Part SourcePart)
        {
            bool rBoolean = false;
            int iReturn = 0;
            string sSQL;

            sSQL = "DELETE FROM " + oSettings.ShortDescriptionToAssemblyPartTableName +
                        " WHERE " +
                        "sd2ap_ShortDescID = " + SourceBaseUnit.ID +
                        " AND sd2ap_AssemblyID = " + SourceAssembly.ID +
                        " AND sd2ap_PartID = " + SourcePart.ID;
            sSQL = sSQL + ";";

            iReturn = iReturn + ExecuteSQLNonQuery(oSettings.ConnectionString, sSQL);

            //Determine status
            if (iReturn > 0)
            {
                rBoolean = true;
            }
            else
            {
                rBoolean = false;
            }

            return rBoolean;
        }
        /// <summary>
        /// Deletes a part-instruction link scoped to a base unit and assembly. The table comes from
        /// ShortDescriptionToPartInstructionTableName, and all four IDs must match.
        /// </summary>
        public bool RemoveShortDescToAssemblyPartInstructionRelationship(BaseUnit SourceBaseUnit, Assembly SourceAssembly, Part SourcePart, Instruction SourceInstruction)
        {
            bool rBoolean = false;
            int iReturn = 0;
            string sSQL;

            sSQL = "DELETE FROM " + oSettings.ShortDescriptionToPartInstructionTableName +
                        " WHERE " +
                        "sd2pi_ShortDescID = " + SourceBaseUnit.ID +
                        " AND sd2pi_AssemblyID = " + SourceAssembly.ID +
                        " AND sd2pi_PartID = " + SourcePart.ID +
                        " AND sd2pi_InstructionID = " + SourceInstruction.ID;
            sSQL = sSQL + ";";

            iReturn = iReturn + ExecuteSQLNonQuery(oSettings.ConnectionString, sSQL);

            //Determine status
            if (iReturn > 0)
            {
                rBoolean = true;
            }
            else
            {
                rBoolean = false;
            }

            return rBoolean;
        }
        /// <summary>
        /// Deletes a routing code link matched on base unit, assembly and routing code IDs. The
        /// table name is a literal, and its columns use the sd2rc_ prefix.
        /// </summary>
        public bool RemoveShortDescToRoutingCodeRelationship(BaseUnit SourceBaseUnit, Assembly SourceAssembly, RoutingCode SourceRoutingCode)
        {
            bool rBoolean = false;
            int iReturn = 0;
            string sSQL;

            sSQL = "DELETE FROM BOM_AssemblyToRoutingCode" +
                        " WHERE " +
                        "sd2rc_ShortDescID = " + SourceBaseUnit.ID +
                        " AND sd2rc_AssemblyID = " + SourceAssembly.ID +
                        " AND sd2rc_RoutingCodeID = " + SourceRoutingCode.ID;
            sSQL = sSQL + ";";

            iReturn = iReturn + ExecuteSQLNonQuery(oSettings.ConnectionString, sSQL);

            //Determine status
            if (iReturn > 0)
            {
                rBoolean = true;
            }
            else
            {
                rBoolean = false;
            }

            return rBoolean;
        }
        #endregion

        #region Instruction Relationship Removals
        /// <summary>
        /// Removes only the unscoped link between the instruction and the value rule. Requiring
        /// ShortDescID and AssemblyID to be NULL keeps rows scoped to a base unit or an assembly
        /// from being deleted by this overload.
        /// </summary>
        public bool RemoveAssemblyInstructionToValueRuleRelationship(Instruction oSourceAssemblyInstruction, IValueRule oSouceValueRule)
        {
            bool rBoolean = false;
            int iReturn = 0;
            string sSQL;

            sSQL = "DELETE FROM " + oSettings.AssemblyInstructionToValueRuleTableName +
                   " WHERE " +
                   "ai2vr_InstructionID = " + oSourceAssemblyInstruction.ID +
                   " AND ai2vr_ValueRuleID = " + oSouceValueRule.ID +
                   " AND ai2vr_ShortDescID IS NULL" +
                   " AND ai2vr_AssemblyID IS NULL";
            sSQL = sSQL + ";";

            iReturn = iReturn + ExecuteSQLNonQuery(oSettings.ConnectionString, sSQL);

            //Determine status
            if (iReturn > 0)
            {
                rBoolean = true;
            }
            else
            {
                rBoolean = false;
            }

            return rBoolean;
        }
        /// <summary>
        /// Matches the base-unit-scoped link only. The AssemblyID IS NULL test leaves rows that
        /// also name an assembly in place.
        /// </summary>
        public bool RemoveAssemblyInstructionToValueRuleRelationship(Instruction oSourceAssemblyInstruction, BaseUnit oSourceBaseUnit, IValueRule oSouceValueRule)
        {
            bool rBoolean = false;
            int iReturn = 0;
            string sSQL;

            sSQL = "DELETE FROM " + oSettings.AssemblyInstructionToValueRuleTableName +
                   " WHERE " +
                   "ai2vr_InstructionID = " + oSourceAssemblyInstruction.ID +
                   " AND ai2vr_ShortDescID = " + oSourceBaseUnit.ID +
                   " AND ai2vr_ValueRuleID = " + oSouceValueRule.ID +
                   " AND ai2vr_AssemblyID IS NULL";
            sSQL = sSQL + ";";

            iReturn = iReturn + ExecuteSQLNonQuery(oSettings.ConnectionString, sSQL);

            //Determine status
            if (iReturn > 0)
            {
                rBoolean = true;
            }
            else
            {
                rBoolean = false;
            }

            return rBoolean;
        }
        /// <summary>
        /// Matches the assembly-scoped link only. The ShortDescID IS NULL test leaves rows that
        /// also name a base unit in place.
        /// </summary>
        public bool RemoveAssemblyInstructionToValueRuleRelationship(Instruction oSourceAssemblyInstruction, Assembly oSourceAssembly, IValueRule oSouceValueRule)
        {
            bool rBoolean = false;
            int iReturn = 0;
            string sSQL;

            sSQL = "DELETE FROM " + oSettings.AssemblyInstructionToValueRuleTableName +
                   " WHERE " +
                   "ai2vr_InstructionID = " + oSourceAssemblyInstruction.ID +
                   " AND ai2vr_AssemblyID = " + oSourceAssembly.ID +
                   " AND ai2vr_ValueRuleID = " + oSouceValueRule.ID +
                   " AND ai2vr_ShortDescID IS NULL";
            sSQL = sSQL + ";";

            iReturn = iReturn + ExecuteSQLNonQuery(oSettings.ConnectionString, sSQL);

            //Determine status
            if (iReturn > 0)
            {
                rBoolean = true;
            }
            else
            {
                rBoolean = false;
            }

            return rBoolean;
        }
        /// <summary>
        /// All four columns are given as values, so no IS NULL test is needed; only the fully
        /// scoped row matches.
        /// </summary>
        public bool RemoveAssemblyInstructionToValueRuleRelationship(Instruction oSourceAssemblyInstruction, BaseUnit oSourceBaseUnit, Assembly oSourceAssembly, IValueRule oSouceValueRule)
        {
            bool rBoolean = false;
            int iReturn = 0;
            string sSQL;

            sSQL = "DELETE FROM " + oSettings.AssemblyInstructionToValueRuleTableName +
                   " WHERE " +
                   "ai2vr_InstructionID = " + oSourceAssemblyInstruction.ID +
                   " AND ai2vr_ShortDescID = " + oSourceBaseUnit.ID +
                   " AND ai2vr_AssemblyID = " + oSourceAssembly.ID +
                   " AND ai2vr_ValueRuleID = " + oSouceValueRule.ID;
            sSQL = sSQL + ";";

            iReturn = iReturn + ExecuteSQLNonQuery(oSettings.ConnectionString, sSQL);

            //Determine status
            if (iReturn > 0)
            {
                rBoolean = true;
            }
            else
            {
                rBoolean = false;
            }

            return rBoolean;
        }
        #endregion

        #region Part Relationship Removals
        /// <summary>
        /// Removes the unscoped part-to-value-rule link. Both scope columns must be NULL, so scoped
        /// links for the same part and rule are kept.
        /// </summary>
        public bool RemoveAssemblyPartToValueRuleRelationship(Part oSourceAssemblyPart, IValueRule oSourceValueRule)
        {
            bool rBoolean = false;
            int iReturn = 0;
            string sSQL;

            sSQL = "DELETE FROM " + oSettings.AssemblyPartToValueRuleTableName +
                   " WHERE " +
                   "ap2vr_PartID = " + oSourceAssemblyPart.ID +
                   " AND ap2vr_ValueRuleID = " + oSourceValueRule.ID +
                   " AND ap2vr_ShortDescID IS NULL" +
                   " AND ap2vr_AssemblyID IS NULL";
            sSQL = sSQL + ";";

            iReturn = iReturn + ExecuteSQLNonQuery(oSettings.ConnectionString, sSQL);

            //Determine status
            if (iReturn > 0)
            {
                rBoolean = true;
            }
            else
            {
                rBoolean = false;
            }

            return rBoolean;
        }
        /// <summary>
        /// Targets the base-unit-scoped link. A row with the same part, base unit and rule that
        /// also names an assembly is not matched.
        /// </summary>
        public bool RemoveAssemblyPartToValueRuleRelationship(Part oSourceAssemblyPart, BaseUnit oSourceBaseUnit, IValueRule oSourceValueRule)
        {
            bool rBoolean = false;
            int iReturn = 0;
            string sSQL;

            sSQL = "DELETE FROM " + oSettings.AssemblyPartToValueRuleTableName +
                   " WHERE " +
                   "ap2vr_PartID = " + oSourceAssemblyPart.ID +
                   " AND ap2vr_ShortDescID = " + oSourceBaseUnit.ID +
                   " AND ap2vr_ValueRuleID = " + oSourceValueRule.ID +
                   " AND ap2vr_AssemblyID IS NULL";
            sSQL = sSQL + ";";

            iReturn = iReturn + ExecuteSQLNonQuery(oSettings.ConnectionString, sSQL);

            //Determine status
            if (iReturn > 0)
            {
                rBoolean = true;
            }
            else
            {
                rBoolean = false;
            }

            return rBoolean;
        }
        /// <summary>
        /// Targets the assembly-scoped link. A row that also names a base unit is not matched.
        /// </summary>
        public bool RemoveAssemblyPartToValueRuleRelationship(Part oSourceAssemblyPart, Assembly oSourceAssembly, IValueRule oSourceValueRule)
        {
            bool rBoolean = false;
            int iReturn = 0;
            string sSQL;

            sSQL = "DELETE FROM " + oSettings.AssemblyPartToValueRuleTableName +
                   " WHERE " +
                   "ap2vr_PartID = " + oSourceAssemblyPart.ID +
                   " AND ap2vr_AssemblyID = " + oSourceAssembly.ID +
                   " AND ap2vr_ValueRuleID = " + oSourceValueRule.ID +
                   " AND ap2vr_ShortDescID IS NULL";
            sSQL = sSQL + ";";

            iReturn = iReturn + ExecuteSQLNonQuery(oSettings.ConnectionString, sSQL);

            //Determine status
            if (iReturn > 0)
            {
                rBoolean = true;
            }
            else
            {
                rBoolean = false;
            }

            return rBoolean;
        }
        /// <summary>
        /// Every column is matched by value, so only the row with all four IDs is deleted.
        /// </summary>
        public bool RemoveAssemblyPartToValueRuleRelationship(Part oSourceAssemblyPart, BaseUnit oSourceBaseUnit, Assembly oSourceAssembly, IValueRule oSourceValueRule)
        {
            bool rBoolean = false;
            int iReturn = 0;
            string sSQL;

            sSQL = "DELETE FROM " + oSettings.AssemblyPartToValueRuleTableName +
                   " WHERE " +
                   "ap2vr_PartID = " + oSourceAssemblyPart.ID +
                   " AND ap2vr_ShortDescID = " + oSourceBaseUnit.ID +
                   " AND ap2vr_AssemblyID = " + oSourceAssembly.ID +
                   " AND ap2vr_ValueRuleID = " + oSourceValueRule.ID;
            sSQL = sSQL + ";";

            iReturn = iReturn + ExecuteSQLNonQuery(oSettings.ConnectionString, sSQL);

            //Determine status
            if (iReturn > 0)
            {
                rBoolean = true;
            }
            else
            {
                rBoolean = false;
            }

            return rBoolean;
        }
        #endregion

        #region Part ID Relationship Removals
        /// <summary>
        /// Shared body for the public overloads below. Each optional scope is matched by ID when
        /// HelperRoutines.ObjectExists reports it present; otherwise the column must be NULL. For
        /// example, with part 5, base unit 7, no assembly and rule 9, the WHERE clause reads
        /// apid2vr_PartID = 5 AND apid2vr_ShortDescID = 7 AND apid2vr_AssemblyID IS NULL AND
        /// apid2vr_ValueRuleID = 9.
        /// </summary>
        private bool p_RemoveAssemblyPartIDToValueRuleRelationship(Part oSourceAssemblyPart, BaseUnit oSourceBaseUnit, Assembly oSourceAssembly, IValueRule oSourceValueRule)
        {
            bool rBoolean = false;
            int iReturn = 0;
            string sSQL;

            sSQL = "DELETE FROM " + oSettings.AssemblyPartIDToValueRuleTableName;
            sSQL = sSQL + " WHERE ";
            sSQL = sSQL + "apid2vr_PartID = " + oSourceAssemblyPart.ID;
            if (HelperRoutines.ObjectExists(oSourceBaseUnit))
            {
                sSQL = sSQL + " AND apid2vr_ShortDescID = " + oSourceBaseUnit.ID;
            }
            else
            {
                sSQL = sSQL + " AND apid2vr_ShortDescID IS NULL";
            }
            if (HelperRoutines.ObjectExists(oSourceAssembly))
            {
                sSQL = sSQL + " AND apid2vr_AssemblyID = " + oSourceAssembly.ID;
            }
            else
            {
                sSQL = sSQL + " AND apid2vr_AssemblyID IS NULL";
            }
            // The value rule ID is always matched, so a call never clears every rule linked to a
            // part at that scope.
            sSQL = sSQL + " AND apid2vr_ValueRuleID = " + oSourceValueRule.ID;

            sSQL = sSQL + ";";

            iReturn = iReturn + ExecuteSQLNonQuery(oSettings.ConnectionString, sSQL);

            //Determine status
            if (iReturn > 0)
            {
                rBoolean = true;
            }
            else
            {
                rBoolean = false;
            }

            return rBoolean;
        }
        /// <summary>
        /// Both scopes are null, so only the row with NULL ShortDescID and NULL AssemblyID for this
        /// part and rule is deleted.
        /// </summary>
        public bool RemoveAssemblyPartIDToValueRuleRelationship(Part oSourceAssemblyPart, IValueRule oSourceValueRule)
        {
            return p_RemoveAssemblyPartIDToValueRuleRelationship(oSourceAssemblyPart, null, null, oSourceValueRule);
        }
        /// <summary>
        /// Assembly is null, so the row must have NULL AssemblyID and this base unit's ID.
        /// </summary>
        public bool RemoveAssemblyPartIDToValueRuleRelationship(Part oSourceAssemblyPart, BaseUnit oSourceBaseUnit, IValueRule oSourceValueRule)
        {
            return p_RemoveAssemblyPartIDToValueRuleRelationship(oSourceAssemblyPart, oSourceBaseUnit, null, oSourceValueRule);
        }
        /// <summary>
        /// Base unit is null, so the row must have NULL ShortDescID and this assembly's ID.
        /// </summary>
        public bool RemoveAssemblyPartIDToValueRuleRelationship(Part oSourceAssemblyPart, Assembly oSourceAssembly, IValueRule oSourceValueRule)
        {
            return p_RemoveAssemblyPartIDToValueRuleRelationship(oSourceAssemblyPart, null, oSourceAssembly, oSourceValueRule);
        }
        /// <summary>
        /// Both scopes are passed through. If either is missing according to ObjectExists, its
        /// column is still matched as NULL.
        /// </summary>
        public bool RemoveAssemblyPartIDToValueRuleRelationship(Part oSourceAssemblyPart, BaseUnit oSourceBaseUnit, Assembly oSourceAssembly, IValueRule oSourceValueRule)
        {
            return p_RemoveAssemblyPartIDToValueRuleRelationship(oSourceAssemblyPart, oSourceBaseUnit, oSourceAssembly, oSourceValueRule);
        }
        #endregion

        #region Part Instruction Relationship Removals
        /// <summary>
        /// Shared body for the part-instruction removals. It follows the same rule as the part ID
        /// version, but with three optional scopes: base unit, assembly and part. Each one is
        /// matched by ID when present or as NULL when absent, and the instruction and value rule
        /// IDs are always matched.
        /// </summary>
        private bool p_RemovePartInstructionToValueRuleRelationship(Instruction oSourceInstruction, BaseUnit oSourceBaseUnit, Assembly oSourceAssembly, Part oSourcePart, IValueRule oSourceValueRule)
        {
            bool rBoolean = false;
            int iReturn = 0;
            string sSQL;

            sSQL = "DELETE FROM " + oSettings.PartInstructionToValueRuleTableName;
            sSQL = sSQL + " WHERE ";
            sSQL = sSQL + "pi2vr_InstructionID = " + oSourceInstruction.ID;
            if (HelperRoutines.ObjectExists(oSourceBaseUnit))
            {
                sSQL = sSQL + " AND pi2vr_ShortDescID = " + oSourceBaseUnit.ID;
            }
            else
            {
                sSQL = sSQL + " AND pi2vr_ShortDescID IS NULL";
            }
            if (HelperRoutines.ObjectExists(oSourceAssembly))
            {
                sSQL = sSQL + " AND pi2vr_AssemblyID = " + oSourceAssembly.ID;
            }
            else
            {
                sSQL = sSQL + " AND pi2vr_AssemblyID IS NULL";
            }
            // Part is the third optional scope. A call without a part therefore touches only rows
            // whose PartID is NULL, never rows tied to some part.
            if (HelperRoutines.ObjectExists(oSourcePart))
            {
                sSQL = sSQL + " AND pi2vr_PartID = " + oSourcePart.ID;
            }
            else
            {
                sSQL = sSQL + " AND pi2vr_PartID IS NULL";
            }
            sSQL = sSQL + " AND pi2vr_ValueRuleID = " + oSourceValueRule.ID;

            sSQL = sSQL + ";";

            iReturn = iReturn + ExecuteSQLNonQuery(oSettings.ConnectionString, sSQL);

            //Determine status
            if (iReturn > 0)
            {
                rBoolean = true;
            }
            else
            {
                rBoolean = false;
            }

            return rBoolean;
        }
        /// <summary>
        /// With no scopes given, the row must have NULL base unit, assembly and part columns, so
        /// only the fully unscoped link for this instruction and rule is deleted.
        /// </summary>
        public bool RemovePartInstructionToValueRuleRelationship(Instruction oInstruction, IValueRule oSourceValueRule)
        {
            return p_RemovePartInstructionToValueRuleRelationship(oInstruction, null, null, null, oSourceValueRule);
        }
        /// <summary>
        /// Only the base unit scope is set, so the row must have this base unit's ID and NULL
        /// assembly and part columns.
        /// </summary>
        public bool RemovePartInstructionToValueRuleRelationship(Instruction oInstruction, BaseUnit oBaseUnit, IValueRule oSourceValueRule)
        {
            return p_RemovePartInstructionToValueRuleRelationship(oInstruction, oBaseUnit, null, null, oSourceValueRule);
        }
        #endregion
    }
}
