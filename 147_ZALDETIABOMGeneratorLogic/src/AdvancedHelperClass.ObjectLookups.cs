/*
 * Turns rows from in-memory DataSets and from ad hoc SQL queries into the BOM domain objects: base
 * units, assemblies, instructions, parts, routing codes, their types, value rules, virtual
 * functions and stored procedures. Most lookups run DataTable.Select on a DataSet field held by
 * the class, with the id concatenated into the filter. Value rules, parameter links, scripts and
 * assignments are instead queried through ExecuteSQLQuery with the connection string from
 * settings. GetValueRule is the hub: it builds the concrete rule class from one joined row and,
 * for select-case rules, parses a delimited string, recursing into itself for nested rules and
 * filling function parameters by position. The DataSet fields must already hold a table at index 0
 * before any Select-based lookup runs.
 */
using System;
using System.Collections.Generic;
using System.Data;
using ZALDETIA.BOMGenerator.Logic.BaseObjects;
using ZALDETIA.BOMGenerator.Logic.Other;
using ZALDETIA.BOMGenerator.Logic.DataObjects.ValueObjects;
using ZALDETIA.BOMGenerator.Logic.DataObjects;
using ZALDETIA.BOMGenerator.Logic.DataObjects.VirtualFunctionObjects;
using ZALDETIA.BOMGenerator.Logic.DataObjects.StoredProcedureObjects;

namespace ZALDETIA.BOMGenerator.Logic
{
    /// <summary>
    /// This class is used to acquire information about the 
    /// advanced BOM generating functionality.
    /// </summary>
    public partial class AdvancedHelperClass
    {
        /// <summary>
        /// Method that gets the list of Standard Value Rules that are loaded into the system.  
        /// Standard Rules are rules that are defined as standard and can be assigned to types of 
        /// Assemblies, Instructions, or Assembly/Instruction combinations.  Because these items 
        /// can be assigned multiple Standard Rules, we will need to iterate through the list 
        /// to ensure the correct rule is loaded.  Typically this is a straight 1 to 1 
        /// correlation.  You will also need to iterate through the list in the event that the 
        /// rule is a function lookup rule.
        /// </summary>
        /// <returns>
        /// List of IValueRule.
        /// </returns>
        public IValueRuleList GetAllStandardValueRules()
        {
            IValueRuleList oList = new IValueRuleList();
            string sQuery;
            DataSet oDataSet;

            // Only the ids matter here: each matching rule is read again in full by GetValueRule,
            // so every standard rule costs one more query.
            sQuery = "SELECT * FROM " + this.oSettings.ValueRuleTableName
                            + " WHERE vr_StandardRule = 1";

            oDataSet = ExecuteSQLQuery(this.oSettings.ConnectionString, sQuery);

            // With no matching rows the list stays empty and the loop below does nothing.
            if (HelperRoutines.DataSetHasRecords(oDataSet))
            {
                foreach (DataRow oDataRow in oDataSet.Tables[0].Rows)
                {
                    // GetValueRule picks the concrete rule class from vr_RuleType and attaches any
                    // linked virtual function or stored procedure, but it does not fill function
                    // parameter values.
                    oList.Add(GetValueRule(oDataRow["vr_ID"].ToString()));
                }
            }

            // Parameter values are filled in a second pass, after every rule has been built; each
            // function-lookup rule issues its own query against the link table.
            foreach (IValueRule oIValueRule in oList)
            {
                if (oIValueRule.RuleType == ValueRuleTypes.FunctionLookup)
                {
                    // Writes the stored "::"-separated values into the rule's AssignedFunction
                    // parameters by position.
                    NewSetVirtualFunctionParameterValues((FunctionLookupValueRule)oIValueRule);
                }
            }

            return oList;
        }

        /// <summary>
        /// Gets a particular BaseUnit object based on its short description id.
        /// </summary>
        /// <param name="ShortDescriptionID">The id of the base unit.</param>
        /// <returns>
        /// BaseUnit.
        /// </returns>
        public BaseUnit GetBaseUnit(string ShortDescriptionID)
        {
            // The ID is set even when no row matches, so callers get an object whose other fields
            // keep their constructor defaults rather than null.
            BaseUnit oBaseUnit = new BaseUnit();

            //Query for object
            DataRow[] oDataRows;

            // The id goes straight into the DataTable filter expression, so it must be a valid
            // literal there: "12" gives the filter sd_ID = 12, while text that is not a valid
            // expression makes Select throw.
            oDataRows = this.oBaseUnitDataSet.Tables[0].Select("sd_ID = " + ShortDescriptionID);

            oBaseUnit.ID = ShortDescriptionID;

            // One row is expected per id; if several matched, each pass overwrites the fields and
            // the last row wins.
            foreach (DataRow oDataRow in oDataRows)
            {
                oBaseUnit.ShortDescription = oDataRow["sd_ShortDescription"].ToString();
                oBaseUnit.Series = oDataRow["sd_Series"].ToString();
                oBaseUnit.ProductType = oDataRow["sd_ProductType"].ToString();
                oBaseUnit.Shape = oDataRow["sd_Shape"].ToString();
                oBaseUnit.ProductConfiguration = oDataRow["sd_ProductConfiguration"].ToString();
                oBaseUnit.BaseProductType = oDataRow["sd_BaseProductType"].ToString();
                oBaseUnit.SubUnitType = oDataRow["sd_SubUnitType"].ToString();
                // The direct (int) cast needs sd_DescriptionTypeID to be an Int32 column; the id
                // is then translated to the enum by name through the base unit types table.
                oBaseUnit.Type = GetBaseUnitTypeFromID((int)oDataRow["sd_DescriptionTypeID"]);
            }

            return oBaseUnit;
        }

        /// <summary>
        /// Gets a particular Assembly from the repository.
        /// </summary>
        /// <param name="AssemblyID">The id of the assembly.</param>
        /// <returns>
        /// Assembly.
        /// </returns>
        public Assembly GetAssembly(string AssemblyID)
        {
            // Returned with its ID set even when no row matches.
            Assembly oAssembly = new Assembly();

            //Query for object
            DataRow[] oDataRows;

            oDataRows = this.oAssembliesDataSet.Tables[0].Select("asm_ID = " + AssemblyID);

            oAssembly.ID = AssemblyID;

            foreach (DataRow oDataRow in oDataRows)
            {
                oAssembly.Name = oDataRow["asm_Name"].ToString();
                // Convert.ToInt32 throws on DBNull, so asm_AssemblyOrder must be filled for every
                // assembly row.
                oAssembly.Order = Convert.ToInt32(oDataRow["asm_AssemblyOrder"]);
                // The type comes from the cached assembly types table, not from another query.
                oAssembly.AssemblyType = GetAssemblyType(oDataRow["asm_AssemblyTypeID"].ToString());

                // A DBNull parent id converts to an empty string, so an assembly with no parent
                // stops the recursion here.
                if (oDataRow["asm_ParentAssemblyID"].ToString().Length > 0)
                {
                    //Recurse and get the parent
                    oAssembly.ParentAssembly = GetAssembly(oDataRow["asm_ParentAssemblyID"].ToString());
                }
            }

            return oAssembly;
        }

        /// <summary>
        /// Gets a particular Instruction from the repository.
        /// </summary>
        /// <param name="InstructionID">The id of the instruction .</param>
        /// <returns>
        /// Instruction.
        /// </returns>
        public Instruction GetInstruction(string InstructionID)
        {
            // Returned with its ID set even when no row matches; Clasification then stays at its
            // default, which GetAssignedAssemblyInstructions relies on to filter such entries out.
            Instruction oInstruction = new Instruction();

            //Query for object
            DataRow[] oDataRows;

            oDataRows = this.oInstructionsDataSet.Tables[0].Select("inst_ID = " + InstructionID);

            oInstruction.ID = InstructionID;

            foreach (DataRow oDataRow in oDataRows)
            {
                oInstruction.Name = oDataRow["inst_Name"].ToString();
                oInstruction.Order = Convert.ToInt32(oDataRow["inst_InstructionOrder"]);
                // Compared later against "Assembly" and "Both" when instructions are gathered for
                // an assembly.
                oInstruction.Clasification = oDataRow["inst_Clasification"].ToString();

                // The type is resolved only when an id is present; otherwise InstructionType keeps
                // its constructor default.
                if (oDataRow["inst_InstructionTypeID"].ToString().Length > 0)
                {
                    oInstruction.InstructionType = GetInstructionType(oDataRow["inst_InstructionTypeID"].ToString());
                }
            }

            return oInstruction;
        }

        /// <summary>
        /// Gets a Part object based on its id.
        /// </summary>
        /// <param name="PartID">The part's id.</param>
        /// <returns>
        /// Part.
        /// </returns>
        public Part GetPart(string PartID)
        {
            Part oPart = new Part();

            //Query for object
            DataRow[] oDataRows;

            // Same lookup pattern as the other cached tables: "prt_ID = " plus the id, matched
            // against oPartDataSet.
            oDataRows = this.oPartDataSet.Tables[0].Select("prt_ID = " + PartID);

            oPart.ID = PartID;

            foreach (DataRow oDataRow in oDataRows)
            {
                oPart.Name = oDataRow["prt_Name"].ToString();
                oPart.Description = oDataRow["prt_Description"].ToString();
                // Convert.ToInt32 throws on DBNull, so prt_PartOrder must be filled.
                oPart.Order = Convert.ToInt32(oDataRow["prt_PartOrder"]);
                oPart.UnitOfMeasure = oDataRow["prt_UnitOfMeasure"].ToString();
                // LeadTime is kept as text, not parsed into a number or duration.
                oPart.LeadTime = oDataRow["prt_LeadTime"].ToString();
            }

            return oPart;
        }

        /// <summary>
        /// Gets a RoutingCode object based on the id.
        /// </summary>
        /// <param name="RoutineCodeID">The id of the routing code.</param>
        /// <returns>
        /// RoutingCode.
        /// </returns>
        public RoutingCode GetRoutingCode(string RoutineCodeID)
        {
            RoutingCode oRoutingCode = new RoutingCode();

            //Query for object
            DataRow[] oDataRows;

            // Looks up the id in the cached routing codes table; the ID is kept even if nothing
            // matches.
            oDataRows = this.oRoutingCodesDataSet.Tables[0].Select("rc_ID = " + RoutineCodeID);

            oRoutingCode.ID = RoutineCodeID;

            foreach (DataRow oDataRow in oDataRows)
            {
                oRoutingCode.Code = oDataRow["rc_Code"].ToString();
                oRoutingCode.Order = Convert.ToInt32(oDataRow["rc_Order"]);
            }

            return oRoutingCode;
        }

        /// <summary>
        /// Gets an AssemblyType object based on the id.
        /// </summary>
        /// <param name="AssemblyTypeID">The id of the assembly.</param>
        /// <returns>
        /// AssemblyType.
        /// </returns>
        public AssemblyType GetAssemblyType(string AssemblyTypeID)
        {
            AssemblyType oAssemblyType = new AssemblyType();

            //Query for object
            DataRow[] oDataRows;

            oDataRows = this.oAssemblyTypesDataSet.Tables[0].Select("at_ID = " + AssemblyTypeID);

            oAssemblyType.ID = AssemblyTypeID;

            foreach (DataRow oDataRow in oDataRows)
            {
                oAssemblyType.Name = oDataRow["at_Name"].ToString();
                // Convert.ToInt16 needs a value from -32768 to 32767; a larger value throws an
                // OverflowException.
                oAssemblyType.EnumIndex = Convert.ToInt16(oDataRow["at_EnumerationIndex"]);
            }

            return oAssemblyType;
        }

        /// <summary>
        /// Gets an InstructionType object based on the id.
        /// </summary>
        /// <param name="InstructionTypeID">The id of the instruction.</param>
        /// <returns>
        /// InstructionType.
        /// </returns>
        public InstructionType GetInstructionType(string InstructionTypeID)
        {
            InstructionType oInstructionType = new InstructionType();

            //Query for object
            DataRow[] oDataRows;

            oDataRows = this.oInstructionTypesDataSet.Tables[0].Select("it_ID = " + InstructionTypeID);

            oInstructionType.ID = InstructionTypeID;

            foreach (DataRow oDataRow in oDataRows)
            {
                oInstructionType.Name = oDataRow["it_Name"].ToString();
                // Convert.ToInt16 limits the stored index to the range of a short, as for assembly
                // types.
                oInstructionType.EnumIndex = Convert.ToInt16(oDataRow["it_EnumerationIndex"]);
            }

            return oInstructionType;
        }


        /// <summary>
        /// Method to get a value rule based on its id.
        /// </summary>
        /// <param name="ValueRuleID">The id of the value rule.</param>
        /// <returns>An IValueRule object.</returns>
        public IValueRule GetValueRule(string ValueRuleID)
        {
            // Stays null when no row is found or when vr_RuleType holds text that none of the
            // cases below match.
            IValueRule oReturnValueRule = null;

            string sQuery;
            DataSet oDataSet;

            // The LEFT JOINs keep the rule row even when it has no function or procedure link; the
            // link columns are then DBNull, which the checks below test for.
            sQuery = "SELECT * FROM " + this.Settings.ValueRuleTableName + " LEFT JOIN "
                + this.Settings.ValueRuleToVirtualFunctionTableName + " ON " + this.Settings.ValueRuleTableName + ".vr_ID = " +
                this.Settings.ValueRuleToVirtualFunctionTableName + ".vr2vf_ValueRuleID LEFT JOIN " + this.Settings.ValueRuleToStoredProcedureTableName
                + " ON " + this.Settings.ValueRuleTableName + ".vr_ID = " + this.Settings.ValueRuleToStoredProcedureTableName
                + ".vr2sp_ValueRuleID WHERE " + this.Settings.ValueRuleTableName + ".vr_ID = " + ValueRuleID;

            oDataSet = ExecuteSQLQuery(this.Settings.ConnectionString, sQuery);

            // Only the first row is read; if a rule had several link rows, the others are ignored.
            if (oDataSet.Tables.Count > 0 && oDataSet.Tables[0].Rows.Count > 0)
            {
                DataRow oDataRow = oDataSet.Tables[0].Rows[0];

                // The stored type text must match one of these strings exactly, including case.
                switch (oDataRow["vr_RuleType"].ToString())
                {
                    case "StandardRule":
                        oReturnValueRule = new StandardValueRule();
                        break;
                    case "FunctionLookup":
                        oReturnValueRule = new FunctionLookupValueRule();
                        break;
                    case "StoredProcedure":
                        oReturnValueRule = new StoredProcedureValueRule();
                        break;
                    case "SelectCaseCompoundRule":
                        oReturnValueRule = new SelectCaseCompoundLogic();
                        break;
                    case "IfThenElseCompoundRule":
                        oReturnValueRule = new IfThenElseCompoundLogic();
                        break;
                    case "CustomLogic":
                        oReturnValueRule = new CustomLogicValueRule();
                        break;
                    // An unrecognized type returns null at once, without ID or name set.
                    default:
                        return oReturnValueRule;
                }

                oReturnValueRule.ID = ValueRuleID;
                oReturnValueRule.Name = oDataRow["vr_Name"].ToString();

                // Convert.ToBoolean accepts a bit or integer column: 0 gives false, any other
                // number true.
                oReturnValueRule.Standard = Convert.ToBoolean(oDataRow["vr_StandardRule"]);

                // Only a plain standard rule carries a literal vr_Value, passed in through
                // SetValue.
                if (oReturnValueRule.RuleType == ValueRuleTypes.StandardRule)
                {
                    ((StandardValueRule)oReturnValueRule).SetValue(oDataRow["vr_Value"].ToString());
                }

                // A function-lookup rule with no link row keeps AssignedFunction unset; its
                // parameter values are filled later by the callers, not here.
                if (oReturnValueRule.RuleType == ValueRuleTypes.FunctionLookup && oDataRow["vr2vf_ID"] != System.DBNull.Value)
                {
                    ((FunctionLookupValueRule)oReturnValueRule).AssignedFunction = GetVirtualFunction(oDataRow["vr2vf_VirtualFunctionID"].ToString());
                }

                // Likewise, a stored-procedure rule with no link row has no
                // AssignedStoredProcedure.
                if (oReturnValueRule.RuleType == ValueRuleTypes.StoredProcedure && oDataRow["vr2sp_ID"] != System.DBNull.Value)
                {
                    ((StoredProcedureValueRule)oReturnValueRule).AssignedStoredProcedure = GetStoredProcedure(oDataRow["vr2sp_StoredProcedureID"].ToString());
                }


                // vr_ConjunctionLogic holds parts separated by "|", each split on ":" with a
                // leading tag: S names the select rule, C gives a case option and a case value, F
                // names the final rule. For example, "S:7|C:1[STDVAL]:9|F:0[STDVAL]" selects on
                // rule 7, has one case with literal option 1 and value from rule 9, and a literal
                // final value 0.
                if (oReturnValueRule.RuleType == ValueRuleTypes.Compound && oDataRow["vr_ConjunctionLogic"] != System.DBNull.Value)
                {
                    // StringSplitOptions.None keeps empty parts; an empty part has tag "", which
                    // matches no case and is skipped.
                    string[] sParts = oDataRow["vr_ConjunctionLogic"].ToString().Split(new string[] { "|" }, StringSplitOptions.None);

                    string[] sParts2;

                    foreach (string sIndividualPart in sParts)
                    {
                        sParts2 = sIndividualPart.Split(new string[] { ":" }, StringSplitOptions.None);

                        // Parts with an unknown tag fall through the switch and are ignored.
                        switch (sParts2[0])
                        {
                            case "S": //Is the select condition

                                // A token holding the [STDVAL] marker is a literal: only the first
                                // marker is removed, so "5[STDVAL]" becomes the value "5". Without
                                // the marker the token is read as a value rule id.
                                if (sParts2[1].Contains("[STDVAL]"))
                                {
                                    ((SelectCaseCompoundLogic)oReturnValueRule).SelectValueRule = new StandardValueRule();

                                    ((StandardValueRule)((SelectCaseCompoundLogic)oReturnValueRule).SelectValueRule).Value =
                                        sParts2[1].Remove(sParts2[1].IndexOf("[STDVAL]"),
                                        "[STDVAL]".Length);
                                }
                                else
                                {
                                    ((SelectCaseCompoundLogic)oReturnValueRule).SelectValueRule = GetValueRule(sParts2[1]);

                                    // A nested rule comes back from the recursive GetValueRule
                                    // without parameter values, so a function-lookup rule gets
                                    // them filled here.
                                    if (((SelectCaseCompoundLogic)oReturnValueRule).SelectValueRule.RuleType == ValueRuleTypes.FunctionLookup)
                                    {
                                        // A fresh list of all virtual functions is loaded for each
                                        // nested function-lookup rule.
                                        VirtualFunctionList oFunctions = GetAllVirtualFunctions();

                                        // Writes this rule's stored parameter values, by position,
                                        // into both the matching list entry and the rule's own
                                        // AssignedFunction.
                                        SetVirtualFunctionParameterValues(((SelectCaseCompoundLogic)oReturnValueRule).SelectValueRule, oFunctions);

                                        // Then finds the list entry for the assigned function's ID
                                        // and copies each parameter value across by parameter
                                        // name.
                                        foreach (VirtualFunctionParameter oParameter in oFunctions[((FunctionLookupValueRule)((SelectCaseCompoundLogic)oReturnValueRule).SelectValueRule).AssignedFunction.ID].FunctionParameters)
                                        {
                                            ((FunctionLookupValueRule)((SelectCaseCompoundLogic)oReturnValueRule).SelectValueRule).AssignedFunction.FunctionParameters[oParameter.ParameterName].ParameterValue = oParameter.ParameterValue;
                                        }
                                    }
                                }
                                break;
                            case "C": //Is a case
                                // A C part must have the form C:option:value, because index 2 is
                                // read below. Cases are appended in the order they appear in the
                                // string.
                                CaseElement oNewCaseElement = new CaseElement();

                                // The option side follows the same rules as the select token: a
                                // literal when the marker is present, otherwise a rule id loaded
                                // recursively.
                                if (sParts2[1].Contains("[STDVAL]"))
                                {
                                    oNewCaseElement.CaseOptionValueRule = new StandardValueRule();

                                    ((StandardValueRule)oNewCaseElement.CaseOptionValueRule).Value =
                                        sParts2[1].Remove(sParts2[1].IndexOf("[STDVAL]"),
                                        "[STDVAL]".Length);
                                }
                                else
                                {
                                    oNewCaseElement.CaseOptionValueRule = GetValueRule(sParts2[1]);

                                    if (oNewCaseElement.CaseOptionValueRule.RuleType == ValueRuleTypes.FunctionLookup)
                                    {
                                        VirtualFunctionList oFunctions = GetAllVirtualFunctions();

                                        SetVirtualFunctionParameterValues(oNewCaseElement.CaseOptionValueRule, oFunctions);

                                        foreach (VirtualFunctionParameter oParameter in oFunctions[((FunctionLookupValueRule)oNewCaseElement.CaseOptionValueRule).AssignedFunction.ID].FunctionParameters)
                                        {
                                            ((FunctionLookupValueRule)oNewCaseElement.CaseOptionValueRule).AssignedFunction.FunctionParameters[oParameter.ParameterName].ParameterValue = oParameter.ParameterValue;
                                        }
                                    }
                                }

                                // The value side is parsed the same way as the option side.
                                if (sParts2[2].Contains("[STDVAL]"))
                                {
                                    oNewCaseElement.CaseValueValueRule = new StandardValueRule();

                                    ((StandardValueRule)oNewCaseElement.CaseValueValueRule).Value =
                                        sParts2[2].Remove(sParts2[2].IndexOf("[STDVAL]"),
                                        "[STDVAL]".Length);
                                }
                                else
                                {
                                    oNewCaseElement.CaseValueValueRule = GetValueRule(sParts2[2]);

                                    if (oNewCaseElement.CaseValueValueRule.RuleType == ValueRuleTypes.FunctionLookup)
                                    {
                                        VirtualFunctionList oFunctions = GetAllVirtualFunctions();

                                        SetVirtualFunctionParameterValues(oNewCaseElement.CaseValueValueRule, oFunctions);

                                        foreach (VirtualFunctionParameter oParameter in oFunctions[((FunctionLookupValueRule)oNewCaseElement.CaseValueValueRule).AssignedFunction.ID].FunctionParameters)
                                        {
                                            ((FunctionLookupValueRule)oNewCaseElement.CaseValueValueRule).AssignedFunction.FunctionParameters[oParameter.ParameterName].ParameterValue = oParameter.ParameterValue;
                                        }
                                    }
                                }

                                ((SelectCaseCompoundLogic)oReturnValueRule).CaseElements.Add(oNewCaseElement);

                                break;
                            // The final rule is parsed like the select rule.
                            case "F": //Is the final
                                if (sParts2[1].Contains("[STDVAL]"))
                                {
                                    ((SelectCaseCompoundLogic)oReturnValueRule).FinalValueRule = new StandardValueRule();

                                    ((StandardValueRule)((SelectCaseCompoundLogic)oReturnValueRule).FinalValueRule).Value =
                                        sParts2[1].Remove(sParts2[1].IndexOf("[STDVAL]"),
                                        "[STDVAL]".Length);
                                }
                                else
                                {
                                    ((SelectCaseCompoundLogic)oReturnValueRule).FinalValueRule = GetValueRule(sParts2[1]);

                                    if (((SelectCaseCompoundLogic)oReturnValueRule).FinalValueRule.RuleType == ValueRuleTypes.FunctionLookup)
                                    {
                                        VirtualFunctionList oFunctions = GetAllVirtualFunctions();

                                        SetVirtualFunctionParameterValues(((SelectCaseCompoundLogic)oReturnValueRule).FinalValueRule, oFunctions);

                                        foreach (VirtualFunctionParameter oParameter in oFunctions[((FunctionLookupValueRule)((SelectCaseCompoundLogic)oReturnValueRule).FinalValueRule).AssignedFunction.ID].FunctionParameters)
                                        {
                                            ((FunctionLookupValueRule)((SelectCaseCompoundLogic)oReturnValueRule).FinalValueRule).AssignedFunction.FunctionParameters[oParameter.ParameterName].ParameterValue = oParameter.ParameterValue;
                                        }
                                    }
                                }
                                break;
                        }
                    }
                }


                // These three columns must be filled for custom-logic rules, since
                // Convert.ToBoolean and Convert.ToDateTime throw on DBNull.
                if (oReturnValueRule.RuleType == ValueRuleTypes.CustomLogic)
                {
                    ((CustomLogicValueRule)oReturnValueRule).Notes = oDataRow["vr_CustomLogicNotes"].ToString();
                    ((CustomLogicValueRule)oReturnValueRule).Added = Convert.ToBoolean(oDataRow["vr_CustomLogicAdded"]);
                    ((CustomLogicValueRule)oReturnValueRule).AddedDate = Convert.ToDateTime(oDataRow["vr_CustomLogicAddedDate"]);
                }
            }

            return oReturnValueRule;
        }

        /// <summary>
        /// Method to get the integer value from the database for a particular base unit type.
        /// </summary>
        /// <param name="SourceType">The base unit type to get the id for.</param>
        /// <returns>Integer value.</returns>
        public int GetBaseUnitTypeID(BaseUnitTypes SourceType)
        {
            // Returned when no base unit type row has the mapped name.
            int iReturnValue = -1;

            DataRow[] oDataRows = null;

            // Maps the enum to the sdt_Name text stored in the table. ProductTypeTemplate is
            // stored as 'ProductTemplate'. The default branch covers Window and any other value,
            // so NotSet also yields the Window id.
            switch (SourceType)
            {
                case BaseUnitTypes.Wrapping:
                    oDataRows =
                        this.oBaseUnitTypesDataSet.Tables[0].Select("sdt_Name = 'Wrapping'");
                    break;
                case BaseUnitTypes.SeriesTemplate:
                    oDataRows =
                        this.oBaseUnitTypesDataSet.Tables[0].Select("sdt_Name = 'SeriesTemplate'");
                    break;
                case BaseUnitTypes.ProductTypeTemplate:
                    oDataRows =
                        this.oBaseUnitTypesDataSet.Tables[0].Select("sdt_Name = 'ProductTemplate'");
                    break;
                case BaseUnitTypes.ShapeTemplate:
                    oDataRows =
                        this.oBaseUnitTypesDataSet.Tables[0].Select("sdt_Name = 'ShapeTemplate'");
                    break;

                case BaseUnitTypes.System:
                    oDataRows =
                        this.oBaseUnitTypesDataSet.Tables[0].Select("sdt_Name = 'System'");
                    break;
                default:
                    oDataRows =
                        this.oBaseUnitTypesDataSet.Tables[0].Select("sdt_Name = 'Window'");
                    break;
            }

            if (oDataRows.Length > 0)
            {
                // The direct (int) cast needs sdt_ID to be an Int32 column; only the first
                // matching row is used.
                iReturnValue = (int)oDataRows[0]["sdt_ID"];
            }

            return iReturnValue;
        }

        /// <summary>
        /// This method is used to return the base unit type based
        /// on the ID assigned to that source type.
        /// </summary>
        /// <param name="SourceID">The ID of the base unit type.</param>
        /// <returns>The matching base unit type.</returns>
        public BaseUnitTypes GetBaseUnitTypeFromID(int SourceID)
        {
            // Stays NotSet when the id is not found or its name is not one listed below.
            BaseUnitTypes eReturnValue = BaseUnitTypes.NotSet;

            DataRow[] oDataRows = this.oBaseUnitTypesDataSet.Tables[0].Select("sdt_ID = " + SourceID);

            if (oDataRows.Length > 0)
            {
                // This is the reverse of GetBaseUnitTypeID, with 'ProductTemplate' mapped back to
                // ProductTypeTemplate.
                switch (oDataRows[0]["sdt_Name"].ToString())
                {
                    case "Window":
                        eReturnValue = BaseUnitTypes.Window;
                        break;
                    case "Wrapping":
                        eReturnValue = BaseUnitTypes.Wrapping;
                        break;
                    case "SeriesTemplate":
                        eReturnValue = BaseUnitTypes.SeriesTemplate;
                        break;
                    case "ProductTemplate":
                        eReturnValue = BaseUnitTypes.ProductTypeTemplate;
                        break;
                    case "ShapeTemplate":
                        eReturnValue = BaseUnitTypes.ShapeTemplate;
                        break;
                    case "System":
                        eReturnValue = BaseUnitTypes.System;
                        break;
                    default:
                        eReturnValue = BaseUnitTypes.NotSet;
                        break;
                }
            }

            return eReturnValue;
        }

        /// <summary>
        /// Reads every link row for the rule and, for each function in the supplied list, takes the
        /// first row whose function id matches and splits its "::" parameter string. Value k goes
        /// to parameter k of both the list entry and the rule's AssignedFunction. The rule is cast
        /// to FunctionLookupValueRule, so only that type can be passed, and its AssignedFunction
        /// must have at least as many parameters as the list entry.
        /// </summary>
        public void SetVirtualFunctionParameterValues(IValueRule oSourceValueRule, VirtualFunctionList oSourceVirtualFunctions)
        {
            string sQuery;
            DataSet oDataSet;

            string[] spSeparator = new string[] { "::" };

            sQuery = "SELECT * FROM " + this.Settings.ValueRuleToVirtualFunctionTableName + " WHERE vr2vf_ValueRuleID = "
                    + oSourceValueRule.ID;

            oDataSet = ExecuteSQLQuery(this.Settings.ConnectionString, sQuery);

            // If the query returns no table, no values are changed.
            if (oDataSet.Tables.Count > 0)
            {
                for (int i = 0; i < oSourceVirtualFunctions.Count; i++)
                {
                    for (int j = 0; j < oDataSet.Tables[0].Rows.Count; j++)
                    {
                        if (oSourceVirtualFunctions[i].ID == oDataSet.Tables[0].Rows[j]["vr2vf_VirtualFunctionID"].ToString())
                        {
                            string[] sParameterValues;

                            sParameterValues = oDataSet.Tables[0].Rows[j]["vr2vf_ParameterValuesString"].ToString().Split(spSeparator, StringSplitOptions.None);

                            for (int k = 0; k < oSourceVirtualFunctions[i].FunctionParameters.Count; k++)
                            {
                                // GetUpperBound(0) is Length - 1. For example, "10::20" with three
                                // parameters gives "10", "20" and then "" for the third.
                                if (k <= sParameterValues.GetUpperBound(0))
                                {
                                    oSourceVirtualFunctions[i].FunctionParameters[k].ParameterValue = sParameterValues[k];
                                    ((FunctionLookupValueRule)oSourceValueRule).AssignedFunction.FunctionParameters[k].ParameterValue = sParameterValues[k];
                                }
                                else
                                {
                                    oSourceVirtualFunctions[i].FunctionParameters[k].ParameterValue = "";
                                    ((FunctionLookupValueRule)oSourceValueRule).AssignedFunction.FunctionParameters[k].ParameterValue = "";
                                }
                            }

                            // Stops at the first matching link row for this function, then
                            // continues with the next function in the list.
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Handles a single rule: it takes the first link row without checking its function id and
        /// writes only into the rule's AssignedFunction, which must already be set.
        /// </summary>
        public void NewSetVirtualFunctionParameterValues(FunctionLookupValueRule SourceValueRule)
        {
            string sQuery;
            DataSet oDataSet;

            string[] spSeparator = new string[] { "::" };

            sQuery = "SELECT * FROM " + this.Settings.ValueRuleToVirtualFunctionTableName + " WHERE vr2vf_ValueRuleID = "
                    + SourceValueRule.ID;

            oDataSet = ExecuteSQLQuery(this.Settings.ConnectionString, sQuery);

            if (oDataSet.Tables.Count > 0)
            {
                // With no link row, the parameter values are left as they were.
                if (oDataSet.Tables[0].Rows.Count > 0)
                {
                    string[] sParameterValues;

                    sParameterValues = oDataSet.Tables[0].Rows[0]["vr2vf_ParameterValuesString"].ToString().Split(spSeparator, StringSplitOptions.None);

                    for (int k = 0; k < SourceValueRule.AssignedFunction.FunctionParameters.Count; k++)
                    {
                        // Values are assigned by position; "A::B" with three parameters gives "A",
                        // "B" and "". An empty stored string splits into one empty value, so the
                        // first parameter also becomes "".
                        SourceValueRule.AssignedFunction.FunctionParameters[k].ParameterValue =
                            k <= sParameterValues.GetUpperBound(0) ? sParameterValues[k] : "";
                    }
                }
            }
        }

        /// <summary>
        /// Method to get a virtual function object based on the id.
        /// </summary>
        /// <param name="VirtualFunctionID">The id of the virtual function.</param>
        /// <returns>A VirtualFunction object.</returns>
        public VirtualFunction GetVirtualFunction(string VirtualFunctionID)
        {
            VirtualFunction oVirtualFunction = new VirtualFunction();

            DataRow[] oDataRows;

            // The virtual function is read from the cached DataSet, not queried; the ID is kept
            // even if nothing matches.
            oDataRows = this.oVirtualFunctionsDataSet.Tables[0].Select("vf_ID = " + VirtualFunctionID);

            oVirtualFunction.ID = VirtualFunctionID;

            foreach (DataRow oDataRow in oDataRows)
            {
                string sParameters;

                oVirtualFunction.Name = oDataRow["vf_Name"].ToString();

                oVirtualFunction.FunctionName = oDataRow["vf_FunctionName"].ToString();
                // Convert.ToBoolean throws on DBNull, so vf_RepositoryFunction must be filled.
                oVirtualFunction.RepositoryFunction =
                    Convert.ToBoolean(oDataRow["vf_RepositoryFunction"]);

                oVirtualFunction.RepositoryVersion = oDataRow["vf_RepositoryVersion"].ToString();

                string[] spSeparator1 = new string[] { "::" };
                string[] spSeparator2 = new string[] { "||" };

                // The parameter string separates parameters with "::"; each parameter splits on
                // "||" into a name followed by its standard values. For example,
                // "Width||10||20::Height" gives Width with standard values 10 and 20, and Height
                // with none.
                sParameters = oDataRow["vf_FunctionParametersString"].ToString();

                // An empty string leaves FunctionParameters as the constructor left it instead of
                // replacing it with a new list.
                if (sParameters.Length > 0)
                {
                    oVirtualFunction.FunctionParameters = new VirtualFunctionParameterList();


                    foreach (string sParameterString in sParameters.Split(spSeparator1, StringSplitOptions.None))
                    {
                        VirtualFunctionParameter oParameter =
                            new VirtualFunctionParameter();

                        // RemoveEmptyEntries drops empty pieces, so "A||||B" gives name A with the
                        // single value B. A segment with no name, such as the empty middle of
                        // "A::::B", leaves no parts and indexing [0] throws.
                        string[] sParameterParts =
                            sParameterString.Split(spSeparator2, StringSplitOptions.RemoveEmptyEntries);

                        System.Collections.ArrayList oParameterValues =
                            new System.Collections.ArrayList();

                        oParameter = new VirtualFunctionParameter(sParameterParts[0]);

                        for (int i = 1; i < sParameterParts.Length; i++)
                        {
                            oParameterValues.Add(sParameterParts[i]);
                        }

                        // ArrayList.ToArray with typeof(string) returns a string[] already typed,
                        // which the cast relies on.
                        oParameter.StandardValues = (string[])oParameterValues.ToArray(typeof(string));

                        oVirtualFunction.FunctionParameters.Add(oParameter);
                    }
                }
            }

            return oVirtualFunction;
        }

        /// <summary>
        /// Returns the script text of one virtual function straight from the database, or "" when
        /// no row matches.
        /// </summary>
        public string GetVirtualFunctionScript(string VirtualFunctionID)
        {
            string sScript = "";

            // Only vf_ID and vf_Script are selected, so the cached virtual function DataSet is not
            // used or changed.
            string sQuery =
                "SELECT vf_ID, vf_Script FROM " + oSettings.VirtualFunctionTableName
                + " WHERE vf_ID = " + VirtualFunctionID;

            DataSet oDataSet = ExecuteSQLQuery(oSettings.ConnectionString, sQuery);

            if (HelperRoutines.DataSetHasRecords(oDataSet))
            {
                sScript = oDataSet.Tables[0].Rows[0]["vf_Script"].ToString();
            }

            return sScript;
        }

        public StoredProcedure GetStoredProcedure(string StoredProcedureID)
        {
            StoredProcedure oStoredProcedure = new StoredProcedure();

            DataRow[] oDataRows;

            // Read from the cached stored procedures DataSet; the ID is kept even if nothing
            // matches.
            oDataRows = this.oStoredProcedureDataSet.Tables[0].Select("sp_ID = " + StoredProcedureID);

            oStoredProcedure.ID = StoredProcedureID;

            foreach (DataRow oDataRow in oDataRows)
            {
                oStoredProcedure.Name = oDataRow["sp_Name"].ToString();
                oStoredProcedure.ProcedureIdentifier = oDataRow["sp_ProcedureIdentifier"].ToString();
                oStoredProcedure.Description = oDataRow["sp_Description"].ToString();
            }

            return oStoredProcedure;
        }

        /// <summary>
        /// Same pattern as GetVirtualFunctionScript: returns sp_Script for the id, or "" when there
        /// is no row.
        /// </summary>
        public string GetStoredProcedureScript(string StoredProcedureID)
        {
            string sScript = "";

            string sQuery =
                "SELECT sp_ID, sp_Script FROM " + oSettings.StoredProcedureTableName
                + " WHERE sp_ID = " + StoredProcedureID;

            DataSet oDataSet = ExecuteSQLQuery(oSettings.ConnectionString, sQuery);

            if (HelperRoutines.DataSetHasRecords(oDataSet))
            {
                sScript = oDataSet.Tables[0].Rows[0]["sp_Script"].ToString();
            }

            return sScript;
        }

        /// <summary>
        /// Returns the assemblies linked to a short description id through the link table. Each id
        /// is resolved through GetAssembly against the cached assemblies table, which also loads
        /// each assembly's parent chain.
        /// </summary>
        public AssemblyList GetAssignedAssemblies(string ShortDescription)
        {
            AssemblyList oAssemblies = new AssemblyList();
            Assembly oAssembly;

            string sQuery =
                "SELECT sd2asm_AssemblyID FROM " + oSettings.ShortDescriptionToAssemblyTableName
                + " WHERE sd2asm_ShortDescID = " + ShortDescription + ";";

            DataSet oDataSet =
                ExecuteSQLQuery(oSettings.ConnectionString, sQuery);

            // With no link rows the returned list is empty, not null.
            if (HelperRoutines.DataSetHasRecords(oDataSet))
            {
                DataRow[] oDataRows = oDataSet.Tables[0].Select();

                foreach (DataRow oRow in oDataRows)
                {
                    oAssembly =
                        GetAssembly(oRow["sd2asm_AssemblyID"].ToString());

                    oAssemblies.Add(oAssembly);
                }
            }

            return oAssemblies;
        }

        /// <summary>
        /// Gathers instructions linked to a short description and assembly. A NULL in either link
        /// column acts as a wildcard: a row with sd2ai_ShortDescID NULL and sd2ai_AssemblyID 5
        /// applies to assembly 5 under every short description.
        /// </summary>
        public InstructionList GetAssignedAssemblyInstructions(string ShortDescription, string AssemblyID)
        {
            InstructionList oInstructions = new InstructionList();
            Instruction oInstruction;

            string sQuery =
                "SELECT sd2ai_InstructionID FROM " + oSettings.ShortDescriptionToAssemblyInstructionTableName
                + " WHERE (sd2ai_ShortDescID = " + ShortDescription + " OR sd2ai_ShortDescID IS NULL)"
                + " AND (sd2ai_AssemblyID = " + AssemblyID + " OR sd2ai_AssemblyID IS NULL);";

            DataSet oDataSet =
                ExecuteSQLQuery(oSettings.ConnectionString, sQuery);

            // With no link rows the returned list is empty, not null.
            if (HelperRoutines.DataSetHasRecords(oDataSet))
            {
                DataRow[] oDataRows = oDataSet.Tables[0].Select();

                foreach (DataRow oRow in oDataRows)
                {
                    oInstruction =
                        GetInstruction(oRow["sd2ai_InstructionID"].ToString());

                    // Only exact, case-sensitive "Assembly" or "Both" classifications are kept. An
                    // id missing from the cached table leaves Clasification at its default, so
                    // that entry is dropped. An instruction matched by several link rows is added
                    // once per row.
                    if (oInstruction.Clasification == "Assembly" || oInstruction.Clasification == "Both")
                    {
                        oInstructions.Add(oInstruction);
                    }
                }
            }

            return oInstructions;
        }
    }
}
