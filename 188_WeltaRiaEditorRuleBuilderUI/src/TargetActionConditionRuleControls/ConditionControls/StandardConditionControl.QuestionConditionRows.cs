/*
 * Adds one condition row to the conditions grid for a question condition saved in a simple rule,
 * in three variants: multiple-choice answers, free text and free numeric. Each variant adds the
 * row under the current case and copies a relationship drop-down from a shared listing. It
 * preselects the source rule's condition type, then fills the Field cell and a caret-separated row
 * Tag by question type: window question, wrapping question, grille or window dimension; any other
 * type throws. The multiple-choice variant also queries the answer tables for the question's
 * answers, builds the Value drop-down from them and records missing questions or answers in the
 * shared data error list. All three fill the visibility column only when
 * m_bSetVisibilityColumnData is set.
 */
using System;
using System.ComponentModel;
using System.Data;
using TenTec.Windows.iGridLib;
using System.Reflection;
using System.Windows.Forms;
using WeltaRiaEditor.PKScriptGenerator;
using static WeltaRiaEditor.TemplatesLogicCore.CoreRoutines;
using WeltaRiaEditor.TemplatesLogicCore;

namespace WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.ConditionControls
{
    #region StandardConditionControl

    public partial class StandardConditionControl : BaseControl
    {
        /// <summary>
        /// This will add a multiple choice grid condition.
        /// </summary>
        #region PopulateMultiChoiceQuestionConditionRow()

        private void PopulateMultiChoiceQuestionConditionRow(SimpleRule SourceRule, SimpleRuleQuestion SourceQuestion)
        {
            // The SQL text and the three table names are set per question type in the switch
            // below. The default branch throws, so the query always has a value by the time it
            // runs.
            string strSQL;
            string strQuestionTableName;
            string strAnswerTableName;
            string strAnswerJoinTableName;

            DataSet ds;

            iGRow row;

            iGDropDownList oDropDownRelationship;
            iGDropDownList oDropDownValue;

            iGDropDownListItem oIGridDropDownItem;

            // The row is added first and everything below fills it in. Case ties it to the case
            // now being loaded (m_iCurrentCase), and Field is left editable.
            row = iGridConditions.Rows.Add();
            row.Cells["Field"].ReadOnly = iGBool.False;
            row.Cells["Case"].Value = m_iCurrentCase;
            SelectNewCondition(row);

            // Every cell is typed as string except Case, which holds the int case number.
            row.Cells["Case"].ValueType = typeof(int);
            row.Cells["Field"].ValueType = typeof(string);
            row.Cells["Relationship"].ValueType = typeof(string);
            row.Cells["Value"].ValueType = typeof(string);

            // EQUAL OR NOT EQUAL LISTING

            oDropDownRelationship = new iGDropDownList();
            // A fresh list is built for each row from the shared EqualOrNotEqual listing. The
            // SelectedItem set below therefore belongs to this row's list and not to the shared
            // listing.
            oDropDownRelationship.AutoSubstitution = true;

            foreach (iGDropDownListItem oDropDownItem in oAvailableRelationshipTypeListings["EqualOrNotEqual"].Items)
            {
                oDropDownRelationship.Items.Add(oDropDownItem.Value, oDropDownItem.Text);
            }

            row.Cells["Relationship"].DropDownControl = oDropDownRelationship;

            #region Setting of Relationship Type

            // The stored condition type is matched to the list by its VBDescription text, not by
            // its value. If no item carries that text, the selection falls back to the "=" item
            // and the cell value becomes ConditionTypes.Equal; otherwise it is the source rule's
            // own condition type.
            ConditionTypeDescriptorAttribute ctdaSourceRule = ConditionTypeDescriptorAttribute.GetAttribute(SourceRule.ConditionTypes.SourceQuestionCondition);
            iGDropDownListItem oSourceRuleRelationshipType = new iGDropDownListItem(SourceRule.ConditionTypes.SourceQuestionCondition, ctdaSourceRule.VBDescription);
            row.Cells["Relationship"].DropDownControl.SelectedItem = (iGDropDownListItem)row.Cells["Relationship"].DropDownControl.GetItemByText(oSourceRuleRelationshipType.Text);

            if (row.Cells["Relationship"].DropDownControl.SelectedItem == null)
            {
                oSourceRuleRelationshipType = new iGDropDownListItem(ConditionTypes.Equal, "=");
                row.Cells["Relationship"].DropDownControl.SelectedItem = (iGDropDownListItem)row.Cells["Relationship"].DropDownControl.GetItemByText(oSourceRuleRelationshipType.Text);
            }
            // Value holds the condition type enum as a string, taken from whichever item was
            // chosen above.
            row.Cells["Relationship"].Value = oSourceRuleRelationshipType.Value.ToString();

            #endregion

            // Each question type names its own question, join and answer tables, and the first
            // three branches build the same query shape against them. Window dimensions use fixed
            // dimension tables and join on DimensionID instead of QuestionID.
            switch (SourceQuestion.Type)
            {
                case SimpleRuleQuestionTypes.WindowQuestion:

                    strQuestionTableName = "Questions";
                    strAnswerJoinTableName = "WindowQuestionsToAnswers";
                    strAnswerTableName = "Answers";

                    // Selects the distinct answers linked to this one question, ordered by
                    // AnswerOrder. Below, BackendName becomes each item's value and DisplayName
                    // its text.
                    strSQL = "SELECT DISTINCT A.DisplayName, A.BackendName, A.AnswerOrder FROM " + strAnswerTableName + " A ";
                    strSQL += "INNER JOIN " + strAnswerJoinTableName + " J ON J.AnswerID = A.AnswerID ";
                    strSQL += "INNER JOIN " + strQuestionTableName + " Q ON Q.QuestionID = J.QuestionID ";
                    strSQL += "WHERE Q.QuestionID = '" + SourceQuestion.QuestionID + "' ORDER BY A.AnswerOrder";

                    // Tag packs the row's lookup path and keys into one caret-separated string:
                    // path, lookup column type number, question type number, question ID, group
                    // name, question name, and a trailing 1 that marks a multiple-choice row (free
                    // text rows use 2, numeric rows 3). For group G and question Q the path reads
                    // Window\Window QA\G\Q.
                    row.Tag = @"Window\Window QA\" + SourceQuestion.GroupName + @"\" + SourceQuestion.QuestionName;
                    row.Tag += "^" + Convert.ToInt32(BOMLookupColumnTypes.NormalCustom).ToString() +
                               "^" + Convert.ToInt32(SimpleRuleQuestionTypes.WindowQuestion).ToString() +
                               "^" + SourceQuestion.QuestionID +
                               "^" + SourceQuestion.GroupName +
                               "^" + SourceQuestion.QuestionName +
                               "^" + "1";

                    row.Cells["Field"].Value = SourceQuestion.QuestionName;
                    // The AuxValue key is built from the area, the QA category, the group ID and
                    // the question name.
                    row.Cells["Field"].AuxValue = GetFieldAuxValue("Window", "WindowQA", SourceQuestion.GroupID.ToString(), SourceQuestion.QuestionName);
                    break;

                case SimpleRuleQuestionTypes.WrappingQuestion:

                    // Same query and Tag layout as the window question, but against the wrapping
                    // tables and under the Wrapping QA path.
                    strQuestionTableName = "WrappingQuestions";
                    strAnswerJoinTableName = "WrapQuestionsToAnswers";
                    strAnswerTableName = "WrappingAnswers";

                    strSQL = "SELECT DISTINCT A.DisplayName, A.BackendName, A.AnswerOrder FROM " + strAnswerTableName + " A ";
                    strSQL += "INNER JOIN " + strAnswerJoinTableName + " J ON J.AnswerID = A.AnswerID ";
                    strSQL += "INNER JOIN " + strQuestionTableName + " Q ON Q.QuestionID = J.QuestionID ";
                    strSQL += "WHERE Q.QuestionID = '" + SourceQuestion.QuestionID + "' ORDER BY A.AnswerOrder";

                    row.Tag = @"Wrapping\Wrapping QA\" + SourceQuestion.GroupName + @"\" + SourceQuestion.QuestionName;
                    row.Tag += "^" + Convert.ToInt32(BOMLookupColumnTypes.NormalCustom).ToString() +
                               "^" + Convert.ToInt32(SimpleRuleQuestionTypes.WrappingQuestion).ToString() +
                               "^" + SourceQuestion.QuestionID +
                               "^" + SourceQuestion.GroupName +
                               "^" + SourceQuestion.QuestionName +
                               "^" + "1";

                    row.Cells["Field"].Value = SourceQuestion.QuestionName;
                    row.Cells["Field"].AuxValue = GetFieldAuxValue("Wrapping", "WrappingQA", SourceQuestion.GroupID.ToString(), SourceQuestion.QuestionName);
                    break;

                case SimpleRuleQuestionTypes.Grille:

                    // The grille path has no group level: it is Window\Grille QA plus the question
                    // name. The Tag still carries GroupName in its group field, and the AuxValue
                    // key uses the question name with an empty last part.
                    strQuestionTableName = "GrilleAppQuestion";
                    strAnswerJoinTableName = "GrilleAppQuestionToAnswer";
                    strAnswerTableName = "GrilleAppAnswer";

                    strSQL = "SELECT DISTINCT A.DisplayName, A.BackendName, A.AnswerOrder FROM " + strAnswerTableName + " A ";
                    strSQL += "INNER JOIN " + strAnswerJoinTableName + " J ON J.AnswerID = A.AnswerID ";
                    strSQL += "INNER JOIN " + strQuestionTableName + " Q ON Q.QuestionID = J.QuestionID ";
                    strSQL += "WHERE Q.QuestionID = '" + SourceQuestion.QuestionID + "' ORDER BY A.AnswerOrder";

                    row.Tag = @"Window\Grille QA\" + SourceQuestion.QuestionName;
                    row.Tag += "^" + Convert.ToInt32(BOMLookupColumnTypes.NormalCustom).ToString() +
                               "^" + Convert.ToInt32(SimpleRuleQuestionTypes.Grille).ToString() +
                               "^" + SourceQuestion.QuestionID +
                               "^" + SourceQuestion.GroupName +
                               "^" + SourceQuestion.QuestionName +
                               "^" + "1";

                    row.Cells["Field"].Value = SourceQuestion.QuestionName;
                    row.Cells["Field"].AuxValue = GetFieldAuxValue("Window", "GrilleQA", SourceQuestion.QuestionName, "");
                    break;

                case SimpleRuleQuestionTypes.WindowDimension:
                {
                    row.Cells["Field"].Value = SourceQuestion.DimensionName;
                    // The dimension answers are found through the dimension-to-answer join table,
                    // keyed on the dimension's ID rather than a question ID.
                    strSQL = "SELECT DISTINCT A.DisplayName, A.BackendName, A.AnswerOrder FROM " + "WindowDimensionAnswers" + " A ";
                    strSQL += "INNER JOIN " + "WindowDimensionsToDimensionAnswers" + " J ON J.AnswerID = A.AnswerID ";
                    strSQL += "INNER JOIN " + "WindowDimensions" + " Q ON Q.DimensionID = J.DimensionID ";
                    strSQL += "WHERE Q.DimensionID = '" + SourceQuestion.DimensionID + "' ORDER BY A.AnswerOrder";

                    row.Tag = @"Window\Window Dimensions\" + SourceQuestion.DimensionName;
                    // Dimension tags carry one field fewer: after the two type numbers come only
                    // the dimension ID and name before the trailing 1. The lookup column type is
                    // WindowDimension rather than NormalCustom.
                    row.Tag += "^" + Convert.ToInt32(BOMLookupColumnTypes.WindowDimension).ToString() +
                               "^" + Convert.ToInt32(SimpleRuleQuestionTypes.WindowDimension).ToString() +
                               "^" + SourceQuestion.DimensionID +
                               "^" + SourceQuestion.DimensionName +
                               "^" + "1";

                    row.Cells["Field"].Value = SourceQuestion.DimensionName;
                    row.Cells["Field"].AuxValue = GetFieldAuxValue("Window", "WindowDA", SourceQuestion.DimensionName, "");
                }
                    break;

                default:
                    // Any other question type ends the load with an exception before a query is
                    // run.
                    throw new ApplicationException("The simple rule question type selected is not currently supported by the rule builder.");
            }
                
            // The query runs on the connection string from the current system settings, and only
            // the first table of the result is read.
            ds = SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString, strSQL);

            oDropDownValue = new iGDropDownList();
            oDropDownValue.AutoSubstitution = true;

            // Stays null when no answer matches, which leaves the Value drop-down with no
            // selection and the Value cell unset.
            iGDropDownListItem oDropDownItemToDisplay = null;

            foreach (DataRow dr in ds.Tables[0].Rows)
            {
                // BackendName is the item value the saved answer is compared against; DisplayName
                // is what the list shows.
                oIGridDropDownItem = new iGDropDownListItem(dr["BackendName"].ToString(), dr["DisplayName"].ToString());
                oDropDownValue.Items.Add(oIGridDropDownItem);

                // An item matches when its BackendName equals the stored AnswerValue or the stored
                // AnswerName, empty strings excluded. The loop keeps the last match, so if answer
                // B matches the value and a later answer C matches the name, C is shown.
                if ((SourceQuestion.AnswerValue != null && SourceQuestion.AnswerValue.Length > 0 && SourceQuestion.AnswerValue == oIGridDropDownItem.Value.ToString()) ||
                    (SourceQuestion.AnswerName != null && SourceQuestion.AnswerName.Length > 0 && SourceQuestion.AnswerName == oIGridDropDownItem.Value.ToString()))
                {
                    oDropDownItemToDisplay = oIGridDropDownItem;
                }
            }

            // The drop-down holds every answer found, even when none of them matched the saved
            // one.
            row.Cells["Value"].DropDownControl = oDropDownValue;
            row.Cells["Value"].DropDownControl.SelectedItem = oDropDownItemToDisplay;

            // Value is written only for a match, so the empty-value check below catches saved
            // answers that are no longer listed.
            if (oDropDownItemToDisplay != null && oDropDownItemToDisplay.Value != null)
            {
                row.Cells["Value"].Value = oDropDownItemToDisplay.Value.ToString();
            }

            #region Data Error Missing Items

            // No rows at all means the question or its answers are gone from the database. The
            // message names only the group, and the Contains check keeps one entry per group
            // however many rows report it.
            if (ds.Tables[0].Rows.Count == 0)
            {
                string strMissingQuestionMessage =
                    "One or more questions from the " +
                    SourceQuestion.GroupName +
                    " question group that were originally saved as part of the condition in the selected rule cannot be found in the database. This is usually caused by deleting a question.";

                if (!m_lDataErrors.Contains(strMissingQuestionMessage))
                {
                    m_lDataErrors.Add(strMissingQuestionMessage);
                }
            }

            // An empty Value cell together with a non-empty stored answer name means the saved
            // answer was not found among the listed answers.
            if (row.Cells["Value"].Value == null || row.Cells["Value"].Value.ToString() == "")
            {
                if (SourceQuestion.AnswerName != "")
                {
                    string strMissingAnswerMessage = string.Empty;

                    // An empty QuestionID gives a short sample-answer message instead of one that
                    // names the question.
                    if (SourceQuestion.QuestionID == Guid.Empty)
                    {
                        strMissingAnswerMessage = "Sample answer: " + SourceQuestion.AnswerName;
                    }
                    else
                    {
                        strMissingAnswerMessage =
                            "The value " +
                            SourceQuestion.AnswerName +
                            " is no longer a valid answer for the " + SourceQuestion.QuestionName +
                            " question. This usually is the result of deleting or changing the backend name of an answer.";
                    }

                    // Identical messages are added only once, so the same missing answer seen in
                    // several cases is reported a single time.
                    if (!m_lDataErrors.Contains(strMissingAnswerMessage))
                    {
                        m_lDataErrors.Add(strMissingAnswerMessage);
                    }
                }
            }

            // Visibility data is written only when the control is set to fill that column; the
            // cell is found by COLKEY_VISIBILITY.
            if (m_bSetVisibilityColumnData)
            {
                PopulateVisibilityCondition(SourceQuestion.CheckVisibility, row.Cells[COLKEY_VISIBILITY]);
            }

            #endregion
        }

        #endregion

        #region PopulateFreeTextQuestionConditionRow()

        /// <summary>
        /// Free text variant: the same row setup as the multiple-choice row, but with no database
        /// query. The stored AnswerValue goes straight into the Value cell as text, and the Tag
        /// ends in 2.
        /// </summary>
        private void PopulateFreeTextQuestionConditionRow(SimpleRule SourceRule, SimpleRuleQuestion SourceQuestion)
        {
            iGRow row = iGridConditions.Rows.Add();
            row.Cells["Field"].ReadOnly = iGBool.False;
            row.Cells["Case"].Value = m_iCurrentCase;

            row.Cells["Case"].ValueType = typeof(int);
            row.Cells["Field"].ValueType = typeof(string);
            row.Cells["Relationship"].ValueType = typeof(string);
            row.Cells["Value"].ValueType = typeof(string);

            SelectNewCondition(row);

            // EQUAL OR NOT EQUAL LISTING

            iGDropDownList oDropDownRelationship = new iGDropDownList();
            oDropDownRelationship.AutoSubstitution = true;

            // As in the multiple-choice row, a private copy of the EqualOrNotEqual listing, so
            // this row's selection stays on its own list.
            foreach (iGDropDownListItem oDropDownItem in oAvailableRelationshipTypeListings["EqualOrNotEqual"].Items)
            {
                oDropDownRelationship.Items.Add(oDropDownItem.Value, oDropDownItem.Text);
            }

            row.Cells["Relationship"].DropDownControl = oDropDownRelationship;

            #region Setting of Relationship Type

            // Same text match and "=" fallback as the multiple-choice row; Value ends up as the
            // chosen condition type's string.
            ConditionTypeDescriptorAttribute ctdaSourceRule = ConditionTypeDescriptorAttribute.GetAttribute(SourceRule.ConditionTypes.SourceQuestionCondition);
            iGDropDownListItem oSourceRuleRelationshipType = new iGDropDownListItem(SourceRule.ConditionTypes.SourceQuestionCondition, ctdaSourceRule.VBDescription);
            row.Cells["Relationship"].DropDownControl.SelectedItem = (iGDropDownListItem)row.Cells["Relationship"].DropDownControl.GetItemByText(oSourceRuleRelationshipType.Text);

            if (row.Cells["Relationship"].DropDownControl.SelectedItem == null)
            {
                oSourceRuleRelationshipType = new iGDropDownListItem(ConditionTypes.Equal, "=");
                row.Cells["Relationship"].DropDownControl.SelectedItem = (iGDropDownListItem)row.Cells["Relationship"].DropDownControl.GetItemByText(oSourceRuleRelationshipType.Text);
            }

            row.Cells["Relationship"].Value = oSourceRuleRelationshipType.Value.ToString();

            #endregion

            row.Cells["Field"].Value = SourceQuestion.QuestionName;
            // Value gets no drop-down here, so any stored text is shown as it is and no
            // missing-answer check is made.
            row.Cells["Value"].Value = SourceQuestion.AnswerValue;

            switch (SourceQuestion.Type)
            {
                case SimpleRuleQuestionTypes.WindowQuestion:

                    // Tag layout matches the multiple-choice row except for the trailing 2, which
                    // marks a free text condition.
                    row.Tag = @"Window\Window QA\" + SourceQuestion.GroupName + @"\" + SourceQuestion.QuestionName;
                    row.Tag += "^" + Convert.ToInt32(BOMLookupColumnTypes.NormalCustom).ToString() +
                               "^" + Convert.ToInt32(SimpleRuleQuestionTypes.WindowQuestion).ToString() +
                               "^" + SourceQuestion.QuestionID +
                               "^" + SourceQuestion.GroupName +
                               "^" + SourceQuestion.QuestionName +
                               "^" + "2";

                    row.Cells["Field"].Value = SourceQuestion.QuestionName;
                    row.Cells["Field"].AuxValue = GetFieldAuxValue("Window", "WindowQA", SourceQuestion.GroupID.ToString(), SourceQuestion.QuestionName);
                    break;

                case SimpleRuleQuestionTypes.WrappingQuestion:

                    row.Tag = @"Wrapping\Wrapping QA\" + SourceQuestion.GroupName + @"\" + SourceQuestion.QuestionName;
                    row.Tag += "^" + Convert.ToInt32(BOMLookupColumnTypes.NormalCustom).ToString() +
                               "^" + Convert.ToInt32(SimpleRuleQuestionTypes.WrappingQuestion).ToString() +
                               "^" + SourceQuestion.QuestionID +
                               "^" + SourceQuestion.GroupName +
                               "^" + SourceQuestion.QuestionName +
                               "^" + "2";

                    row.Cells["Field"].Value = SourceQuestion.QuestionName;
                    row.Cells["Field"].AuxValue = GetFieldAuxValue("Wrapping", "WrappingQA", SourceQuestion.GroupID.ToString(), SourceQuestion.QuestionName);
                    break;

                case SimpleRuleQuestionTypes.Grille:

                    // Grille rows again use the path without a group level, while the Tag keeps
                    // the group name field.
                    row.Tag = @"Window\Grille QA\" + SourceQuestion.QuestionName;
                    row.Tag += "^" + Convert.ToInt32(BOMLookupColumnTypes.NormalCustom).ToString() +
                               "^" + Convert.ToInt32(SimpleRuleQuestionTypes.Grille).ToString() +
                               "^" + SourceQuestion.QuestionID +
                               "^" + SourceQuestion.GroupName +
                               "^" + SourceQuestion.QuestionName +
                               "^" + "2";

                    row.Cells["Field"].Value = SourceQuestion.QuestionName;
                    row.Cells["Field"].AuxValue = GetFieldAuxValue("Window", "GrilleQA", SourceQuestion.QuestionName, "");
                    break;

                case SimpleRuleQuestionTypes.WindowDimension:

                    // Dimension tags omit the group field. Field is then set to the dimension
                    // name, replacing the question name written above the switch.
                    row.Tag = @"Window\Window Dimensions\" + SourceQuestion.DimensionName;
                    row.Tag += "^" + Convert.ToInt32(BOMLookupColumnTypes.WindowDimension).ToString() +
                               "^" + Convert.ToInt32(SimpleRuleQuestionTypes.WindowDimension).ToString() +
                               "^" + SourceQuestion.DimensionID +
                               "^" + SourceQuestion.DimensionName +
                               "^" + "2";

                    row.Cells["Field"].Value = SourceQuestion.DimensionName;
                    row.Cells["Field"].AuxValue = GetFieldAuxValue("Window", "WindowDA", SourceQuestion.DimensionName, "");
                    break;

                default:
                    // Unsupported types throw after the row and its relationship have already been
                    // set up.
                    throw new ApplicationException("The simple rule question type selected is not currently supported by the rule builder.");
            }

            if (m_bSetVisibilityColumnData)
            {
                // Same visibility step as the other variants, done last once the Tag and Field are
                // set.
                PopulateVisibilityCondition(SourceQuestion.CheckVisibility, row.Cells[COLKEY_VISIBILITY]);
            }
        }

        #endregion

        #region PopulateFreeNumericQuestionConditionRow()

        /// <summary>
        /// Free numeric variant: like the free text row, but the relationship list is copied from
        /// the full All listing instead of EqualOrNotEqual, and the Tag ends in 3.
        /// </summary>
        private void PopulateFreeNumericQuestionConditionRow(SimpleRule SourceRule, SimpleRuleQuestion SourceQuestion)
        {
            iGRow row = iGridConditions.Rows.Add();
            row.Cells["Field"].ReadOnly = iGBool.False;
            row.Cells["Case"].Value = m_iCurrentCase;

            row.Cells["Case"].ValueType = typeof(int);
            row.Cells["Field"].ValueType = typeof(string);
            row.Cells["Relationship"].ValueType = typeof(string);
            row.Cells["Value"].ValueType = typeof(string);

            SelectNewCondition(row);

            // ALL ITEMS LISTING

            iGDropDownList oDropDownRelationship = new iGDropDownList();
            oDropDownRelationship.AutoSubstitution = true;

            // The All listing offers every relationship type, since a number can be compared by
            // more than equality.
            foreach (iGDropDownListItem oDropDownItem in oAvailableRelationshipTypeListings["All"].Items)
            {
                oDropDownRelationship.Items.Add(oDropDownItem.Value, oDropDownItem.Text);
            }

            row.Cells["Relationship"].DropDownControl = oDropDownRelationship;

            #region Setting of Relationship Type

            // Unlike the other two variants there is no fallback to "=". If no item in the All
            // listing has the stored text, SelectedItem is left null while Value still holds the
            // source rule's own condition type.
            ConditionTypeDescriptorAttribute ctdaSourceRule = ConditionTypeDescriptorAttribute.GetAttribute(SourceRule.ConditionTypes.SourceQuestionCondition);
            iGDropDownListItem oSourceRuleRelationshipType = new iGDropDownListItem(SourceRule.ConditionTypes.SourceQuestionCondition, ctdaSourceRule.VBDescription);
            row.Cells["Relationship"].DropDownControl.SelectedItem = (iGDropDownListItem)row.Cells["Relationship"].DropDownControl.GetItemByText(oSourceRuleRelationshipType.Text);
            row.Cells["Relationship"].Value = oSourceRuleRelationshipType.Value.ToString();

            #endregion

            // The stored AnswerValue is copied in as a string; the cell is typed string, so no
            // number is parsed here.
            row.Cells["Value"].Value = SourceQuestion.AnswerValue;

            switch (SourceQuestion.Type)
            {
                case SimpleRuleQuestionTypes.WindowQuestion:

                    // The trailing 3 marks a free numeric condition; the rest of the Tag follows
                    // the same layout as the other variants.
                    row.Tag = @"Window\Window QA\" + SourceQuestion.GroupName + @"\" + SourceQuestion.QuestionName;
                    row.Tag += "^" + Convert.ToInt32(BOMLookupColumnTypes.NormalCustom).ToString() +
                               "^" + Convert.ToInt32(SimpleRuleQuestionTypes.WindowQuestion).ToString() +
                               "^" + SourceQuestion.QuestionID +
                               "^" + SourceQuestion.GroupName +
                               "^" + SourceQuestion.QuestionName +
                               "^" + "3";

                    row.Cells["Field"].Value = SourceQuestion.QuestionName;
                    row.Cells["Field"].AuxValue = GetFieldAuxValue("Window", "WindowQA", SourceQuestion.GroupID.ToString(), SourceQuestion.QuestionName);
                    break;

                case SimpleRuleQuestionTypes.WrappingQuestion:

                    row.Tag = @"Wrapping\Wrapping QA\" + SourceQuestion.GroupName + @"\" + SourceQuestion.QuestionName;
                    row.Tag += "^" + Convert.ToInt32(BOMLookupColumnTypes.NormalCustom).ToString() +
                               "^" + Convert.ToInt32(SimpleRuleQuestionTypes.WrappingQuestion).ToString() +
                               "^" + SourceQuestion.QuestionID +
                               "^" + SourceQuestion.GroupName +
                               "^" + SourceQuestion.QuestionName +
                               "^" + "3";

                    row.Cells["Field"].Value = SourceQuestion.QuestionName;
                    row.Cells["Field"].AuxValue = GetFieldAuxValue("Wrapping", "WrappingQA", SourceQuestion.GroupID.ToString(), SourceQuestion.QuestionName);
                    break;

                case SimpleRuleQuestionTypes.Grille:

                    // Grille Tag as in the other variants: no group level in the path, group name
                    // still in its field, trailing 3.
                    row.Tag = @"Window\Grille QA\" + SourceQuestion.QuestionName;
                    row.Tag += "^" + Convert.ToInt32(BOMLookupColumnTypes.NormalCustom).ToString() +
                               "^" + Convert.ToInt32(SimpleRuleQuestionTypes.Grille).ToString() +
                               "^" + SourceQuestion.QuestionID +
                               "^" + SourceQuestion.GroupName +
                               "^" + SourceQuestion.QuestionName +
                               "^" + "3";

                    row.Cells["Field"].Value = SourceQuestion.QuestionName;
                    row.Cells["Field"].AuxValue = GetFieldAuxValue("Window", "GrilleQA", SourceQuestion.QuestionName, "");
                    break;

                case SimpleRuleQuestionTypes.WindowDimension:

                    // Dimension Tag with the shorter field list and the WindowDimension lookup
                    // column type, ending in 3.
                    row.Tag = @"Window\Window Dimensions\" + SourceQuestion.DimensionName;
                    row.Tag += "^" + Convert.ToInt32(BOMLookupColumnTypes.WindowDimension).ToString() +
                               "^" + Convert.ToInt32(SimpleRuleQuestionTypes.WindowDimension).ToString() +
                               "^" + SourceQuestion.DimensionID +
                               "^" + SourceQuestion.DimensionName +
                               "^" + "3";

                    // Field shows the dimension name, and the AuxValue key uses the WindowDA
                    // category with an empty last part.
                    row.Cells["Field"].Value = SourceQuestion.DimensionName;
                    row.Cells["Field"].AuxValue = GetFieldAuxValue("Window", "WindowDA", SourceQuestion.DimensionName, "");
                    break;

                default:
                    throw new ApplicationException("The simple rule question type selected is not currently supported by the rule builder.");
            }

            // The visibility column is filled from the question's CheckVisibility only when the
            // control's flag is set.
            if (m_bSetVisibilityColumnData)
            {
                PopulateVisibilityCondition(SourceQuestion.CheckVisibility, row.Cells[COLKEY_VISIBILITY]);
            }
        }

        #endregion
    }

    #endregion
}
