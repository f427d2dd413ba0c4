/*
 * Builds and runs SQL INSERT statements that add base units, assemblies, instructions, units of
 * measure, parts, routing codes and custom functions, and reads simple BOM rules back with their
 * targets. Every insert method except AddInstructionToUnitOfMeasure concatenates its column and
 * value lists as text. String values go through HelperRoutines.MakeStringSQLSafe or have their
 * apostrophes doubled. The finished statement goes to ExecuteSQLNonQuery or ExecuteSQLScalar,
 * using the connection string and table names held in oSettings. The bool methods that use
 * ExecuteSQLNonQuery report true only when at least one row was affected, and the scalar overloads
 * hand their result back through a ref argument. AddInstructionToUnitOfMeasure instead fills a
 * DataSet and lets a SqlCommandBuilder generate the inserts, and GetBasicBomRuleList builds a
 * joined query whose sort column and filled-in target depend on the rule type.
 */
using System;
using System.Text;
using System.ComponentModel;
using System.Data;
using System.Data.SqlClient;

using WeltaRiaEditor.PKScriptGenerator;

using ZALDETIA.BOMGenerator.Logic.BaseObjects;

namespace ZALDETIA.BOMGenerator.Logic
{
    public partial class AdvancedHelperClass
    {
        /// <summary>
        /// Inserts a base unit, writing only the string fields that are non-empty and the type only
        /// when it is non-zero. It passes back through oScalarReturn whatever ExecuteSQLScalar
        /// yields for the insert plus a scope_identity() query. Every string field must be
        /// non-null, since each is read through Length, and the method returns true whenever the
        /// scalar call returns, without looking at the value.
        /// </summary>
        public bool AddBaseUnit(BaseUnit SourceBaseUnit, ref object oScalarReturn)
        {
            bool blnRetVal = false;

            string strSQL = "INSERT INTO " + oSettings.ShortDescriptionIDTableName + " ";
            strSQL += "(";
            // A separator is added only when the text does not end in the opening parenthesis, so
            // the first included column gets no leading comma. Example: ShortDescription "A",
            // every other string empty and Type 3 give (sd_ShortDescription,
            // sd_DescriptionTypeID).
            if (SourceBaseUnit.ShortDescription.Length > 0) { if (strSQL.Substring((strSQL.Length - 1), 1) != "(") { strSQL += ", "; } strSQL += "sd_ShortDescription"; }
            if (SourceBaseUnit.Series.Length > 0) { if (strSQL.Substring((strSQL.Length - 1), 1) != "(") { strSQL += ", "; } strSQL += "sd_Series"; }
            if (SourceBaseUnit.ProductType.Length > 0) { if (strSQL.Substring((strSQL.Length - 1), 1) != "(") { strSQL += ", "; } strSQL += "sd_ProductType"; }
            if (SourceBaseUnit.Shape.Length > 0) { if (strSQL.Substring((strSQL.Length - 1), 1) != "(") { strSQL += ", "; } strSQL += "sd_Shape"; }
            if (SourceBaseUnit.ProductConfiguration.Length > 0) { if (strSQL.Substring((strSQL.Length - 1), 1) != "(") { strSQL += ", "; } strSQL += "sd_ProductConfiguration"; }
            if (SourceBaseUnit.BaseProductType.Length > 0) { if (strSQL.Substring((strSQL.Length - 1), 1) != "(") { strSQL += ", "; } strSQL += "sd_BaseProductType"; }
            if (SourceBaseUnit.SubUnitType.Length > 0) { if (strSQL.Substring((strSQL.Length - 1), 1) != "(") { strSQL += ", "; } strSQL += "sd_SubUnitType"; }
            if (SourceBaseUnit.Type != 0) { if (strSQL.Substring((strSQL.Length - 1), 1) != "(") { strSQL += ", "; } strSQL += "sd_DescriptionTypeID"; }
            // If every string is empty and Type is 0, both the column list and the value list come
            // out empty.
            strSQL += ") ";
            strSQL += "VALUES (";
            // The value list repeats the column tests in the same order, which keeps each value
            // paired with its column; changing one list without the other moves values into the
            // wrong columns. For the example above the values are 'A' and then the text
            // GetBaseUnitTypeID returns for 3.
            if (SourceBaseUnit.ShortDescription.Length > 0) { if (strSQL.Substring((strSQL.Length - 1), 1) != "(") { strSQL += ", "; } strSQL += "'" + HelperRoutines.MakeStringSQLSafe(SourceBaseUnit.ShortDescription) + "'"; }
            if (SourceBaseUnit.Series.Length > 0) { if (strSQL.Substring((strSQL.Length - 1), 1) != "(") { strSQL += ", "; } strSQL += "'" + HelperRoutines.MakeStringSQLSafe(SourceBaseUnit.Series) + "'"; }
            if (SourceBaseUnit.ProductType.Length > 0) { if (strSQL.Substring((strSQL.Length - 1), 1) != "(") { strSQL += ", "; } strSQL += "'" + HelperRoutines.MakeStringSQLSafe(SourceBaseUnit.ProductType) + "'"; }
            if (SourceBaseUnit.Shape.Length > 0) { if (strSQL.Substring((strSQL.Length - 1), 1) != "(") { strSQL += ", "; } strSQL += "'" + HelperRoutines.MakeStringSQLSafe(SourceBaseUnit.Shape) + "'"; }
            if (SourceBaseUnit.ProductConfiguration.Length > 0) { if (strSQL.Substring((strSQL.Length - 1), 1) != "(") { strSQL += ", "; } strSQL += "'" + HelperRoutines.MakeStringSQLSafe(SourceBaseUnit.ProductConfiguration) + "'"; }
            if (SourceBaseUnit.BaseProductType.Length > 0) { if (strSQL.Substring((strSQL.Length - 1), 1) != "(") { strSQL += ", "; } strSQL += "'" + HelperRoutines.MakeStringSQLSafe(SourceBaseUnit.BaseProductType) + "'"; }
            if (SourceBaseUnit.SubUnitType.Length > 0) { if (strSQL.Substring((strSQL.Length - 1), 1) != "(") { strSQL += ", "; } strSQL += "'" + HelperRoutines.MakeStringSQLSafe(SourceBaseUnit.SubUnitType) + "'"; }
            // The type goes in unquoted, exactly as GetBaseUnitTypeID returns it, so that text
            // must already be a valid SQL literal.
            if (SourceBaseUnit.Type != 0) { if (strSQL.Substring((strSQL.Length - 1), 1) != "(") { strSQL += ", "; } strSQL += GetBaseUnitTypeID(SourceBaseUnit.Type); }
            strSQL += ");";

            // The follow-up text is SQL Server's scope_identity(), which returns the last identity
            // value generated in the same scope.
            oScalarReturn = ExecuteSQLScalar(oSettings.ConnectionString, strSQL, "SELECT scope_identity()");
            blnRetVal = true;

            return blnRetVal;
        }
        /// <summary>
        /// Inserts a base unit with only its short description and a fixed sd_DescriptionTypeID of
        /// 2, rather than a value from GetBaseUnitTypeID. An empty description is still written, as
        /// an empty quoted string.
        /// </summary>
        public bool AddWrappingBaseUnit(BaseUnit SourceBaseUnit)
        {
            bool blnRetVal = false;
            // The counter starts at 0 and the row count is added to it. So true needs the count
            // to be at least 1 once added.
            int rowaffected = 0;
            
            string strSQL = "INSERT INTO " + oSettings.ShortDescriptionIDTableName + " ";
            strSQL += "(";
            strSQL += "sd_ShortDescription";
            strSQL += ", sd_DescriptionTypeID";
            strSQL += ") ";
            strSQL += "VALUES (";
            strSQL += "'" + HelperRoutines.MakeStringSQLSafe(SourceBaseUnit.ShortDescription) + "'";
            strSQL += ", 2";
            strSQL += ");";

            rowaffected += ExecuteSQLNonQuery(oSettings.ConnectionString, strSQL);
            if (rowaffected > 0) { blnRetVal = true; }
            else
            {
                blnRetVal = false;
            }
            return blnRetVal;
        }
        
        /// <summary>
        /// Inserts an assembly with its name and order. It adds the type ID and enum index only
        /// when AssemblyType exists, and the parent ID only when ParentAssembly exists.
        /// </summary>
        public bool AddAssembly(Assembly SourceAssembly)
        {
            bool blnRetVal = false;
            int rowaffected = 0;
            
            string strSQL = "INSERT INTO " + oSettings.AssemblyTableName + " ";
            strSQL += "(";
            strSQL += "asm_Name";
            strSQL += ", asm_AssemblyOrder";
            if(HelperRoutines.ObjectExists(SourceAssembly.AssemblyType))
            {
                strSQL += ", asm_AssemblyTypeID";
                strSQL += ", asm_AssemblyTypeEnumIndex";
            }
            if (HelperRoutines.ObjectExists(SourceAssembly.ParentAssembly)) { strSQL += ", asm_ParentAssemblyID"; }
            strSQL += ") ";
            strSQL += "VALUES (";
            strSQL += "'" + HelperRoutines.MakeStringSQLSafe(SourceAssembly.Name) + "'";
            strSQL += ", " + SourceAssembly.Order.ToString();
            // These checks repeat the ones in the column list so values and columns stay paired;
            // with a parent but no type, the statement carries three columns and three values.
            if (HelperRoutines.ObjectExists(SourceAssembly.AssemblyType))
            {
                strSQL += ", " + SourceAssembly.AssemblyType.ID.ToString();
                strSQL += ", " + SourceAssembly.AssemblyType.EnumIndex.ToString();
            }
            if (HelperRoutines.ObjectExists(SourceAssembly.ParentAssembly)) { strSQL += ", " + SourceAssembly.ParentAssembly.ID.ToString(); }
            strSQL += ");";

            rowaffected += ExecuteSQLNonQuery(oSettings.ConnectionString, strSQL);
            if (rowaffected > 0) { blnRetVal = true; }
            else
            {
                blnRetVal = false;
            }
            return blnRetVal;
        }
        /// <summary>
        /// Inserts an instruction with name, order and classification, adding the type ID and enum
        /// index only when InstructionType exists; returns true when at least one row was affected.
        /// </summary>
        public bool AddInstruction(Instruction SourceInstruction)
        {
            bool blnRetVal = false;
            int rowaffected = 0;
            
            string strSQL = "INSERT INTO " + oSettings.InstructionTableName + " ";
            strSQL += "(";
            strSQL += "inst_Name";
            strSQL += ", inst_InstructionOrder";
            strSQL += ", inst_Clasification";
            if (HelperRoutines.ObjectExists(SourceInstruction.InstructionType)) 
            { 
                strSQL += ", inst_InstructionTypeID";
                strSQL += ", inst_InstructionTypeEnumIndex";
            }
            strSQL += ") ";
            strSQL += "VALUES (";
            strSQL += "'" + HelperRoutines.MakeStringSQLSafe(SourceInstruction.Name) + "'";
            strSQL += ", " + SourceInstruction.Order.ToString();
            strSQL += ", '" + HelperRoutines.MakeStringSQLSafe(SourceInstruction.Clasification) + "'";
            if (HelperRoutines.ObjectExists(SourceInstruction.InstructionType)) 
            {
                strSQL += ", " + SourceInstruction.InstructionType.ID.ToString();
                strSQL += ", " + SourceInstruction.InstructionType.EnumIndex.ToString();
            }
            strSQL += ");";

            rowaffected += ExecuteSQLNonQuery(oSettings.ConnectionString, strSQL);
            if (rowaffected > 0) { blnRetVal = true; }
            else
            {
                blnRetVal = false;
            }
            return blnRetVal;
        }
        /// <summary>
        /// Builds the same insert as the overload above, but runs it through ExecuteSQLScalar with
        /// scope_identity() and places the result in oScalarReturn. blnRetVal starts true and is
        /// never changed, so the method returns true whenever the call completes.
        /// </summary>
        public bool AddInstruction(Instruction SourceInstruction, ref object oScalarReturn)
        {
            bool blnRetVal = true;

            string strSQL = "INSERT INTO " + oSettings.InstructionTableName + " ";
            strSQL += "(";
            strSQL += "inst_Name";
            strSQL += ", inst_InstructionOrder";
            strSQL += ", inst_Clasification";
            if (HelperRoutines.ObjectExists(SourceInstruction.InstructionType)) 
            { 
                strSQL += ", inst_InstructionTypeID";
                strSQL += ", inst_InstructionTypeEnumIndex";
            }
            strSQL += ") ";
            strSQL += "VALUES (";
            strSQL += "'" + HelperRoutines.MakeStringSQLSafe(SourceInstruction.Name) + "'";
            strSQL += ", " + SourceInstruction.Order.ToString();
            strSQL += ", '" + HelperRoutines.MakeStringSQLSafe(SourceInstruction.Clasification) + "'";
            if (HelperRoutines.ObjectExists(SourceInstruction.InstructionType)) 
            {
                strSQL += ", " + SourceInstruction.InstructionType.ID.ToString();
                strSQL += ", " + SourceInstruction.InstructionType.EnumIndex.ToString();
            }
            strSQL += ");";

            oScalarReturn = ExecuteSQLScalar(oSettings.ConnectionString, strSQL, "SELECT scope_identity()");

            return blnRetVal;
        }
        /// <summary>
        /// Adds one BOM_InstructionToUnitOfMeasure row for each list entry whose Assigned flag is
        /// set, using a data adapter instead of a hand-built statement.
        /// </summary>
        public bool AddInstructionToUnitOfMeasure(BindingList<InstructToUOM> UOMList)
        {
            bool blnRetVal = false;
            int rowaffected;

            // The whole table is read so the DataSet gets its schema, and SqlCommandBuilder
            // derives the INSERT command from this SELECT when Update runs.
            string strSQL = "SELECT * FROM BOM_InstructionToUnitOfMeasure";
            SqlConnection conn = new SqlConnection(oSettings.ConnectionString);
            SqlDataAdapter adapter = new SqlDataAdapter(new SqlCommand(strSQL, conn) { CommandType = CommandType.Text });
            SqlCommandBuilder builder = new SqlCommandBuilder(adapter);
            DataSet dsUOMConversion = new DataSet();
            
            // Fill and Update open and close the connection themselves when it is not already
            // open.
            adapter.Fill(dsUOMConversion, "BOM_InstructionToUnitOfMeasure");

            foreach (InstructToUOM UOM in UOMList)
            {
                // Unassigned entries are skipped; if none is assigned, Update finds no added rows,
                // returns 0 and the method returns false.
                if (UOM.Assigned)
                {
                    DataRow newUOMRow = dsUOMConversion.Tables[0].NewRow();
                    newUOMRow["InstID"] = UOM.InstructionID;
                    newUOMRow["UOMID"] = UOM.UnitOfMeasureID;
                    newUOMRow["RoundingPrecision"] = UOM.Precision;
                    newUOMRow["PrecisionUOM"] = UOM.PrecisionUnitOfMeasure;
                    // The rounding direction enum is stored as its integer value.
                    newUOMRow["RoundingDirection"] = (int)UOM.RoundDirection;
                    dsUOMConversion.Tables[0].Rows.Add(newUOMRow);
                }
            }

            // Update sends only the rows added above, as inserts, and returns how many were
            // written. Example: five entries with two assigned give 2, so the method returns true.
            rowaffected = adapter.Update(dsUOMConversion, "BOM_InstructionToUnitOfMeasure");
            if (rowaffected > 0)
            { blnRetVal = true; }

            return blnRetVal;
        }
        /// <summary>
        /// Inserts a unit of measure; a null Name or Description becomes an empty string, and Type
        /// and UOMType are written unquoted as numbers.
        /// </summary>
        public bool AddUnitOfMeasure(string Name, int Type, string Description, int UOMType)
        {
            bool blnRetVal = false;
            int rowaffected = 0;

            System.Text.StringBuilder sbCmdText = new System.Text.StringBuilder();

            sbCmdText.Append("INSERT INTO BOM_UnitOfMeasure ");
            sbCmdText.Append("(Measurement, MeasureType, Description, UOMType) ");
            sbCmdText.Append("VALUES ('");
            // Each apostrophe is doubled so it stays inside the quoted literal: 5' board becomes
            // '5'' board'.
            sbCmdText.Append((Name ?? string.Empty).Replace("'", "''"));
            sbCmdText.Append("', ");
            sbCmdText.Append(Type);
            sbCmdText.Append(", '");
            sbCmdText.Append((Description ?? string.Empty).Replace("'", "''"));
            sbCmdText.Append("', ");
            sbCmdText.Append(UOMType);
            sbCmdText.Append(");");

            rowaffected += ExecuteSQLNonQuery(oSettings.ConnectionString, sbCmdText.ToString());

            if (rowaffected > 0) { blnRetVal = true; }
            else
            {
                blnRetVal = false;
            }
            return blnRetVal;
        }
        /// <summary>
        /// Inserts a part with all five columns every time. UnitOfMeasure and LeadTime are written
        /// as quoted text, while Order is written bare.
        /// </summary>
        public bool AddPart(Part SourcePart)
        {
            bool blnRetVal = false;
            int rowaffected = 0;

            string strSQL = "INSERT INTO " + oSettings.PartTableName + " ";
            strSQL += "(";
            strSQL += "prt_Name";
            strSQL += ", prt_Description";
            strSQL += ", prt_PartOrder";
            strSQL += ", prt_UnitOfMeasure";
            strSQL += ", prt_LeadTime";
            strSQL += ") ";
            strSQL += "VALUES (";
            strSQL += "'" + HelperRoutines.MakeStringSQLSafe(SourcePart.Name) + "'";
            strSQL += ", '" + HelperRoutines.MakeStringSQLSafe(SourcePart.Description) + "'";
            strSQL += ", " + SourcePart.Order.ToString();
            strSQL += ", '" + HelperRoutines.MakeStringSQLSafe(SourcePart.UnitOfMeasure) + "'";
            strSQL += ", '" + HelperRoutines.MakeStringSQLSafe(SourcePart.LeadTime) + "'";
            strSQL += ");";

            rowaffected += ExecuteSQLNonQuery(oSettings.ConnectionString, strSQL);

            // True only when the insert reports at least one affected row.
            if (rowaffected > 0) { blnRetVal = true; }
            else
            {
                blnRetVal = false;
            }
            return blnRetVal;
        }
        /// <summary>
        /// Inserts a routing code into the fixed table BOM_RoutingCodes rather than a table name
        /// from oSettings; returns true when at least one row was affected.
        /// </summary>
        public bool AddRoutingCode(RoutingCode SourceRoutingCode)
        {
            bool blnRetVal = false;
            int rowaffected = 0;
            
            string strSQL = "INSERT INTO BOM_RoutingCodes ";
            strSQL += "(";
            strSQL += "rc_Code";
            strSQL += ", rc_Order";
            strSQL += ") ";
            strSQL += "VALUES (";
            strSQL += "'" + HelperRoutines.MakeStringSQLSafe(SourceRoutingCode.Code) + "'";
            strSQL += ", " + SourceRoutingCode.Order.ToString();
            strSQL += ");";

            rowaffected += ExecuteSQLNonQuery(oSettings.ConnectionString, strSQL);

            if (rowaffected > 0) { blnRetVal = true; }
            else
            {
                blnRetVal = false;
            }
            return blnRetVal;
        }
        /// <summary>
        /// Inserts a custom function whose ID is one more than the current maximum ID, and ignores
        /// the row count of the insert.
        /// </summary>
        public void AddCustomFunction(CustomBOMFunction CustomFunction)
        {
            string NextID;
            // MAX over an empty table still returns one row, holding NULL, which leads to the else
            // branch and ID 1.
            DataSet ds = ExecuteSQLQuery(oSettings.ConnectionString, "SELECT MAX(ID) AS MaxID FROM CustomFunctions");

            if (ds.Tables[0].Rows[0]["MaxID"] != DBNull.Value && ds.Tables[0].Rows.Count > 0)
            {
                // Example: a current maximum of 7 gives NextID "8".
                NextID = Convert.ToString(Convert.ToInt32(ds.Tables[0].Rows[0]["MaxID"]) + 1);
            }
            else
            {
                NextID = "1";
            }

            StringBuilder sbCmdText = new StringBuilder();
            sbCmdText.Append("INSERT INTO CustomFunctions (ID, Name, Type, Description) VALUES (");
            sbCmdText.Append(NextID);
            sbCmdText.Append(",'");
            // Name and Description must be non-null, since Replace is called on them; doubling
            // apostrophes keeps each value inside its quotes.
            sbCmdText.Append(CustomFunction.Name.Replace("'", "''"));
            sbCmdText.Append("',");
            // The enum Type is written as its integer value.
            sbCmdText.Append(Convert.ToInt32(CustomFunction.Type).ToString());
            sbCmdText.Append(",'");
            sbCmdText.Append(CustomFunction.Description.Replace("'", "''"));
            sbCmdText.Append("')");

            ExecuteSQLNonQuery(oSettings.ConnectionString, sbCmdText.ToString());
        }
        /// <summary>
        /// Returns every rule of the given type whose action is not None, each with the target
        /// item that matches its type. The list is sorted by that target's name, then by RuleOrder.
        /// </summary>
        public BOMRuleList GetBasicBomRuleList(SimpleRuleTypes Type)
        {
            BOMRuleList AssociatedRuleList = new BOMRuleList();
            DataSet dsAssociatedRule = new DataSet();
            string strQuery;

            // The INNER JOIN keeps only simple rules that have a BOM_Rules row, and a rule with
            // several such rows appears once per row. The LEFT OUTER JOINs leave target columns
            // NULL when a rule points at no target of that kind. Type and SRActions.None enter the
            // WHERE clause as their integer values.
            strQuery = "SELECT SR.ID, SR.Description, SR.RuleOrder,A.asm_Name as AssemblyName, A.asm_ID as AssemblyID, AI.inst_Name as AIName, AI.inst_ID as AIID, P.prt_Name as PName, P.prt_ID as PID, PrtI.inst_Name as PIName, PrtI.inst_ID as PIID, RC.rc_Code as RCName, RC.rc_ID as RCID FROM SimpleRules SR INNER JOIN BOM_Rules BR ON BR.br_SimpleRuleID = SR.ID LEFT OUTER JOIN BOM_Assemblies A ON A.asm_ID = BR.br_TargetAssemblyID LEFT OUTER JOIN BOM_Instructions AI ON AI.inst_ID = br_TargetAssmInstrID LEFT OUTER JOIN BOM_Parts P ON P.prt_ID = br_TargetPartID LEFT OUTER JOIN BOM_Instructions PrtI ON PrtI.inst_ID = br_TargetPartInstrID LEFT OUTER JOIN BOM_RoutingCodes RC ON RC.rc_ID = br_TargetRoutingCodeID WHERE SR.Type = " + Convert.ToInt32(Type).ToString() + " AND SR.Action <> " + Convert.ToInt32(SRActions.None).ToString() + " ";

            // An unrecognized type throws here, before any query runs, so the default branch of
            // the later switch is never reached.
            switch (Type)
            {
                case SimpleRuleTypes.AssemblyEqual:
                case SimpleRuleTypes.AssemblyLike:
                    strQuery += "ORDER BY AssemblyName";
                    break;
                case SimpleRuleTypes.AssemblyInstructionEqual:
                case SimpleRuleTypes.AssemblyInstructionLike:
                case SimpleRuleTypes.AssemblyInstructionNoPrice:
                case SimpleRuleTypes.AssemblyInstructionPriced:
                    strQuery += "ORDER BY AIName";
                    break;
                case SimpleRuleTypes.PartEqual:
                case SimpleRuleTypes.PartLike:
                case SimpleRuleTypes.PartPrefixEqual:
                case SimpleRuleTypes.PartPrefixLike:
                case SimpleRuleTypes.ProductType:
                case SimpleRuleTypes.StartingBay:
                    strQuery += "ORDER BY PName";
                    break;
                case SimpleRuleTypes.PartInstructionEqual:
                case SimpleRuleTypes.PartInstructionLike:
                case SimpleRuleTypes.PartInstructionNoPrice:
                case SimpleRuleTypes.PartInstructionPriced:
                    strQuery += "ORDER BY PIName";
                    break;
                case SimpleRuleTypes.RoutingCode:
                case SimpleRuleTypes.ExcludeCODERule:
                    strQuery += "ORDER BY RCName";
                    break;
                default:
                    throw new NotImplementedException("Unrecognized BOM rule type " + Type.ToString());
            }

            // RuleOrder breaks ties between rules that share a target name.
            strQuery += ", SR.RuleOrder";

            dsAssociatedRule = ExecuteSQLQuery(oSettings.ConnectionString, strQuery);

            // With no matching rows, the list is returned empty.
            if ((dsAssociatedRule.Tables[0] != null) && (dsAssociatedRule.Tables[0].Rows.Count > 0))
            {
                foreach (DataRow row in dsAssociatedRule.Tables[0].Rows)
                {
                    BOMRule AssociatedRule = new BOMRule();

                    AssociatedRule.ID = Convert.ToInt32(row["ID"]);
                    AssociatedRule.Description = row["Description"].ToString();
                    // RuleOrder is held as a float, so fractional orders survive.
                    AssociatedRule.RuleOrder = Convert.ToSingle(row["RuleOrder"]);
                    AssociatedRule.RuleType = Type;

                    // This switch mirrors the ORDER BY choice and fills only the target that
                    // matches the type. The matching ID column must hold a value, since a DBNull
                    // cannot be unboxed to int.
                    switch (AssociatedRule.RuleType)
                    {
                        case SimpleRuleTypes.AssemblyEqual:
                        case SimpleRuleTypes.AssemblyLike:
                            AssociatedRule.TargetAssembly = new BOMAssembly((int)row["AssemblyID"], row["AssemblyName"].ToString());
                            break;
                        case SimpleRuleTypes.AssemblyInstructionEqual:
                        case SimpleRuleTypes.AssemblyInstructionLike:
                        case SimpleRuleTypes.AssemblyInstructionNoPrice:
                        case SimpleRuleTypes.AssemblyInstructionPriced:
                            AssociatedRule.TargetAssmInstr = new BOMInstruction((int)row["AIID"], row["AIName"].ToString());
                            break;
                        case SimpleRuleTypes.PartEqual:
                        case SimpleRuleTypes.PartLike:
                        case SimpleRuleTypes.PartPrefixEqual:
                        case SimpleRuleTypes.PartPrefixLike:
                        case SimpleRuleTypes.ProductType:
                        case SimpleRuleTypes.StartingBay:
                            AssociatedRule.TargetPart = new BOMPart((int)row["PID"], row["PName"].ToString());
                            break;
                        case SimpleRuleTypes.PartInstructionEqual:
                        case SimpleRuleTypes.PartInstructionLike:
                        case SimpleRuleTypes.PartInstructionNoPrice:
                        case SimpleRuleTypes.PartInstructionPriced:
                            AssociatedRule.TargetPartInstr = new BOMInstruction((int)row["PIID"], row["PIName"].ToString());
                            break;
                        case SimpleRuleTypes.RoutingCode:
                        case SimpleRuleTypes.ExcludeCODERule:
                            AssociatedRule.TargetRoutingCode = new BOMRoutingCode((int)row["RCID"], row["RCName"].ToString());
                            break;
                        default:
                            break;
                    }

                    AssociatedRuleList.Add((BOMRule)AssociatedRule);
                }
            }

            return AssociatedRuleList;
        }

    }
}
