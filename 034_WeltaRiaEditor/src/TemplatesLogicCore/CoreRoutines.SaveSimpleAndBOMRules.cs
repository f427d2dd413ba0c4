/*
 * Saves rule-builder rules to the database by building SQL text from rule objects. SaveSimpleRule
 * first stores the rule's source and target questions through AddSimpleRuleQuestion, which returns
 * the identity of each inserted question row. It then saves or removes the rule's custom condition
 * types. Finally it fills parallel column and value lists and turns them into either an INSERT
 * with a newly obtained ID or an UPDATE keyed by the existing ID. AddBOMRule builds a BOM_Rules
 * insert the same way and links it to a simple rule through that rule's ID, so that ID must
 * already be set. Every statement runs on the connection held in the current system settings, and
 * optional values that are not set are written as an unquoted SQL NULL.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.SqlClient;
using System.Globalization;
using System.Text;
using System.Windows.Forms;

namespace WeltaRiaEditor.TemplatesLogicCore
{
  /// <summary>
  /// class CoreRoutines:  This class contains all the routines to operate on the Template
  /// and do data operations within the Rule Builder
  /// </summary>
  public partial class CoreRoutines
  {
    #region save routines

    /// <summary>
    /// Saves the simple rule.
    /// </summary>
    /// <param name="SourceRule">The source rule.</param>
    /// <param name="NewID">The new ID.</param>
    /// <returns></returns>
    public static bool SaveSimpleRule(PKScriptGenerator.SimpleRule SourceRule, out string NewID)
    {
      // NewID is filled only in insert mode. When an existing rule is updated, the caller gets
      // back an empty string even if the update succeeds.
      NewID = "";
      // This flag is set only when the rule has no positive ID yet. It later chooses between the
      // INSERT and the UPDATE statement.
      bool modeIsInsert = false;
      // Fields and Values are parallel lists: each column name at index i has its ready-made SQL
      // literal at the same index in Values. The UPDATE loop depends on this pairing.
      List<string> Fields = new List<string>();
      List<string> Values = new List<string>();
      // These stay empty when no question row is created, and they are written as NULL further
      // down.
      string SourceQuestionID = "";
      string TargetQuestionID = "";

      // Question rows are inserted before the rule row because the rule stores their identity
      // values. The target question is skipped when the rule has a positive
      // CustomActionFunctionID, so such a rule gets a NULL TargetQuestionID.
      if (SourceRule.Source != null)
      {
        //add the base source question & get it's id for the simple rule later
        TemplatesLogicCore.CoreRoutines.AddSimpleRuleQuestion(SourceRule.Source, out SourceQuestionID);
      }

      //Only save the target question when we are not saving a custom action rule.
      if (SourceRule.CustomActionFunctionID <= 0 && SourceRule.Target != null)
      {
        //add the base target question & get it's id for the simple rule later
        TemplatesLogicCore.CoreRoutines.AddSimpleRuleQuestion(SourceRule.Target, out TargetQuestionID);
      }

      //if the rule has custom condition types, save them first
      if (SourceRule.ConditionTypes != null)
      {
        // A non-default set is saved first so that its ID is available when ConditionTypesID is
        // written below. A default set is removed and the rule stores NULL for it; the check near
        // the end applies the same IsDefault test.
        if (!SourceRule.ConditionTypes.IsDefault)
        {
          // This must run before ConditionTypes.ID is read for the ConditionTypesID column.
          SourceRule.ConditionTypes.SaveToDatabase(CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString);
        }
        else
        {
          SourceRule.ConditionTypes.RemoveFromDatabase(CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString);
        }
      }

      //determine the ID for this guy...
      Fields.Add("ID");
      // A positive ID means the row already exists and will be updated. Zero or a negative ID
      // switches to insert mode, and the string returned by GetSimpleRuleMaxID is used unquoted as
      // the new row's ID and handed back through NewID.
      if (SourceRule.ID > 0)
      {
        Values.Add(SourceRule.ID.ToString());
      }
      else
      {
        modeIsInsert = true;
        NewID = TemplatesLogicCore.CoreRoutines.GetSimpleRuleMaxID();
        Values.Add(NewID);
      }

      Fields.Add("Type");
      // Convert.ToInt32 on the enum stores its numeric value, not its name.
      Values.Add(Convert.ToInt32(SourceRule.RuleType).ToString());
      Fields.Add("RuleOrder");  
      // The invariant culture forces a period as the decimal separator. For example, 3.5 becomes
      // "3.50"; under a culture that uses a comma, it would become "3,50" and be read as two
      // separate values in the VALUES list.
      Values.Add(((double)SourceRule.RuleOrder).ToString("F2", CultureInfo.InvariantCulture));
      // For optional ID columns, a positive value is written as a bare number and anything else
      // becomes the literal NULL.
      if (SourceRule.SeriesID > 0)
      {
        Fields.Add("SeriesID");
        Values.Add(SourceRule.SeriesID.ToString());
      }
      else
      {
        Fields.Add("SeriesID");
        Values.Add("NULL");
      }

      // For enum-backed columns, the two tests together mean "greater than zero". Zero is treated
      // as unset and, like negative values, is written as NULL; for example, ProductType 0 gives
      // NULL and 4 gives "4".
      if ((int)SourceRule.ProductType >= 0 && SourceRule.ProductType != 0)
      {
        Fields.Add("ProductTypeID");
        Values.Add(Convert.ToInt32(SourceRule.ProductType).ToString());
      }
      else
      {
        Fields.Add("ProductTypeID");
        Values.Add("NULL");
      }

      if ((int)SourceRule.Shape >= 0 && SourceRule.Shape != 0)
      {
        Fields.Add("ShapeID");
        Values.Add(Convert.ToInt32(SourceRule.Shape).ToString());
      }
      else
      {
        Fields.Add("ShapeID");
        Values.Add("NULL");
      }

      if ((int)SourceRule.ShapeGroup >= 0 && SourceRule.ShapeGroup != 0)
      {
        Fields.Add("ShapeGroup");
        Values.Add(Convert.ToInt32(SourceRule.ShapeGroup).ToString());
      }
      else
      {
        Fields.Add("ShapeGroup");
        Values.Add("NULL");
      }

      if ((int)SourceRule.BaseProductType >= 0 && SourceRule.BaseProductType != 0)
      {
        Fields.Add("BaseProductTypeID");
        Values.Add(Convert.ToInt32(SourceRule.BaseProductType).ToString());
      }
      else
      {
        Fields.Add("BaseProductTypeID");
        Values.Add("NULL");
      }

      // Unlike the other enum columns, ProductConfiguration also writes zero as 0; only negative
      // values become NULL.
      if ((int)SourceRule.ProductConfiguration >= 0)
      {
        Fields.Add("ProductConfigurationID");
        Values.Add(Convert.ToInt32(SourceRule.ProductConfiguration).ToString());
      }
      else
      {
        Fields.Add("ProductConfigurationID");
        Values.Add("NULL");
      }

      // This is the scope_identity text returned by AddSimpleRuleQuestion, and it is inserted
      // unquoted as a number.
      if (SourceQuestionID != null && SourceQuestionID.Length > 0)
      {
        Fields.Add("SourceQuestionID");
        Values.Add(SourceQuestionID);
      }
      else
      {
        Fields.Add("SourceQuestionID");
        Values.Add("NULL");
      }

      // The value is empty when no target was supplied or when a custom action function replaced
      // the target question.
      if (TargetQuestionID != null && TargetQuestionID.Length > 0)
      {
        Fields.Add("TargetQuestionID");
        Values.Add(TargetQuestionID);
      }
      else
      {
        Fields.Add("TargetQuestionID");
        Values.Add("NULL");
      }

      // Action follows the same rule: a value of zero or below is stored as NULL.
      if ((int)SourceRule.Action >= 0 && SourceRule.Action != 0)
      {
        Fields.Add("Action");
        Values.Add(Convert.ToInt32(SourceRule.Action).ToString());
      }
      else
      {
        Fields.Add("Action");
        Values.Add("NULL");
      }

      if ((int)SourceRule.TargetProductType >= 0 && SourceRule.TargetProductType != 0)
      {
        Fields.Add("TargetProductTypeID");
        Values.Add(Convert.ToInt32(SourceRule.TargetProductType).ToString());
      }
      else
      {
        Fields.Add("TargetProductTypeID");
        Values.Add("NULL");
      }

      if ((int)SourceRule.TargetShape >= 0 && SourceRule.TargetShape != 0)
      {
        Fields.Add("TargetShapeID");
        Values.Add(Convert.ToInt32(SourceRule.TargetShape).ToString());
      }
      else
      {
        Fields.Add("TargetShapeID");
        Values.Add("NULL");
      }

      if ((int)SourceRule.WindowLocation >= 0 && SourceRule.WindowLocation != 0)
      {
        Fields.Add("WindowLocation");
        Values.Add(Convert.ToInt32(SourceRule.WindowLocation).ToString());
      }
      else
      {
        Fields.Add("WindowLocation");
        Values.Add("NULL");
      }

      if ((int)SourceRule.CustomSizing >= 0 && SourceRule.CustomSizing != 0)
      {
        Fields.Add("CustomSizing");
        Values.Add(Convert.ToInt32(SourceRule.CustomSizing).ToString());
      }
      else
      {
        Fields.Add("CustomSizing");
        Values.Add("NULL");
      }

      // A custom condition function is referenced only by a positive ID; zero or below stores
      // NULL.
      if (SourceRule.CustomConditionFunctionID > 0)
      {
        Fields.Add("CustomConditionFunctionID");
        Values.Add(SourceRule.CustomConditionFunctionID.ToString());
      }
      else
      {
        Fields.Add("CustomConditionFunctionID");
        Values.Add("NULL");
      }

      // SubUnitType follows the same positive-only rule as the other enum columns.
      if ((int)SourceRule.SubUnitType >= 0 && SourceRule.SubUnitType != 0)
      {
        Fields.Add("SubUnitTypeID");
        Values.Add(Convert.ToInt32(SourceRule.SubUnitType).ToString());
      }
      else
      {
        Fields.Add("SubUnitTypeID");
        Values.Add("NULL");
      }

      // Text columns are passed through GetSQLSafeString and wrapped in single quotes. Both null
      // and "" become NULL, so an empty name is never stored as ''.
      if (SourceRule.SubUnitName != null && SourceRule.SubUnitName.Length > 0)
      {
        Fields.Add("SubUnitName");
        Values.Add("'" + TemplatesLogicCore.CoreRoutines.GetSQLSafeString(SourceRule.SubUnitName) + "'");
      }
      else
      {
        Fields.Add("SubUnitName");
        Values.Add("NULL");
      }

      // When this value is positive, the target question was not saved above, so the rule carries
      // an action function instead of a target question.
      if (SourceRule.CustomActionFunctionID > 0)
      {
        Fields.Add("CustomActionFunctionID");
        Values.Add(SourceRule.CustomActionFunctionID.ToString());
      }
      else
      {
        Fields.Add("CustomActionFunctionID");
        Values.Add("NULL");
      }

      // Description follows the same text rule as SubUnitName: it is quoted when non-empty and
      // NULL otherwise.
      if (SourceRule.Description != null && SourceRule.Description.Length > 0)
      {
        Fields.Add("Description");
        Values.Add("'" + TemplatesLogicCore.CoreRoutines.GetSQLSafeString(SourceRule.Description) + "'");
      }
      else
      {
        Fields.Add("Description");
        Values.Add("NULL");
      }

      //set the simple rule's custom condition types ID
      if (SourceRule.ConditionTypes != null && !(SourceRule.ConditionTypes.IsDefault))
      {
        Fields.Add("ConditionTypesID");
        Values.Add(Convert.ToInt32(SourceRule.ConditionTypes.ID).ToString());
      }
      else
      {
        Fields.Add("ConditionTypesID");
        Values.Add("NULL");
      }

      //mark that this record was inserted/updated via the Editor
      Fields.Add("EditorCreated");
      // Every row this method inserts or updates is flagged with EditorCreated = 1.
      Values.Add("1");

      // If the two lists ever held different numbers of entries, columns would be paired with the
      // wrong values, so the method returns false without running any SQL.
      if (Fields.Count != Values.Count)
      {
        return false;
      }

      if (modeIsInsert)
      {
        //do the insert
        string strInsert = "";
        // This produces, for example, INSERT INTO SimpleRules (ID, Type, RuleOrder, ...) VALUES
        // (12, 1, 3.50, ...), with column order matching the order of the Add calls above.
        strInsert += "INSERT INTO SimpleRules ";
        strInsert += "(" + string.Join(", ", Fields.ToArray()) + ")";
        strInsert += " VALUES ";
        strInsert += "(" + string.Join(", ", Values.ToArray()) + ")";

        // Success is judged only by the number of affected rows; a count of zero falls through to
        // the false at the end.
        if (TemplatesLogicCore.CoreRoutines.SqlRoutines.ExecuteSQLNonQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, strInsert) > 0)
        {
          return true;
        }
      }
      else
      {
        //update existing
        string strUpdate = "";
        strUpdate += "UPDATE SimpleRules SET ";
        // Fields[i] is paired with Values[i], giving, for example, UPDATE SimpleRules SET ID = 7,
        // Type = 2, ... WHERE ID = 7. The ID column is set to its own current value.
        for (int i = 0; i < Fields.Count; i++)
        {
          if (i > 0)
          {
            strUpdate += ", ";
          }
          strUpdate += Fields[i] + " = " + Values[i];
        }

        // If no row has this ID, no rows are affected and the method returns false.
        strUpdate += " WHERE ID = " + SourceRule.ID;
        if (TemplatesLogicCore.CoreRoutines.SqlRoutines.ExecuteSQLNonQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, strUpdate) > 0)
        {
          return true;
        }
      }

      // Reached when the INSERT or UPDATE affects no rows.
      return false;
    }


    #endregion

    #region Save Children Rules


    /// <summary>
    /// Adds the simple rule question.
    /// </summary>
    /// <param name="SourceRuleQuestion">The source rule question.</param>
    /// <param name="NewID">The new ID.</param>
    /// <returns></returns>
    public static bool AddSimpleRuleQuestion(PKScriptGenerator.SimpleRuleQuestion SourceRuleQuestion, out string NewID)
    {
      // NewID stays empty for any question type that the switch does not handle, and in that case
      // the method returns false.
      NewID = "";
      string GroupQueryResult;
      StringBuilder sb = new StringBuilder();

      // The schema value is read once per call. The VisibilityCondition column and its value are
      // added only when this value is at least 38; below that, both are left out.
      WeltaRia.DBSchemaVersions DBSchema = PKScriptGenerator.DataAccess.DBSchema(CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString);

      // The question type decides which columns identify the question. Each INSERT is followed in
      // the same batch by SELECT scope_identity(), so the query returns the identity of the row it
      // just created.
      switch (SourceRuleQuestion.Type)
      {
        case PKScriptGenerator.SimpleRuleQuestionTypes.WindowQuestion:
          // A non-empty QuestionID stores both the question and its group, with the group read
          // from Questions. An empty QuestionID makes the rule refer to a whole group, and only
          // QuestionGroupID is stored.
          if (SourceRuleQuestion.QuestionID != Guid.Empty)
          {
            //get its respective group first.
            GroupQueryResult = TemplatesLogicCore.CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, "SELECT GroupID FROM Questions WHERE QuestionID = '" + SourceRuleQuestion.QuestionID + "'").Tables[0].Rows[0]["GroupID"].ToString();
            // FreeText and FreeNumeric conditions store the typed answer in AnswerValue. Every
            // other condition type stores the chosen answer's AnswerName in AnswerBackendName. If
            // the group lookup above found no row, Rows[0] has already thrown and nothing is
            // inserted.
            switch (SourceRuleQuestion.QuestionConditionType)
            {
              case PKScriptGenerator.QuestionConditionTypes.FreeText:
              case PKScriptGenerator.QuestionConditionTypes.FreeNumeric:
                sb.Append("INSERT INTO SimpleRuleQuestions (QuestionGroupID, QuestionID, AnswerValue, QuestionConditionType");
                if ((int)DBSchema >= 38)
                {
                  sb.Append(", VisibilityCondition");
                }
                // With a schema value of 38 or more and CheckVisibility set, the statement reads:
                // INSERT INTO SimpleRuleQuestions (QuestionGroupID, QuestionID, AnswerValue,
                // QuestionConditionType, VisibilityCondition) VALUES
                // ('group','question','answer',type,1).
                sb.Append(") VALUES ('" + GroupQueryResult + "','" + SourceRuleQuestion.QuestionID + "','" + TemplatesLogicCore.CoreRoutines.GetSQLSafeString(SourceRuleQuestion.AnswerValue) + "'," + (int)SourceRuleQuestion.QuestionConditionType + "");
                if ((int)DBSchema >= 38)
                {
                  sb.Append("," + (SourceRuleQuestion.CheckVisibility ? 1 : 0) + "");
                }
                // No separator is needed before SELECT: SQL Server runs both statements as one
                // batch, and scope_identity returns the identity created by the INSERT in the same
                // scope.
                sb.Append(")SELECT scope_identity() as NewID");
                NewID = TemplatesLogicCore.CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, sb.ToString()).Tables[0].Rows[0]["NewID"].ToString();
                break;
              default:
                // This mirrors the free-answer branch, but the column is AnswerBackendName and the
                // value is AnswerName.
                sb.Append("INSERT INTO SimpleRuleQuestions (QuestionGroupID, QuestionID, AnswerBackendName, QuestionConditionType");
                if ((int)DBSchema >= 38)
                {
                  sb.Append(", VisibilityCondition");
                }
                sb.Append(") VALUES ('" + GroupQueryResult + "','" + SourceRuleQuestion.QuestionID.ToString() + "','" + TemplatesLogicCore.CoreRoutines.GetSQLSafeString(SourceRuleQuestion.AnswerName) + "'," + (int)SourceRuleQuestion.QuestionConditionType + "");
                if ((int)DBSchema >= 38)
                {
                  sb.Append("," + (SourceRuleQuestion.CheckVisibility ? 1 : 0) + "");
                }
                sb.Append(")SELECT scope_identity() as NewID");
                NewID = TemplatesLogicCore.CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, sb.ToString()).Tables[0].Rows[0]["NewID"].ToString();
                break;

            }

          }
          else
          {
            //return the ID.
            //get the question's group 1st
            GroupQueryResult = TemplatesLogicCore.CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, "SELECT GroupID FROM QuestionGroups WHERE GroupID = '" + SourceRuleQuestion.GroupID + "'").Tables[0].Rows[0]["GroupID"].ToString();
            // The lookup just before this line returns the same GroupID it was given, so it only
            // confirms that the group exists; a missing group makes Rows[0] throw before this
            // insert runs.
            NewID = TemplatesLogicCore.CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, "INSERT INTO SimpleRuleQuestions (QuestionGroupID) VALUES ('" + GroupQueryResult + "') SELECT scope_identity() as NewID").Tables[0].Rows[0]["NewID"].ToString();
          }
          break;
        // Wrapping questions follow the same shape as window questions but use the
        // WrappingQuestions and WrappingQuestionGroups tables and the Wrapping-prefixed columns.
        case PKScriptGenerator.SimpleRuleQuestionTypes.WrappingQuestion:
          if (SourceRuleQuestion.QuestionID != Guid.Empty)
          {
            //get its respective group first.
            GroupQueryResult = TemplatesLogicCore.CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, "SELECT GroupID FROM WrappingQuestions WHERE QuestionID = '" + SourceRuleQuestion.QuestionID + "'").Tables[0].Rows[0]["GroupID"].ToString();
            switch (SourceRuleQuestion.QuestionConditionType)
            {
              case PKScriptGenerator.QuestionConditionTypes.FreeText:
              case PKScriptGenerator.QuestionConditionTypes.FreeNumeric:

                sb.Append("INSERT INTO SimpleRuleQuestions (WrappingQuestionGroupID, WrappingQuestionID, AnswerValue, QuestionConditionType");
                if ((int)DBSchema >= 38)
                {
                  sb.Append(", VisibilityCondition");
                }
                sb.Append(") VALUES ('" + GroupQueryResult + "','" + SourceRuleQuestion.QuestionID.ToString() + "','" + TemplatesLogicCore.CoreRoutines.GetSQLSafeString(SourceRuleQuestion.AnswerValue) + "'," + (int)SourceRuleQuestion.QuestionConditionType + "");
                if ((int)DBSchema >= 38)
                {
                  sb.Append("," + (SourceRuleQuestion.CheckVisibility ? 1 : 0) + "");
                }
                sb.Append(")SELECT scope_identity() as NewID");
                NewID = TemplatesLogicCore.CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, sb.ToString()).Tables[0].Rows[0]["NewID"].ToString();
                break;
              default:
                sb.Append("INSERT INTO SimpleRuleQuestions (WrappingQuestionGroupID, WrappingQuestionID, AnswerBackendName, QuestionConditionType");
                if ((int)DBSchema >= 38)
                {
                  sb.Append(", VisibilityCondition");
                }
                sb.Append(") VALUES ('" + GroupQueryResult + "','" + SourceRuleQuestion.QuestionID.ToString() + "','" + TemplatesLogicCore.CoreRoutines.GetSQLSafeString(SourceRuleQuestion.AnswerName) + "'," + (int)SourceRuleQuestion.QuestionConditionType + "");
                if ((int)DBSchema >= 38)
                {
                  sb.Append("," + (SourceRuleQuestion.CheckVisibility ? 1 : 0) + "");
                }
                sb.Append(")SELECT scope_identity() as NewID");
                NewID = TemplatesLogicCore.CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, sb.ToString()).Tables[0].Rows[0]["NewID"].ToString();
                break;

            }
          }
          else
          {
            //return the ID.
            //get the question's group 1st
            GroupQueryResult = TemplatesLogicCore.CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, "SELECT GroupID FROM WrappingQuestionGroups WHERE GroupID = '" + SourceRuleQuestion.GroupID + "'").Tables[0].Rows[0]["GroupID"].ToString();
            // This is the group-only case for wrapping questions. Only WrappingQuestionGroupID is
            // stored, after the preceding existence lookup.
            NewID = TemplatesLogicCore.CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, "INSERT INTO SimpleRuleQuestions (WrappingQuestionGroupID) VALUES ('" + GroupQueryResult + "')SELECT scope_identity() as NewID").Tables[0].Rows[0]["NewID"].ToString();
          }
          break;
        // Grille application questions need no group lookup; QuestionID goes straight into
        // GrilleAppQuestionID.
        case PKScriptGenerator.SimpleRuleQuestionTypes.GrilleAppQuestion:
          switch (SourceRuleQuestion.QuestionConditionType)
          {
            case PKScriptGenerator.QuestionConditionTypes.FreeText:
            case PKScriptGenerator.QuestionConditionTypes.FreeNumeric:
              sb.Append("INSERT INTO SimpleRuleQuestions (GrilleAppQuestionID, AnswerValue, QuestionConditionType");
              if ((int)DBSchema >= 38)
              {
                sb.Append(", VisibilityCondition");
              }
              sb.Append(") VALUES ('" + SourceRuleQuestion.QuestionID.ToString() + "','" + TemplatesLogicCore.CoreRoutines.GetSQLSafeString(SourceRuleQuestion.AnswerValue) + "'," + (int)SourceRuleQuestion.QuestionConditionType + "");
              if ((int)DBSchema >= 38)
              {
                sb.Append("," + (SourceRuleQuestion.CheckVisibility ? 1 : 0) + "");
              }
              sb.Append(")SELECT scope_identity() as NewID");
              NewID = TemplatesLogicCore.CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, sb.ToString()).Tables[0].Rows[0]["NewID"].ToString();
              break;
            default:
              sb.Append("INSERT INTO SimpleRuleQuestions (GrilleAppQuestionID, AnswerBackendName, QuestionConditionType");
              if ((int)DBSchema >= 38)
              {
                sb.Append(", VisibilityCondition");
              }
              sb.Append(") VALUES ('" + SourceRuleQuestion.QuestionID.ToString() + "','" + TemplatesLogicCore.CoreRoutines.GetSQLSafeString(SourceRuleQuestion.AnswerName) + "'," + (int)SourceRuleQuestion.QuestionConditionType + "");
              if ((int)DBSchema >= 38)
              {
                sb.Append("," + (SourceRuleQuestion.CheckVisibility ? 1 : 0) + "");
              }
              sb.Append(")SELECT scope_identity() as NewID");
              NewID = TemplatesLogicCore.CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, sb.ToString()).Tables[0].Rows[0]["NewID"].ToString();
              break;

          }

          break;
        // For this type, AnswerValue carries the grille application identifier, which is stored as
        // quoted text in GrilleAppID. No condition type or visibility columns are written.
        case PKScriptGenerator.SimpleRuleQuestionTypes.Grille_InputValue:
          NewID = TemplatesLogicCore.CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, "INSERT INTO SimpleRuleQuestions (GrilleAppID) VALUES ('" + TemplatesLogicCore.CoreRoutines.GetSQLSafeString(SourceRuleQuestion.AnswerValue) + "')SELECT scope_identity() as NewID").Tables[0].Rows[0]["NewID"].ToString();
          break;
        // Same pattern as the input-value case, storing AnswerValue in GrillePatternID.
        case PKScriptGenerator.SimpleRuleQuestionTypes.GrillePattern:
          NewID = TemplatesLogicCore.CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, "INSERT INTO SimpleRuleQuestions (GrillePatternID) VALUES ('" + TemplatesLogicCore.CoreRoutines.GetSQLSafeString(SourceRuleQuestion.AnswerValue) + "')SELECT scope_identity() as NewID").Tables[0].Rows[0]["NewID"].ToString();
          break;
        // Dimension questions are identified by DimensionID rather than QuestionID; the answer and
        // visibility columns follow the same rules as the other branches.
        case PKScriptGenerator.SimpleRuleQuestionTypes.WindowDimension:
          switch (SourceRuleQuestion.QuestionConditionType)
          {
            case PKScriptGenerator.QuestionConditionTypes.FreeText:
            case PKScriptGenerator.QuestionConditionTypes.FreeNumeric:

              sb.Append("INSERT INTO SimpleRuleQuestions (DimensionID, AnswerValue, QuestionConditionType");
              if ((int)DBSchema >= 38)
              {
                sb.Append(", VisibilityCondition");
              }
              sb.Append(") VALUES ('" + SourceRuleQuestion.DimensionID.ToString() + "','" + TemplatesLogicCore.CoreRoutines.GetSQLSafeString(SourceRuleQuestion.AnswerValue) + "'," + (int)SourceRuleQuestion.QuestionConditionType + "");
              if ((int)DBSchema >= 38)
              {
                sb.Append("," + (SourceRuleQuestion.CheckVisibility ? 1 : 0) + "");
              }
              sb.Append(")SELECT scope_identity() as NewID");
              NewID = TemplatesLogicCore.CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, sb.ToString()).Tables[0].Rows[0]["NewID"].ToString();
              break;
            default:
              sb.Append("INSERT INTO SimpleRuleQuestions (DimensionID, AnswerBackendName, QuestionConditionType");
              if ((int)DBSchema >= 38)
              {
                sb.Append(", VisibilityCondition");
              }
              sb.Append(") VALUES ('" + SourceRuleQuestion.DimensionID.ToString() + "','" + TemplatesLogicCore.CoreRoutines.GetSQLSafeString(SourceRuleQuestion.AnswerName) + "'," + (int)SourceRuleQuestion.QuestionConditionType + "");
              if ((int)DBSchema >= 38)
              {
                sb.Append("," + (SourceRuleQuestion.CheckVisibility ? 1 : 0) + "");
              }
              sb.Append(")SELECT scope_identity() as NewID");
              NewID = TemplatesLogicCore.CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, sb.ToString()).Tables[0].Rows[0]["NewID"].ToString();
              break;

          }
          break;
      }//switch

      // If scope_identity comes back as a database null, its ToString gives "". That case, and any
      // unhandled type, therefore returns false.
      if (NewID != null && NewID.Length > 0)
      {
        return true;
      }
      return false;
    }


    #endregion

    #region BOM Rule Routines

    /// <summary>
    /// Adds the BOM rule.
    /// </summary>
    /// <param name="SourceRule">The source rule.</param>
    /// <param name="NewID">The new ID.</param>
    /// <returns></returns>
    public static bool AddBOMRule(PKScriptGenerator.BOMRule SourceRule, out string NewID)
    {
      // This initial value is replaced right away. The method only inserts and has no update path.
      NewID = "";
      List<string> Fields = new List<string>();
      List<string> Values = new List<string>();

      Fields.Add("br_ID");
      // The value from GetBOMRuleMaxID is used as br_ID and also returned to the caller through
      // NewID.
      NewID = TemplatesLogicCore.CoreRoutines.GetBOMRuleMaxID();
      Values.Add(NewID);

      Fields.Add("br_SimpleRuleID");
      // The ID is read through the SimpleRule view of the object and links this row to the
      // SimpleRules row with that ID.
      Values.Add(((PKScriptGenerator.SimpleRule)SourceRule).ID.ToString());

      // Each target reference is written only when positive; zero or below is stored as NULL.
      if (SourceRule.TargetBaseUnitID > 0)
      {
        Fields.Add("br_TargetShortDescID");
        Values.Add(SourceRule.TargetBaseUnitID.ToString());
      }
      else
      {
        Fields.Add("br_TargetShortDescID");
        Values.Add("NULL");
      }

      if (SourceRule.TargetAssemblyID > 0)
      {
        Fields.Add("br_TargetAssemblyID");
        Values.Add(SourceRule.TargetAssemblyID.ToString());
      }
      else
      {
        Fields.Add("br_TargetAssemblyID");
        Values.Add("NULL");
      }

      if (SourceRule.TargetAssmInstrID > 0)
      {
        Fields.Add("br_TargetAssmInstrID");
        Values.Add(SourceRule.TargetAssmInstrID.ToString());
      }
      else
      {
        Fields.Add("br_TargetAssmInstrID");
        Values.Add("NULL");
      }

      if (SourceRule.TargetPartID > 0)
      {
        Fields.Add("br_TargetPartID");
        Values.Add(SourceRule.TargetPartID.ToString());
      }
      else
      {
        Fields.Add("br_TargetPartID");
        Values.Add("NULL");
      }

      if (SourceRule.TargetPartInstrID > 0)
      {
        Fields.Add("br_TargetPartInstrID");
        Values.Add(SourceRule.TargetPartInstrID.ToString());
      }
      else
      {
        Fields.Add("br_TargetPartInstrID");
        Values.Add("NULL");
      }

      if (SourceRule.TargetRoutingCodeID > 0)
      {
        Fields.Add("br_TargetRoutingCodeID");
        Values.Add(SourceRule.TargetRoutingCodeID.ToString());
      }
      else
      {
        Fields.Add("br_TargetRoutingCodeID");
        Values.Add("NULL");
      }

      // The custom value function follows the same positive-only rule as the target references.
      if (SourceRule.CustomValueFunctionID > 0)
      {
        Fields.Add("br_CustomValueFunctionID");
        Values.Add(SourceRule.CustomValueFunctionID.ToString());
      }
      else
      {
        Fields.Add("br_CustomValueFunctionID");
        Values.Add("NULL");
      }

      // The standard value is treated as text: it is quoted after GetSQLSafeString when non-empty
      // and stored as NULL otherwise.
      if (SourceRule.StandardValue != null && SourceRule.StandardValue.Length > 0)
      {
        Fields.Add("br_Value");
        Values.Add("'" + TemplatesLogicCore.CoreRoutines.GetSQLSafeString(SourceRule.StandardValue) + "'");
      }
      else
      {
        Fields.Add("br_Value");
        Values.Add("NULL");
      }

      // The virtual function ID follows the same positive-only rule.
      if (SourceRule.VirtualFunctionID > 0)
      {
        Fields.Add("br_VirtualFunctionID");
        Values.Add(SourceRule.VirtualFunctionID.ToString());
      }
      else
      {
        Fields.Add("br_VirtualFunctionID");
        Values.Add("NULL");
      }

      // The argument array is joined with "::" into one quoted string; for example, {"A","B"} is
      // stored as 'A::B'. A null or empty array stores NULL.
      if (SourceRule.VirtualFunctionArgs != null && SourceRule.VirtualFunctionArgs.Length > 0)
      {
        Fields.Add("br_VirtualFunctionArgs");
        Values.Add("'" + TemplatesLogicCore.CoreRoutines.GetSQLSafeString(String.Join("::", SourceRule.VirtualFunctionArgs)) + "'");
      }
      else
      {
        Fields.Add("br_VirtualFunctionArgs");
        Values.Add("NULL");
      }

      // Unlike the enum columns of simple rules, any non-zero RoundingDirection, including a
      // negative one, is written; only 0 becomes NULL.
      if (SourceRule.RoundingDirection != 0)
      {
        Fields.Add("br_RoundingDirection");
        Values.Add(Convert.ToInt32(SourceRule.RoundingDirection).ToString());
      }
      else
      {
        Fields.Add("br_RoundingDirection");
        Values.Add("NULL");
      }

      // The invariant culture makes any decimal part use a period, so the number remains a single
      // SQL literal.
      if (SourceRule.RoundingPrecision > 0)
      {
        Fields.Add("br_RoundingPrecision");
        Values.Add(SourceRule.RoundingPrecision.ToString(CultureInfo.InvariantCulture));
      }
      else
      {
        Fields.Add("br_RoundingPrecision");
        Values.Add("NULL");
      }

      // The lookup table follows the same positive-only rule as the other references.
      if (SourceRule.LookupTableID > 0)
      {
        Fields.Add("br_LookupTableID");
        Values.Add(SourceRule.LookupTableID.ToString());
      }
      else
      {
        Fields.Add("br_LookupTableID");
        Values.Add("NULL");
      }

      // These three condition columns have no NULL branch and are read from ConditionTypes, so
      // ConditionTypes must be non-null here or a NullReferenceException is thrown before any SQL
      // runs.
      Fields.Add("br_TargetAssemblyCondition");
      Values.Add(Convert.ToInt32(((PKScriptGenerator.SimpleRule)SourceRule).ConditionTypes.TargetAssemblyCondition).ToString());

      Fields.Add("br_TargetShortDescCondition");
      Values.Add(Convert.ToInt32(((PKScriptGenerator.SimpleRule)SourceRule).ConditionTypes.TargetBaseUnitCondition).ToString());

      Fields.Add("br_TargetPartCondition");
      Values.Add(Convert.ToInt32(((PKScriptGenerator.SimpleRule)SourceRule).ConditionTypes.TargetPartCondition).ToString());

      //do the insert
      string strInsert = "";
      // The statement is built the same way as the simple-rule insert, with columns in the order
      // they were added above.
      strInsert += "INSERT INTO BOM_Rules ";
      strInsert += "(" + string.Join(", ", Fields.ToArray()) + ")";
      strInsert += " VALUES ";
      strInsert += "(" + string.Join(", ", Values.ToArray()) + ")";

      // True is returned only when the insert affects at least one row; otherwise the method falls
      // through to false.
      if (TemplatesLogicCore.CoreRoutines.SqlRoutines.ExecuteSQLNonQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, strInsert) > 0)
      {
        return true;
      }

      return false;
    }

    #endregion

  }
}
