/*
 * Writes BOM configuration objects to a SQL database by building SQL text and running it through
 * the class's ExecuteSQLQuery, ExecuteSQLNonQuery and ExecuteSQLScalar helpers, using the
 * connection string in oSettings. SaveBOMRule stores a whole rule tree in order: the nested
 * AndedRules first, then a SimpleRuleQuestions row for the rule's source, then the SimpleRules row
 * (inserted or updated), and last a new BOM_Rules row for the target. The Add methods each insert
 * one row into a table whose name comes from oSettings. Most of them return true when at least one
 * row was affected, while AddValueRule passes back a scalar result through a ref parameter. String
 * values are quoted with embedded single quotes doubled, either inline or through
 * HelperRoutines.MakeStringSQLSafe, and optional values that are unset become SQL NULL or are left
 * out of the column list.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Globalization;

using WeltaRia;
using WeltaRiaEditor;
using WeltaRiaEditor.PKScriptGenerator;

namespace ZALDETIA.BOMGenerator.Logic
{
    public partial class AdvancedHelperClass
    {
        #region BOM

        #region BOM Rules
        /// <summary>
        /// Saves Rule and, by recursion, every rule in its AndedRules, so each nested rule is
        /// stored and has its ID assigned before the outer rule is written. An ID of -1 marks a new
        /// rule: it gets the next SimpleRules ID, and that ID is written back to Rule.ID. Any other
        /// ID is treated as an existing row that is updated in place, and its question and
        /// BOM_Rules rows are rebuilt.
        /// </summary>
        public void SaveBOMRule(BOMRule Rule)
        {
            // Holds the results of the two MAX(...) lookups that produce the next SimpleRules ID
            // and the next BOM_Rules ID.
            DataSet rst;

            //Save each of the contained rules first
            if (Rule.AndedRules != null)
                foreach (BOMRule rule in Rule.AndedRules)
                    SaveBOMRule(rule);

            //Save the Rule
            string ruleID = string.Empty;
            // The literal text "null" is concatenated unquoted into the SQL, so the
            // SourceQuestionID column becomes NULL when the rule has no source or the source type
            // matches no case below.
            string sourceQuestionID = "null";

            // For an existing rule, one batch deletes its old source and target question rows and
            // its BOM_Rules rows. The SimpleRules row itself is kept and updated further down, and
            // a new BOM_Rules row is inserted at the end, so a save replaces the earlier data
            // instead of adding to it.
            if (Rule.ID != -1)
            {
                //Delete existing source/target question IDs
                this.ExecuteSQLNonQuery(
                    this.oSettings.ConnectionString,
                    "DELETE FROM SimpleRuleQuestions WHERE ID = (SELECT SourceQuestionID FROM SimpleRules WHERE ID = " + Rule.ID.ToString() + ") " +
                    "DELETE FROM SimpleRuleQuestions WHERE ID = (SELECT TargetQuestionID FROM SimpleRules WHERE ID = " + Rule.ID.ToString() + ") " +
                    "DELETE FROM BOM_Rules WHERE br_SimpleRuleID = " + Rule.ID.ToString());
            }

            if (Rule.Source != null)
            {
                // Each case inserts one SimpleRuleQuestions row and appends SELECT
                // scope_identity() to the same batch, so the returned NewID is the identity of
                // that insert. That ID is then stored in SimpleRules.SourceQuestionID.
                switch (Rule.Source.Type)
                {
                    case SimpleRuleQuestionTypes.ParameterQuestionType:
                        // The question's GroupID is read from Questions first. Rows[0] throws if
                        // no row matches the QuestionID, and in that case nothing is inserted for
                        // the source.
                        string sourceQuestionGroupID = this.ExecuteSQLQuery(
                            this.oSettings.ConnectionString,
                            "SELECT GroupID FROM Questions WHERE QuestionID = '" + (Convert.ToString(Rule.Source.QuestionID) ?? string.Empty).Replace("'", "''") + "'").Tables[0].Rows[0]["GroupID"].ToString();
                        sourceQuestionID = this.ExecuteSQLQuery(
                            this.oSettings.ConnectionString,
                            "INSERT INTO SimpleRuleQuestions " +
                            "(" +
                            "QuestionGroupID" +
                            ", QuestionID" +
                            ", AnswerBackendName" +
                            ") " +
                            "VALUES (" +
                            "'" + sourceQuestionGroupID.Replace("'", "''") + "'" +
                            ",'" + (Convert.ToString(Rule.Source.QuestionID) ?? string.Empty).Replace("'", "''") + "'" +
                            ",'" + (Rule.Source.AnswerName ?? string.Empty).Replace("'", "''") + "'" +
                            ") SELECT scope_identity() as NewID").Tables[0].Rows[0]["NewID"].ToString();
                        break;
                    // Same pattern as the parameter case, but the group is looked up in
                    // WrappingQuestions and the row is written to the wrapping-question columns.
                    case SimpleRuleQuestionTypes.WrappingParameterQuestionType:
                        string wrappingQuestionGroupID = this.ExecuteSQLQuery(
                            this.oSettings.ConnectionString,
                            "SELECT GroupID FROM WrappingQuestions WHERE QuestionID = '" + (Convert.ToString(Rule.Source.QuestionID) ?? string.Empty).Replace("'", "''") + "'").Tables[0].Rows[0]["GroupID"].ToString();
                        sourceQuestionID = this.ExecuteSQLQuery(
                            this.oSettings.ConnectionString,
                            "INSERT INTO SimpleRuleQuestions " +
                            "(" +
                            "WrappingQuestionGroupID" +
                            ", WrappingQuestionID" +
                            ", AnswerBackendName" +
                            ") " +
                            "VALUES (" +
                            "'" + wrappingQuestionGroupID.Replace("'", "''") + "'" +
                            ",'" + (Convert.ToString(Rule.Source.QuestionID) ?? string.Empty).Replace("'", "''") + "'" +
                            ",'" + (Rule.Source.AnswerName ?? string.Empty).Replace("'", "''") + "'" +
                            ")" +
                            "SELECT scope_identity() as NewID").Tables[0].Rows[0]["NewID"].ToString();
                        break;
                    // A grille application question needs no group lookup. Only the question ID
                    // and the answer name are stored.
                    case SimpleRuleQuestionTypes.GrilleApplicationQuestionType:
                        sourceQuestionID = this.ExecuteSQLQuery(
                            this.oSettings.ConnectionString,
                            "INSERT INTO SimpleRuleQuestions " +
                            "(" +
                            "GrilleAppQuestionID" +
                            ", AnswerBackendName" +
                            ") " +
                            "VALUES (" +
                            "'" + (Convert.ToString(Rule.Source.QuestionID) ?? string.Empty).Replace("'", "''") + "'" +
                            ",'" + (Rule.Source.AnswerName ?? string.Empty).Replace("'", "''") + "'" +
                            ")" +
                            "SELECT scope_identity() as NewID").Tables[0].Rows[0]["NewID"].ToString();
                        break;
                    // The source is identified by AnswerValue converted to an integer and written
                    // unquoted as the GrilleAppID. No question or answer name is stored.
                    case SimpleRuleQuestionTypes.GrilleApplicationType:
                        sourceQuestionID = this.ExecuteSQLQuery(
                            this.oSettings.ConnectionString,
                            "INSERT INTO SimpleRuleQuestions " +
                            "(" +
                            "GrilleAppID" +
                            ") " +
                            "VALUES (" +
                            "" + Convert.ToInt32(Rule.Source.AnswerValue).ToString() + "" +
                            ")" +
                            "SELECT scope_identity() as NewID").Tables[0].Rows[0]["NewID"].ToString();
                        break;
                    // Same as the grille application case, with AnswerValue stored as the
                    // GrillePatternID.
                    case SimpleRuleQuestionTypes.GrillePatternType:
                        sourceQuestionID = this.ExecuteSQLQuery(
                            this.oSettings.ConnectionString,
                            "INSERT INTO SimpleRuleQuestions " +
                            "(" +
                            "GrillePatternID" +
                            ") " +
                            "VALUES (" +
                            "" + Convert.ToInt32(Rule.Source.AnswerValue).ToString() + "" +
                            ")" +
                            "SELECT scope_identity() as NewID").Tables[0].Rows[0]["NewID"].ToString();
                        break;
                }
            }


            // Each filter column starts as the unquoted text "null". It is replaced only when the
            // rule holds a value other than the "not set" value for that field, for example
            // SeriesID 0 or ProductType None.
            string seriesID = "null";
            string productTypeID = "null";
            string shapeID = "null";
            string baseProductTypeID = "null";
            string productConfigurationID = "null";
            string subUnitTypeID = "null";
            string subUnitName = "null";
            string customConditionFunctionID = "null";

            // A SeriesID of 0 means no series filter. For example, SeriesID 12 is written as 12,
            // and SeriesID 0 is written as NULL.
            if (Rule.SeriesID != 0)
            {
                seriesID = Convert.ToInt32(Rule.SeriesID).ToString();
            }
            // Enum filters are stored as their integer values. The None, NotSpecified and
            // NotApplicable members stand for "no filter" and become NULL.
            if (Rule.ProductType != ProductTypes.None) //ProductTypes.None
            {
                productTypeID = Convert.ToInt32(Rule.ProductType).ToString();
            }
            if (Rule.Shape != WindowTypes.None) //WindowTypes.None
            {
                shapeID = Convert.ToInt32(Rule.Shape).ToString();
            }
            if (Rule.BaseProductType != ProductTypes.None) //ProductTypes.None
            {
                baseProductTypeID = Convert.ToInt32(Rule.BaseProductType).ToString();
            }
            if (Rule.ProductConfiguration != ProductConfigurations.NotSpecified)
            {
                productConfigurationID = Convert.ToInt32(Rule.ProductConfiguration).ToString();
            }
            if (Rule.SubUnitType != SubUnitTypes.NotApplicable)
            {
                subUnitTypeID = Convert.ToInt32(Rule.SubUnitType).ToString();
            }
            // SubUnitName is the only text filter, so it is quoted and escaped. A null name gives
            // NULL, but an empty name is stored as an empty string.
            if (Rule.SubUnitName != null)
            {
                subUnitName = "'" + Rule.SubUnitName.Replace("'", "''") + "'";
            }
            // Zero means no custom condition function.
            if (Rule.CustomConditionFunctionID != 0)
            {
                customConditionFunctionID = Rule.CustomConditionFunctionID.ToString();
            }

            // A new rule takes MAX(ID)+1 as its ID, or 1 when the table is empty. For example,
            // with a highest ID of 41 the new rule gets 42.
            if (Rule.ID == -1)
            {
                rst = this.ExecuteSQLQuery(this.oSettings.ConnectionString, "SELECT MAX(ID) AS MaxID FROM SimpleRules");
                // MAX returns one row even on an empty table, with DBNull in it. That DBNull is
                // the case that selects ID 1.
                if (rst.Tables[0].Rows[0]["MaxID"] != System.DBNull.Value && rst.Tables[0].Rows.Count > 0)
                    ruleID = Convert.ToString(Convert.ToInt32(rst.Tables[0].Rows[0]["MaxID"]) + 1);
                else
                    ruleID = "1";

                // Type and Action are stored as the integer values of their enums, and a null
                // Description is stored as an empty string. The column order here must match the
                // order of the values that follow.
                this.ExecuteSQLNonQuery(this.oSettings.ConnectionString,
                    "INSERT INTO SimpleRules (ID, Type, Action, RuleOrder, SeriesID, ProductTypeID, ShapeID, BaseProductTypeID, ProductConfigurationID, SourceQuestionID, SubUnitTypeID, SubUnitName, Description, CustomConditionFunctionID) VALUES (" +
                    ruleID
                    + "," + Convert.ToInt32(Rule.RuleType)
                    + ", " + Convert.ToInt32(Rule.Action)
                    + "," + Rule.RuleOrder.ToString()
                    + ", " + seriesID
                    + "," + productTypeID
                    + "," + shapeID
                    + "," + baseProductTypeID
                    + "," + productConfigurationID
                    + "," + sourceQuestionID
                    + "," + subUnitTypeID
                    + "," + subUnitName
                    + ",'" + (Rule.Description ?? string.Empty).Replace("'", "''") + "'"
                    + ", " + customConditionFunctionID
                    + ")");

                // The new ID is written back to the rule so callers, and any later save of the
                // same object, treat it as an existing row.
                Rule.ID = Convert.ToInt32(ruleID);
            }
            else
            {
                // The update rewrites every filter, the source question, Action, Description and
                // the custom condition. Type is not part of the SET list, so a rule's type is set
                // only when the rule is first inserted.
                this.ExecuteSQLNonQuery(this.oSettings.ConnectionString, "UPDATE SimpleRules " +
                    "SET RuleOrder = " + Rule.RuleOrder.ToString() +
                    ", SeriesID = " + seriesID +
                    ",ProductTypeID = " + productTypeID +
                    ", ShapeID = " + shapeID +
                    ", BaseProductTypeID = " + baseProductTypeID +
                    ",ProductConfigurationID = " + productConfigurationID +
                    ", SourceQuestionID = " + sourceQuestionID +
                    ",SubUnitTypeID = " + subUnitTypeID +
                    ", SubUnitName = " + subUnitName +
                    ", Action = " + Convert.ToInt32(Rule.Action) +
                    ", Description = '" + (Rule.Description ?? string.Empty).Replace("'", "''") + "'" +
                    ",CustomConditionFunctionID = " + customConditionFunctionID +
                    " WHERE ID = " + Rule.ID.ToString());

                ruleID = Rule.ID.ToString();
            }

            //Target (BOM Rule Data)
            string customValueFunctionID = "null";
            // The target columns also default to unquoted "null" and are filled only when the rule
            // supplies a value.
            string standardValue = "null";
            string virtualFunctionID = "null";
            string virtualFunctionArgList = "null";
            string roundingDirection = "null";
            string roundingPrecision = "null";
            string lookupTableID = "null";

            // Only positive IDs count as set, so zero or a negative value stores NULL.
            if (Rule.CustomValueFunctionID > 0)
            {
                customValueFunctionID = Rule.CustomValueFunctionID.ToString();
            }
            if (Rule.LookupTableID > 0)
            {
                lookupTableID = Rule.LookupTableID.ToString();
            }
            // A non-null StandardValue is quoted and escaped. An empty string is stored as an
            // empty string, not as NULL.
            if (Rule.StandardValue != null)
            {
                standardValue = "'" + Rule.StandardValue.Replace("'", "''") + "'";
            }
            // The argument list is only looked at when a virtual function is set. Without one,
            // both columns stay NULL.
            if (Rule.VirtualFunctionID > 0)
            {
                virtualFunctionID = Rule.VirtualFunctionID.ToString();

                // The arguments are joined with "::" into one quoted string. For example,
                // ["A","B","C"] becomes 'A::B::C'. An empty or null argument array leaves the
                // column NULL.
                if (Rule.VirtualFunctionArgs != null && Rule.VirtualFunctionArgs.Length > 0)
                {
                    virtualFunctionArgList = Rule.VirtualFunctionArgs[0];

                    for (int index1 = 1; index1 < Rule.VirtualFunctionArgs.Length; index1++)
                    {
                        virtualFunctionArgList += "::" + Rule.VirtualFunctionArgs[index1];
                    }

                    virtualFunctionArgList = "'" + virtualFunctionArgList.Replace("'", "''") + "'";
                }
            }
            // Precision is stored only together with a rounding direction. It is formatted with
            // the en-US culture so a fractional value is written with a period whatever the
            // current culture is, for example 0.5 as 0.5 and not 0,5.
            if (Rule.RoundingDirection != RoundingDirections.None) //RoundingDirections.None
            {
                roundingDirection = ((int)Rule.RoundingDirection).ToString();
                roundingPrecision = Rule.RoundingPrecision.ToString(System.Globalization.CultureInfo.CreateSpecificCulture("EN-US"));
            }

            // The next br_ID is MAX(br_ID)+1, or 1 on an empty table. The seriesID variable is
            // reused to hold it, because the series filter value has already been written to
            // SimpleRules above.
            rst = this.ExecuteSQLQuery(this.oSettings.ConnectionString, "SELECT MAX(br_ID) AS MaxID FROM BOM_Rules");
            if (rst.Tables[0].Rows[0]["MaxID"] != System.DBNull.Value && rst.Tables[0].Rows.Count > 0)
                seriesID = Convert.ToString(Convert.ToInt32(rst.Tables[0].Rows[0]["MaxID"]) + 1);
            else
                seriesID = "1";

            // A new BOM_Rules row is inserted on every save and linked to the rule through
            // br_SimpleRuleID. Each target ID of 0 is written as NULL, so only the target kinds
            // the rule actually sets get values.
            this.ExecuteSQLNonQuery(this.oSettings.ConnectionString, "INSERT INTO BOM_Rules " +
                "(br_ID, br_SimpleRuleID, br_TargetShortDescID, br_TargetAssemblyID, br_TargetAssmInstrID, br_TargetPartID, br_TargetPartInstrID, br_TargetRoutingCodeID, br_CustomValueFunctionID, br_Value, br_VirtualFunctionID, br_VirtualFunctionArgs, br_RoundingDirection, br_RoundingPrecision, br_LookupTableID) VALUES (" +
                seriesID + ", " + ruleID + ", " + (Rule.TargetBaseUnitID == 0 ? "NULL" : Rule.TargetBaseUnitID.ToString()) + ", " + (Rule.TargetAssemblyID == 0 ? "NULL" : Rule.TargetAssemblyID.ToString())
                + ", " + (Rule.TargetAssmInstrID == 0 ? "NULL" : Rule.TargetAssmInstrID.ToString()) + ", " + (Rule.TargetPartID == 0 ? "NULL" : Rule.TargetPartID.ToString()) + ", " + (Rule.TargetPartInstrID == 0 ? "NULL" : Rule.TargetPartInstrID.ToString()) + ", " + (Rule.TargetRoutingCodeID == 0 ? "NULL" : Rule.TargetRoutingCodeID.ToString())
                + ", " + customValueFunctionID + ", " + standardValue + ", " + virtualFunctionID + ", " + virtualFunctionArgList + ", " + roundingDirection + ", " + roundingPrecision + ", " + lookupTableID + ")");
        }

        #endregion
        #region BOM Database Table Actions

        #region Rule Assemblies
        /// <summary>
        /// Inserts one assembly type row with its name and enumeration index, and returns true when
        /// the insert affected at least one row.
        /// </summary>
        public bool AddAssemblyType(BOMGenerator.Logic.Other.AssemblyType SourceAssemblyType)
        {
            bool blnSuccess = false;
            int intCount = 0;
            string strAddQuery = "INSERT INTO " + this.oSettings.AssemblyTypeTableName + " ";
            strAddQuery += "(";
            strAddQuery += "at_Name";
            strAddQuery += ", at_EnumerationIndex";
            strAddQuery += ") ";
            strAddQuery += "VALUES (";
            strAddQuery += "'" + HelperRoutines.MakeStringSQLSafe(SourceAssemblyType.Name) + "'";
            // EnumIndex is appended unquoted, as a number.
            strAddQuery += ", " + SourceAssemblyType.EnumIndex;
            strAddQuery += ");";
            // The affected-row count decides the result: 0 gives false.
            intCount += this.ExecuteSQLNonQuery(this.oSettings.ConnectionString, strAddQuery);
            if (intCount > 0)
            {
                blnSuccess = true;
            }
            else
            {
                blnSuccess = false;
            }
            return blnSuccess;
        }
        #endregion

        #region Shared Instructions
        /// <summary>
        /// Inserts one instruction type row with its name and enumeration index. It builds the
        /// query and reports success the same way as AddAssemblyType.
        /// </summary>
        public bool AddInstructionType(BOMGenerator.Logic.Other.InstructionType SourceInstructionType)
        {
            bool blnSuccess = false;
            int intCount = 0;
            string strAddQuery = "INSERT INTO " + this.oSettings.InstructionTypeTableName + " ";
            strAddQuery += "(";
            strAddQuery += "it_Name";
            strAddQuery += ", it_EnumerationIndex";
            strAddQuery += ") ";
            strAddQuery += "VALUES (";
            strAddQuery += "'" + HelperRoutines.MakeStringSQLSafe(SourceInstructionType.Name) + "'";
            strAddQuery += ", " + SourceInstructionType.EnumIndex;
            strAddQuery += ");";
            intCount += this.ExecuteSQLNonQuery(this.oSettings.ConnectionString, strAddQuery);
            if (intCount > 0)
            {
                blnSuccess = true;
            }
            else
            {
                blnSuccess = false;
            }
            return blnSuccess;
        }
        #endregion

        #region Value Rules
        /// <summary>
        /// Adds the source value rule to the database along with its associated action objects and tests.
        /// </summary>
        /// <param name="oSourceValueRule"> BOMGenerator.Logic.DataObjects.ValueObjects.IValueRule: the value rule that should be added</param>
        /// <param name="oScalarReturn">object: the scalar return of the added value rule ID</param>
        /// <returns>boolean</returns>
        public bool AddValueRule(BOMGenerator.Logic.DataObjects.ValueObjects.IValueRule oSourceValueRule, ref object oScalarReturn)
        {
            // blnSuccess is not changed after this line, so the method returns true whenever no
            // exception occurs. The outcome of the insert reaches the caller through
            // oScalarReturn.
            bool blnSuccess = true;
            string strAddQuery = "INSERT INTO " + this.oSettings.ValueRuleTableName + " ";
            strAddQuery += "(";
            strAddQuery += "vr_Name";
            strAddQuery += ", vr_RuleType";
            strAddQuery += ", vr_StandardRule";
            // Which optional columns are added depends on RuleType: vr_Value for standard rules,
            // vr_ConjunctionLogic for compound rules, and three custom-logic columns for custom
            // logic. The VALUES part below must append values for the same types in the same
            // order.
            if (oSourceValueRule.RuleType == DataObjects.ValueObjects.ValueRuleTypes.StandardRule) //StandardValueRule
            {
                strAddQuery += ", vr_Value";
            }
            if (oSourceValueRule.RuleType == DataObjects.ValueObjects.ValueRuleTypes.Compound) //CompoundValueRule
            {
                strAddQuery += ", vr_ConjunctionLogic";
            }
            if (oSourceValueRule.RuleType == BOMGenerator.Logic.DataObjects.ValueObjects.ValueRuleTypes.CustomLogic)
            {
                strAddQuery += ", vr_CustomLogicNotes";
                strAddQuery += ", vr_CustomLogicAdded";
                strAddQuery += ", vr_CustomLogicAddedDate";
            }
            strAddQuery += ") ";
            strAddQuery += "VALUES (";
            strAddQuery += "'" + HelperRoutines.MakeStringSQLSafe(oSourceValueRule.Name) + "'";
            // vr_RuleType holds text. A compound rule is stored under the name of its subtype
            // (SelectCase or IfThenElse), and any other rule under the name of its RuleType enum
            // member.
            if (oSourceValueRule.RuleType == DataObjects.ValueObjects.ValueRuleTypes.Compound) //CompoundValueRule
            {
                if (((BOMGenerator.Logic.DataObjects.ValueObjects.ICompoundValueRule)(oSourceValueRule)).CompoundValueRuleType == DataObjects.ValueObjects.CompoundValueRuleTypes.SelectCase)
                {
                    strAddQuery += ", 'SelectCaseCompoundRule'";
                }
                else if (((BOMGenerator.Logic.DataObjects.ValueObjects.ICompoundValueRule)(oSourceValueRule)).CompoundValueRuleType == BOMGenerator.Logic.DataObjects.ValueObjects.CompoundValueRuleTypes.IfThenElse)
                {
                    strAddQuery += ", 'IfThenElseCompoundRule'";
                }
            }
            else
            {
                // The enum member name is stored. For example, a rule of type
                // ValueRuleTypes.CustomLogic stores 'CustomLogic'.
                strAddQuery += ", '" + HelperRoutines.MakeStringSQLSafe(((BOMGenerator.Logic.DataObjects.ValueObjects.ValueRuleTypes)(oSourceValueRule.RuleType)).ToString()) + "'";
            }
            // The Standard flag is written to vr_StandardRule as 1 or 0.
            if (oSourceValueRule.Standard == true)
            {
                strAddQuery += ", 1";
            }
            else
            {
                strAddQuery += ", 0";
            }
            if (oSourceValueRule.RuleType == BOMGenerator.Logic.DataObjects.ValueObjects.ValueRuleTypes.StandardRule) //StandardValueRule
            {
                // The casts rely on RuleType matching the concrete class. A standard rule must be
                // a StandardValueRule, or the cast throws.
                strAddQuery += ", '" + HelperRoutines.MakeStringSQLSafe(((BOMGenerator.Logic.DataObjects.ValueObjects.StandardValueRule)(oSourceValueRule)).Value) + "'";
            }
            if (oSourceValueRule.RuleType == BOMGenerator.Logic.DataObjects.ValueObjects.ValueRuleTypes.Compound) //CompoundValueRule
            {
                strAddQuery += ", '" + HelperRoutines.MakeStringSQLSafe(((BOMGenerator.Logic.DataObjects.ValueObjects.ICompoundValueRule)(oSourceValueRule)).ConjunctionLogic) + "'";
            }
            if (oSourceValueRule.RuleType == BOMGenerator.Logic.DataObjects.ValueObjects.ValueRuleTypes.CustomLogic)
            {
                // For custom logic rules, the notes, the Added flag as 1 or 0, and the added date
                // are appended in the same order as their columns above.
                strAddQuery += ", '" + HelperRoutines.MakeStringSQLSafe(((BOMGenerator.Logic.DataObjects.ValueObjects.CustomLogicValueRule)(oSourceValueRule)).Notes) + "'";
                if (((BOMGenerator.Logic.DataObjects.ValueObjects.CustomLogicValueRule)(oSourceValueRule)).Added == true)
                {
                    strAddQuery += ", 1";
                }
                else
                {
                    strAddQuery += ", 0";
                }
                // The date is formatted as yyyyMMdd with the invariant culture, independent of the current culture.
                strAddQuery += ", '" + ((BOMGenerator.Logic.DataObjects.ValueObjects.CustomLogicValueRule)(oSourceValueRule)).AddedDate.ToString("yyyyMMdd", CultureInfo.InvariantCulture) + "'";
            }
            strAddQuery += ");";
            // The insert is run by ExecuteSQLScalar together with SELECT scope_identity(), and
            // whatever that call returns is handed back through oScalarReturn.
            oScalarReturn = this.ExecuteSQLScalar(this.oSettings.ConnectionString, strAddQuery, "SELECT scope_identity()");
            return blnSuccess;
        }
        #endregion

        #region Virtual Application Functions
        /// <summary>
        /// Inserts one virtual function row. The parameter string, script and repository version
        /// columns are included only when they have content, so leaving them out lets the table's
        /// defaults apply. The repository flag is always written as 1 or 0.
        /// </summary>
        public bool AddVirtualFunction(BOMGenerator.Logic.DataObjects.VirtualFunctionObjects.VirtualFunction oSourceVirtualFunction)
        {
            bool blnSuccess = false;
            int intCount = 0;
            string strAddQuery = "INSERT INTO " + this.oSettings.VirtualFunctionTableName + " ";
            strAddQuery += "(";
            strAddQuery += "vf_Name";
            strAddQuery += ", vf_FunctionName";
            // The same three conditions are checked again when the values are added, which keeps
            // the column list and the value list in step.
            if (oSourceVirtualFunction.FunctionParameters.Count > 0)
            {
                strAddQuery += ", vf_FunctionParametersString";
            }
            if (oSourceVirtualFunction.Script.Length > 0)
            {
                strAddQuery += ", vf_Script";
            }
            strAddQuery += ", vf_RepositoryFunction";
            if (oSourceVirtualFunction.RepositoryVersion.Length > 0)
            {
                strAddQuery += ", vf_RepositoryVersion";
            }
            strAddQuery += ") ";
            strAddQuery += "VALUES (";
            strAddQuery += "'" + HelperRoutines.MakeStringSQLSafe(oSourceVirtualFunction.Name) + "'";
            strAddQuery += ", '" + HelperRoutines.MakeStringSQLSafe(oSourceVirtualFunction.FunctionName) + "'";
            // Parameters are written as one quoted string. Names are separated by "::", and each
            // name is followed by its standard values, each prefixed with "||". For example, X
            // with values 1 and 2 followed by Y with none gives 'X||1||2::Y'.
            if (oSourceVirtualFunction.FunctionParameters.Count > 0)
            {
                strAddQuery += ", '";
                for (int i = 0; i < oSourceVirtualFunction.FunctionParameters.Count; i++)
                {
                    if (i > 0)
                    {
                        strAddQuery += "::";
                    }
                    strAddQuery += HelperRoutines.MakeStringSQLSafe(oSourceVirtualFunction.FunctionParameters[i].ParameterName);
                    // A parameter with null StandardValues contributes only its name.
                    if (oSourceVirtualFunction.FunctionParameters[i].StandardValues != null)
                    {
                        for (int j = 0; j < oSourceVirtualFunction.FunctionParameters[i].StandardValues.Length; j++)
                        {
                            strAddQuery += "||";
                            strAddQuery += HelperRoutines.MakeStringSQLSafe(oSourceVirtualFunction.FunctionParameters[i].StandardValues[j]);
                        }
                    }
                }
                strAddQuery += "'";
            }
            if (oSourceVirtualFunction.Script.Length > 0)
            {
                strAddQuery += ", '" + HelperRoutines.MakeStringSQLSafe(oSourceVirtualFunction.Script) + "'";
            }
            // RepositoryFunction is always written, because its column is always in the column
            // list.
            if (oSourceVirtualFunction.RepositoryFunction == true)
            {
                strAddQuery += ", 1";
            }
            else
            {
                strAddQuery += ", 0";
            }
            if (oSourceVirtualFunction.RepositoryVersion.Length > 0)
            {
                strAddQuery += ", '" + HelperRoutines.MakeStringSQLSafe(oSourceVirtualFunction.RepositoryVersion) + "'";
            }
            strAddQuery += ");";
            // Success means the insert affected at least one row.
            intCount += this.ExecuteSQLNonQuery(this.oSettings.ConnectionString, strAddQuery);
            if (intCount > 0)
            {
                blnSuccess = true;
            }
            else
            {
                blnSuccess = false;
            }
            return blnSuccess;
        }
        #endregion

        #region Stored Procedures
        /// <summary>
        /// Inserts one stored procedure row with its name and identifier. Description and Script
        /// are added only when not empty, and the column list and value list test the same
        /// conditions so they stay aligned.
        /// </summary>
        public bool AddStoredProcedure(BOMGenerator.Logic.DataObjects.StoredProcedureObjects.StoredProcedure oSourceStoredProcedure)
        {
            bool blnSuccess = false;
            int intCount = 0;
            string strAddQuery = "INSERT INTO " + this.oSettings.StoredProcedureTableName + " ";
            strAddQuery += "(";
            strAddQuery += "sp_Name";
            strAddQuery += ", sp_ProcedureIdentifier";
            if (oSourceStoredProcedure.Description.Length > 0)
            {
                strAddQuery += ", sp_Description";
            }
            if (oSourceStoredProcedure.Script.Length > 0)
            {
                strAddQuery += ", sp_Script";
            }
            strAddQuery += ") ";
            strAddQuery += "VALUES (";
            strAddQuery += "'" + HelperRoutines.MakeStringSQLSafe(oSourceStoredProcedure.Name) + "'";
            strAddQuery += ", '" + HelperRoutines.MakeStringSQLSafe(oSourceStoredProcedure.ProcedureIdentifier) + "'";
            if (oSourceStoredProcedure.Description.Length > 0)
            {
                strAddQuery += ", '" + HelperRoutines.MakeStringSQLSafe(oSourceStoredProcedure.Description) + "'";
            }
            if (oSourceStoredProcedure.Script.Length > 0)
            {
                strAddQuery += ", '" + HelperRoutines.MakeStringSQLSafe(oSourceStoredProcedure.Script) + "'";
            }
            strAddQuery += ");";
            intCount += this.ExecuteSQLNonQuery(this.oSettings.ConnectionString, strAddQuery);
            if (intCount > 0)
            {
                blnSuccess = true;
            }
            else
            {
                blnSuccess = false;
            }
            return blnSuccess;
        }
        #endregion

        #region Simple Rule Relationship
        /// <summary>
        /// Links a base unit to an assembly by their IDs, written unquoted. The parent assembly's
        /// ID is included only when HelperRoutines.ObjectExists reports a parent, and the method
        /// returns true when a row was inserted.
        /// </summary>
        public bool AddShortDescToAssemblyRelationship(BOMGenerator.Logic.BaseObjects.BaseUnit SourceBaseUnit, BOMGenerator.Logic.BaseObjects.Assembly SourceAssembly)
        {
            bool blnSuccess = false;
            int intCount = 0;
            string strAddQuery = "INSERT INTO " + this.oSettings.ShortDescriptionToAssemblyTableName + " ";
            strAddQuery += "(";
            strAddQuery += "sd2asm_ShortDescID";
            strAddQuery += ", sd2asm_AssemblyID";
            // The same ObjectExists check is repeated for the value, so the optional column and
            // its value are added together or not at all.
            if (HelperRoutines.ObjectExists(SourceAssembly.ParentAssembly))
            {
                strAddQuery += ", sd2asm_ParentAssemblyID";
            }
            strAddQuery += ") ";
            strAddQuery += "VALUES (";
            strAddQuery += SourceBaseUnit.ID;
            strAddQuery += ", " + SourceAssembly.ID;
            if (HelperRoutines.ObjectExists(SourceAssembly.ParentAssembly))
            {
                strAddQuery += ", " + SourceAssembly.ParentAssembly.ID;
            }
            strAddQuery += ");";
            intCount += this.ExecuteSQLNonQuery(this.oSettings.ConnectionString, strAddQuery);
            if (intCount > 0)
            {
                blnSuccess = true;
            }
            else
            {
                blnSuccess = false;
            }
            return blnSuccess;
        }

        /// <summary>
        /// Inserts one row linking a base unit, an assembly and an instruction by their IDs. The
        /// method returns true when at least one row was affected.
        /// </summary>
        public bool AddShortDescToAssemblyInstructionRelationship(BOMGenerator.Logic.BaseObjects.BaseUnit SourceBaseUnit, BOMGenerator.Logic.BaseObjects.Assembly SourceAssembly, BOMGenerator.Logic.BaseObjects.Instruction SourceInstruction)
        {
            bool blnSuccess = false;
            int intCount = 0;
            string strAddQuery = "INSERT INTO " + this.oSettings.ShortDescriptionToAssemblyInstructionTableName + " (sd2ai_ShortDescID, sd2ai_AssemblyID, sd2ai_InstructionID) VALUES (" + SourceBaseUnit.ID + ", " + SourceAssembly.ID + ", " + SourceInstruction.ID + ");";
            intCount += this.ExecuteSQLNonQuery(this.oSettings.ConnectionString, strAddQuery);
            if (intCount > 0)
            {
                blnSuccess = true;
            }
            else
            {
                blnSuccess = false;
            }
            return blnSuccess;
        }

        /// <summary>
        /// Inserts one row linking a base unit, an assembly and a part by their IDs. The method
        /// returns true when at least one row was affected.
        /// </summary>
        public bool AddShortDescToAssemblyPartRelationship(BOMGenerator.Logic.BaseObjects.BaseUnit SourceBaseUnit, BOMGenerator.Logic.BaseObjects.Assembly SourceAssembly, BOMGenerator.Logic.BaseObjects.Part SourcePart)
        {
            bool blnSuccess = false;
            int intCount = 0;
            string strAddQuery = "INSERT INTO " + this.oSettings.ShortDescriptionToAssemblyPartTableName + " (sd2ap_ShortDescID, sd2ap_AssemblyID, sd2ap_PartID) VALUES (" + SourceBaseUnit.ID + ", " + SourceAssembly.ID + ", " + SourcePart.ID + ");";
            intCount += this.ExecuteSQLNonQuery(this.oSettings.ConnectionString, strAddQuery);
            if (intCount > 0)
            {
                blnSuccess = true;
            }
            else
            {
                blnSuccess = false;
            }
            return blnSuccess;
        }

        /// <summary>
        /// Inserts one row linking a base unit, an assembly, a part and an instruction into the
        /// part-instruction table named in oSettings. The method returns true when at least one row
        /// was affected.
        /// </summary>
        public bool AddShortDescToAssemblyPartInstructionRelationship(BOMGenerator.Logic.BaseObjects.BaseUnit SourceBaseUnit, BOMGenerator.Logic.BaseObjects.Assembly SourceAssembly, BOMGenerator.Logic.BaseObjects.Part SourcePart, BOMGenerator.Logic.BaseObjects.Instruction SourceInstruction)
        {
            bool blnSuccess = false;
            int intCount = 0;
            string strAddQuery = "INSERT INTO " + this.oSettings.ShortDescriptionToPartInstructionTableName + " (sd2pi_ShortDescID, sd2pi_AssemblyID, sd2pi_PartID, sd2pi_InstructionID) VALUES (" + SourceBaseUnit.ID + ", " + SourceAssembly.ID + ", " + SourcePart.ID + ", " + SourceInstruction.ID + ");";
            intCount += this.ExecuteSQLNonQuery(this.oSettings.ConnectionString, strAddQuery);
            if (intCount > 0)
            {
                blnSuccess = true;
            }
            else
            {
                blnSuccess = false;
            }
            return blnSuccess;
        }
        #endregion
        #endregion
        #endregion

    }
}
