/*
 * Writes edited BOM objects back to the working database and removes link rows between value rules
 * and virtual functions, stored procedures or Select Case logic. Most methods build one SQL
 * statement by string concatenation and run it through ExecuteSQLNonQuery on
 * oSettings.ConnectionString. They return true only when at least one row was affected. The two
 * unit-of-measure methods work differently: they fill a DataSet through a SqlDataAdapter whose
 * write commands come from a SqlCommandBuilder, edit the rows in memory and push them back with
 * Update. Text values pass through HelperRoutines.MakeStringSQLSafe and are quoted, while IDs and
 * order numbers are appended unquoted.
 */
using System;
using System.Windows.Forms;
using System.Data;
using System.Data.SqlClient;
using System.ComponentModel;

using ZALDETIA.BOMGenerator.Logic.BaseObjects;
using ZALDETIA.BOMGenerator.Logic.DataObjects;
using ZALDETIA.BOMGenerator.Logic.DataObjects.ValueObjects;
using ZALDETIA.BOMGenerator.Logic.DataObjects.StoredProcedureObjects;
using ZALDETIA.BOMGenerator.Logic.DataObjects.VirtualFunctionObjects;
using ZALDETIA.BOMGenerator.Logic.DataObjects.Other;
using ZALDETIA.BOMGenerator.Logic.Other;


namespace ZALDETIA.BOMGenerator.Logic
{
	public partial class AdvancedHelperClass
	{ 

        #region RemoveRelationship's

        /// <summary>
        /// Each overload forwards to p_RemovePartInstructionToValueRuleRelationship, passing null
        /// for whichever of BaseUnit, Assembly and Part it does not take. This one passes the
        /// Assembly alone, with both BaseUnit and Part as null.
        /// </summary>
        public bool RemovePartInstructionToValueRuleRelationship(Instruction oInstruction, Assembly oAssembly, IValueRule oSourceValueRule)
        {
            return p_RemovePartInstructionToValueRuleRelationship(oInstruction, null, oAssembly, null, oSourceValueRule);
        }

        public bool RemovePartInstructionToValueRuleRelationship(Instruction oInstruction, Part oPart, IValueRule oSourceValueRule)
        {
            return p_RemovePartInstructionToValueRuleRelationship(oInstruction, null, null, oPart, oSourceValueRule);
        }
        
        public bool RemovePartInstructionToValueRuleRelationship(Instruction oInstruction, BaseUnit oBaseUnit, Assembly oAssembly, IValueRule oSourceValueRule)
		{
			return p_RemovePartInstructionToValueRuleRelationship(oInstruction, oBaseUnit, oAssembly, null, oSourceValueRule);
		}

        public bool RemovePartInstructionToValueRuleRelationship(Instruction oInstruction, BaseUnit oBaseUnit, Part oPart, IValueRule oSourceValueRule)
        {
            return p_RemovePartInstructionToValueRuleRelationship(oInstruction, oBaseUnit, null, oPart, oSourceValueRule);
        }

        public bool RemovePartInstructionToValueRuleRelationship(Instruction oInstruction, Assembly oAssembly, Part oPart, IValueRule oSourceValueRule)
		{
			return p_RemovePartInstructionToValueRuleRelationship(oInstruction, null, oAssembly, oPart, oSourceValueRule);
		}

		/// <summary>
		/// The full form passes all three owners through unchanged; each shorter overload above is
		/// this call with null in place of its missing arguments.
		/// </summary>
		public bool RemovePartInstructionToValueRuleRelationship(Instruction oInstruction, BaseUnit oBaseUnit, Assembly oAssembly, Part oPart, IValueRule oSourceValueRule)
		{
			return p_RemovePartInstructionToValueRuleRelationship(oInstruction, oBaseUnit, oAssembly, oPart, oSourceValueRule);		
		}

		/// <summary>
		/// Deletes the link row that joins one value rule to one virtual function. Both IDs are
		/// appended without quotes, so they are matched as numbers. Returns true when at least one
		/// row was deleted, and false when no such link existed.
		/// </summary>
		public bool RemoveValueRuleToVirtualFunctionRelationship(IValueRule oSourceValueRule, VirtualFunction oSourceVirtualFunction)
		{
			bool bReturnValue=false;
			int iTotalAffectedRows=0;
			string sSQLCmd;
					
			// Traced with rule ID 12 and function ID 3, the command reads: DELETE FROM <table>
			// WHERE vr2vf_ValueRuleID = 12 AND vr2vf_VirtualFunctionID = 3;
			sSQLCmd = "DELETE FROM " + oSettings.ValueRuleToVirtualFunctionTableName +" WHERE vr2vf_ValueRuleID = " + oSourceValueRule.ID +" AND vr2vf_VirtualFunctionID = "+oSourceVirtualFunction.ID + ";";
			
			iTotalAffectedRows = iTotalAffectedRows + ExecuteSQLNonQuery(oSettings.ConnectionString,sSQLCmd); 

			if (iTotalAffectedRows > 0)
			{ bReturnValue = true; }
			else
			{ bReturnValue = false; }
			return bReturnValue;
		}


		/// <summary>
		/// Same pattern as the virtual function case, run against the
		/// value-rule-to-stored-procedure table with the vr2sp_ columns.
		/// </summary>
		public bool RemoveValueRuleToStoredProcedureRelationship(IValueRule oSourceValueRule, StoredProcedure oSourceStoredProcedure)
		{
			bool bReturnValue=false;
			int iTotalAffectedRows=0;
			string sSQLCmd;
					
			sSQLCmd = "DELETE FROM " + oSettings.ValueRuleToStoredProcedureTableName +" WHERE vr2sp_ValueRuleID = " + oSourceValueRule.ID +" AND vr2sp_StoredProcedureID = "+oSourceStoredProcedure.ID + ";";
			
			iTotalAffectedRows = iTotalAffectedRows + ExecuteSQLNonQuery(oSettings.ConnectionString,sSQLCmd); 

			if (iTotalAffectedRows > 0)
			{ bReturnValue = true; }
			else
			{ bReturnValue = false; }
			return bReturnValue;
		}

		/// <summary>
		/// Removes every compound-to-value-rule link of this Select Case logic, then deletes the
		/// linked value rules that are not flagged as standard. Shared standard rules survive,
		/// while rules stored only for this logic are removed. The return value reflects only the
		/// link deletion.
		/// </summary>
		public bool RemoveSelectCaseToValueRuleRelationships(SelectCaseCompoundLogic SourceSelectCaseLogic)
		{
			bool bReturnValue=false;
			int iTotalAffectedRows=0;
			string sSQLCmd, sDeleteCmd;
			DataSet oDataSet;
			IValueRuleList oValueRuleList = new IValueRuleList();

			#region Build ValueRuleList
			if (p_BuildableValueRule(SourceSelectCaseLogic.SelectValueRule))
			{
				oValueRuleList.Add(SourceSelectCaseLogic.SelectValueRule);
			}
			if (p_BuildableValueRule(SourceSelectCaseLogic.FinalValueRule))
			{
				oValueRuleList.Add(SourceSelectCaseLogic.FinalValueRule);
			}
			foreach (CaseElement oCaseElement in SourceSelectCaseLogic.CaseElements)
			{
				if (p_BuildableValueRule(oCaseElement.CaseOptionValueRule))
				{
					oValueRuleList.Add(oCaseElement.CaseOptionValueRule);
				}
				if (p_BuildableValueRule(oCaseElement.CaseValueValueRule))
				{
					oValueRuleList.Add(oCaseElement.CaseValueValueRule);
				}
			}
			#endregion

			#region Try and detele all unpredefined ValueRule's - the values that are just stored for this Select Case Logic 
			// The linked rows must be read before the links are deleted at the next step. Once the
			// links are gone the join finds nothing, and the rule IDs to clean up would be lost.
			sSQLCmd = "SELECT * FROM " + oSettings.CompoundValueRuleToValueRuleTableName;
			sSQLCmd = sSQLCmd + " INNER JOIN " + oSettings.ValueRuleTableName + " ON (" + oSettings.ValueRuleTableName + ".vr_ID = " + oSettings.CompoundValueRuleToValueRuleTableName + ".cr2vr_ValueRuleID)";
			sSQLCmd = sSQLCmd + " WHERE cr2vr_CompoundValueRuleID = " + SourceSelectCaseLogic.ID;
			oDataSet = ExecuteSQLQuery(oSettings.ConnectionString,sSQLCmd);

			sDeleteCmd = "DELETE FROM " + oSettings.CompoundValueRuleToValueRuleTableName + " WHERE cr2vr_CompoundValueRuleID = " + SourceSelectCaseLogic.ID;
			iTotalAffectedRows = ExecuteSQLNonQuery(oSettings.ConnectionString,sDeleteCmd);
            // A linked rule with vr_StandardRule = 1 matches no row in this delete and stays. For
            // example, links to rule 7 (standard) and rule 8 (not standard) remove both links but
            // only rule 8.
            if (HelperRoutines.DataSetHasRecords(oDataSet))
            {
                foreach (DataRow oDataRow in oDataSet.Tables[0].Rows)
                {
                    //if the ValueRule does not have the Standard Flag turned on then delete it from the database
                    sDeleteCmd = "DELETE FROM " + oSettings.ValueRuleTableName + " WHERE vr_ID = " + oDataRow["cr2vr_ValueRuleID"].ToString() + " AND vr_StandardRule = 0";
                    ExecuteSQLNonQuery(oSettings.ConnectionString, sDeleteCmd);
                }
            }          
			#endregion

			// True when at least one link row was deleted, whether or not any value rule row was
			// removed with it.
			if (iTotalAffectedRows > 0)
			{ bReturnValue = true; }
			else
			{ bReturnValue = false; }
			return bReturnValue;
		}

        #endregion RemoveRelationship's 


		#region Update's

		/// <summary>
		/// Writes seven descriptive columns of one base unit row. A non-empty property is quoted
		/// and escaped; an empty one is written as NULL. Every property must be non-null, since
		/// Length is read on each.
		/// </summary>
		public bool UpdateBaseUnit(BaseUnit SourceBaseUnit)
        {
            bool bReturnValue = false;
            int iAffectedRows = -1;
            string sSQLCmd;

            sSQLCmd = "UPDATE " + oSettings.ShortDescriptionIDTableName + " SET ";
            // The suffix check adds a comma only when something already follows SET. Traced: right
            // after "UPDATE ... SET " the last four characters are "SET ", so sd_ShortDescription
            // goes in bare. The string then ends with a quote or with NULL, so each later column
            // gets ", " first.
            if (SourceBaseUnit.ShortDescription.Length > 0)
            {
                if (sSQLCmd.Substring(sSQLCmd.Length - 4, 4) != "SET ")
                { sSQLCmd = sSQLCmd + ", "; }
                sSQLCmd = sSQLCmd + "sd_ShortDescription = '" + HelperRoutines.MakeStringSQLSafe(SourceBaseUnit.ShortDescription) + "'";
            }
            else
            {
                if (sSQLCmd.Substring(sSQLCmd.Length - 4, 4) != "SET ")
                { sSQLCmd = sSQLCmd + ", "; }
                sSQLCmd = sSQLCmd + "sd_ShortDescription = NULL";
            }
            if (SourceBaseUnit.Series.Length > 0)
            {
                if (sSQLCmd.Substring(sSQLCmd.Length - 4, 4) != "SET ")
                { sSQLCmd = sSQLCmd + ", "; }
                sSQLCmd = sSQLCmd + "sd_Series = '" + HelperRoutines.MakeStringSQLSafe(SourceBaseUnit.Series) + "'";
            }
            else
            {
                if (sSQLCmd.Substring(sSQLCmd.Length - 4, 4) != "SET ")
                { sSQLCmd = sSQLCmd + ", "; }
                sSQLCmd = sSQLCmd + "sd_Series = NULL";
            }
            if (SourceBaseUnit.ProductType.Length > 0)
            {
                if (sSQLCmd.Substring(sSQLCmd.Length - 4, 4) != "SET ")
                { sSQLCmd = sSQLCmd + ", "; }
                sSQLCmd = sSQLCmd + "sd_ProductType = '" + HelperRoutines.MakeStringSQLSafe(SourceBaseUnit.ProductType) + "'";
            }
            else
            {
                if (sSQLCmd.Substring(sSQLCmd.Length - 4, 4) != "SET ")
                { sSQLCmd = sSQLCmd + ", "; }
                sSQLCmd = sSQLCmd + "sd_ProductType = NULL";
            }
            if (SourceBaseUnit.Shape.Length > 0)
            {
                if (sSQLCmd.Substring(sSQLCmd.Length - 4, 4) != "SET ")
                { sSQLCmd = sSQLCmd + ", "; }
                sSQLCmd = sSQLCmd + "sd_Shape = '" + HelperRoutines.MakeStringSQLSafe(SourceBaseUnit.Shape) + "'";
            }
            else
            {
                if (sSQLCmd.Substring(sSQLCmd.Length - 4, 4) != "SET ")
                { sSQLCmd = sSQLCmd + ", "; }
                sSQLCmd = sSQLCmd + "sd_Shape = NULL";
            }
            if (SourceBaseUnit.ProductConfiguration.Length > 0)
            {
                if (sSQLCmd.Substring(sSQLCmd.Length - 4, 4) != "SET ")
                { sSQLCmd = sSQLCmd + ", "; }
                sSQLCmd = sSQLCmd + "sd_ProductConfiguration = '" + HelperRoutines.MakeStringSQLSafe(SourceBaseUnit.ProductConfiguration) + "'";
            }
            else
            {
                if (sSQLCmd.Substring(sSQLCmd.Length - 4, 4) != "SET ")
                { sSQLCmd = sSQLCmd + ", "; }
                sSQLCmd = sSQLCmd + "sd_ProductConfiguration = NULL";
            }
            if (SourceBaseUnit.BaseProductType.Length > 0)
            {
                if (sSQLCmd.Substring(sSQLCmd.Length - 4, 4) != "SET ")
                { sSQLCmd = sSQLCmd + ", "; }
                sSQLCmd = sSQLCmd + "sd_BaseProductType = '" + HelperRoutines.MakeStringSQLSafe(SourceBaseUnit.BaseProductType) + "'";
            }
            else
            {
                if (sSQLCmd.Substring(sSQLCmd.Length - 4, 4) != "SET ")
                { sSQLCmd = sSQLCmd + ", "; }
                sSQLCmd = sSQLCmd + "sd_BaseProductType = NULL";
            }
            if (SourceBaseUnit.SubUnitType.Length > 0)
            {
                if (sSQLCmd.Substring(sSQLCmd.Length - 4, 4) != "SET ")
                { sSQLCmd = sSQLCmd + ", "; }
                sSQLCmd = sSQLCmd + "sd_SubUnitType = '" + HelperRoutines.MakeStringSQLSafe(SourceBaseUnit.SubUnitType) + "'";
            }
            else
            {
                if (sSQLCmd.Substring(sSQLCmd.Length - 4, 4) != "SET ")
                { sSQLCmd = sSQLCmd + ", "; }
                sSQLCmd = sSQLCmd + "sd_SubUnitType = NULL";
            }
            // sd_ID is appended unquoted, so the row is matched on the numeric ID.
            sSQLCmd = sSQLCmd + " WHERE sd_ID = " + SourceBaseUnit.ID;

            iAffectedRows = ExecuteSQLNonQuery(oSettings.ConnectionString, sSQLCmd);

            // ReloadBaseUnitDataSet runs whether or not a row was changed, and before the
            // affected-row count is checked.
            ReloadBaseUnitDataSet();

            if (iAffectedRows > 0)
            { bReturnValue = true; }
            else
            { bReturnValue = false; }
            return bReturnValue;
        }

        /// <summary>
        /// Name and order are always written. The two assembly type columns are written only when a
        /// type is set, so otherwise they keep their stored values. A missing parent, by contrast,
        /// is written as NULL and detaches the assembly.
        /// </summary>
        public bool UpdateAssembly(Assembly SourceAssembly)
		{
			bool bReturnValue=false;
			int iAffectedRows=-1;
			string sSQLCmd;

			sSQLCmd = "UPDATE " + oSettings.AssemblyTableName + " SET ";
				sSQLCmd = sSQLCmd + "asm_Name = '" + HelperRoutines.MakeStringSQLSafe(SourceAssembly.Name) + "'";
				sSQLCmd = sSQLCmd + ", asm_AssemblyOrder = " + SourceAssembly.Order;
				if (HelperRoutines.ObjectExists(SourceAssembly.AssemblyType))
				{
					sSQLCmd = sSQLCmd + ", asm_AssemblyTypeID = " + SourceAssembly.AssemblyType.ID;
					sSQLCmd = sSQLCmd + ", asm_AssemblyTypeEnumIndex = " + SourceAssembly.AssemblyType.EnumIndex;
				}
				if (HelperRoutines.ObjectExists(SourceAssembly.ParentAssembly))
				{ sSQLCmd = sSQLCmd + ", asm_ParentAssemblyID = " + SourceAssembly.ParentAssembly.ID; }
				else
				{ sSQLCmd = sSQLCmd + ", asm_ParentAssemblyID = NULL"; }
				sSQLCmd = sSQLCmd + " WHERE asm_ID = " + SourceAssembly.ID;
			
			// Returns true only when the asm_ID matched a row.
			iAffectedRows = ExecuteSQLNonQuery(oSettings.ConnectionString,sSQLCmd);

			if (iAffectedRows > 0)
			{ bReturnValue = true; }
			else
			{ bReturnValue = false; }
			return bReturnValue;
			
		}

		/// <summary>
		/// Works like UpdateAssembly but has no parent column. inst_Clasification is always
		/// written, and the instruction type columns change only when a type is present.
		/// </summary>
		public bool UpdateInstruction(Instruction SourceInstruction)
		{
			bool bReturnValue=false;
			int iAffectedRows=-1;
			string sSQLCmd;

			sSQLCmd = "UPDATE " + oSettings.InstructionTableName + " SET ";
				sSQLCmd = sSQLCmd + "inst_Name = '" + HelperRoutines.MakeStringSQLSafe(SourceInstruction.Name) + "'";
				sSQLCmd = sSQLCmd + ", inst_InstructionOrder = " + SourceInstruction.Order;
                sSQLCmd = sSQLCmd + ", inst_Clasification = '" + HelperRoutines.MakeStringSQLSafe(SourceInstruction.Clasification) + "'";
				if (HelperRoutines.ObjectExists(SourceInstruction.InstructionType))
				{
					sSQLCmd = sSQLCmd + ", inst_InstructionTypeID = " + SourceInstruction.InstructionType.ID;
					sSQLCmd = sSQLCmd + ", inst_InstructionTypeEnumIndex = " + SourceInstruction.InstructionType.EnumIndex;
				}
				sSQLCmd = sSQLCmd + " WHERE inst_ID = " + SourceInstruction.ID;
			
			iAffectedRows = ExecuteSQLNonQuery(oSettings.ConnectionString,sSQLCmd);

			if (iAffectedRows > 0)
			{ bReturnValue = true; }
			else
			{ bReturnValue = false; }
			return bReturnValue;
			
		}

        /// <summary>
        /// Synchronises the unit-of-measure links of one instruction. Every entry is taken to
        /// belong to the instruction of the first entry, whose ID alone filters the SELECT. An
        /// empty list therefore throws when index 0 is read.
        /// </summary>
        public bool UpdateInstructionToUnitOfMeasure(BindingList<ZALDETIA.BOMGenerator.Logic.BaseObjects.InstructToUOM> oUOMList)
        {
            string sSQLCmd;
            SqlConnection oConnection;
            SqlCommand oSelectCommand;
            SqlDataAdapter oSQLDataAdapter;
            DataSet oBOMDataSet;
            DataRow oNewRecord;
            DataRow[] oDataRows;
            bool bExists;
            bool bReturnValue = false;


            sSQLCmd = "SELECT * FROM BOM_InstructionToUnitOfMeasure WHERE BOM_InstructionToUnitOfMeasure.InstID = @InstID";

            oConnection = new SqlConnection(oSettings.ConnectionString);
            oSelectCommand = new SqlCommand(sSQLCmd, oConnection) { CommandType = CommandType.Text };
            oSelectCommand.Parameters.AddWithValue("@InstID", oUOMList[0].InstructionID);
            oSQLDataAdapter = new SqlDataAdapter(oSelectCommand);
            // The builder attaches to the adapter and generates its INSERT, UPDATE and DELETE
            // commands from the SELECT. The reference is not kept, because the adapter uses the
            // generated commands when Update runs.
            new SqlCommandBuilder(oSQLDataAdapter);

            using (oBOMDataSet = new DataSet())
            {
                // Fill opens and closes the connection on its own; the rows are then edited
                // offline until Update.
                oSQLDataAdapter.Fill(oBOMDataSet, "BOM_InstructionToUnitOfMeasure");
                foreach (ZALDETIA.BOMGenerator.Logic.BaseObjects.InstructToUOM oUOMRec in oUOMList)
                {
                    bExists = false;
                    // Finds the loaded row for this unit of measure, for example with the filter
                    // "UOMID = 5". Rows marked deleted earlier in the loop are not returned, but a
                    // row added earlier for the same UOMID is. A duplicate entry therefore
                    // overwrites the first entry's values in that row.
                    oDataRows = oBOMDataSet.Tables[0].Select("UOMID = " + oUOMRec.UnitOfMeasureID.ToString());
                    // There are four cases: stored and unassigned marks the row deleted; stored
                    // and assigned updates it; missing and unassigned is skipped; missing and
                    // assigned adds a new row.
                    if (oDataRows.Length > 0)
                    {
                        oNewRecord = oBOMDataSet.Tables[0].Rows[oBOMDataSet.Tables[0].Rows.IndexOf(oDataRows[0])];   //set to ourexisting record                        
                        if (!oUOMRec.Assigned)  //assignment was originally there and was cleared
                        {
                            oNewRecord.Delete();
                            continue;
                        }
                        else bExists = true;    //we have the record and it was checked
                    }//if (oDataRows.Length > 0)
                    else
                    {
                        if (!oUOMRec.Assigned)  //we dont have the one and its not being checked we are finished
                        {
                            continue;
                        }
                        oNewRecord = oBOMDataSet.Tables[0].NewRow(); //we have a new record
                    }
                    //populate the record
                    oNewRecord["InstID"] = oUOMRec.InstructionID;
                    oNewRecord["UOMID"] = oUOMRec.UnitOfMeasureID;
                    oNewRecord["RoundingPrecision"] = oUOMRec.Precision;
                    oNewRecord["PrecisionUOM"] = oUOMRec.PrecisionUnitOfMeasure;
                    oNewRecord["RoundingDirection"] = (int)oUOMRec.RoundDirection;
                    // Only new rows are added to the table. An existing row is edited in place,
                    // and the adapter sends it as an UPDATE.
                    if (!bExists)
                    {
                        oBOMDataSet.Tables[0].Rows.Add(oNewRecord);
                    }
                }
                // Update sends every added, changed and deleted row and returns how many rows were
                // written. True needs at least one, so a list that changes nothing returns false.
                int test = oSQLDataAdapter.Update(oBOMDataSet, "BOM_InstructionToUnitOfMeasure");
                if (test > 0)
                {
                    bReturnValue = true;
                }
            }
            return bReturnValue;
        }

        /// <summary>
        /// Copies four fields onto the stored row with this ID. No insert is made: an ID that
        /// matches nothing writes nothing and returns false.
        /// </summary>
        public bool UpdateUnitOfMeasure(ZALDETIA.BOMGenerator.Logic.BaseObjects.UnitOfMeasure oUOM)
        {
            string sSQLCmd;
            SqlConnection oConnection;
            SqlCommand oSelectCommand;
            SqlDataAdapter oSQLDataAdapter;
            DataSet oBOMDataSet;
            DataRow oNewRecord;
            bool bReturnValue = false;
            sSQLCmd = "SELECT * FROM BOM_UnitOfMeasure WHERE BOM_UnitOfMeasure.ID = @ID";

            oConnection = new SqlConnection(oSettings.ConnectionString);
            oSelectCommand = new SqlCommand(sSQLCmd, oConnection) { CommandType = CommandType.Text };
            oSelectCommand.Parameters.AddWithValue("@ID", oUOM.ID);
            oSQLDataAdapter = new SqlDataAdapter(oSelectCommand);
            new SqlCommandBuilder(oSQLDataAdapter);

            using (oBOMDataSet = new DataSet())
            {
                oSQLDataAdapter.Fill(oBOMDataSet, "BOM_UnitOfMeasure");
                {
                    if ((oBOMDataSet.Tables != null) && (oBOMDataSet.Tables.Count > 0) && (oBOMDataSet.Tables[0].Rows != null) && (oBOMDataSet.Tables[0].Rows.Count > 0))
                    {
                        oNewRecord = oBOMDataSet.Tables[0].Rows[0];
                        oNewRecord["Measurement"] = oUOM.Measurement;
                        oNewRecord["MeasureType"] = oUOM.MeasureType;
                        oNewRecord["Description"] = oUOM.Description;
                        oNewRecord["UOMType"] = oUOM.UOMType;
                        
                        int test = oSQLDataAdapter.Update(oBOMDataSet, "BOM_UnitOfMeasure");
                        if (test > 0)
                        { bReturnValue = true; }
                    }
                }
            }

            return bReturnValue;
        }

        /// <summary>
        /// All five columns are rewritten from the part. Text columns are always quoted, so unlike
        /// UpdateBaseUnit an empty value is not turned into NULL.
        /// </summary>
        public bool UpdatePart(Part SourcePart)
		{
			bool bReturnValue=false;
			int iAffectedRows=-1;
			string sSQLCmd;
	
			sSQLCmd = "UPDATE " + oSettings.PartTableName + " SET ";
				sSQLCmd = sSQLCmd + "prt_Name = '" + HelperRoutines.MakeStringSQLSafe(SourcePart.Name) + "'";
				sSQLCmd = sSQLCmd + ", prt_Description = '" + HelperRoutines.MakeStringSQLSafe(SourcePart.Description) + "'";
				sSQLCmd = sSQLCmd + ", prt_PartOrder = " + SourcePart.Order;
				sSQLCmd = sSQLCmd + ", prt_UnitOfMeasure = '" + HelperRoutines.MakeStringSQLSafe(SourcePart.UnitOfMeasure) + "'";
				sSQLCmd = sSQLCmd + ", prt_LeadTime = '" + HelperRoutines.MakeStringSQLSafe(SourcePart.LeadTime) + "'";
				sSQLCmd = sSQLCmd + " WHERE prt_ID = " + SourcePart.ID;

			iAffectedRows = ExecuteSQLNonQuery(oSettings.ConnectionString,sSQLCmd);

			if (iAffectedRows > 0)
			{ bReturnValue = true; }
			else
			{ bReturnValue = false; }
			return bReturnValue;
			
		}

		/// <summary>
		/// The table name is fixed here, not read from oSettings as in the other updates.
		/// </summary>
		public bool UpdateRoutingCode(RoutingCode SourceRoutingCode)
		{
			bool bReturnValue=false;
			int iAffectedRows=-1;
			string sSQLCmd;
	
			sSQLCmd = "UPDATE " + "BOM_RoutingCodes" + " SET ";
				sSQLCmd = sSQLCmd + "rc_Code = '" + HelperRoutines.MakeStringSQLSafe(SourceRoutingCode.Code) + "'";
				sSQLCmd = sSQLCmd + ", rc_Order = " + SourceRoutingCode.Order;
			
				sSQLCmd = sSQLCmd + " WHERE rc_ID = " + SourceRoutingCode.ID;

			iAffectedRows = ExecuteSQLNonQuery(oSettings.ConnectionString,sSQLCmd);

			if (iAffectedRows > 0)
			{ bReturnValue = true; }
			else
			{ bReturnValue = false; }
			return bReturnValue;
			
		}

		/// <summary>
		/// Rewrites the name and enumeration index of the assembly type row with this at_ID.
		/// </summary>
		public bool UpdateAssemblyType(ZALDETIA.BOMGenerator.Logic.Other.AssemblyType SourceAssemblyType)
		{
			bool bReturnValue=false;
			int iAffectedRows=-1;
			string sSQLCmd;

			sSQLCmd = "UPDATE " + oSettings.AssemblyTypeTableName + " SET ";
				sSQLCmd = sSQLCmd + "at_Name = '" + HelperRoutines.MakeStringSQLSafe(SourceAssemblyType.Name) + "'";
				sSQLCmd = sSQLCmd + ", at_EnumerationIndex = " + SourceAssemblyType.EnumIndex;
				sSQLCmd = sSQLCmd + " WHERE at_ID = " + SourceAssemblyType.ID;
			
			iAffectedRows = ExecuteSQLNonQuery(oSettings.ConnectionString,sSQLCmd);

			if (iAffectedRows > 0)
			{ bReturnValue = true; }
			else
			{ bReturnValue = false; }
			return bReturnValue;
			
		}

		/// <summary>
		/// Same pattern as UpdateAssemblyType, using the instruction type table and the it_
		/// columns.
		/// </summary>
		public bool UpdateInstructionType(ZALDETIA.BOMGenerator.Logic.Other.InstructionType SourceInstructionType)
		{
			bool bReturnValue=false;
			int iAffectedRows=-1;
			string sSQLCmd;

			sSQLCmd = "UPDATE " + oSettings.InstructionTypeTableName + " SET ";
				sSQLCmd = sSQLCmd + "it_Name = '" + HelperRoutines.MakeStringSQLSafe(SourceInstructionType.Name) + "'";
				sSQLCmd = sSQLCmd + ", it_EnumerationIndex = " + SourceInstructionType.EnumIndex;
				sSQLCmd = sSQLCmd + " WHERE it_ID = " + SourceInstructionType.ID;
			
			iAffectedRows = ExecuteSQLNonQuery(oSettings.ConnectionString,sSQLCmd);

			if (iAffectedRows > 0)
			{ bReturnValue = true; }
			else
			{ bReturnValue = false; }
			return bReturnValue;			
		}		

		/// <summary>
		/// Function parameters are flattened into one string: parameters are separated by "::", and
		/// each name is followed by "||value" for every standard value. Example: A with values x
		/// and y, then B with none, gives "A||x||y::B". A function with no parameters stores NULL.
		/// </summary>
		public bool UpdateVirtualFunction(VirtualFunction oSourceVirtualFunction)
		{
			bool bReturnValue=false;
			int iAffectedRows=-1;
			string sSQLCmd;
						
			sSQLCmd = "UPDATE " + oSettings.VirtualFunctionTableName + " SET ";

			sSQLCmd = sSQLCmd + "vf_Name = '" + HelperRoutines.MakeStringSQLSafe(oSourceVirtualFunction.Name) + "'";
			sSQLCmd = sSQLCmd + ", vf_FunctionName = '" + HelperRoutines.MakeStringSQLSafe(oSourceVirtualFunction.FunctionName) + "'";

			if (oSourceVirtualFunction.FunctionParameters.Count > 0)
			{
				sSQLCmd = sSQLCmd + ", vf_FunctionParametersString = '";
				for (int i=0; i<oSourceVirtualFunction.FunctionParameters.Count;i++ )
				{
					if (i>0)
					{ sSQLCmd = sSQLCmd + "::"; }
					sSQLCmd = sSQLCmd + HelperRoutines.MakeStringSQLSafe(oSourceVirtualFunction.FunctionParameters[i].ParameterName);
					// A parameter whose StandardValues is null contributes only its name, the same
					// as one with an empty array.
					if (oSourceVirtualFunction.FunctionParameters[i].StandardValues != null)
					{
					for (int j=0; j< oSourceVirtualFunction.FunctionParameters[i].StandardValues.Length;j++)
					{
						     sSQLCmd = sSQLCmd + "||";
							 sSQLCmd = sSQLCmd + HelperRoutines.MakeStringSQLSafe(oSourceVirtualFunction.FunctionParameters[i].StandardValues[j]);
					}
					}
				}
				sSQLCmd = sSQLCmd + "'";
			}
			else
			{ sSQLCmd = sSQLCmd + ", vf_FunctionParametersString = NULL"; }
			sSQLCmd = sSQLCmd + ", vf_Script = '" + HelperRoutines.MakeStringSQLSafe(oSourceVirtualFunction.Script) + "'";		

			if (oSourceVirtualFunction.RepositoryFunction)
			{ sSQLCmd = sSQLCmd + ", vf_RepositoryFunction = 1"; }
			else
			{ sSQLCmd = sSQLCmd + ", vf_RepositoryFunction = 0"; }
			// An empty RepositoryVersion leaves the stored version unchanged rather than clearing
			// it. The property must not be null, since Length is read on it.
			if (oSourceVirtualFunction.RepositoryVersion.Length > 0)
			{
				sSQLCmd = sSQLCmd + ", vf_RepositoryVersion = '" + HelperRoutines.MakeStringSQLSafe(oSourceVirtualFunction.RepositoryVersion) + "'";
			}
			sSQLCmd = sSQLCmd + " WHERE vf_ID = " + oSourceVirtualFunction.ID;			


			iAffectedRows = ExecuteSQLNonQuery(oSettings.ConnectionString,sSQLCmd);

			if (iAffectedRows > 0)
			{ bReturnValue = true; }
			else
			{ bReturnValue = false; }
			return bReturnValue;

		}

		/// <summary>
		/// Rewrites the name, identifier, description and script of the stored procedure row with
		/// this sp_ID.
		/// </summary>
		public bool UpdateStoredProcedure(StoredProcedure oSourceStoredProcedure)
		{
			bool bReturnValue=false;
			int iAffectedRows=-1;
			string sSQLCmd;
						
			sSQLCmd = "UPDATE " + oSettings.StoredProcedureTableName + " SET ";

			sSQLCmd = sSQLCmd + "sp_Name = '" + HelperRoutines.MakeStringSQLSafe(oSourceStoredProcedure.Name) + "'";
			sSQLCmd = sSQLCmd + ", sp_ProcedureIdentifier = '" + HelperRoutines.MakeStringSQLSafe(oSourceStoredProcedure.ProcedureIdentifier) + "'";
			sSQLCmd = sSQLCmd + ", sp_Description = '" + HelperRoutines.MakeStringSQLSafe(oSourceStoredProcedure.Description) + "'";
			sSQLCmd = sSQLCmd + ", sp_Script = '" + HelperRoutines.MakeStringSQLSafe(oSourceStoredProcedure.Script) + "'";
			sSQLCmd = sSQLCmd + " WHERE sp_ID = " + oSourceStoredProcedure.ID;			


			iAffectedRows = ExecuteSQLNonQuery(oSettings.ConnectionString,sSQLCmd);

			if (iAffectedRows > 0)
			{ bReturnValue = true; }
			else
			{ bReturnValue = false; }
			return bReturnValue;

		}

        /// <summary>
        /// The rule type is stored as text. Compound rules are written as 'SelectCaseCompoundRule'
        /// or 'IfThenElseCompoundRule' according to their compound type; any other type is written
        /// as its enum name.
        /// </summary>
        public bool UpdateValueRule(IValueRule SourceValueRule)
		{
			bool bReturnValue=false;
			int iAffectedRows=-1;
			string sSQLCmd;
						
			sSQLCmd = "UPDATE " + oSettings.ValueRuleTableName + " SET ";

			sSQLCmd = sSQLCmd + "vr_Name = '" + HelperRoutines.MakeStringSQLSafe(SourceValueRule.Name) + "'";
			sSQLCmd = sSQLCmd + ", vr_RuleType = ";
				if (SourceValueRule.RuleType == ValueRuleTypes.Compound)
				{
                    if (((ICompoundValueRule)SourceValueRule).CompoundValueRuleType == CompoundValueRuleTypes.SelectCase)
					{ sSQLCmd = sSQLCmd + "'SelectCaseCompoundRule'"; }
                    else if (((ICompoundValueRule)SourceValueRule).CompoundValueRuleType == CompoundValueRuleTypes.IfThenElse)
					{ sSQLCmd = sSQLCmd + "'IfThenElseCompoundRule'"; }
				}
				else
				{ sSQLCmd = sSQLCmd + "'" + HelperRoutines.MakeStringSQLSafe(SourceValueRule.RuleType.ToString()) + "'"; }

			if (SourceValueRule.Standard)
			{ sSQLCmd = sSQLCmd + ", vr_StandardRule = 1"; }
			else
			{ sSQLCmd = sSQLCmd + ", vr_StandardRule = 0"; }
			
			// vr_Value is written only for StandardRule rules, and vr_ConjunctionLogic only for
			// compound ones. The casts rely on the rule type matching the object's actual class.
			if (SourceValueRule.RuleType == ValueRuleTypes.StandardRule)
			{ sSQLCmd = sSQLCmd + ", vr_Value = '" + HelperRoutines.MakeStringSQLSafe(((StandardValueRule)SourceValueRule).Value) + "'"; }

			if (SourceValueRule.RuleType == ValueRuleTypes.Compound)
			{ sSQLCmd = sSQLCmd + ", vr_ConjunctionLogic = '" + HelperRoutines.MakeStringSQLSafe(((ICompoundValueRule)SourceValueRule).ConjunctionLogic) + "'"; }

            sSQLCmd = sSQLCmd + "WHERE vr_ID = " + SourceValueRule.ID;			

			iAffectedRows = ExecuteSQLNonQuery(oSettings.ConnectionString,sSQLCmd);

			if (iAffectedRows > 0)
			{ bReturnValue = true; }
			else
			{ bReturnValue = false; }
			return bReturnValue;

		}
	

		#endregion Update's 




		#region Shape Functions


		/// <summary>
		/// Reads every row of BOM_WindowShapes into a list. No rows gives an empty list, not null.
		/// </summary>
		public ShapeList GetAllStandardShapes()
		{
			ShapeList oShapeList = new ShapeList();

			DataSet oDataSet = new DataSet();
			oDataSet  = ExecuteSQLQuery(oSettings.ConnectionString, "SELECT * FROM BOM_WindowShapes");
            if (HelperRoutines.DataSetHasRecords(oDataSet))
            {
                Shape oShape;
                foreach (DataRow oDataRow in oDataSet.Tables[0].Rows)
                {
                    oShape = new Shape();
                    // A shape's ID and Name both come from wsh_ShapeName, so the ID is the shape
                    // name itself. Two rows with the same name yield two equal shapes.
                    oShape.ID = oDataRow["wsh_ShapeName"].ToString();
                    oShape.Name = oDataRow["wsh_ShapeName"].ToString();
                    oShapeList.Add(oShape);
                }
            }
			return oShapeList;
		}



		#endregion Shape Functions 


    }
	
	



}
