/*
 * Saves BOM lookup tables and their columns to a SQL database, fills a WinForms tree with the
 * fields a user can pick as lookup columns, and deletes BOM rules together with their simple-rule
 * question rows. UpdateLookUp checks that the new name is not used by another table, clears the
 * old attributes, questions and columns, then rebuilds them through InsertLookUpColumns and
 * InsertLookUpData before renaming the table row. PopulateAvailFieldTreeView tags each pickable
 * node with a BOMLookupColumn carrying a column type, template type, question or lookup id, which
 * are the same fields InsertLookUpColumns reads when writing rows. All database work goes through
 * ExecuteSQLQuery and ExecuteSQLNonQuery with the connection string in oSettings, with the SQL
 * text built by concatenation.
 */
using System;
using System.Data;
using System.Text;
using System.Windows.Forms;
using WeltaRia;
using WeltaRiaEditor.PKScriptGenerator;

namespace ZALDETIA.BOMGenerator.Logic
{
    public partial class AdvancedHelperClass
    {
        /// <summary>
        /// Writes one BOM_LookUpColumns row per column, in list order, linked to TableID; an empty
        /// list writes nothing. SimpleRuleQuestion columns first get their own SimpleRuleQuestions
        /// row, whose identity is stored in the column row. Values are held as ready-made SQL
        /// literal text, so a string "null" lands in the statement unquoted and becomes SQL NULL.
        /// </summary>
        private void InsertLookUpColumns(BOMLookupColumnList Columns, string TableID)
        {
            string FieldValue;
            string QuestionIDFormatted;
            string QuestionGroupIDFormatted;
            string WrappingQuestionIDFormatted;
            string WrappingQuestionGroupIDFormatted;
            string GrilleAppQuestionIDFormatted;
            string TemplateTypeFormatted;
            string iLookupID;
            string SimpleRuleQuestionID;
            string ID;
            // Zero-based position written to blc_Order; it only grows after a row is inserted, so
            // three columns get orders 0, 1 and 2.
            int iCount = 0;
            System.Data.DataSet myDataSet;

            foreach (BOMLookupColumn Column in Columns)
            {
                // Reset on every pass so a value set for one column never carries into the next;
                // columns that are not question columns keep SimpleRuleQuestionID at 0 instead of
                // NULL.
                FieldValue = string.Empty;
                QuestionIDFormatted = "null";
                QuestionGroupIDFormatted = "null";
                WrappingQuestionIDFormatted = "null";
                WrappingQuestionGroupIDFormatted = "null";
                GrilleAppQuestionIDFormatted = "null";
                TemplateTypeFormatted = "null";
                iLookupID = "null";
                SimpleRuleQuestionID = "0";

                switch (Column.ColumnType)
                {
                    case BOMLookupColumnTypes.Series:
                        // Only Series columns get a non-NULL blc_TemplateType, stored as the
                        // enum's integer value.
                        TemplateTypeFormatted = Convert.ToInt32(Column.TemplateType).ToString();
                        break;

                    case BOMLookupColumnTypes.SimpleRuleQuestion:
                        // Exactly one of the question/group pairs or the grille app id is filled
                        // here; the rest stay NULL in the SimpleRuleQuestions insert below.
                        switch (Column.SRQ.Type)
                        {
                            case SimpleRuleQuestionTypes.Question:

                                FieldValue = Column.SRQ.QuestionID.ToString();
                                // The Guid is wrapped in single quotes so SQL reads it as a string
                                // literal.
                                QuestionIDFormatted = "'" + FieldValue + "'";

                                // Fetches the question's group so the new row holds both group and
                                // question. If no row matches, the exception ends the loop, and
                                // columns already inserted for earlier items stay in the database.
                                myDataSet = ExecuteSQLQuery(oSettings.ConnectionString, "SELECT GroupID FROM Questions WHERE QuestionID = " + QuestionIDFormatted);
                                if (myDataSet.Tables[0].Rows.Count > 0)
                                {
                                    QuestionGroupIDFormatted = "'" + myDataSet.Tables[0].Rows[0]["GroupID"].ToString() + "'";
                                }
                                else
                                {
                                    throw (new System.ApplicationException("A matching window question group cannot be found for the window question (id: " + QuestionIDFormatted + ")"));
                                }

                                break;

                            case SimpleRuleQuestionTypes.WrappingQuestion:

                                FieldValue = Column.SRQ.QuestionID.ToString();
                                WrappingQuestionIDFormatted = "'" + FieldValue + "'";

                                // Same group lookup as for window questions, but against the
                                // wrapping tables; a miss throws and stops the loop.
                                myDataSet = ExecuteSQLQuery(oSettings.ConnectionString, "SELECT GroupID FROM WrappingQuestions WHERE QuestionID = " + WrappingQuestionIDFormatted);
                                if (myDataSet.Tables[0].Rows.Count > 0)
                                {
                                    WrappingQuestionGroupIDFormatted = "'" + myDataSet.Tables[0].Rows[0]["GroupID"].ToString() + "'";
                                }
                                else
                                {
                                    throw (new System.ApplicationException("A matching wrapping question group cannot be found for the wrapping question (id: " + WrappingQuestionIDFormatted + ")"));
                                }

                                break;

                            case SimpleRuleQuestionTypes.GrilleAppQuestion:
                                // Grille app questions are stored without any group lookup.
                                FieldValue = Column.SRQ.QuestionID.ToString();
                                GrilleAppQuestionIDFormatted = "'" + FieldValue + "'";
                                break;

                            default:
                                // Any other question type on a SimpleRuleQuestion column throws
                                // before a row is written for this column.
                                throw (new System.ApplicationException("SimpleRuleQuestionType not supported."));
                        }

                        // The insert and SCOPE_IDENTITY run in one batch so the returned NewID is
                        // the identity just created by this insert.
                        myDataSet = ExecuteSQLQuery(oSettings.ConnectionString, "INSERT INTO SimpleRuleQuestions (QuestionGroupID, QuestionID, WrappingQuestionGroupID, WrappingQuestionID, GrilleAppQuestionID) VALUES (" + QuestionGroupIDFormatted + ", " + QuestionIDFormatted + ", " + WrappingQuestionGroupIDFormatted + ", " + WrappingQuestionIDFormatted + ", " + GrilleAppQuestionIDFormatted + ") SELECT NewID = SCOPE_IDENTITY()");

                        // This new id becomes blc_SimpleRuleQuestionID for the column row built
                        // below.
                        int iSimpleRuleQuestionID = Convert.ToInt32(myDataSet.Tables[0].Rows[0]["NewID"]);
                        SimpleRuleQuestionID = iSimpleRuleQuestionID.ToString();

                        break;
                    case BOMLookupColumnTypes.RangeLookupTable:
                        // For range lookup columns the tree sets LookupID from the range table's
                        // GroupID; it is written to blc_LookupID.
                        iLookupID = Column.LookupID.ToString();
                        break;
                }

                // The column id is MAX(blc_ID) + 1 rather than a database identity: a current
                // maximum of 41 gives "42". On an empty table MAX returns NULL and the id falls
                // back to "1".
                myDataSet = ExecuteSQLQuery(oSettings.ConnectionString, "SELECT MAX(blc_ID) AS MaxID FROM BOM_LookUpColumns");
                if ((myDataSet.Tables[0].Rows[0]["MaxID"] != System.DBNull.Value) && (myDataSet.Tables[0].Rows.Count > 0))
                {
                    ID = System.Convert.ToString(Convert.ToInt32(myDataSet.Tables[0].Rows[0]["MaxID"]) + 1);
                }
                else
                {
                    ID = "1";
                }

                // TableID is appended unquoted, so it must be numeric text. Example: the second
                // Series column of table 7 with id 42 builds "VALUES (42, 7, 1, <column type>, 0,
                // <template type>, null)".
                StringBuilder sSQL = new StringBuilder();
                sSQL.Append("INSERT INTO BOM_LookUpColumns (blc_ID, blc_LookupTableID, blc_Order, blc_ColumnType, blc_SimpleRuleQuestionID, blc_TemplateType, blc_LookupID) VALUES (");
                sSQL.Append(ID);
                sSQL.Append(", ");
                sSQL.Append(TableID);
                sSQL.Append(", ");
                sSQL.Append(iCount.ToString());
                sSQL.Append(", ");
                sSQL.Append(Convert.ToInt32(Column.ColumnType).ToString());
                sSQL.Append(", ");
                sSQL.Append(SimpleRuleQuestionID);
                sSQL.Append(", ");
                sSQL.Append(TemplateTypeFormatted);
                sSQL.Append(", ");
                sSQL.Append(iLookupID);
                sSQL.Append(")");

                ExecuteSQLNonQuery(oSettings.ConnectionString, sSQL.ToString());

                iCount++;
            }
        }

        /// <summary>
        /// Returns false and changes nothing if another lookup table already has this name;
        /// otherwise replaces the table's columns and attribute data, renames it, and returns true.
        /// Quotes in the name are doubled for the SQL literal, so "Sash's" becomes "Sash''s".
        /// </summary>
        public bool UpdateLookUp(BOMLookupTable Table, BOMLookupColumnList Columns, System.Collections.ArrayList AttributeData)
        {
            string TableNameFormatted = Table.Name.Replace("'", "''");

            // Excluding the table's own ID lets an update keep its current name.
            DataSet oDataSet = ExecuteSQLQuery(oSettings.ConnectionString, "SELECT blt_ID FROM BOM_LookUpTables WHERE blt_Name = '" + TableNameFormatted + "' AND blt_ID <> " + Table.ID.ToString());
            if ((oDataSet.Tables[0] != null) && (oDataSet.Tables[0].Rows.Count > 0))
            {
                return (false);
            }

            // Attributes of the group are cleared and the group renamed first. SimpleRuleQuestions
            // must be deleted before BOM_LookUpColumns, because their ids are found through
            // blc_SimpleRuleQuestionID in the column rows; reversing the two steps would leave
            // those question rows with nothing pointing to them.
            ExecuteSQLNonQuery(oSettings.ConnectionString, "DELETE FROM Attributes WHERE GroupID = " + Table.GroupID.ToString());
            ExecuteSQLNonQuery(oSettings.ConnectionString, "UPDATE AttributesGroup SET Name = '" + TableNameFormatted + "' WHERE GroupID = " + Table.GroupID.ToString());
            ExecuteSQLNonQuery(oSettings.ConnectionString, "DELETE FROM SimpleRuleQuestions WHERE ID IN (SELECT blc_SimpleRuleQuestionID FROM BOM_LookupColumns WHERE blc_LookupTableID = " + Table.ID.ToString() + ")");
            ExecuteSQLNonQuery(oSettings.ConnectionString, "DELETE FROM BOM_LookUpColumns WHERE blc_LookUpTableID = " + Table.ID.ToString());

            // Rebuilds the columns with new ids and orders from 0, then the attribute rows for the
            // table's GroupID.
            InsertLookUpColumns(Columns, Table.ID.ToString());
            InsertLookUpData(AttributeData, Table.GroupID);

            // The table row itself is renamed last, after its contents are rebuilt.
            StringBuilder sSQL = new StringBuilder();
            sSQL.Append("UPDATE BOM_LookUpTables SET blt_Name = '");
            sSQL.Append(TableNameFormatted);
            sSQL.Append("' WHERE blt_ID = ");
            sSQL.Append(Table.ID.ToString());

            ExecuteSQLNonQuery(oSettings.ConnectionString, sSQL.ToString());

            return (true);
        }

        /// <summary>
        /// Clears the tree and rebuilds it: roots Window and Wrapping, an optional Custom Functions
        /// root, and a Range Lookups root when range tables exist. Child nodes are found later
        /// through Nodes["key"] using each node's Name, so names given here must match those
        /// lookups. Each pickable node's Tag holds a BOMLookupColumn built with -1 as its first
        /// argument.
        /// </summary>
        public void PopulateAvailFieldTreeView(TreeView Tree, BOMLookupTableList alRangeTables, bool IncludeSubUnitName, bool IncludeCustom)
        {
            Tree.Nodes.Clear();

            DataSet oDataSet;
            DataSet oQuestionsSet;
            DataSet oCustomFunctionsSet;

            BOMLookupColumn oLookupColumn;
            SimpleRuleQuestion oSimpleRuleQuestion;

            TreeNode WindowRootNode = new TreeNode();
            WindowRootNode.Name = "Window";
            WindowRootNode.Text = "Window";
            Tree.Nodes.Add(WindowRootNode);

            TreeNode WrappingRootNode = new TreeNode();
            WrappingRootNode.Name = "Wrapping";
            WrappingRootNode.Text = "Wrapping";
            Tree.Nodes.Add(WrappingRootNode);

            // The Custom Functions root is added only when at least one window-type custom
            // function exists; each child carries a CustomFunction column whose ID is the
            // function's database ID.
            if (IncludeCustom)
            {
                oCustomFunctionsSet = new DataSet();
                oCustomFunctionsSet = ExecuteSQLQuery(oSettings.ConnectionString, "SELECT ID, Name FROM CustomFunctions WHERE Type = " + Convert.ToInt32(CustomFunctionTypes.Window));

                if ((oCustomFunctionsSet.Tables[0] != null) && (oCustomFunctionsSet.Tables[0].Rows.Count > 0))
                {
                    // WindowRootNode is reused as a scratch variable for every new node; the real
                    // Window root stays reachable as Tree.Nodes["Window"].
                    WindowRootNode = new TreeNode();
                    WindowRootNode.Name = "CustomFunctions";
                    WindowRootNode.Text = "Custom Functions";
                    Tree.Nodes.Add(WindowRootNode);

                    for (int i = 0; i < oCustomFunctionsSet.Tables[0].Rows.Count; i++)
                    {
                        WindowRootNode = new TreeNode();
                        WindowRootNode.Name = oCustomFunctionsSet.Tables[0].Rows[i]["Name"].ToString();
                        WindowRootNode.Text = oCustomFunctionsSet.Tables[0].Rows[i]["Name"].ToString();

                        oLookupColumn = new BOMLookupColumn(-1, BOMLookupColumnTypes.CustomFunction);
                        oLookupColumn.ID = Convert.ToInt32(oCustomFunctionsSet.Tables[0].Rows[i]["ID"]);
                        WindowRootNode.Tag = oLookupColumn;
                        Tree.Nodes["CustomFunctions"].Nodes.Add(WindowRootNode);
                    }
                }
            }

            // These six fixed Window children all use column type Series and differ only in
            // TemplateType, which InsertLookUpColumns stores as blc_TemplateType.
            WindowRootNode = new TreeNode();
            WindowRootNode.Name = "Series";
            WindowRootNode.Text = "Series";

            oLookupColumn = new BOMLookupColumn(-1, BOMLookupColumnTypes.Series);
            oLookupColumn.TemplateType = TemplateTypes.Series;
            WindowRootNode.Tag = oLookupColumn;

            Tree.Nodes["Window"].Nodes.Add(WindowRootNode);

            WindowRootNode = new TreeNode();
            WindowRootNode.Name = "ProductType";
            WindowRootNode.Text = "Product Type";

            oLookupColumn = new BOMLookupColumn(-1, BOMLookupColumnTypes.Series);
            oLookupColumn.TemplateType = TemplateTypes.ProductType;
            WindowRootNode.Tag = oLookupColumn;

            Tree.Nodes["Window"].Nodes.Add(WindowRootNode);

            WindowRootNode = new TreeNode();
            WindowRootNode.Name = "Shape";
            WindowRootNode.Text = "Shape";

            oLookupColumn = new BOMLookupColumn(-1, BOMLookupColumnTypes.Series);
            oLookupColumn.TemplateType = TemplateTypes.Shape;
            WindowRootNode.Tag = oLookupColumn;

            Tree.Nodes["Window"].Nodes.Add(WindowRootNode);

            WindowRootNode = new TreeNode();
            WindowRootNode.Name = "ProductConfiguration";
            WindowRootNode.Text = "Product Configuration";

            oLookupColumn = new BOMLookupColumn(-1, BOMLookupColumnTypes.Series);
            oLookupColumn.TemplateType = TemplateTypes.ProductConfiguration;
            WindowRootNode.Tag = oLookupColumn;

            Tree.Nodes["Window"].Nodes.Add(WindowRootNode);

            WindowRootNode = new TreeNode();
            WindowRootNode.Name = "BaseProductType";
            WindowRootNode.Text = "Base Product Type";

            oLookupColumn = new BOMLookupColumn(-1, BOMLookupColumnTypes.Series);
            oLookupColumn.TemplateType = TemplateTypes.BaseProductType;
            WindowRootNode.Tag = oLookupColumn;

            Tree.Nodes["Window"].Nodes.Add(WindowRootNode);

            WindowRootNode = new TreeNode();
            WindowRootNode.Name = "SubUnitType";
            WindowRootNode.Text = "Sub Unit Type";

            oLookupColumn = new BOMLookupColumn(-1, BOMLookupColumnTypes.Series);
            oLookupColumn.TemplateType = TemplateTypes.SubUnitType;
            WindowRootNode.Tag = oLookupColumn;

            Tree.Nodes["Window"].Nodes.Add(WindowRootNode);

            // The Sub Unit Name node is added with no Tag.
            if (IncludeSubUnitName)
            {
                WindowRootNode = new TreeNode();
                WindowRootNode.Name = "SubUnitName";
                WindowRootNode.Text = "Sub Unit Name";

                Tree.Nodes["Window"].Nodes.Add(WindowRootNode);
            }

            // The WindowQA, WrappingQA and GrilleQA containers carry no Tag and must exist before
            // the query loops below, which find them by name.
            WindowRootNode = new TreeNode();
            WindowRootNode.Name = "WindowQA";
            WindowRootNode.Text = "Window QA";
            Tree.Nodes["Window"].Nodes.Add(WindowRootNode);

            WrappingRootNode = new TreeNode();
            WrappingRootNode.Name = "WrappingQA";
            WrappingRootNode.Text = "Wrapping QA";
            Tree.Nodes["Wrapping"].Nodes.Add(WrappingRootNode);
            
            WindowRootNode = new TreeNode();
            WindowRootNode.Name = "GrilleQA";
            WindowRootNode.Text = "Grille QA";
            Tree.Nodes["Window"].Nodes.Add(WindowRootNode);

            WindowRootNode = new TreeNode();
            WindowRootNode.Name = "GrilleApp";
            WindowRootNode.Text = "Grille App";

            // Grille App and Grille Pattern use their own column types with a question object
            // holding only a Type and no question id; InsertLookUpColumns' switch has no case for
            // these column types, so they are saved with SimpleRuleQuestionID 0.
            oLookupColumn = new BOMLookupColumn(-1, BOMLookupColumnTypes.GrilleApp);
            oLookupColumn.SRQ = new SimpleRuleQuestion();
            oLookupColumn.SRQ.Type = SimpleRuleQuestionTypes.GrilleApp;

            WindowRootNode.Tag = oLookupColumn;

            Tree.Nodes["Window"].Nodes.Add(WindowRootNode);

            WindowRootNode = new TreeNode();
            WindowRootNode.Name = "GrillePattern";
            WindowRootNode.Text = "Grille Pattern";

            oLookupColumn = new BOMLookupColumn(-1, BOMLookupColumnTypes.GrillePattern);
            oLookupColumn.SRQ = new SimpleRuleQuestion();
            oLookupColumn.SRQ.Type = SimpleRuleQuestionTypes.GrillePattern;

            WindowRootNode.Tag = oLookupColumn;

            Tree.Nodes["Window"].Nodes.Add(WindowRootNode);

            // Question groups come in GroupOrder; each group node is keyed by its GroupID text and
            // labelled with BackendName, and its questions are limited to QuestionType 0 or 3 in
            // QuestionOrder.
            oDataSet = ExecuteSQLQuery(oSettings.ConnectionString, "SELECT BackendName, GroupID FROM QuestionGroups ORDER BY GroupOrder");

            foreach (DataRow row in oDataSet.Tables[0].Rows)
            {
                Tree.Nodes["Window"].Nodes["WindowQA"].Nodes.Add(row["GroupID"].ToString(), row["BackendName"].ToString());

                oQuestionsSet = ExecuteSQLQuery(oSettings.ConnectionString, "SELECT BackendName, QuestionID FROM Questions WHERE GroupID = '" + row["GroupID"].ToString() + "' AND (QuestionType = 0 OR QuestionType = 3) ORDER BY QuestionOrder");

                foreach (DataRow rowQuestion in oQuestionsSet.Tables[0].Rows)
                {
                    oLookupColumn = new BOMLookupColumn(-1, BOMLookupColumnTypes.SimpleRuleQuestion);
                    oSimpleRuleQuestion = new SimpleRuleQuestion();
                    oSimpleRuleQuestion.Type = SimpleRuleQuestionTypes.Question;
                    // The cast requires a Guid in QuestionID; a DBNull there would throw. This
                    // Guid is what InsertLookUpColumns later quotes into SQL.
                    oSimpleRuleQuestion.QuestionID = (Guid)rowQuestion["QuestionID"];
                    oSimpleRuleQuestion.QuestionName = rowQuestion["BackendName"].ToString();
                    oSimpleRuleQuestion.GroupName = row["BackendName"].ToString();

                    oLookupColumn.SRQ = oSimpleRuleQuestion;

                    WindowRootNode = new TreeNode();
                    WindowRootNode.Tag = oLookupColumn;
                    WindowRootNode.Name = rowQuestion["BackendName"].ToString();
                    WindowRootNode.Text = rowQuestion["BackendName"].ToString();
                    
                    
                    // Finds the group node added above by its GroupID key.
                    Tree.Nodes["Window"].Nodes["WindowQA"].Nodes[row["GroupID"].ToString()].Nodes.Add(WindowRootNode);
                }
            }

            // Same two-level build as for window questions, using the wrapping group and question
            // tables under WrappingQA.
            oDataSet = ExecuteSQLQuery(oSettings.ConnectionString, "SELECT BackendName, GroupID FROM WrappingQuestionGroups ORDER BY GroupOrder");

            foreach (DataRow row in oDataSet.Tables[0].Rows)
            {
                Tree.Nodes["Wrapping"].Nodes["WrappingQA"].Nodes.Add(row["GroupID"].ToString(), row["BackendName"].ToString());

                oQuestionsSet = ExecuteSQLQuery(oSettings.ConnectionString, "SELECT BackendName, QuestionID FROM WrappingQuestions WHERE GroupID = '" + row["GroupID"].ToString() + "' AND (QuestionType = 0 OR QuestionType = 3) ORDER BY QuestionOrder");

                foreach (DataRow rowQuestion in oQuestionsSet.Tables[0].Rows)
                {
                    oLookupColumn = new BOMLookupColumn(-1, BOMLookupColumnTypes.SimpleRuleQuestion);
                    oSimpleRuleQuestion = new SimpleRuleQuestion();
                    oSimpleRuleQuestion.Type = SimpleRuleQuestionTypes.WrappingQuestion;
                    oSimpleRuleQuestion.QuestionID = (Guid)rowQuestion["QuestionID"];
                    oSimpleRuleQuestion.QuestionName = rowQuestion["BackendName"].ToString();
                    oSimpleRuleQuestion.GroupName = row["BackendName"].ToString();

                    oLookupColumn.SRQ = oSimpleRuleQuestion;

                    WindowRootNode = new TreeNode();
                    WindowRootNode.Tag = oLookupColumn;
                    WindowRootNode.Name = rowQuestion["BackendName"].ToString();
                    WindowRootNode.Text = rowQuestion["BackendName"].ToString();

                    Tree.Nodes["Wrapping"].Nodes["WrappingQA"].Nodes[row["GroupID"].ToString()].Nodes.Add(WindowRootNode);
                }
            }

            // Grille app questions have no groups: they go straight under GrilleQA, and no
            // GroupName is set.
            oQuestionsSet = ExecuteSQLQuery(oSettings.ConnectionString, "SELECT BackendName, QuestionID FROM GrilleAppQuestion WHERE QuestionType = 0 OR QuestionType = 3 ORDER BY QuestionOrder");

            foreach (DataRow rowQuestion in oQuestionsSet.Tables[0].Rows)
            {
                oLookupColumn = new BOMLookupColumn(-1, BOMLookupColumnTypes.SimpleRuleQuestion);
                oSimpleRuleQuestion = new SimpleRuleQuestion();
                oSimpleRuleQuestion.Type = SimpleRuleQuestionTypes.GrilleAppQuestion;
                oSimpleRuleQuestion.QuestionID = (Guid)rowQuestion["QuestionID"];
                oSimpleRuleQuestion.QuestionName = rowQuestion["BackendName"].ToString();

                oLookupColumn.SRQ = oSimpleRuleQuestion;

                WindowRootNode = new TreeNode();
                WindowRootNode.Tag = oLookupColumn;
                WindowRootNode.Name = rowQuestion["BackendName"].ToString();
                WindowRootNode.Text = rowQuestion["BackendName"].ToString();

                Tree.Nodes["Window"].Nodes["GrilleQA"].Nodes.Add(WindowRootNode);
            }

            // The Range Lookups root appears only when range tables are given; its own Tag has no
            // LookupID, while each child's LookupID is its table's GroupID.
            if (alRangeTables.Count > 0)
            {
                WindowRootNode = new TreeNode();
                WindowRootNode.Name = "RangeLookups";
                WindowRootNode.Text = "Range Lookups";

                oLookupColumn = new BOMLookupColumn(-1, BOMLookupColumnTypes.RangeLookupTable);

                WindowRootNode.Tag = oLookupColumn;

                Tree.Nodes.Add(WindowRootNode);
                
                foreach (BOMLookupTable RangeTable in alRangeTables)
                {
                    oLookupColumn = new BOMLookupColumn(-1, BOMLookupColumnTypes.RangeLookupTable);
                    oLookupColumn.LookupID = RangeTable.GroupID;

                    WindowRootNode = new TreeNode();
                    WindowRootNode.Tag = oLookupColumn;
                    WindowRootNode.Name = RangeTable.Name;
                    WindowRootNode.Text = RangeTable.Name;

                    Tree.Nodes["RangeLookups"].Nodes.Add(WindowRootNode);
                }
            }
        }

        /// <summary>
        /// For each anded rule and then the rule itself, runs one batch: delete the source and
        /// target SimpleRuleQuestions rows, then BOM_Rules, then SimpleRules. SimpleRules must go
        /// last because the first two deletes find the question ids through it. A null AndedRules
        /// list is skipped.
        /// </summary>
        public void DeleteBOMRule(BOMRule Rule)
        {
            if (Rule.AndedRules != null)
            {
                foreach (SimpleRule AndedRule in Rule.AndedRules)
                {
                    ExecuteSQLNonQuery(oSettings.ConnectionString, "DELETE FROM SimpleRuleQuestions WHERE ID = (SELECT SourceQuestionID FROM SimpleRules WHERE ID = " + AndedRule.ID.ToString() + ") DELETE FROM SimpleRuleQuestions WHERE ID = (SELECT TargetQuestionID FROM SimpleRules WHERE ID = " + AndedRule.ID.ToString() + ") DELETE FROM BOM_Rules WHERE br_SimpleRuleID = " + AndedRule.ID.ToString() + " DELETE FROM SimpleRules WHERE ID = " + AndedRule.ID.ToString());
                }
            }
            ExecuteSQLNonQuery(oSettings.ConnectionString, "DELETE FROM SimpleRuleQuestions WHERE ID = (SELECT SourceQuestionID FROM SimpleRules WHERE ID = " + Rule.ID.ToString() + ") DELETE FROM SimpleRuleQuestions WHERE ID = (SELECT TargetQuestionID FROM SimpleRules WHERE ID = " + Rule.ID.ToString() + ") DELETE FROM BOM_Rules WHERE br_SimpleRuleID = " + Rule.ID.ToString() + " DELETE FROM SimpleRules WHERE ID = " + Rule.ID.ToString());
        }

        /// <summary>
        /// Collects rule ids and their source and target question ids into comma lists. Example:
        /// rule 5 with source 11 and target 12, then rule 8 with source 13 only, gives ID "5,8" and
        /// QuestionID "11,12,13". Question rows are deleted first, then BOM_Rules and SimpleRules
        /// in one batch.
        /// </summary>
        public void DeleteSimpleRules(SimpleRuleList Rules)
        {
            string ID = string.Empty;
            string QuestionID = string.Empty;

            foreach (BOMRule Rule in Rules)
            {
                if (ID.Length == 0)
                {
                    ID = Rule.ID.ToString();
                }
                else
                {
                    ID = ID + "," + Rule.ID.ToString();
                }

                if (Rule.Source != null)
                {
                    if (QuestionID.Length == 0)
                    {
                        QuestionID = Rule.Source.ID.ToString();
                    }
                    else
                    {
                        QuestionID = QuestionID + "," + Rule.Source.ID.ToString();
                    }
                }
                if (Rule.Target != null)
                {
                    if (QuestionID.Length == 0)
                    {
                        QuestionID = Rule.Target.ID.ToString();
                    }
                    else
                    {
                        QuestionID = QuestionID + "," + Rule.Target.ID.ToString();
                    }
                }
            }

            // Each guard skips its statement when its list is empty, so an empty rule list runs no
            // SQL and no "IN ()" is ever sent.
            if (QuestionID.Length > 0)
                ExecuteSQLNonQuery(oSettings.ConnectionString, "DELETE FROM SimpleRuleQuestions WHERE ID IN (" + QuestionID + ")");
            if (ID.Length > 0)
                ExecuteSQLNonQuery(oSettings.ConnectionString, "DELETE FROM BOM_Rules WHERE br_SimpleRuleID IN (" + ID + ") DELETE FROM SimpleRules WHERE ID IN (" + ID + ")");
        }
    }
}
