/*
 * Reads catalog data from an open database connection into in-memory models: a flat product tree
 * of folders and window sets, extra-field value lists, price-modifier translations, and a header,
 * question and answer model for PK testing. GetAttributesForPKTesting runs several flat SQL
 * queries and passes each one through ExecuteGetAttributesForPKTesting. That method folds the
 * ordered rows into headers, questions and answers, and reads display text through
 * ReadColumnOrTranslation. The order of the queries sets the order of the headers, and grille data
 * is spliced in at the grille group's order. Small extension helpers for readers, builders and the
 * provider type sit alongside.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Data;
using ZALDETIA.LocalDataAccess;
using ZALDETIA.CommonLibrary;
using System.Globalization;
using FENMERO.ParadigmSqlRetry;

namespace WeltaRia.Data
{
    internal partial class DataAccessStatic
    {

        #region Product Tree
        /// <summary>
        /// Returns one flat list: every Tree row first, then window sets with no object type.
        /// Parent links live in ParentTreeID rather than in nesting, so callers build any hierarchy
        /// from the IDs themselves.
        /// </summary>
        public static InTreeList GetProductTree(IDbConnection connection)
        {
            InTreeList tree = new InTreeList();
            tree.AddRange(GetTreeNodes(connection));
            tree.AddRange(GetWindowsetsForTree(connection));
            return tree;
        }
        static InTreeList GetTreeNodes(IDbConnection connection)
        {
            InTreeList tree = new InTreeList();
            using (IDbCommand command = connection.CreateCommand())
            {
                // Sorting by Parent and then TreeOrder keeps siblings together in display order
                // within the list.
                command.CommandText = @"SELECT ID, Parent, Name, TreeOrder FROM Tree ORDER BY Parent, TreeOrder";
                using (IDataReader reader = command.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        ImageOverlayTreeNode node = new ImageOverlayTreeNode()
                        {
                            ID = reader.GetInt32(0),
                            ParentTreeID = reader.GetInt32(1),
                            Name = reader.GetString(2),
                        };
                        // TreeOrder can be NULL in this table. In that case the node keeps its
                        // default order, because GetInt32 cannot read a DBNull.
                        if (!reader.IsDBNull(3))
                        {
                            node.TreeOrder = reader.GetInt32(3);
                        }

                        // The type tag is what tells folder nodes from window-set nodes once
                        // GetProductTree merges both into one list.
                        node.SetTreeType(InTreeTypes.Tree);
                        tree.Add(node);
                    }
                }
            }
            return tree;
        }
        static InTreeList GetWindowsetsForTree(IDbConnection connection)
        {
            InTreeList tree = new InTreeList();
            using (IDbCommand command = connection.CreateCommand())
            {
                // Only window sets whose ObjectTypeID is NULL or 0 appear in the tree. TreeID
                // becomes the parent link, so each set hangs under its folder.
                command.CommandText = @"SELECT WindowSetID, TreeID, DispName, fldOrder FROM WindowSets WHERE ObjectTypeID IS NULL OR ObjectTypeID = 0
                                        ORDER BY TreeID, fldOrder";
                using (IDataReader reader = command.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        ImageOverlayTreeNode node = new ImageOverlayTreeNode()
                        {
                            ID = reader.GetInt32(0),
                            ParentTreeID = reader.GetInt32(1),
                            Name = reader.GetString(2),
                            TreeOrder = reader.GetInt32(3)
                        };
                        node.SetTreeType(InTreeTypes.WindowSet);
                        tree.Add(node);
                    }
                }
            }
            return tree;
        }
        #endregion

        /// <summary>
        /// Returns the values configured for the extra field matched by name, in FieldValueOrder.
        /// On schema versions below 73 the query is never run and an empty list comes back instead
        /// of an error.
        /// </summary>
        public static List<string> GetExtraFieldValues(OnDemandConnection connection, string fieldName, IInternalDataAccess dataAccess)
        {
            List<string> values = new List<string>();

            if ((int)dataAccess.CurrentSchemaVersion >= 73)
            {
                using (IDbCommand command = connection.Connection.CreateCommand())
                {
                    command.CommandText = @"SELECT efv.FieldValue FROM QuestionExtraFieldValues efv JOIN QuestionExtraFields ef on ef.QuestionExtraFieldID = efv.QuestionExtraFieldID
                                        WHERE ef.FieldName = @fieldName ORDER BY efv.FieldValueOrder";
                    // The field name goes in as a parameter rather than being concatenated into
                    // the SQL text.
                    DBFactory.AddParameterToCommandWithValue(command, "@fieldName", fieldName);

                    using (IDataReader reader = command.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            values.Add(reader.GetString(0));
                        }
                    }
                }
            }

            return values;
        }

        /// <summary>
        /// Fills the shared TranslationHelper store with price-modifier name translations for the
        /// current culture's LCID, keyed by the untranslated name. When the helper already reports
        /// such translations, it returns without querying, so repeated calls add nothing.
        /// </summary>
        public static void LoadPriceModsTranslations(IDbConnection connection, bool RemoteMode)
        {
            if (TranslationHelper.HasPriceModsTranslations())
                return;

            StringBuilder sql = new StringBuilder();
            sql.AppendLine("SELECT PM.Name AS Name, PMT.Name as TranslatedName FROM PriceModsIdentityID PM");
            sql.AppendLine("INNER JOIN PriceModsTranslations PMT");
            sql.AppendLine("ON PM.ID = PMT.ID");
            sql.AppendLine("WHERE LCID = @LCID");

            using (IDbCommand command = connection.CreateCommand())
            {
                command.CommandText = sql.ToString();

                var param = command.CreateParameter();
                param.ParameterName = "LCID";
                // The LCID that filters the rows is read again when each pair is stored. Both
                // values match as long as the culture does not change during the loop.
                param.Value = CultureInfo.CurrentCulture.LCID;
                command.Parameters.Add(param);

                using (IDataReader reader = command.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        // Indexing by alias and calling ToString turns a DBNull into an empty
                        // string instead of throwing.
                        string name = reader["Name"].ToString();
                        string translatedName = reader["TranslatedName"].ToString();

                        TranslationHelper.AddPriceModsTranslation(CultureInfo.CurrentCulture.LCID, name, translatedName);
                    }
                }
            }
        }

        /// <summary>
        /// Builds the PK-testing preference model for the current brand. Headers are appended in a
        /// fixed order: question groups up to the grille group's order, then one combined grille
        /// header, then question groups past that order, then wrapping groups. Example: with a
        /// grille GroupOrder of 5, groups 1 to 5 come first, then the grille header, then group 6
        /// onward, then every wrapping group.
        /// </summary>
        public static PreferenceGroup GetAttributesForPKTesting(IDbConnection conn, IInternalDataAccess dataAccess)
        {

            PreferenceGroup grouping = new PreferenceGroup()
            {
                BrandID = dataAccess.CurrentBrandID,
                BackendName = string.Empty,
                GroupName = string.Empty
            };

            // Get GrilleQuestionGroup and GroupOrder based on the dynamic questions that exist.  We will use that appropriately
            GrilleQuestionGroup grilleQuestionGroupFull = null;
            // The grille group supplies the split point (GroupOrder), the grille header's name,
            // and the display names given below to grille app and pattern questions.
            GrilleQuestionGroup grilleQuestionGroup = GetGrilleQuestionGroupFull(conn, dataAccess.RemoteMode, dataAccess.CurrentSchemaVersion, dataAccess.EnableTranslator, dataAccess.Translator, ref grilleQuestionGroupFull);

            // With the translator off, the LCID parameter is NULL. Since LCID = NULL never matches
            // in SQL, every translation join yields NULL, and the original names are used.
            int? GrilleQuestionGroup_Translated_LCID_OrNull = dataAccess.EnableTranslator ? (int?)CultureInfo.CurrentCulture.LCID : null;
            // Grille Group Order at which to stop looking as Grille -type Questions
            int? GrilleGroupOrder = (grilleQuestionGroup.GroupOrder == 0) ? (int?)null : grilleQuestionGroup.GroupOrder;

            // A GroupOrder of 0 becomes NULL, which means no split. This query then returns every
            // group, the after-grille query returns none, and the grille header lands after all
            // question groups.
            using (IDbCommand cmd = conn.CreateCommand())
            {

                DBFactory.AddParameterNullableInt32(cmd, "@TranslateLCID", GrilleQuestionGroup_Translated_LCID_OrNull);
                DBFactory.AddParameterNullableInt32(cmd, "@GrilleGroupOrder", GrilleGroupOrder);

                // ORDER BY is required because ExecuteGetAttributesForPKTesting groups rows only
                // when they are adjacent. DISTINCT drops repeated rows produced by the answer
                // joins.
                cmd.CommandText = @"
SELECT DISTINCT
QG.GroupName AS QG_DisplayName
, QGT.GroupName AS QGT_DisplayName
, QG.GroupOrder AS QG_Order
, Q.DisplayName AS Q_DisplayName
, QT.DisplayName AS QT_DisplayName
, Q.QuestionType AS Q_Type
, Q.QuestionOrder AS Q_Order
, A.DisplayName AS A_DisplayName
, [AT].DisplayName AS AT_DisplayName
, A.FloatValue AS A_Value
, A.AnswerOrder AS A_Order
FROM (((((QuestionGroups AS QG
INNER JOIN Questions AS Q ON QG.GroupID = Q.GroupID)
LEFT OUTER JOIN WindowQuestionsToAnswers AS QTA ON Q.QuestionID = QTA.QuestionID)
LEFT OUTER JOIN Answers AS A ON QTA.AnswerID = A.AnswerID)
LEFT OUTER JOIN QuestionGroupsTranslations AS QGT ON (QG.GroupID = QGT.GroupID AND QGT.LCID = @TranslateLCID))
LEFT OUTER JOIN QuestionsTranslations AS QT ON (Q.QuestionID = QT.QuestionID AND QT.LCID = @TranslateLCID))
LEFT OUTER JOIN AnswersTranslations AS [AT] ON (A.AnswerID = [AT].AnswerID AND [AT].LCID = @TranslateLCID)
WHERE (@GrilleGroupOrder IS NULL OR QG.GroupOrder <= @GrilleGroupOrder)
ORDER BY QG.GroupOrder, Q.QuestionOrder, A.AnswerOrder
";
                // Headers are appended in the order the query's rows first name each group.
                grouping.Headers.AddRange(ExecuteGetAttributesForPKTesting(cmd, dataAccess));

            }

            // One header gathers questions from three grille sources. It takes the grille group's
            // name and is added only if at least one question came back.
            var grilleHeader = new clsPrefHeader();
            grilleHeader.Name = grilleQuestionGroup.Name;

            using (IDbCommand cmd = conn.CreateCommand())
            {
                DBFactory.AddParameterNullableInt32(cmd, "@TranslateLCID", GrilleQuestionGroup_Translated_LCID_OrNull);

                // The constant 'g' and 'q' names force every row into one header and one question,
                // so each GrilleApp row becomes an answer of that single question of type 3. The
                // question's name is replaced afterwards.
                cmd.CommandText = @"
SELECT 
'g' AS QG_DisplayName
, NULL AS QGT_DisplayName
, 'q' AS Q_DisplayName
, NULL AS QT_DisplayName
, 3 AS Q_Type
, A.DisplayName AS A_DisplayName
, [AT].DisplayName AS AT_DisplayName
, NULL AS A_Value
FROM GrilleApp AS A
LEFT OUTER JOIN GrilleAppTranslations AS [AT] ON (A.GAI = [AT].GAI AND [AT].LCID = @TranslateLCID)
ORDER BY A.GrilleAppOrder
";

                // Only the questions are kept, and the placeholder 'g' header is discarded. Each
                // question is renamed to the grille type question's display name.
                foreach (var header in ExecuteGetAttributesForPKTesting(cmd, dataAccess))
                {
                    foreach (var preferenceQuestion in header.Questions)
                    {
                        preferenceQuestion.Name = grilleQuestionGroup.GrilleTypeQuestion.DisplayName;
                    }
                    grilleHeader.Questions.AddRange(header.Questions);
                }
            }

            using (IDbCommand cmd = conn.CreateCommand())
            {
                DBFactory.AddParameterNullableInt32(cmd, "@TranslateLCID", GrilleQuestionGroup_Translated_LCID_OrNull);

                // The group name is constant, so all grille app questions fall into one header.
                // Question names come from the data, so each question still gets its own entry
                // with its own answers.
                cmd.CommandText = @"
SELECT DISTINCT 
'g' AS QG_DisplayName
, NULL AS QGT_DisplayName
, Q.DisplayName AS Q_DisplayName
, QT.DisplayName AS QT_DisplayName
, Q.QuestionType AS Q_Type
, Q.QuestionOrder AS Q_Order
, A.DisplayName AS A_DisplayName
, [AT].DisplayName AS AT_DisplayName
, A.FloatValue AS A_Value
, A.AnswerOrder AS A_Order
FROM (((GrilleAppQuestion AS Q
LEFT OUTER JOIN GrilleAppQuestionToAnswer AS QTA ON Q.QuestionID = QTA.QuestionID)
LEFT OUTER JOIN GrilleAppAnswer AS A ON QTA.AnswerID = A.AnswerID)
LEFT OUTER JOIN GrilleAppQuestionTranslations AS QT ON (Q.QuestionID = QT.QuestionID AND QT.LCID = @TranslateLCID))
LEFT OUTER JOIN GrilleAppAnswerTranslations AS [AT] ON (A.AnswerID = [AT].AnswerID AND [AT].LCID = @TranslateLCID)
ORDER BY Q.QuestionOrder, A.AnswerOrder
";

                foreach (var header in ExecuteGetAttributesForPKTesting(cmd, dataAccess))
                {
                    grilleHeader.Questions.AddRange(header.Questions);
                }
            }

            using (IDbCommand cmd = conn.CreateCommand())
            {
                DBFactory.AddParameterNullableInt32(cmd, "@TranslateLCID", GrilleQuestionGroup_Translated_LCID_OrNull);

                // This query has the same single-question shape as the GrilleApp query. Only
                // patterns whose IsStandardPattern is NULL or 0 are offered.
                cmd.CommandText = @"
SELECT 
'g' AS QG_DisplayName
, NULL AS QGT_DisplayName
, 'q' AS Q_DisplayName
, NULL AS QT_DisplayName
, 3 AS Q_Type
, A.DisplayName AS A_DisplayName
, [AT].DisplayName AS AT_DisplayName
, NULL AS A_Value
FROM GrillePattern AS A
LEFT OUTER JOIN GrillePatternTranslations AS [AT] ON (A.GPI = [AT].GPI AND [AT].LCID = @TranslateLCID)
WHERE (A.IsStandardPattern IS NULL OR A.IsStandardPattern = 0)
ORDER BY A.GrillePatternOrder
";

                foreach (var header in ExecuteGetAttributesForPKTesting(cmd, dataAccess))
                {
                    foreach (var preferenceQuestion in header.Questions)
                    {
                        // The pattern question takes the display name of the grille group's
                        // pattern question.
                        preferenceQuestion.Name = grilleQuestionGroup.GrillePatternQuestion.DisplayName;
                    }
                    grilleHeader.Questions.AddRange(header.Questions);
                }
            }

            // An empty grille header is left out, so no header without questions reaches the
            // result.
            if (grilleHeader.Questions.Count > 0)
            {
                grouping.Headers.Add(grilleHeader);
            }


            using (IDbCommand cmd = conn.CreateCommand())
            {
                DBFactory.AddParameterNullableInt32(cmd, "@TranslateLCID", GrilleQuestionGroup_Translated_LCID_OrNull);
                DBFactory.AddParameterNullableInt32(cmd, "@GrilleGroupOrder", GrilleGroupOrder);

                // This query is the complement of the first: groups strictly after the split
                // order. When the split is NULL the condition is false for every row, so nothing
                // returns and no group is listed twice.
                cmd.CommandText = @"
SELECT DISTINCT
QG.GroupName AS QG_DisplayName
, QGT.GroupName AS QGT_DisplayName
, QG.GroupOrder AS QG_Order
, Q.DisplayName AS Q_DisplayName
, QT.DisplayName AS QT_DisplayName
, Q.QuestionType AS Q_Type
, Q.QuestionOrder AS Q_Order
, A.DisplayName AS A_DisplayName
, [AT].DisplayName AS AT_DisplayName
, A.FloatValue AS A_Value
, A.AnswerOrder AS A_Order
FROM (((((QuestionGroups AS QG
INNER JOIN Questions AS Q ON QG.GroupID = Q.GroupID)
LEFT OUTER JOIN WindowQuestionsToAnswers AS QTA ON Q.QuestionID = QTA.QuestionID)
LEFT OUTER JOIN Answers AS A ON QTA.AnswerID = A.AnswerID)
LEFT OUTER JOIN QuestionGroupsTranslations AS QGT ON (QG.GroupID = QGT.GroupID AND QGT.LCID = @TranslateLCID))
LEFT OUTER JOIN QuestionsTranslations AS QT ON (Q.QuestionID = QT.QuestionID AND QT.LCID = @TranslateLCID))
LEFT OUTER JOIN AnswersTranslations AS [AT] ON (A.AnswerID = [AT].AnswerID AND [AT].LCID = @TranslateLCID)
WHERE (@GrilleGroupOrder IS NOT NULL AND QG.GroupOrder > @GrilleGroupOrder)
ORDER BY QG.GroupOrder, Q.QuestionOrder, A.AnswerOrder
";
                grouping.Headers.AddRange(ExecuteGetAttributesForPKTesting(cmd, dataAccess));
            }



            using (IDbCommand cmd = conn.CreateCommand())
            {

                DBFactory.AddParameterNullableInt32(cmd, "@TranslateLCID", GrilleQuestionGroup_Translated_LCID_OrNull);
                DBFactory.AddParameterNullableInt32(cmd, "@GrilleGroupOrder", GrilleGroupOrder);

                // Wrapping groups take no split parameter in their filter and always come last,
                // after window question groups and the grille header.
                cmd.CommandText = @"
SELECT DISTINCT
QG.GroupName AS QG_DisplayName
, QGT.GroupName AS QGT_DisplayName
, QG.GroupOrder AS QG_Order
, Q.DisplayName AS Q_DisplayName
, QT.DisplayName AS QT_DisplayName
, Q.QuestionType AS Q_Type
, Q.QuestionOrder AS Q_Order
, A.DisplayName AS A_DisplayName
, [AT].DisplayName AS AT_DisplayName
, A.FloatValue AS A_Value
, A.AnswerOrder AS A_Order
FROM (((((WrappingQuestionGroups AS QG
INNER JOIN WrappingQuestions AS Q ON QG.GroupID = Q.GroupID)
LEFT OUTER JOIN WrapQuestionsToAnswers AS QTA ON Q.QuestionID = QTA.QuestionID)
LEFT OUTER JOIN WrappingAnswers AS A ON QTA.AnswerID = A.AnswerID)
LEFT OUTER JOIN WrappingQuestionGroupsTranslations AS QGT ON (QG.GroupID = QGT.GroupID AND QGT.LCID = @TranslateLCID))
LEFT OUTER JOIN WrappingQuestionsTranslations AS QT ON (Q.QuestionID = QT.QuestionID AND QT.LCID = @TranslateLCID))
LEFT OUTER JOIN WrappingAnswersTranslations AS [AT] ON (A.AnswerID = [AT].AnswerID AND [AT].LCID = @TranslateLCID)
ORDER BY QG.GroupOrder, Q.QuestionOrder, A.AnswerOrder
";
                grouping.Headers.AddRange(ExecuteGetAttributesForPKTesting(cmd, dataAccess));
            }

            return grouping;

        }

        /// <summary>
        /// Turns one ordered, flat result set into headers, their questions and their answers. Each
        /// row is compared only with the previous one, so correctness rests on the query's ORDER
        /// BY. If rows of the same group are not adjacent, a second header with the same name is
        /// created.
        /// </summary>
        private static List<clsPrefHeader> ExecuteGetAttributesForPKTesting(IDbCommand cmd, IInternalDataAccess dataAccess)
        {
            List<clsPrefHeader> headers = new List<clsPrefHeader>();

            using (IDataReader reader = cmd.ExecuteReader())
            {
                clsPrefHeader currentHeader = null;
                clsPrefQuestion currentQuestion = null;
                
                while (reader.Read())
                {
                    // Flattening the 2-level hierarchy into 3-level
                    /*
                         * SQL Query returns a flat table resutl set
                         * 
                         * "QuestionGroup_A" "Q1" "A1_Name" "A1_Value"
                         * "QuestionGroup_A" "Q1" "A2_Name" "A2_Value" (even if there is no value, we should return string.Empty)
                         * "QuestionGroup_A" "Q2" "A1"
                         * "QuestionGroup_A" "Q2" "A2"
                         * "QuestionGroup_B" "Q3" "A1"
                         * "QuestionGroup_B" "Q3" "A2"
                         * "QuestionGroup_B" "Q4" "A1"
                         * "QuestionGroup_B" "Q4" "A2"
                         * 
                         * That must be restructure into 3-level hierarchy
                         * 
                         * "QuestionGroup_A"
                         *      "Q1"
                         *          "A1_Name" "A1_Value"
                         *          "A2_Name" "A2_Value"
                         *      "Q2"
                         *          "A1"
                         *          "A2"
                         *  "QuestionGroup_B"
                         *      "Q3"
                         *          "A1"
                         *          "A2"
                         *      "Q4"
                         *          "A1"
                         *          "A2"
                         */

                    string groupName = ReadColumnOrTranslation(reader, dataAccess.EnableTranslator, "QG_DisplayName", "QGT_DisplayName");
                    string questionName = ReadColumnOrTranslation(reader, dataAccess.EnableTranslator, "Q_DisplayName", "QT_DisplayName");
                    string answerName = ReadColumnOrTranslation(reader, dataAccess.EnableTranslator, "A_DisplayName", "AT_DisplayName");
                    // Q_Type is cast straight to QuestionTypes, so the constant 3 in the grille
                    // queries maps to whichever member has that value.
                    QuestionTypes questionType = (QuestionTypes)Convert.ToInt32(reader["Q_Type"]);
                    // double.MinValue marks a missing A_Value, so such answers get no Value set. A
                    // stored value equal to double.MinValue would also be treated as missing.
                    double valueDouble = double.MinValue;
                    if (reader["A_Value"] != DBNull.Value)
                    {
                        valueDouble = Convert.ToDouble(reader["A_Value"]);
                    }

                    // A new header starts on the first row or when the group name changes. The
                    // current question is reset, so a question name that repeats in the next group
                    // still starts a new question.
                    if (currentHeader == null || currentHeader.Name != groupName)
                    {
                        // reset current question
                        currentQuestion = null;

                        // creat new header
                        currentHeader = new clsPrefHeader();
                        currentHeader.Name = groupName;
                        headers.Add(currentHeader);
                    }

                    // first question or question changed
                    if (currentQuestion == null || (currentQuestion.Name != questionName || currentQuestion.QuestionType != questionType))
                    {
                        // creat new question
                        currentQuestion = new clsPrefQuestion();
                        // A new question starts when its name or its type differs from the
                        // previous row's. Two adjacent questions with the same name but different
                        // types therefore stay separate.
                        currentQuestion.Name = questionName;
                        currentQuestion.QuestionType = questionType;
                        currentHeader.AddQuestion(currentQuestion);
                    }

                    // check for invalid answer name, if yes, just skip this answer
                    if (!string.IsNullOrEmpty(answerName))
                    {
                        // build the answer
                        clsPrefAnswer answer = new clsPrefAnswer();
                        // A null or empty answer name comes from the outer joins when a question
                        // has no answers. The question is still created above, but it ends up with
                        // no answers.
                        answer.Name = answerName;
                        if (valueDouble != double.MinValue)
                        {
                            // The value is narrowed to float and written with the round-trip
                            // format. For example, a stored 2.5 becomes the text "2.5".
                            answer.Value = Convert.ToSingle(valueDouble).ToString("R");
                        }
                        answer.Visible = true;

                        // add into current question
                        currentQuestion.AddAnswer(answer);
                    }
                }
            }

            return headers;
        }

        /// <summary>
        /// Prefers the translation column when translation is on and that column holds a value, and
        /// otherwise reads the original column. It returns null only when both are null or DBNull.
        /// Example: with the translator on, QGT_DisplayName NULL and QG_DisplayName "Glass", the
        /// result is "Glass".
        /// </summary>
        private static string ReadColumnOrTranslation(IDataReader reader, bool enableTranslator, string originalColumnName, string translationColumnName)
        {
            // get the preferred value from translation table
            object value = null;
            if (enableTranslator)
            {
                value = reader[translationColumnName];
            }

            // when we don't have translation, or the row isn't found, the value will be null, so we just read from the default value
            if (value == null || value == DBNull.Value)
            {
                value = reader[originalColumnName];
            }

            // check if value is null again, if yes, we just return null
            if (value == null || value == DBNull.Value)
            {
                return null;
            }

            return value.ToString();
        }

        /// <summary>
        /// Pairs a series with a window set. Under WindowSetSeriesComparer, two pairs count as
        /// equal by SeriesID alone.
        /// </summary>
        private class WindowSetSeries
        {
            public int SeriesID { get; set; }
            public int WindowSetID { get; set; }
        }

        private class WindowSetSeriesComparer : IEqualityComparer<WindowSetSeries>
        {
            /// <summary>
            /// Equality and the hash both use SeriesID only, which keeps them consistent. A set or
            /// Distinct that uses this comparer keeps one entry per series, whatever its
            /// WindowSetID.
            /// </summary>
            public bool Equals(WindowSetSeries x, WindowSetSeries y)
            {
                return x.SeriesID.Equals(y.SeriesID);
            }

            public int GetHashCode(WindowSetSeries obj)
            {
                return obj.SeriesID.GetHashCode();
            }
        }

        /// <summary>
        /// Holds a new NormalTreeNode with the given ID, while the parent ID is kept beside the
        /// node rather than on it.
        /// </summary>
        private class TreeNodeWithParent
        {
            public TreeNodeWithParent(int ID, int ParentID)
            {
                this.TreeNode = new NormalTreeNode();
                this.TreeNode.ID = ID;
                this.ParentID = ParentID;
            }

            public NormalTreeNode TreeNode { get; set; }
            public int ParentID { get; set; }
        }

        internal delegate object GetWindowSet(int WSID, bool checkProductFilters);
    }

    internal static class DataAccessExtensions
    {
        /// <summary>
        /// Looks for the column by exact, case-sensitive name in the reader's schema table. This
        /// lets code check for an optional column before indexing it.
        /// </summary>
        public static bool HasColumn(this IDataReader reader, string columnName)
        {
            return reader.GetSchemaTable().Rows.OfType<System.Data.DataRow>().Any(r => r["ColumnName"].ToString() == columnName);
        }

        /// <summary>
        /// Returns the builder unchanged and appends nothing.
        /// </summary>
        [Obsolete]
        public static StringBuilder AppendWithNoLock(this StringBuilder stringBuilder, DataProviderType? providerType)
        {
            return stringBuilder;
        }

        /// <summary>
        /// Reports false for every provider type, including null.
        /// </summary>
        [Obsolete]
        public static bool SupportsWithNoLock(this DataProviderType? providerType)
        {
            return false;
        }

        /// <summary>
        /// A null provider type is treated as SQL Server. Otherwise only the SqlServer value
        /// returns true.
        /// </summary>
        public static bool IsSqlServer(this DataProviderType? providerType)
        {
            if (providerType.HasValue)
                return providerType == DataProviderType.SqlServer;
            else
                return true;
        }

    }
}
