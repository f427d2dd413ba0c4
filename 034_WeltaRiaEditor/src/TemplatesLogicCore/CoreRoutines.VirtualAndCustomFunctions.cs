/*
 * Reads and writes lookup data in the ParadigmPlus SQL Server database. This covers BOM virtual
 * functions with their parameter choice lists, custom functions and the rules that use them, and
 * the question, answer and group lists for window, wrapping and grille data. Every method is
 * static and uses the one shared connection in
 * CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, through SqlRoutines, the private
 * ExecuteParameterizedQuery at the end, or an SqlCommand built in place. Most list readers turn
 * each result row into a KeyValuePair whose key is the text to show and whose value is the ID or
 * backend name to keep, in the SQL ORDER BY order. GetBOMVirtualFunctionParameters and
 * GetQuestionsForGroup choose extra queries by matching function names, so callers must pass the
 * exact names those switches list.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Data;
using TenTec.Windows.iGridLib;
using WeltaRiaEditor.PKScriptGenerator;

namespace WeltaRiaEditor.TemplatesLogicCore
{
    public partial class CoreRoutines
    {
        #region Virtual Functions
        /// <summary>
        /// Lists the virtual functions linked to one simple rule type through the
        /// BOM_VirtualFunctionToRuleType join table, ordered by name. The enum is written into the
        /// SQL as its integer value, so SimpleRuleTypes numbering must match the RuleType column. A
        /// rule type with no links gives an empty array.
        /// </summary>
        public static KeyValuePair<string, string>[] GetBOMVirtualFunctions(PKScriptGenerator.SimpleRuleTypes TargetRuleType)
        {
            List<KeyValuePair<string, string>> ReturnResult = new List<KeyValuePair<string, string>>();
            string sSQL = "SELECT vf_ID, vf_Name FROM BOM_VirtualFunctions " +
                            "INNER JOIN BOM_VirtualFunctionToRuleType ON (BOM_VirtualFunctions.vf_ID = BOM_VirtualFunctionToRuleType.VirtualFunctionID) " +
                            "WHERE BOM_VirtualFunctionToRuleType.RuleType = " + ((int)TargetRuleType).ToString() + " "  + 
                            "ORDER BY vf_name";
            DataSet ret = CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, sSQL);
            foreach (DataRow rwRow in ret.Tables[0].Rows)
            {
                // The key is the shown name and the value is the ID as a string, the same pair
                // order the other list readers in this class use.
                ReturnResult.Add(new KeyValuePair<string, string>(rwRow["vf_Name"].ToString(), rwRow["vf_ID"].ToString()));
            }
            return ReturnResult.ToArray();
        }
        
        /// <summary>
        /// Returns vf_FunctionName for one virtual function ID, or an empty string when no row
        /// matches. This is the name GetBOMVirtualFunctionParameters switches on, as opposed to the
        /// vf_Name that GetBOMVirtualFunctions lists.
        /// </summary>
        public static string GetBOMVirtualFunctionDefinitionName(int VirtualFunctionID)
        {
            string sName = "";
            string sSql = "SELECT vf_ID, vf_FunctionName FROM BOM_VirtualFunctions WHERE vf_ID = " + VirtualFunctionID.ToString();
            DataSet dSet = CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, sSql);
            // Every pass reads row 0, so the result is the first row's name whatever the row
            // count. The loop only decides whether any row exists at all.
            foreach (DataRow rw in dSet.Tables[0].Rows)
                sName = dSet.Tables[0].Rows[0]["vf_FunctionName"].ToString();

            return sName;
        }
        /// <summary>
        /// Builds the parameter list for one virtual function: each entry pairs a parameter name
        /// with the values a user may pick. Definitions come from vf_FunctionParametersString,
        /// where "::" separates parameters and "||" separates a name from its stored values. For
        /// the function names in the switch, some parameters load their values from lookup tables
        /// instead. Example: "Dimension Name||A::Offset||5||0" for an unlisted function gives
        /// ("Dimension Name", ["A"]) and ("Offset", ["0","5"]) after sorting.
        /// </summary>
        public static KeyValuePair<string, string[]>[] GetBOMVirtualFunctionParameters(string FunctionID)
        {
            List<KeyValuePair<string, string[]>> ReturnResult = new List<KeyValuePair<string, string[]>>();
            string sFunctionName = string.Empty;
            string sSQL = @"SELECT vf_FunctionParametersString, vf_FunctionName FROM BOM_VirtualFunctions WHERE vf_ID = @FunctionID";
            // The ID is sent as a query parameter, and a null ID is sent as an empty string.
            DataSet dsValues = ExecuteParameterizedQuery(sSQL, "@FunctionID", FunctionID);
            DataSet dsTemp;
            // Declared outside both loops, so once the instruction case clears it, no later
            // parameter in the same call is sorted either.
            bool bSortResult = true;
            foreach (DataRow rwValues in dsValues.Tables[0].Rows)
            {
                sFunctionName = rwValues["vf_FunctionName"].ToString();
                string sParamsStr = rwValues["vf_FunctionParametersString"].ToString();
                // StringSplitOptions.None keeps empty pieces, such as the one after a trailing
                // "::". The Length check below skips them.
                string[] arrParams = sParamsStr.Split(new string[] {"::"},StringSplitOptions.None);
                foreach (string Param in arrParams)
                {
                    if (Param.Length > 0)
                    {
                        string sParamName = "";
                        List<string> ParamValueList = new List<string>();
                        // Split always returns at least one element, so arrValues[0] exists and
                        // holds the parameter name.
                        string[] arrValues = Param.Split(new string[] {"||"},StringSplitOptions.None);
                        sParamName = arrValues[0];

                        // For the listed function names, stored values are ignored. A parameter
                        // that matches none of the inner if tests gets an empty value array,
                        // because only the default branch copies the "||" values.
                        switch (sFunctionName)
                        {
                            case "GetWindowsetDimensionValue":
                                if (sParamName.Equals("Dimension Name"))
                                {
                                    // This function reads dimension names from Dimensions, while
                                    // the window dimension functions below read them from
                                    // WindowDimensions.
                                    sSQL = @"SELECT BackendName FROM Dimensions";
                                    dsTemp = CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, sSQL);
                                    foreach (DataRow dr in dsTemp.Tables[0].Rows)
                                    {
                                        ParamValueList.Add(dr["BackendName"].ToString());
                                    }
                                }
                                break;
                            case "DecreaseWindowDimensionValue":
                            case "IncreaseWindowDimensionValue":
                            case "GetWindowDimensionValue":
                                if (sParamName.Equals("Dimension Name"))
                                {
                                    sSQL = @"SELECT BackendName FROM WindowDimensions";
                                    dsTemp = CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, sSQL);
                                    foreach (DataRow dr in dsTemp.Tables[0].Rows)
                                    {
                                        ParamValueList.Add(dr["BackendName"].ToString());
                                    }
                                }
                                break;
                            // Grille functions offer question backend names directly, with no
                            // group level.
                            case "GetGrilleQuestionCurrentAnswerDisplayName":
                            case "GetGrilleQuestionCurrentAnswerBackendName":
                                if (sParamName.Equals("Question Name"))
                                {
                                    sSQL = @"SELECT BackendName FROM GrilleAppQuestion";
                                    dsTemp = CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, sSQL);
                                    foreach (DataRow dr in dsTemp.Tables[0].Rows)
                                    {
                                        ParamValueList.Add(dr["BackendName"].ToString());
                                    }
                                }
                                break;
                            case "GetLayoutQuestionCurrentAnswerDisplayName":
                            case "GetLayoutQuestionCurrentAnswerBackendName":
                                if (sParamName.Equals("Question Name"))
                                {
                                    sSQL = @"SELECT BackendName FROM LayoutQuestions";
                                    dsTemp = CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, sSQL);
                                    foreach (DataRow dr in dsTemp.Tables[0].Rows)
                                    {
                                        ParamValueList.Add(dr["BackendName"].ToString());
                                    }
                                }
                                break;
                            case "GetWindowQuestionCurrentAnswerBackendName":
                            case "GetWindowQuestionCurrentAnswerDisplayName":
                            case "GetWindowQuestionCurrentStringValue":
                            case "GetWindowQuestionCurrentFloatValue":
                                // Window question functions offer question group backend names
                                // here, not question names.
                                if (sParamName.Equals("Question Group Name"))
                                {
                                    sSQL = @"SELECT BackendName FROM QuestionGroups";
                                    dsTemp = CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, sSQL);
                                    foreach (DataRow dr in dsTemp.Tables[0].Rows)
                                    {
                                        ParamValueList.Add(dr["BackendName"].ToString());
                                    }
                                }
                                break;
                            case "GetWrappingQuestionCurrentAnswerDisplayName":
                            case "GetWrappingQuestionCurrentAnswerBackendName":
                                if (sParamName.Equals("Question Group Name"))
                                {
                                    sSQL = @"SELECT BackendName FROM WrappingQuestionGroups";
                                    dsTemp = CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, sSQL);
                                    foreach (DataRow dr in dsTemp.Tables[0].Rows)
                                    {
                                        ParamValueList.Add(dr["BackendName"].ToString());
                                    }
                                }
                                break;
                            case "GetOtherAssemblyInstructionValue":
                            case "GetOtherPartInstructionValue":
                                if (sParamName.Equals("Assembly"))
                                {
                                    sSQL = @"SELECT asm_Name FROM BOM_Assemblies ORDER BY asm_Name";
                                    dsTemp = CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, sSQL);
                                    // "Current Assembly" goes in before the table rows and stays
                                    // at the top because sorting is switched off for this case.
                                    ParamValueList.Add("Current Assembly");
                                    foreach (DataRow dr in dsTemp.Tables[0].Rows)
                                    {
                                        ParamValueList.Add(dr["asm_Name"].ToString());
                                    }
                                }
                                else if (sParamName.Equals("Part"))
                                {
                                    sSQL = @"SELECT prt_Name FROM BOM_Parts ORDER BY prt_Name";
                                    dsTemp = CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, sSQL);
                                    ParamValueList.Add("Current Part");
                                    foreach (DataRow dr in dsTemp.Tables[0].Rows)
                                    {
                                        ParamValueList.Add(dr["prt_Name"].ToString());
                                    }
                                }
                                else if (sParamName.Equals("Instruction"))
                                {
                                    // Starts with instructions classified 'Both' and adds the
                                    // function's own classification. Assembly functions therefore
                                    // see 'Both' and 'Assembly' instructions, and part functions
                                    // see 'Both' and 'Part'.
                                    sSQL = @"SELECT inst_Name FROM BOM_Instructions WHERE inst_Clasification = 'Both'";

                                    //filter instructions by type
                                    if (sFunctionName == "GetOtherAssemblyInstructionValue")
                                        sSQL += " OR inst_Clasification = 'Assembly'";
                                    else if (sFunctionName == "GetOtherPartInstructionValue")
                                        sSQL += " OR inst_Clasification = 'Part'";
                                    
                                    sSQL += "ORDER BY inst_Name";
                                    dsTemp = CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, sSQL);
                                    foreach (DataRow dr in dsTemp.Tables[0].Rows)
                                    {
                                        ParamValueList.Add(dr["inst_Name"].ToString());
                                    }
                                }
                                // Keeps the SQL ORDER BY order and the "Current ..." entries
                                // first, for the Assembly, Part and Instruction lists alike.
                                bSortResult = false; //Dont sort
                                break;
                            // Unlisted functions use the stored values after the name: "Offset"
                            // alone gives an empty array and "Offset||1||2" gives ["1","2"].
                            default:
                                //Load Parameter Value
                                for (int pIndex = 1; pIndex < arrValues.Length; pIndex++)
                                    ParamValueList.Add(arrValues[pIndex]);
                                break;
                        }

                        // List.Sort uses the default culture-aware string comparer, so numbers
                        // sort as text; for example, "10" comes before "9".
                        if (bSortResult)
                            ParamValueList.Sort();

                        // Entries follow the order of parameters in the stored string. The result
                        // is empty when no row matches the ID or the string holds no non-empty
                        // segment.
                        ReturnResult.Add(new KeyValuePair<string, string[]>(sParamName, ParamValueList.ToArray()));
                    }
                }
            }
            return ReturnResult.ToArray();
        }

        /// <summary>
        /// Lists backend names of the questions in one named group, picking window or wrapping
        /// tables from the function's display name. These names are the spaced display forms, not
        /// the vf_FunctionName values used above. Any other name, or a group with no questions,
        /// returns an empty list.
        /// </summary>
        public static List<string> GetQuestionsForGroup(string sFunctionName, string sQuestionGroup)
        {
            List<string> ReturnResult = new List<string>();
            string sSQL;
            switch (sFunctionName)
            {
                case "Get Question Current Answer Display Name (Window)":
                case "Get Question Current Answer Backend Name (Window)":
                case "Get Question String Value (Window)":
                case "Get Question Float Value (Window)":
                    // WITH (NOLOCK) reads without taking shared locks, so rows from uncommitted
                    // changes can appear in the result.
                    sSQL = @"SELECT Questions.BackendName FROM Questions WITH (NOLOCK) ";
                    sSQL += "JOIN QuestionGroups WITH (NOLOCK) ON QuestionGroups.GroupID = Questions.GroupID ";
                    // The group is matched by its BackendName, not its GroupID, so callers pass
                    // the group's backend name.
                    sSQL += "WHERE QuestionGroups.BackendName = @QuestionGroup ";
                    sSQL += "ORDER BY Questions.BackendName";

                    DataSet ret = ExecuteParameterizedQuery(sSQL, "@QuestionGroup", sQuestionGroup);
                    foreach (DataRow rwRow in ret.Tables[0].Rows)
                    {
                        ReturnResult.Add(rwRow["BackendName"].ToString());
                    }


                    break;
                // Same query shape as the window case, run against WrappingQuestions and
                // WrappingQuestionGroups.
                case "Get Wrapping Question Current Answer Display Name":
                case "Get Wrapping Question Current Answer Backend Name":
                    sSQL = @"SELECT WrappingQuestions.BackendName FROM WrappingQuestions WITH (NOLOCK) ";
                    sSQL += "JOIN WrappingQuestionGroups WITH (NOLOCK) ON WrappingQuestionGroups.GroupID = WrappingQuestions.GroupID ";
                    sSQL += "WHERE WrappingQuestionGroups.BackendName = @QuestionGroup ";
                    sSQL += "ORDER BY WrappingQuestions.BackendName";

                    DataSet ret2 = ExecuteParameterizedQuery(sSQL, "@QuestionGroup", sQuestionGroup);
                    foreach (DataRow rwRow in ret2.Tables[0].Rows)
                    {
                        ReturnResult.Add(rwRow["BackendName"].ToString());
                    }

                    break;
            }
            return ReturnResult;
        }
        #endregion

        #region Custom Function Management Methods

        /// <summary>
        /// Lists custom functions of one type, keyed by Name with the ID as a string value. A
        /// PriceBookID above zero limits the list to that price book. Zero or a negative value
        /// returns functions of that type from every price book.
        /// </summary>
        public static KeyValuePair<string, string>[] GetCustomFunctions(CustomFunctionTypes TargetType, int PriceBookID)
        {
            List<KeyValuePair<string, string>> ReturnResult = new List<KeyValuePair<string, string>>();
            // The type is compared by the enum's integer value, so CustomFunctionTypes numbering
            // must match the Type column.
            string sSQL = "SELECT ID, Name FROM CustomFunctions WHERE Type = " + ((int)TargetType).ToString();
            if (PriceBookID > 0)
            {
                sSQL += " AND PricebookID = " + PriceBookID.ToString();
            }
            sSQL += " ORDER BY Name";
            DataSet ret = CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, sSQL);
            foreach (DataRow rwRow in ret.Tables[0].Rows)
            {
                ReturnResult.Add(new KeyValuePair<string, string>(rwRow["Name"].ToString(), rwRow["ID"].ToString()));
            }
            return ReturnResult.ToArray();
        }

        /// <summary>
        /// Returns the function's Name, or null when no row matches the ID or when the stored Name
        /// is NULL.
        /// </summary>
        public static string GetCustomFunctionName(int RecordID)
        {
            string sSQL = "select Name from CustomFunctions where ID = " + RecordID.ToString();
            object ret = CoreRoutines.SqlRoutines.ExecuteSQLScalar(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, sSQL);
            if ((ret == null) || (ret == DBNull.Value))
                return null;
            // This is a direct cast, so the Name column must come back as a string.
            return (string)ret;
        }

        /// <summary>
        /// Returns the IDs of simple rules that use a custom function, with no duplicates. The
        /// table and column searched depend on the function type. Types not listed throw
        /// NotImplementedException before any query runs.
        /// </summary>
        public static List<int> GetRulesUsingCustomFunction(int FunctionID, CustomFunctionTypes FunctionType)
        {
            string sSQL;
            switch (FunctionType)
            {
                case CustomFunctionTypes.ConditionString:
                case CustomFunctionTypes.ConditionInt:
                case CustomFunctionTypes.ConditionBool:
                    // Only the condition query selects Action, Type and RuleOrder, which the NOT
                    // EXISTS handling below reads. The other queries return only the rule ID.
                    sSQL = "select ID as SimpleRuleID, [Action], [Type], RuleOrder from SimpleRules with (NOLOCK) where CustomConditionFunctionID = " + FunctionID.ToString();
                    break;
                case CustomFunctionTypes.FunctionInt:
                case CustomFunctionTypes.FunctionString: 
                    sSQL = "select ID as SimpleRuleID from SimpleRules with (NOLOCK) where CustomActionFunctionID = " + FunctionID.ToString();
                    break;
                case CustomFunctionTypes.FunctionPriceCall:
                    sSQL = "select SimpleRuleID from PricingRules with (NOLOCK) where CustomValueFunctionID = " + FunctionID.ToString();
                    break;
                case CustomFunctionTypes.BOMValueFunctionString:
                    sSQL = "select br_SimpleRuleID as SimpleRuleID from BOM_Rules with (NOLOCK) where br_CustomValueFunctionID = " + FunctionID.ToString();
                    break;
                default:
                    throw new System.NotImplementedException("Custom function type " + FunctionType.ToString() + " has not been implemented");
            }
            DataSet ret = CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, sSQL);
            // Capacity is set to the row count, the most IDs the list can end up holding.
            List<int> ReturnResult = new List<int>(ret.Tables[0].Rows.Count);
            foreach(DataRow r in ret.Tables[0].Rows)
            {
                // Column 0 is the rule ID in every query above, whether named directly or through
                // the SimpleRuleID alias. The cast needs the column to be an int.
                int SimpleRuleID = (int)r[0];
                switch(FunctionType)
                {
                    case CustomFunctionTypes.ConditionString:
                    case CustomFunctionTypes.ConditionInt:
                    case CustomFunctionTypes.ConditionBool:
                        //Since NOT EXISTS Conditions are ignored, we need to determine if the current Rule is a 
                        //  NOT EXITSTS rule, and if so, find the next "EXISTS" rule in the list and have it
                        //  removed from the 'in use' list.
                        
                        SRActions TargetAction = (SRActions)Convert.ToInt32(r["Action"]);
                        // Example: a condition rule at RuleOrder 7 with a NOT EXISTS action makes
                        // the query below pick the lowest-ordered rule of the same Type at
                        // RuleOrder 7 or higher whose action is neither NOT EXISTS value. If that
                        // rule sits at RuleOrder 9, its ID is reported in place of the rule at 7.
                        if (TargetAction == SRActions.NotExistsBeginList || TargetAction == SRActions.NotExistsEndList)
                        {
                            //try to find EXISTS rule
                            sSQL = "select top 1 ID from SimpleRules with (NOLOCK) where [Type] = @Type and RuleOrder >= @RuleOrder and [Action] not in (" + 
                                ((int)SRActions.NotExistsEndList).ToString() + "," + 
                                ((int)SRActions.NotExistsBeginList).ToString() + 
                                ") order by RuleOrder";
                            // This command runs directly on the shared connection, and
                            // ExecuteScalar does not open it, so the connection must already be
                            // open at this point.
                            SqlCommand scmd = new SqlCommand(sSQL, CoreSettings.CurrentSystemSettings.ParadigmPlusConnection);
                            scmd.Parameters.AddWithValue("@Type", r["Type"]);
                            scmd.Parameters.AddWithValue("@RuleOrder", r["RuleOrder"]);
                            object retID = scmd.ExecuteScalar();
                            // When no later EXISTS rule is found, the NOT EXISTS rule's own ID is
                            // kept.
                            if ((retID != null) && (retID != DBNull.Value))
                            {
                                SimpleRuleID = (int)retID;
                            }
                        }
                        break;
                }
                // Several NOT EXISTS rules can resolve to the same EXISTS rule, and this check
                // keeps a single copy. Contains is a linear scan, so the cost grows with the
                // square of the row count.
                if (!ReturnResult.Contains(SimpleRuleID))
                {
                    ReturnResult.Add(SimpleRuleID);
                }

            }
            return ReturnResult;
        }

        /// <summary>
        /// Deletes the CustomFunctions row by ID. Rules whose columns hold this ID are not changed
        /// by this statement.
        /// </summary>
        public static void DeleteCustomFunction(int RecordID)
        {
            string sSQL = "delete from CustomFunctions where ID = " + RecordID.ToString();
            CoreRoutines.SqlRoutines.ExecuteSQLNonQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, sSQL);
        }

        /// <summary>
        /// Inserts a function through the AddCustomFunction stored procedure and writes the value
        /// it returns into Function.ID. A PriceBookID of zero or less, or an empty Description,
        /// leaves that parameter out, so the procedure receives no value for it.
        /// </summary>
        public static void AddCustomFunction(CustomFunction Function)
        {
            System.Data.SqlClient.SqlConnection conn = CoreSettings.CurrentSystemSettings.ParadigmPlusConnection;
            // The connection is opened here and never closed, so it stays open for later callers
            // on the shared connection.
            if (conn.State != ConnectionState.Open)
            {
                conn.Open();
            }
            SqlCommand comm = new SqlCommand("AddCustomFunction", conn);
            comm.CommandType = CommandType.StoredProcedure;
            comm.Parameters.Add("@Name", SqlDbType.VarChar).Value = Function.Name;
            comm.Parameters.Add("@Type", SqlDbType.SmallInt).Value = (int)Function.Type;
            if(Function.PriceBookID > 0)
            {
                comm.Parameters.Add("@PricebookID", SqlDbType.Int).Value = Function.PriceBookID;
            }
            if(!string.IsNullOrEmpty(Function.Description))
            {
                comm.Parameters.Add("@Description", SqlDbType.Text).Value = Function.Description;
            }
            // The procedure must return an int in the first column of its first row. A null or any
            // other type makes this cast throw, and Function.ID keeps its old value.
            Function.ID = (int)comm.ExecuteScalar();
        }

        /// <summary>
        /// Updates only Name and Description of the row with Function.ID, leaving Type and
        /// PriceBookID as they are. If the ID is not in the table, no rows change and no error is
        /// raised.
        /// </summary>
        public static void UpdateCustomFunction(CustomFunction Function)
        {
            System.Data.SqlClient.SqlConnection conn = CoreSettings.CurrentSystemSettings.ParadigmPlusConnection;
            if (conn.State != ConnectionState.Open)
            {
                conn.Open();
            }
            string sSQL = "update CustomFunctions set [Name] = @Name, [Description] = @Description where ID = " + Function.ID.ToString();
            SqlCommand comm = new SqlCommand(sSQL, conn);
            comm.Parameters.Add("@Name", SqlDbType.VarChar).Value = Function.Name;
            // A null or empty Description is written as database NULL rather than as an empty
            // string.
            if (string.IsNullOrEmpty(Function.Description))
            {
                comm.Parameters.Add("@Description", SqlDbType.Text).Value = DBNull.Value;
            }
            else
            {
                comm.Parameters.Add("@Description", SqlDbType.Text).Value = Function.Description;
            }
            comm.ExecuteNonQuery();
        }
        #endregion
        #region Window/LOV Methods

        /// <summary>
        /// Lists window question groups keyed by GroupName, with GroupID as the value. That ID is
        /// what GetWindowQuestions(string) filters on.
        /// </summary>
        public static KeyValuePair<string, string>[] GetWindowQuestionGroups()
        {
            List<KeyValuePair<string, string>> ReturnResult = new List<KeyValuePair<string, string>>();
            string sSQL = "SELECT GroupID, GroupName FROM QuestionGroups ORDER BY GroupName ";
            DataSet ret = CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, sSQL);
            foreach (DataRow rwRow in ret.Tables[0].Rows)
            {
                ReturnResult.Add(new KeyValuePair<string, string>(rwRow["GroupName"].ToString(), rwRow["GroupID"].ToString()));
            }
            return ReturnResult.ToArray();
        }

        /// <summary>
        /// Lists all window questions regardless of group, keyed by BackendName with QuestionID as
        /// the value.
        /// </summary>
        public static KeyValuePair<string, string>[] GetWindowQuestions()
        {
            List<KeyValuePair<string, string>> ReturnResult = new List<KeyValuePair<string, string>>();
            string sSQL = "SELECT QuestionID, BackendName FROM Questions ORDER BY BackendName ";
            DataSet ret = CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, sSQL);
            foreach (DataRow rwRow in ret.Tables[0].Rows)
            {
                ReturnResult.Add(new KeyValuePair<string, string>(rwRow["BackendName"].ToString(), rwRow["QuestionID"].ToString()));
            }
            return ReturnResult.ToArray();
        }

        /// <summary>
        /// Same result shape as the parameterless overload, limited to one GroupID that is passed
        /// in as a string parameter.
        /// </summary>
        public static KeyValuePair<string, string>[] GetWindowQuestions(string QuestionGroupID)
        {
            List<KeyValuePair<string, string>> ReturnResult = new List<KeyValuePair<string, string>>();
            string sSQL = "SELECT QuestionID, BackendName FROM Questions WHERE GroupID = @QuestionGroupID ORDER BY BackendName ";
            DataSet ret = ExecuteParameterizedQuery(sSQL, "@QuestionGroupID", QuestionGroupID);
            foreach (DataRow rwRow in ret.Tables[0].Rows)
            {
                ReturnResult.Add(new KeyValuePair<string, string>(rwRow["BackendName"].ToString(), rwRow["QuestionID"].ToString()));
            }
            return ReturnResult.ToArray();
        }

        /// <summary>
        /// Answers are keyed by DisplayName with BackendName as the value, unlike the question
        /// lists, which carry QuestionID.
        /// </summary>
        public static KeyValuePair<string, string>[] GetWindowAnswers()
        {
            List<KeyValuePair<string, string>> ReturnResult = new List<KeyValuePair<string, string>>();
            string sSQL = "SELECT BackendName, DisplayName FROM Answers ORDER BY DisplayName";
            DataSet ret = CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, sSQL);
            foreach (DataRow rwRow in ret.Tables[0].Rows)
            {
                ReturnResult.Add(new KeyValuePair<string, string>(rwRow["DisplayName"].ToString(), rwRow["BackendName"].ToString()));
            }
            return ReturnResult.ToArray();
        }

        /// <summary>
        /// Lists the answers linked to one window question through WindowQuestionsToAnswers.
        /// DISTINCT drops repeats when the same answer is linked to the question more than once.
        /// </summary>
        public static KeyValuePair<string, string>[] GetWindowAnswers(string QuestionID)
        {
            List<KeyValuePair<string, string>> ReturnResult = new List<KeyValuePair<string, string>>();
            string sSQL = "SELECT DISTINCT Answers.BackendName, Answers.DisplayName FROM Answers " +
                            "INNER JOIN WindowQuestionsToAnswers ON (WindowQuestionsToAnswers.AnswerID = Answers.AnswerID) " +
                            "WHERE WindowQuestionsToAnswers.QuestionID = @QuestionID " + 
                            " ORDER BY Answers.DisplayName";
            DataSet ret = ExecuteParameterizedQuery(sSQL, "@QuestionID", QuestionID);
            foreach (DataRow rwRow in ret.Tables[0].Rows)
            {
                ReturnResult.Add(new KeyValuePair<string, string>(rwRow["DisplayName"].ToString(), rwRow["BackendName"].ToString()));
            }
            return ReturnResult.ToArray();
        }

        /// <summary>
        /// The wrapping counterpart of GetWindowQuestionGroups, reading WrappingQuestionGroups with
        /// the same key and value layout.
        /// </summary>
        public static KeyValuePair<string, string>[] GetWrappingQuestionGroups()
        {
            List<KeyValuePair<string, string>> ReturnResult = new List<KeyValuePair<string, string>>();
            string sSQL = "SELECT GroupID, GroupName FROM WrappingQuestionGroups ORDER BY GroupName ";
            DataSet ret = CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, sSQL);
            foreach (DataRow rwRow in ret.Tables[0].Rows)
            {
                ReturnResult.Add(new KeyValuePair<string, string>(rwRow["GroupName"].ToString(), rwRow["GroupID"].ToString()));
            }
            return ReturnResult.ToArray();
        }
        /// <summary>
        /// Lists all wrapping questions, keyed by BackendName with QuestionID as the value.
        /// </summary>
        public static KeyValuePair<string, string>[] GetWrappingQuestions()
        {
            List<KeyValuePair<string, string>> ReturnResult = new List<KeyValuePair<string, string>>();
            string sSQL = "SELECT QuestionID, BackendName FROM WrappingQuestions ORDER BY BackendName ";
            DataSet ret = CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, sSQL);
            foreach (DataRow rwRow in ret.Tables[0].Rows)
            {
                ReturnResult.Add(new KeyValuePair<string, string>(rwRow["BackendName"].ToString(), rwRow["QuestionID"].ToString()));
            }
            return ReturnResult.ToArray();
        }

        /// <summary>
        /// Lists the wrapping questions of one GroupID, passed in as a string parameter.
        /// </summary>
        public static KeyValuePair<string, string>[] GetWrappingQuestions(string QuestionGroupID)
        {
            List<KeyValuePair<string, string>> ReturnResult = new List<KeyValuePair<string, string>>();
            string sSQL = "SELECT QuestionID, BackendName FROM WrappingQuestions WHERE GroupID = @QuestionGroupID ORDER BY BackendName ";
            DataSet ret = ExecuteParameterizedQuery(sSQL, "@QuestionGroupID", QuestionGroupID);
            foreach (DataRow rwRow in ret.Tables[0].Rows)
            {
                ReturnResult.Add(new KeyValuePair<string, string>(rwRow["BackendName"].ToString(), rwRow["QuestionID"].ToString()));
            }
            return ReturnResult.ToArray();
        }


        /// <summary>
        /// Lists all wrapping answers, keyed by DisplayName with BackendName as the value.
        /// </summary>
        public static KeyValuePair<string, string>[] GetWrappingAnswers()
        {
            List<KeyValuePair<string, string>> ReturnResult = new List<KeyValuePair<string, string>>();
            string sSQL = @"SELECT BackendName, DisplayName FROM WrappingAnswers ORDER BY DisplayName ";
            DataSet ret = CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, sSQL);
            foreach (DataRow rwRow in ret.Tables[0].Rows)
            {
                ReturnResult.Add(new KeyValuePair<string, string>(rwRow["DisplayName"].ToString(), rwRow["BackendName"].ToString()));
            }
            return ReturnResult.ToArray();
        }
        /// <summary>
        /// Lists the wrapping answers linked to one question through WrapQuestionsToAnswers, with
        /// repeats removed by DISTINCT.
        /// </summary>
        public static KeyValuePair<string, string>[] GetWrappingAnswers(string QuestionID)
        {
            List<KeyValuePair<string, string>> ReturnResult = new List<KeyValuePair<string, string>>();
            string sSQL = "SELECT DISTINCT WrappingAnswers.BackendName, WrappingAnswers.DisplayName FROM WrappingAnswers " +
                            "INNER JOIN WrapQuestionsToAnswers ON (WrapQuestionsToAnswers.AnswerID = WrappingAnswers.AnswerID) " +
                            "WHERE WrapQuestionsToAnswers.QuestionID = @QuestionID " + 
                            "ORDER BY WrappingAnswers.DisplayName ";
            DataSet ret = ExecuteParameterizedQuery(sSQL, "@QuestionID", QuestionID);
            foreach (DataRow rwRow in ret.Tables[0].Rows)
            {
                ReturnResult.Add(new KeyValuePair<string, string>(rwRow["DisplayName"].ToString(), rwRow["BackendName"].ToString()));
            }
            return ReturnResult.ToArray();
        }

        /// <summary>
        /// Lists grille questions keyed by BackendName with QuestionID as the value. These
        /// questions have no group level.
        /// </summary>
        public static KeyValuePair<string, string>[] GetGrilleAppQuestions()
        {
            List<KeyValuePair<string, string>> ReturnResult = new List<KeyValuePair<string, string>>();
            string sSQL = "SELECT QuestionID, BackendName FROM GrilleAppQuestion ORDER BY BackendName ";
            DataSet ret = CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, sSQL);
            foreach (DataRow rwRow in ret.Tables[0].Rows)
            {
                ReturnResult.Add(new KeyValuePair<string, string>(rwRow["BackendName"].ToString(), rwRow["QuestionID"].ToString()));
            }
            return ReturnResult.ToArray();
        }

        /// <summary>
        /// Lists all grille answers, keyed by DisplayName with BackendName as the value.
        /// </summary>
        public static KeyValuePair<string, string>[] GetGrilleAppAnswers()
        {
            List<KeyValuePair<string, string>> ReturnResult = new List<KeyValuePair<string, string>>();
            string sSQL = @"SELECT BackendName, DisplayName FROM GrilleAppAnswer ORDER BY DisplayName";
            DataSet ret = CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, sSQL);
            foreach (DataRow rwRow in ret.Tables[0].Rows)
            {
                ReturnResult.Add(new KeyValuePair<string, string>(rwRow["DisplayName"].ToString(), rwRow["BackendName"].ToString()));
            }
            return ReturnResult.ToArray();
        }

        /// <summary>
        /// Lists the grille answers linked to one question through GrilleAppQuestionToAnswer, with
        /// repeats removed by DISTINCT.
        /// </summary>
        public static KeyValuePair<string, string>[] GetGrilleAppAnswers(string QuestionID)
        {
            List<KeyValuePair<string, string>> ReturnResult = new List<KeyValuePair<string, string>>();
            string sSQL = "SELECT DISTINCT GrilleAppAnswer.BackendName, GrilleAppAnswer.DisplayName FROM GrilleAppAnswer " +
                            "INNER JOIN GrilleAppQuestionToAnswer ON (GrilleAppQuestionToAnswer.AnswerID = GrilleAppAnswer.AnswerID) " +
                            "WHERE GrilleAppQuestionToAnswer.QuestionID = @QuestionID " + 
                            "ORDER BY GrilleAppAnswer.DisplayName ";
            DataSet ret = ExecuteParameterizedQuery(sSQL, "@QuestionID", QuestionID);
            foreach (DataRow rwRow in ret.Tables[0].Rows)
            {
                ReturnResult.Add(new KeyValuePair<string, string>(rwRow["DisplayName"].ToString(), rwRow["BackendName"].ToString()));
            }
            return ReturnResult.ToArray();
        }
        #endregion

        #region Helper Methods

        /// <summary>
        /// Runs a query with one named parameter on the shared connection and returns the filled
        /// DataSet. Callers read the rows from Tables[0].
        /// </summary>
        private static DataSet ExecuteParameterizedQuery(string sSQL, string sParamName, string sParamValue)
        {
            SqlCommand comm = new SqlCommand(sSQL, CoreSettings.CurrentSystemSettings.ParadigmPlusConnection);
            // A null value is bound as an empty string, so it is sent as a real value that matches
            // no ID rather than as a parameter with no value.
            comm.Parameters.AddWithValue(sParamName, sParamValue ?? string.Empty);
            DataSet dsResult = new DataSet();
            using (SqlDataAdapter adapter = new SqlDataAdapter(comm))
            {
                // SqlDataAdapter.Fill opens a closed connection and closes it again afterwards,
                // and it leaves an already open connection open.
                adapter.Fill(dsResult);
            }
            return dsResult;
        }
        #endregion
    
    }
}
