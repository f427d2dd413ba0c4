/*
 * Supplies the option lists and seed data that the bill-of-materials logic works from. One fixed
 * product-type list is built in memory. The rest is read either from the shared oTemplatesDataSet,
 * whose rows are filtered by their Type column, or from SQL tables through ExecuteSQLQuery and
 * ExecuteSQLNonQuery against oSettings.ConnectionString. The Set…Defaults methods all work the
 * same way: read the names already stored, then UPDATE each desired entry that matches a stored
 * name and INSERT each one that doesn't, one statement per entry. The global-flags pair reads and
 * writes a settings row.
 */
using System;
using System.Collections;
using System.Collections.Generic;

using System.Windows.Forms;
using System.Data;
using System.Data.SqlClient;
using ZALDETIA.BOMGenerator.Logic.BaseObjects; 
using ZALDETIA.BOMGenerator.Logic.Other;
using ZALDETIA.BOMGenerator.Logic.DataObjects;
using ZALDETIA.BOMGenerator.Logic.DataObjects.Other;
using System.ComponentModel;

namespace ZALDETIA.BOMGenerator.Logic
{
    public partial class AdvancedHelperClass
    {
        #region Public Methods
        /// <summary>
        /// Builds a new list on every call from fixed entries with no database access, so edits to
        /// the returned list never reach later callers. Each entry passes the same text as both
        /// constructor arguments.
        /// </summary>
        public ProductTypeList GetAllProductTypes()
        {
            ProductTypeList List = new ProductTypeList();
            List.Add(new ProductType("Direct Set", "Direct Set"));
            List.Add(new ProductType("6\" Block", "6\" Block"));
            List.Add(new ProductType("6\" Picture", "6\" Picture"));
            List.Add(new ProductType("6\" Casement", "6\" Casement"));
            List.Add(new ProductType("6\" Awning", "6\" Awning"));
            List.Add(new ProductType("6\" Fixed", "6\" Fixed"));
            List.Add(new ProductType("6\" Single Stair", "6\" Single Stair"));
            List.Add(new ProductType("6\" Double Stair", "6\" Double Stair"));
            List.Add(new ProductType("6\" Southwest", "6\" Southwest"));
            List.Add(new ProductType("8\" Block", "8\" Block"));
            List.Add(new ProductType("8\" Picture", "8\" Picture"));
            List.Add(new ProductType("8\" Casement", "8\" Casement"));
            List.Add(new ProductType("8\" Awning", "8\" Awning"));
            List.Add(new ProductType("8\" Fixed", "8\" Fixed"));
            List.Add(new ProductType("8\" Single Stair", "8\" Single Stair"));
            List.Add(new ProductType("8\" Double Stair", "8\" Double Stair"));
            List.Add(new ProductType("8\" Southwest", "8\" Southwest"));
            List.Add(new ProductType("Sash Set", "Sash Set"));
            List.Add(new ProductType("Casement", "Casement"));
            List.Add(new ProductType("Awning", "Awning"));
            List.Add(new ProductType("Hopper", "Hopper"));
            List.Add(new ProductType("French Casement", "French Casement"));
            List.Add(new ProductType("Single Hung", "Single Hung"));
            List.Add(new ProductType("Double Hung", "Double Hung"));
            List.Add(new ProductType("Triple Hung", "Triple Hung"));
            List.Add(new ProductType("Picture Over Picture", "Picture Over Picture"));
            List.Add(new ProductType("Single Slider", "Single Slider"));
            List.Add(new ProductType("Double Slider", "Double Slider"));
            List.Add(new ProductType("Triple Slider", "Triple Slider"));
            List.Add(new ProductType("Quad Slider", "Quad Slider"));
            List.Add(new ProductType("Single Sliding Patio Door", "Single Sliding Patio Door"));
            List.Add(new ProductType("Double Sliding Patio Door", "Double Sliding Patio Door"));
            List.Add(new ProductType("Triple Sliding Patio Door", "Triple Sliding Patio Door"));
            List.Add(new ProductType("Quad Sliding Patio Door", "Quad Sliding Patio Door"));
            List.Add(new ProductType("Single Side Hinged Door", "Single Side Hinged Door"));
            List.Add(new ProductType("Double Side Hinged Door", "Double Side Hinged Door"));
            List.Add(new ProductType("Triple Side Hinged Door", "Triple Side Hinged Door"));
            List.Add(new ProductType("Quad Side Hinged Door", "Quad Side Hinged Door"));
            List.Add(new ProductType("Double Center Hinged Door", "Double Center Hinged Door"));
            List.Add(new ProductType("Triple Center Hinged Door", "Triple Center Hinged Door"));
            List.Add(new ProductType("Quad Center Hinged Door", "Quad Center Hinged Door"));
            List.Add(new ProductType("Quad Sliding Patio Door", "Quad Sliding Patio Door"));
            List.Add(new ProductType("Single Entry Door", "Single Entry Door"));
            List.Add(new ProductType("Double Entry Door", "Double Entry Door"));
            List.Add(new ProductType("Triple Entry Door", "Triple Entry Door"));
            List.Add(new ProductType("Quad Entry Door", "Quad Entry Door"));
            List.Add(new ProductType("Storm Door", "Storm Door"));
            List.Add(new ProductType("Garage To House Door", "Garage To House Door"));
            List.Add(new ProductType("Renovation Door", "Renovation Door"));
            return List;
        }

        /// <summary>
        /// Shortcut for the overload with no leading blank entry.
        /// </summary>
        public string[] GetAllSeriesFromTemplates()
        {
            return GetAllSeriesFromTemplates(false);
        }

        /// <summary>
        /// Returns the DisplayName of every template row whose Type is 1. Passing IncludeBlank puts
        /// an empty string first, so a combo box can offer "nothing selected".
        /// </summary>
        public string[] GetAllSeriesFromTemplates(bool IncludeBlank)
        {
            List<string> Items = new List<string>();

            try
            {
                // oTemplatesDataSet is shared state loaded elsewhere in the class. If it has no
                // records, the result is an empty array even when IncludeBlank is true, because
                // the blank is only added inside this check.
                if (HelperRoutines.DataSetHasRecords(oTemplatesDataSet))
                {
                    if (IncludeBlank)
                    {
                        Items.Add("");
                    }

                    // DataTable.Select filters on the Type column, and the rows are returned in
                    // the order Select yields them. Example: rows (Type 1, "Vinyl"), (Type 2,
                    // "Slider"), (Type 1, "Wood") give ["Vinyl", "Wood"], or ["", "Vinyl", "Wood"]
                    // when IncludeBlank is true.
                    foreach (DataRow oRow in oTemplatesDataSet.Tables[0].Select("Type = 1"))
                    {
                        Items.Add(oRow["DisplayName"].ToString());
                    }
                }
            }
            catch (SqlException)
            {
                // A SqlException is reported to the user and not rethrown. The method then returns
                // whatever names were gathered before the exception.
                MessageBox.Show("Error while loading series information", "Critical Error", MessageBoxButtons.OK);
            }

            return Items.ToArray();
        }

        /// <summary>
        /// Shortcut for the overload with no leading blank entry.
        /// </summary>
        public string[] GetAllProductTypesFromTemplates()
        {
            return GetAllProductTypesFromTemplates(false);
        }

        /// <summary>
        /// Same pattern as the series lookup, but it keeps template rows whose Type is 2.
        /// </summary>
        public string[] GetAllProductTypesFromTemplates(bool IncludeBlank)
        {
            List<string> Items = new List<string>();

            try
            {
                if (HelperRoutines.DataSetHasRecords(oTemplatesDataSet))
                {
                    if (IncludeBlank)
                    {
                        Items.Add("");
                    }

                    foreach (DataRow oRow in oTemplatesDataSet.Tables[0].Select("Type = 2"))
                    {
                        Items.Add(oRow["DisplayName"].ToString());
                    }
                }
            }
            catch (SqlException)
            {
                MessageBox.Show("Error while loading product type information", "Critical Error", MessageBoxButtons.OK);
            }

            return Items.ToArray();
        }

        /// <summary>
        /// Shortcut for the overload with no leading blank entry.
        /// </summary>
        public string[] GetAllShapesFromTemplates()
        {
            return GetAllShapesFromTemplates(false);
        }

        /// <summary>
        /// Same pattern as the series lookup, but it keeps template rows whose Type is 3.
        /// </summary>
        public string[] GetAllShapesFromTemplates(bool IncludeBlank)
        {
            List<string> Items = new List<string>();

            try
            {
                if (HelperRoutines.DataSetHasRecords(oTemplatesDataSet))
                {

                    if (IncludeBlank)
                    {
                        Items.Add("");
                    }

                    foreach (DataRow oRow in oTemplatesDataSet.Tables[0].Select("Type = 3"))
                    {
                        Items.Add(oRow["DisplayName"].ToString());
                    }
                }
            }
            catch (SqlException)
            {
                MessageBox.Show("Error while loading shape information", "Critical Error", MessageBoxButtons.OK);
            }

            return Items.ToArray();
        }

        /// <summary>
        /// Shortcut for the overload with no leading blank entry.
        /// </summary>
        public string[] GetAllProductConfigurationsFromTemplates()
        {
            return GetAllProductConfigurationsFromTemplates(false);
        }

        /// <summary>
        /// Same pattern as the series lookup for Type 4 rows, with one extra step: a "Standard"
        /// entry is guaranteed whenever the template data has any records.
        /// </summary>
        public string[] GetAllProductConfigurationsFromTemplates(bool IncludeBlank)
        {
            List<string> Items = new List<string>();

            try
            {
                if (HelperRoutines.DataSetHasRecords(oTemplatesDataSet))
                {
                    if (IncludeBlank)
                    {
                        Items.Add("");
                    }
                    
                    foreach (DataRow oRow in oTemplatesDataSet.Tables[0].Select("Type = 4"))
                    {
                        Items.Add(oRow["DisplayName"].ToString());
                    }

                    // The Contains check is an exact, case-sensitive match. If a Type 4 row is
                    // already named "Standard", it keeps the position Select gave it. A row named
                    // "standard" does not count, so "Standard" is still inserted.
                    if (!Items.Contains("Standard"))
                    {
                        // The insert position skips the optional blank so the blank stays first.
                        // Example: rows "Mulled" and "Stacked" with IncludeBlank give ["",
                        // "Standard", "Mulled", "Stacked"]; without it they give ["Standard",
                        // "Mulled", "Stacked"].
                        if (IncludeBlank)
                        {
                            Items.Insert(1, "Standard");
                        }
                        else
                        {
                            Items.Insert(0, "Standard");
                        }
                        
                    }
                }
            }
            catch (SqlException)
            {
                MessageBox.Show("Error while loading product configuration information", "Critical Error", MessageBoxButtons.OK);
            }

            return Items.ToArray();
        }

        /// <summary>
        /// Shortcut for the overload with no leading blank entry.
        /// </summary>
        public string[] GetAllSubUnitTypesFromTemplates()
        {
            return GetAllSubUnitTypesFromTemplates(false);
        }

        /// <summary>
        /// Same pattern as the series lookup, but it keeps template rows whose Type is 6.
        /// </summary>
        public string[] GetAllSubUnitTypesFromTemplates(bool IncludeBlank)
        {
            List<string> Items = new List<string>();

            try
            {
                if (HelperRoutines.DataSetHasRecords(oTemplatesDataSet))
                {
                    if (IncludeBlank)
                    {
                        Items.Add("");
                    }
              
                    foreach (DataRow oRow in oTemplatesDataSet.Tables[0].Select("Type = 6"))
                    {
                        Items.Add(oRow["DisplayName"].ToString());
                    }
                }
            }
            catch (SqlException)
            {
                MessageBox.Show("Error while loading sub unit type information", "Critical Error", MessageBoxButtons.OK);
            }

            return Items.ToArray();
        }

        /// <summary>
        /// Returns a new list that holds only the "Not Set" assembly type, with ID "1" and enum
        /// index 0. It does not read the database.
        /// </summary>
        public AssemblyTypeList NewGetAllAssemblyTypes()
        {
            AssemblyTypeList List = new AssemblyTypeList();
            List.Add(new AssemblyType("1", "Not Set", 0));
            return List;
        }

        /// <summary>
        /// Writes the type's EnumIndex onto every row of the assembly table whose
        /// asm_AssemblyTypeID equals the type's ID, so all assemblies of that type carry the same
        /// index.
        /// </summary>
        public void UpdateAssemblyTypeEnumIndexReferences(AssemblyType oAssemblyType)
        {
            string cmdText = "UPDATE " + oSettings.AssemblyTableName + " SET ";
            // ID and EnumIndex are concatenated without quotes, so their string forms must be
            // valid SQL numeric literals for the statement to run.
            cmdText += "asm_AssemblyTypeEnumIndex = " + oAssemblyType.EnumIndex;
            cmdText += " WHERE asm_AssemblyTypeID = " + oAssemblyType.ID;

            ExecuteSQLNonQuery(oSettings.ConnectionString, cmdText);
        }

        /// <summary>
        /// Same as the assembly version, for the instruction table: every row with a matching
        /// inst_InstructionTypeID gets the type's EnumIndex.
        /// </summary>
        public void UpdateInstructionTypeEnumIndexReferences(InstructionType oInstructionType)
        {
            string cmdText = "UPDATE " + oSettings.InstructionTableName + " SET ";
            cmdText += "inst_InstructionTypeEnumIndex = " + oInstructionType.EnumIndex;
            cmdText += " WHERE inst_InstructionTypeID = " + oInstructionType.ID;

            ExecuteSQLNonQuery(oSettings.ConnectionString, cmdText);
        }

        /// <summary>
        /// Always returns an empty string, whatever the state of the object.
        /// </summary>
        public string GetAssignedParameterValues()
        {
            return "";
        }

        /// <summary>
        /// Seeds only the lookup table named in TableName. The switch compares the literal names,
        /// case-sensitively, and an unmatched name does nothing.
        /// </summary>
        public void SetStaticTableDefaults(string TableName)
        {
            switch (TableName)
            {
                // The case labels are fixed names, while some of the seeding methods build their
                // SQL from table names in oSettings. The match therefore depends only on the
                // literal passed in, not on what oSettings holds.
                case "BOM_AssemblyTypes":
                    SetAssemblyTypesDefaults();
                    break;
                case "BOM_InstructionTypes":
                    SetInstructionTypesDefaults();
                    break;
                case "BOM_InstructionClassifications":
                    SetInstructionClassificationsDefaults();
                    break;
                case "BOM_ShortDescriptionTypes":
                    SetShortDescriptionTypesDefaults();
                    break;
                case "BOM_ValueRuleTypes":
                    SetValueRuleTypesDefaults();
                    break;
                case "BOM_WindowShapes":
                    SetWindowShapeDefaults();
                    break;
            }
        }

        /// <summary>
        /// Seeds all six lookup tables one after another. Each method reads and writes its own
        /// table only, so the order has no effect on the results.
        /// </summary>
        public void SetStaticTableDefaults()
        {
            SetAssemblyTypesDefaults();
            SetInstructionTypesDefaults();
            SetInstructionClassificationsDefaults();
            SetShortDescriptionTypesDefaults();
            SetValueRuleTypesDefaults();
            SetWindowShapeDefaults();
        }

        /// <summary>
        /// Makes sure every assembly type in the list below exists in the assembly type table with
        /// its enumeration index. Stored rows whose names are not in the list are left untouched,
        /// and nothing is ever deleted.
        /// </summary>
        public void SetAssemblyTypesDefaults()
        {
            DataSet dsAssemblyTypes;
            string cmdText;
            // Each desired item is a name and enumeration index pair, both as strings. Each
            // current item is a one-element array that holds only a stored name.
            ArrayList DesiredItems = new ArrayList();
            ArrayList CurrentItems = new ArrayList();
            bool Found = false;

            // The index strings go into the SQL unquoted, so each must stay a plain integer.
            DesiredItems.Add(new string[] { "Not Set", "0" });
            DesiredItems.Add(new string[] { "Frame", "1" });
            DesiredItems.Add(new string[] { "Glass", "2" });
            DesiredItems.Add(new string[] { "Screen", "3" });
            DesiredItems.Add(new string[] { "Sash", "4" });
            DesiredItems.Add(new string[] { "Grille", "6" });
            DesiredItems.Add(new string[] { "Window", "7" });
            DesiredItems.Add(new string[] { "Spacer", "8" });
            DesiredItems.Add(new string[] { "Hardware", "9" });

            // Get current Assembly type information
            dsAssemblyTypes = ExecuteSQLQuery(oSettings.ConnectionString, "SELECT * FROM " + oSettings.AssemblyTypeTableName);
            // An empty or missing result leaves CurrentItems empty, so every desired type falls
            // through to an INSERT.
            if (HelperRoutines.DataSetHasRecords(dsAssemblyTypes))
            {
                foreach (DataRow dr in dsAssemblyTypes.Tables[0].Rows)
                {
                    CurrentItems.Add(new string[] { dr["at_Name"].ToString() });
                }
            }

            // Update or insert the correct assembly types in the database
            foreach (String[] DesiredItem in DesiredItems)
            {
                // Found must be reset for each desired item, or one match would turn every later
                // item into an UPDATE.
                Found = false;

                foreach (String[] CurrentItem in CurrentItems)
                {
                    // String == is an ordinal, case-sensitive comparison. A stored "frame" does
                    // not match "Frame", so a second row named "Frame" would be inserted.
                    if (DesiredItem[0] == CurrentItem[0])
                    {
                        Found = true;
                        break;
                    }
                }

                // The SET writes back the same name the WHERE matches on, so the index is the only
                // value that changes. Example: with "Frame" stored, this sends UPDATE … SET
                // at_Name = 'Frame', at_EnumerationIndex = 1 WHERE at_Name = 'Frame'. Every stored
                // row with that name is updated.
                if (Found) // Update
                {
                    cmdText = "UPDATE " + oSettings.AssemblyTypeTableName;
                    cmdText += " SET";
                    cmdText += " at_Name = '" + HelperRoutines.MakeStringSQLSafe(DesiredItem[0]) + "'";
                    cmdText += ", at_EnumerationIndex = " + DesiredItem[1];
                    cmdText += " WHERE";
                    cmdText += " at_Name = '" + HelperRoutines.MakeStringSQLSafe(DesiredItem[0]) + "'";
                }
                else // Insert
                {
                    cmdText = "INSERT INTO " + oSettings.AssemblyTypeTableName;
                    cmdText += " (";
                    cmdText += "at_Name";
                    cmdText += ", at_EnumerationIndex";
                    cmdText += ")";
                    cmdText += " VALUES ";
                    cmdText += "(";
                    cmdText += "'" + HelperRoutines.MakeStringSQLSafe(DesiredItem[0]) + "'";
                    cmdText += ", " + DesiredItem[1];
                    cmdText += ")";
                }
                // Each desired item is sent as its own statement on its own call, in list order.
                ExecuteSQLNonQuery(oSettings.ConnectionString, cmdText);
            }

        }

        /// <summary>
        /// Same read-compare-upsert pattern as the assembly types, against the instruction type
        /// table and its it_ columns. Unlisted stored rows are kept.
        /// </summary>
        public void SetInstructionTypesDefaults()
        {
            DataSet dsInstructionTypes;
            string cmdText;
            ArrayList DesiredItems = new ArrayList();
            ArrayList CurrentItems = new ArrayList();
            bool Found = false;

            // The name and index pairs follow the same format as the assembly list. The index
            // strings are inserted unquoted into the SQL.
            DesiredItems.Add(new string[] { "Not Set", "0" });
            DesiredItems.Add(new string[] { "Frame Width", "1" });
            DesiredItems.Add(new string[] { "Frame Height", "2" });

            // Get current Instruction type information
            dsInstructionTypes = ExecuteSQLQuery(oSettings.ConnectionString, "SELECT * FROM " + oSettings.InstructionTypeTableName);
            if (HelperRoutines.DataSetHasRecords(dsInstructionTypes))
            {
                foreach (DataRow dr in dsInstructionTypes.Tables[0].Rows)
                {
                    // Only the name column is kept, because matching is done on the name alone.
                    CurrentItems.Add(new string[] { dr["it_Name"].ToString() });
                }
            }

            // Update or insert the correct instruction types in the database
            foreach (String[] DesiredItem in DesiredItems)
            {
                // Reset for each desired item so an earlier match cannot carry over.
                Found = false;

                foreach (String[] CurrentItem in CurrentItems)
                {
                    if (DesiredItem[0] == CurrentItem[0])
                    {
                        Found = true;
                        break;
                    }
                }

                // The SET writes back the matched name, so the update only refreshes
                // it_EnumerationIndex.
                if (Found) // Update
                {
                    cmdText = "UPDATE " + oSettings.InstructionTypeTableName;
                    cmdText += " SET";
                    cmdText += " it_Name = '" + HelperRoutines.MakeStringSQLSafe(DesiredItem[0]) + "'";
                    cmdText += ", it_EnumerationIndex = " + DesiredItem[1];
                    cmdText += " WHERE";
                    cmdText += " it_Name = '" + HelperRoutines.MakeStringSQLSafe(DesiredItem[0]) + "'";
                }
                else 
                {
                    cmdText = "INSERT INTO " + oSettings.InstructionTypeTableName;
                    cmdText += " (";
                    cmdText += "it_Name";
                    cmdText += ", it_EnumerationIndex";
                    cmdText += ")";
                    cmdText += " VALUES ";
                    cmdText += "(";
                    cmdText += "'" + HelperRoutines.MakeStringSQLSafe(DesiredItem[0]) + "'";
                    cmdText += ", " + DesiredItem[1];
                    cmdText += ")";
                }
                // One statement per desired item, run in list order.
                ExecuteSQLNonQuery(oSettings.ConnectionString, cmdText);
            }

        }

        /// <summary>
        /// Seeds the classification table with the same pattern, but the items are names only, with
        /// no index column.
        /// </summary>
        public void SetInstructionClassificationsDefaults()
        {
            DataSet ds;
            string cmdText;
            ArrayList DesiredItems = new ArrayList();
            ArrayList CurrentItems = new ArrayList();
            bool Found = false;

            // Single-element arrays keep the same shape as the other seed lists, so the matching
            // loop reads DesiredItem[0] the same way.
            DesiredItems.Add(new string[] { "Assembly" });
            DesiredItems.Add(new string[] { "Part" });
            DesiredItems.Add(new string[] { "Both" });

            // Get current instruction classification information
            ds = ExecuteSQLQuery(oSettings.ConnectionString, "SELECT * FROM " + oSettings.InstructionClassificationTableName);
            if (HelperRoutines.DataSetHasRecords(ds))
            {
                foreach (DataRow dr in ds.Tables[0].Rows)
                {
                    // ic_Clasification is the column name used here, and it must match the table
                    // exactly for this read and the statements below.
                    CurrentItems.Add(new string[] { dr["ic_Clasification"].ToString() });
                }
            }

            // Update or insert the correct instruction classifications in the database
            foreach (String[] DesiredItem in DesiredItems)
            {
                Found = false;

                foreach (String[] CurrentItem in CurrentItems)
                {
                    if (DesiredItem[0] == CurrentItem[0])
                    {
                        Found = true;
                        break;
                    }
                }

                // With no other column to set, this UPDATE writes the matched value back onto
                // itself, so it leaves the row's data as it was. Only names missing from the table
                // result in a change, through the INSERT.
                if (Found) // Update
                {
                    cmdText = "UPDATE " + oSettings.InstructionClassificationTableName;
                    cmdText += " SET";
                    cmdText += " ic_Clasification = '" + HelperRoutines.MakeStringSQLSafe(DesiredItem[0]) + "'";
                    cmdText += " WHERE";
                    cmdText += " ic_Clasification = '" + HelperRoutines.MakeStringSQLSafe(DesiredItem[0]) + "'";
                }
                else 
                {
                    cmdText = "INSERT INTO " + oSettings.InstructionClassificationTableName;
                    cmdText += " (";
                    cmdText += "ic_Clasification";
                    cmdText += ")";
                    cmdText += " VALUES ";
                    cmdText += "(";
                    cmdText += "'" + HelperRoutines.MakeStringSQLSafe(DesiredItem[0]) + "'";
                    cmdText += ")";
                }
                // One statement per desired item, run in list order.
                ExecuteSQLNonQuery(oSettings.ConnectionString, cmdText);
            }

        }

        /// <summary>
        /// Same name-only pattern as the classifications. Unlike the assembly and instruction
        /// methods, the table name BOM_ShortDescriptionTypes is written literally rather than taken
        /// from oSettings.
        /// </summary>
        public void SetShortDescriptionTypesDefaults()
        {
            DataSet ds;
            string cmdText;
            ArrayList DesiredItems = new ArrayList();
            ArrayList CurrentItems = new ArrayList();
            bool Found = false;

            DesiredItems.Add(new string[] { "Window" });
            DesiredItems.Add(new string[] { "Wrapping" });
            DesiredItems.Add(new string[] { "SeriesTemplate" });
            DesiredItems.Add(new string[] { "ProductTemplate" });
            DesiredItems.Add(new string[] { "ShapeTemplate" });
            DesiredItems.Add(new string[] { "System" });

            // Get current short description type information
            ds = ExecuteSQLQuery(oSettings.ConnectionString, "SELECT * FROM BOM_ShortDescriptionTypes");
            // An empty table leaves CurrentItems empty, so all six names are inserted.
            if (HelperRoutines.DataSetHasRecords(ds))
            {
                foreach (DataRow dr in ds.Tables[0].Rows)
                {
                    CurrentItems.Add(new string[] { dr["sdt_Name"].ToString() });
                }
            }

            // Update or insert the correct short description types in the database
            foreach (String[] DesiredItem in DesiredItems)
            {
                Found = false;

                foreach (String[] CurrentItem in CurrentItems)
                {
                    // The match is case-sensitive, as in the other seeding methods.
                    if (DesiredItem[0] == CurrentItem[0])
                    {
                        Found = true;
                        break;
                    }
                }

                // The SET and the WHERE use the same name, so a matched row keeps its data.
                if (Found) // Update
                {
                    cmdText = "UPDATE BOM_ShortDescriptionTypes";
                    cmdText += " SET";
                    cmdText += " sdt_Name = '" + HelperRoutines.MakeStringSQLSafe(DesiredItem[0]) + "'";
                    cmdText += " WHERE";
                    cmdText += " sdt_Name = '" + HelperRoutines.MakeStringSQLSafe(DesiredItem[0]) + "'";
                }
                else 
                {
                    cmdText = "INSERT INTO BOM_ShortDescriptionTypes";
                    cmdText += " (";
                    cmdText += "sdt_Name";
                    cmdText += ")";
                    cmdText += " VALUES ";
                    cmdText += "(";
                    cmdText += "'" + HelperRoutines.MakeStringSQLSafe(DesiredItem[0]) + "'";
                    cmdText += ")";
                }
                ExecuteSQLNonQuery(oSettings.ConnectionString, cmdText);
            }

        }

        /// <summary>
        /// Same name-only pattern against the literal BOM_ValueRuleTypes table, keyed on
        /// vrt_RuleType.
        /// </summary>
        public void SetValueRuleTypesDefaults()
        {
            DataSet ds;
            string cmdText;
            ArrayList DesiredItems = new ArrayList();
            ArrayList CurrentItems = new ArrayList();
            bool Found = false;

            DesiredItems.Add(new string[] { "StandardRule" });
            DesiredItems.Add(new string[] { "FunctionLookup" });
            DesiredItems.Add(new string[] { "StoredProcedure" });
            DesiredItems.Add(new string[] { "SelectCaseCompoundRule" });
            DesiredItems.Add(new string[] { "IfThenElseCompoundRule" });
            DesiredItems.Add(new string[] { "CustomLogic" });

            // Get current value rule type information
            ds = ExecuteSQLQuery(oSettings.ConnectionString, "SELECT * FROM BOM_ValueRuleTypes");
            if (HelperRoutines.DataSetHasRecords(ds))
            {
                foreach (DataRow dr in ds.Tables[0].Rows)
                {
                    // Only the rule type name is kept for comparison.
                    CurrentItems.Add(new string[] { dr["vrt_RuleType"].ToString() });
                }
            }

            // Update or insert the correct value rule types in the database
            foreach (String[] DesiredItem in DesiredItems)
            {
                Found = false;

                foreach (String[] CurrentItem in CurrentItems)
                {
                    if (DesiredItem[0] == CurrentItem[0])
                    {
                        Found = true;
                        break;
                    }
                }

                // A matched rule type is rewritten with its own name. Only missing rule types are
                // added.
                if (Found) // Update
                {
                    cmdText = "UPDATE BOM_ValueRuleTypes";
                    cmdText += " SET";
                    cmdText += " vrt_RuleType = '" + HelperRoutines.MakeStringSQLSafe(DesiredItem[0]) + "'";
                    cmdText += " WHERE";
                    cmdText += " vrt_RuleType = '" + HelperRoutines.MakeStringSQLSafe(DesiredItem[0]) + "'";
                }
                else 
                {
                    cmdText = "INSERT INTO BOM_ValueRuleTypes";
                    cmdText += " (";
                    cmdText += "vrt_RuleType";
                    cmdText += ")";
                    cmdText += " VALUES ";
                    cmdText += "(";
                    cmdText += "'" + HelperRoutines.MakeStringSQLSafe(DesiredItem[0]) + "'";
                    cmdText += ")";
                }
                // One statement per desired rule type, in list order.
                ExecuteSQLNonQuery(oSettings.ConnectionString, cmdText);
            }

        }

        /// <summary>
        /// Same name-only pattern against the literal BOM_WindowShapes table, keyed on
        /// wsh_ShapeName. Shapes stored in the table but absent from this list are kept.
        /// </summary>
        public void SetWindowShapeDefaults()
        {
            DataSet ds;
            string cmdText;
            ArrayList DesiredItems = new ArrayList();
            ArrayList CurrentItems = new ArrayList();
            bool Found = false;

            // These names are compared exactly, including spelling and case, with the stored
            // wsh_ShapeName values. Any difference from a stored row results in an insert rather
            // than an update.
            DesiredItems.Add(new string[] { "Not Set" });
            DesiredItems.Add(new string[] { "Rectangle" });
            DesiredItems.Add(new string[] { "Right Triangle" });
            DesiredItems.Add(new string[] { "Isoceles Triangle" });
            DesiredItems.Add(new string[] { "Trapezoid" });
            DesiredItems.Add(new string[] { "Pentagon" });
            DesiredItems.Add(new string[] { "Octagon" });
            DesiredItems.Add(new string[] { "Half Round" });
            DesiredItems.Add(new string[] { "Extended Half Round" });
            DesiredItems.Add(new string[] { "Quarter Round" });
            DesiredItems.Add(new string[] { "Extended Quarter Round" });
            DesiredItems.Add(new string[] { "Eyebrow" });
            DesiredItems.Add(new string[] { "Extended Eyebrow" });
            DesiredItems.Add(new string[] { "Quarter Eyebrow" });
            DesiredItems.Add(new string[] { "Extended Quarter Eyebrow" });
            DesiredItems.Add(new string[] { "Ellipse" });
            DesiredItems.Add(new string[] { "Extended Ellipse" });
            DesiredItems.Add(new string[] { "Clipped Corner" });
            DesiredItems.Add(new string[] { "Double Clipped Corner" });
            DesiredItems.Add(new string[] { "Hexagon" });
            DesiredItems.Add(new string[] { "Gothic Eyebrow" });
            DesiredItems.Add(new string[] { "Extended Gothic Eyebrow" });
            DesiredItems.Add(new string[] { "Full Circle" });
            DesiredItems.Add(new string[] { "Full Oval" });
            DesiredItems.Add(new string[] { "Diamond"});
            DesiredItems.Add(new string[] { "Parallelogram"});
            DesiredItems.Add(new string[] { "Pitched Parallelogram" });

            // Get current window shape information
            ds = ExecuteSQLQuery(oSettings.ConnectionString, "SELECT * FROM BOM_WindowShapes");
            if (HelperRoutines.DataSetHasRecords(ds))
            {
                foreach (DataRow dr in ds.Tables[0].Rows)
                {
                    // Only the shape name is kept, because it is the only value compared.
                    CurrentItems.Add( new string[] {  dr["wsh_ShapeName"].ToString() });
                }
            }

            // Update or insert the correct window shapes in the database
            foreach (String[] DesiredItem in DesiredItems)
            {
                Found = false;

                foreach (String[] CurrentItem in CurrentItems)
                {
                    // Ordinal, case-sensitive match, as in the other seeding methods.
                    if (DesiredItem[0] == CurrentItem[0])
                    {
                        Found = true;
                        break;
                    }
                }

                if (Found) // Update
                {
                    cmdText = "UPDATE BOM_WindowShapes";
                    cmdText += " SET";
                    cmdText += " wsh_ShapeName = '" + HelperRoutines.MakeStringSQLSafe(DesiredItem[0]) + "'";
                    cmdText += " WHERE";
                    cmdText += " wsh_ShapeName = '" + HelperRoutines.MakeStringSQLSafe(DesiredItem[0]) + "'";
                }
                else 
                {
                    cmdText = "INSERT INTO BOM_WindowShapes";
                    cmdText += " (";
                    cmdText += "wsh_ShapeName";
                    cmdText += ")";
                    cmdText += " VALUES ";
                    cmdText += "(";
                    cmdText += "'" + HelperRoutines.MakeStringSQLSafe(DesiredItem[0]) + "'";
                    cmdText += ")";
                }
                // One statement per desired shape, in list order.
                ExecuteSQLNonQuery(oSettings.ConnectionString, cmdText);
            }

        }

        /// <summary>
        /// Queries the unit-of-measure table and splits the rows into two newly created lists. Both
        /// ref arguments are replaced, so any lists the caller passed in are left unchanged and are
        /// no longer referenced by the caller's variables.
        /// </summary>
        public void BuildUnitOfMeasureLists(ref BindingList<UnitOfMeasure> MetricList, ref BindingList<UnitOfMeasure> ImperialList)
        {
            // The SQL filter uses the UOMType column, while the split below reads the MeasureType
            // column, so only rows passing this filter reach either list.
            string cmdText = "SELECT * FROM BOM_UnitOfMeasure WHERE UOMType = 1";
            SqlCommand cmd;
            SqlDataAdapter da;
            // SqlDataAdapter.Fill opens a closed connection and closes it again afterwards, so no
            // explicit Open call is needed.
            SqlConnection conn = new SqlConnection(oSettings.ConnectionString);
            
            // Add the selection command to the Unit Of Measure Dataadapter.
            cmd = new SqlCommand(cmdText, conn);
            cmd.CommandType = CommandType.Text;
            da = new SqlDataAdapter(cmd);
            
            DataSet ds = new DataSet();
            // The table is filled under the name BOM_UnitOfMeasure, but the rows are read back
            // through Tables[0].
            da.Fill(ds, "BOM_UnitOfMeasure");

            // The lists are created after Fill, so if the query throws, the caller's variables
            // still point to their original lists.
            MetricList = new BindingList<UnitOfMeasure>();
            ImperialList = new BindingList<UnitOfMeasure>();

            int UOMID;
            int UOMType;
            string Measurement;
            string Description;

            foreach (DataRow dr in ds.Tables[0].Rows)
            {
                // A value that fails to parse leaves 0 in the variable. A bad ID becomes 0, and a
                // bad MeasureType becomes 0, which no case below accepts.
                int.TryParse(dr["ID"].ToString(), out UOMID);
                int.TryParse(dr["MeasureType"].ToString(), out UOMType);
                Measurement = dr["Measurement"].ToString();
                Description = dr["Description"].ToString();

                // MeasureType 1 goes to the metric list and 2 to the imperial list. Any other
                // value, including 0 from a failed parse, is dropped. Example: rows with
                // MeasureType 1, 2 and 5 give one metric entry, one imperial entry and nothing for
                // the third. The UOMType passed on is the parsed MeasureType.
                switch (UOMType)
                {
                    case 1:
                        MetricList.Add(new UnitOfMeasure(UOMID, Measurement, UOMType, Description, Convert.ToInt16(1)));
                        break;
                    case 2:
                        ImperialList.Add(new UnitOfMeasure(UOMID, Measurement, UOMType, Description, Convert.ToInt16(1)));
                        break;
                }
            }
        }

        /// <summary>
        /// Returns a GlobalFlags object whose InitialDatabaseSetupComplete comes from the stored
        /// flag when it can be read. Otherwise the object keeps the values its constructor set.
        /// </summary>
        public GlobalFlags GetGlobalFlags()
        {
            GlobalFlags oGlobalFlags;
            oGlobalFlags = new GlobalFlags();

            try
            {
                DataSet ds = ExecuteSQLQuery(oSettings.ConnectionString, "SELECT * FROM BOM_GlobalFlags");
                if (HelperRoutines.DataSetHasRecords(ds))
                {
                    // Reads the first returned row, with no filter on gls_ID. Convert.ToBoolean
                    // accepts a bit or number, with non-zero meaning true, and throws on DBNull,
                    // which the catch below absorbs.
                    oGlobalFlags.InitialDatabaseSetupComplete =  Convert.ToBoolean(ds.Tables[0].Rows[0]["gls_InitSetupComplete"]);
                }
            }
            catch
            {
                // We don't want errors during this accessing to cause problems, and most of the time they are due to this table not being currently present.
            }

            return oGlobalFlags;
        }

        /// <summary>
        /// Persists InitialDatabaseSetupComplete to the 'SystemSettings' row, creating that row
        /// first if it is missing.
        /// </summary>
        public void UpdateGlobalFlags(GlobalFlags SourceGlobalFlags)
        {
            // First make sure that the ID row is present
            string cmdText;

            DataSet ds = ExecuteSQLQuery(oSettings.ConnectionString, "SELECT * FROM BOM_GlobalFlags WHERE gls_ID = 'SystemSettings'");
            // The existence check must come first: an UPDATE whose WHERE matches no row changes
            // nothing, so without the insert the flag would never be stored.
            if (!HelperRoutines.DataSetHasRecords(ds))
            {
                 // A new row starts with both gls_InitSettingsSet and gls_InitSetupComplete at 0.
                 // Later calls only change gls_InitSetupComplete, so gls_InitSettingsSet keeps
                 // whatever value it already has.
                 ExecuteSQLNonQuery(oSettings.ConnectionString, "INSERT INTO BOM_GlobalFlags (gls_ID, gls_InitSettingsSet, gls_InitSetupComplete) VALUES ('SystemSettings', 0, 0)");
            }

            // Now we update
            cmdText ="UPDATE BOM_GlobalFlags SET ";

            // Initial database setup
            if (SourceGlobalFlags.InitialDatabaseSetupComplete)
            {
                // The boolean is written as a literal 1 or 0 rather than as a parameter.
                cmdText += "gls_InitSetupComplete = 1";
            }
            else
            {
                cmdText += "gls_InitSetupComplete = 0";
            }
            // Limiting the update to the 'SystemSettings' row leaves any other rows in the table
            // unchanged.
            cmdText += " WHERE gls_ID = 'SystemSettings'";

            ExecuteSQLNonQuery(oSettings.ConnectionString, cmdText);
        }
        #endregion
    }
}
