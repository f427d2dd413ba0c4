/*
 * Builds the list of grille pattern questions, each with its answers, for one grille pattern by
 * reading the database. GetGrillePatternQuestions first walks the parent chain with
 * GetParentGrillePatternIDs. It then loads the questions linked to the pattern or to any of those
 * ancestors, gives each a product-group filter type, and marks the questions that define the
 * standard for the given window. A second query attaches the answers. Answers are matched by
 * question ID against the questions already built, so the question query must run first.
 * GetParentGrillePatternIDString turns the same parent chain into a comma-separated string. The
 * caller's product-group key object is overwritten at each filter lookup.
 */
using System;
using System.Collections.Generic;
using System.Data;
using WeltaRia;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.ProductGroups;

namespace WeltaRia.Data
{
    internal partial class DataAccessStatic
    {

        /// <summary>
        /// GPI is the pattern whose questions are loaded. WID and WSID are used only in
        /// product-group keys, and WID also for the defines-standard lookup, which a value of -1 or
        /// lower skips. When bUseProductGroups is false, no filter lookups happen and every
        /// question and answer stays NotFiltered. The caller's oProductGroupKey is overwritten and
        /// holds the last key set when this returns.
        /// </summary>
        internal static QuestionList GetGrillePatternQuestions(int GPI, int WID, int WSID, bool bUseProductGroups,
            ProductGroupKey oProductGroupKey, IDbConnection Connection, IInternalDataAccess DataAccess)
        {
            // One parameter variable is reused for every parameter added to both the question and
            // the answer commands.
            IDbDataParameter p;
            QuestionList questions = new QuestionList();
            // DISTINCT applies to the whole selected row, and the row holds only question columns.
            // A question linked to both the current pattern and a parent therefore comes back
            // once, not once per link row.
            string sql = "SELECT Distinct(GrillePatternQuestion.QuestionID) as TempID,GrillePatternQuestion.*";
            sql += " FROM ";
            // SQL Server Compact gets a flat chain of inner joins. Every other provider gets the
            // parenthesised nested-join form. Both forms join the same three tables on the same
            // keys.
            if (DataAccess.LocalDataProviderType.HasValue && DataAccess.LocalDataProviderType.Value == ZALDETIA.CommonLibrary.DataProviderType.SQLCE)
            {
                sql += "GrillePattern INNER JOIN GrillePatternToQuestion ON GrillePattern.GPI = GrillePatternToQuestion.GPI INNER JOIN GrillePatternQuestion ON GrillePatternQuestion.QuestionID = GrillePatternToQuestion.QuestionID";
            }
            else
            {
                sql += "GrillePattern ";
                sql += "INNER JOIN (GrillePatternQuestion ";
                sql += "INNER JOIN GrillePatternToQuestion ";
                sql += "ON GrillePatternQuestion.QuestionID = GrillePatternToQuestion.QuestionID) ON GrillePattern.GPI = GrillePatternToQuestion.GPI ";
            }

            // Declared outside the using block so the answer query further down can rebuild the
            // same IN list from the same parent IDs without walking the chain a second time.
            List<int> aParentGPIs;
            using (IDbCommand cmd = Connection.CreateCommand())
            {
                cmd.CommandType = CommandType.Text;

                //The question must belong to the advisor or any of its parents
                System.Text.StringBuilder sReplacementParams = new System.Text.StringBuilder(); //Used to reduce memory allocations based on parameters below

                //for parent grills
                aParentGPIs = GetParentGrillePatternIDs(GPI, Connection, DataAccess.RemoteMode, DataAccess.CurrentSchemaVersion);

                // A null list means the schema predates parent patterns, and then only the current
                // pattern's own parameter goes into the IN list.
                if (aParentGPIs != null)
                {
                    // Each parent ID becomes a numbered parameter and its name is appended to the
                    // IN list. For example, parents [12, 7] produce @GPI0=12 and @GPI1=7, and
                    // after the current pattern is added the clause reads IN (@GPI0,@GPI1,@GPI).
                    for (int i = 0; i <= aParentGPIs.Count - 1; i++)
                    {
                        p = cmd.CreateParameter();
                        p.ParameterName = "@GPI" + i.ToString();
                        p.DbType = DbType.Int32;
                        p.Value = aParentGPIs[i];
                        cmd.Parameters.Add(p);
                        // The separator depends on what the builder already holds, so a comma is
                        // written only between names, never before the first one.
                        sReplacementParams.Append(string.Format("{0}{1}", sReplacementParams.Length > 0 ? "," : "", p.ParameterName));
                    } //next i
                } //end if there are parent impacts

                //for current grill
                p = cmd.CreateParameter();
                // The current pattern is always added last, so the IN list is never empty, even
                // when there are no parents.
                p.ParameterName = "@GPI";
                p.DbType = DbType.String;
                p.Value = GPI;
                cmd.Parameters.Add(p);
                sReplacementParams.Append(string.Format("{0}{1}", sReplacementParams.Length > 0 ? "," : "", p.ParameterName));

                //and put it all together
                sql += " WHERE GrillePatternToQuestion.GPI IN (" + sReplacementParams.ToString() + ") ORDER BY questionorder";
                // Rows come back ordered by questionorder, and questions are added to the list in
                // that order. The answer loop later finds them by ID, not by position.
                cmd.CommandText = sql;

                // Both flags are worked out once, before the reader loop. The grille-specific flag
                // decides whether the pattern/window/style key is tried, and the generic flag
                // decides whether the plain question key is tried as a fallback.
                bool bCheck_LO_GrillPatternQuestionDisplay = bUseProductGroups
                                                             && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.WSIDtoWIDtoGPtoGPQuestion, DataAccess.UsedProductGroupObjectFilterTypes);
                bool bCheck_LO_QuestionDisplay = bUseProductGroups
                                                 && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.Question, DataAccess.UsedProductGroupObjectFilterTypes);

                //Get the questions first
                using (IDataReader rdr = cmd.ExecuteReader())
                {
                    #region rdr loop

                    //critical...do not add indexes as optimization, caused bug issue 5989 by assiging wrong attribute back_end names to stock items
                    int infoLinkIconURLiOrdinal = -1;
                    // This scan only records whether the InfoLinkIconURL column is present in the
                    // result. Values are still read by column name, and the ordinal is used only
                    // as a presence test: -1 means the column is absent.
                    for (int i = 0; i < rdr.FieldCount; i++)
                    {
                        if (rdr.GetName(i) == "InfoLinkIconURL")
                        {
                            infoLinkIconURLiOrdinal = i;
                        }
                    }

                    while (rdr.Read())
                    {
                        Question question = new Question();
                        // The GUID is parsed from the column's string form, so any provider value
                        // whose ToString gives a GUID string works here.
                        question.QuestionID = new Guid(((IDataRecord) rdr)["QuestionID"].ToString());
                        question.QuestionType = (QuestionTypes) Convert.ToInt32(((IDataRecord) rdr)["QuestionType"]);
                        question.UOMConversion = Convert.ToBoolean(Convert.ToInt32(((IDataRecord) rdr)["uomConversion"]));
                        // The translation is keyed by the Questions table, the question ID and the
                        // field name. When the translator is disabled, the value passed in is the
                        // raw column text.
                        question.DisplayName = Translate(((IDataRecord) rdr)["DisplayName"].ToString(), TranslationTables.Questions, question.QuestionID.ToString(), "DisplayName", DataAccess.EnableTranslator, DataAccess.Translator);

                        FilteringTypes ftQ_Gptq = FilteringTypes.NotFiltered;
                        question.ActiveProductGroup = null; //not needed to note which group was used to define the filter type

                        // The grille-specific filter keyed by window style, window, pattern and
                        // question is tried first. The generic question filter below is used only
                        // when that lookup returns NotFiltered.
                        if (bCheck_LO_GrillPatternQuestionDisplay)
                        {
                            // The shared key is reset with SetData before each lookup, because the
                            // same object serves every question and answer. A lookup without that
                            // reset would reuse the previous row's key.
                            oProductGroupKey.SetData(LinkedObjectsForProductGroups.WSIDtoWIDtoGPtoGPQuestion, WSID, WID, GPI, question.QuestionID);
                            ftQ_Gptq = GetObjectFilterType(DataAccess, oProductGroupKey, question);
                        }
                     
                        if (bCheck_LO_QuestionDisplay && ftQ_Gptq == FilteringTypes.NotFiltered)
                        {
                            oProductGroupKey.SetData(LinkedObjectsForProductGroups.Question, question.QuestionID);
                             ftQ_Gptq = GetObjectFilterType(DataAccess, oProductGroupKey, question);
                        }

                        // FilterType ends up as the first non-NotFiltered result of the two
                        // lookups, or NotFiltered when neither lookup runs or both return
                        // NotFiltered.
                        question.FilterType = ftQ_Gptq;

                        // Visible and DefaultVisible both start from the column. Remote mode later
                        // clears Visible alone, so DefaultVisible still holds the stored value.
                        bool bVisible = Convert.ToBoolean(Convert.ToInt32(((IDataRecord) rdr)["Visible"]));
                        question.Visible = bVisible;
                        question.DefaultVisible = bVisible;
                        // BackendName is cast straight to string with no null check, unlike the
                        // optional columns read below it.
                        question.BackendName = (System.String) (((IDataRecord) rdr)["BackendName"]);
                        // The IncludeInAttributeDisplay column exists only from schema IncludeInAttributeDisplay, and a
                        // null value leaves the property at its default.
                        if (DataAccess.CurrentSchemaVersion >= DBSchemaVersions.IncludeInAttributeDisplay)
                        {
                            if (((IDataRecord) rdr)["IncludeInAttributeDisplay"] != DBNull.Value)
                            {
                                question.IncludeInAttributeDisplay = Convert.ToBoolean(Convert.ToInt32(((IDataRecord) rdr)["IncludeInAttributeDisplay"]));
                            }
                        }

                        //Version 33 fields which could be null
                        if (DataAccess.CurrentSchemaVersion >= DBSchemaVersions.ConsistencyChecks)
                        {
                            // Each of the two consistency columns is checked for null on its own,
                            // so one can be set while the other keeps its default.
                            if (((IDataRecord) rdr)["ConsistencyCheck"] != DBNull.Value)
                            {
                                question.CheckConsistency = Convert.ToBoolean(Convert.ToInt32(((IDataRecord) rdr)["ConsistencyCheck"]));
                            }
                            if (((IDataRecord) rdr)["ConsistencyCheckLockedForExternal"] != DBNull.Value)
                            {
                                question.InconsistencyCheckLocked = Convert.ToBoolean(Convert.ToInt32(((IDataRecord) rdr)["ConsistencyCheckLockedForExternal"]));
                            }
                        }

                        // A null QuestionOrder leaves the property at its default. The SQL ORDER
                        // BY has already fixed the list order either way.
                        if (((IDataRecord) rdr)["QuestionOrder"] != DBNull.Value)
                        {
                            question.QuestionOrder = Convert.ToInt32(((IDataRecord) rdr)["QuestionOrder"]);
                        }

                        // If reading this column throws, for example because the column does not
                        // exist in the schema, the empty catch leaves ExcludeFromHash at its
                        // default and the row still loads.
                        try
                        {
                            if (((IDataRecord) rdr)["ExcludeFromHash"] != DBNull.Value)
                            {
                                question.ExcludeFromHash = Convert.ToBoolean(Convert.ToInt32(((IDataRecord) rdr)["ExcludeFromHash"]));
                            }
                        }
                        catch
                        {
                        }

                        // Same pattern as ExcludeFromHash: a failed read or a null value leaves
                        // UnansweredStopType unchanged. A stored integer is cast to the enum
                        // without a range check.
                        try
                        {
                            if (((IDataRecord) rdr)["UnansweredStopType"] != DBNull.Value)
                            {
                                question.UnansweredStopType = (StopTypeEnum) Convert.ToInt32((((IDataRecord) rdr)["UnansweredStopType"]));
                            }
                        }
                        catch
                        {
                        }

                        //v142 new marketing fields for question
                        if (infoLinkIconURLiOrdinal >= 0)
                        {
                            // The presence of InfoLinkIconURL governs this whole block.
                            // InfoLinkURL and InfoLinkToolTipMessage are read by name inside it,
                            // on the assumption that they come with that column.
                            if (DataAccess.CurrentSchemaVersion >= DBSchemaVersions.GrillePatternTranslations)
                            {
                                if (((IDataRecord)rdr)["InfoLinkIconURL"] != System.DBNull.Value)
                                {
                                    // From GrillePatternTranslations onward the link and icon texts go through
                                    // the translator. Older schemas use the raw column values.
                                    question.InfoLinkIconURL = Translate((string)((IDataRecord)rdr)["InfoLinkIconURL"], TranslationTables.Questions, question.QuestionID.ToString(), "InfoLinkIconURL", DataAccess.EnableTranslator, DataAccess.Translator);
                                }

                                if (((IDataRecord)rdr)["InfoLinkURL"] != DBNull.Value)
                                {
                                    question.InfoLinkURL = Translate((string)((IDataRecord)rdr)["InfoLinkURL"], TranslationTables.Questions, question.QuestionID.ToString(), "InfoLinkURL", DataAccess.EnableTranslator, DataAccess.Translator);
                                }
                            }
                            else
                            {
                                if (((IDataRecord)rdr)["InfoLinkIconURL"] != DBNull.Value)
                                {
                                    question.InfoLinkIconURL = (string)((IDataRecord)rdr)["InfoLinkIconURL"];
                                }

                                if (((IDataRecord)rdr)["InfoLinkURL"] != DBNull.Value)
                                {
                                    question.InfoLinkURL = (string)((IDataRecord)rdr)["InfoLinkURL"];
                                }
                            }

                            // The question's MarketingText is taken from the
                            // InfoLinkToolTipMessage column.
                            if (((IDataRecord)rdr)["InfoLinkToolTipMessage"] != DBNull.Value)
                            {
                                question.MarketingText = (string)((IDataRecord)rdr)["InfoLinkToolTipMessage"];
                            }

                            // The tooltip is assigned untranslated first and then translated from
                            // GrilleQuestionMarketingText. This threshold differs from the GrillePatternTranslations one used for
                            // the links. When the column is null, Translate receives whatever
                            // MarketingText already held.
                            if (DataAccess.CurrentSchemaVersion >= DBSchemaVersions.GrilleQuestionMarketingText)
                            {
                                question.MarketingText = Translate(question.MarketingText, TranslationTables.Questions, question.QuestionID.ToString(), "InfoLinkToolTipMessage", DataAccess.EnableTranslator, DataAccess.Translator);
                            }
                        }

                        // In remote mode every question loaded here is hidden through Visible,
                        // while DefaultVisible keeps the stored flag.
                        if (DataAccess.RemoteMode)
                        {
                            question.Visible = false;
                        }

                        // Questions are added only after all their fields and filter types are
                        // set. The answer loop and the defines-standard pass then look them up in
                        // this list by ID.
                        questions.Add(question);
                    }
                    #endregion
                }
            }

            //per story 11708..must occur after the questions are built...need a slot for Question.DefinesStandard getting set!

            //We need to identify the questions that define the grill standard for this grill/window pairing.
            if (questions.Count != 0)
            {
                // A WID of -1 or lower skips the defines-standard lookup, and then every question
                // keeps DefinesStandard at its default.
                if (WID > -1)
                {
                    try
                    {
                        // Only the current GPI is queried here, not the parents, so only links
                        // stored for this exact pattern and window can mark a question as defining
                        // the standard.
                        sql = "SELECT QuestionID FROM GrillePatternToQuestionWindow ";
                        sql += "where WindowID = @WindowID and GPI = @GPI and DefinesStandard = 1";

                        using (IDbCommand cmd = Connection.CreateCommand())
                        {
                            cmd.CommandText = sql;
                            cmd.CommandType = CommandType.Text;
                            ZALDETIA.LocalDataAccess.DBFactory.AddParameterInt32(cmd, "@WindowID", WID);
                            ZALDETIA.LocalDataAccess.DBFactory.AddParameterInt32(cmd, "@GPI", GPI);

                            using (IDataReader rdr = cmd.ExecuteReader())
                            {
                                while (rdr.Read())
                                {
                                    // GetGUID converts the first column according to the provider
                                    // type, because providers can return the GUID as different CLR
                                    // types.
                                    Guid questionID = ZALDETIA.LocalDataAccess.DBFactory.GetGUID(DataAccess.LocalDataProviderType, rdr[0]);
                                    // An ID returned by this query but absent from the loaded list
                                    // is skipped by the null check below.
                                    Question oQuestion = questions[questionID];
                                    if (oQuestion != null)
                                    {
                                        oQuestion.DefinesStandard = true;
                                    }

                                }
                            }
                        }
                    }
                    catch
                    {
                        //if the GrillePatternQuestionToWindow table does not exist
                        //this will throw an exception
                        //catch it so that functionality will continue 
                    }
                }


                // The answer query runs only when at least one question was loaded, because
                // answers can attach only to questions already in the list.
                using (IDbCommand cmd = Connection.CreateCommand())
                {
                    cmd.CommandType = CommandType.Text;

                    //The answer must belong to the advisor or any of its parents
                    System.Text.StringBuilder sReplacementParams = new System.Text.StringBuilder(); //Used to reduce memory allocations based on parameters below

                    //for parent grills
                    if (aParentGPIs != null) //if we have parent grills
                    {
                        // Rebuilds the same @GPI0..@GPIn plus @GPI list as the question query. The
                        // parameters cannot be shared, because each command owns its own parameter
                        // collection.
                        for (int i = 0; i <= aParentGPIs.Count - 1; i++)
                        {
                            p = cmd.CreateParameter();
                            p.ParameterName = "@GPI" + i.ToString();
                            p.DbType = DbType.Int32;
                            p.Value = aParentGPIs[i];
                            cmd.Parameters.Add(p);
                            sReplacementParams.Append(string.Format("{0}{1}", sReplacementParams.Length > 0 ? "," : "", p.ParameterName));
                        } //next i
                    } //end if we have parent grills 

                    //for current grill
                    p = cmd.CreateParameter();
                    p.ParameterName = "@GPI";
                    p.DbType = DbType.Int32;
                    p.Value = GPI;
                    cmd.Parameters.Add(p);
                    sReplacementParams.Append(string.Format("{0}{1}", sReplacementParams.Length > 0 ? "," : "", p.ParameterName));

                    //and put it all together
                    sql = "SELECT GrillePatternQuestionToAnswer.QuestionID, GrillePatternAnswer.* ";
                    //issue 5313 Question Hover Text
                    if (DataAccess.CurrentSchemaVersion >= DBSchemaVersions.GrilleAppTypeAndGrillePatternAnswerHover) //2 extra ms
                    {
                        sql += ",GPAH.Text AS HoverText ";
                    }
                    sql += " FROM ( GrillePatternQuestionToAnswer ";
                    sql += "INNER JOIN GrillePatternAnswer ";
                    sql += "ON GrillePatternQuestionToAnswer.AnswerID = GrillePatternAnswer.AnswerID ) ";
                    //issue 5313 Question Hover Text
                    if (DataAccess.CurrentSchemaVersion >= DBSchemaVersions.GrilleAppTypeAndGrillePatternAnswerHover)//-- 2 extra ms
                    {
                        sql += " LEFT OUTER JOIN GrillePatternAnswerHoverData GPAH ";
                        sql += " ON GrillePatternAnswer.AnswerID=GPAH.AnswerID ";
                    }
                    sql += " WHERE GrillePatternQuestionToAnswer.GPI IN (" + sReplacementParams.ToString() + ")";
                    // Sorting by QuestionID groups all of a question's answers into one run, which
                    // the currentQuestion switch in the loop depends on. Within a run, answers
                    // come in AnswerOrder.
                    sql += " ORDER BY GrillePatternQuestionToAnswer.QuestionID, GrillePatternAnswer.AnswerOrder";
                    cmd.CommandText = sql;

                    bool bCheck_LO_GrillPatternAnswerCDisplay = bUseProductGroups
                        && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.WSIDtoWIDtoGPtoGPQuestiontoGPAnswer, DataAccess.UsedProductGroupObjectFilterTypes);
                    bool bCheck_LO_AnswerDisplay = bUseProductGroups
                        && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.Answer, DataAccess.UsedProductGroupObjectFilterTypes);

                    // Tracks the answer IDs already attached to the current question. It is
                    // cleared each time the question changes, so the same answer can still belong
                    // to two different questions.
                    Dictionary<Guid, bool> oDupDupDict = new Dictionary<Guid, bool>();
                    Question currentQuestion = null;
                    using (IDataReader rdr = cmd.ExecuteReader())
                    {
                        #region rdr loop

                        //critical...do not add indexes as optimization, caused bug issue 5989 by assiging wrong attribute back_end names to stock items
                        int infoLinkIconURLiOrdinal = -1;
                        int infoLinkUrlLiOrdinal = -1;
                        // Records whether each of the two info-link columns is present. As in the
                        // question loop, the ordinals act only as presence flags, and values are
                        // read by name.
                        for (int i = 0; i < rdr.FieldCount; i++)
                        {
                            switch (rdr.GetName(i))
                            {
                                case "InfoLinkIconURL":
                                    infoLinkIconURLiOrdinal = i;
                                    break;
                                case "InfoLinkURL":
                                    infoLinkUrlLiOrdinal = i;
                                    break;
                            }
                        }

                        while (rdr.Read())
                        {
                            //since we already created question objects, we know what question to add
                            //this answer to...so we only need to match by id
                            Guid questionID = ZALDETIA.LocalDataAccess.DBFactory.GetGUID(DataAccess.LocalDataProviderType, ((IDataRecord)rdr)["QuestionID"]);
                            // A new question ID triggers a list lookup and clears the duplicate
                            // set. For example, rows for Q1, Q1, Q2 look up Q1 once and Q2 once.
                            // When the lookup gives null, the row is skipped, currentQuestion
                            // stays null, and the next row looks the ID up again.
                            if ((currentQuestion == null) || (currentQuestion.QuestionID != questionID))
                            {
                                oDupDupDict.Clear();
                                currentQuestion = questions[questionID];
                                if (null == currentQuestion)
                                    continue;
                            }

                            Answer answer = new Answer();
                            answer.ID = new Guid(((IDataRecord)rdr)["AnswerID"].ToString());
                            answer.DisplayName = Translate(((IDataRecord)rdr)["DisplayName"].ToString(), TranslationTables.Answers, answer.ID.ToString(), "DisplayName", DataAccess.EnableTranslator, DataAccess.Translator);
                            if (((IDataRecord)rdr)["HelpImage"] != DBNull.Value)
                            {
                                answer.HelpImage = ((IDataRecord)rdr)["HelpImage"].ToString().Trim();
                                // HasHelp follows the last answer of the question whose HelpImage
                                // is non-null. An image that trims to empty sets it back to false,
                                // and answers with a null image leave it unchanged.
                                currentQuestion.HasHelp = !string.IsNullOrEmpty(answer.HelpImage);
                            }
                            if (((IDataRecord)rdr)["HelpDescription"] != DBNull.Value)
                                answer.HelpDescription = Translate(((IDataRecord)rdr)["HelpDescription"].ToString(), TranslationTables.Answers, answer.ID.ToString(), "HelpDescription", DataAccess.EnableTranslator, DataAccess.Translator).Trim();

                            if (((IDataRecord)rdr)["BackendName"] != DBNull.Value)
                            {
                                answer.BackendName = (String)((IDataRecord)rdr)["BackendName"];
                            }
                            else
                            {
                                // With no stored BackendName, the answer falls back to the raw
                                // DisplayName column, not the translated display name set above.
                                answer.BackendName = (String)(((IDataRecord)rdr)["DisplayName"]);
                            }

                            // A failed read, such as a missing CustomReportValue column, leaves
                            // the property unset and the row still loads.
                            try
                            {
                                if (((IDataRecord)rdr)["CustomReportValue"] != DBNull.Value)
                                {
                                    answer.CustomReportValue = (String)((IDataRecord)rdr)["CustomReportValue"];
                                }
                            }
                            catch
                            {
                            }

                            answer.Order = Convert.ToInt32(((IDataRecord)rdr)["AnswerOrder"]);
                            if (((IDataRecord)rdr)["FloatValue"] != DBNull.Value)
                            {
                                // FloatValue is read as a double and narrowed to float, so values
                                // beyond float precision are rounded.
                                answer.FloatValue = (float)Convert.ToDouble(((IDataRecord)rdr)["FloatValue"]);
                            }
                            // A null StringValue is still passed through Translate. Only a
                            // non-null result overwrites answer.StringValue, so otherwise it keeps
                            // its default.
                            string sValue = (((IDataRecord)rdr)["StringValue"] != DBNull.Value ? ((IDataRecord)rdr)["StringValue"].ToString() : null);
                            sValue = Translate(sValue, TranslationTables.Answers, answer.ID.ToString(), "StringValue", DataAccess.EnableTranslator, DataAccess.Translator);
                            if (sValue != null)
                            {
                                answer.StringValue = sValue;
                            }

                            //issue 5313 Question Hover Text work
                            if (DataAccess.CurrentSchemaVersion >= DBSchemaVersions.GrilleAppTypeAndGrillePatternAnswerHover && ((IDataRecord)rdr)["HoverText"] != DBNull.Value)
                            {
                                answer.HoverText = Translate(((IDataRecord)rdr)["HoverText"].ToString(), TranslationTables.AnswersHoverData, answer.ID.ToString(), "Text", DataAccess.EnableTranslator, DataAccess.Translator);
                            }

                            // InfoLinkURL has its own presence flag and null check. It is
                            // translated only from schema GrillePatternTranslations onward, and
                            // older schemas copy the raw text.
                            if (infoLinkUrlLiOrdinal >= 0 && ((IDataRecord)rdr)["InfoLinkURL"] != DBNull.Value)
                            {
                                if (DataAccess.CurrentSchemaVersion >= DBSchemaVersions.GrillePatternTranslations)
                                {
                                    answer.InfoLinkURL = Translate(((IDataRecord)rdr)["InfoLinkURL"].ToString(), TranslationTables.Answers,
                                        answer.ID.ToString(), "InfoLinkURL", DataAccess.EnableTranslator, DataAccess.Translator);
                                }
                                else
                                {
                                    answer.InfoLinkURL = ((IDataRecord)rdr)["InfoLinkURL"].ToString();
                                }
                            }

                            // The InfoLinkIconURL presence flag also governs the tooltip column,
                            // which is read by name within this block without a presence check of
                            // its own.
                            if (infoLinkIconURLiOrdinal >= 0)
                            {
                                if (DataAccess.CurrentSchemaVersion >= DBSchemaVersions.GrillePatternTranslations)
                                {
                                    if (((IDataRecord)rdr)["InfoLinkIconURL"] != DBNull.Value)
                                    {
                                        answer.InfoLinkIconURL = Translate(((IDataRecord)rdr)["InfoLinkIconURL"].ToString(), TranslationTables.Answers,
                                            answer.ID.ToString(), "InfoLinkIconURL", DataAccess.EnableTranslator, DataAccess.Translator);
                                    }

                                    if (((IDataRecord)rdr)["InfoLinkToolTipMessage"] != DBNull.Value)
                                    {
                                        answer.InfoLinkToolTipMessage = Translate(((IDataRecord)rdr)["InfoLinkToolTipMessage"].ToString(), TranslationTables.Answers,
                                            answer.ID.ToString(), "InfoLinkToolTipMessage", DataAccess.EnableTranslator, DataAccess.Translator);
                                    }
                                }
                                else
                                {
                                    if (((IDataRecord)rdr)["InfoLinkIconURL"] != DBNull.Value)
                                    {
                                        answer.InfoLinkIconURL = ((IDataRecord)rdr)["InfoLinkIconURL"].ToString();
                                    }

                                    if (((IDataRecord)rdr)["InfoLinkToolTipMessage"] != DBNull.Value)
                                    {
                                        answer.InfoLinkToolTipMessage = ((IDataRecord)rdr)["InfoLinkToolTipMessage"].ToString();
                                    }
                                }
                            }

                            // Same two-step lookup as for questions: the answer-specific key under
                            // this pattern, window and style is tried first, and the plain Answer
                            // key is tried only while the result is still NotFiltered.
                            FilteringTypes ftA_Gptq = FilteringTypes.NotFiltered;
                            answer.ActiveProductGroup = null; //not needed to note which group was used to define the filter type

                            if (bCheck_LO_GrillPatternAnswerCDisplay)
                            {
                                // The key includes currentQuestion.QuestionID, so the same answer
                                // under two questions can get different filter types.
                                oProductGroupKey.SetData(LinkedObjectsForProductGroups.WSIDtoWIDtoGPtoGPQuestiontoGPAnswer, WSID, WID, GPI, currentQuestion.QuestionID, answer.ID);
                                ftA_Gptq = GetObjectFilterType(DataAccess, oProductGroupKey, answer);
                            }
                          
                            if (bCheck_LO_AnswerDisplay && ftA_Gptq == FilteringTypes.NotFiltered)
                            {
                                oProductGroupKey.SetData(LinkedObjectsForProductGroups.Answer, answer.ID);
                                ftA_Gptq = GetObjectFilterType(DataAccess, oProductGroupKey, answer);
                            }
                          
                            answer.FilterType = ftA_Gptq;

                            // Answers keep their stored Visible flag in every mode. This loop has
                            // no remote-mode step, unlike the question loop.
                            bool bVisible = Convert.ToBoolean(Convert.ToInt32(((IDataRecord)rdr)["Visible"]));
                            answer.Visible = bVisible;
                            answer.DefaultVisible = bVisible;


                            //mantis 18563: after clearing a window all the questions/choices are there.
                            //Repeated answers in the GrillePatternQuestionToAnswer table cause cache loss, so detect dupes per question.
                            if (!oDupDupDict.ContainsKey(answer.ID))
                            {
                                // Only the first row for an answer ID within a question is added,
                                // and because rows are sorted by AnswerOrder, that row has the
                                // lowest order. For example, an answer linked through both a
                                // parent pattern and the current pattern appears once.
                                currentQuestion.Answers.Add(answer);
                                oDupDupDict[answer.ID] = true; //mantis 0018698: cache loss when switching to export and selecting a report
                            }

                        }
                        #endregion
                    }
                }
            }

            // The list is returned even when empty. Without questions, neither the
            // defines-standard nor the answer query runs.
            return questions;
        }

        /// <summary>
        /// Walks the ParentGrillePatternID chain upward from GPI. The list is ordered nearest
        /// parent first, excludes GPI itself, and is empty when GPI has no parent. Schemas before
        /// GrilleStandardization have no parent column, so null is returned there.
        /// </summary>
        internal static List<Int32> GetParentGrillePatternIDs(int GPI, IDbConnection Connection, bool RemoteMode, DBSchemaVersions SchemaVersion)
        {
            // Returns null for schemas without a parent column. Callers treat null and an empty
            // list alike: no parent parameters are added.
            if (SchemaVersion < DBSchemaVersions.GrilleStandardization)
            {
                return null;
            }

            string sql = "";
            Int32 parentGPI;
            IDbDataParameter p;
            List<Int32> parentGPIs = new List<Int32>();

            //for parent grills

            sql = "SELECT ParentGrillePatternID FROM GrillePattern WHERE gpi=@GPI";

            using (IDbCommand cmd = Connection.CreateCommand())
            {
                cmd.CommandType = CommandType.Text;
                cmd.CommandText = sql;
                // The walk starts at GPI itself, and each round queries the parent of the ID found
                // in the round before. GPI itself never goes into the list.
                parentGPI = GPI;
                do
                {
                    p = cmd.CreateParameter();
                    p.ParameterName = "@GPI";
                    p.DbType = DbType.Int32;
                    p.Value = parentGPI;
                    // The parameter is recreated and the collection cleared each round, so the
                    // command always carries exactly one @GPI, set to the ID being looked up.
                    cmd.Parameters.Clear();
                    cmd.Parameters.Add(p);

                    // Setting -1 before reading ends the loop when no row matches. For example, a
                    // stale parent ID that no longer exists stops the walk.
                    parentGPI = -1;
                    using (IDataReader rdr = cmd.ExecuteReader())
                    {
                        while (rdr.Read())
                        {
                            // For example, with 20→12, 12→7 and 7 having a null parent, the rounds
                            // add 12, then 7, then stop, which gives [12, 7].
                            if (((IDataRecord)rdr)["ParentGrillePatternID"] != DBNull.Value)
                            {
                                parentGPI = Convert.ToInt32(((IDataRecord)rdr)["ParentGrillePatternID"]);
                                parentGPIs.Add(parentGPI);
                            }
                            else
                            {
                                parentGPI = -1;
                                break;
                            }
                        }
                    }

                } while (parentGPI >= 0);
            }

            return parentGPIs;
        }

        /// <summary>
        /// Returns the parent IDs as a comma-separated string, nearest parent first, without GPI
        /// itself. Two parents give "12,7", for example. The result is empty when there are no
        /// parents or the schema is older than GrilleStandardization.
        /// </summary>
        internal static string GetParentGrillePatternIDString(int GPI, IDbConnection Connection, bool RemoteMode, DBSchemaVersions SchemaVersion)
        {
            // Each ID is appended with a comma only after the first, so [12, 7] becomes "12,7" and
            // an empty or null list becomes an empty string.
            System.Text.StringBuilder sb = new System.Text.StringBuilder(10);
            //for parent grills
            List<Int32> parentGPIs;

            // When the schema predates GrilleStandardization, the lookup is skipped and the empty
            // builder is returned.
            if (SchemaVersion >= DBSchemaVersions.GrilleStandardization)
            {
                parentGPIs = GetParentGrillePatternIDs(GPI, Connection, RemoteMode, SchemaVersion);

                if (parentGPIs != null)
                {
                    foreach (int parent in parentGPIs)
                    {
                        if (sb.Length > 0)
                        {
                            sb.Append(",");
                        }
                        sb.Append(parent.ToString());
                    }
                }
            }

            // The string holds only parent IDs. Callers that need the pattern itself must add GPI
            // on their own.
            return sb.ToString();
        }
    }
}
