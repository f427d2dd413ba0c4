/*
 * Loads the extensible mull configuration for one window set and one mull orientation into a Mull,
 * and supplies a Translate helper used for every display string it reads. Up to six queries run in
 * a fixed order: mull options, then questions, mull-to-question links, answers, question-to-answer
 * links and finally mull value IDs. If no options are found, none of the later queries run.
 * ID-keyed dictionaries carry rows from one query to the next, and questions and answers are
 * cloned as they are attached so each mull and question owns its own copy. A single product group
 * key is reused and overwritten for every product group and centralized filter lookup.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.ProductGroups;
using ZALDETIA.CommonLibrary.CentralizedProductFiltering;
using ZALDETIA.User;

namespace WeltaRia.Data
{
	internal partial class DataAccessStatic
	{

        //Loads Extensible Mull Options, Questions and Answers based on the MullOrientation and WindowSet ID.
        //If the type is the door or window extensible mull, then only extensible mull options based on that orientation are loaded.
        #region LoadExtensibleMullOptions
        internal static void LoadExtensibleMullOptions(Mull mull, int WSID, MullOrientations type, bool bUseProductGroups, ZALDETIA.CommonLibrary.ProductGroups.ProductGroupKey oProductGroupKey, IDbConnection PPlusConnection, LinkedObjectsForProductGroupsFlags UsedProductGroupObjectFilterTypes, DBSchemaVersions DatabaseSchemaVersion, Guid ClientID, string BizSegmentCode, ZALDETIA.CommonLibrary.ProductGroups.clsProductGroupsHelper ProductGroupHelper, Hashtable ProductGroupHashtable, bool EnableTranslator, Translator Translator, ZALDETIA.CommonLibrary.CentralizedProductFiltering.CentralizedProductFilterRuleSet cpfRuleSets)
        {
            string sSqlStatement;
            // One reader variable is reused by every query below. Each using block disposes it
            // before the next query assigns it again.
            IDataReader oResults = null;
            List<MullOption> lstMullOptions = new List<MullOption>();
            MullOption oMullOption = null;

            // Maps MullID to its loaded option. Later queries use it to skip link rows for mulls
            // that were not loaded, and to append MullValueIDs to the right option.
            var dicMullID = new Dictionary<int, MullOption>();

            // Two-level map of MullID, then QuestionID, to the per-mull clone of a question. The
            // answer-link query uses it to find the exact copy that should receive each answer.
            var dicQuestionInfo = new Dictionary<int, Dictionary<int, ExtensibleMullQuestion>>();

            int intMullID;
            // Test to see if if any of the extensible mull object types are on.  We don't need to check product group usage
            // for any extensible mull object types that are off.
            bool bUseMullProductGroups = bUseProductGroups && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.MullOption, UsedProductGroupObjectFilterTypes);
            // Each flag requires product groups to be enabled and that object type to be in use,
            // so lookups for unused types are skipped entirely.
            bool bUseMullWindowSetProductGroups = bUseProductGroups && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.WindowSetIDToMull, UsedProductGroupObjectFilterTypes);
            bool bUseMQProductGroups = bUseProductGroups && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.MullQuestion, UsedProductGroupObjectFilterTypes);
            bool bUseMAProductGroups = bUseProductGroups && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.MullAnswer, UsedProductGroupObjectFilterTypes);

            //Filtering is determined not only by the product group usage but by
            //probing the cpf rule sets to see if there are any rules for the mull objects.
            bool bUseMQOrientationCPFRules = false;
            // These two rule kinds are orientation specific. Door uses the H filter types and
            // every other orientation uses the V types.
            bool bUseMQBasedCPFRules = false;
            if (type == MullOrientations.Door)
            {
                // Every CPF flag needs a non-null rule set with at least one rule, so a null or
                // empty cpfRuleSets switches all centralized filtering off.
                bUseMQOrientationCPFRules = cpfRuleSets != null && cpfRuleSets.Count > 0 && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.MullOptionH, cpfRuleSets.UsedFilterTypes);
                bUseMQBasedCPFRules = cpfRuleSets != null && cpfRuleSets.Count > 0 && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.MullOptionAnswerH, cpfRuleSets.UsedFilterTypes);
            }
            else
            {
                bUseMQOrientationCPFRules = cpfRuleSets != null && cpfRuleSets.Count > 0 && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.MullOptionV, cpfRuleSets.UsedFilterTypes);
                bUseMQBasedCPFRules = cpfRuleSets != null && cpfRuleSets.Count > 0 && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.MullOptionAnswerV, cpfRuleSets.UsedFilterTypes);
            }


            // Question rules and question-to-answer rules do not depend on orientation, so they
            // are probed once for both cases.
            bool bUseMQCPFRules = cpfRuleSets != null && cpfRuleSets.Count > 0 && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.MullQuestion, cpfRuleSets.UsedFilterTypes);
            bool bUseMAOrientationCPFRules = cpfRuleSets != null && cpfRuleSets.Count > 0 && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.MullQuestionToAnswer, cpfRuleSets.UsedFilterTypes);


            // The rule hash is built only when at least one CPF rule kind applies. The key is
            // passed by ref, so this call may replace the key object used by every later lookup.
            if (bUseMQOrientationCPFRules | bUseMQBasedCPFRules | bUseMQCPFRules | bUseMAOrientationCPFRules)
            {
                //If we need to filter anything we need to build the product filter rules out so the cpf determine
                //function is available to the following code.
                BuildProductFilterRulesHash(cpfRuleSets, ref oProductGroupKey);
            }


            using (var cmd = PPlusConnection.CreateCommand())
            {
                // Every command gets this setup call with WSID and type. Each query below filters
                // on @WSID and @Orientation.
                SetupCommandForExtensibleMullOptions(cmd, PPlusConnection, WSID, type);

                sSqlStatement = "SELECT M.MullID,M.Visible,M.DisplayName,M.BackendName ";
                // HelpImage and HelpDescription are selected only on schemas at or above
                // MullHelpImages. The read further down uses the same check, so it never asks for
                // a column that was not selected.
                if (DatabaseSchemaVersion >= DBSchemaVersions.MullHelpImages)
                {
                    sSqlStatement += ",M.HelpImage,M.HelpDescription ";
                }
                sSqlStatement +="FROM Mulls M INNER JOIN MullsToWindowSets MTWS ON M.MullID = MTWS.MullID " +
                            "WHERE MTWS.WindowSetID = @WSID AND M.Orientation = @Orientation";

                cmd.CommandText = sSqlStatement;

                using (oResults = cmd.ExecuteReader())
                {
                    while (oResults.Read())
                    {

                        oMullOption = new MullOption();
                        intMullID = Convert.ToInt32(oResults["MullID"]);
                        oMullOption.MullID = intMullID;

                        // Determine coloumn values
                        if (oResults["Visible"] != DBNull.Value)
                            oMullOption.Visible = Convert.ToBoolean(oResults["Visible"]);

                        // DisplayName is translated with the MullID string as the key and
                        // "DisplayName" as the column, and falls back to the stored text when
                        // translation is off.
                        oMullOption.DisplayName = Translate(oResults["DisplayName"].ToString(), TranslationTables.Mulls,oMullOption.MullID.ToString(),"DisplayName", EnableTranslator, Translator);

                        // A null BackendName falls back to the already translated DisplayName.
                        if (oResults["BackendName"] != DBNull.Value)
                            oMullOption.BackendName = oResults["BackendName"].ToString();
                        else
                            oMullOption.BackendName = oMullOption.DisplayName;

                        oMullOption.Orientation = type;

                        // The filter type is built up in stages: mull product group, then
                        // window-set-to-mull product group, then orientation rule, then per-mull
                        // rule. Each enabled stage may overwrite the previous result.
                        FilteringTypes FilterType = FilteringTypes.NotFiltered;
                        oMullOption.ActiveProductGroup = null;
                        if (bUseMullProductGroups)
                        {
                            // SetData rewrites the one shared key, so its contents only matter for
                            // the lookup that immediately follows.
                            oProductGroupKey.SetData(LinkedObjectsForProductGroups.MullOption, oMullOption.MullID);
                            FilterType = ProductGroupHelper.GetObjectFilterType(ProductGroupHashtable, oProductGroupKey, ClientID, BizSegmentCode, oMullOption);
                        }
                        // The mull and window set link is the fallback. It is consulted only when
                        // the mull-only lookup left the option NotFiltered.
                        if (bUseMullWindowSetProductGroups && FilterType == FilteringTypes.NotFiltered)
                        {
                            oProductGroupKey.SetData(LinkedObjectsForProductGroups.WindowSetIDToMull, WSID, oMullOption.MullID);
                            FilterType = ProductGroupHelper.GetObjectFilterType(ProductGroupHashtable, oProductGroupKey, ClientID, BizSegmentCode, oMullOption);
                        }

                        if (bUseMQOrientationCPFRules)
                        {
                            // The orientation rule key carries no IDs, so it gives the same result
                            // for every option in this load. When enabled, it replaces whatever
                            // the product group lookups decided.
                            LinkedObjectsForProductGroups objectType = (type == MullOrientations.Door) ? LinkedObjectsForProductGroups.MullOptionH : LinkedObjectsForProductGroups.MullOptionV;
                            oProductGroupKey.SetData(objectType, null, null, null, null);
                            FilterType = cpfRuleSets.DetermineObjectRuleFilterType(oProductGroupKey);
                        }
                        // The per-mull rule is checked only while the option is still NotFiltered or
                        // ShowedByCentralizedProductRules. A Deny from the orientation rule therefore stands.
                        if ((FilterType == FilteringTypes.NotFiltered || FilterType == FilteringTypes.ShowedByCentralizedProductRules) && bUseMQBasedCPFRules)
                        {
                            LinkedObjectsForProductGroups objectType;
                            // Example: if the orientation rule returns
                            // ShowedByCentralizedProductRules, this per-mull rule keyed by the
                            // MullID is consulted and its result becomes the option's final filter
                            // type.
                            objectType = (type == MullOrientations.Door) ? LinkedObjectsForProductGroups.MullOptionAnswerH : LinkedObjectsForProductGroups.MullOptionAnswerV;
                            oProductGroupKey.SetData(objectType, null, null, null, oMullOption.MullID);
                            FilterType = cpfRuleSets.DetermineObjectRuleFilterType(oProductGroupKey);
                        }
                        // NotFiltered means no filter applied, and the check at 125 treats it the same
                        // as ShowedByCentralizedProductRules.
                        oMullOption.FilterType = FilterType;


                        // Set additional column values based upon the Schema Version
                        if (DatabaseSchemaVersion >= DBSchemaVersions.MullHelpImages)
                        {
                            // This sits inside the same schema check as the SELECT addition, so
                            // the columns exist here. Null values leave the option's existing
                            // HelpImage and HelpDescription as they were.
                            if (oResults["HelpImage"] != DBNull.Value)
                                oMullOption.HelpImage = Convert.ToString(oResults["HelpImage"]);

                            if (oResults["HelpDescription"] != DBNull.Value)
                                oMullOption.HelpDescription = Translate(oResults["HelpDescription"].ToString(), TranslationTables.Mulls, intMullID.ToString(), "HelpDescription", EnableTranslator, Translator);
                        }

                        // The list keeps every row in reader order. The dictionary entry below is
                        // written with the indexer, so a repeated MullID would replace that entry
                        // instead of throwing.
                        lstMullOptions.Add(oMullOption);
                        // Starts each option with an empty list so the mull value query at the end
                        // can append to it without a null check.
                        oMullOption.MullValueIDs = new List<Guid>();

                        dicMullID[intMullID] = oMullOption;
                    }
                }
            }//via using


            mull.MullOptions = lstMullOptions;
            // Questions and answers are loaded only when at least one option was read. Otherwise
            // MullOptionToQuestions and Questions are not assigned here.
            if (mull.MullOptions != null && mull.MullOptions.Count > 0)
            {
                ExtensibleMullQuestionList questions = new ExtensibleMullQuestionList();
                // Every loaded option gets an empty question ID list up front, so the link query
                // can cast and append without checking that the key exists.
                mull.MullOptionToQuestions = new Hashtable(mull.MullOptions.Count);

                foreach (MullOption oMO in mull.MullOptions)
                {
                    mull.MullOptionToQuestions.Add(oMO.MullID, new List<int>());
                }

                int intQuestionID;

                var dicQuestions = new Dictionary<int, ExtensibleMullQuestion>();

                using (var cmd = PPlusConnection.CreateCommand())
                {
                    SetupCommandForExtensibleMullOptions(cmd, PPlusConnection, WSID, type);

                    // Optional columns are appended to the SELECT list by schema version, and the
                    // reads below repeat those same version checks.
                    sSqlStatement = "SELECT MQ.QuestionID,MQ.Visible,MQ.DisplayName,MQ.QuestionType,MQ.ConvertUOM,MQ.CausesRedraw,MQ.CallQuestionChangeLogic," +
                                    "MQ.QuestionOrder,MQ.BackendName,MQ.IncludeInAttributeDisplay,MQ.DefaultAnswer";

                    if (DatabaseSchemaVersion >= DBSchemaVersions.ConsistencyChecks) //Version 43.2 = PPlus 2008
                    {
                        sSqlStatement += ",MQ.ConsistencyCheck,MQ.ConsistencyCheckLockedForExternal";
                    }

                    if (DatabaseSchemaVersion >= DBSchemaVersions.ShortSideAndRadiusDimensionFiltering)
                    {
                        sSqlStatement += ",MQ.AllowDrawingPreview";
                    }

                        // The IN subquery returns each question linked to any mull of this window
                        // set and orientation once, even when several mulls share it. Per-mull
                        // copies are made later from this single row.
                        sSqlStatement += " FROM MullQuestions MQ " +
                                    "WHERE MQ.QuestionID IN (" +
                                    "SELECT MQ2.QuestionID " +
                                    "FROM ((MullQuestions MQ2 " +
                                    "INNER JOIN MullsToMullQuestions MTMQ ON MQ2.QuestionID = MTMQ.QuestionID) " +
                                    "INNER JOIN Mulls M ON M.MullID = MTMQ.MullID) " +
                                    "INNER JOIN MullsToWindowSets MTWS ON M.MullID = MTWS.MullID " +
                                    "WHERE MTWS.WindowSetID = @WSID AND M.Orientation = @Orientation)";

                    cmd.CommandText = sSqlStatement;

                    using (oResults = cmd.ExecuteReader())
                    {
                        while (oResults.Read())
                        {
                            ExtensibleMullQuestion oMQ = new ExtensibleMullQuestion();
                            
                            intQuestionID = Convert.ToInt32(oResults["QuestionID"]);
                            oMQ.IntQuestionID = intQuestionID;

                            if (oResults["Visible"] != DBNull.Value)
                                oMQ.Visible = Convert.ToBoolean(oResults["Visible"]);

                            // Questions are translated against the MullQuestions table, keyed by
                            // the question ID.
                            oMQ.DisplayName = Translate(oResults["DisplayName"].ToString(),TranslationTables.MullQuestions,oMQ.IntQuestionID.ToString(),"DisplayName", EnableTranslator, Translator);

                            if (oResults["BackendName"] != DBNull.Value)
                                oMQ.BackendName = oResults["BackendName"].ToString();
                            else
                                oMQ.BackendName = oResults["DisplayName"].ToString();

                            if (oResults["ConvertUOM"] != DBNull.Value)
                                oMQ.UOMConversion = Convert.ToBoolean(oResults["ConvertUOM"]);

                            if (oResults["CausesRedraw"] != DBNull.Value)
                                oMQ.CausesRedraw = Convert.ToBoolean(oResults["CausesRedraw"]);

                            if (oResults["CallQuestionChangeLogic"] != DBNull.Value)
                                oMQ.CallQuestionChangeLogic = Convert.ToBoolean(oResults["CallQuestionChangeLogic"]);

                            if (oResults["QuestionOrder"] != DBNull.Value)
                                oMQ.QuestionOrder = Convert.ToInt32(oResults["QuestionOrder"]);

                            // Set additional column values based upon the Schema Version
                            if (DatabaseSchemaVersion >= DBSchemaVersions.ConsistencyChecks) //Version 43.2 = PPlus 2008
                            {
                                if (oResults["IncludeInAttributeDisplay"] != DBNull.Value)
                                    oMQ.IncludeInAttributeDisplay = Convert.ToBoolean(oResults["IncludeInAttributeDisplay"]);

                                if (oResults["ConsistencyCheck"] != DBNull.Value)
                                    oMQ.CheckConsistency = Convert.ToBoolean(oResults["ConsistencyCheck"]);

                                if (oResults["ConsistencyCheckLockedForExternal"] != DBNull.Value)
                                    oMQ.InconsistencyCheckLocked = Convert.ToBoolean(oResults["ConsistencyCheckLockedForExternal"]);
                            }
                            else
                            {
                                if (oResults["IncludeInAttributeDisplay"] != DBNull.Value)
                                    oMQ.IncludeInAttributeDisplay = Convert.ToBoolean(oResults["IncludeInAttributeDisplay"]);
                            }

                            if (oResults["QuestionType"] != DBNull.Value)
                                oMQ.QuestionType = (QuestionTypes)Convert.ToInt32(oResults["QuestionType"]);

                            // AllowDrawingPreview is read only when the schema added that column
                            // to the SELECT. The version check comes first, so the column lookup
                            // is never reached on older schemas.
                            if (DatabaseSchemaVersion >= DBSchemaVersions.ShortSideAndRadiusDimensionFiltering && oResults["AllowDrawingPreview"] != DBNull.Value)
                                oMQ.AllowDrawingPreview = Convert.ToBoolean(oResults["AllowDrawingPreview"]);

                            FilteringTypes FilterType = FilteringTypes.NotFiltered;
                            oMQ.ActiveProductGroup = null;
                            // A question is first filtered by product group.
                            if (bUseMQProductGroups)
                            {
                                oProductGroupKey.SetData(LinkedObjectsForProductGroups.MullQuestion, oMQ.IntQuestionID);
                                FilterType = ProductGroupHelper.GetObjectFilterType(ProductGroupHashtable, oProductGroupKey, ClientID, BizSegmentCode, oMQ);
                            }

                            // When question CPF rules are in use, the rule result replaces the
                            // product group result, whatever that result was.
                            if (bUseMQCPFRules)
                            {
                                oProductGroupKey.SetData(LinkedObjectsForProductGroups.MullQuestion, null, null, oMQ.IntQuestionID, null);
                                FilterType = cpfRuleSets.DetermineObjectRuleFilterType(oProductGroupKey);
                            }
                            oMQ.FilterType = FilterType;


                            // A null DefaultAnswer becomes an empty string. The stored text is
                            // turned into a default answer only at the end, after all answers have
                            // been attached.
                            string sDefault = String.Empty;
                            if (oResults["DefaultAnswer"] != DBNull.Value)
                                sDefault = oResults["DefaultAnswer"].ToString();
                            oMQ.DefaultAnswer = sDefault;

                            // This dictionary holds the single template for each question. The
                            // link query below clones it for every mull that uses it.
                            dicQuestions[intQuestionID] = oMQ;
                        }
                    }
                }//via using

                //Add MullsToMullOptions relationship to MullOptions.
                //Each option stores which question ID it is used in.  When the loops above
                //are done it will have all question ids used.
                sSqlStatement = "SELECT MTMQ.MullID,MTMQ.QuestionID FROM ((MullQuestions MQ " +
                                    "INNER JOIN MullsToMullQuestions MTMQ ON MQ.QuestionID = MTMQ.QuestionID)" +
                                    "INNER JOIN Mulls M ON M.MullID = MTMQ.MullID) " +
                                    "INNER JOIN MullsToWindowSets MTWS ON M.MullID = MTWS.MullID " +
                                    "WHERE MTWS.WindowSetID = @WSID AND M.Orientation = @Orientation "+
                                    "ORDER BY MQ.QuestionOrder";

                // The link rows are ordered by QuestionOrder, so each option's question ID list
                // and the shared questions list are filled in question order.
                using (var cmd = PPlusConnection.CreateCommand())
                {
                    SetupCommandForExtensibleMullOptions(cmd, PPlusConnection, WSID, type);

                    cmd.CommandText = sSqlStatement;

                    using (oResults = cmd.ExecuteReader())
                    {
                        while (oResults.Read())
                        {
                            intMullID = Convert.ToInt32(oResults["MullID"]);
                            intQuestionID = Convert.ToInt32(oResults["QuestionID"]);

                            // Links to mulls or questions that were not loaded above are ignored.
                            if (dicMullID.ContainsKey(intMullID) && dicQuestions.ContainsKey(intQuestionID))
                            {
                                // Each mull gets its own clone so MullOptionID and the answer list
                                // are per mull. Example: if question 7 is linked to mulls 3 and 5,
                                // two clones are stored, at dicQuestionInfo[3][7] and at
                                // dicQuestionInfo[5][7].
                                ExtensibleMullQuestion oMQ = (ExtensibleMullQuestion)dicQuestions[intQuestionID].Clone();

                                oMQ.MullOptionID = intMullID;
                                ((List<int>)mull.MullOptionToQuestions[intMullID]).Add(intQuestionID);
                                questions.Add(oMQ);
                                //the query has the key MTMQ.MullID and MTMQ.QuestionID unique and Question ID is already unique by itself
                                //so there is no risk that any of them are being overwritten
                                Dictionary<int, ExtensibleMullQuestion> _dicQuestions;
                                // Gets or creates the inner question map for this mull.
                                if (dicQuestionInfo.ContainsKey(intMullID))
                                {
                                    _dicQuestions = dicQuestionInfo[intMullID];
                                }
                                else
                                {
                                    _dicQuestions = new Dictionary<int, ExtensibleMullQuestion>();
                                    dicQuestionInfo[intMullID] = _dicQuestions;
                                }
                                _dicQuestions[intQuestionID] = oMQ;
                            }
                        }
                    }

                }//via using

                        
                //This will be cloned into the corrext questions later, so multiple question per answer are handled 
                var dicAnswerInfo = new Dictionary<int, ExtensibleMullAnswer>();
                // Answers are read once each into dicAnswerInfo and then cloned into every
                // question that uses them, so one answer can serve several questions.
                int intAnswerID;
                ExtensibleMullAnswer oMA;

                sSqlStatement = "SELECT MA.AnswerID,MA.Visible,MA.DisplayName,MA.BackendName,MA.StringValue,MA.FloatValue,MA.AnswerOrder,MA.HelpImage,MA.HelpDescription,MA.CustomReportValue " +
                                    "FROM MullAnswers MA " +
                                    "WHERE MA.AnswerID IN (" +
                                    "SELECT MA2.AnswerID " +
                                    "FROM ((MullAnswers MA2 " +
                                    "INNER JOIN MullQuestionsToMullAnswers MQTMA ON MA2.AnswerID = MQTMA.AnswerID) " +
                                    "INNER JOIN Mulls M ON M.MullID = MQTMA.MullID) " +
                                    "INNER JOIN MullsToWindowSets MTWS ON M.MullID = MTWS.MullID " +
                                    "WHERE MTWS.WindowSetID = @WSID AND M.Orientation = @Orientation)";

                        using (var cmd = PPlusConnection.CreateCommand())
                        {
                            // The answer SELECT list has no schema-dependent columns, so the reads
                            // below use column ordinals instead of names.
                            SetupCommandForExtensibleMullOptions(cmd, PPlusConnection, WSID, type);

                            cmd.CommandText = sSqlStatement;

                            using (oResults = cmd.ExecuteReader())
                            {
                                while (oResults.Read())
                                {
                                    oMA = new ExtensibleMullAnswer();
                                    // The index follows the SELECT column order: AnswerID,
                                    // Visible, DisplayName, BackendName, StringValue, FloatValue,
                                    // AnswerOrder, HelpImage, HelpDescription, CustomReportValue.
                                    // Reordering that list means reordering these reads.
                                    int index = 0;

                                    intAnswerID = Convert.ToInt32(oResults[index++]);
                                    oMA.IntID = intAnswerID;

                                    object oTest = oResults[index++];
                                    if (oTest != DBNull.Value)
                                        oMA.Visible = Convert.ToBoolean(oTest);
                                    
                                    string sDisplayName = oResults[index++].ToString();
                                    oMA.DisplayName = Translate(sDisplayName, TranslationTables.MullAnswers, oMA.IntID.ToString(), "DisplayName", EnableTranslator, Translator);

                                    oTest = oResults[index++];
                                    // A null BackendName falls back to the untranslated display
                                    // name that was read just above.
                                    oMA.BackendName = (oTest == DBNull.Value) ? sDisplayName : Convert.ToString(oTest);

                                    oTest = oResults[index++];
                                    // A null StringValue is passed on as null. With translation
                                    // off, Translate returns it unchanged, and the check below
                                    // then leaves oMA.StringValue as it was.
                                    string sStringValue = (oTest == DBNull.Value) ? null : oTest.ToString();
                                    sStringValue = Translate(sStringValue, TranslationTables.MullAnswers, oMA.IntID.ToString(), "StringValue", EnableTranslator, Translator);
                                    if (sStringValue != null) 
                                        oMA.StringValue = sStringValue;

                                    oTest = oResults[index++];
                                    // FloatValue is converted to single precision.
                                    if (oTest != DBNull.Value)
                                        oMA.FloatValue = Convert.ToSingle(oTest);

                                    oTest = oResults[index++];
                                    if (oTest != DBNull.Value)
                                        oMA.Order = Convert.ToInt32(oTest);

                                    oTest = oResults[index++];
                                    if (oTest != DBNull.Value)
                                        oMA.HelpImage = Convert.ToString(oTest);

                                    oTest = oResults[index++];
                                    if (oTest != DBNull.Value)
                                        oMA.HelpDescription = Translate(oTest.ToString(), TranslationTables.MullAnswers, intAnswerID.ToString(), "HelpDescription", EnableTranslator, Translator);

                                    oTest = oResults[index++];
                                    if (oTest != DBNull.Value)
                                        oMA.CustomReportValue = Convert.ToString(oTest);

                                    FilteringTypes FilterType = FilteringTypes.NotFiltered;
                                    oMA.ActiveProductGroup = null;
                                    // Answers are filtered here by product group only. Centralized
                                    // rules for answers need the owning question's ID, so they are
                                    // applied later, per link.
                                    if (bUseMAProductGroups)
                                    {
                                        oProductGroupKey.SetData(LinkedObjectsForProductGroups.MullAnswer, oMA.IntID);
                                        FilterType = ProductGroupHelper.GetObjectFilterType(ProductGroupHashtable, oProductGroupKey, ClientID, BizSegmentCode, oMA);
                                    }
                                    oMA.FilterType = FilterType;

                                    dicAnswerInfo[intAnswerID] = oMA;
                                }
                            }
                        }

                //Now fill in mull question's answers lists

                sSqlStatement = "SELECT MQTMA.MullID, MQTMA.QuestionID, MQTMA.AnswerID FROM ((MullAnswers MA " +
                                    "INNER JOIN MullQuestionsToMullAnswers MQTMA ON MA.AnswerID = MQTMA.AnswerID)" +
                                    "INNER JOIN Mulls M ON M.MullID = MQTMA.MullID) " +
                                    "INNER JOIN MullsToWindowSets MTWS ON M.MullID = MTWS.MullID " +
                                    "WHERE MTWS.WindowSetID = @WSID AND M.Orientation = @Orientation "+
                                    "ORDER BY MA.AnswerOrder";
                
                // Link rows are ordered by AnswerOrder, so each question's answer list is filled
                // in answer order.
                using (var cmd = PPlusConnection.CreateCommand())
                {
                    SetupCommandForExtensibleMullOptions(cmd, PPlusConnection, WSID, type);

                    cmd.CommandText = sSqlStatement;

                    using (oResults = cmd.ExecuteReader())
                    {
                        while (oResults.Read())
                        {
                            intMullID = Convert.ToInt32(oResults["MullID"]);
                            intQuestionID = Convert.ToInt32(oResults["QuestionID"]);

                            intAnswerID = Convert.ToInt32(oResults["AnswerID"]);

                            // Besides checking that the mull, question and answer were all loaded,
                            // the last two checks require that this question was linked to this
                            // mull, so only an existing per-mull clone receives the answer.
                            if (dicMullID.ContainsKey(intMullID) && dicQuestions.ContainsKey(intQuestionID) &&
                                dicAnswerInfo.ContainsKey(intAnswerID) && dicQuestionInfo.ContainsKey(intMullID) && dicQuestionInfo[intMullID].ContainsKey(intQuestionID))
                            {
                                // The answer is cloned for each question, so the filter type set
                                // just below affects only this question's copy.
                                dicQuestionInfo[intMullID][intQuestionID].Answers.Add(dicAnswerInfo[intAnswerID].Clone());
                                // The question-to-answer rule runs only while the owning question
                                // is NotFiltered or ShowedByCentralizedProductRules. Otherwise the
                                // answer keeps its product group filter type.
                                if ((dicQuestionInfo[intMullID][intQuestionID].FilterType == FilteringTypes.NotFiltered ||
                                    dicQuestionInfo[intMullID][intQuestionID].FilterType == FilteringTypes.ShowedByCentralizedProductRules) &&
                                    bUseMAOrientationCPFRules)
                                {
                                    oProductGroupKey.SetData(LinkedObjectsForProductGroups.MullQuestionToAnswer, null, null, intQuestionID, intAnswerID);
                                    // The rule key holds the question ID and the answer ID, so the
                                    // same answer can get different filter types under different
                                    // questions.
                                    dicQuestionInfo[intMullID][intQuestionID].Answers.AnswerWithID(intAnswerID).FilterType = cpfRuleSets.DetermineObjectRuleFilterType(oProductGroupKey);
                                }
                            }
                        }
                    }
                }//via using


                //Fill in MullSetups' MullValueIDs lists

                sSqlStatement = "SELECT MTMV.MullID,MTMV.MullValueID FROM (MullsToMullValues MTMV " +
                    "INNER JOIN Mulls M ON M.MullID = MTMV.MullID) " +
                    "INNER JOIN MullsToWindowSets MTWS ON M.MullID = MTWS.MullID " +
                    "WHERE MTWS.WindowSetID = @WSID AND M.Orientation = @Orientation";


                    // Collects the mull value GUIDs for each loaded option, using the lists
                    // created when the options were read.
                    using (var cmd = PPlusConnection.CreateCommand())
                    {
                        SetupCommandForExtensibleMullOptions(cmd, PPlusConnection, WSID, type);

                        cmd.CommandText = sSqlStatement;

                        using (oResults = cmd.ExecuteReader())
                        {
                            while (oResults.Read())
                            {
                                intMullID = Convert.ToInt32(oResults["MullID"]);
                                // The value is read as text and parsed into a Guid.
                                dicMullID[intMullID].MullValueIDs.Add(new Guid(oResults["MullValueID"].ToString()));
                            }
                        }
                    }//via using

                //at this point all answers for questions are loaded and we can load our default answer indexes in
                foreach (ExtensibleMullQuestion oMQ in questions)
                {
                    // This has to run after the answer-link query, because resolving a default
                    // needs the question's answers to be present.
                    oMQ.SetDefaultAnswer();
                }

                // The flat list holds one clone per mull and question link, each tagged with its
                // MullOptionID.
                mull.Questions = questions;
            }

        }
        #endregion LoadExtensibleMullOptions



        #region Translate
        // e.g. Translate("English String", "Translation Table", "MullQuestion ID Column Value","Variable Name Column Value")
        // You can use sDefault = null to tell method to just return null if row not found.
        internal static string Translate(string sDefault, TranslationTables oCurrentTable, string sKeyColumnValue, string sColumnToTranslate, bool EnableTranslator, Translator Translator)
        {
            //translate otherwise assume default (english) values
            string sTranslated = sDefault;


            // When translation is off, sDefault is returned unchanged, and that includes null.
            // When it is on, the outcome depends entirely on Translator.Translate for that table,
            // key and column.
            if (EnableTranslator)
                sTranslated = Translator.Translate(sDefault, oCurrentTable, sKeyColumnValue, sColumnToTranslate);



            // Callers assign this result directly, so whatever Translator.Translate returns
            // becomes the stored text.
            return sTranslated;
        }//translate
        #endregion Translate

    }
}
