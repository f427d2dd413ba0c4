/*
 * Saves, deletes and lists rule data on the configured connection. SaveRule walks a rule tree: for
 * pricing and drawing rules it first copies the parent's target settings onto its Or and Anded
 * child rules, then clears the parent's old type-specific rows with CleanRule, saves each child
 * recursively, and finally saves the parent's simple-rule row before inserting its BOM, pricing or
 * drawing row under that ID. DeleteRule clears the same rows, removes the condition and
 * simple-rule rows, then recurses into the children. The remaining methods run fixed SELECT
 * statements and turn each result row into a pair whose key is the display text and whose value is
 * the ID, with pricing lists filtered by price book.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Data.SqlClient;

namespace WeltaRiaEditor.TemplatesLogicCore
{
    public partial class CoreRoutines
    {
        #region Rule Management Routines
        /// <summary>
        /// Multi Purpose Save Task
        /// </summary>
        public static bool SaveRule(PKScriptGenerator.SimpleRule SourceRule, out string NewID)
        {
            NewID = "";
            // Children of a pricing rule take over the parent's price book so their own pricing
            // rows are inserted against the same book. Each foreach casts every child to
            // PricingRule, so a child of another type throws InvalidCastException.
            if (IsPricingRule(SourceRule))
            {
                if (SourceRule.OrRules != null)
                {
                    foreach(PKScriptGenerator.PricingRule R in SourceRule.OrRules)
                    {
                        R.PriceBookID = ((PKScriptGenerator.PricingRule)SourceRule).PriceBookID;
                    }
                }
                if (SourceRule.AndedRules != null)
                {
                    foreach (PKScriptGenerator.PricingRule R in SourceRule.AndedRules)
                    {
                        R.PriceBookID = ((PKScriptGenerator.PricingRule)SourceRule).PriceBookID;
                    }
                }
            }

            else if (IsDrawingRule(SourceRule))
            {
                // Drawing children copy the parent's target: a SetParametric parent passes on its
                // Parametric, a SetParameterValue parent its string value, float value and
                // Parameter. For any other drawing rule type the children are left as they are.
                // The loops assume every child has the same subclass as the parent.
                switch (((PKScriptGenerator.ADrawingRule)SourceRule ).DrawingRuleType )
                {
                    case PKScriptGenerator.DrawingRuleTypes.SetParametric :
                        if (SourceRule.OrRules != null)
                        {
                            foreach (PKScriptGenerator.SetParametricDrawingRule R in SourceRule.OrRules)
                            {
                                R.Parametric = ((PKScriptGenerator.SetParametricDrawingRule)SourceRule).Parametric;
                            }
                        }
                        if (SourceRule.AndedRules != null)
                        {
                            foreach (PKScriptGenerator.SetParametricDrawingRule R in SourceRule.AndedRules)
                            {
                                R.Parametric = ((PKScriptGenerator.SetParametricDrawingRule)SourceRule).Parametric;
                            }
                        }
                        break;
                    case PKScriptGenerator.DrawingRuleTypes.SetParameterValue:
                        if (SourceRule.OrRules != null)
                        {
                            foreach (PKScriptGenerator.SetParameterValueDrawingRule R in SourceRule.OrRules)
                            {
                                R.StringValue = ((PKScriptGenerator.SetParameterValueDrawingRule)SourceRule).StringValue;
                                R.FloatValue = ((PKScriptGenerator.SetParameterValueDrawingRule)SourceRule).FloatValue;
                                R.Parameter = ((PKScriptGenerator.SetParameterValueDrawingRule)SourceRule).Parameter;
                            }
                        }
                        if (SourceRule.AndedRules != null)
                        {
                            foreach (PKScriptGenerator.SetParameterValueDrawingRule R in SourceRule.AndedRules)
                            {
                                R.StringValue = ((PKScriptGenerator.SetParameterValueDrawingRule)SourceRule).StringValue;
                                R.FloatValue = ((PKScriptGenerator.SetParameterValueDrawingRule)SourceRule).FloatValue;
                                R.Parameter = ((PKScriptGenerator.SetParameterValueDrawingRule)SourceRule).Parameter;
                            }
                        }
                        break;
                }

            }

            // Runs before anything is written, so an existing rule loses its old question, BOM,
            // pricing and drawing rows and they are inserted afresh below; for a rule with ID 0 it
            // does nothing. Its result is not checked.
            CleanRule(SourceRule);
            if (SourceRule.OrRules != null)
            {
                // Children are saved before the parent and each call recurses into their own
                // children. Each call stores the child's new ID on the child object, so LocalNewID
                // is not needed here. A child that fails to save does not change the parent's
                // result.
                foreach (PKScriptGenerator.SimpleRule R in SourceRule.OrRules)
                {
                    string LocalNewID = "";
                    SaveRule(R, out LocalNewID);
                }
            }
            if (SourceRule.AndedRules != null)
            {
                foreach (PKScriptGenerator.SimpleRule R in SourceRule.AndedRules)
                {
                    string LocalNewID = "";
                    SaveRule(R, out LocalNewID);
                }
            }


            // The type checks run in the order BOM, pricing, drawing, then plain rule, and the
            // first match wins. Each branch saves the simple-rule row first and copies the
            // returned ID onto the rule, so the type-specific insert writes the right
            // SimpleRuleID. For example NewID "127" sets ID 127, and AddPricingRule then stores
            // SimpleRuleID 127. An empty NewID leaves the existing ID in place; a non-numeric one
            // makes Int32.Parse throw.
            bool Saved = false;
            if (IsBOMRule(SourceRule) == true)
            {
                if (SaveSimpleRule(SourceRule, out NewID))
                {
                    if (NewID != null && NewID.Length > 0)
                    {
                        SourceRule.ID = Int32.Parse(NewID);
                    }
                    string LastID = "";
                    // The type-specific row's own ID (LastID) is not used; Saved becomes true only
                    // when both the simple-rule save and this insert succeed.
                    if (AddBOMRule((PKScriptGenerator.BOMRule)SourceRule, out LastID))
                    {
                        Saved = true;
                    }
                }
            }
            else if (IsPricingRule(SourceRule) == true)
            {
                if (SaveSimpleRule(SourceRule, out NewID))
                {
                    if (NewID != null && NewID.Length > 0)
                    {
                        SourceRule.ID = Int32.Parse(NewID);
                    }
                    string LastID = "";
                    if (AddPricingRule((PKScriptGenerator.PricingRule)SourceRule, out LastID))
                    {
                        Saved = true;
                    }
                }
            }
            else if (IsDrawingRule(SourceRule) == true)
            {
                if (SaveSimpleRule(SourceRule, out NewID))
                {
                    if (NewID != null && NewID.Length > 0)
                    {
                        SourceRule.ID = Int32.Parse(NewID);
                    }
                    string LastID = "";
                    if (AddDrawingRule((PKScriptGenerator.ADrawingRule)SourceRule, out LastID))
                    {
                        Saved = true;
                    }
                }
            }
            else
            {
                // A rule of no special type needs only its simple-rule row, so success of
                // SaveSimpleRule alone decides the result.
                if (SaveSimpleRule (SourceRule, out NewID) == true)
                {
                    if (NewID != null && NewID.Length > 0)
                    {
                        SourceRule.ID = Int32.Parse(NewID);
                    }
                    Saved = true;
                }
            }
            return Saved;
        }

        /// <summary>
        /// Cleans out inner child Rules from a rule allowing re-population
        /// </summary>
        public static bool CleanRule(PKScriptGenerator.SimpleRule SourceRule)
        {
            // Only a saved rule (ID above zero) has rows to clear. One batch deletes the two
            // question rows that the simple rule references through SourceQuestionID and
            // TargetQuestionID, then the BOM, pricing and drawing rows linked by SimpleRuleID. The
            // SimpleRules row itself and its condition row are kept, so SaveRule can re-populate
            // the rule under the same ID.
            if (SourceRule.ID > 0)
            {
                if (SqlRoutines.ExecuteSQLNonQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection,
                    "DELETE FROM SimpleRuleQuestions WHERE ID = (SELECT SourceQuestionID FROM " +
                    "SimpleRules WHERE ID = " + SourceRule.ID.ToString() + ") " +
                    "DELETE FROM SimpleRuleQuestions WHERE ID = (SELECT TargetQuestionID FROM " +
                    "SimpleRules WHERE ID = " + SourceRule.ID.ToString() + ") " +
                    "DELETE FROM BOM_Rules WHERE br_SimpleRuleID = " + SourceRule.ID.ToString() + " " +
                    "DELETE FROM PricingRules WHERE SimpleRuleID = " + SourceRule.ID.ToString() + " " +
                    "DELETE FROM DrawingRules WHERE SimpleRuleID = " + SourceRule.ID.ToString()) > 0)
                {
                    return true;
                }
            }
            return false;
        }

        public static bool DeleteRule(PKScriptGenerator.SimpleRule SourceRule)
        {
            // CleanRule must run first because its question deletes look up IDs through the
            // SimpleRules row that this method removes. In the same way the condition row is
            // deleted, by looking up ConditionTypesID, before the SimpleRules row.
            CleanRule(SourceRule);
            string Sql = "";
            Sql += "DELETE FROM SimpleRuleConditions WHERE ID = (SELECT ConditionTypesID FROM SimpleRules WHERE ID = "
                + SourceRule.ID.ToString() + ") ";
            Sql += "DELETE FROM SimpleRules WHERE ID = " + SourceRule.ID;
            if (SqlRoutines.ExecuteSQLNonQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, Sql) > 0)
            {
                bool Success = true;
                if (SourceRule.OrRules != null)
                {
                    foreach (PKScriptGenerator.SimpleRule R in SourceRule.OrRules)
                    {
                        if (DeleteRule(R) == false)
                        {
                            Success = false;
                        }
                    }
                }
                if (SourceRule.AndedRules != null )
                {
                    foreach (PKScriptGenerator.SimpleRule R in SourceRule.AndedRules)
                    {
                        if (DeleteRule(R) == false)
                        {
                            Success = false;
                        }
                    }
                }
                return Success;
            }
            return false;
        }
        #endregion

        #region Pricing Database Calls

        /// <summary>
        /// Gets a populated list of pricebooks
        /// </summary>
        public static int[] GetPricingBookIDs()
        {
            // Each ID is parsed from the column's text with Int32.Parse into a plain int array, in
            // the order the query returns rows.
            List<int> ReturnValue = new List<int>();
            string Sql = "SELECT ID FROM Pricebooks";
            System.Data.DataSet _DataSet = SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, Sql);
            foreach (System.Data.DataRow _DataRow in _DataSet.Tables[0].Rows)
            {
                ReturnValue.Add(Int32.Parse(_DataRow["ID"].ToString()));
            }
            return ReturnValue.ToArray(); 
        }
        public static KeyValuePair<string, int>[] GetPricingBooks()
        {
            // Key is the price book name and value its ID as an int. The array can hold duplicate
            // names, so a lookup by name is not guaranteed to be unique.
            List<KeyValuePair<string, int>> ReturnValue = new List<KeyValuePair<string, int>>();
            string Sql = "SELECT ID, Name FROM Pricebooks";
            System.Data.DataSet _DataSet = SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, Sql);
            foreach (System.Data.DataRow _DataRow in _DataSet.Tables[0].Rows)
            {
                ReturnValue.Add(new KeyValuePair<string, int>(_DataRow["Name"].ToString(), Int32.Parse(_DataRow["ID"].ToString())));
            }
            return ReturnValue.ToArray(); 
        }
        public static KeyValuePair<string, string>[] GetPricingModifiers(int PriceBookID)
        {
            // Only modifiers of the given price book are returned, sorted by name; the ID stays as
            // text in the pair's value.
            List<KeyValuePair<string, string>> ReturnValue = new List<KeyValuePair<string, string>>();
            string Sql = "SELECT ID, Name FROM PriceMods WHERE PricebookID = "+PriceBookID.ToString()  +" ORDER BY NAME";
            System.Data.DataSet _DataSet = SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, Sql);
            foreach (System.Data.DataRow _DataRow in _DataSet.Tables[0].Rows)
            {
                ReturnValue.Add(new KeyValuePair<string, string>(_DataRow["Name"].ToString(), _DataRow["ID"].ToString()));
            }
            return ReturnValue.ToArray(); 
        }
        public static KeyValuePair<string, string>[] GetPricingVariables(int PriceBookID)
        {
            // Same shape as the modifier list: name as key, ID text as value, filtered by the
            // given price book.
            List<KeyValuePair<string, string>> ReturnValue = new List<KeyValuePair<string, string>>();
            string Sql = "SELECT ID, Name FROM PricingVariables WHERE PriceBookID = " + PriceBookID.ToString() + "ORDER BY NAME";
            System.Data.DataSet _DataSet = SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, Sql);
            foreach (System.Data.DataRow _DataRow in _DataSet.Tables[0].Rows)
            {
                ReturnValue.Add(new KeyValuePair<string, string>(_DataRow["Name"].ToString(), _DataRow["ID"].ToString()));
            }
            return ReturnValue.ToArray(); 
        }
        public static KeyValuePair<string, string>[] GetPricingLookups(int PriceBookID)
        {
            // Pricing lookups of one price book, as name and ID-text pairs sorted by name.
            List<KeyValuePair<string, string>> ReturnValue = new List<KeyValuePair<string, string>>();
            string Sql = "SELECT ID, Name FROM PricingLookups WHERE PriceBookID = " + PriceBookID.ToString() + " ORDER BY Name";
            System.Data.DataSet _DataSet = SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, Sql);
            foreach (System.Data.DataRow _DataRow in _DataSet.Tables[0].Rows)
            {
                ReturnValue.Add(new KeyValuePair<string, string>(_DataRow["Name"].ToString(), _DataRow["ID"].ToString()));
            }
            return ReturnValue.ToArray(); 
        }
        #endregion
        #region BOM Database Calls
        public static KeyValuePair<string, string>[] GetBOMAssemblies ()
        {
            // The BOM lists are not filtered by price book; each one returns name as key and ID
            // text as value, sorted by name.
            List<KeyValuePair<string, string>> ReturnValue = new List<KeyValuePair<string, string>>();
            string Sql = "SELECT asm_ID, asm_Name FROM BOM_Assemblies ORDER BY asm_Name";
            System.Data.DataSet _DataSet = SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, Sql);
            foreach (System.Data.DataRow _DataRow in _DataSet.Tables[0].Rows)
            {
                ReturnValue.Add(new KeyValuePair<string, string>(_DataRow["asm_Name"].ToString(), _DataRow["asm_ID"].ToString()));
            }
            return ReturnValue.ToArray(); 
        }

        public static KeyValuePair<string, string>[] GetBOMParts()
        {
            // Every part in the table is returned, as name and ID-text pairs sorted by name.
            List<KeyValuePair<string, string>> ReturnValue = new List<KeyValuePair<string, string>>();
            string Sql = "SELECT prt_ID, prt_Name FROM BOM_Parts ORDER BY prt_name";
            System.Data.DataSet _DataSet = SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, Sql);
            foreach (System.Data.DataRow _DataRow in _DataSet.Tables[0].Rows)
            {
                ReturnValue.Add(new KeyValuePair<string, string>(_DataRow["prt_Name"].ToString(), _DataRow["prt_ID"].ToString()));
            }
            return ReturnValue.ToArray();        
        }

        public static KeyValuePair<string, string>[] GetBOMAssemblyInstructions()
        {
            // Instructions classed as 'Assembly' or 'Both' are listed, so an instruction classed
            // 'Both' also appears in the part instruction list.
            List<KeyValuePair<string, string>> ReturnValue = new List<KeyValuePair<string, string>>();
            string Sql =
                "SELECT inst_ID, inst_Name FROM BOM_Instructions WHERE inst_Clasification = 'Assembly' OR inst_Clasification = 'Both'" +
                " ORDER BY inst_Name";
            System.Data.DataSet _DataSet = SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, Sql);
            foreach (System.Data.DataRow _DataRow in _DataSet.Tables[0].Rows)
            {
                ReturnValue.Add(new KeyValuePair<string, string>(_DataRow["inst_Name"].ToString(), _DataRow["inst_ID"].ToString()));
            }
            return ReturnValue.ToArray();  
        }

        public static KeyValuePair<string, string>[] GetBOMPartInstructions()
        {
            // Mirrors the assembly list: 'Part' and 'Both' instructions, sorted by name.
            List<KeyValuePair<string, string>> ReturnValue = new List<KeyValuePair<string, string>>();
            string Sql =
                "SELECT inst_ID, inst_Name FROM BOM_Instructions WHERE inst_Clasification = 'Part' OR inst_Clasification = 'Both' " +
                "ORDER BY inst_Name";
            System.Data.DataSet _DataSet = SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, Sql);
            foreach (System.Data.DataRow _DataRow in _DataSet.Tables[0].Rows)
            {
                ReturnValue.Add(new KeyValuePair<string, string>(_DataRow["inst_Name"].ToString(), _DataRow["inst_ID"].ToString()));
            }
            return ReturnValue.ToArray();  
        }

        public static KeyValuePair<string, string>[] GetBOMRoutingCodes()
        {
            // The routing code itself is both the key and the sort order.
            List<KeyValuePair<string, string>> ReturnValue = new List<KeyValuePair<string, string>>();
            string Sql = "SELECT rc_ID, rc_Code FROM BOM_RoutingCodes ORDER BY rc_Code";
            System.Data.DataSet _DataSet = SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, Sql);
            foreach (System.Data.DataRow _DataRow in _DataSet.Tables[0].Rows)
            {
                ReturnValue.Add(new KeyValuePair<string, string>(_DataRow["rc_Code"].ToString(), _DataRow["rc_ID"].ToString()));
            }
            return ReturnValue.ToArray(); 
        }

        public static KeyValuePair<string, string>[] GetBOMWindowBaseUnits()
        {
            // Only rows with description type 1 are listed. The key joins seven descriptive
            // columns with " - ", so values A to G give "A - B - C - D - E - F - G"; an empty
            // column still leaves its separator.
            List<KeyValuePair<string, string>> ReturnValue = new List<KeyValuePair<string, string>>();
            string Sql =
                "SELECT sd_ID, sd_ShortDescription, sd_Series, sd_ProductType, sd_Shape, sd_ProductConfiguration, " +
                "sd_BaseProductType, sd_SubUnitType FROM BOM_ShortDescID WHERE sd_DescriptionTypeID = 1 ORDER BY sd_ShortDescription";
            System.Data.DataSet _DataSet = SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, Sql);
            foreach (System.Data.DataRow _DataRow in _DataSet.Tables[0].Rows)
            {
                ReturnValue.Add(new KeyValuePair<string, string>(_DataRow["sd_ShortDescription"].ToString() + " - " +
                _DataRow["sd_Series"].ToString() + " - " + _DataRow["sd_ProductType"].ToString() + " - " + _DataRow["sd_Shape"].ToString()+ " - " +
                    _DataRow["sd_ProductConfiguration"].ToString() + " - " + _DataRow["sd_BaseProductType"].ToString() + " - " + _DataRow["sd_SubUnitType"].ToString(), _DataRow["sd_ID"].ToString()));
            }
            return ReturnValue.ToArray();  
        }
        public static KeyValuePair<string, string>[] GetBOMWrappingBaseUnits()
        {
            // Identical to the window list except that it selects description type 2.
            List<KeyValuePair<string, string>> ReturnValue = new List<KeyValuePair<string, string>>();
            string Sql =
                "SELECT sd_ID, sd_ShortDescription, sd_Series, sd_ProductType, sd_Shape, sd_ProductConfiguration, " +
                "sd_BaseProductType, sd_SubUnitType FROM BOM_ShortDescID WHERE sd_DescriptionTypeID = 2 ORDER BY sd_ShortDescription";
            System.Data.DataSet _DataSet = SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, Sql);
            foreach (System.Data.DataRow _DataRow in _DataSet.Tables[0].Rows)
            {
                ReturnValue.Add(new KeyValuePair<string, string>(_DataRow["sd_ShortDescription"].ToString() + " - " +
                _DataRow["sd_Series"].ToString() + " - " + _DataRow["sd_ProductType"].ToString() + " - " + _DataRow["sd_Shape"].ToString()+ " - " +
                    _DataRow["sd_ProductConfiguration"].ToString() + " - " + _DataRow["sd_BaseProductType"].ToString() + " - " + _DataRow["sd_SubUnitType"].ToString(), _DataRow["sd_ID"].ToString()));
            }
            return ReturnValue.ToArray();  
        }
        public static KeyValuePair<string, string>[] GetBOMLookupTables()
        {
            // BOM lookup tables as name and ID-text pairs, sorted by name.
            List<KeyValuePair<string, string>> ReturnValue = new List<KeyValuePair<string, string>>();
            string Sql =
                "SELECT blt_ID, blt_Name FROM BOM_LookupTables ORDER BY blt_NAme";
            System.Data.DataSet _DataSet = SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, Sql);
            foreach (System.Data.DataRow _DataRow in _DataSet.Tables[0].Rows)
            {
                ReturnValue.Add(new KeyValuePair<string, string>(_DataRow["blt_Name"].ToString(), _DataRow["blt_ID"].ToString()));
            }
            return ReturnValue.ToArray(); 
        }
        public static KeyValuePair<string, string>[] GetBOMVirtualFunctions()
        {
            // BOM virtual functions as name and ID-text pairs, sorted by name.
            List<KeyValuePair<string, string>> ReturnValue = new List<KeyValuePair<string, string>>();
            string Sql =
                "SELECT vf_ID, vf_Name FROM BOM_VirtualFunctions ORDER BY vf_Name";
            System.Data.DataSet _DataSet = SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, Sql); 
            foreach (System.Data.DataRow _DataRow in _DataSet.Tables[0].Rows)
            {
                ReturnValue.Add(new KeyValuePair<string, string>(_DataRow["vf_Name"].ToString(), _DataRow["vf_ID"].ToString()));
            }
            return ReturnValue.ToArray(); 
        }
        #endregion
    }
}
