using System.Data.SqlClient;
using System.Windows.Forms;
using System.Data;
using ZALDETIA.BOMGenerator.Logic.BaseObjects;

namespace ZALDETIA.BOMGenerator.Logic
{
    /// <summary>
    /// Summary description for AdvancedHelperClass.
    /// </summary>
    public partial class AdvancedHelperClass
    {
        # region Relationship Adders

        # region ShortDescToAssembly Adders

        /// <summary>
        /// Take a list of base units and a list of assemblies and add all the relationships between them (base units cross-multiplied by assemblies)
        /// </summary>
        /// <param name="SourceBaseUnits">Base units to add</param>
        /// <param name="SourceAssemblies">Assmeblies to add</param>
        /// <returns>Returns true is all successful, otherwise false</returns>
        public bool AddShortDescToAssemblyRelationshipRange(BaseUnitList SourceBaseUnits, AssemblyList SourceAssemblies)
        {
            // Returns true only when the statements report at least one newly written row, so a
            // call where every link already exists returns false even though nothing failed.
            bool Success = false;
            // The execution result is added to this starting value of 0, and success needs the
            // sum to be above zero.
            int RecordsAffected = 0;

            string CommandText = "";
            int RowsInQuery = 0;
            // A new INSERT statement starts once more than this many SELECT rows have been added
            // to the current one, so each statement carries 11 rows. For example, 3 base units by
            // 8 assemblies gives 24 rows, split 11, 11 and 2 over three statements.
            int MaxQueryRows = 10;

            // Compile the command
            foreach (BaseUnit CurrentBaseUnit in SourceBaseUnits)
            {
                // Every base unit is paired with every assembly, so the row count is the product
                // of the two list sizes.
                foreach (Assembly CurrentAssembly in SourceAssemblies)
                {
                    // The column list is written only at the start of a statement. Each later row
                    // joins the same INSERT through UNION ALL.
                    if (RowsInQuery == 0)
                    {
                        CommandText += "INSERT INTO " + oSettings.ShortDescriptionToAssemblyTableName + " ";
                        CommandText += "(";
                        CommandText += "sd2asm_ShortDescID";
                        CommandText += ", sd2asm_AssemblyID";
                        CommandText += ", sd2asm_ParentAssemblyID";
                        CommandText += ") ";
                    }

                    if (RowsInQuery != 0)
                    {
                        CommandText += " UNION ALL";
                    }

                    // IDs are concatenated straight into the SQL text, so the order of values here
                    // must match the column list above.
                    CommandText += " SELECT " + CurrentBaseUnit.ID + ", " + CurrentAssembly.ID;
                    // Is the parent Assembly set?
                    if (HelperRoutines.ObjectExists(CurrentAssembly.ParentAssembly))
                    {
                        CommandText += ", " + CurrentAssembly.ParentAssembly.ID;
                    }
                    else
                    {
                        CommandText += ", " + "NULL";
                    }

                    // The existence check uses only the base unit and the assembly, not the
                    // parent. A pair already stored under a different parent is therefore not
                    // written again.
                    CommandText += " WHERE NOT EXISTS(SELECT * FROM " + oSettings.ShortDescriptionToAssemblyTableName + " WHERE";
                    CommandText += " sd2asm_ShortDescID = " + CurrentBaseUnit.ID + " AND";
                    CommandText += " sd2asm_AssemblyID = " + CurrentAssembly.ID;
                    CommandText += ")";

                    // Do we need to start a new statement
                    RowsInQuery++;
                    // Closing with ";" lets several INSERT statements run as one batch in a single
                    // call.
                    if (RowsInQuery > MaxQueryRows)
                    {
                        CommandText += ";";
                        RowsInQuery = 0;
                    }
                }
            }

            // Execute
            RecordsAffected += this.ExecuteSQLNonQuery(oSettings.ConnectionString, CommandText);

            // Determine success
            if (RecordsAffected > 0)
            {
                Success = true;
            }
            else
            {
                Success = false;
            }

            return Success;
        }

        # endregion

        # region ShortDescToAssemblyInstruction Adders

        /// <summary>
        /// Take a list of base units and a list of assemblies and add all the relationships between them (base unit cross-multiplied by assemblies)
        /// </summary>
        /// <param name="SourceBaseUnits">BaseUnits to add</param>
        /// <param name="SourceAssemblies">Assemblies to add</param>
        /// <param name="SourceInstructions">Assembly Instructions to add</param>
        /// <returns>Returns true is all successful, otherwise false</returns>
        public bool AddShortDescToAssemblyInstructionRelationshipRange(BaseUnitList SourceBaseUnits, AssemblyList SourceAssemblies, InstructionList SourceInstructions)
        {
            // Returns true only when at least one new row was written. A call where every link
            // already exists returns false.
            bool Success;
            int RecordsAffected = 0;

            string CommandText = "";
            int RowsInQuery = 0;
            // After every 11 SELECT rows the statement is closed, and the next row starts a fresh
            // INSERT.
            int MaxQueryRows = 10;

            // Compile the command
            foreach (BaseUnit CurrentBaseUnit in SourceBaseUnits)
            {
                // Base units, assemblies and instructions are fully cross-multiplied. For example,
                // 2 by 3 by 4 gives 24 candidate rows in three statements of 11, 11 and 2.
                foreach (Assembly CurrentAssembly in SourceAssemblies)
                {
                    foreach (Instruction CurrentInstruction in SourceInstructions)
                    {
                        if (RowsInQuery == 0)
                        {
                            CommandText += "INSERT INTO " + oSettings.ShortDescriptionToAssemblyInstructionTableName + " ";
                            CommandText += "(";
                            CommandText += "sd2ai_ShortDescID";
                            CommandText += ", sd2ai_AssemblyID";
                            CommandText += ", sd2ai_InstructionID";
                            CommandText += ") ";
                        }

                        if (RowsInQuery != 0)
                        {
                            CommandText += " UNION ALL";
                        }

                        CommandText += " SELECT " + CurrentBaseUnit.ID + ", " + CurrentAssembly.ID + ", " + CurrentInstruction.ID;

                        // A row is written only if the same base unit, assembly and instruction
                        // triple is not already stored.
                        CommandText += " WHERE NOT EXISTS(SELECT * FROM " + oSettings.ShortDescriptionToAssemblyInstructionTableName + " WHERE";
                        CommandText += " sd2ai_ShortDescID = " + CurrentBaseUnit.ID + " AND";
                        CommandText += " sd2ai_AssemblyID = " + CurrentAssembly.ID + " AND";
                        CommandText += " sd2ai_InstructionID = " + CurrentInstruction.ID;
                        CommandText += ")";


                        // Do we need to start a new statement
                        RowsInQuery++;
                        if (RowsInQuery > MaxQueryRows)
                        {
                            CommandText += ";";
                            RowsInQuery = 0;
                        }
                    }
                }
            }

            // Execute
            RecordsAffected += this.ExecuteSQLNonQuery(oSettings.ConnectionString, CommandText);

            // Determine success
            if (RecordsAffected > 0)
            {
                Success = true;
            }
            else
            {
                Success = false;
            }

            return Success;
        }

        # endregion

        # region ShortDescToAssemblyPart Adders

        /// <summary>
        /// Take a list of base units and a list of parts and add all the relationships between them (base unit cross-multiplied by assemblies)
        /// </summary>
        /// <param name="SourceBaseUnits">Base Unit to add</param>
        /// <param name="SourceAssemblies">Assemblies to add</param>
        /// <param name="SourceParts">Assmebly Parts to add</param>
        /// <returns>Returns true is all successful, otherwise false</returns>
        public bool AddShortDescToAssemblyPartRelationshipRange(BaseUnitList SourceBaseUnits, AssemblyList SourceAssemblies, PartList SourceParts)
        {
            // Returns true only when at least one new row was written.
            bool Success = false;
            int RecordsAffected = 0;

            string CommandText = "";
            int RowsInQuery = 0;
            int MaxQueryRows = 10;

            // Compile the command
            foreach (BaseUnit CurrentBaseUnit in SourceBaseUnits)
            {
                foreach (Assembly CurrentAssembly in SourceAssemblies)
                {
                    // Base units, assemblies and parts are fully cross-multiplied, so the row
                    // count is the product of the three list sizes.
                    foreach (Part CurrentPart in SourceParts)
                    {
                        if (RowsInQuery == 0)
                        {
                            CommandText += "INSERT INTO " + oSettings.ShortDescriptionToAssemblyPartTableName + " ";
                            CommandText += "(";
                            CommandText += "sd2ap_ShortDescID";
                            CommandText += ", sd2ap_AssemblyID";
                            CommandText += ", sd2ap_PartID";
                            CommandText += ") ";
                        }

                        if (RowsInQuery != 0)
                        {
                            CommandText += " UNION ALL";
                        }

                        CommandText += " SELECT " + CurrentBaseUnit.ID + ", " + CurrentAssembly.ID + ", " + CurrentPart.ID;

                        // A row is written only if the same base unit, assembly and part triple is
                        // not already stored.
                        CommandText += " WHERE NOT EXISTS(SELECT * FROM " + oSettings.ShortDescriptionToAssemblyPartTableName + " WHERE";
                        CommandText += " sd2ap_ShortDescID = " + CurrentBaseUnit.ID + " AND";
                        CommandText += " sd2ap_AssemblyID = " + CurrentAssembly.ID + " AND";
                        CommandText += " sd2ap_PartID = " + CurrentPart.ID;
                        CommandText += ")";

                        // Do we need to start a new statement
                        RowsInQuery++;
                        // A statement is closed after 11 rows so that no single INSERT grows
                        // without bound.
                        if (RowsInQuery > MaxQueryRows)
                        {
                            CommandText += ";";
                            RowsInQuery = 0;
                        }
                    }
                }
            }

            // Execute
            RecordsAffected += this.ExecuteSQLNonQuery(oSettings.ConnectionString, CommandText);

            // Determine success
            if (RecordsAffected > 0)
            {
                Success = true;
            }
            else
            {
                Success = false;
            }

            return Success;
        }

        # endregion

        # region ShortDescToAssemblyPartInstruction Adders

        /// <summary>
        /// Take a list of Base Units and a list of Parts and add all the relationships between them (base unit cross-multiplied by assemblies)
        /// </summary>
        /// <param name="SourceBaseUnits">Base Unit to add</param>
        /// <param name="SourceAssemblies">List of Assemblies</param>
        /// <param name="SourceParts">List of Parts</param>
        /// <param name="SourceInstructions">Assembly Instructions to add</param>
        /// <returns>Returns true is all successful, otherwise false</returns>
        public bool AddShortDescToAssemblyPartInstructionRelationshipRange(BaseUnitList SourceBaseUnits, AssemblyList SourceAssemblies, PartList SourceParts, InstructionList SourceInstructions)
        {
            // Returns true only when at least one new row was written.
            bool Success;
            int RecordsAffected = 0;

            string CommandText = "";
            int RowsInQuery = 0;
            int MaxQueryRows = 10;

            // Compile the command
            foreach (BaseUnit CurrentBaseUnit in SourceBaseUnits)
            {
                foreach (Assembly CurrentAssembly in SourceAssemblies)
                {
                    foreach (Part CurrentPart in SourceParts)
                    {
                        // Four lists are cross-multiplied, so the row count grows quickly. For
                        // example, 2 by 2 by 5 by 3 gives 60 rows, spread over six statements.
                        foreach (Instruction CurrentInstruction in SourceInstructions)
                        {
                            if (RowsInQuery == 0)
                            {
                                // This table name is read from the PartInstruction setting, while
                                // the columns use the sd2pi prefix.
                                CommandText += "INSERT INTO " + oSettings.ShortDescriptionToPartInstructionTableName + " ";
                                CommandText += "(";
                                CommandText += "sd2pi_ShortDescID";
                                CommandText += ", sd2pi_AssemblyID";
                                CommandText += ", sd2pi_PartID";
                                CommandText += ", sd2pi_InstructionID";
                                CommandText += ") ";
                            }

                            if (RowsInQuery != 0)
                            {
                                CommandText += " UNION ALL";
                            }

                            CommandText += " SELECT " + CurrentBaseUnit.ID + ", " + CurrentAssembly.ID + ", " + CurrentPart.ID + ", " + CurrentInstruction.ID;

                            // All four IDs must match for a row to count as already present.
                            CommandText += " WHERE NOT EXISTS(SELECT * FROM " + oSettings.ShortDescriptionToPartInstructionTableName + " WHERE";
                            CommandText += " sd2pi_ShortDescID = " + CurrentBaseUnit.ID + " AND";
                            CommandText += " sd2pi_AssemblyID = " + CurrentAssembly.ID + " AND";
                            CommandText += " sd2pi_PartID = " + CurrentPart.ID + " AND";
                            CommandText += " sd2pi_InstructionID = " + CurrentInstruction.ID;
                            CommandText += ")";

                            // Do we need to start a new statement
                            RowsInQuery++;
                            if (RowsInQuery > MaxQueryRows)
                            {
                                CommandText += ";";
                                RowsInQuery = 0;
                            }
                        }
                    }
                }
            }

            // Execute
            RecordsAffected += this.ExecuteSQLNonQuery(oSettings.ConnectionString, CommandText);

            // Determine success
            if (RecordsAffected > 0)
            {
                Success = true;
            }
            else
            {
                Success = false;
            }

            return Success;
        }

        # endregion

        # region ShortDescToRoutingCode Adders

        /// <summary>
        /// Take a list of Base Units and a list of parts and add all the relationships between them (short description cross-multiplied by assemblies)
        /// </summary>
        /// <param name="SourceBaseUnits">Short descriptions to add</param>
        /// <param name="SourceAssemblies">List of assemblies</param>
        /// <param name="SourceRoutingCodes">Routing codes to add</param>
        /// <returns>Returns true is all successful, otherwise false</returns>
        public bool AddShortDescToRoutingCodeRelationshipRange(BaseUnitList SourceBaseUnits, AssemblyList SourceAssemblies, RoutingCodeList SourceRoutingCodes)
        {
            // Returns true only when at least one new row was written.
            bool Success;
            int RecordsAffected = 0;

            string CommandText = "";
            int RowsInQuery = 0;
            int MaxQueryRows = 10;

            // Compile the command
            foreach (BaseUnit CurrentBaseUnit in SourceBaseUnits)
            {
                foreach (Assembly CurrentAssembly in SourceAssemblies)
                {
                    foreach (RoutingCode CurrentRoutingCode in SourceRoutingCodes)
                    {
                        if (RowsInQuery == 0)
                        {
                            // This table name is written directly into the SQL, unlike the other
                            // adders, which read theirs from oSettings. The same name appears in
                            // the existence check below and must be kept in step with it.
                            CommandText += "INSERT INTO BOM_AssemblyToRoutingCode ";
                            CommandText += "(";
                            CommandText += "sd2rc_ShortDescID";
                            CommandText += ", sd2rc_AssemblyID";
                            CommandText += ", sd2rc_RoutingCodeID";
                            CommandText += ") ";
                        }

                        if (RowsInQuery != 0)
                        {
                            CommandText += " UNION ALL";
                        }

                        CommandText += " SELECT " + CurrentBaseUnit.ID + ", " + CurrentAssembly.ID + ", " + CurrentRoutingCode.ID;

                        // A row is written only if the same base unit, assembly and routing code
                        // triple is not already stored.
                        CommandText += " WHERE NOT EXISTS(SELECT * FROM BOM_AssemblyToRoutingCode WHERE";
                        CommandText += " sd2rc_ShortDescID = " + CurrentBaseUnit.ID + " AND";
                        CommandText += " sd2rc_AssemblyID = " + CurrentAssembly.ID + " AND";
                        CommandText += " sd2rc_RoutingCodeID = " + CurrentRoutingCode.ID;
                        CommandText += ")";

                        // Do we need to start a new statement
                        RowsInQuery++;
                        if (RowsInQuery > MaxQueryRows)
                        {
                            CommandText += ";";
                            RowsInQuery = 0;
                        }
                    }
                }
            }

            // Execute
            RecordsAffected += this.ExecuteSQLNonQuery(oSettings.ConnectionString, CommandText);

            // Determine success
            if (RecordsAffected > 0)
            {
                Success = true;
            }
            else
            {
                Success = false;
            }

            return Success;
        }

        # endregion

        # region AssemblyInstructionToValueRule Adders

        /// <summary>
        /// This writes at most one row. The base unit and assembly act as optional limiters: when
        /// one is null, its column is left out of the insert and the existence check matches IS
        /// NULL instead. An unscoped link and a scoped link are therefore separate rows. The value
        /// rule ID is not part of the existence check, so if a row for the same instruction and
        /// scope already exists, nothing is written, even for a different rule. AssignmentComments
        /// must not be null, because its Length is read.
        /// </summary>
        private bool p_AddAssemblyInstructionToValueRuleRelationship(
            BaseObjects.Instruction oSourceAssemblyInstruction,
            BaseObjects.BaseUnit oSourceBaseUnit,
            BaseObjects.Assembly oSourceAssembly,
            DataObjects.ValueObjects.IValueRule oSourceValueRule,
            string AssignmentComments)
        {
            bool Success;
            int RecordsAffected = 0;

            string CommandText = "";


            CommandText = "INSERT INTO " + oSettings.AssemblyInstructionToValueRuleTableName + " ";
            CommandText += "(";
            CommandText += "ai2vr_InstructionID";
            // The optional columns are added in the same order as their values in the SELECT
            // below. The two lists must stay aligned.
            if (HelperRoutines.ObjectExists(oSourceBaseUnit))
            {
                CommandText += ", ai2vr_ShortDescID";
            }
            if (HelperRoutines.ObjectExists(oSourceAssembly))
            {
                CommandText += ", ai2vr_AssemblyID";
            }
            CommandText += ", ai2vr_ValueRuleID";
            // Empty comments leave the comments column out, so the table's own default applies.
            if (AssignmentComments.Length > 0)
            {
                CommandText += ", ai2vr_AssignmentComments";
            }
            CommandText += ") ";

            CommandText += "SELECT";
            CommandText += " " + oSourceAssemblyInstruction.ID;
            if (HelperRoutines.ObjectExists(oSourceBaseUnit))
            {
                CommandText += ", " + oSourceBaseUnit.ID;
            }
            if (HelperRoutines.ObjectExists(oSourceAssembly))
            {
                CommandText += ", " + oSourceAssembly.ID;
            }

            CommandText += ", " + oSourceValueRule.ID;

            if (AssignmentComments.Length > 0)
            {
                // Comments go in as a bound parameter rather than concatenated text, so quotes and
                // other characters in them are stored exactly as given.
                CommandText += ", @AssignmentComments";
            }

            CommandText += " WHERE NOT EXISTS(SELECT * FROM " + oSettings.AssemblyInstructionToValueRuleTableName + " WHERE";
            CommandText += " ai2vr_InstructionID = " + oSourceAssemblyInstruction.ID;
            if (HelperRoutines.ObjectExists(oSourceBaseUnit))
            {
                CommandText += " AND ai2vr_ShortDescID = " + oSourceBaseUnit.ID;
            }
            else
            {
                // A missing limiter must match only rows where that column is NULL. Without this,
                // an unscoped insert would be blocked by any scoped row.
                CommandText += " AND ai2vr_ShortDescID IS NULL";
            }
            if (HelperRoutines.ObjectExists(oSourceAssembly))
            {
                CommandText += " AND ai2vr_AssemblyID = " + oSourceAssembly.ID;
            }
            else
            {
                CommandText += " AND ai2vr_AssemblyID IS NULL";
            }
            CommandText += ");";

            // The comments parameter is always bound, even when the SQL does not reference it.
            RecordsAffected += this.p_ExecuteNonQueryWithComments(oSettings.ConnectionString, CommandText, AssignmentComments);

            // Determine success
            if (RecordsAffected > 0)
            {
                Success = true;
            }
            else
            {
                Success = false;
            }

            return Success;
        }

        /// <summary>
        /// Create a relationship between a source Value Rule and a source Assembly Instruction and set the assignment comments
        /// </summary>
        /// <param name="oSourceAssemblyInstruction">The Assembly Instruction</param>
        /// <param name="oSouceValueRule">The Value Rule to add</param>
        /// <param name="AssignmentComments">Comments to set</param>
        /// <returns>Returns true if successful, otherwise false</returns>
        public bool AddAssemblyInstructionToValueRuleRelationship(
            BaseObjects.Instruction oSourceAssemblyInstruction,
            DataObjects.ValueObjects.IValueRule oSouceValueRule,
            string AssignmentComments)
        {
            // This overload creates a link with no base unit or assembly scope.
            return this.p_AddAssemblyInstructionToValueRuleRelationship(oSourceAssemblyInstruction, null, null, oSouceValueRule, AssignmentComments);
        }

        /// <summary>
        /// Create a relationship between a source Value Rule and a source Assembly Instruction and set the assignment comments
        /// </summary>
        /// <param name="oSourceAssemblyInstruction">The Assembly Instruction</param>
        /// <param name="oSourceBaseUnit">Limiter</param>
        /// <param name="oSouceValueRule">The Value Rule to add</param>
        /// <param name="AssignmentComments">Comments to set</param>
        /// <returns>Returns true if successful, otherwise false</returns>
        public bool AddAssemblyInstructionToValueRuleRelationship(
            BaseObjects.Instruction oSourceAssemblyInstruction,
            BaseObjects.BaseUnit oSourceBaseUnit,
            DataObjects.ValueObjects.IValueRule oSouceValueRule,
            string AssignmentComments)
        {
            return this.p_AddAssemblyInstructionToValueRuleRelationship(oSourceAssemblyInstruction, oSourceBaseUnit, null, oSouceValueRule, AssignmentComments);
        }

        /// <summary>
        /// Create a relationship between a source Value Rule and a source Assembly Instruction and set the assignment comments
        /// </summary>
        /// <param name="oSourceAssemblyInstruction">The Assembly Instruction</param>
        /// <param name="oSourceAssembly">Limiter</param>
        /// <param name="oSouceValueRule">The Value Rule to add</param>
        /// <param name="AssignmentComments">Comments to set</param>
        /// <returns>Returns true if successful, otherwise false</returns>
        public bool AddAssemblyInstructionToValueRuleRelationship(
            BaseObjects.Instruction oSourceAssemblyInstruction,
            BaseObjects.Assembly oSourceAssembly,
            DataObjects.ValueObjects.IValueRule oSouceValueRule,
            string AssignmentComments)
        {
            return this.p_AddAssemblyInstructionToValueRuleRelationship(oSourceAssemblyInstruction, null, oSourceAssembly, oSouceValueRule, AssignmentComments);
        }

        /// <summary>
        /// Create a relationship between a source Value Rule and a source Assembly Instruction and set the assignment comments
        /// </summary>
        /// <param name="oSourceAssemblyInstruction">The Assembly Instruction</param>
        /// <param name="oSourceBaseUnit">Limiter</param>
        /// <param name="oSourceAssembly">Limiter</param>
        /// <param name="oSouceValueRule">The Value Rule to add</param>
        /// <param name="AssignmentComments">Comments to set</param>
        /// <returns>Returns true if successful, otherwise false</returns>
        public bool AddAssemblyInstructionToValueRuleRelationship(
            BaseObjects.Instruction oSourceAssemblyInstruction,
            BaseObjects.BaseUnit oSourceBaseUnit,
            BaseObjects.Assembly oSourceAssembly,
            DataObjects.ValueObjects.IValueRule oSouceValueRule,
            string AssignmentComments)
        {
            return this.p_AddAssemblyInstructionToValueRuleRelationship(oSourceAssemblyInstruction, oSourceBaseUnit, oSourceAssembly, oSouceValueRule, AssignmentComments);
        }

        # endregion

        # region AssemblyPartToValueRule Adders

        /// <summary>
        /// This follows the same rules as the instruction version. At most one row is kept per part
        /// and scope, the value rule is not part of the existence check, null limiters match IS
        /// NULL, and AssignmentComments must not be null.
        /// </summary>
        private bool p_AddAssemblyPartToValueRuleRelationship(
            BaseObjects.Part oSourceAssemblyPart,
            BaseObjects.BaseUnit oSourceBaseUnit,
            BaseObjects.Assembly oSourceAssembly,
            DataObjects.ValueObjects.IValueRule oSourceValueRule,
            string AssignmentComments)
        {
            bool Success;
            int RecordsAffected = 0;

            string CommandText = "";


            CommandText = "INSERT INTO " + oSettings.AssemblyPartToValueRuleTableName + " ";
            CommandText += "(";
            CommandText += "ap2vr_PartID";
            // The column order here must match the value order in the SELECT.
            if (HelperRoutines.ObjectExists(oSourceBaseUnit))
            {
                CommandText += ", ap2vr_ShortDescID";
            }
            if (HelperRoutines.ObjectExists(oSourceAssembly))
            {
                CommandText += ", ap2vr_AssemblyID";
            }
            CommandText += ", ap2vr_ValueRuleID";
            if (AssignmentComments.Length > 0)
            {
                CommandText += ", ap2vr_AssignmentComments";
            }
            CommandText += ") ";

            CommandText += "SELECT";
            CommandText += " " + oSourceAssemblyPart.ID;
            if (HelperRoutines.ObjectExists(oSourceBaseUnit))
            {
                CommandText += ", " + oSourceBaseUnit.ID;
            }
            if (HelperRoutines.ObjectExists(oSourceAssembly))
            {
                CommandText += ", " + oSourceAssembly.ID;
            }

            CommandText += ", " + oSourceValueRule.ID;

            if (AssignmentComments.Length > 0)
            {
                CommandText += ", @AssignmentComments";
            }

            CommandText += " WHERE NOT EXISTS(SELECT * FROM " + oSettings.AssemblyPartToValueRuleTableName + " WHERE";
            CommandText += " ap2vr_PartID = " + oSourceAssemblyPart.ID;
            if (HelperRoutines.ObjectExists(oSourceBaseUnit))
            {
                CommandText += " AND ap2vr_ShortDescID = " + oSourceBaseUnit.ID;
            }
            else
            {
                // An absent base unit matches only rows stored without one.
                CommandText += " AND ap2vr_ShortDescID IS NULL";
            }
            if (HelperRoutines.ObjectExists(oSourceAssembly))
            {
                CommandText += " AND ap2vr_AssemblyID = " + oSourceAssembly.ID;
            }
            else
            {
                CommandText += " AND ap2vr_AssemblyID IS NULL";
            }
            CommandText += ");";

            RecordsAffected += this.p_ExecuteNonQueryWithComments(oSettings.ConnectionString, CommandText, AssignmentComments);

            // Determine success
            if (RecordsAffected > 0)
            {
                Success = true;
            }
            else
            {
                Success = false;
            }

            return Success;
        }

        /// <summary>
        /// Create a relationship between a source Value Rule and a source Assembly Part and set the assignment comments
        /// </summary>
        /// <param name="oSourceAssemblyPart">The Assembly Part</param>
        /// <param name="oSourceValueRule">The Value Rule to add</param>
        /// <param name="AssignmentComments">Comments to set</param>
        /// <returns>Returns true if successful, otherwise false</returns>
        public bool AddAssemblyPartToValueRuleRelationship(
            BaseObjects.Part oSourceAssemblyPart,
            DataObjects.ValueObjects.IValueRule oSourceValueRule,
            string AssignmentComments)
        {
            // This overload creates a link with no base unit or assembly scope.
            return this.p_AddAssemblyPartToValueRuleRelationship(oSourceAssemblyPart, null, null, oSourceValueRule, AssignmentComments);
        }

        /// <summary>
        /// Create a relationship between a source Value Rule and a source Assembly Part and set the assignment comments
        /// </summary>
        /// <param name="oSourceAssemblyPart">The Assembly Part</param>
        /// <param name="oSourceBaseUnit">Limiter</param>
        /// <param name="oSourceValueRule">The Value Rule to add</param>
        /// <param name="AssignmentComments">Comments to set</param>
        /// <returns>Returns true if successful, otherwise false</returns>
        public bool AddAssemblyPartToValueRuleRelationship(
            BaseObjects.Part oSourceAssemblyPart,
            BaseObjects.BaseUnit oSourceBaseUnit,
            DataObjects.ValueObjects.IValueRule oSourceValueRule,
            string AssignmentComments)
        {
            return this.p_AddAssemblyPartToValueRuleRelationship(oSourceAssemblyPart, oSourceBaseUnit, null, oSourceValueRule, AssignmentComments);
        }

        /// <summary>
        /// Create a relationship between a source Value Rule and a source Assembly Part and set the assignment comments
        /// </summary>
        /// <param name="oSourceAssemblyPart">The Assembly Part</param>
        /// <param name="oSourceAssembly">Limiter</param>
        /// <param name="oSourceValueRule">The Value Rule to add</param>
        /// <param name="AssignmentComments">Comments to set</param>
        /// <returns>Returns true if successful, otherwise false</returns>
        public bool AddAssemblyPartToValueRuleRelationship(
            BaseObjects.Part oSourceAssemblyPart,
            BaseObjects.Assembly oSourceAssembly,
            DataObjects.ValueObjects.IValueRule oSourceValueRule,
            string AssignmentComments)
        {
            return this.p_AddAssemblyPartToValueRuleRelationship(oSourceAssemblyPart, null, oSourceAssembly, oSourceValueRule, AssignmentComments);
        }

        /// <summary>
        /// Create a relationship between a source Value Rule and a source Assembly Part and set the assignment comments
        /// </summary>
        /// <param name="oSourceAssemblyPart">The Assembly Part</param>
        /// <param name="oSourceBaseUnit">Limiter</param>
        /// <param name="oSourceAssembly">Limiter</param>
        /// <param name="oSourceValueRule">The Value Rule to add</param>
        /// <param name="AssignmentComments">Comments to set</param>
        /// <returns>Returns true if successful, otherwise false</returns>
        public bool AddAssemblyPartToValueRuleRelationship(
            BaseObjects.Part oSourceAssemblyPart,
            BaseObjects.BaseUnit oSourceBaseUnit,
            BaseObjects.Assembly oSourceAssembly,
            DataObjects.ValueObjects.IValueRule oSourceValueRule,
            string AssignmentComments)
        {
            return this.p_AddAssemblyPartToValueRuleRelationship(oSourceAssemblyPart, oSourceBaseUnit, oSourceAssembly, oSourceValueRule, AssignmentComments);
        }

        # endregion

        # region AssemblyPartIDToValueRule Adders

        /// <summary>
        /// The rules match the part version, but this writes to the PartID table. At most one row
        /// is kept per part and scope, regardless of the value rule.
        /// </summary>
        private bool p_AddAssemblyPartIDToValueRuleRelationship(
            BaseObjects.Part oSourceAssemblyPart,
            BaseObjects.BaseUnit oSourceBaseUnit,
            BaseObjects.Assembly oSourceAssembly,
            DataObjects.ValueObjects.IValueRule oSourceValueRule,
            string AssignmentComments)
        {
            bool Success;
            int RecordsAffected = 0;

            string CommandText = "";


            CommandText = "INSERT INTO " + oSettings.AssemblyPartIDToValueRuleTableName + " ";
            CommandText += "(";
            CommandText += "apid2vr_PartID";
            // The column order here must match the value order in the SELECT.
            if (HelperRoutines.ObjectExists(oSourceBaseUnit))
            {
                CommandText += ", apid2vr_ShortDescID";
            }
            if (HelperRoutines.ObjectExists(oSourceAssembly))
            {
                CommandText += ", apid2vr_AssemblyID";
            }
            CommandText += ", apid2vr_ValueRuleID";
            if (AssignmentComments.Length > 0)
            {
                CommandText += ", apid2vr_AssignmentComments";
            }
            CommandText += ") ";

            CommandText += "SELECT";
            CommandText += " " + oSourceAssemblyPart.ID;
            if (HelperRoutines.ObjectExists(oSourceBaseUnit))
            {
                CommandText += ", " + oSourceBaseUnit.ID;
            }
            if (HelperRoutines.ObjectExists(oSourceAssembly))
            {
                CommandText += ", " + oSourceAssembly.ID;
            }

            CommandText += ", " + oSourceValueRule.ID;

            if (AssignmentComments.Length > 0)
            {
                CommandText += ", @AssignmentComments";
            }

            CommandText += " WHERE NOT EXISTS(SELECT * FROM " + oSettings.AssemblyPartIDToValueRuleTableName + " WHERE";
            CommandText += " apid2vr_PartID = " + oSourceAssemblyPart.ID;
            if (HelperRoutines.ObjectExists(oSourceBaseUnit))
            {
                CommandText += " AND apid2vr_ShortDescID = " + oSourceBaseUnit.ID;
            }
            else
            {
                // An absent base unit matches only rows stored without one.
                CommandText += " AND apid2vr_ShortDescID IS NULL";
            }
            if (HelperRoutines.ObjectExists(oSourceAssembly))
            {
                CommandText += " AND apid2vr_AssemblyID = " + oSourceAssembly.ID;
            }
            else
            {
                CommandText += " AND apid2vr_AssemblyID IS NULL";
            }
            CommandText += ");";

            RecordsAffected += this.p_ExecuteNonQueryWithComments(oSettings.ConnectionString, CommandText, AssignmentComments);

            // Determine success
            if (RecordsAffected > 0)
            {
                Success = true;
            }
            else
            {
                Success = false;
            }

            return Success;
        }

        /// <summary>
        /// Create a relationship between a source Value Rule and a source Assembly Part ID and set the assignment comments
        /// </summary>
        /// <param name="oSourceAssemblyPart">The Assembly Part</param>
        /// <param name="oSourceValueRule">The Value Rule to add</param>
        /// <param name="AssignmentComments">Comments to set</param>
        /// <returns>Returns true if successful, otherwise false</returns>
        public bool AddAssemblyPartIDToValueRuleRelationship(
            BaseObjects.Part oSourceAssemblyPart,
            DataObjects.ValueObjects.IValueRule oSourceValueRule,
            string AssignmentComments)
        {
            // This overload creates a link with no base unit or assembly scope.
            return this.p_AddAssemblyPartIDToValueRuleRelationship(oSourceAssemblyPart, null, null, oSourceValueRule, AssignmentComments);
        }

        /// <summary>
        /// Create a relationship between a source Value Rule and a source Assembly Part ID and set the assignment comments
        /// </summary>
        /// <param name="oSourceAssemblyPart">The Assembly Part</param>
        /// <param name="oSourceBaseUnit">Limiter</param>
        /// <param name="oSourceValueRule">The Value Rule to add</param>
        /// <param name="AssignmentComments">Comments to set</param>
        /// <returns>Returns true if successful, otherwise false</returns>
        public bool AddAssemblyPartIDToValueRuleRelationship(
            BaseObjects.Part oSourceAssemblyPart,
            BaseObjects.BaseUnit oSourceBaseUnit,
            DataObjects.ValueObjects.IValueRule oSourceValueRule,
            string AssignmentComments)
        {
            return this.p_AddAssemblyPartIDToValueRuleRelationship(oSourceAssemblyPart, oSourceBaseUnit, null, oSourceValueRule, AssignmentComments);
        }

        /// <summary>
        /// Create a relationship between a source Value Rule and a source Assembly Part ID and set the assignment comments
        /// </summary>
        /// <param name="oSourceAssemblyPart">The Assembly Part</param>
        /// <param name="oSourceAssembly">Limiter</param>
        /// <param name="oSourceValueRule">The Value Rule to add</param>
        /// <param name="AssignmentComments">Comments to set</param>
        /// <returns>Returns true if successful, otherwise false</returns>
        public bool AddAssemblyPartIDToValueRuleRelationship(
            BaseObjects.Part oSourceAssemblyPart,
            BaseObjects.Assembly oSourceAssembly,
            DataObjects.ValueObjects.IValueRule oSourceValueRule,
            string AssignmentComments)
        {
            return this.p_AddAssemblyPartIDToValueRuleRelationship(oSourceAssemblyPart, null, oSourceAssembly, oSourceValueRule, AssignmentComments);
        }

        /// <summary>
        /// Create a relationship between a source Value Rule and a source Assembly Part ID and set the assignment comments
        /// </summary>
        /// <param name="oSourceAssemblyPart">The Assembly Part</param>
        /// <param name="oSourceBaseUnit">Limiter</param>
        /// <param name="oSourceAssembly">Limiter</param>
        /// <param name="oSourceValueRule">The Value Rule to add</param>
        /// <param name="AssignmentComments">Comments to set</param>
        /// <returns>Returns true if successful, otherwise false</returns>
        public bool AddAssemblyPartIDToValueRuleRelationship(
            BaseObjects.Part oSourceAssemblyPart,
            BaseObjects.BaseUnit oSourceBaseUnit,
            BaseObjects.Assembly oSourceAssembly,
            DataObjects.ValueObjects.IValueRule oSourceValueRule,
            string AssignmentComments)
        {
            return this.p_AddAssemblyPartIDToValueRuleRelationship(oSourceAssemblyPart, oSourceBaseUnit, oSourceAssembly, oSourceValueRule, AssignmentComments);
        }

        # endregion

        # region PartInstructionToValueRule Adders

        /// <summary>
        /// This has three optional limiters: base unit, assembly and part. Each null limiter is
        /// left out of the insert and must be NULL in the existence check, so each combination of
        /// scope is its own key. The value rule is not compared, and AssignmentComments must not be
        /// null.
        /// </summary>
        private bool p_AddPartInstructionToValueRuleRelationship(
            BaseObjects.Instruction oSourceAssemblyInstruction,
            BaseObjects.BaseUnit oSourceBaseUnit,
            BaseObjects.Assembly oSourceAssembly,
            BaseObjects.Part oSourcePart,
            DataObjects.ValueObjects.IValueRule oSourceValueRule,
            string AssignmentComments)
        {
            bool Success;
            int RecordsAffected = 0;

            string CommandText = "";


            CommandText = "INSERT INTO " + oSettings.PartInstructionToValueRuleTableName + " ";
            CommandText += "(";
            CommandText += "pi2vr_InstructionID";
            if (HelperRoutines.ObjectExists(oSourceBaseUnit))
            {
                CommandText += ", pi2vr_ShortDescID";
            }
            if (HelperRoutines.ObjectExists(oSourceAssembly))
            {
                CommandText += ", pi2vr_AssemblyID";
            }
            // The column order here must match the value order in the SELECT.
            if (HelperRoutines.ObjectExists(oSourcePart))
            {
                CommandText += ", pi2vr_PartID";
            }
            CommandText += ", pi2vr_ValueRuleID";
            if (AssignmentComments.Length > 0)
            {
                CommandText += ", pi2vr_AssignmentComments";
            }
            CommandText += ") ";

            CommandText += "SELECT";
            CommandText += " " + oSourceAssemblyInstruction.ID;
            if (HelperRoutines.ObjectExists(oSourceBaseUnit))
            {
                CommandText += ", " + oSourceBaseUnit.ID;
            }
            if (HelperRoutines.ObjectExists(oSourceAssembly))
            {
                CommandText += ", " + oSourceAssembly.ID;
            }
            if (HelperRoutines.ObjectExists(oSourcePart))
            {
                CommandText += ", " + oSourcePart.ID;
            }

            CommandText += ", " + oSourceValueRule.ID;

            if (AssignmentComments.Length > 0)
            {
                CommandText += ", @AssignmentComments";
            }

            CommandText += " WHERE NOT EXISTS(SELECT * FROM " + oSettings.PartInstructionToValueRuleTableName + " WHERE";
            CommandText += " pi2vr_InstructionID = " + oSourceAssemblyInstruction.ID;
            if (HelperRoutines.ObjectExists(oSourceBaseUnit))
            {
                CommandText += " AND pi2vr_ShortDescID = " + oSourceBaseUnit.ID;
            }
            else
            {
                CommandText += " AND pi2vr_ShortDescID IS NULL";
            }
            if (HelperRoutines.ObjectExists(oSourceAssembly))
            {
                CommandText += " AND pi2vr_AssemblyID = " + oSourceAssembly.ID;
            }
            else
            {
                CommandText += " AND pi2vr_AssemblyID IS NULL";
            }
            if (HelperRoutines.ObjectExists(oSourcePart))
            {
                CommandText += " AND pi2vr_PartID = " + oSourcePart.ID;
            }
            else
            {
                // An absent part matches only rows stored without one.
                CommandText += " AND pi2vr_PartID IS NULL";
            }
            CommandText += ");";

            RecordsAffected += this.p_ExecuteNonQueryWithComments(oSettings.ConnectionString, CommandText, AssignmentComments);

            // Determine success
            if (RecordsAffected > 0)
            {
                Success = true;
            }
            else
            {
                Success = false;
            }

            return Success;
        }

        /// <summary>
        /// Create a relationship between a source Value Rule and a source Part Instruction and set the assignment comments
        /// </summary>
        /// <param name="oInstruction">The Part Instruction</param>
        /// <param name="oSourceValueRule">The Value Rule to add</param>
        /// <param name="AssignmentComments">Comments to set</param>
        /// <returns>Returns true if successful, otherwise false</returns>
        public bool AddPartInstructionToValueRuleRelationship(
            BaseObjects.Instruction oInstruction,
            DataObjects.ValueObjects.IValueRule oSourceValueRule,
            string AssignmentComments)
        {
            // This overload creates a link with no base unit, assembly or part scope.
            return this.p_AddPartInstructionToValueRuleRelationship(oInstruction, null, null, null, oSourceValueRule, AssignmentComments);
        }

        /// <summary>
        /// Create a relationship between a source Value Rule and a source Part Instruction and set the assignment comments
        /// </summary>
        /// <param name="oInstruction">The Part Instruction</param>
        /// <param name="oBaseUnit">Limiter</param>
        /// <param name="oSourceValueRule">The Value Rule to add</param>
        /// <param name="AssignmentComments">Comments to set</param>
        /// <returns>Returns true if successful, otherwise false</returns>
        public bool AddPartInstructionToValueRuleRelationship(
            BaseObjects.Instruction oInstruction,
            BaseObjects.BaseUnit oBaseUnit,
            DataObjects.ValueObjects.IValueRule oSourceValueRule,
            string AssignmentComments)
        {
            // This overload is scoped by base unit only. The assembly and part columns are matched
            // as NULL.
            return this.p_AddPartInstructionToValueRuleRelationship(oInstruction, oBaseUnit, null, null, oSourceValueRule, AssignmentComments);
        }

        /// <summary>
        /// Opens its own connection for each call and disposes of it when done. The returned count
        /// is the total number of rows the SQL affected.
        /// </summary>
        private int p_ExecuteNonQueryWithComments(string ConnectionString, string CommandText, string AssignmentComments)
        {
            using (SqlConnection oConnection = new SqlConnection(ConnectionString))
            using (SqlCommand oCommand = new SqlCommand(CommandText, oConnection))
            {
                // The parameter is always added. The SQL uses it only when the comments are not
                // empty.
                oCommand.Parameters.AddWithValue("@AssignmentComments", AssignmentComments);
                oConnection.Open();
                return oCommand.ExecuteNonQuery();
            }
        }

        # endregion

        # endregion
    }
}
