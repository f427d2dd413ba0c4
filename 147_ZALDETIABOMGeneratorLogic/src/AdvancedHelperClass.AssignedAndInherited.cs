/*
 * Reads from the BOM database which assemblies, parts, instructions and routing codes are linked
 * to base units (rows of BOM_ShortDescID). Each list is filled by calling GetPart, GetAssembly,
 * GetInstruction or GetRoutingCode once for each ID a query returns. The Range methods query link
 * rows for a set of base units and assemblies. They mark each item Assigned when its row count
 * equals the number of selected combinations, and PartialyAssigned otherwise. The inherited
 * methods share GetInheritedBaseUnitsQuery, which treats a NULL attribute column as a wildcard,
 * and embed it as an IN subquery so that items linked to more general base units are returned and
 * flagged Inherited. Queries run through ExecuteSQLQuery with the configured connection string, or
 * through ExecuteParameterizedQuery for the two lookups that take nullable ID strings.
 */
#region Using Directives

using System;
using System.Data;
using System.Data.SqlClient;
using System.Windows.Forms;

using Microsoft.Win32;
using ZALDETIA.BOMGenerator.Logic.DataObjects;
using ZALDETIA.BOMGenerator.Logic.BaseObjects;
using ZALDETIA.BOMGenerator.Logic.DataObjects.ValueObjects;

#endregion

namespace ZALDETIA.BOMGenerator.Logic
{
    public partial class AdvancedHelperClass
    {
        // Get Methods
        //------------------------------------------------------------------------------------------------
        public PartList GetAssignedAssemblyParts(string ShortDescription, string AssemblyID)
        {
            // Collects the part for every link row that matches the given short description and
            // assembly. A link row whose short-description or assembly column is NULL matches any
            // value, so general links come back together with specific ones.
            PartList parts = new PartList();
            Part oPart;

            // A null argument is sent as DBNull. Under SQL's default null rules, "= NULL" is never
            // true, so a null argument matches only rows whose column is NULL. For example, a null
            // AssemblyID returns only links with sd2ap_AssemblyID IS NULL.
            DataSet ds = ExecuteParameterizedQuery(oSettings.ConnectionString, "SELECT sd2ap_PartID FROM " +
                oSettings.ShortDescriptionToAssemblyPartTableName + " WHERE (sd2ap_ShortDescID = @ShortDescID" +
                " OR sd2ap_ShortDescID IS NULL) AND (sd2ap_AssemblyID = @AssemblyID OR sd2ap_AssemblyID IS NULL);",
                new SqlParameter("@ShortDescID", (object)ShortDescription ?? DBNull.Value),
                new SqlParameter("@AssemblyID", (object)AssemblyID ?? DBNull.Value));

            // The record check comes before the Tables[0] access; when nothing matches, an empty
            // list is returned.
            if (HelperRoutines.DataSetHasRecords(ds))
            {
                DataRow[] rows;
                // Select() with no filter returns every row of the table as an array.
                rows = ds.Tables[0].Select();

                // There is one GetPart call per row and no de-duplication, so a part linked both
                // generally and specifically can appear twice.
                foreach (DataRow row in rows)
                {
                    oPart = GetPart(row["sd2ap_PartID"].ToString());
                    parts.Add(oPart);
                }
            }

            return parts;
        }

        public InstructionList GetAssignedAssemblyPartInstructions(string ShortDescription, string AssemblyID, string PartID)
        {
            // Uses the same wildcard matching as GetAssignedAssemblyParts, with PartID as a third
            // key. A NULL column in any of the three keys matches every value.
            InstructionList instructions = new InstructionList();
            Instruction oInstruction;

            DataSet ds = ExecuteParameterizedQuery(oSettings.ConnectionString, "SELECT sd2pi_InstructionID FROM " +
                oSettings.ShortDescriptionToPartInstructionTableName + " WHERE (sd2pi_ShortDescID = @ShortDescID" +
                " OR sd2pi_ShortDescID IS NULL) AND (sd2pi_AssemblyID = @AssemblyID OR sd2pi_AssemblyID IS NULL) AND " +
                "(sd2pi_PartID = @PartID OR sd2pi_PartID IS NULL);",
                new SqlParameter("@ShortDescID", (object)ShortDescription ?? DBNull.Value),
                new SqlParameter("@AssemblyID", (object)AssemblyID ?? DBNull.Value),
                new SqlParameter("@PartID", (object)PartID ?? DBNull.Value));

            if (HelperRoutines.DataSetHasRecords(ds))
            {
                DataRow[] rows;
                rows = ds.Tables[0].Select();

                foreach (DataRow row in rows)
                {
                    // Every row triggers a separate GetInstruction lookup before the
                    // classification test.
                    oInstruction = GetInstruction(row["sd2pi_InstructionID"].ToString());
                    // Only instructions classified "Part" or "Both" are kept. An instruction with
                    // any other classification is dropped, even when a link row names it.
                    if (oInstruction.Clasification == "Part" ||
                        oInstruction.Clasification == "Both")
                        instructions.Add(oInstruction);
                }
            }

            return instructions;
        }

        public AssemblyList GetAssignedAssembliesRange(BaseUnitList SourceBaseUnits)
        {
            // refList is the returned list, holding each assembly once with its status.
            // assignedList holds one entry per returned row, so its per-ID counts show how many
            // selected base units link to each assembly.
            AssemblyList refList = new AssemblyList();
            AssemblyList assignedList = new AssemblyList();
            string sqlQuery = "";

            // An empty selection returns at once. Otherwise the " WHERE " appended below would
            // have nothing after it.
            if (SourceBaseUnits.Count <= 0)
                return refList;

            // The filter on sd2asm_ShortDescID removes any rows the outer joins produce without a
            // link. Each remaining row is one link from a selected base unit to an assembly.
            sqlQuery = "SELECT asm_ID FROM BOM_ShortDescID FULL OUTER JOIN BOM_ShortDescToAssembly ON " +
                "(sd2asm_ShortDescID = sd_ID) " +
                "FULL OUTER JOIN BOM_Assemblies ON (asm_ID = sd2asm_AssemblyID)";

            sqlQuery = sqlQuery + " WHERE ";
            // After the early return this test always passes, so the WHERE clause always receives
            // the IN list.
            if (SourceBaseUnits.Count > 0)
            {
                sqlQuery = sqlQuery + "sd2asm_ShortDescID IN(";
                bool isFirst = true;
                // IDs are written straight into the IN list, separated by commas. For base units
                // 4, 7 and 9 the clause reads sd2asm_ShortDescID IN(4, 7, 9).
                foreach (BaseUnit oBaseUnit in SourceBaseUnits)
                {
                    if (!isFirst)
                        sqlQuery = sqlQuery + ", ";
                    sqlQuery = sqlQuery + oBaseUnit.ID;
                    isFirst = false;
                }

                sqlQuery = sqlQuery + ")";
            }

            DataSet ds = ExecuteSQLQuery(oSettings.ConnectionString, sqlQuery);

            if (HelperRoutines.DataSetHasRecords(ds))
            {
                // Each row adds one GetAssembly result, so an assembly linked to three selected
                // base units is present three times in assignedList.
                foreach (DataRow row in ds.Tables[0].Rows)
                    assignedList.Add(GetAssembly(row["asm_ID"].ToString()));

                // Suppose three base units are selected. An assembly returned in three rows is
                // linked to all of them and becomes Assigned; one returned in two rows becomes
                // PartialyAssigned. The status is set on the object from GetUniqueList, and that
                // same object goes into refList.
                foreach (Assembly oAssembly in assignedList.GetUniqueList())
                {
                    if (assignedList.GetInstanceCount(oAssembly.ID) == SourceBaseUnits.Count)
                        oAssembly.AssignedStatus = BaseObjects.AssignedStates.Assigned;
                    else
                        oAssembly.AssignedStatus = BaseObjects.AssignedStates.PartialyAssigned;
                    refList.Add(oAssembly);
                }
            }
            return refList;
        }

        public InstructionList GetAssignedAssemblyInstructionsRange(BaseUnitList SourceBaseUnits, AssemblyList SourceAssemblies)
        {
            // refList receives each instruction once with its status, while assignedList keeps one
            // entry per row for counting.
            InstructionList refList = new InstructionList();
            InstructionList assignedList = new InstructionList();
            string sqlQuery = "";

            // Both lists must be non-empty. The expected count below is their product, and the AND
            // clause for assemblies assumes the base-unit clause came first.
            if (SourceBaseUnits.Count <= 0 || SourceAssemblies.Count <= 0)
                return refList;

            // An instruction link is joined only where its base unit and assembly also form a row
            // in BOM_ShortDescToAssembly. Each surviving row is one instruction linked to one base
            // unit and assembly pair.
            sqlQuery = "SELECT inst_ID FROM BOM_ShortDescID " +
                "FULL OUTER JOIN BOM_ShortDescToAssembly ON (sd2asm_ShortDescID = sd_ID) " +
                "FULL OUTER JOIN BOM_ShortDescToAssemblyInstruction ON (sd2ai_ShortDescID = sd_ID AND sd2ai_AssemblyID = sd2asm_AssemblyID) " +
                "FULL OUTER JOIN BOM_Instructions ON (inst_ID = sd2ai_InstructionID)";

            sqlQuery = sqlQuery + " WHERE ";
            if (SourceBaseUnits.Count > 0)
            {
                sqlQuery = sqlQuery + "sd2ai_ShortDescID IN(";
                bool isFirst = true;
                foreach (BaseUnit oBaseUnit in SourceBaseUnits)
                {
                    if (!isFirst)
                        sqlQuery = sqlQuery + ", ";
                    sqlQuery = sqlQuery + oBaseUnit.ID;
                    isFirst = false;
                }

                sqlQuery = sqlQuery + ")";
            }
            // Always true after the guard. It appends the assembly IN list with a leading AND,
            // giving for example "sd2ai_ShortDescID IN(4, 7) AND sd2ai_AssemblyID IN(12)".
            if (SourceAssemblies.Count > 0)
            {
                sqlQuery = sqlQuery + " AND sd2ai_AssemblyID IN(";
                bool isFirst = true;
                foreach (Assembly oAssembly in SourceAssemblies)
                {
                    if (!isFirst)
                        sqlQuery = sqlQuery + ", ";
                    sqlQuery = sqlQuery + oAssembly.ID;
                    isFirst = false;
                }

                sqlQuery = sqlQuery + ")";
            }

            DataSet ds = ExecuteSQLQuery(oSettings.ConnectionString, sqlQuery);

            if (HelperRoutines.DataSetHasRecords(ds))
            {
                foreach (DataRow row in ds.Tables[0].Rows)
                    assignedList.Add(GetInstruction(row["inst_ID"].ToString()));

                foreach (Instruction oInstruction in assignedList.GetUniqueList())
                {
                    // Full assignment means one link for every base unit and assembly pair. With 2
                    // base units and 3 assemblies, an instruction needs 6 rows to be Assigned; 5
                    // rows leave it PartialyAssigned.
                    if (assignedList.GetInstanceCount(oInstruction.ID) == SourceBaseUnits.Count * SourceAssemblies.Count)
                        oInstruction.AssignedStatus = BaseObjects.AssignedStates.Assigned;
                    else
                        oInstruction.AssignedStatus = BaseObjects.AssignedStates.PartialyAssigned;
                    refList.Add(oInstruction);
                }
            }
            return refList;

        }

        public PartList GetAssignedAssemblyPartsRange(BaseUnitList SourceBaseUnits, AssemblyList SourceAssemblies)
        {
            // Follows the same two-list pattern as the instruction range: one entry per row for
            // counting, and one per part for the result.
            PartList refList = new PartList();
            PartList assignedList = new PartList();
            string sqlQuery = "";

            if (SourceBaseUnits.Count <= 0 || SourceAssemblies.Count <= 0)
                return refList;

            // A part link counts only where its base unit and assembly are also linked in
            // BOM_ShortDescToAssembly. The WHERE clause then keeps the selected base units and
            // assemblies.
            sqlQuery = "SELECT prt_ID FROM BOM_ShortDescID " +
                "FULL OUTER JOIN BOM_ShortDescToAssembly ON (sd2asm_ShortDescID = sd_ID) " +
                "FULL OUTER JOIN BOM_ShortDescToAssemblyPart ON (sd2ap_ShortDescID = sd_ID AND sd2ap_AssemblyID = sd2asm_AssemblyID) " +
                "FULL OUTER JOIN BOM_Parts ON (prt_ID = sd2ap_PartID)";

            sqlQuery = sqlQuery + " WHERE ";
            if (SourceBaseUnits.Count > 0)
            {
                sqlQuery = sqlQuery + "sd2ap_ShortDescID IN(";
                bool isFirst = true;
                foreach (BaseUnit oBaseUnit in SourceBaseUnits)
                {
                    if (!isFirst)
                        sqlQuery = sqlQuery + ", ";
                    sqlQuery = sqlQuery + oBaseUnit.ID;
                    isFirst = false;
                }

                sqlQuery = sqlQuery + ")";
            }
            if (SourceAssemblies.Count > 0)
            {
                sqlQuery = sqlQuery + " AND sd2ap_AssemblyID IN(";
                bool isFirst = true;
                foreach (Assembly oAssembly in SourceAssemblies)
                {
                    if (!isFirst)
                        sqlQuery = sqlQuery + ", ";
                    sqlQuery = sqlQuery + oAssembly.ID;
                    isFirst = false;
                }

                sqlQuery = sqlQuery + ")";
            }

            DataSet ds = ExecuteSQLQuery(oSettings.ConnectionString, sqlQuery);

            if (HelperRoutines.DataSetHasRecords(ds))
            {
                foreach (DataRow row in ds.Tables[0].Rows)
                    assignedList.Add(GetPart(row["prt_ID"].ToString()));

                foreach (Part oPart in assignedList.GetUniqueList())
                {
                    // The expected row count is the number of base unit and assembly pairs. For
                    // example, 2 base units by 2 assemblies means a part needs 4 rows to be
                    // Assigned.
                    if (assignedList.GetInstanceCount(oPart.ID) == SourceBaseUnits.Count * SourceAssemblies.Count)
                        oPart.AssignedStatus = BaseObjects.AssignedStates.Assigned;
                    else
                        oPart.AssignedStatus = BaseObjects.AssignedStates.PartialyAssigned;
                    refList.Add(oPart);
                }
            }
            return refList;
        }

        public InstructionList GetAssignedAssemblyPartInstructionsRange(BaseUnitList SourceBaseUnits, AssemblyList SourceAssemblies, PartList SourceParts)
        {
            // Counts instruction rows across base units, assemblies and parts, so an instruction
            // is Assigned only if it is linked for every selected triple.
            InstructionList refList = new InstructionList();
            InstructionList assignedList = new InstructionList();
            string sqlQuery = "";

            // Only base units and assemblies are checked here. With an empty SourceParts, no part
            // filter is added below and the expected count becomes zero, so every instruction
            // found is marked PartialyAssigned.
            if (SourceBaseUnits.Count <= 0 || SourceAssemblies.Count <= 0)
                return refList;

            // The joins chain base unit to assembly link, then to the part link for that pair,
            // then to the instruction link for that base unit, assembly and part.
            sqlQuery = "SELECT inst_ID FROM BOM_ShortDescID " +
                "FULL OUTER JOIN BOM_ShortDescToAssembly ON (sd2asm_ShortDescID = sd_ID) " +
                "FULL OUTER JOIN BOM_ShortDescToAssemblyPart ON (sd2ap_ShortDescID = sd_ID AND sd2ap_AssemblyID = sd2asm_AssemblyID) " +
                "FULL OUTER JOIN BOM_ShortDescToPartInstruction ON (sd2pi_ShortDescID = sd_ID AND sd2pi_AssemblyID = sd2asm_AssemblyID " +
                    "AND sd2pi_PartID = sd2ap_PartID) " +
                "FULL OUTER JOIN BOM_Instructions ON (inst_ID = sd2pi_InstructionID)";

            sqlQuery = sqlQuery + " WHERE ";
            if (SourceBaseUnits.Count > 0)
            {
                sqlQuery = sqlQuery + "sd2pi_ShortDescID IN(";
                bool isFirst = true;
                foreach (BaseUnit oBaseUnit in SourceBaseUnits)
                {
                    if (!isFirst)
                        sqlQuery = sqlQuery + ", ";
                    sqlQuery = sqlQuery + oBaseUnit.ID;
                    isFirst = false;
                }

                sqlQuery = sqlQuery + ")";
            }
            if (SourceAssemblies.Count > 0)
            {
                sqlQuery = sqlQuery + " AND sd2pi_AssemblyID IN(";
                bool isFirst = true;
                foreach (Assembly oAssembly in SourceAssemblies)
                {
                    if (!isFirst)
                        sqlQuery = sqlQuery + ", ";
                    sqlQuery = sqlQuery + oAssembly.ID;
                    isFirst = false;
                }

                sqlQuery = sqlQuery + ")";
            }
            // The part filter is added only when parts were supplied. Without it, instructions for
            // any part of the selected assemblies are counted.
            if (SourceParts.Count > 0)
            {
                sqlQuery = sqlQuery + " AND sd2pi_PartID IN(";
                bool isFirst = true;
                foreach (Part oPart in SourceParts)
                {
                    if (!isFirst)
                        sqlQuery = sqlQuery + ", ";
                    sqlQuery = sqlQuery + oPart.ID;
                    isFirst = false;
                }

                sqlQuery = sqlQuery + ")";
            }

            DataSet ds = ExecuteSQLQuery(oSettings.ConnectionString, sqlQuery);

            if (HelperRoutines.DataSetHasRecords(ds))
            {
                foreach (DataRow row in ds.Tables[0].Rows)
                    assignedList.Add(GetInstruction(row["inst_ID"].ToString()));

                foreach (Instruction oInstruction in assignedList.GetUniqueList())
                {
                    // One row is expected per base unit, assembly and part triple. For example, 2
                    // × 1 × 3 = 6 rows are needed for Assigned.
                    if (assignedList.GetInstanceCount(oInstruction.ID) == SourceBaseUnits.Count * SourceAssemblies.Count * SourceParts.Count)
                        oInstruction.AssignedStatus = BaseObjects.AssignedStates.Assigned;
                    else
                        oInstruction.AssignedStatus = BaseObjects.AssignedStates.PartialyAssigned;
                    refList.Add(oInstruction);
                }
            }
            return refList;
        }

        public RoutingCodeList GetAssignedRoutingCodesRange(BaseUnitList SourceBaseUnits, AssemblyList SourceAssemblies)
        {
            RoutingCodeList refList = new RoutingCodeList();
            RoutingCodeList assignedList = new RoutingCodeList();
            string sqlQuery = "";

            // Same guard as the other range methods, because the expected count below multiplies
            // both list sizes.
            if (SourceBaseUnits.Count <= 0 || SourceAssemblies.Count <= 0)
                return refList;

            // Routing-code links carry their own base-unit and assembly columns. The query
            // therefore joins BOM_AssemblyToRoutingCode directly to the base-unit table and
            // filters on its sd2rc columns, without going through BOM_ShortDescToAssembly.
            sqlQuery = "SELECT rc_ID FROM BOM_ShortDescID " +
                "FULL OUTER JOIN BOM_AssemblyToRoutingCode ON (sd2rc_ShortDescID = sd_ID) " +
                "FULL OUTER JOIN BOM_RoutingCodes ON (rc_ID = sd2rc_RoutingCodeID)";

            sqlQuery = sqlQuery + " WHERE ";
            if (SourceBaseUnits.Count > 0)
            {
                sqlQuery = sqlQuery + "sd2rc_ShortDescID IN(";
                bool isFirst = true;
                foreach (BaseUnit oBaseUnit in SourceBaseUnits)
                {
                    if (!isFirst)
                        sqlQuery = sqlQuery + ", ";
                    sqlQuery = sqlQuery + oBaseUnit.ID;
                    isFirst = false;
                }

                sqlQuery = sqlQuery + ")";
            }
            if (SourceAssemblies.Count > 0)
            {
                sqlQuery = sqlQuery + " AND sd2rc_AssemblyID IN(";
                bool isFirst = true;
                foreach (Assembly oAssembly in SourceAssemblies)
                {
                    if (!isFirst)
                        sqlQuery = sqlQuery + ", ";
                    sqlQuery = sqlQuery + oAssembly.ID;
                    isFirst = false;
                }

                sqlQuery = sqlQuery + ")";
            }

            DataSet ds = ExecuteSQLQuery(oSettings.ConnectionString, sqlQuery);

            if (HelperRoutines.DataSetHasRecords(ds))
            {
                foreach (DataRow row in ds.Tables[0].Rows)
                    assignedList.Add(GetRoutingCode(row["rc_ID"].ToString()));

                foreach (RoutingCode oRoutingCode in assignedList.GetUniqueList())
                {
                    // A routing code is Assigned only when it is linked for every base unit and
                    // assembly pair. For example, 3 base units by 1 assembly needs 3 rows.
                    if (assignedList.GetInstanceCount(oRoutingCode.ID) == SourceBaseUnits.Count * SourceAssemblies.Count)
                        oRoutingCode.AssignedStatus = BaseObjects.AssignedStates.Assigned;
                    else
                        oRoutingCode.AssignedStatus = BaseObjects.AssignedStates.PartialyAssigned;
                    refList.Add(oRoutingCode);
                }
            }
            return refList;
        }

        public InstructionList GetAllAssignedAssemblyInstructions(Assembly SourceAssembly)
        {
            // Gathers the instructions linked to the assembly under any short description.
            // DISTINCT keeps each ID once, however many base units link it.
            InstructionList instructions = new InstructionList();
            Instruction oInstruction;

            DataSet ds = ExecuteSQLQuery(oSettings.ConnectionString, "SELECT DISTINCT sd2ai_InstructionID FROM "
                + oSettings.ShortDescriptionToAssemblyInstructionTableName + " WHERE sd2ai_AssemblyID = " + SourceAssembly.ID);

            if (HelperRoutines.DataSetHasRecords(ds))
            {
                foreach (DataRow row in ds.Tables[0].Rows)
                {
                    oInstruction = GetInstruction(row["sd2ai_InstructionID"].ToString());
                    // Keeps only instructions classified "Assembly" or "Both". This method sets no
                    // assigned status or inherited flag.
                    if (oInstruction.Clasification == "Assembly" ||
                        oInstruction.Clasification == "Both")
                        instructions.Add(oInstruction);
                }
            }

            return instructions;
        }

        public PartList GetAllAssignedParts(Assembly SourceAssembly)
        {
            // Lists the distinct parts linked to the assembly under any short description. The
            // assembly ID is written into the query as text, and no status is set here.
            PartList parts = new PartList();

            DataSet ds = ExecuteSQLQuery(oSettings.ConnectionString, "SELECT DISTINCT sd2ap_PartID FROM " +
                oSettings.ShortDescriptionToAssemblyPartTableName + " WHERE sd2ap_AssemblyID = " + SourceAssembly.ID);

            if (HelperRoutines.DataSetHasRecords(ds))
            {
                foreach (DataRow row in ds.Tables[0].Rows)
                {
                    parts.Add(GetPart(row["sd2ap_PartID"].ToString()));
                }
            }

            return parts;
        }

        public InstructionList GetAllAssignedPartInstructions(Assembly SourceAssembly, Part SourcePart)
        {
            // Lists the distinct instructions linked to this assembly and part pair under any
            // short description. Unlike GetAssignedAssemblyPartInstructions, no classification
            // filter is applied.
            InstructionList instructions = new InstructionList();

            DataSet ds = ExecuteSQLQuery(oSettings.ConnectionString, "SELECT DISTINCT sd2pi_InstructionID FROM " +
                oSettings.ShortDescriptionToPartInstructionTableName + " WHERE sd2pi_AssemblyID = " + SourceAssembly.ID +
                " AND sd2pi_PartID = " + SourcePart.ID);

            if (HelperRoutines.DataSetHasRecords(ds))
            {
                foreach (DataRow row in ds.Tables[0].Rows)
                {
                    instructions.Add(GetInstruction(row["sd2pi_InstructionID"].ToString()));
                }
            }

            return instructions;
        }

        private static DataSet ExecuteParameterizedQuery(string connectionString, string sqlQuery, params SqlParameter[] parameters)
        {
            // Fills a new DataSet and returns it after the connection and command are disposed.
            // The DataSet keeps its rows once the connection is gone, and SqlDataAdapter.Fill
            // opens and closes a closed connection on its own.
            DataSet ds = new DataSet();
            using (SqlConnection connection = new SqlConnection(connectionString))
            using (SqlCommand command = new SqlCommand(sqlQuery, connection))
            {
                // A SqlParameter can belong to only one parameter collection at a time. Callers
                // must therefore build new parameters for every call, as both callers above do.
                command.Parameters.AddRange(parameters);
                using (SqlDataAdapter adapter = new SqlDataAdapter(command))
                    adapter.Fill(ds);
            }
            return ds;
        }

        // ---------------------- Inherited retrievals ----------------------
        private static string EscapeSqlText(object value)
        {
            // Doubles each single quote so the value fits inside a '...' SQL text literal; a'b
            // becomes a''b.
            return Convert.ToString(value).Replace("'", "''");
        }

        private string GetInheritedBaseUnitsQuery(BaseUnit SourceBaseUnit, bool IncludeMe)
        {
            // Matches base-unit rows that equal the source or are more general than it. Each
            // attribute column must be NULL or equal to the source's value, and when the source
            // value is empty only a NULL column matches. For example, Series "X" with an empty
            // Shape matches rows where sd_Series is NULL or 'X' and sd_Shape is NULL. SubUnitType
            // is always compared by equality, even when empty. The description type must match
            // exactly, and every property read through .Length must be non-null.
            string returnVal = "SELECT sd_ID FROM BOM_ShortDescID WHERE (sd_Series IS NULL OR sd_Series " + (SourceBaseUnit.Series.Length > 0 ? "= '" + EscapeSqlText(SourceBaseUnit.Series) + "'" : "IS NULL") + ")" +
                " AND (sd_ProductType IS NULL OR sd_ProductType " + (SourceBaseUnit.ProductType.Length > 0 ? "= '" + EscapeSqlText(SourceBaseUnit.ProductType) + "'" : "IS NULL") + ")" +
                " AND (sd_Shape IS NULL OR sd_Shape " + (SourceBaseUnit.Shape.Length > 0 ? "= '" + EscapeSqlText(SourceBaseUnit.Shape) + "'" : "IS NULL") + ")" +
                " AND (sd_ProductConfiguration IS NULL OR sd_ProductConfiguration " + (SourceBaseUnit.ProductConfiguration.Length > 0 ?
                    "= '" + EscapeSqlText(SourceBaseUnit.ProductConfiguration) + "'" : "IS NULL") + ")" +
                " AND (sd_BaseProductType IS NULL OR sd_BaseProductType " + (SourceBaseUnit.BaseProductType.Length > 0 ? "= '" + EscapeSqlText(SourceBaseUnit.BaseProductType) + "'" : "IS NULL") + ")" +
                " AND (sd_SubUnitType IS NULL OR sd_SubUnitType = '" + EscapeSqlText(SourceBaseUnit.SubUnitType) + "')" +
                " AND (sd_ShortDescription IS NULL OR sd_ShortDescription " + (SourceBaseUnit.ShortDescription.Length > 0 ? "= '" + EscapeSqlText(SourceBaseUnit.ShortDescription) + "'" : "IS NULL") + ")" +
                " AND (sd_DescriptionTypeID = " + GetBaseUnitTypeID(SourceBaseUnit.Type) + ")";

            // With IncludeMe false, the source's own row is left out by ID. Other rows with
            // identical attributes still match.
            if (!IncludeMe)
                returnVal = returnVal + " AND (sd_ID != " + SourceBaseUnit.ID + ")";
            return returnVal;
        }

        public BaseUnitList GetInheritedBaseUnits(BaseUnit SourceBaseUnit, bool IncludeMe)
        {
            // Runs the match query on its own and turns each sd_ID into a BaseUnit.
            BaseUnitList oBaseUnitList = new BaseUnitList();
            string sqlQuery = "";
            DataSet oDataSet = null;

            sqlQuery = GetInheritedBaseUnitsQuery(SourceBaseUnit, IncludeMe);

            oDataSet = ExecuteSQLQuery(this.Settings.ConnectionString, sqlQuery);
            if (HelperRoutines.DataSetHasRecords(oDataSet))
            {
                BaseUnit oBaseUnit;
                foreach (DataRow oRow in oDataSet.Tables[0].Rows)
                {
                    oBaseUnit = GetBaseUnit(oRow["sd_ID"].ToString());
                    // IDs for which GetBaseUnit returns null are skipped rather than added.
                    if (oBaseUnit != null)
                        oBaseUnitList.Add(oBaseUnit);
                }
            }
            return oBaseUnitList;
        }

        public AssemblyList GetInheritedAssemblies(BaseUnit SourceBaseUnit, bool IncludeCurrent)
        {
            AssemblyList oList = new AssemblyList();
            string sqlQuery = "";
            DataSet oDataSet = null;

            // The base-unit query is nested as an IN subquery, so one query returns the distinct
            // assemblies linked to any matching base unit.
            sqlQuery = "SELECT DISTINCT asm_ID FROM BOM_Assemblies INNER JOIN BOM_ShortDescToAssembly ON " +
                "sd2asm_AssemblyID = asm_ID WHERE sd2asm_ShortDescID IN (" + GetInheritedBaseUnitsQuery(SourceBaseUnit, IncludeCurrent) + ")";

            oDataSet = ExecuteSQLQuery(this.Settings.ConnectionString, sqlQuery);
            if (HelperRoutines.DataSetHasRecords(oDataSet))
            {
                Assembly oAssembly;
                foreach (DataRow oRow in oDataSet.Tables[0].Rows)
                {
                    oAssembly = GetAssembly(oRow["asm_ID"].ToString());
                    if (oAssembly != null)
                    {
                        // Inherited items are always marked PartialyAssigned and flagged
                        // Inherited; their link count plays no part.
                        oAssembly.AssignedStatus = BaseObjects.AssignedStates.PartialyAssigned;
                        oAssembly.Inherited = true;
                        oList.Add(oAssembly);
                    }
                }
            }
            return oList;
        }

        public InstructionList GetInheritedAssemblyInstructions(BaseUnit SourceBaseUnit, Assembly SourceAssembly, bool IncludeCurrent)
        {
            InstructionList oList = new InstructionList();
            string sqlQuery = "";
            DataSet oDataSet = null;

            // Limits the results to instruction links on this one assembly, then to the base units
            // that GetInheritedBaseUnitsQuery matches.
            sqlQuery = "SELECT DISTINCT inst_ID FROM BOM_Instructions INNER JOIN " +
                "BOM_ShortDescToAssemblyInstruction ON sd2ai_InstructionID = inst_ID " +
                "WHERE sd2ai_AssemblyID = " + SourceAssembly.ID + " AND sd2ai_ShortDescID IN (" + GetInheritedBaseUnitsQuery(SourceBaseUnit, IncludeCurrent) + ")";

            oDataSet = ExecuteSQLQuery(this.Settings.ConnectionString, sqlQuery);
            if (HelperRoutines.DataSetHasRecords(oDataSet))
            {
                Instruction oInstruction;
                foreach (DataRow oRow in oDataSet.Tables[0].Rows)
                {
                    // A null from GetInstruction is skipped, so the list can be shorter than the
                    // number of returned rows.
                    oInstruction = GetInstruction(oRow["inst_ID"].ToString());
                    if (oInstruction != null)
                    {
                        oInstruction.AssignedStatus = BaseObjects.AssignedStates.PartialyAssigned;
                        oInstruction.Inherited = true;
                        oList.Add(oInstruction);
                    }
                }
            }
            return oList;
        }

        public PartList GetInheritedAssemblyParts(BaseUnit SourceBaseUnit, Assembly SourceAssembly, bool IncludeCurrent)
        {
            PartList oList = new PartList();
            string sqlQuery = "";
            DataSet oDataSet = null;

            // Same pattern as the inherited assembly instructions, reading part links for the one
            // assembly from BOM_ShortDescToAssemblyPart.
            sqlQuery = "SELECT DISTINCT prt_ID FROM BOM_Parts INNER JOIN " +
                "BOM_ShortDescToAssemblyPart ON sd2ap_PartID = prt_ID " +
                "WHERE sd2ap_AssemblyID = " + SourceAssembly.ID + " AND sd2ap_ShortDescID IN (" + GetInheritedBaseUnitsQuery(SourceBaseUnit, IncludeCurrent) + ")";

            oDataSet = ExecuteSQLQuery(this.Settings.ConnectionString, sqlQuery);
            if (HelperRoutines.DataSetHasRecords(oDataSet))
            {
                Part oPart;
                foreach (DataRow oRow in oDataSet.Tables[0].Rows)
                {
                    oPart = GetPart(oRow["prt_ID"].ToString());
                    if (oPart != null)
                    {
                        oPart.AssignedStatus = BaseObjects.AssignedStates.PartialyAssigned;
                        // Each part found this way is flagged as inherited and PartialyAssigned
                        // before it is added.
                        oPart.Inherited = true;
                        oList.Add(oPart);
                    }
                }
            }
            return oList;
        }

        public InstructionList GetInheritedPartInstructions(BaseUnit SourceBaseUnit, Assembly SourceAssembly, Part SourcePart, bool IncludeCurrent)
        {
            InstructionList oList = new InstructionList();
            string sqlQuery = "";
            DataSet oDataSet = null;

            // Requires the link to match both the assembly and the part, in addition to an
            // inherited base unit.
            sqlQuery = "SELECT DISTINCT inst_ID FROM BOM_Instructions INNER JOIN " +
                "BOM_ShortDescToPartInstruction ON sd2pi_InstructionID = inst_ID " +
                "WHERE sd2pi_AssemblyID = " + SourceAssembly.ID + " AND sd2pi_PartID = " + SourcePart.ID +
                " AND sd2pi_ShortDescID IN (" + GetInheritedBaseUnitsQuery(SourceBaseUnit, IncludeCurrent) + ")";

            oDataSet = ExecuteSQLQuery(this.Settings.ConnectionString, sqlQuery);
            if (HelperRoutines.DataSetHasRecords(oDataSet))
            {
                Instruction oInstruction;
                foreach (DataRow oRow in oDataSet.Tables[0].Rows)
                {
                    oInstruction = GetInstruction(oRow["inst_ID"].ToString());
                    if (oInstruction != null)
                    {
                        oInstruction.AssignedStatus = BaseObjects.AssignedStates.PartialyAssigned;
                        oInstruction.Inherited = true;
                        oList.Add(oInstruction);
                    }
                }
            }
            return oList;
        }

        public RoutingCodeList GetInheritedAssemblyRoutingCodes(BaseUnit SourceBaseUnit, Assembly SourceAssembly, bool IncludeCurrent)
        {
            RoutingCodeList oList = new RoutingCodeList();
            string sqlQuery = "";
            DataSet oDataSet = null;

            // Routing-code links are read from BOM_AssemblyToRoutingCode, using its sd2rc columns
            // for both the assembly and the base unit.
            sqlQuery = "SELECT DISTINCT rc_ID FROM BOM_RoutingCodes INNER JOIN " +
                "BOM_AssemblyToRoutingCode ON sd2rc_RoutingCodeID = rc_ID " +
                "WHERE sd2rc_AssemblyID = " + SourceAssembly.ID + " AND sd2rc_ShortDescID IN (" + GetInheritedBaseUnitsQuery(SourceBaseUnit, IncludeCurrent) + ")";

            oDataSet = ExecuteSQLQuery(this.Settings.ConnectionString, sqlQuery);
            if (HelperRoutines.DataSetHasRecords(oDataSet))
            {
                RoutingCode oRoutingCode;
                foreach (DataRow oRow in oDataSet.Tables[0].Rows)
                {
                    oRoutingCode = GetRoutingCode(oRow["rc_ID"].ToString());
                    if (oRoutingCode != null)
                    {
                        // Inherited routing codes receive the same PartialyAssigned status and
                        // Inherited flag as the other inherited lists.
                        oRoutingCode.AssignedStatus = BaseObjects.AssignedStates.PartialyAssigned;
                        oRoutingCode.Inherited = true;
                        oList.Add(oRoutingCode);
                    }
                }
            }
            return oList;
        }

        public IValueRule GetAssignedValueRuleForAssemblyInstruction(Instruction oInstruction)
        {
            IValueRule oRule = null;
            DataSet oData;
            // Looks only for a rule row bound to the instruction with both short description and
            // assembly NULL, that is, the rule not tied to any specific base unit or assembly.
            string sqlQuery = "SELECT ai2vr_ValueRuleID FROM " + this.Settings.AssemblyInstructionToValueRuleTableName +
                " WHERE ai2vr_InstructionID = " + oInstruction.ID +
                " AND ai2vr_ShortDescID IS NULL AND ai2vr_AssemblyID IS NULL";
            oData = ExecuteSQLQuery(this.Settings.ConnectionString, sqlQuery);
            // With no matching row the method returns null. With several rows the first in result
            // order is used, and the query sets no ORDER BY.
            if (oData.Tables.Count > 0 && oData.Tables[0].Rows.Count > 0)
            {
                DataRow dr = oData.Tables[0].Rows[0];
                oRule = GetValueRule(dr["ai2vr_ValueRuleID"].ToString());
                // Records on the rule that it was found at the assembly-instruction level.
                oRule.AssignmentLevel = AssignmentLevels.AssemblyInstruction;
            }
            return oRule;
        }
    }
}
