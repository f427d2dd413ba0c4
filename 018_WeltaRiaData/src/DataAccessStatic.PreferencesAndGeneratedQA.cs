/*
 * Applies saved preference answers to window groups, window sets, windows, grilles and wrapping.
 * It also loads generated question and answer data from an embedded "Injected.bin" resource, reads
 * configurator settings and the publish version from the database, and looks up NFRC ratings
 * through a cache before the database. Preferences are matched to dimensions or questions by
 * display text, and sometimes by group name. Each match sets the preferred answer, records the
 * change with AnsweredBy.OrderUpdate and adds to a counter the caller passes by ref. For NFRC
 * ratings, the first implementation wraps plain field strings, then calls the current
 * implementation, which checks the cache, queries the database on a miss and stores each outcome
 * with a status.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using System.Reflection;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;
using FENMERO.ParadigmSqlRetry;
using System.Runtime;
using System.Data.SqlServerCe;
using System.Runtime.Caching;
namespace WeltaRia.Data
{
    internal partial class DataAccessStatic
    {
        #region Apply Preferences
        // iGreaterThanValue is used to filter out percentages, options, or boolean values or -1 to disable
        // iLessThanValue is used to filter out percentages, options, or boolean values or -1 to disable
        private static void ApplyPreferencesHelper(
            ZALDETIA.CommonLibrary.Preferences.clsPreferencesList preferences,
            WeltaRia.AWindowGroup windowGroup,
            ref int WindowPrefsUsed,
            int iGreaterThanValue,
            int iLessThanValue,
            bool setPreferenceForStacking)
        {
            //DIMS
            ZALDETIA.CommonLibrary.Preferences.clsPreferencesList grp_prefs = preferences.GetByHeaderName("WindowSet Dimension");
            // Dimension preferences come only from the "WindowSet Dimension" header group. When
            // that group is null or empty, nothing is applied, and the window sets and their
            // windows below are not visited either, because they sit under the same condition.
            if (grp_prefs != null && grp_prefs.Count > 0)
            {
                foreach (Dimension dim in windowGroup.Dimensions)
                {
                    foreach (clsPreferences pref in grp_prefs)
                    {
                        // Only visible dimensions are matched, by their display text against the
                        // preference name. Every preference with that name is applied in turn, and
                        // each successful one adds to the counter.
                        if (dim.Visible && DataHelper.GetDisplayTextByKeys(dim) == pref.Name)
                        {
                            WeltaRia.Answer oa;
                            string newasstring;
                            float newasfloat;
                            // The preferred answer name and value are stored first, so that
                            // GetPreferredAnswer can resolve them into an Answer object, a string
                            // and a float. When it returns false, nothing is tracked and
                            // AnsweredBy stays as it was.
                            dim.PreferredAnswer = pref.AnswerName;
                            dim.PreferredAnswerValue = pref.AnswerValue;
                            if (dim.GetPreferredAnswer(out oa, out newasstring, out newasfloat))
                            {
                                // Numeric question types are tracked with the float form and text
                                // or boolean types with the Answer object. Any other type is not
                                // tracked or counted, but it still gets AnsweredBy set just below.
                                switch (dim.QuestionType)
                                {
                                    case QuestionTypes.FreeNumeric:
                                    case QuestionTypes.MultiChoiceNumeric:
                                        windowGroup.TrackDimensionChange(dim, newasfloat, AnsweredBy.OrderUpdate);
                                        WindowPrefsUsed++;
                                        break;
                                    case QuestionTypes.MultiChoiceText:
                                    case QuestionTypes.BooleanQuestion:
                                        windowGroup.TrackDimensionChange(dim, oa, AnsweredBy.OrderUpdate);
                                        WindowPrefsUsed++;
                                        break;
                                }
                                dim.AnsweredBy = AnsweredBy.OrderUpdate;
                            }
                        }
                    }
                }
            }

            WeltaRia.Answer oa2;
            string newasstring2;
            float newasfloat2;

            // Apply WindowSet Dimension Override Preferences
            if (grp_prefs != null && grp_prefs.Count > 0)
            {
                // Second pass: the same matching runs over each window set's own dimensions, so a
                // window set value is set after the group-level one.
                foreach (AWindowset wset in windowGroup.WindowSets)
                {
                    foreach (Dimension dim in wset.Dimensions)
                    {
                        foreach (clsPreferences pref in grp_prefs)
                        {
                            if (dim.Visible && DataHelper.GetDisplayTextByKeys(dim) == pref.Name)
                            {
                                dim.PreferredAnswer = pref.AnswerName;
                                dim.PreferredAnswerValue = pref.AnswerValue;
                                if (dim.GetPreferredAnswer(out oa2, out newasstring2, out newasfloat2))
                                {
                                    switch (dim.QuestionType)
                                    {
                                        case QuestionTypes.FreeNumeric:
                                        case QuestionTypes.MultiChoiceNumeric:
                                            wset.TrackDimensionChange(dim, newasfloat2, AnsweredBy.OrderUpdate);
                                            WindowPrefsUsed++;
                                            break;
                                        case QuestionTypes.MultiChoiceText:
                                        case QuestionTypes.BooleanQuestion:
                                            wset.TrackDimensionChange(dim, oa2, AnsweredBy.OrderUpdate);
                                            WindowPrefsUsed++;
                                            break;
                                    }
                                    dim.AnsweredBy = AnsweredBy.OrderUpdate;
                                }
                            }
                        }
                    }

                    // Apply Window Preferences
                    foreach (AWindow w in wset.Windows)
                    {
                        w.DrawMe();
                        ApplyPreferencesHelper(preferences, w, ref WindowPrefsUsed, iGreaterThanValue, iLessThanValue, setPreferenceForStacking);
                    }
                }
            }
        }
        /// <summary>
        /// Picks the typed overload from the runtime type of the argument. Any other object,
        /// including null, is ignored and the counter is left unchanged.
        /// </summary>
        internal static void ApplyPreferencesHelper(ZALDETIA.CommonLibrary.Preferences.clsPreferencesList preferences, object windowOrWindowGroup, ref int WindowPrefsUsed, int iGreaterThanValue, int iLessThanValue, bool setPreferenceForStacking)
        {
            if (windowOrWindowGroup is WeltaRia.AWindow)
                ApplyPreferencesHelper(preferences, windowOrWindowGroup as WeltaRia.AWindow, ref WindowPrefsUsed, iGreaterThanValue, iLessThanValue, setPreferenceForStacking);
            else if (windowOrWindowGroup is WeltaRia.AWindowGroup)
                ApplyPreferencesHelper(preferences, windowOrWindowGroup as WeltaRia.AWindowGroup, ref WindowPrefsUsed, iGreaterThanValue, iLessThanValue, setPreferenceForStacking);
        }

        internal static void ApplyGrillePreferences(ZALDETIA.CommonLibrary.Preferences.clsPreferencesList preferences,
            WeltaRia.AWindow oW, ref int GrillePrefsUsed,
            bool IsRemote, ManufacturerMeasurementTypes UserType)
        {
            // Nothing happens when there are no preferences or the window has no parent window
            // set, because later steps read the parent's GroupName.
            if (preferences != null && oW.ParentWindowset != null)
            {
                // For a local window with no grille app yet, the grille engine sets up its steps
                // and applies grilles before any preference is matched against the window's grille
                // apps.
                if (!IsRemote && oW.Grilleapp == null)
                {
                    oW.GrilleEngine.SetupSteps();
                    oW.GrilleEngine.ApplyGrilles();
                }
                // Apply preferences if they are set
                foreach (clsPreferences pref in preferences)
                {
                    // With translation checking on, a "Grille Type" preference matches by its
                    // untranslated name alone, with no group check. Otherwise the name must be
                    // exactly "Grille Type" and the group name must match the parent window set.
                    if (ZALDETIA.CommonLibrary.Preferences.QuotingPreferences.CheckForTranslation ? pref.NameMatchesUntranslated("Grille Type") : (pref.Name == "Grille Type" && pref.GroupNameMatches(oW.ParentWindowset.GroupName)))
                    {
                        foreach (AGrilleApp ga in oW.AllGrilleApps)
                        {
                            // Names are compared after trimming and upper-casing, against both the
                            // answer name and the answer value. There is no break, so every grille
                            // app that matches is applied and counted.
                            if (ga.DisplayName.Trim().ToUpper() == pref.AnswerName.Trim().ToUpper() ||
                                ga.DisplayName.Trim().ToUpper() == pref.AnswerValue.Trim().ToUpper())
                            {
                                oW.GrilleEngine.ApplyGrilleAppToWindow(oW, ga);
                                GrillePrefsUsed++;
                            }
                        }
                    }
                }

                // Grille questions are only answered when a grille app other than "None" is in
                // place. For each preference in the window set's group, the first question whose
                // display name equals the preference name is set, and then the search moves on to
                // the next preference.
                if (oW.Grilleapp != null && oW.Grilleapp.DisplayName != "None")
                {
                    foreach (clsPreferences pref in preferences)
                    {
                        if (pref.GroupNameMatches(oW.ParentWindowset.GroupName))
                        {
                            for (int c = 0; c < oW.Grilleapp.Questions.Count; c++)
                            {
                                WeltaRia.Question q = (WeltaRia.Question)oW.Grilleapp.Questions[c];
                                if (pref.Name == q.DisplayName)
                                {
                                    q.PreferredAnswer = pref.AnswerName;
                                    q.PreferredAnswerValue = pref.AnswerValue;
                                    oW.SetGrilleQuestionToAnswer(q, pref.AnswerName, true, true, AnsweredBy.OrderUpdate);
                                    break;
                                }
                            }
                        }
                    }
                }

                if (oW.Grilleapp != null && oW.Grilleapp.DisplayName != "None")
                {
                    foreach (clsPreferences pref in preferences)
                    {
                        // Pattern matching uses the same translation rule as grille type, but it
                        // compares display names exactly, without trimming or changing case. Only
                        // the first matching pattern is applied, and it does not add to
                        // GrillePrefsUsed.
                        if (ZALDETIA.CommonLibrary.Preferences.QuotingPreferences.CheckForTranslation ? pref.NameMatchesUntranslated("Grille Pattern") : (pref.Name == "Grille Pattern" && pref.GroupNameMatches(oW.ParentWindowset.GroupName)))
                        {
                            foreach (WeltaRia.AGrillePattern gp in oW.AllGrillePatterns)
                            {
                                if (gp.DisplayName == pref.AnswerName || gp.DisplayName == pref.AnswerValue)
                                {
                                    oW.GrilleEngine.ApplyGrillePatternToWindow(oW, gp);
                                    oW.GrillePatternAnsweredBy = AnsweredBy.OrderUpdate;
                                    break;
                                }
                            }
                            break; // You can't have multiple pattern prefs running around in there
                        }
                    }
                }

                // Pattern questions need both a grille app and a pattern, and neither may be
                // "None".
                if (oW.Grilleapp != null && oW.Grillepattern != null && oW.Grilleapp.DisplayName != "None" && oW.Grillepattern.DisplayName != "None")
                {
                    foreach (clsPreferences pref in preferences)
                    {
                        if (pref.GroupNameMatches(oW.ParentWindowset.GroupName))
                        {
                            for (int c = 0; c < oW.Grillepattern.Questions.Count; c++)
                            {
                                WeltaRia.Question q = (WeltaRia.Question)oW.Grillepattern.Questions[c];
                                if (pref.Name == q.DisplayName)
                                {
                                    q.PreferredAnswer = pref.AnswerName;
                                    q.PreferredAnswerValue = pref.AnswerValue;
                                    // When the answer can't be set, the search for this preference
                                    // stops without re-running the layout. On success the pattern
                                    // layout is applied again so it reflects the new answer.
                                    if (!oW.SetGrilleQuestionToAnswer(q, pref.AnswerName, false, true, AnsweredBy.OrderUpdate))
                                        break;
                                    oW.Grillepattern.ApplyLayout();
                                    break;
                                }
                            }
                        }
                    }
                }

                // The engine steps are rebuilt and grilles applied once more after all preference
                // changes, whether or not the window is remote, provided an engine exists.
                if (oW.GrilleEngine != null)
                {
                    oW.GrilleEngine.SetupSteps();
                    oW.GrilleEngine.ApplyGrilles();
                }


            }
        }
        // Apply Wrapping DLL Settings
        internal static void ApplyWrapPreferences(ZALDETIA.CommonLibrary.Preferences.clsPreferencesList preferences,
            WeltaRia.AMullWindowGroup oMWG, ref int WrapPrefsUsed)
        {
            // Every question in every wrapping question group is compared with every preference. A
            // preference must match the common DLL's group name and the question's display text.
            if (preferences != null && preferences.Count > 0)
            {
                foreach (WeltaRia.QuestionGroup qg in oMWG.WrappingDLL.QuestionGroups)
                {
                    foreach (WeltaRia.Question q in qg.Questions)
                    {
                        foreach (clsPreferences pref in preferences)
                        {
                            if (pref.GroupNameMatches(oMWG.CommonDLL.GroupName) && DataHelper.GetDisplayTextByKeys(q) == pref.Name)
                            {
                                WeltaRia.Answer oa;
                                string newasstring;
                                float newasfloat;
                                q.PreferredAnswer = pref.AnswerName;
                                q.PreferredAnswerValue = pref.AnswerValue;
                                // If the preferred answer can't be resolved, the loop over
                                // preferences ends for this question, so later preferences with
                                // the same name are not tried.
                                if (!q.GetPreferredAnswer(out oa, out newasstring, out newasfloat))
                                    break;
                                // Question types other than the four listed are neither tracked
                                // nor counted.
                                switch (q.QuestionType)
                                {
                                    case QuestionTypes.FreeNumeric:
                                        oMWG.WrappingDLL.TrackQuestionChange(q, newasfloat, AnsweredBy.OrderUpdate);
                                        WrapPrefsUsed++;
                                        break;
                                    // Numeric-list questions on wrapping are set from the string form of
                                    // the answer, while the window dimension code uses the float
                                    // form.
                                    case QuestionTypes.MultiChoiceNumeric:
                                        oMWG.WrappingDLL.TrackQuestionChange(q, newasstring, AnsweredBy.OrderUpdate);
                                        WrapPrefsUsed++;
                                        break;
                                    case QuestionTypes.MultiChoiceText:
                                    case QuestionTypes.BooleanQuestion:
                                        oMWG.WrappingDLL.TrackQuestionChange(q, oa, AnsweredBy.OrderUpdate);
                                        WrapPrefsUsed++;
                                        break;
                                }
                            }
                        }
                    }
                }
            }
        }
        #endregion

        #region Update Preference
        //Update the preferecnes if they already exist, else add new
        internal static void UpdatePreference(clsPreferencesList preferences,
            int BrandID, string GroupBackendName, string GroupName, string HeaderName,
            string QuestionName, string AnswerName, string AnswerValue)
        {
            // new_pref becomes true when an existing entry is found and updated, and in that case
            // no new entry is added.
            bool new_pref = false;
            // first we'll finish updating the global preferences object.
            foreach (clsPreferences p in preferences)
            {
                // An entry is identified by GroupName plus QuestionName, using case-sensitive
                // Equals. Only the first match is updated, and its BrandID, HeaderName and
                // BackendGroupName stay unchanged.
                if (p.GroupName.Equals(GroupName) && p.Name.Equals(QuestionName))
                {
                    p.AnswerName = AnswerName;
                    p.OverrideQuestionAnswerName = AnswerName;
                    p.AnswerValue = AnswerValue;
                    new_pref = true;
                    break;
                }
            }
            if (!new_pref)
            {
                // No match, so a new entry carrying every given field is appended to the list.
                clsPreferences p = new clsPreferences();
                p.AnswerName = AnswerName;
                p.OverrideQuestionAnswerName = AnswerName;
                p.AnswerValue = AnswerValue;
                p.BackendGroupName = GroupBackendName;
                p.HeaderName = HeaderName;
                p.BrandID = BrandID;
                p.GroupName = GroupName;
                p.Name = QuestionName;
                preferences.Add(p);
            }
        }
        #endregion

        #region Load Generated QA
        /// <summary>
        /// Looks for an "Injected.bin" manifest resource in the assembly that defines the window
        /// set's runtime type. If found, dimensions, layout questions and system settings come from
        /// the deserialized wrapper. Otherwise questions are built by InitDatabaseObjects.
        /// </summary>
        internal static void LoadWindowsetPKGeneratedQA(WeltaRia.AWindowset windowset, WeltaRia.ParadigmPlusAppConfig appConfig)
        {
            Stream stream = ExtractResource("Injected.bin", Assembly.GetAssembly(windowset.GetType()));
            if (stream != null)
            {
                WindowSetDataWrapper WSD = new WindowSetDataWrapper();
                WSD.LoadBinarySerialization(stream, null);
                windowset.Dimensions = WSD.Dimensions;
                windowset.LayoutQuestions = WSD.Questions;
                windowset.SystemSettings = WSD.SystemSettings;
                // The wrapper may have no system settings, and a null value is replaced with an
                // empty list so later code can enumerate it.
                if (windowset.SystemSettings == null)
                    windowset.SystemSettings = new WeltaRia.SystemSettingList();
                // Default answers are applied using the configuration held by the window set
                // itself.
                SetDefaultAnswer(windowset.LayoutQuestions, windowset.ParadigmPlusAppConfig);
            }
            else
            {
                // The settings list is created before InitDatabaseObjects runs.
                windowset.SystemSettings = new WeltaRia.SystemSettingList();
                windowset.InitDatabaseObjects();
            }
        }
        /// <summary>
        /// Same resource lookup as the window set loader, but for wrapping. Only question groups
        /// are taken from the wrapper, and a null list is replaced with an empty one before
        /// defaults are set.
        /// </summary>
        internal static void LoadWrappingPKGeneratedQA(WeltaRia.MIREVELWrapping wrapping, WeltaRia.ParadigmPlusAppConfig appConfig)
        {
            Stream stream = ExtractResource("Injected.bin", Assembly.GetAssembly(wrapping.GetType()));
            if (stream != null)
            {
                WrappingDataWrapper WD = new WrappingDataWrapper();
                WD.LoadBinarySerialization(stream, null);
                wrapping.QuestionGroups = WD.Questions;
                if (wrapping.QuestionGroups == null)
                    wrapping.QuestionGroups = new WeltaRia.QuestionGroupList();
                SetDefaultAnswer(wrapping.QuestionGroups, wrapping.ParadigmPlusAppConfigTyped);
            }
            else
            {
                wrapping.QuestionGroups = new WeltaRia.QuestionGroupList();
                wrapping.InitDatabaseObjects(); // init questions if injection turned off
            }
        }
        /// <summary>
        /// For a window group, only the dimensions are copied from the resource. No system settings
        /// or default answers are set on this path.
        /// </summary>
        internal static void LoadWindowGroupPKGeneratedQA(WeltaRia.AWindowGroup windowGroup)
        {
            Stream stream = ExtractResource("Injected.bin", Assembly.GetAssembly(windowGroup.GetType()));
            if (stream != null)
            {
                WindowGroupDataWrapper WGD = new WindowGroupDataWrapper();
                WGD.LoadBinarySerialization(stream, null);
                windowGroup.Dimensions = WGD.Dimensions;
            }
            else
            {
                windowGroup.InitDatabaseObjects(); // init questions if injection turned off
            }
        }
        /// <summary>
        /// The window loader copies the widest set of fields from its wrapper: dimensions, question
        /// groups, object type, wrap ID, system settings, detached answers and the wrapping
        /// question group. Default answers are then applied using the window's own configuration.
        /// </summary>
        internal static void LoadWindowPKGeneratedQA(WeltaRia.AWindow window, WeltaRia.ParadigmPlusAppConfig appConfig)
        {
            Stream stream = ExtractResource("Injected.bin", Assembly.GetAssembly(window.GetType()));
            if (stream != null)
            {
                WindowDataWrapper WD = new WindowDataWrapper();
                WD.LoadBinarySerialization(stream, null);
                window.Dimensions = WD.Dimensions;
                window.QuestionGroups = WD.Questions;
                window.ObjectType = WD.ObjectType;
                window.WrapID = WD.WrapID;
                window.SystemSettings = WD.SystemSettings;
                window.DetachedAnswers = WD.DetachedAnswers;
                window.WrappingQAGroup = WD.WrappingQAGroup;
                if (window.SystemSettings == null)
                    window.SystemSettings = new WeltaRia.SystemSettingList();
                SetDefaultAnswer(window.QuestionGroups, window.ParadigmPlusAppConfig);
            }
            else
            {
                window.SystemSettings = new WeltaRia.SystemSettingList();
                window.InitDatabaseObjects(); // init questions if injection turned off
            }
        }

        /// <summary>
        /// GetManifestResourceStream matches the manifest resource name exactly and returns null
        /// when the resource is absent. The loaders rely on that null to take their
        /// InitDatabaseObjects branch.
        /// </summary>
        internal static Stream ExtractResource(string filename, Assembly assembly)
        {
            //get file from assembly
            return assembly.GetManifestResourceStream(filename);
        }

        internal static void SetDefaultAnswer(WeltaRia.QuestionList questions, WeltaRia.ParadigmPlusAppConfig appConfig)
        {
            // With no configuration, false is passed to every question's SetDefaultAnswer.
            bool app_config_unanswered = false;
            if (appConfig != null)
            {
                app_config_unanswered = appConfig.ApplyUnansweredInsteadOfDefaultAnswer;
            }
            foreach (WeltaRia.Question question in questions)
            {
                question.SetDefaultAnswer(app_config_unanswered);
            }
        }
        /// <summary>
        /// Applies the same default-answer rule to every question in every group.
        /// </summary>
        internal static void SetDefaultAnswer(WeltaRia.QuestionGroupList groups, WeltaRia.ParadigmPlusAppConfig appConfig)
        {
            foreach (WeltaRia.QuestionGroup group in groups)
            {
                SetDefaultAnswer(group.Questions, appConfig);
            }
        }
        #endregion

        #region LoadConfiguratorSettingsValue

        /// <summary>
        /// Returns null when the schema is older than MullHelpImages, when no row has the given
        /// name, or when its Value is DBNull. A null key is sent as an empty string.
        /// </summary>
        internal static string LoadConfiguratorSettingsValue(
            string Key
            , IDbConnection Connection
            , WeltaRia.DBSchemaVersions SchemaVersion
            , bool RemoteMode
            , bool EnableTranslator
            , Translator Translator)
        {
            string convert = null;
            if (SchemaVersion >= DBSchemaVersions.MullHelpImages)
            {
                using (IDbCommand command = Connection.CreateCommand())
                {
                    string sql = "SELECT ID,Value FROM ConfiguratorSettings ";
                    sql += "WHERE Name = @Name";
                    command.CommandText = sql;
                    IDbDataParameter nameParameter = command.CreateParameter();
                    nameParameter.ParameterName = "@Name";
                    // The key is bound as a parameter instead of being concatenated into the SQL
                    // text.
                    nameParameter.Value = Key ?? string.Empty;
                    command.Parameters.Add(nameParameter);

                    using (IDataReader reader = command.ExecuteReader())
                    {
                        // Only the first matching row is read.
                        if (reader.Read())
                        {
                            object obj = reader["Value"];
                            if (obj != null && obj != DBNull.Value)
                            {
                                convert = obj.ToString();
                                // The && checks short-circuit, so Translator is only used when
                                // translation is enabled, the schema supports setting translations
                                // and the key is translatable. The row ID is passed as the record
                                // key for the lookup.
                                if (EnableTranslator && SchemaVersion >= DBSchemaVersions.ProductSelectionSectionTranslations && Translator.IsTranslatableConfiguratorSetting(Key))
                                {
                                    convert = Translate(
                                        convert
                                        , TranslationTables.ConfiguratorSettings
                                        , reader["ID"].ToString()
                                        , "Value"
                                        , EnableTranslator
                                        , Translator);
                                }
                            }
                        }
                    }
                }
            }
            return convert;
        }


        #endregion

        /// <summary>
        /// Returns -1 when the schema predates PublishVersion or the table has no rows.
        /// </summary>
        internal static int GetPublishVersion(DBSchemaVersions schemaVersion, IDbConnection connection)
        {
            int value = -1;
            if (schemaVersion >= DBSchemaVersions.PublishVersion)
            {
                using (IDbCommand command = connection.CreateCommand())
                {
                    command.CommandText = "SELECT PublishVersion FROM PublishInformation";
                    using (IDataReader reader = command.ExecuteReader())
                    {
                        // Every row is read, and the value from the last row read is the one
                        // returned.
                        while (reader.Read())
                        {
                            value = reader.GetInt32(0);
                        }
                    }
                }
            }

            return value;
        }

        #region NFRCRatings

        /// <summary>
        /// Wraps each field string into an NFRCFieldInfo that has only its Value set. It then asks
        /// the current implementation with an ambiguity limit of 0 and copies the first row's
        /// values into the out parameters. The ambiguity flag from that call is not passed on.
        /// </summary>
        internal static bool GetNFRCRatingsValuesUsingCacheFirstImplementation(
            OnDemandConnection OnDemandConnection,
            Dictionary<NFRCFields, string> dFields,
            ZALDETIACacheGeneric<NFRCQuestionSet,
            Tuple<NFRCCacheResults, List<NFRCAnswerValues>>> NFRCCache,
            ref NFRCRatingsDynamicTableColumnMappings NFRCRatingsDynamicTableColumns,
            bool RemoteMode,
            out float UFactor,
            out float CR,
            out float SHGC,
            out float VT,
            out string extraFields,
            out string CPD,
            int pkVersion)
        {
            Dictionary<ZALDETIA.CommonLibrary.NFRCFields, ZALDETIA.CommonLibrary.NFRCFieldInfo> dTable = new Dictionary<CommonLibrary.NFRCFields, CommonLibrary.NFRCFieldInfo>();
            foreach (KeyValuePair<NFRCFields, string> keyvaluepair in dFields)
            {
                NFRCFieldInfo info = new CommonLibrary.NFRCFieldInfo();
                info.Value = keyvaluepair.Value;
                dTable[keyvaluepair.Key] = info;
            }

            bool Ambiguous;
            // Go ahead and find the rating values, then output the right stuff for this function's signature.
            List<NFRCAnswerValues> NFRCValues = GetNFRCRatingsValuesUsingCacheCurrentImplementation(
                OnDemandConnection, dTable, NFRCCache, ref NFRCRatingsDynamicTableColumns,
                RemoteMode, 0, out Ambiguous, pkVersion);

            // Out the appropriate values from the queried data.
            bool result = NFRCValues == null || NFRCValues.Count == 0 ? false : true;
            // When several rows come back, only the first is used. For example, two rows give the
            // ratings of index 0 and a true result.
            if (result)
            {
                UFactor = NFRCValues[0].UFactor;
                CR = NFRCValues[0].CR;
                SHGC = NFRCValues[0].SHGC;
                VT = NFRCValues[0].VT;
                extraFields = NFRCValues[0].extraFields;
                CPD = NFRCValues[0].CPD;
                return result; // short circuit back
            }

            // No rows, so every float output is -1, every string output is empty, and the method
            // returns false.
            UFactor = -1;
            CR = -1;
            SHGC = -1;
            VT = -1;
            extraFields = string.Empty;
            CPD = string.Empty;
            return result;
        }

        internal static List<NFRCAnswerValues> GetNFRCRatingsValuesUsingCacheCurrentImplementation(
            OnDemandConnection OnDemandConnection,
            Dictionary<NFRCFields, NFRCFieldInfo> dFields,
            ZALDETIACacheGeneric<NFRCQuestionSet, Tuple<NFRCCacheResults, List<NFRCAnswerValues>>> NFRCCache,
            ref NFRCRatingsDynamicTableColumnMappings NFRCRatingsDynamicTableColumns,
            bool RemoteMode,
            int ReturnAmbiguousEntriesLimit,
            out bool Ambiguous,
            int pkVersion)
        {
            List<NFRCAnswerValues> FinalResult = null;

            // If any field holds the "###Unanswered###" marker, the method returns null with
            // Ambiguous set to true, before the cache or database is touched.
            foreach (KeyValuePair<NFRCFields, NFRCFieldInfo> kvp in dFields)
            {
                if (!kvp.Equals(default(KeyValuePair<NFRCFields, NFRCFieldInfo>))
                    && kvp.Value != null
                    && kvp.Value.Value != null
                    && kvp.Value.Value.Equals("###Unanswered###"))
                {
                    Ambiguous = true;
                    return FinalResult;
                }
            }

            // Build the cache key and answer the values, caching is the fastest
            NFRCQuestionSet keyset = new NFRCQuestionSet(dFields);
            var results = NFRCCache.GetData(keyset);
            if (results != null)
            {
                // On a cache hit the Ambiguous flag is rebuilt from the cached status. Success,
                // Fail_NoResult and Fail_OtherErrors all report false.
                if (results.Item1 == NFRCCacheResults.Fail_Ambiguous)
                {
                    Ambiguous = true;
                }
                else
                {
                    /*NFRCCacheResults.Success, NFRCCacheResults.Fail_NoResult*/
                    Ambiguous = false;
                }
                // A cached Fail_NoResult entry can return null or an empty list, so callers must
                // handle both.
                return results.Item2; // has the values, which might be null in the case of missing data.  Short circuit if cached at this point.
            }

            // there is no cache found, so get the data from the database
            FinalResult = GetNFRCRatingsValuesFromDatabase(OnDemandConnection.Connection, dFields, ref NFRCRatingsDynamicTableColumns,
                RemoteMode, ReturnAmbiguousEntriesLimit, out Ambiguous, pkVersion);

            if (FinalResult == null || FinalResult.Count == 0)
            {
                // Both null and empty results are cached as Fail_NoResult, so the same unmatched
                // answer set does not hit the database again. A later cache hit returns that null
                // or empty list.
                NFRCCache.AddData(new Tuple<NFRCCacheResults, List<NFRCAnswerValues>>(NFRCCacheResults.Fail_NoResult, FinalResult), keyset);
            }
            else
            {
                // Caching rule: an ambiguous result is stored as Fail_Ambiguous. An unambiguous result
                // is stored as Success when exactly one row came back, or when no ambiguity limit
                // was requested. Anything else is stored as Fail_OtherErrors. Example: Ambiguous false,
                // three rows and a limit of 5 gives Fail_OtherErrors.
                if (FinalResult != null && Ambiguous == true && (FinalResult.Count >= 1 || ReturnAmbiguousEntriesLimit > 0))
                {
                    NFRCCache.AddData(new Tuple<NFRCCacheResults, List<NFRCAnswerValues>>(NFRCCacheResults.Fail_Ambiguous, FinalResult), keyset);
                }
                else if (FinalResult != null && Ambiguous == false && (FinalResult.Count == 1 || ReturnAmbiguousEntriesLimit <= 0))
                {
                    NFRCCache.AddData(new Tuple<NFRCCacheResults, List<NFRCAnswerValues>>(NFRCCacheResults.Success, FinalResult), keyset);
                }
                else
                {
                    NFRCCache.AddData(new Tuple<NFRCCacheResults, List<NFRCAnswerValues>>(NFRCCacheResults.Fail_OtherErrors, FinalResult), keyset);
                }
            }

            // The same list instance is returned and also held in the cache entry.
            return FinalResult;
        }
        #endregion NRFCRatings
    }
}
