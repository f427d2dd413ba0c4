/*
 * Builds the tree of fields a user can pick as rule conditions, then turns the picked tree node
 * into a condition row in the conditions grid. PopulateAvailableFieldTreeView fills the tree from
 * the source rule's type, the Show* flags and database tables, and it stores a BOMLookupColumn in
 * each pickable node's Tag. AssignSelectedNode reads that Tag, or the node Name where the Tag is
 * null, and calls the matching Populate*ConditionRow method for the chosen case. The tree must be
 * filled and a node selected before AssignSelectedNode runs. The two methods share m_iCurrentCase,
 * which is switched to the target case only while the row is added.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

using TenTec.Windows.iGridLib;

using WeltaRia;
using WeltaRiaEditor.PKScriptGenerator;
using WeltaRiaEditor.TemplatesLogicCore;
using WeltaRiaEditor.RuleBuilder.UI.Forms;

namespace WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.ConditionControls
{
    public partial class StandardConditionControl : BaseControl
    {
        /// <summary>
        /// Rebuilds the tree from scratch: clears it, adds root nodes, then fills child nodes.
        /// Children are later found by key through Nodes["Name"], so each parent must be added
        /// before its children. The parent-adding blocks and the child-filling blocks check the
        /// same Show* flags, so the two sets must stay in step.
        /// </summary>
        private void PopulateAvailableFieldTreeView(Boolean IncludeSubUnitName, Boolean IncludeCustom)
        {
            // The caller's value is stored before the local parameter may be forced to false
            // further down, so m_IncludeCustom can still be true when no custom functions are
            // shown.
            m_IncludeCustom = IncludeCustom;
            
            tvAvailableFields.Nodes.Clear();

            // Secondary-target nodes are added only for BOM rules. This is also the only place in
            // this method that creates SecondaryTargetColumn tags, which AssignSelectedNode later
            // casts to BOMRule.
            if (SourceRule != null && CoreRoutines.IsBOMRule(SourceRule))
            {
                TreeNode newSecNode = new TreeNode();
                newSecNode.Name = "SecondaryTargets";
                newSecNode.Text = "Secondary Targets";
                tvAvailableFields.Nodes.Add(newSecNode);
                
                newSecNode = new TreeNode();
                newSecNode.Name = "BaseUnit";
                newSecNode.Text = "Base Unit";
                // A column index of -1 is used for every column built here. The SRQ type is what
                // tells the grid which secondary target the row refers to.
                BOMLookupColumn newColumn = new BOMLookupColumn(-1, BOMLookupColumnTypes.SecondaryTargetColumn);
                newColumn.SRQ = new SimpleRuleQuestion();
                newColumn.SRQ.Type = SimpleRuleQuestionTypes.TargetBaseUnit;
                newSecNode.Tag = newColumn;
                tvAvailableFields.Nodes["SecondaryTargets"].Nodes.Add(newSecNode);

                // Every assembly rule type listed here gets a Parent Assembly node in addition to
                // Base Unit.
                switch (SourceRule.RuleType)
                {
                    case SimpleRuleTypes.AssyAdd:
                    case SimpleRuleTypes.AssyBasePartPriceAdd:
                    case SimpleRuleTypes.AssyBasePartPriceSet:
                    case SimpleRuleTypes.AssyBasePrice:
                    case SimpleRuleTypes.AssyFinishCodeFixedPrice:
                    case SimpleRuleTypes.AssyFinishCodeFixedPriceAdd:
                    case SimpleRuleTypes.AssyFinishCodeFixedPriceSet:
                    case SimpleRuleTypes.AssyFinishCodePricePerProfileInch:
                    case SimpleRuleTypes.AssyFinishCodePricePerSquareFoot:
                    case SimpleRuleTypes.AssyFinishCodeTablePrice:
                    case SimpleRuleTypes.AssyFinishCodeTablePriceAdd:
                    case SimpleRuleTypes.AssyFinishCodeTablePriceSet:
                    case SimpleRuleTypes.AssyPricePerPart:
                    case SimpleRuleTypes.AssyPricingTable:
                    case SimpleRuleTypes.AssySizingComponent:
                    case SimpleRuleTypes.AssySizingComponentOverride:
                        newSecNode = new TreeNode();
                        newSecNode.Name = "ParentAssembly";
                        newSecNode.Text = "Parent Assembly";
                        newColumn = new BOMLookupColumn(-1, BOMLookupColumnTypes.SecondaryTargetColumn);
                        newColumn.SRQ = new SimpleRuleQuestion();
                        newColumn.SRQ.Type = SimpleRuleQuestionTypes.TargetAssembly;
                        newSecNode.Tag = newColumn;
                        tvAvailableFields.Nodes["SecondaryTargets"].Nodes.Add(newSecNode);
                        break;
                }
                    
                // These four types also appear in the list above, so they end up with Base Unit,
                // Parent Assembly and Parent Part.
                switch (SourceRule.RuleType )
                {
                    case SimpleRuleTypes.AssyFinishCodeFixedPrice:
                    case SimpleRuleTypes.AssyFinishCodeFixedPriceAdd:
                    case SimpleRuleTypes.AssySizingComponent:
                    case SimpleRuleTypes.AssySizingComponentOverride:
                        newSecNode = new TreeNode();
                        newSecNode.Name = "ParentPart";
                        newSecNode.Text = "Parent Part";
                        newColumn = new BOMLookupColumn(-1, BOMLookupColumnTypes.SecondaryTargetColumn);
                        newColumn.SRQ = new SimpleRuleQuestion();
                        newColumn.SRQ.Type = SimpleRuleQuestionTypes.TargetPart;
                        newSecNode.Tag = newColumn;
                        tvAvailableFields.Nodes["SecondaryTargets"].Nodes.Add(newSecNode);
                        break;
                }
            }

            // The Window root is added unconditionally, because most of the later blocks hang
            // their nodes under Nodes["Window"].
            TreeNode newNode = new TreeNode();
            newNode.Name = "Window";
            newNode.Text = "Window";
            tvAvailableFields.Nodes.Add(newNode);

            // The Wrapping root exists only under this flag. The Wrapping QA node and its question
            // build below check the same flag, so Nodes["Wrapping"] is never looked up when this
            // root is missing.
            if (ShowWrappingQAConditions)
            {
                newNode = new TreeNode();
                newNode.Name = "Wrapping";
                newNode.Text = "Wrapping";
                tvAvailableFields.Nodes.Add(newNode);
            }
            //Only Pricing Rule and Part have these
            if (SourceRule != null)
            {
                // The listed Part rule types keep the caller's choice. Any other rule type that is
                // not a BOM rule loses custom functions. For example, PartBool with IncludeCustom
                // true still queries them, and a non-BOM rule of another type skips the query.
                switch (SourceRule.RuleType)
                {
                    case SimpleRuleTypes.PartAssemblyMod:
                    case SimpleRuleTypes.PartBaseDependentPricingTable:
                    case SimpleRuleTypes.PartBaseDependentPricingTableAdd:
                    case SimpleRuleTypes.PartBool:
                    case SimpleRuleTypes.PartFinishCode: break;
                    default:
                        if (!CoreRoutines.IsBOMRule(SourceRule))
                        {
                            IncludeCustom = false;
                        }
                        break;
                }
            }

            if (IncludeCustom)
            {
                DataSet ds = new DataSet();

                // The Type filter compares against the integer value of the CustomFunctionType
                // enum.
                String strSQL = "SELECT ID, Name FROM CustomFunctions WHERE Type = " + Convert.ToInt32(CustomFunctionType).ToString();

                // Only pricing-calculation functions are further limited to the current price
                // book.
                if (CustomFunctionType == CustomFunctionTypes.PricingCalc)
                {
                    strSQL += " AND PricebookID = " + PriceBookID;
                }

                ds = CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString, strSQL);

                // The Custom Functions root is created only when the query returns at least one
                // row, so an empty result adds no empty header.
                if (ds.Tables[0] != null && ds.Tables[0].Rows.Count > 0)
                {
                    newNode = new TreeNode();
                    newNode.Name = "CustomFunctions";
                    newNode.Text = "Custom Functions";
                    tvAvailableFields.Nodes.Add(newNode);

                    for (Int32 i = 0; i < ds.Tables[0].Rows.Count; i++)
                    {
                        newNode = new TreeNode();
                        // The function name serves as both key and label. If two functions share a
                        // name, the string indexer finds only the first, but Add still inserts
                        // both.
                        newNode.Name = ds.Tables[0].Rows[i]["Name"].ToString();
                        newNode.Text = ds.Tables[0].Rows[i]["Name"].ToString();
                        BOMLookupColumn column = new BOMLookupColumn(-1, BOMLookupColumnTypes.CustomColumn);
                        // The database ID travels in the tag and is later passed to
                        // PopulateCustomConditionRow as text.
                        column.ID = Convert.ToInt32(ds.Tables[0].Rows[i]["ID"]);
                        newNode.Tag = column;
                        tvAvailableFields.Nodes["CustomFunctions"].Nodes.Add(newNode);
                    }
                }
            }

            // Template nodes carry a TemplateType, which AssignSelectedNode passes to
            // PopulateTemplateConditionRow along with the node Text.
            TreeNode primaryInfoColumn = new TreeNode();
            primaryInfoColumn.Name = "Series";
            primaryInfoColumn.Text = "Series";
            BOMLookupColumn bomCol = new BOMLookupColumn(-1, BOMLookupColumnTypes.TemplateColumn);
            bomCol.TemplateType = TemplateTypes.Series;
            primaryInfoColumn.Tag = bomCol;
            tvAvailableFields.Nodes["Window"].Nodes.Add(primaryInfoColumn);

            primaryInfoColumn = new TreeNode();
            primaryInfoColumn.Name = "ProductType";
            primaryInfoColumn.Text = "Product Type";
            bomCol = new BOMLookupColumn(-1, BOMLookupColumnTypes.TemplateColumn);
            bomCol.TemplateType = TemplateTypes.ProductType;
            primaryInfoColumn.Tag = bomCol;
            tvAvailableFields.Nodes["Window"].Nodes.Add(primaryInfoColumn);

            primaryInfoColumn = new TreeNode();
            primaryInfoColumn.Name = "Shape";
            primaryInfoColumn.Text = "Shape";
            bomCol = new BOMLookupColumn(-1, BOMLookupColumnTypes.TemplateColumn);
            bomCol.TemplateType = TemplateTypes.Shape;
            primaryInfoColumn.Tag = bomCol;
            tvAvailableFields.Nodes["Window"].Nodes.Add(primaryInfoColumn);

            // Shape Type has no Tag. AssignSelectedNode recognises it by its Name "ShapeType", so
            // renaming the Name breaks that dispatch.
            primaryInfoColumn = new TreeNode();
            primaryInfoColumn.Name = "ShapeType";
            primaryInfoColumn.Text = "Shape Type";
            tvAvailableFields.Nodes["Window"].Nodes.Add(primaryInfoColumn);

            primaryInfoColumn = new TreeNode();
            primaryInfoColumn.Name = "ProductConfiguration";
            primaryInfoColumn.Text = "Product Configuration";
            bomCol = new BOMLookupColumn(-1, BOMLookupColumnTypes.TemplateColumn);
            bomCol.TemplateType = TemplateTypes.ProductConfiguration;
            primaryInfoColumn.Tag = bomCol;
            tvAvailableFields.Nodes["Window"].Nodes.Add(primaryInfoColumn);

            primaryInfoColumn = new TreeNode();
            primaryInfoColumn.Name = "BaseProductType";
            primaryInfoColumn.Text = "Base Product Type";
            bomCol = new BOMLookupColumn(-1, BOMLookupColumnTypes.TemplateColumn);
            bomCol.TemplateType = TemplateTypes.BaseProductType;
            primaryInfoColumn.Tag = bomCol;
            tvAvailableFields.Nodes["Window"].Nodes.Add(primaryInfoColumn);

            primaryInfoColumn = new TreeNode();
            primaryInfoColumn.Name = "SubUnitType";
            primaryInfoColumn.Text = "Sub Unit Type";
            bomCol = new BOMLookupColumn(-1, BOMLookupColumnTypes.TemplateColumn);
            bomCol.TemplateType = TemplateTypes.SubUnit;
            primaryInfoColumn.Tag = bomCol;
            tvAvailableFields.Nodes["Window"].Nodes.Add(primaryInfoColumn);

            // Sub Unit Name, Custom Sizing and Window Location are also tagless leaves matched by
            // Name in AssignSelectedNode.
            if (IncludeSubUnitName)
            {
                primaryInfoColumn = new TreeNode();
                primaryInfoColumn.Name = "SubUnitName";
                primaryInfoColumn.Text = "Sub Unit Name";
                tvAvailableFields.Nodes["Window"].Nodes.Add(primaryInfoColumn);
            }

            if (ShowCustomSizingConditions)
            {
                primaryInfoColumn = new TreeNode();
                primaryInfoColumn.Name = "CustomSizing";
                primaryInfoColumn.Text = "Custom Sizing";
                tvAvailableFields.Nodes["Window"].Nodes.Add(primaryInfoColumn);
            }

            if (ShowWindowLocationConditions)
            {
                primaryInfoColumn = new TreeNode();
                primaryInfoColumn.Name = "WindowLocation";
                primaryInfoColumn.Text = "Window Location";
                tvAvailableFields.Nodes["Window"].Nodes.Add(primaryInfoColumn);
            }
            

            // Window Dimensions is a tagless parent. The dimension query further down fills it
            // under the same flag.
            if (ShowWindowDAConditions)
            {
                primaryInfoColumn = new TreeNode();
                primaryInfoColumn.Name = "WindowDA";
                primaryInfoColumn.Text = "Window Dimensions";
                tvAvailableFields.Nodes["Window"].Nodes.Add(primaryInfoColumn);
            }

            // Window QA is a tagless parent. Question groups and their questions are added beneath
            // it below.
            if (ShowWindowQAConditions)
            {
                primaryInfoColumn = new TreeNode();
                primaryInfoColumn.Name = "WindowQA";
                primaryInfoColumn.Text = "Window QA";
                tvAvailableFields.Nodes["Window"].Nodes.Add(primaryInfoColumn);
            }

            if (ShowWrappingQAConditions)
            {
                primaryInfoColumn = new TreeNode();
                primaryInfoColumn.Name = "WrappingQA";
                primaryInfoColumn.Text = "Wrapping QA";
                tvAvailableFields.Nodes["Wrapping"].Nodes.Add(primaryInfoColumn);
            }

            // Grille QA is a tagless parent filled by the grille question query at the end. The
            // flag name is used as spelled.
            if (ShowGrilleAppQACondiations)
            {
                primaryInfoColumn = new TreeNode();
                primaryInfoColumn.Name = "GrilleQA";
                primaryInfoColumn.Text = "Grille QA";
                tvAvailableFields.Nodes["Window"].Nodes.Add(primaryInfoColumn);
            }

            // Grille App and Grille Pattern are single pickable nodes. Their column types route to
            // PopulateGrilleConditionRow.
            if (ShowGrilleAppConditions)
            {
                primaryInfoColumn = new TreeNode();
                primaryInfoColumn.Name = "GrilleApp";
                primaryInfoColumn.Text = "Grille App";
                bomCol = new BOMLookupColumn(-1, BOMLookupColumnTypes.GrilleApplication);
                bomCol.SRQ = new SimpleRuleQuestion();
                bomCol.SRQ.Type = SimpleRuleQuestionTypes.GrilleApp;
                primaryInfoColumn.Tag = bomCol;
                tvAvailableFields.Nodes["Window"].Nodes.Add(primaryInfoColumn);
            }

            if (ShowGrillePatternConditions)
            {
                primaryInfoColumn = new TreeNode();
                primaryInfoColumn.Name = "GrillePattern";
                primaryInfoColumn.Text = "Grille Pattern";
                bomCol = new BOMLookupColumn(-1, BOMLookupColumnTypes.GrillePattern);
                bomCol.SRQ = new SimpleRuleQuestion();
                bomCol.SRQ.Type = SimpleRuleQuestionTypes.GrillePattern;
                primaryInfoColumn.Tag = bomCol;
                tvAvailableFields.Nodes["Window"].Nodes.Add(primaryInfoColumn);
            }

            if (ShowWindowDAConditions)
            {
                // One node is added per dimension, in DimensionOrder. DimensionID is cast straight
                // to Guid, while QuestionType is read as text, parsed to Int32 and cast to
                // QuestionTypes.
                DataSet ds = CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString, "SELECT DimensionID, BackendName, QuestionType FROM WindowDimensions ORDER BY DimensionOrder");
                foreach (DataRow dr in ds.Tables[0].Rows)
                {
                    BOMLookupColumn column = new BOMLookupColumn(-1, BOMLookupColumnTypes.WindowDimension);
                    SimpleRuleQuestion sRQuestion = new SimpleRuleQuestion();
                    sRQuestion.Type = SimpleRuleQuestionTypes.WindowDimension;
                    sRQuestion.DimensionID = (Guid)dr["DimensionID"];
                    sRQuestion.DimensionName = dr["BackendName"].ToString();
                    sRQuestion.QuestionType = (QuestionTypes)Int32.Parse(dr["QuestionType"].ToString());
                    column.SRQ = sRQuestion;

                    newNode = new TreeNode();
                    newNode.Tag = column;
                    // The node key and label both come from BackendName.
                    newNode.Name = dr["BackendName"].ToString();
                    newNode.Text = dr["BackendName"].ToString();

                    tvAvailableFields.Nodes["Window"].Nodes["WindowDA"].Nodes.Add(newNode);
                }
            }

            if (ShowWindowQAConditions)
            {
                // One node is added per question group, in GroupOrder, and each group runs its own
                // query for its questions.
                DataSet ds = CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString, "SELECT BackendName, GroupID FROM QuestionGroups ORDER BY GroupOrder");
                foreach (DataRow dr in ds.Tables[0].Rows)
                {
                    tvAvailableFields.Nodes["Window"].Nodes["WindowQA"].Nodes.Add(dr["GroupID"].ToString(), dr["BackendName"].ToString());
                    // Single quotes in the GroupID text are doubled before it is placed inside the
                    // quoted SQL literal.
                    DataSet dsQ = CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString, "SELECT BackendName, QuestionID, QuestionType FROM Questions WHERE GroupID = '" + dr["GroupID"].ToString().Replace("'", "''") + "' ORDER BY QuestionOrder");
                    foreach (DataRow drQ in dsQ.Tables[0].Rows)
                    {
                        BOMLookupColumn column = new BOMLookupColumn(-1, BOMLookupColumnTypes.QuestionColumn);

                        SimpleRuleQuestion sRQuestion = new SimpleRuleQuestion();
                        sRQuestion.Type = SimpleRuleQuestionTypes.WindowQuestion;
                        sRQuestion.QuestionID = (Guid)drQ["QuestionID"];
                        sRQuestion.QuestionName = drQ["BackendName"].ToString();
                        sRQuestion.GroupName = dr["BackendName"].ToString();
                        // Unlike QuestionID, the group ID is rebuilt by parsing its string form
                        // into a Guid.
                        sRQuestion.GroupID = new Guid(dr["GroupID"].ToString());
                        sRQuestion.QuestionType = (QuestionTypes)Int32.Parse(drQ["QuestionType"].ToString());
                        column.SRQ = sRQuestion;

                        newNode = new TreeNode();
                        newNode.Tag = column;
                        newNode.Name = drQ["BackendName"].ToString();
                        newNode.Text = drQ["BackendName"].ToString();
                        tvAvailableFields.Nodes["Window"].Nodes["WindowQA"].Nodes[dr["GroupID"].ToString()].Nodes.Add(newNode);
                    }
                }
            }

            if (ShowWrappingQAConditions)
            {
                // Mirrors the Window QA build, but reads the wrapping tables and tags questions as
                // WrappingQuestion.
                DataSet ds = CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString, "SELECT BackendName, GroupID FROM WrappingQuestionGroups ORDER BY GroupOrder");
                foreach (DataRow dr in ds.Tables[0].Rows)
                {
                    tvAvailableFields.Nodes["Wrapping"].Nodes["WrappingQA"].Nodes.Add(dr["GroupID"].ToString(), dr["BackendName"].ToString());
                    DataSet dsQ = CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString, "SELECT BackendName, QuestionID, QuestionType FROM WrappingQuestions WHERE GroupID = '" + dr["GroupID"].ToString().Replace("'", "''") + "' ORDER BY QuestionOrder");
                    foreach (DataRow drQ in dsQ.Tables[0].Rows)
                    {
                        BOMLookupColumn column = new BOMLookupColumn(-1, BOMLookupColumnTypes.QuestionColumn);

                        SimpleRuleQuestion sRQuestion = new SimpleRuleQuestion();
                        sRQuestion.Type = SimpleRuleQuestionTypes.WrappingQuestion;
                        sRQuestion.QuestionID = (Guid)drQ["QuestionID"];
                        sRQuestion.QuestionName = drQ["BackendName"].ToString();
                        sRQuestion.GroupName = dr["BackendName"].ToString();
                        sRQuestion.GroupID = new Guid(dr["GroupID"].ToString());
                        sRQuestion.QuestionType = (QuestionTypes)Int32.Parse(drQ["QuestionType"].ToString());
                        column.SRQ = sRQuestion;

                        newNode = new TreeNode();
                        newNode.Tag = column;
                        newNode.Name = drQ["BackendName"].ToString();
                        newNode.Text = drQ["BackendName"].ToString();
                        tvAvailableFields.Nodes["Wrapping"].Nodes["WrappingQA"].Nodes[dr["GroupID"].ToString()].Nodes.Add(newNode);
                    }
                }
            }

            // Grille questions have no groups. They are added flat under Grille QA and tagged with
            // the Grille question type.
            if (ShowGrilleAppQACondiations)
            {
                DataSet ds = CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString, "SELECT BackendName, QuestionID, QuestionType FROM GrilleAppQuestion ORDER BY QuestionOrder");
                foreach (DataRow dr in ds.Tables[0].Rows)
                {
                    BOMLookupColumn column = new BOMLookupColumn(-1, BOMLookupColumnTypes.QuestionColumn);
                    SimpleRuleQuestion sRQuestion = new SimpleRuleQuestion();
                    sRQuestion.Type = SimpleRuleQuestionTypes.Grille;
                    sRQuestion.QuestionID = (Guid)dr["QuestionID"];
                    sRQuestion.QuestionName = dr["BackendName"].ToString();
                    sRQuestion.QuestionType = (QuestionTypes)Int32.Parse(dr["QuestionType"].ToString());
                    column.SRQ = sRQuestion;

                    newNode = new TreeNode();
                    newNode.Tag = column;
                    newNode.Name = dr["BackendName"].ToString();
                    newNode.Text = dr["BackendName"].ToString();
                    tvAvailableFields.Nodes["Window"].Nodes["GrilleQA"].Nodes.Add(newNode);
                }
            }
        }

        /// <summary>
        /// Adds a condition row for the selected tree node to one case of the grid.
        /// tvAvailableFields.SelectedNode must be non-null, because its Tag and Name are read
        /// without a check.
        /// </summary>
        private void AssignSelectedNode()
        {
            Boolean AlreadyExists = false;
            Boolean CurrentCaseExists = false;

            for (Int32 i = 0; i < iGridConditions.Rows.Count; i++)
            {
                if (iGridConditions.Rows[i].Type == TenTec.Windows.iGridLib.iGRowType.FirstLevel)
                {
                    if (iGridConditions.Rows[i].Tag.ToString() != "PlaceHolderRow")
                    {
                        String CurrRow = iGridConditions.Rows[i].Tag.ToString().Substring(0, iGridConditions.Rows[i].Tag.ToString().IndexOf("^"));
                    }
                }
            }

            // Neither flag is changed after initialisation, so this branch is the one that runs.
            if (!CurrentCaseExists)
            {
                Int32 SaveCurrentCase;
                Int32 CurrentCase;
                // The target row comes from the current row if there is one, otherwise from the
                // first selected row, otherwise from the last row. When the grid is empty, AddCase
                // is called first so that a last row exists.
                if (iGridConditions.CurRow != null)
                {
                    CurrentCase = iGridConditions.CurRow.Index;
                }
                else if (iGridConditions.SelectedRows.Count > 0)
                {
                    CurrentCase = iGridConditions.SelectedRows[0].Index;
                }
                else
                {
                    if (iGridConditions.Rows.Count <= 0)
                    {
                        AddCase();
                    }

                    CurrentCase = iGridConditions.Rows.Count - 1;
                }

                // A first-level row holds the case number in its "Case" cell. For other rows, the
                // text two characters after the first ':' in cell -1 is parsed. For example,
                // "Case: 3" has its ':' at index 4, so parsing starts at index 6 and yields 3. If
                // TryParse fails, the case becomes 0.
                if (iGridConditions.Rows[CurrentCase].Type == TenTec.Windows.iGridLib.iGRowType.FirstLevel)
                {
                    CurrentCase = Convert.ToInt32(iGridConditions.Rows[CurrentCase].Cells["Case"].Value.ToString());
                }
                else 
                {
                    Int32.TryParse(iGridConditions.Rows[CurrentCase].Cells[-1].Value.ToString().Substring(iGridConditions.Rows[CurrentCase].Cells[-1].Value.ToString().IndexOf(':') + 2), out CurrentCase);
                }

                // The Populate* methods add their row to m_iCurrentCase, so it is set to the
                // target case only for this call and restored at the end. m_iPasteIntoCase keeps
                // the new value.
                SaveCurrentCase = m_iCurrentCase;
                m_iCurrentCase = CurrentCase;
                m_iPasteIntoCase = CurrentCase;

                // Tagless nodes, both group headers such as Window or Window QA and name-matched
                // leaves, give null here and fall to the else branch.
                BOMLookupColumn newColumn = (BOMLookupColumn)tvAvailableFields.SelectedNode.Tag;

                if (newColumn != null)
                {
                    switch (newColumn.ColumnType)
                    {
                        case BOMLookupColumnTypes.TemplateColumn:
                            PopulateTemplateConditionRow(SourceRule, tvAvailableFields.SelectedNode.Text, newColumn.TemplateType, null);
                            break;

                        case BOMLookupColumnTypes.QuestionColumn:
                        case BOMLookupColumnTypes.WindowDimension:
                            QuestionConditionTypes oQuestionConditionType = QuestionConditionTypes.NotSpecified;
                            // CheckVisibility is set on the SRQ instance held in the tree node's
                            // Tag.
                            newColumn.SRQ.CheckVisibility = true;

                            // A Boolean question is handled as a multi-choice answer. A question
                            // type not listed here leaves the type NotSpecified, and no row is
                            // added.
                            switch (newColumn.SRQ.QuestionType)
                            {
                                case QuestionTypes.Boolean:
                                    oQuestionConditionType = QuestionConditionTypes.MultiChoiceAnswer;
                                    break;
                                case QuestionTypes.MultiChoice:
                                    // A preset m_oInsertQuestionConditionType skips the dialog. If
                                    // the user cancels the dialog, the type stays NotSpecified and no row
                                    // is added.
                                    if (m_oInsertQuestionConditionType == QuestionConditionTypes.NotSpecified)
                                    {
                                        SelectQuestionTypeForm oSelectQuestionTypeForm = new SelectQuestionTypeForm();
                                        if (this.ParentForm != null)
                                            oSelectQuestionTypeForm.Icon = this.ParentForm.Icon;
                                        oSelectQuestionTypeForm.AvailableQuestionTypes.Add(new KeyValuePair<String, QuestionConditionTypes>("Multi-Choice", QuestionConditionTypes.MultiChoiceAnswer));
                                        oSelectQuestionTypeForm.AvailableQuestionTypes.Add(new KeyValuePair<String, QuestionConditionTypes>("Free Numeric", QuestionConditionTypes.FreeNumeric));
                                        if (oSelectQuestionTypeForm.ShowDialog(this) == DialogResult.OK)
                                            oQuestionConditionType = oSelectQuestionTypeForm.SelectedQuestionConditionType;
                                    }
                                    else
                                        oQuestionConditionType = m_oInsertQuestionConditionType;
                                    break;
                                case QuestionTypes.FreeText:
                                    oQuestionConditionType = QuestionConditionTypes.FreeText;
                                    break;
                                case QuestionTypes.FreeNumeric:
                                    oQuestionConditionType = QuestionConditionTypes.FreeNumeric;
                                    break;
                            }

                            // A row is added only when a condition type was resolved, either from
                            // the question type, from the preset field, or from an OK in the
                            // dialog.
                            if (oQuestionConditionType != QuestionConditionTypes.NotSpecified)
                            {
                                switch (oQuestionConditionType)
                                {
                                    case QuestionConditionTypes.MultiChoiceAnswer:
                                        PopulateMultiChoiceQuestionConditionRow(SourceRule, newColumn.SRQ);
                                        break;
                                    case QuestionConditionTypes.FreeText:
                                        PopulateFreeTextQuestionConditionRow(SourceRule, newColumn.SRQ);
                                        break;
                                    case QuestionConditionTypes.FreeNumeric:
                                        PopulateFreeNumericQuestionConditionRow(SourceRule, newColumn.SRQ);
                                        break;
                                }
                            }
                            break;

                        case BOMLookupColumnTypes.GrilleApplication:
                        case BOMLookupColumnTypes.GrillePattern:
                            PopulateGrilleConditionRow(SourceRule, newColumn.SRQ);
                            break;

                        case BOMLookupColumnTypes.SecondaryTargetColumn:
                            // SecondaryTargetColumn tags are created only when the tree was built
                            // for a BOM rule, which is what makes this cast match the tree.
                            PopulateSecondaryTargetConditionRow((BOMRule)SourceRule, newColumn.SRQ);
                            break;
                        case BOMLookupColumnTypes.CustomColumn:
                            // The node Name is the custom function's name, and the tag ID is its
                            // database ID.
                            PopulateCustomConditionRow(SourceRule, tvAvailableFields.SelectedNode.Name, newColumn.ID.ToString());
                            break;
                    }
                }
                else
                {
                    // A tagless node that matches none of these names, such as a group header,
                    // adds no row. The placeholder and grouping steps below still run.
                    if (tvAvailableFields.SelectedNode.Name == "SubUnitName")
                        PopulateSubUnitNameConditionRow(SourceRule, "Sub Unit Name", null);
                    else if (tvAvailableFields.SelectedNode.Name == "CustomSizing")
                        PopulateCustomSizingConditionRow(SourceRule, -1);
                    else if (tvAvailableFields.SelectedNode.Name == "WindowLocation")
                        PopulateWindowLocationConditionRow(SourceRule, -1);
                    else if (tvAvailableFields.SelectedNode.Name == "ShapeType")
                        PopulateShapeTypeConditionRow(SourceRule, -1);
                }

                // The placeholder is checked against the case that just received the row, before
                // m_iCurrentCase is restored. Regrouping then refreshes the grid while keeping
                // which groups are collapsed.
                RemovePlaceHolderIfNeeded(m_iCurrentCase);
                GroupAndKeepCollapseState();
                m_iCurrentCase = SaveCurrentCase;
            }
            else
            {
                if (AlreadyExists)
                {
                    MessageBox.Show("This field is already present in the condition.", "Edit Rule", MessageBoxButtons.OK, MessageBoxIcon.Stop);
                }
            }
        }
    }
}
