/*
 * Reads value-rule assignments and their comments from link tables, keyed by an instruction or
 * part plus an optional base unit, assembly and part. The private p_ builders turn each supplied
 * context object into an equality test and each null one into IS NULL, and the public overloads
 * pass null for whatever they omit. The fixed single-rule lookups build their query the same way
 * but always with the same filters. A single-rule lookup runs its query through ExecuteSQLQuery,
 * or, in one case, against a local data set. It resolves the first returned row through
 * GetValueRule and stamps an AssignmentLevel naming the matched scope. GetAssignedValueRules
 * instead loads four link tables for one base unit in a single batch and writes the rules straight
 * onto that unit's instructions and parts, while GetAllUnitOfMeasure reads the unit-of-measure
 * table into a bindable list.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.ComponentModel;
using ZALDETIA.BOMGenerator.Logic.BaseObjects;
using ZALDETIA.BOMGenerator.Logic.DataObjects.ValueObjects;

namespace ZALDETIA.BOMGenerator.Logic
{ public partial class AdvancedHelperClass
    {
        #region GetAssignedValueRules...
        /// <summary>
        /// Finds the rule tied to this instruction for one base unit with no assembly. A value rule
        /// is returned only when a row matches, otherwise null. If several rows match, only the
        /// first row the database returns is used, and with no ORDER BY that row is not fixed.
        /// </summary>
        public Logic.DataObjects.ValueObjects.IValueRule GetAssignedValueRuleForAssemblyInstruction(Instruction oInstruction,
            BaseUnit oBaseUnit)
        {
            // Stays null unless a row is found, so callers must treat null as "no rule at this
            // scope".
            Logic.DataObjects.ValueObjects.IValueRule ovrResult = null;
            DataSet dsSqlResult;

            // For instruction 7 and base unit 3 this yields "... WHERE ai2vr_InstructionID = 7 AND
            // ai2vr_ShortDescID = 3 AND ai2vr_AssemblyID IS NULL". The IS NULL test keeps rows
            // that also name an assembly out of this base-unit-only scope.
            string getAssignedValueRuleSqlCmd
                = "SELECT " + "ai2vr_ValueRuleID" + " " +
                "FROM " + "" + Settings.AssemblyInstructionToValueRuleTableName + "" + " " +
                "WHERE " + "ai2vr_InstructionID" + " = " + oInstruction.ID + " " +
                "AND " + "ai2vr_ShortDescID" + " = " + oBaseUnit.ID + " " +
                "AND " + "ai2vr_AssemblyID" + " IS NULL";

            //Execute the SQL command
            dsSqlResult = ExecuteSQLQuery(Settings.ConnectionString, getAssignedValueRuleSqlCmd);

            // Both checks are needed: a query can come back with no table at all or with an empty
            // one, and either case leaves the null result in place.
            if (dsSqlResult.Tables.Count > 0 && dsSqlResult.Tables[0].Rows.Count > 0)
            { DataRow oRow = dsSqlResult.Tables[0].Rows[0];
                //Set the return value
                ovrResult = GetValueRule(oRow["ai2vr_ValueRuleID"].ToString());

                // The level is written onto the object GetValueRule returned, so the caller can
                // tell which of the assembly-instruction scopes produced the rule.
                ovrResult.AssignmentLevel = AssignmentLevels.BaseUnit_AssemblyInstruction;
            }
            return ovrResult;
        }

        /// <summary>
        /// Mirror of the previous overload with the roles swapped: the assembly must match and the
        /// base unit column must be NULL, giving level Assembly_AssemblyInstruction.
        /// </summary>
        public DataObjects.ValueObjects.IValueRule GetAssignedValueRuleForAssemblyInstruction(Instruction oInstruction, Assembly oAssembly)
        {
            Logic.DataObjects.ValueObjects.IValueRule ovrResult = null;
            DataSet dsSqlResult;

            string getAssignedValueRuleSqlCmd
                = "SELECT " + "ai2vr_ValueRuleID" + " " +
                "FROM " + "" + Settings.AssemblyInstructionToValueRuleTableName + "" + " " +
                "WHERE " + "ai2vr_InstructionID" + " = " + oInstruction.ID + " " +
                "AND " + "ai2vr_ShortDescID" + " IS NULL" + " " +
                "AND " + "ai2vr_AssemblyID" + " = " + oAssembly.ID;

            //Execute the SQL command
            dsSqlResult = ExecuteSQLQuery(Settings.ConnectionString, getAssignedValueRuleSqlCmd);

            if (dsSqlResult.Tables.Count > 0 && dsSqlResult.Tables[0].Rows.Count > 0)
            { DataRow oRow = dsSqlResult.Tables[0].Rows[0];
                //Set the return value
                ovrResult = GetValueRule(oRow["ai2vr_ValueRuleID"].ToString());

                ovrResult.AssignmentLevel = AssignmentLevels.Assembly_AssemblyInstruction;
            }
            return ovrResult;
        }

        /// <summary>
        /// Narrowest assembly-instruction scope, where instruction, base unit and assembly must all
        /// match. It is the only lookup in this code that can answer from oTemporaryLocalDataSet
        /// instead of the database.
        /// </summary>
        public DataObjects.ValueObjects.IValueRule GetAssignedValueRuleForAssemblyInstruction(
                Logic.BaseObjects.Instruction oInstruction,
                BaseUnit oBaseUnit, Assembly oAssembly)
        {
            Logic.DataObjects.ValueObjects.IValueRule ovrResult = null;
            DataSet dsSqlResult;

            string getAssignedValueRuleSqlCmd
                = "SELECT " + "ai2vr_ValueRuleID" + " " +
                "FROM " + "" + Settings.AssemblyInstructionToValueRuleTableName + "" + " " +
                "WHERE " + "ai2vr_InstructionID" + " = " + oInstruction.ID + " " +
                "AND " + "ai2vr_ShortDescID" + " = " + oBaseUnit.ID + " " +
                "AND " + "ai2vr_AssemblyID" + " = " + oAssembly.ID;

            // When a local data set has been loaded, the same SQL text is run against it through
            // CreateDataSetFromDataSetQuery, with 0 passed as its second argument. Otherwise the
            // query goes to the database. Either way the result is read through the same
            // empty-table checks below.
            if (oTemporaryLocalDataSet != null)
            {
                dsSqlResult = CreateDataSetFromDataSetQuery(oTemporaryLocalDataSet, 0, getAssignedValueRuleSqlCmd);
            }
            else
            {
                //Execute the SQL command
                dsSqlResult = ExecuteSQLQuery(Settings.ConnectionString, getAssignedValueRuleSqlCmd);
            }

            if (dsSqlResult.Tables.Count > 0 && dsSqlResult.Tables[0].Rows.Count > 0)
            { DataRow oRow = dsSqlResult.Tables[0].Rows[0];
                //Set the return value
                ovrResult = GetValueRule(oRow["ai2vr_ValueRuleID"].ToString());

                ovrResult.AssignmentLevel = AssignmentLevels.BaseUnit_Assembly_AssemblyInstruction;
            }
            return ovrResult;
        }

        /// <summary>
        /// Part-wide rule: the part ID must match while both base unit and assembly columns are
        /// NULL, so rows scoped to a unit or assembly are excluded. The level is set to
        /// AssemblyPart.
        /// </summary>
        public DataObjects.ValueObjects.IValueRule GetAssignedValueRuleForAssemblyPartValue(BaseObjects.Part oPart)
        {
            Logic.DataObjects.ValueObjects.IValueRule ovrResult = null;
            DataSet dsSqlResult;

            string getAssignedValueRuleSqlCmd
                = "SELECT " + "ap2vr_ValueRuleID" + " " +
                "FROM " + "" + Settings.AssemblyPartToValueRuleTableName + "" + " " +
                "WHERE " + "ap2vr_PartID" + " = " + oPart.ID + " " +
                "AND " + "ap2vr_ShortDescID" + " IS NULL" + " " +
                "AND " + "ap2vr_AssemblyID" + " IS NULL";

            //Execute the SQL command
            dsSqlResult = ExecuteSQLQuery(Settings.ConnectionString, getAssignedValueRuleSqlCmd);

            if (dsSqlResult.Tables.Count > 0 && dsSqlResult.Tables[0].Rows.Count > 0)
            { DataRow oRow = dsSqlResult.Tables[0].Rows[0];
                //Set the return value
                ovrResult = GetValueRule(oRow["ap2vr_ValueRuleID"].ToString());

                ovrResult.AssignmentLevel = AssignmentLevels.AssemblyPart;
            }
            return ovrResult;
        }

        /// <summary>
        /// Part rule limited to one base unit with no assembly; a match gets level
        /// BaseUnit_AssemblyPart.
        /// </summary>
        public DataObjects.ValueObjects.IValueRule GetAssignedValueRuleForAssemblyPartValue(BaseObjects.Part oPart, BaseUnit oBaseUnit)
        {
            Logic.DataObjects.ValueObjects.IValueRule ovrResult = null;
            DataSet dsSqlResult;

            string getAssignedValueRuleSqlCmd
                = "SELECT " + "ap2vr_ValueRuleID" + " " +
                "FROM " + "" + Settings.AssemblyPartToValueRuleTableName + "" + " " +
                "WHERE " + "ap2vr_PartID" + " = " + oPart.ID + " " +
                "AND " + "ap2vr_ShortDescID" + " = " + oBaseUnit.ID + " " +
                "AND " + "ap2vr_AssemblyID" + " IS NULL";

            //Execute the SQL command
            dsSqlResult = ExecuteSQLQuery(Settings.ConnectionString, getAssignedValueRuleSqlCmd);

            if (dsSqlResult.Tables.Count > 0 && dsSqlResult.Tables[0].Rows.Count > 0)
            { DataRow oRow = dsSqlResult.Tables[0].Rows[0];
                //Set the return value
                ovrResult = GetValueRule(oRow["ap2vr_ValueRuleID"].ToString());

                ovrResult.AssignmentLevel = AssignmentLevels.BaseUnit_AssemblyPart;
            }
            return ovrResult;
        }

        /// <summary>
        /// Part rule limited to one assembly with no base unit; a match gets level
        /// Assembly_AssemblyPart.
        /// </summary>
        public DataObjects.ValueObjects.IValueRule GetAssignedValueRuleForAssemblyPartValue(BaseObjects.Part oPart, Assembly oAssembly)
        {
            Logic.DataObjects.ValueObjects.IValueRule ovrResult = null;
            DataSet dsSqlResult;

            string getAssignedValueRuleSqlCmd
                = "SELECT " + "ap2vr_ValueRuleID" + " " +
                "FROM " + "" + Settings.AssemblyPartToValueRuleTableName + "" + " " +
                "WHERE " + "ap2vr_PartID" + " = " + oPart.ID + " " +
                "AND " + "ap2vr_ShortDescID" + " IS NULL" + " " +
                "AND " + "ap2vr_AssemblyID" + " = " + oAssembly.ID;

            //Execute the SQL command
            dsSqlResult = ExecuteSQLQuery(Settings.ConnectionString, getAssignedValueRuleSqlCmd);

            if (dsSqlResult.Tables.Count > 0 && dsSqlResult.Tables[0].Rows.Count > 0)
            { DataRow oRow = dsSqlResult.Tables[0].Rows[0];
                //Set the return value
                ovrResult = GetValueRule(oRow["ap2vr_ValueRuleID"].ToString());

                ovrResult.AssignmentLevel = AssignmentLevels.Assembly_AssemblyPart;
            }
            return ovrResult;
        }

        /// <summary>
        /// Part rule where part, base unit and assembly all match. Unlike the three-key instruction
        /// overload, this always queries the database.
        /// </summary>
        public DataObjects.ValueObjects.IValueRule GetAssignedValueRuleForAssemblyPartValue(BaseObjects.Part oPart,
            BaseUnit oBaseUnit, Assembly oAssembly)
        {
            Logic.DataObjects.ValueObjects.IValueRule ovrResult = null;
            DataSet dsSqlResult;

            string getAssignedValueRuleSqlCmd
                = "SELECT " + "ap2vr_ValueRuleID" + " " +
                "FROM " + "" + Settings.AssemblyPartToValueRuleTableName + "" + " " +
                "WHERE " + "ap2vr_PartID" + " = " + oPart.ID + " " +
                "AND " + "ap2vr_ShortDescID" + " = " + oBaseUnit.ID + " " +
                "AND " + "ap2vr_AssemblyID" + " = " + oAssembly.ID;
            //Execute the SQL command
            dsSqlResult = ExecuteSQLQuery(Settings.ConnectionString, getAssignedValueRuleSqlCmd);

            if (dsSqlResult.Tables.Count > 0 && dsSqlResult.Tables[0].Rows.Count > 0)
            { DataRow oRow = dsSqlResult.Tables[0].Rows[0];
                //Set the return value
                ovrResult = GetValueRule(oRow["ap2vr_ValueRuleID"].ToString());

                ovrResult.AssignmentLevel = AssignmentLevels.BaseUnit_Assembly_AssemblyPart;
            }
            return ovrResult;
        }
        #region Private Functions...
        /// <summary>
        /// Shared builder for the part-ID link table. The base unit and assembly are each optional:
        /// a present object adds an equality filter and a null one adds IS NULL. The part is always
        /// required, since its ID is read unconditionally.
        /// </summary>
        private DataObjects.ValueObjects.IValueRule p_GetAssignedValueRuleForAssemblyPartID(BaseObjects.Part oPart
            , BaseUnit oBaseUnit, Assembly oAssembly)
        {
            Logic.DataObjects.ValueObjects.IValueRule ovrResult = null;
            DataSet dsSqlResult;

            string getAssignedValueRuleSqlCmd
                = "SELECT " + "apid2vr_ValueRuleID" + " " +
                "FROM " + "" + Settings.AssemblyPartIDToValueRuleTableName + "" + " " +
                "WHERE " + "apid2vr_PartID" + " = " + oPart.ID + " ";

            // HelperRoutines.ObjectExists decides between equality and IS NULL. Passing null
            // therefore means "rows with no base unit", not "any base unit".
            if (HelperRoutines.ObjectExists(oBaseUnit))
            {
                getAssignedValueRuleSqlCmd += "AND " + "apid2vr_ShortDescID" + " = " + oBaseUnit.ID + " ";
            }
            else
            {
                getAssignedValueRuleSqlCmd += "AND " + "apid2vr_ShortDescID" + " IS NULL" + " ";
            }
            if (HelperRoutines.ObjectExists(oAssembly))
            {
                getAssignedValueRuleSqlCmd += "AND " + "apid2vr_AssemblyID" + " = " + oAssembly.ID + " ";

            }
            else
            {
                getAssignedValueRuleSqlCmd += "AND " + "apid2vr_AssemblyID" + " IS NULL" + " ";
            }
            //Execute the SQL command
            dsSqlResult = ExecuteSQLQuery(Settings.ConnectionString, getAssignedValueRuleSqlCmd);

            if (dsSqlResult.Tables.Count > 0 && dsSqlResult.Tables[0].Rows.Count > 0)
            { DataRow oRow = dsSqlResult.Tables[0].Rows[0];
                //Set the return value
                ovrResult = GetValueRule(oRow["apid2vr_ValueRuleID"].ToString());

                // The level mirrors which filters were equalities. With a base unit but no
                // assembly the rule gets BaseUnit_AssemblyPart. These are the same level values
                // the assembly-part lookups use, so the level alone does not show which of the two
                // tables supplied the rule.
                if (HelperRoutines.ObjectExists(oBaseUnit))
                {
                    if (HelperRoutines.ObjectExists(oAssembly))
                    { ovrResult.AssignmentLevel = AssignmentLevels.BaseUnit_Assembly_AssemblyPart; }
                    else
                    { ovrResult.AssignmentLevel = AssignmentLevels.BaseUnit_AssemblyPart; }

                }
                else if (HelperRoutines.ObjectExists(oAssembly))
                {
                    ovrResult.AssignmentLevel = AssignmentLevels.Assembly_AssemblyPart;
                }
                else
                {
                    ovrResult.AssignmentLevel = AssignmentLevels.AssemblyPart;
                }
            }
            return ovrResult;
        }
        #endregion Private Functions...
        /// <summary>
        /// Part-ID rule with neither base unit nor assembly, i.e. both columns NULL.
        /// </summary>
        public DataObjects.ValueObjects.IValueRule GetAssignedValueRuleForAssemblyPartID(BaseObjects.Part oPart)
        { return p_GetAssignedValueRuleForAssemblyPartID(oPart, null, null); }
        /// <summary>
        /// Part-ID rule scoped to one base unit with the assembly column NULL.
        /// </summary>
        public DataObjects.ValueObjects.IValueRule GetAssignedValueRuleForAssemblyPartID(BaseObjects.Part oPart
            , BaseUnit oBaseUnit)
        { return p_GetAssignedValueRuleForAssemblyPartID(oPart, oBaseUnit, null); }
        /// <summary>
        /// Part-ID rule scoped to one assembly with the base unit column NULL.
        /// </summary>
        public Logic.DataObjects.ValueObjects.IValueRule GetAssignedValueRuleForAssemblyPartID(BaseObjects.Part oPart,
            Assembly oAssembly)
        { return p_GetAssignedValueRuleForAssemblyPartID(oPart, null, oAssembly); }
        /// <summary>
        /// Part-ID rule where base unit and assembly must both match.
        /// </summary>
        public Logic.DataObjects.ValueObjects.IValueRule GetAssignedValueRuleForAssemblyPartID(BaseObjects.Part oPart
            , BaseUnit oBaseUnit, Assembly oAssembly)
        { return p_GetAssignedValueRuleForAssemblyPartID(oPart, oBaseUnit, oAssembly); }

        #region Private Functions...
        /// <summary>
        /// Shared builder for the part-instruction link table with three optional keys: base unit,
        /// assembly and part. Each key independently becomes an equality or IS NULL filter, which
        /// gives eight distinct scopes, and the level set below names exactly one of them.
        /// </summary>
        private DataObjects.ValueObjects.IValueRule p_GetAssignedValueRuleForPartInstruction(
            BaseObjects.Instruction oInstruction
            , BaseUnit oBaseUnit, Assembly oAssembly, BaseObjects.Part oPart)
        {
            Logic.DataObjects.ValueObjects.IValueRule ovrResult = null;
            DataSet dsSqlResult;

            string getAssignedValueRuleSqlCmd
                = "SELECT " + "pi2vr_ValueRuleID" + " " +
                "FROM " + "" + Settings.PartInstructionToValueRuleTableName + "" + " " +
                "WHERE " + "pi2vr_InstructionID" + " = " + oInstruction.ID + " ";

            if (HelperRoutines.ObjectExists(oBaseUnit))
            {
                getAssignedValueRuleSqlCmd += "AND " + "pi2vr_ShortDescID" + " = " + oBaseUnit.ID + " ";
            }
            else
            {
                getAssignedValueRuleSqlCmd += "AND " + "pi2vr_ShortDescID" + " IS NULL" + " ";
            }
            if (HelperRoutines.ObjectExists(oAssembly))
            {
                getAssignedValueRuleSqlCmd += "AND " + "pi2vr_AssemblyID" + " = " + oAssembly.ID + " ";

            }
            else
            {
                getAssignedValueRuleSqlCmd += "AND " + "pi2vr_AssemblyID" + " IS NULL" + " ";
            }
            // The part key is optional here as well, so a null part selects rows whose part column
            // is NULL rather than rows for any part.
            if (HelperRoutines.ObjectExists(oPart))
            {
                getAssignedValueRuleSqlCmd += "AND " + "pi2vr_PartID" + " = " + oPart.ID + " ";

            }
            else
            {
                getAssignedValueRuleSqlCmd += "AND " + "pi2vr_PartID" + " IS NULL" + " ";
            }
            //Execute the SQL command
            dsSqlResult = ExecuteSQLQuery(Settings.ConnectionString, getAssignedValueRuleSqlCmd);

            if (dsSqlResult.Tables.Count > 0 && dsSqlResult.Tables[0].Rows.Count > 0)
            { DataRow oRow = dsSqlResult.Tables[0].Rows[0];
                //Set the return value
                ovrResult = GetValueRule(oRow["pi2vr_ValueRuleID"].ToString());

                // Nested checks map the eight key combinations to levels. For example, a base unit
                // and a part with no assembly reach the else-if branch and give
                // BaseUnit_Part_PartInstruction, while all three null give plain PartInstruction.
                if (HelperRoutines.ObjectExists(oBaseUnit))
                {
                    if (HelperRoutines.ObjectExists(oAssembly))
                    {
                        if (HelperRoutines.ObjectExists(oPart))
                        { ovrResult.AssignmentLevel = AssignmentLevels.BaseUnit_Assembly_Part_PartInstruction; }
                        else
                        { ovrResult.AssignmentLevel = AssignmentLevels.BaseUnit_Assembly_PartInstruction; }

                    }
                    else if (HelperRoutines.ObjectExists(oPart))
                    {
                        ovrResult.AssignmentLevel = AssignmentLevels.BaseUnit_Part_PartInstruction;
                    }
                    else
                    {
                        ovrResult.AssignmentLevel = AssignmentLevels.BaseUnit_PartInstruction;
                    }
                }
                else if (HelperRoutines.ObjectExists(oAssembly))
                {
                    if (HelperRoutines.ObjectExists(oPart))
                    { ovrResult.AssignmentLevel = AssignmentLevels.Assembly_Part_PartInstruction; }
                    else
                    { ovrResult.AssignmentLevel = AssignmentLevels.Assembly_PartInstruction; }
                }
                else if (HelperRoutines.ObjectExists(oPart))
                {
                    ovrResult.AssignmentLevel = AssignmentLevels.Part_PartInstruction;
                }
                else
                {
                    ovrResult.AssignmentLevel = AssignmentLevels.PartInstruction;
                }

            }
            return ovrResult;
        }
        #endregion Private Functions...
        /// <summary>
        /// Instruction-only scope: base unit, assembly and part columns must all be NULL. The
        /// overloads that follow pass null for each omitted key in the same way.
        /// </summary>
        public DataObjects.ValueObjects.IValueRule GetAssignedValueRuleForPartInstruction(Instruction oInstruction)
        { return p_GetAssignedValueRuleForPartInstruction(oInstruction, null, null, null); }
        /// <summary>
        /// Base-unit scope; the assembly and part columns must be NULL.
        /// </summary>
        public DataObjects.ValueObjects.IValueRule GetAssignedValueRuleForPartInstruction(Instruction oInstruction
            , BaseUnit oBaseUnit)
        { return p_GetAssignedValueRuleForPartInstruction(oInstruction, oBaseUnit, null, null); }
        /// <summary>
        /// Assembly scope; the base unit and part columns must be NULL.
        /// </summary>
        public DataObjects.ValueObjects.IValueRule GetAssignedValueRuleForPartInstruction(Instruction oInstruction,
            Assembly oAssembly)
        { return p_GetAssignedValueRuleForPartInstruction(oInstruction, null, oAssembly, null); }
        /// <summary>
        /// Part scope; the base unit and assembly columns must be NULL.
        /// </summary>
        public DataObjects.ValueObjects.IValueRule GetAssignedValueRuleForPartInstruction(Instruction oInstruction
            , BaseObjects.Part oPart)
        { return p_GetAssignedValueRuleForPartInstruction(oInstruction, null, null, oPart); }
        /// <summary>
        /// Base unit and assembly must match while the part column is NULL.
        /// </summary>
        public DataObjects.ValueObjects.IValueRule GetAssignedValueRuleForPartInstruction(Instruction oInstruction
            , BaseUnit oBaseUnit, Assembly oAssembly)
        { return p_GetAssignedValueRuleForPartInstruction(oInstruction, oBaseUnit, oAssembly, null); }
        /// <summary>
        /// Base unit and part must match while the assembly column is NULL.
        /// </summary>
        public DataObjects.ValueObjects.IValueRule GetAssignedValueRuleForPartInstruction(Instruction oInstruction
            , BaseUnit oBaseUnit, BaseObjects.Part oPart)
        { return p_GetAssignedValueRuleForPartInstruction(oInstruction, oBaseUnit, null, oPart); }
        /// <summary>
        /// Assembly and part must match while the base unit column is NULL.
        /// </summary>
        public DataObjects.ValueObjects.IValueRule GetAssignedValueRuleForPartInstruction(Instruction oInstruction
            , Assembly oAssembly, BaseObjects.Part oPart)
        { return p_GetAssignedValueRuleForPartInstruction(oInstruction, null, oAssembly, oPart); }
        /// <summary>
        /// All three keys must match, the narrowest part-instruction scope.
        /// </summary>
        public DataObjects.ValueObjects.IValueRule GetAssignedValueRuleForPartInstruction(Instruction oInstruction
            , BaseUnit oBaseUnit, Assembly oAssembly, BaseObjects.Part oPart)
        { return p_GetAssignedValueRuleForPartInstruction(oInstruction, oBaseUnit, oAssembly, oPart); }
        #endregion GetAssignedValueRules...

        /// <summary>
        /// Builds its own connection, command and adapter from oSettings instead of using
        /// ExecuteSQLQuery. The adapter's Fill opens the closed connection and closes it again
        /// afterwards. An empty table yields an empty list rather than null.
        /// </summary>
        public BindingList<UnitOfMeasure> GetAllUnitOfMeasure()
        {
            BindingList<UnitOfMeasure> olResult = new BindingList<UnitOfMeasure>();

            string getAllUnitOfMeasureSql
                = "SELECT " + "ID, Measurement, MeasureType, Description, UOMType" + " " +
                "FROM " + "BOM_UnitOfMeasure" + " " +
                "ORDER BY " + "Measurement";

            SqlCommand cmdSql;
            SqlDataAdapter sqlAdapter;
            SqlConnection cnnSql = new SqlConnection(this.oSettings.ConnectionString);

            cmdSql = new SqlCommand(getAllUnitOfMeasureSql, cnnSql);
            cmdSql.CommandType = CommandType.Text;
            sqlAdapter = new SqlDataAdapter(cmdSql);
            DataSet dsSQLResult = new DataSet();
            // The result table is named after the source table. Only the first table is read
            // below.
            sqlAdapter.Fill(dsSQLResult, "BOM_UnitOfMeasure");

            if (dsSQLResult.Tables != null && dsSQLResult.Tables.Count > 0
                && dsSQLResult.Tables[0].Rows != null
                && dsSQLResult.Tables[0].Rows.Count > 0)
            {
                int iID;
                int iMeasureType;
                int iUOMType;
                string sMeasurement;
                string sDescription;

                foreach (DataRow row in dsSQLResult.Tables[0].Rows)
                {
                    // TryParse sets its out value to 0 when parsing fails, so a NULL or
                    // non-numeric ID, MeasureType or UOMType becomes 0 rather than raising an
                    // error.
                    int.TryParse(row["ID"].ToString(), out iID);
                    int.TryParse(row["MeasureType"].ToString(), out iMeasureType);
                    int.TryParse(row["UOMType"].ToString(), out iUOMType);
                    // A NULL text column comes through ToString as an empty string, not null.
                    sMeasurement = row["Measurement"].ToString();
                    sDescription = row["Description"].ToString();

                    // One UnitOfMeasure is built per row, with constructor arguments in the order
                    // ID, measurement, measure type, description, UOM type.
                    olResult.Add(new UnitOfMeasure(iID, sMeasurement, iMeasureType, sDescription, iUOMType));
                }
            }

            return olResult;
        }
        #region GetAssignedValueRules...
        /// <summary>
        /// Gets the assigned value rules for the assembly instructions, assembly parts and part instructions of the BaseUnit.
        /// </summary>
        public void GetAssignedValueRules(BaseUnit SourceBaseUnits)
        {
            // Four queries, each joining BOM_ShortDescID to one link table and filtered to this
            // base unit's ID. Because the join is an inner equality on the ShortDescID column,
            // rows whose ShortDescID is NULL never appear. The array order matters: the loops
            // below read result tables 0 to 3 by position in this order.
            string[] sTableNames
                = new string[]{
                "SELECT " + "sd_ID, ai2vr_ShortDescID, ai2vr_AssemblyID, ai2vr_InstructionID, ai2vr_ValueRuleID" + " " +
                "FROM " + "" + "BOM_ShortDescID" + "" + " " +
                "INNER JOIN " + "BOM_AssemblyInstructionToValueRule" + " " +
                "ON (" + "ai2vr_ShortDescID" + " = " + "sd_ID" + ") " +
                "WHERE " + "sd_ID" + " = " + SourceBaseUnits.ID + "",
                "SELECT " + "sd_ID, ap2vr_ShortDescID, ap2vr_AssemblyID, ap2vr_PartID, ap2vr_ValueRuleID" + " " +
                "FROM " + "" + "BOM_ShortDescID" + "" + " " +
                "INNER JOIN " + "BOM_AssemblyPartToValueRule" + " " +
                "ON (" + "ap2vr_ShortDescID" + " = " + "sd_ID" + ") " +
                "WHERE " + "sd_ID" + " = " + SourceBaseUnits.ID + "",
                "SELECT " + "sd_ID, apid2vr_ShortDescID, apid2vr_AssemblyID, apid2vr_PartID, apid2vr_ValueRuleID" + " " +
                "FROM " + "" + "BOM_ShortDescID" + "" + " " +
                "INNER JOIN " + "BOM_AssemblyPartIDToValueRule" + " " +
                "ON (" + "apid2vr_ShortDescID" + " = " + "sd_ID" + ") " +
                "WHERE " + "sd_ID" + " = " + SourceBaseUnits.ID + "",
                "SELECT " + "sd_ID, pi2vr_ShortDescID, pi2vr_AssemblyID, pi2vr_PartID, pi2vr_InstructionID, pi2vr_ValueRuleID" + " " +
                "FROM " + "" + "BOM_ShortDescID" + "" + " " +
                "INNER JOIN " + "BOM_PartInstructionToValueRule" + " " +
                "ON (" + "pi2vr_ShortDescID" + " = " + "sd_ID" + ") " +
                "WHERE " + "sd_ID" + " = " + SourceBaseUnits.ID + ""};

            // Names for the four result tables, given in the same order as the queries above.
            string[] sOutputTableNames
                = new string[]{oSettings.AssemblyInstructionToValueRuleTableName,
                oSettings.AssemblyPartToValueRuleTableName, oSettings.AssemblyPartIDToValueRuleTableName
                , oSettings.PartInstructionToValueRuleTableName};

            DataSet dsSQLResult = new DataSet();
            // The batch overload runs all four queries in one call. The code below assumes the
            // returned tables keep the query order, with assembly instructions at 0, assembly
            // parts at 1, part IDs at 2 and part instructions at 3.
            dsSQLResult = ExecuteSQLQuery(oSettings.ConnectionString, sTableNames, sOutputTableNames);

            //We are looking through all the assemblies (with instructions and parts) and part instructions for the base unit
            InstructionList olAssemblyInstructions = new InstructionList();
            PartList olAssemblyParts = new PartList();
            InstructionList olPartInstructions = new InstructionList();


            foreach (Assembly assembly in SourceBaseUnits.AssignedAssemblies)
            {
                //we are looking through each assembly instructions 
                foreach (Instruction instruction in assembly.AssignedInstructions)
                {
                    olAssemblyInstructions.Add(instruction);
                }
                //Looking through each parts in an assembly
                foreach (Part part in assembly.AssignedParts)
                {
                    olAssemblyParts.Add(part);
                    //Looking through each instruction of a part
                    foreach (Instruction instruction in part.AssignedInstructions)
                    {
                        olPartInstructions.Add(instruction);
                    }
                }
            }


            //Now we assign the assembly instruction value rule
            foreach (Instruction instruction in olAssemblyInstructions)
            {
                // Rows are matched on instruction ID only, not on assembly. If an instruction has
                // rows for several assemblies, the first row Select returns wins because of the
                // break below. An instruction with no row keeps whatever rule it already had.
                DataRow[] rows = dsSQLResult.Tables[0].Select("ai2vr_InstructionID = " + instruction.ID);
                foreach (DataRow dr in rows)
                {
                    instruction.AssignedValueRule = GetValueRule(dr["ai2vr_ValueRuleID"].ToString());
                    break;
                }
            }
            //Alright we've retrieved the value rules for the assembly instructions now, now we do the same thing for the assembly part
            foreach (Part part in olAssemblyParts)
            {
                // The part's general rule comes from table 1.
                DataRow[] rows = dsSQLResult.Tables[1].Select("ap2vr_PartID = " + part.ID);
                foreach (DataRow dr in rows)
                {
                    part.AssignedValueRule = GetValueRule(dr["ap2vr_ValueRuleID"].ToString());
                    break;
                }
                // The part's ID rule comes from table 2 and goes to the separate
                // AssignedIDValueRule property. Again only the first matching row is applied.
                rows = dsSQLResult.Tables[2].Select("apid2vr_PartID = " + part.ID);
                foreach (DataRow dr in rows)
                {
                    part.AssignedIDValueRule = GetValueRule(dr["apid2vr_ValueRuleID"].ToString());
                    break;
                }
            }

            //Now for the part instructions 
            foreach (DataRow dr in dsSQLResult.Tables[3].Rows)
            {
                if (olPartInstructions.Contains(dr["pi2vr_InstructionID"].ToString()))
                {
                    ((Instruction)olPartInstructions[dr["pi2vr_InstructionID"].ToString()]).AssignedValueRule
                          = GetValueRule(dr["pi2vr_ValueRuleID"].ToString());
                }
            }

            // The second pass over the same table runs after the row pass. It sets each part
            // instruction to the rule of the first row Select returns for its ID, and that rule is
            // the one left in place.
            foreach (Instruction instruction in olPartInstructions)
            {
                DataRow[] rows = dsSQLResult.Tables[3].Select("pi2vr_InstructionID = " + instruction.ID);
                foreach (DataRow dr in rows)
                {
                    instruction.AssignedValueRule = GetValueRule(dr["pi2vr_ValueRuleID"].ToString());
                    break;
                }
            }
        }
        #endregion GetAssignedValueRules...

        #region GetAssemblyToInstructionValueAssignmentComments...
        /// <summary>
        /// Reads the comment text stored with an assembly-instruction assignment, using the same
        /// equality-or-IS NULL filtering as the rule builders. The result is an empty string when
        /// no row matches.
        /// </summary>
        private string p_GetAssemblyInstructionToValueAssignmentComments(
            BaseObjects.Instruction oInstruction,
            BaseUnit oBaseUnit, Assembly oAssembly)
        {
            string sResult = "";
            DataSet dsSqlResult;

            // SELECT * brings back the whole link row, but only the ai2vr_AssignmentComments
            // column is read. As in the rule lookups, only the first returned row counts.
            string getAssignmentSqlCmd
                = "SELECT " + "*" + " " +
                "FROM " + "" + Settings.AssemblyInstructionToValueRuleTableName + "" + " " +
                "WHERE " + "ai2vr_InstructionID" + " = " + oInstruction.ID + " ";

            if (HelperRoutines.ObjectExists(oBaseUnit))
            {
                getAssignmentSqlCmd += "AND " + "ai2vr_ShortDescID" + " = " + oBaseUnit.ID + " ";
            }
            else
            {
                getAssignmentSqlCmd += "AND " + "ai2vr_ShortDescID" + " IS NULL" + " ";
            }
            if (HelperRoutines.ObjectExists(oAssembly))
            {
                getAssignmentSqlCmd += "AND " + "ai2vr_AssemblyID" + " = " + oAssembly.ID + " ";

            }
            else
            {
                getAssignmentSqlCmd += "AND " + "ai2vr_AssemblyID" + " IS NULL" + " ";
            }
            //Execute the SQL command
            dsSqlResult = ExecuteSQLQuery(Settings.ConnectionString, getAssignmentSqlCmd);

            if (dsSqlResult.Tables.Count > 0 && dsSqlResult.Tables[0].Rows.Count > 0)
            { DataRow oRow = dsSqlResult.Tables[0].Rows[0];
                //Set the return value
                sResult = oRow["ai2vr_AssignmentComments"].ToString();

            }
            return sResult;
        }
        /// <summary>
        /// Comments for the instruction-wide assignment, where both base unit and assembly are
        /// NULL.
        /// </summary>
        public string GetAssemblyInstructionToValueAssignmentComments(Instruction oInstruction)
        { return p_GetAssemblyInstructionToValueAssignmentComments(oInstruction, null, null); }
        /// <summary>
        /// Comments for the base-unit scope with the assembly column NULL.
        /// </summary>
        public string GetAssemblyInstructionToValueAssignmentComments(Instruction oInstruction
                , BaseUnit oBaseUnit)
        { return p_GetAssemblyInstructionToValueAssignmentComments(oInstruction, oBaseUnit, null); }
        /// <summary>
        /// Comments for the assembly scope with the base unit column NULL.
        /// </summary>
        public string GetAssemblyInstructionToValueAssignmentComments(Instruction oInstruction
                , Assembly oAssembly)
        { return p_GetAssemblyInstructionToValueAssignmentComments(oInstruction, null, oAssembly); }
        /// <summary>
        /// Comments for the scope where both base unit and assembly must match.
        /// </summary>
        public string GetAssemblyInstructionToValueAssignmentComments(Instruction oInstruction
                , BaseUnit oBaseUnit,  Assembly oAssembly)
        { return p_GetAssemblyInstructionToValueAssignmentComments(oInstruction, oBaseUnit, oAssembly); }



        #region Private Functions...
        /// <summary>
        /// Part counterpart of the instruction comment lookup, reading ap2vr_AssignmentComments
        /// from the assembly-part link table. It also returns an empty string when nothing matches.
        /// </summary>
        private string p_GetAssemblyPartToValueAssignmentComments(BaseObjects.Part oPart
            , BaseUnit oBaseUnit, Assembly oAssembly)
        {
            string sResult = "";
            DataSet dsSqlResult;

            string getAssignmentSqlCmd
                = "SELECT " + "*" + " " +
                "FROM " + "" + Settings.AssemblyPartToValueRuleTableName + "" + " " +
                "WHERE " + "ap2vr_PartID" + " = " + oPart.ID + " ";

            // A present base unit becomes an equality filter and a null one becomes IS NULL, which
            // matches how the assembly-part rule lookups choose their rows.
            if (HelperRoutines.ObjectExists(oBaseUnit))
            {
                getAssignmentSqlCmd += "AND " + "ap2vr_ShortDescID" + " = " + oBaseUnit.ID + " ";
            }
            else
            {
                getAssignmentSqlCmd += "AND " + "ap2vr_ShortDescID" + " IS NULL" + " ";
            }
            if (HelperRoutines.ObjectExists(oAssembly))
            {
                getAssignmentSqlCmd += "AND " + "ap2vr_AssemblyID" + " = " + oAssembly.ID + " ";

            }
            else
            {
                getAssignmentSqlCmd += "AND " + "ap2vr_AssemblyID" + " IS NULL" + " ";
            }
            //Execute the SQL command
            dsSqlResult = ExecuteSQLQuery(Settings.ConnectionString, getAssignmentSqlCmd);

            if (dsSqlResult.Tables.Count > 0 && dsSqlResult.Tables[0].Rows.Count > 0)
            { DataRow oRow = dsSqlResult.Tables[0].Rows[0];
                //Set the return value
                sResult = oRow["ap2vr_AssignmentComments"].ToString();

            }
            return sResult;
        }
        #endregion Private Functions...
        /// <summary>
        /// Comments for the part-wide assignment, where both base unit and assembly are NULL.
        /// </summary>
        public string GetAssemblyPartToValueAssignmentComments(BaseObjects.Part oPart)
        { return p_GetAssemblyPartToValueAssignmentComments(oPart, null, null);}
        /// <summary>
        /// Comments for one base unit's assignment of this part, with the assembly column NULL.
        /// </summary>
        public string GetAssemblyPartToValueAssignmentComments(BaseObjects.Part oPart
            , BaseUnit oBaseUnit)
        { return p_GetAssemblyPartToValueAssignmentComments(oPart, oBaseUnit, null); }
        /// <summary>
        /// Comments for one assembly's assignment of this part, with the base unit column NULL.
        /// </summary>
        public string GetAssemblyPartToValueAssignmentComments(BaseObjects.Part oPart
             , Assembly oAssembly)
        { return p_GetAssemblyPartToValueAssignmentComments(oPart, null, oAssembly); }
        #endregion GetAssemblyToInstructionValueAssignmentComments...
    }
}
