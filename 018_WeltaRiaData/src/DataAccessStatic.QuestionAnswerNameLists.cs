/*
 * Reads lookup lists from the local database: question groups, questions, answers, dimensions,
 * series with their window sets, grille apps and patterns, and mulls. Each method runs one query
 * on the connection it is given, without opening or closing that connection, and builds its result
 * row by row inside using blocks that dispose the command and reader. No state is kept between
 * calls, but the filtered methods form a two-level lookup: the id that a group, question or
 * dimension list returned is passed back in to fetch its children. Most lists label each item with
 * its display name and add the backend name in parentheses when the two differ. Ids are Guids read
 * through DBFactory with the provider type, or ints for the NameIDList methods.
 */
using System;
using System.Data;
using ZALDETIA.CommonLibrary.CentralizedProductFiltering;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.LocalDataAccess;

namespace WeltaRia.Data
{
    internal partial class DataAccessStatic
    {
        /// <summary>
        /// Lists every window question group, sorted by GroupName. Each id goes through
        /// DBFactory.GetGUID with the data access provider type rather than a direct cast, and each
        /// label is built by the shared naming rule, so the list can be empty but never holds a
        /// null item.
        /// </summary>
        public static NameGuidValueList GetWindowQuestionGroups(IDbConnection connection, IInternalDataAccess dataAccess)
        {
            var retValue = new NameGuidValueList();

            using (var cmd = connection.CreateCommand())
            {
                // The ORDER BY works on the raw GroupName before any backend suffix is added, so a
                // label like "Glass (GLZ)" is sorted as if it were only "Glass".
                cmd.CommandText = "SELECT GroupID, GroupName, BackendName FROM QuestionGroups ORDER BY GroupName";

                using (var reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        var id = DBFactory.GetGUID(dataAccess.LocalDataProviderType, reader["GroupID"]);
                        // DBNull.ToString() returns an empty string, so a NULL name becomes ""
                        // rather than throwing. A NULL display name with backend "ABC" therefore
                        // ends up as " (ABC)".
                        var displayName = reader["GroupName"].ToString();
                        var backendName = reader["BackendName"].ToString();

                        // The comparison ignores case under the invariant culture. "White" against
                        // "WHITE" keeps the label "White", while "White" against "WHT" gives
                        // "White (WHT)". The finished label is passed as both the name and the
                        // value of the NameGuidValue.
                        if (!string.Equals(displayName, backendName, StringComparison.InvariantCultureIgnoreCase))
                        {
                            displayName = displayName + " (" + backendName + ")";
                        }

                        retValue.Add(new NameGuidValue(id, displayName, displayName));
                    }

                    // Closing the reader here is the normal path. If Read or a conversion throws,
                    // the using block still disposes the reader and the command.
                    reader.Close();
                }
            }

            return retValue;
        }


        /// <summary>
        /// Lists the window questions of one group, sorted by DisplayName. A group id that matches
        /// no rows gives an empty list rather than null, and the labels follow the same naming rule
        /// as the groups.
        /// </summary>
        public static NameGuidValueList GetWindowQuestions(IDbConnection connection, Guid groupId, IInternalDataAccess dataAccess)
        {
            var retValue = new NameGuidValueList();

            using (var cmd = connection.CreateCommand())
            {
                cmd.CommandText = "SELECT DisplayName, BackendName, QuestionID FROM Questions WHERE GroupID = @gId ORDER BY DisplayName";
                // The group id is bound as a parameter through DBFactory with the provider type,
                // so the Guid is never formatted into the SQL text.
                DBFactory.AddParameterGuid(cmd, "@gId", groupId, dataAccess.LocalDataProviderType);

                using (var reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        var id = DBFactory.GetGUID(dataAccess.LocalDataProviderType, reader["QuestionID"]);
                        var displayName = reader["DisplayName"].ToString();
                        var backendName = reader["BackendName"].ToString();

                        if (!string.Equals(displayName, backendName, StringComparison.InvariantCultureIgnoreCase))
                        {
                            displayName = displayName + " (" + backendName + ")";
                        }

                        retValue.Add(new NameGuidValue(id, displayName, displayName));
                    }

                    reader.Close();
                }
            }

            return retValue;
        }

        /// <summary>
        /// Lists the answers linked to one window question through the WindowQuestionsToAnswers
        /// link table, sorted by DisplayName and labelled by the shared naming rule.
        /// </summary>
        public static NameGuidValueList GetWindowAnswers(IDbConnection connection, Guid questionId, IInternalDataAccess dataAccess)
        {
            var retValue = new NameGuidValueList();

            using (var cmd = connection.CreateCommand())
            {
                // DISTINCT covers every selected column, so an answer linked to the same question
                // twice in the link table comes back once. Two rows still appear if their
                // AnswerOrder differs.
                cmd.CommandText = @"SELECT DISTINCT a.DisplayName, a.BackendName, a.AnswerID, a.AnswerOrder FROM Answers a
                                        INNER JOIN WindowQuestionsToAnswers b ON b.AnswerID = a.AnswerID 
                                        WHERE b.QuestionID = @qId ORDER BY a.DisplayName";
                DBFactory.AddParameterGuid(cmd, "@qId", questionId, dataAccess.LocalDataProviderType);

                using (var reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        var id = DBFactory.GetGUID(dataAccess.LocalDataProviderType, reader["AnswerID"]);
                        var displayName = reader["DisplayName"].ToString();
                        var backendName = reader["BackendName"].ToString();

                        if (!string.Equals(displayName, backendName, StringComparison.InvariantCultureIgnoreCase))
                        {
                            displayName = displayName + " (" + backendName + ")";
                        }

                        retValue.Add(new NameGuidValue(id, displayName, displayName));
                    }

                    reader.Close();
                }
            }

            return retValue;
        }
        /// <summary>
        /// Builds one SeriesWindowSetInfo for each window set joined to its series template. A
        /// series with three window sets therefore yields three entries with the same series id and
        /// names but different window set ids. The list has no defined order.
        /// </summary>
        public static SeriesWindowSetInfoList GetSeries(IDbConnection connection)
        {
            SeriesWindowSetInfoList retValue = new SeriesWindowSetInfoList();

            using (var cmd = connection.CreateCommand())
            {
                // Only window sets whose ObjectTypeID is 0 or NULL and templates whose Type is 1
                // are kept. The inner join drops any window set with no matching template.
                cmd.CommandText = @"SELECT t.DisplayName, t.ID, t.Active, ws.WindowSetID, ws.Name, t.BackEndName FROM Windowsets ws
                                        INNER JOIN Templates t ON ws.SeriesID = t.ID WHERE (ws.ObjectTypeID = 0 OR ws.ObjectTypeID IS NULL) AND t.Type = 1";

                using (var reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        // A database NULL comes back as DBNull.Value, not null, so the ID, Active
                        // and WindowSetID checks compare against DBNull.Value and read a NULL as 0
                        // or false. Active is read with Convert.ToBoolean, so a provider that
                        // returns 1 or 0 for that column works as well as one returning a bool.
                        retValue.Add(new SeriesWindowSetInfo
                        {
                            iSeriesID = reader["ID"] != DBNull.Value ? Int32.Parse(reader["ID"].ToString()) : 0,
                            bActiveSeries = reader["Active"] != DBNull.Value && Convert.ToBoolean(reader["Active"]),
                            sSeriesDisplayName = reader["DisplayName"] != null ? reader["DisplayName"].ToString() : String.Empty,
                            sSeriesBackEndName = reader["BackEndName"] != null ? reader["BackEndName"].ToString() : String.Empty,
                            iWindowSetID = reader["WindowSetID"] != DBNull.Value ? Int32.Parse(reader["WindowSetID"].ToString()) : 0,
                            sWindowSetName = reader["Name"] != null ? reader["Name"].ToString() : String.Empty
                        });
                    }

                    reader.Close();
                }
            }

            return retValue;
        }

        /// <summary>
        /// Lists every wrapping question group. There is no ORDER BY, so the order is whatever the
        /// database returns, and labels follow the case-insensitive naming rule.
        /// </summary>
        public static NameGuidValueList GetWrappingQuestionGroups(IDbConnection connection, IInternalDataAccess dataAccess)
        {
            var retValue = new NameGuidValueList();

            using (var cmd = connection.CreateCommand())
            {
                cmd.CommandText = "SELECT GroupID, GroupName, BackendName FROM WrappingQuestionGroups";

                using (var reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        var id = DBFactory.GetGUID(dataAccess.LocalDataProviderType, reader["GroupID"]);
                        var displayName = reader["GroupName"].ToString();
                        var backendName = reader["BackendName"].ToString();

                        if (!string.Equals(displayName, backendName, StringComparison.InvariantCultureIgnoreCase))
                        {
                            displayName = displayName + " (" + backendName + ")";
                        }

                        retValue.Add(new NameGuidValue(id, displayName, displayName));
                    }

                    reader.Close();
                }
            }

            return retValue;
        }

        /// <summary>
        /// Lists the wrapping questions of one group, in database order. Unlike most methods here,
        /// its label comparison is case-sensitive.
        /// </summary>
        public static NameGuidValueList GetWrappingQuestions(IDbConnection connection, Guid groupId, IInternalDataAccess dataAccess)
        {
            var retValue = new NameGuidValueList();

            using (var cmd = connection.CreateCommand())
            {
                cmd.CommandText = "SELECT wq.QuestionID, wq.DisplayName, wq.BackendName FROM WrappingQuestions wq WHERE wq.GroupID = @gId";
                DBFactory.AddParameterGuid(cmd, "@gId", groupId, dataAccess.LocalDataProviderType);

                using (var reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        var id = DBFactory.GetGUID(dataAccess.LocalDataProviderType, reader["QuestionID"]);
                        var displayName = reader["DisplayName"].ToString();
                        var backendName = reader["BackendName"].ToString();

                        // string.Equals with no comparison argument is ordinal and case-sensitive.
                        // So "White" against "white" gives "White (white)", where the other
                        // methods would keep "White".
                        if (!displayName.Equals(backendName))
                        {
                            displayName = displayName + " (" + backendName + ")";
                        }

                        retValue.Add(new NameGuidValue(id, displayName, displayName));
                    }

                    reader.Close();
                }
            }

            return retValue;
        }

        /// <summary>
        /// Lists the answers linked to one wrapping question through WrapQuestionsToAnswers, in
        /// database order and with no DISTINCT. An answer linked twice to the question appears
        /// twice.
        /// </summary>
        public static NameGuidValueList GetWrappingAnswers(IDbConnection connection, Guid wrappingQuestionId, IInternalDataAccess dataAccess)
        {
            var retValue = new NameGuidValueList();

            using (var cmd = connection.CreateCommand())
            {
                cmd.CommandText = @"SELECT wa.AnswerID, wa.DisplayName, wa.BackendName FROM WrappingAnswers wa INNER JOIN 
                                        WrapQuestionsToAnswers wqa ON wa.AnswerID = wqa.AnswerID WHERE wqa.QuestionID = @qId";
                DBFactory.AddParameterGuid(cmd, "@qId", wrappingQuestionId, dataAccess.LocalDataProviderType);

                using (var reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        var id = DBFactory.GetGUID(dataAccess.LocalDataProviderType, reader["AnswerID"]);
                        var displayName = reader["DisplayName"].ToString();
                        var backendName = reader["BackendName"].ToString();

                        if (!string.Equals(displayName, backendName, StringComparison.InvariantCultureIgnoreCase))
                        {
                            displayName = displayName + " (" + backendName + ")";
                        }

                        retValue.Add(new NameGuidValue(id, displayName, displayName));
                    }

                    reader.Close();
                }
            }

            return retValue;
        }

        /// <summary>
        /// Looks up the group that owns a wrapping question and returns its id, or null when the
        /// question is unknown or its GroupID is NULL.
        /// </summary>
        public static Guid? GetQuestionGroupForWrappingQuestion(IDbConnection connection, Guid questionId, IInternalDataAccess dataAccess)
        {
            Guid? retValue;

            using (var cmd = connection.CreateCommand())
            {
                cmd.CommandText = "SELECT wq.GroupID FROM WrappingQuestions wq WHERE wq.QuestionID = @qId";
                DBFactory.AddParameterGuid(cmd, "@qId", questionId, dataAccess.LocalDataProviderType);

                // ExecuteScalar returns the first column of the first row and ignores any further
                // rows. It returns null when there are no rows and DBNull.Value when the column is
                // NULL.
                var result = cmd.ExecuteScalar();

                // Both empty cases are checked because they differ: a missing question gives null,
                // and a stored NULL gives DBNull.Value. Either one leads to a null result instead
                // of a failed conversion.
                if (result != null && result != DBNull.Value)
                {
                    retValue = DBFactory.GetGUID(dataAccess.LocalDataProviderType, result);
                }
                else
                {
                    retValue = null;
                }
            }

            return retValue;
        }

        /// <summary>
        /// Lists every distinct layout question without a filter, in database order. The ids are
        /// Guids and the labels use the shared naming rule.
        /// </summary>
        public static NameGuidValueList GetWindowsetQuestions(IDbConnection connection, IInternalDataAccess dataAccess)
        {
            var retValue = new NameGuidValueList();

            using (var cmd = connection.CreateCommand())
            {
                cmd.CommandText = "SELECT DISTINCT lq.QuestionID, lq.DisplayName, lq.BackendName FROM LayoutQuestions lq";

                using (var reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        var id = DBFactory.GetGUID(dataAccess.LocalDataProviderType, reader["QuestionID"]);
                        var displayName = reader["DisplayName"].ToString();
                        var backendName = reader["BackendName"].ToString();

                        if (!string.Equals(displayName, backendName, StringComparison.InvariantCultureIgnoreCase))
                        {
                            displayName = displayName + " (" + backendName + ")";
                        }

                        retValue.Add(new NameGuidValue(id, displayName, displayName));
                    }

                    reader.Close();
                }
            }

            return retValue;
        }

        /// <summary>
        /// Lists the layout answers linked to one question through LayoutQuestionsToAnswers.
        /// DISTINCT collapses duplicate link rows into one item, and there is no ORDER BY.
        /// </summary>
        public static NameGuidValueList GetWindowsetAnswers(IDbConnection connection, Guid questionId, IInternalDataAccess dataAccess)
        {
            var retValue = new NameGuidValueList();

            using (var cmd = connection.CreateCommand())
            {
                cmd.CommandText = @"SELECT DISTINCT la.AnswerID, la.DisplayName, la.BackendName FROM LayoutAnswers la
                                        INNER JOIN LayoutQuestionsToAnswers lqa ON la.AnswerID = lqa.AnswerID 
                                        WHERE lqa.QuestionID = @qId";
                DBFactory.AddParameterGuid(cmd, "@qId", questionId, dataAccess.LocalDataProviderType);

                using (var reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        var id = DBFactory.GetGUID(dataAccess.LocalDataProviderType, reader["AnswerID"]);
                        var displayName = reader["DisplayName"].ToString();
                        var backendName = reader["BackendName"].ToString();

                        if (!string.Equals(displayName, backendName, StringComparison.InvariantCultureIgnoreCase))
                        {
                            displayName = displayName + " (" + backendName + ")";
                        }

                        retValue.Add(new NameGuidValue(id, displayName, displayName));
                    }

                    reader.Close();
                }
            }

            return retValue;
        }

        /// <summary>
        /// Lists every distinct grille app question, in database order. This method has no explicit
        /// reader.Close(), so the reader is closed only when the using block disposes it.
        /// </summary>
        public static NameGuidValueList GetGrilleAppQuestions(IDbConnection connection, IInternalDataAccess dataAccess)
        {
            var retValue = new NameGuidValueList();

            using (var cmd = connection.CreateCommand())
            {
                cmd.CommandText = "SELECT DISTINCT gaq.QuestionID, gaq.DisplayName, gaq.BackendName FROM GrilleAppQuestion gaq";

                using (var reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        var id = DBFactory.GetGUID(dataAccess.LocalDataProviderType, reader["QuestionID"]);
                        var displayName = reader["DisplayName"].ToString();
                        var backendName = reader["BackendName"].ToString();

                        if (!string.Equals(displayName, backendName, StringComparison.InvariantCultureIgnoreCase))
                        {
                            displayName = displayName + " (" + backendName + ")";
                        }

                        retValue.Add(new NameGuidValue(id, displayName, displayName));
                    }
                }
            }

            return retValue;
        }

        /// <summary>
        /// Lists the grille app answers linked to one question through GrilleAppQuestionToAnswer.
        /// DISTINCT keeps a single row per answer, and the labels use the shared naming rule.
        /// </summary>
        public static NameGuidValueList GetGrilleAppAnswers(IDbConnection connection, Guid questionId, IInternalDataAccess dataAccess)
        {
            var retValue = new NameGuidValueList();

            using (var cmd = connection.CreateCommand())
            {
                cmd.CommandText = @"SELECT DISTINCT gaa.AnswerID, gaa.DisplayName, gaa.BackendName FROM GrilleAppAnswer gaa
                                        INNER JOIN GrilleAppQuestionToAnswer gaqa ON gaa.AnswerID = gaqa.AnswerID
                                        WHERE gaqa.QuestionID = @qId";
                DBFactory.AddParameterGuid(cmd, "@qId", questionId, dataAccess.LocalDataProviderType);

                using (var reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        var id = DBFactory.GetGUID(dataAccess.LocalDataProviderType, reader["AnswerID"]);
                        var displayName = reader["DisplayName"].ToString();
                        var backendName = reader["BackendName"].ToString();

                        if (!string.Equals(displayName, backendName, StringComparison.InvariantCultureIgnoreCase))
                        {
                            displayName = displayName + " (" + backendName + ")";
                        }

                        retValue.Add(new NameGuidValue(id, displayName, displayName));
                    }

                    reader.Close();
                }
            }

            return retValue;
        }

        /// <summary>
        /// Lists every grille app as an int id and a display name, in database order. No backend
        /// suffix is added here.
        /// </summary>
        public static NameIDList GetGrilleApps(IDbConnection connection)
        {
            var retValue = new NameIDList();

            using (var cmd = connection.CreateCommand())
            {
                cmd.CommandText = "SELECT GAI, DisplayName FROM GrilleApp";

                using (var reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        // Convert.ToInt32 accepts any integral or numeric string column value. A
                        // NULL GAI throws InvalidCastException, which fails the whole call, so the
                        // caller never receives a partial list.
                        var id = Convert.ToInt32(reader["GAI"]);
                        var displayName = reader["DisplayName"].ToString();

                        var newNameIdValue = new NameID { ID = id, Name = displayName };

                        retValue.Add(newNameIdValue);
                    }

                    reader.Close();
                }
            }

            return retValue;
        }

        /// <summary>
        /// Lists every grille pattern as an int id and a name. The name is DisplayName alone, with
        /// no backend suffix, unlike the mull lists.
        /// </summary>
        public static NameIDList GetGrillePatterns(IDbConnection connection)
        {
            var retValue = new NameIDList();

            using (var cmd = connection.CreateCommand())
            {
                cmd.CommandText = "SELECT GPI, DisplayName, BackendName FROM GrillePattern";

                using (var reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        // As with grille apps, a NULL GPI makes Convert.ToInt32 throw and ends the
                        // call.
                        var id = Convert.ToInt32(reader["GPI"]);
                        var displayName = reader["DisplayName"].ToString();

                        var newNameIdValue = new NameID { ID = id, Name = displayName };

                        retValue.Add(newNameIdValue);
                    }

                    reader.Close();
                }
            }

            return retValue;
        }

        /// <summary>
        /// Lists the mulls whose Orientation equals the given int, as int ids with suffixed labels.
        /// A value that matches no rows gives an empty list.
        /// </summary>
        public static NameIDList GetMulls(IDbConnection connection, int orientation)
        {
            var retValue = new NameIDList();

            using (var cmd = connection.CreateCommand())
            {
                // The value is bound through DBFactory.AddParameterInt32 rather than written into
                // the SQL text.
                cmd.CommandText = "SELECT MullID, DisplayName, BackendName FROM Mulls WHERE Orientation = @orientation";
                DBFactory.AddParameterInt32(cmd, "orientation", orientation);

                using (var reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        var id = Convert.ToInt32(reader["MullID"]);
                        var displayName = reader["DisplayName"].ToString();
                        var backendName = reader["BackendName"].ToString();

                        if (!string.Equals(displayName, backendName, StringComparison.InvariantCultureIgnoreCase))
                        {
                            displayName = displayName + " (" + backendName + ")";
                        }

                        var newNameIdValue = new NameID { ID = id, Name = displayName };

                        retValue.Add(newNameIdValue);
                    }

                    reader.Close();
                }
            }

            return retValue;
        }

        /// <summary>
        /// Lists every mull value with a Guid id and a suffixed label. Each item's third field
        /// carries its orientation text instead of repeating the label.
        /// </summary>
        public static NameGuidValueList GetMullValues(IDbConnection connection, IInternalDataAccess dataAccess)
        {
            var retValue = new NameGuidValueList();

            using (var cmd = connection.CreateCommand())
            {
                cmd.CommandText = "SELECT MullID, DisplayName, BackendName, MullOrientation FROM MullValues";

                using (var reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        var id = DBFactory.GetGUID(dataAccess.LocalDataProviderType, reader["MullID"]);
                        var displayName = reader["DisplayName"].ToString();
                        var backendName = reader["BackendName"].ToString();
                        // A NULL MullOrientation becomes an empty string, and a numeric
                        // orientation such as 1 becomes "1", so every item carries a string here.
                        var data = reader["MullOrientation"].ToString();


                        if (!string.Equals(displayName, backendName, StringComparison.InvariantCultureIgnoreCase))
                        {
                            displayName = displayName + " (" + backendName + ")";
                        }

                        // This is the one NameGuidValue built here whose value differs from its
                        // name: the value is the orientation text from the line above.
                        retValue.Add(new NameGuidValue(id, displayName, data));
                    }

                    reader.Close();
                }
            }

            return retValue;
        }

        /// <summary>
        /// Lists every distinct mull question with int ids and suffixed labels. These int ids are
        /// the ones GetMullExtensibleAnswers expects.
        /// </summary>
        public static NameIDList GetMullExtensibleQuestions(IDbConnection connection)
        {
            var retValue = new NameIDList();

            using (var cmd = connection.CreateCommand())
            {
                cmd.CommandText = "SELECT DISTINCT mq.QuestionID, mq.DisplayName, mq.BackendName FROM MullQuestions mq";

                using (var reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        var questionId = Convert.ToInt32(reader["QuestionID"]);
                        var displayName = reader["DisplayName"].ToString();
                        var backendName = reader["BackendName"].ToString();

                        if (!string.Equals(displayName, backendName, StringComparison.InvariantCultureIgnoreCase))
                        {
                            displayName = displayName + " (" + backendName + ")";
                        }

                        var newItem = new NameID { ID = questionId, Name = displayName };

                        retValue.Add(newItem);
                    }

                    reader.Close();
                }
            }

            return retValue;
        }

        /// <summary>
        /// Lists the mull answers linked to one int question id through MullQuestionsToMullAnswers.
        /// DISTINCT removes duplicate link rows, and the order is left to the database.
        /// </summary>
        public static NameIDList GetMullExtensibleAnswers(IDbConnection connection, int questionId)
        {
            var retValue = new NameIDList();

            using (var cmd = connection.CreateCommand())
            {
                cmd.CommandText = @"SELECT DISTINCT ma.AnswerID, ma.DisplayName, ma.BackendName FROM MullAnswers ma
                                        INNER JOIN MullQuestionsToMullAnswers mqma ON ma.AnswerID = mqma.AnswerID
                                        WHERE mqma.QuestionID = @qId";
                // The int question id is bound with AddParameterInt32, which takes no provider
                // type, unlike the Guid parameters in this class.
                DBFactory.AddParameterInt32(cmd, "@qId", questionId);

                using (var reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        var id = Convert.ToInt32(reader["AnswerID"]);
                        var displayName = reader["DisplayName"].ToString();
                        var backendName = reader["BackendName"].ToString();

                        if (!string.Equals(displayName, backendName, StringComparison.InvariantCultureIgnoreCase))
                        {
                            displayName = displayName + " (" + backendName + ")";
                        }

                        var newItem = new NameID { ID = id, Name = displayName };

                        retValue.Add(newItem);
                    }

                    reader.Close();
                }
            }

            return retValue;
        }

        /// <summary>
        /// Lists every window dimension with a Guid id and a label built by the shared naming rule.
        /// The rows come in database order and are not deduplicated.
        /// </summary>
        public static NameGuidValueList GetWindowDimensions(IDbConnection connection, IInternalDataAccess dataAccess)
        {
            var retValue = new NameGuidValueList();

            using (var cmd = connection.CreateCommand())
            {
                cmd.CommandText = "SELECT DimensionID, DisplayName, BackendName FROM WindowDimensions";

                using (var reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        var id = DBFactory.GetGUID(dataAccess.LocalDataProviderType, reader["DimensionID"]);
                        var displayName = reader["DisplayName"].ToString();
                        var backendName = reader["BackendName"].ToString();

                        if (!string.Equals(displayName, backendName, StringComparison.InvariantCultureIgnoreCase))
                        {
                            displayName = displayName + " (" + backendName + ")";
                        }

                        retValue.Add(new NameGuidValue(id, displayName, displayName));
                    }

                    reader.Close();
                }
            }

            return retValue;
        }

        /// <summary>
        /// Lists the answers linked to one window dimension through
        /// WindowDimensionsToDimensionAnswers, labelled by the shared naming rule.
        /// </summary>
        public static NameGuidValueList GetWindowDimensionAnswers(IDbConnection connection, Guid windowDimensionId, IInternalDataAccess dataAccess)
        {
            var retValue = new NameGuidValueList();

            using (var cmd = connection.CreateCommand())
            {
                // DISTINCT also covers AnswerOrder, so an answer linked twice with the same order
                // comes back once. The list itself has no ORDER BY.
                cmd.CommandText = @"SELECT DISTINCT wda.AnswerID, wda.AnswerOrder, wda.DisplayName, wda.BackendName FROM WindowDimensionAnswers wda
                                        INNER JOIN WindowDimensionsToDimensionAnswers wdtda ON wda.AnswerID = wdtda.AnswerID WHERE 
                                        wdtda.DimensionId = @wdId";
                DBFactory.AddParameterGuid(cmd, "@wdId", windowDimensionId, dataAccess.LocalDataProviderType);

                using (var reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        var id = DBFactory.GetGUID(dataAccess.LocalDataProviderType, reader["AnswerID"]);
                        var displayName = reader["DisplayName"].ToString();
                        var backendName = reader["BackendName"].ToString();

                        if (!string.Equals(displayName, backendName, StringComparison.InvariantCultureIgnoreCase))
                        {
                            displayName = displayName + " (" + backendName + ")";
                        }


                        retValue.Add(new NameGuidValue(id, displayName, displayName));
                    }

                    reader.Close();
                }
            }

            return retValue;
        }

        /// <summary>
        /// Lists every distinct windowset dimension from Dimensions, in database order. Its Guid
        /// ids are the filter values GetWindowsetDimensionAnswers takes.
        /// </summary>
        public static NameGuidValueList GetWindowsetDimensions(IDbConnection connection, IInternalDataAccess dataAccess)
        {
            var retValue = new NameGuidValueList();

            using (var cmd = connection.CreateCommand())
            {
                cmd.CommandText = "SELECT DISTINCT DimensionID, DisplayName, BackendName FROM Dimensions";

                using (var reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        var id = DBFactory.GetGUID(dataAccess.LocalDataProviderType, reader["DimensionID"]);
                        var displayName = reader["DisplayName"].ToString();
                        var backendName = reader["BackendName"].ToString();

                        if (!string.Equals(displayName, backendName, StringComparison.InvariantCultureIgnoreCase))
                        {
                            displayName = displayName + " (" + backendName + ")";
                        }

                        retValue.Add(new NameGuidValue(id, displayName, displayName));
                    }

                    reader.Close();
                }
            }

            return retValue;
        }

        /// <summary>
        /// Lists the dimension answers linked to one dimension through
        /// DimensionsToDimensionAnswers. DISTINCT keeps one row per answer, and an unknown
        /// dimension id gives an empty list.
        /// </summary>
        public static NameGuidValueList GetWindowsetDimensionAnswers(IDbConnection connection, Guid dimensionId, IInternalDataAccess dataAccess)
        {
            var retValue = new NameGuidValueList();

            using (var cmd = connection.CreateCommand())
            {
                // The join keeps only answers that have a link row for this dimension. An answer
                // with no link to any dimension never appears in any call.
                cmd.CommandText = @"SELECT DISTINCT da.AnswerID, da.DisplayName, da.BackendName FROM DimensionAnswers da
                                        INNER JOIN DimensionsToDimensionAnswers dda ON da.AnswerID = dda.AnswerID
                                        WHERE dda.DimensionID = @dimensionId";
                DBFactory.AddParameterGuid(cmd, "@dimensionId", dimensionId, dataAccess.LocalDataProviderType);

                using (var reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        var id = DBFactory.GetGUID(dataAccess.LocalDataProviderType, reader["AnswerID"]);
                        var displayName = reader["DisplayName"].ToString();
                        var backendName = reader["BackendName"].ToString();

                        if (!string.Equals(displayName, backendName, StringComparison.InvariantCultureIgnoreCase))
                        {
                            displayName = displayName + " (" + backendName + ")";
                        }

                        retValue.Add(new NameGuidValue(id, displayName, displayName));
                    }

                    reader.Close();
                }
            }

            return retValue;
        }
    }
}
