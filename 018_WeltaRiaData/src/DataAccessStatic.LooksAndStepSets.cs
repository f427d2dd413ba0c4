/*
 * Loads look, base look, ratio, award, window set and step set data through ADO.NET interfaces on
 * a connection the caller supplies and keeps open; every command is created and disposed here, but
 * the connection is never closed. LoadLook reads one look row for a layout answer, then calls
 * LoadBaseLooks and LoadRatios to fill its child lists. LoadBaseLooks calls LoadRatios for each
 * base look, and LoadRatios calls LoadRatioValues for each ratio. At each level the rows are
 * buffered into lists and the reader is disposed before the child queries run, so only one reader
 * is open on the connection at a time. The award, window set and step set methods are independent
 * lookups that share only that connection pattern.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Data;
using System.Data.SqlClient;

using WeltaRia;
using ZALDETIA.CommonLibrary.NameValue;

namespace WeltaRia.Data
{
    internal partial class DataAccessStatic
    {
        #region Look(s)

        /// <summary>
        /// Returns null when no look is linked to the layout answer. Otherwise it returns the
        /// object built by the library object, or a default Look when there is no library object or
        /// it returns null. When several links match, only the first row the reader yields is used.
        /// </summary>
        public static ALook<ABaseLook, IStandardSizeRecommendation, IStandardSizeRecommendationAward, IStandardSizeRecommendationCollection> LoadLook(Guid layoutAnswerID, IDbConnection ppConn, MIREVELLibrary libraryObject)
        {
            // -1 marks "no look row found". Both later checks depend on it, so a real LookID of -1
            // would be treated as missing.
            int lookID = -1;
            // These starting values are never used when no row is found, because the method then
            // returns null.
            LookConfigurations lc = LookConfigurations.Horizontal;
            float? minWidth = null;
            float? maxWidth = null;
            float? minHeight = null;
            float? maxHeight = null;

            List<ABaseLook> baseLooks = null;
            List<Ratio> possibleRatios = null;

            StringBuilder sbLook = new StringBuilder();
            // Joins Looks to the layout-answer link table, so the result is the look or looks
            // attached to this one answer.
            sbLook.AppendLine(@"SELECT L.LookID, L.LookConfiguration, L.MinWidth, L.MaxWidth, L.MinHeight, L.MaxHeight");
            sbLook.AppendLine(@"FROM Looks L");
            sbLook.AppendLine(@"INNER JOIN WSLayoutAnswersToLooks WSLATL ON L.LookID = WSLATL.LookID");
            sbLook.AppendLine(@"WHERE WSLATL.LayoutAnswerID = @LayoutAnswerID");

            using (IDbCommand cmd = ppConn.CreateCommand())
            {
                cmd.CommandText = sbLook.ToString();

                IDbDataParameter paramLayoutAnswerID = cmd.CreateParameter();
                paramLayoutAnswerID.DbType = DbType.Guid;
                paramLayoutAnswerID.ParameterName = "LayoutAnswerID";
                paramLayoutAnswerID.Value = layoutAnswerID;
                cmd.Parameters.Add(paramLayoutAnswerID);

                using (IDataReader reader = cmd.ExecuteReader())
                {
                    // Reads a single row at most; any further matching rows are ignored.
                    if (reader.Read())
                    {
                        lookID = Convert.ToInt32(reader["LookID"]);
                        lc = (LookConfigurations)Convert.ToInt32(reader["LookConfiguration"]);
                        // Each size bound stays null when its column is DB null. The construction
                        // parameters therefore carry null for "no limit" rather than zero.
                        if (reader["MinWidth"] != DBNull.Value)
                        {
                            minWidth = Convert.ToSingle(reader["MinWidth"]);
                        }
                        if (reader["MaxWidth"] != DBNull.Value)
                        {
                            maxWidth = Convert.ToSingle(reader["MaxWidth"]);
                        }
                        if (reader["MinHeight"] != DBNull.Value)
                        {
                            minHeight = Convert.ToSingle(reader["MinHeight"]);
                        }
                        if (reader["MaxHeight"] != DBNull.Value)
                        {
                            maxHeight = Convert.ToSingle(reader["MaxHeight"]);
                        }
                    }
                }

                // Base looks and ratios are loaded only after the reader above is disposed. This
                // keeps a second reader from opening on the same connection while the first is
                // active.
                if (lookID != -1)
                {
                    baseLooks = LoadBaseLooks(lookID, ppConn, libraryObject);
                    // false makes LoadRatios join through LooksToRatios, treating lookID as a Look
                    // rather than a BaseLook.
                    possibleRatios = LoadRatios(lookID, false, ppConn);
                }
            }

            if (lookID != -1)
            {
                ConstructLookParameters constructLookParams = new ConstructLookParameters
                {
                    LookId = lookID,
                    Configuration = lc,
                    MinWidth = minWidth,
                    MaxWidth = maxWidth,
                    MinHeight = minHeight,
                    MaxHeight = maxHeight,
                    BaseLooks = baseLooks,
                    PossibleRatios = possibleRatios
                };
                
                ALook<ABaseLook, IStandardSizeRecommendation, IStandardSizeRecommendationAward, IStandardSizeRecommendationCollection> look = null;
                // The library object is given the first chance to build the look, for example a
                // specialised subclass. A null result from it falls back to the default Look built
                // from the same parameters.
                if (libraryObject != null)
                {
                    look = libraryObject.ConstructLook(constructLookParams);
                }
                if (look == null)
                {
                    look = new Look(constructLookParams);
                }

                return look;
            }
            else
            {
                return null;
            }
        }

        #endregion // Look(s)

        #region BaseLook(s)

        /// <summary>
        /// Returns the base looks linked to a look, ordered by ascending BaseLookNumber rather than
        /// by the order the rows arrive. It returns an empty list when there are no links.
        /// </summary>
        private static List<ABaseLook> LoadBaseLooks(int lookID, IDbConnection ppConn, MIREVELLibrary libraryObject)
        {
            List<ABaseLook> baseLooks = new List<ABaseLook>();

            StringBuilder query = new StringBuilder();
            query.AppendLine(@"SELECT BL.BaseLookID, BL.Name, BL.NumberWindows, BL.NumberDivisions, BL.LookConfiguration, LTBL.BaseLookNumber");
            query.AppendLine(@"FROM BaseLooks BL");
            query.AppendLine(@"INNER JOIN LooksToBaseLooks LTBL ON BL.BaseLookID = LTBL.BaseLookID");
            query.AppendLine(@"WHERE LTBL.LookID = @LookID");

            using (IDbCommand cmd = ppConn.CreateCommand())
            {
                cmd.CommandText = query.ToString();

                IDbDataParameter paramLookID = cmd.CreateParameter();
                paramLookID.DbType = DbType.Int32;
                paramLookID.ParameterName = "LookID";
                paramLookID.Value = lookID;
                cmd.Parameters.Add(paramLookID);

                // These parallel lists hold one column each, and index i in every list describes
                // the same row. The rows are buffered here so the reader can be closed before
                // LoadRatios issues its own query per base look.
                List<int> lstBaseLookID = new List<int>();
                List<string> lstName = new List<string>();
                List<int> lstNumberWindows = new List<int>();
                List<int> lstNumberDivisions = new List<int>();
                List<LookConfigurations> lstLookConfiguration = new List<LookConfigurations>();
                List<int> lstBaseLookNumber = new List<int>();

                using (IDataReader reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        lstBaseLookID.Add(Convert.ToInt32(reader["BaseLookID"]));
                        lstName.Add(reader["Name"].ToString());
                        lstNumberWindows.Add(Convert.ToInt32(reader["NumberWindows"]));
                        lstNumberDivisions.Add(Convert.ToInt32(reader["NumberDivisions"]));
                        lstLookConfiguration.Add((LookConfigurations)Convert.ToInt32(reader["LookConfiguration"]));
                        lstBaseLookNumber.Add(Convert.ToInt32(reader["BaseLookNumber"]));
                    }
                }

                // Keyed by BaseLookNumber. If two rows for the same look share a number,
                // Dictionary.Add throws ArgumentException and the whole load fails.
                var baseLookDictionary = new Dictionary<int, ABaseLook>();
                for (int i = 0; i < lstBaseLookID.Count; ++i)
                {
                    // true makes LoadRatios join through BaseLookToRatios, so here the ID is a
                    // BaseLookID.
                    List<Ratio> possibleBaseLookRatios = LoadRatios(lstBaseLookID[i], true, ppConn);
                    ConstructBaseLookParameters constructBaseLookParams = new ConstructBaseLookParameters
                    {
                        BaseLookId = lstBaseLookID[i],
                        UnitCount = lstNumberWindows[i],
                        Name = lstName[i],
                        Configuration = lstLookConfiguration[i],
                        PossibleRatios = possibleBaseLookRatios
                    };
                    
                    ABaseLook bl = null;
                    // Same fallback as in LoadLook: a library-built base look if one is returned,
                    // otherwise the default BaseLook.
                    if (libraryObject != null)
                    {
                        bl = libraryObject.ConstructBaseLook(constructBaseLookParams);
                    }
                    if (bl == null)
                    {
                        bl = new BaseLook(constructBaseLookParams);
                    }
                    baseLookDictionary.Add(lstBaseLookNumber[i], bl);
                }

                // Sorting the keys fixes the output order. Rows arriving with numbers 3, 1, 2
                // produce base looks in the order 1, 2, 3.
                var blOrder = baseLookDictionary.Keys.ToList();
                blOrder.Sort();

                foreach (var order in blOrder)
                {
                    baseLooks.Add(baseLookDictionary[order]);
                }
            }
            return baseLooks;
        }

        #endregion // BaseLook(s)

        #region Ratio(s)

        /// <summary>
        /// lookID is a LookID when isBaseLook is false and a BaseLookID when it is true. Only the
        /// join table and WHERE clause differ between the two cases.
        /// </summary>
        private static List<Ratio> LoadRatios(int lookID, bool isBaseLook, IDbConnection ppConn)
        {
            List<Ratio> ratios = new List<Ratio>();
            StringBuilder query = new StringBuilder();
            // The inner join with WSDimensionAnswersToRatios means a ratio with no
            // dimension-answer link is left out. A ratio linked to several dimension answers
            // yields one row, and so one Ratio object, per link, all with the same RatioID.
            query.AppendLine(@"SELECT R.RatioID, R.Name as RatioName, R.RatioConfiguration, R.RatioTypeID, WSDATR.DimensionID, WSDATR.AnswerID");
            query.AppendLine(@"FROM Ratios R");
            query.AppendLine(@"INNER JOIN WSDimensionAnswersToRatios WSDATR ON R.RatioID = WSDATR.RatioID");
            if (isBaseLook)
            {
                query.AppendLine(@"INNER JOIN BaseLookToRatios BLTR ON R.RatioID = BLTR.RatioID");
                query.AppendLine(@"WHERE BLTR.BaseLookID = @LookID");
            }
            else
            {
                query.AppendLine(@"INNER JOIN LooksToRatios LTR ON R.RatioID = LTR.RatioID");
                query.AppendLine(@"WHERE LTR.LookID = @LookID");
            }

            // Parallel lists again, one per column, aligned by index. They let the reader close
            // before LoadRatioValues runs one query per ratio.
            List<int> lstRatioID = new List<int>();
            List<string> lstRatioName = new List<string>();
            List<LookConfigurations> lstRatioConfiguration = new List<LookConfigurations>();
            List<RatioTypes> lstRatioTypeID = new List<RatioTypes>();
            List<Guid> lstWsDimensionID = new List<Guid>();
            List<Guid> lstWsAnswerID = new List<Guid>();

            // Load the Ratio objects for this Look or Base Look
            using (IDbCommand cmd = ppConn.CreateCommand())
            {
                cmd.CommandText = query.ToString();

                IDbDataParameter paramLookID = cmd.CreateParameter();
                paramLookID.DbType = DbType.Int32;
                paramLookID.ParameterName = "LookID";
                paramLookID.Value = lookID;
                cmd.Parameters.Add(paramLookID);

                using (IDataReader reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        lstRatioID.Add(Convert.ToInt32(reader["RatioID"]));
                        lstRatioName.Add(reader["RatioName"].ToString());
                        lstRatioTypeID.Add((RatioTypes)Convert.ToInt32(reader["RatioTypeID"]));
                        lstRatioConfiguration.Add((LookConfigurations)Convert.ToInt32(reader["RatioConfiguration"]));
                        // The GUID is parsed from text. A DB-null DimensionID or AnswerID becomes
                        // an empty string, and new Guid then throws FormatException.
                        lstWsDimensionID.Add(new Guid(reader["DimensionID"].ToString()));
                        lstWsAnswerID.Add(new Guid(reader["AnswerID"].ToString()));
                    }
                }

                for (int i = 0; i < lstRatioID.Count; ++i)
                {
                    // Each ratio costs one more round trip. Its values come back already ordered
                    // by RatioOrder.
                    List<float> ratioValues = LoadRatioValues(lstRatioID[i], ppConn);
                    // Only the answer GUID is passed to the Ratio; the values list is the ordered
                    // one from LoadRatioValues.
                    Ratio r = new Ratio(lstRatioID[i], lstRatioName[i], lstRatioConfiguration[i], lstWsAnswerID[i], 
                        lstRatioTypeID[i], ratioValues);
                    ratios.Add(r);
                }
            }

            return ratios;
        }

        /// <summary>
        /// Returns a ratio's values sorted by RatioOrder, or an empty list if it has none. Rows
        /// (0.5, order 2) and (1.25, order 1) give [1.25, 0.5]. Two rows with the same order make
        /// Dictionary.Add throw ArgumentException.
        /// </summary>
        private static List<float> LoadRatioValues(int ratioID, IDbConnection ppConn)
        {
            List<float> lstValues = new List<float>();
            Dictionary<int, float> ratioDictionary = new Dictionary<int, float>();

            StringBuilder sbRatioValues = new StringBuilder();
            sbRatioValues.AppendLine(@"SELECT RV.RatioValue, RV.RatioOrder");
            sbRatioValues.AppendLine(@"FROM RatioValues RV");
            sbRatioValues.AppendLine(@"WHERE RV.RatioID = @RatioID");

            using (IDbCommand cmdRatioValues = ppConn.CreateCommand())
            {
                cmdRatioValues.CommandText = sbRatioValues.ToString();

                IDbDataParameter paramRatioID = cmdRatioValues.CreateParameter();
                paramRatioID.DbType = DbType.Int32;
                paramRatioID.ParameterName = "RatioID";
                paramRatioID.Value = ratioID;
                cmdRatioValues.Parameters.Add(paramRatioID);


                using (IDataReader reader = cmdRatioValues.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        float ratioVal = Convert.ToSingle(reader["RatioValue"]);
                        int order = Convert.ToInt32(reader["RatioOrder"]);
                        ratioDictionary.Add(order, ratioVal);
                    }
                }
                // The key sort, not the query, sets the order, since the SELECT has no ORDER BY.
                List<int> keys = ratioDictionary.Keys.ToList();
                keys.Sort();

                foreach (int key in keys)
                {
                    lstValues.Add(ratioDictionary[key]);
                }
            }

            return lstValues;
        }

        #endregion // Ratio(s)

        #region RecAward(s)
        /// <summary>
        /// For Standard Size only. Load the awards from the customer db. This call demands to use the connection already opened to the customer db
        /// </summary>
        public static List<WeltaRia.IStandardSizeRecommendationAward> LoadAwards(IDbConnection pplusConn, string imageBasePath, bool enableTranslator, Translator translator)
        {
            // Only awards flagged IsUsed = 1 are returned, in whatever order the database yields
            // them.
            List<WeltaRia.IStandardSizeRecommendationAward> lstAwards = new List<WeltaRia.IStandardSizeRecommendationAward>();
            string sql = "SELECT AwardName, FilePath, AwardType, AwardId FROM StandardSizeRecAwards WHERE IsUsed = 1";
            using (IDbCommand cmd = pplusConn.CreateCommand())
            {
                cmd.CommandText = sql;
                using (IDataReader reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        string awardName = reader["AwardName"].ToString();
                        string filePath = reader["FilePath"].ToString();
                        int awardType = Convert.ToInt32(reader["AwardType"]);
                        int awardId = Convert.ToInt32(reader["AwardId"]);
                        // translate
                        awardName = Translate(awardName, TranslationTables.StandardSizeRecAwards, awardId.ToString(),"AwardName", enableTranslator, translator);
                        // The image path is plain concatenation with no separator added: base
                        // "img/" and file "a.png" give "img/a.png", but base "img" gives
                        // "imga.png".
                        lstAwards.Add(new WeltaRia.StandardSizeRecommendationAward(awardName, imageBasePath + filePath, awardType));
                    }
                }
            }
            return lstAwards;
        }
        #endregion //RecAward(s)

        #region WindowSet(s)
        /// <summary>
        /// Finds the window set whose five key columns match the window. An ID greater than zero
        /// must equal the column, and zero or a negative ID requires the column to be NULL. Returns
        /// the first WindowSetID found, or -1 when nothing matches.
        /// </summary>
        public static int GetWindowsetFromWindow(IDbConnection pplusConn, WeltaRia.AWindow window)
        {
            int wid = -1;
            StringBuilder sbWinset = new StringBuilder();

            sbWinset.AppendLine("SELECT WindowSetID");
            sbWinset.AppendLine("FROM WindowSets");

            // The SeriesID branch always writes the WHERE, so every later condition starts with
            // AND. For example, SeriesID 0 and ProductTypeID 4 give "WHERE SeriesID IS NULL AND
            // ProductTypeID = @ProductTypeID ...".
            if (window.SeriesID > 0)
            {
                sbWinset.AppendLine("WHERE SeriesID = @SeriesID");
            }
            else
            {
                sbWinset.AppendLine("WHERE SeriesID IS NULL");
            }

            if (window.ProductTypeID > 0)
            {
                sbWinset.AppendLine("AND ProductTypeID = @ProductTypeID");
            }
            else
            {
                sbWinset.AppendLine("AND ProductTypeID IS NULL");
            }

            if (window.ShapeID > 0)
            {
                sbWinset.AppendLine("AND ShapeID = @ShapeID");
            }
            else
            {
                sbWinset.AppendLine("AND ShapeID IS NULL");
            }

            if (window.BaseProductTypeID > 0)
            {
                sbWinset.AppendLine("AND BaseProductTypeID = @BaseProductTypeID");
            }
            else
            {
                sbWinset.AppendLine("AND BaseProductTypeID IS NULL");
            }

            if (window.ProductConfigurationID > 0)
            {
                sbWinset.AppendLine("AND ProductConfigurationID = @ProductConfigurationID");
            }
            else
            {
                sbWinset.AppendLine("AND ProductConfigurationID IS NULL");
            }

            using (IDbCommand cmd = pplusConn.CreateCommand())
            {
                cmd.CommandText = sbWinset.ToString();

                // Parameters are added under exactly the same > 0 tests that chose the
                // placeholders above. If the two sets of tests ever differ, a placeholder is left
                // without a value or an unused parameter is sent.
                if (window.SeriesID > 0)
                {
                    IDbDataParameter paramUnitID = cmd.CreateParameter();
                    paramUnitID.DbType = DbType.Int32;
                    paramUnitID.ParameterName = "SeriesID";
                    paramUnitID.Value = window.SeriesID;
                    cmd.Parameters.Add(paramUnitID);
                }

                if (window.ProductTypeID > 0)
                {
                    IDbDataParameter paramProductTypeID = cmd.CreateParameter();
                    paramProductTypeID.DbType = DbType.Int32;
                    paramProductTypeID.ParameterName = "ProductTypeID";
                    paramProductTypeID.Value = window.ProductTypeID;
                    cmd.Parameters.Add(paramProductTypeID);
                }

                if (window.ShapeID > 0)
                {
                    IDbDataParameter paramShapeID = cmd.CreateParameter();
                    paramShapeID.DbType = DbType.Int32;
                    paramShapeID.ParameterName = "ShapeID";
                    paramShapeID.Value = window.ShapeID;
                    cmd.Parameters.Add(paramShapeID);
                }

                if (window.BaseProductTypeID > 0)
                {
                    IDbDataParameter paramBaseProductTypeID = cmd.CreateParameter();
                    paramBaseProductTypeID.DbType = DbType.Int32;
                    paramBaseProductTypeID.ParameterName = "BaseProductTypeID";
                    paramBaseProductTypeID.Value = window.BaseProductTypeID;
                    cmd.Parameters.Add(paramBaseProductTypeID);
                }

                if (window.ProductConfigurationID > 0)
                {
                    IDbDataParameter paramProductConfigurationID = cmd.CreateParameter();
                    paramProductConfigurationID.DbType = DbType.Int32;
                    paramProductConfigurationID.ParameterName = "ProductConfigurationID";
                    paramProductConfigurationID.Value = window.ProductConfigurationID;
                    cmd.Parameters.Add(paramProductConfigurationID);
                }

                using (IDataReader reader = cmd.ExecuteReader())
                {
                    // Only the first matching row is read. The query has no ORDER BY, so which set
                    // wins when several rows match is left to the database.
                    if (reader.Read())
                    {
                        wid = Convert.ToInt32(reader["WindowSetID"]);
                    }
                }
            }
            return wid;
        }
        #endregion // WindowSet(s)

        #region StepSet(s)
        /// <summary>
        /// Treats the step set with the lowest ID as the default. Returns null when the StepSets
        /// table is empty.
        /// </summary>
        public static int? GetDefaultStepSetID(IDbConnection ppConn)
        {
            using (IDbCommand minimumIdCmd = ppConn.CreateCommand())
            {
                minimumIdCmd.CommandText = "SELECT MIN(StepSets.ID) FROM StepSets";
                object minimumIdObject = minimumIdCmd.ExecuteScalar();

                // MIN over an empty table gives SQL NULL, which ExecuteScalar returns as
                // DBNull.Value. A null object is also guarded against, and both cases yield null.
                if ((minimumIdObject != null) && (minimumIdObject != DBNull.Value))
                {
                    return Convert.ToInt32(minimumIdObject);
                }
            }

            return null;
        }

        /// <summary>
        /// On a schema older than DBSchemaVersions.Steps no query is sent and an empty list is
        /// returned. This avoids querying the StepSets table on databases whose schema predates it.
        /// </summary>
        public static NameIDList GetStepSetNames(IDbConnection pplusConn, DBSchemaVersions currentSchemaVersion)
        {
            NameIDList stepSetNames = new NameIDList();

            if (currentSchemaVersion >= DBSchemaVersions.Steps)
            {
                using (IDbCommand command = pplusConn.CreateCommand())
                {
                    command.CommandText = 
                        "select ID, DisplayName from StepSets";

                    using (IDataReader reader = command.ExecuteReader()) 
                    {
                        while (reader.Read()) 
                        {
                            // Columns are read by position, so the SELECT order ID, DisplayName
                            // must stay in step with GetInt32(0) and GetString(1).
                            stepSetNames.Add(new NameID() {
                                ID = reader.GetInt32(0),
                                Name = reader.GetString(1)
                            });
                        }
                    }
                }
            }

            return stepSetNames;
        }

        /// <summary>
        /// Builds one step set with its steps and member questions from a single joined query.
        /// Returns null when no StepSets row has this ID. Steps and questions are accumulated row
        /// by row as the reader advances.
        /// </summary>
        internal static AvailableStepSetInformation GetStepSetInformation(
            int stepSetID, 
            IDbConnection ppConn,
            int currentBrandID,
            bool enableTranslator,
            Translator translator
            )
        {
            AvailableStepSetInformation availableStepSet = null;

            // The LEFT JOINs give one row per step member. A step with no members still gives one
            // row with null member columns, and a set with no steps gives one row with null step
            // columns. Step columns therefore repeat for every member of the same step.
            string getStepSetSQL = 
@"SELECT 
StepSets.Displayname AS SetName,
Steps.ID AS StepID, Steps.DisplayName AS StepName, Steps.DisplayOrder AS StepDisplayOrder,
StepMembers.DisplayOrder AS MemberDisplayOrder,
StepMembers.QuestionID, Stepmembers.WrappingQuestionID, StepMembers.WindowDimensionID,
StepMembers.WindowGroupDimensionID, StepMembers.WindowSetDimensionID,
StepMembers.GrilleAppQuestionID, StepMembers.GrillePatternQuestionID, StepMembers.GrilleQuestionID,
StepMembers.ExtensibleMullQuestionID, StepMembers.SpecialConfiguratorQuestionID, StepMembers.QuestionType
FROM (StepSets 
LEFT JOIN Steps ON Steps.StepSetID = StepSets.ID) 
LEFT JOIN StepMembers ON StepMembers.StepID = Steps.ID 
WHERE StepSets.ID = @stepSetID 
";
            using (IDbCommand getStepSetCmd = ppConn.CreateCommand())
            {
                getStepSetCmd.CommandText = getStepSetSQL;

                IDbDataParameter stepSetIDParameter = getStepSetCmd.CreateParameter();
                stepSetIDParameter.DbType = DbType.Int32;
                stepSetIDParameter.ParameterName = "stepSetID";
                stepSetIDParameter.Value = stepSetID;
                getStepSetCmd.Parameters.Add(stepSetIDParameter);

                using (IDataReader reader = getStepSetCmd.ExecuteReader()) 
                {
                    while (reader.Read()) 
                    {
                        // The set object is created from the first row only; later rows add to it.
                        if (availableStepSet == null)
                        {
                            availableStepSet = new AvailableStepSetInformation();

                            availableStepSet.ID = stepSetID;
                            availableStepSet.BrandID = currentBrandID;

                            // DisplayName is taken from SetName only when it is still blank and
                            // the column is not null. A null SetName leaves whatever the
                            // constructor set.
                            if (String.IsNullOrWhiteSpace(availableStepSet.DisplayName) &&
                                (reader["SetName"] != DBNull.Value))
                            {
                                availableStepSet.DisplayName = reader["SetName"].ToString();
                            }

                            // A null StepID can only come from the LEFT JOIN when the set has no
                            // steps at all. The query then returns exactly this one row, and the
                            // loop ends with an empty set.
                            if (reader["StepID"] == DBNull.Value)
                            {
                                // a step set with no steps is valid.. 
                                break;
                            }
                        }

                        #region add the step information
                        int stepID = Convert.ToInt32(reader["StepID"]);

                        AvailableStepInformation stepInfo;

                        // Because step columns repeat for each member, the first row seen for a
                        // step creates it, translating its name once. Later rows for the same step
                        // reuse that object and only add questions.
                        if (!availableStepSet.Steps.TryGetValue(stepID, out stepInfo))
                        {
                            string name = reader["StepName"].ToString();
                            name = Translate(name, TranslationTables.Steps, stepID.ToString(), "DisplayName", enableTranslator, translator);
                            stepInfo = new AvailableStepInformation(stepID, name);

                            // A null StepDisplayOrder leaves whatever value the
                            // AvailableStepInformation constructor gave.
                            if (reader["StepDisplayOrder"] != DBNull.Value) 
                            {
                                stepInfo.DisplayOrder = Convert.ToInt32(reader["StepDisplayOrder"]);
                            }

                            availableStepSet.Steps.Add(stepID, stepInfo);
                        }
                        #endregion // add the step information
                        
                        #region add the member question information
                        string step_qid = String.Empty;
                        // A null QuestionType keeps the enum's zero value. A column is then read
                        // only if that value happens to match one of the cases below.
                        AvailableStepQuestionTypes stepQuestionType = default(AvailableStepQuestionTypes);
                        if(reader["QuestionType"] != DBNull.Value)
                        {
                            stepQuestionType = (AvailableStepQuestionTypes)Convert.ToInt16(reader["QuestionType"]);
                        }

                        // Each question type reads exactly one ID column. The three
                        // SpecialConfigurator variants share SpecialConfiguratorQuestionID, and a
                        // type with no case leaves step_qid empty.
                        switch (stepQuestionType)
                        {
                            case AvailableStepQuestionTypes.ExtensibleMullQuestion:
                                if (reader["ExtensibleMullQuestionID"] != DBNull.Value)
                                {
                                    step_qid = reader["ExtensibleMullQuestionID"].ToString();
                                }
                                break;
                            case AvailableStepQuestionTypes.GrilleAppQuestion:
                                if (reader["GrilleAppQuestionID"] != DBNull.Value)
                                {
                                    step_qid = reader["GrilleAppQuestionID"].ToString();
                                }
                                break;
                            case AvailableStepQuestionTypes.GrillePatternQuestion:
                                if (reader["GrillePatternQuestionID"] != DBNull.Value)
                                {
                                    step_qid = reader["GrillePatternQuestionID"].ToString();
                                }
                                break;
                            case AvailableStepQuestionTypes.GrilleQuestion:
                                if (reader["GrilleQuestionID"] != DBNull.Value)
                                {
                                    step_qid = reader["GrilleQuestionID"].ToString();
                                }
                                break;
                            case AvailableStepQuestionTypes.SpecialConfigurator:
                            case AvailableStepQuestionTypes.SpecialConfigurator_EW:
                            case AvailableStepQuestionTypes.SpecialConfigurator_LiteApp:
                                if (reader["SpecialConfiguratorQuestionID"] != DBNull.Value)
                                {
                                    step_qid = reader["SpecialConfiguratorQuestionID"].ToString();
                                }
                                break;
                            case AvailableStepQuestionTypes.WindowDimension:
                                if (reader["WindowDimensionID"] != DBNull.Value)
                                {
                                    step_qid = reader["WindowDimensionID"].ToString();
                                }
                                break;
                            case AvailableStepQuestionTypes.WindowGroupDimension:
                                if (reader["WindowGroupDimensionID"] != DBNull.Value)
                                {
                                    step_qid = reader["WindowGroupDimensionID"].ToString();
                                }
                                break;
                            case AvailableStepQuestionTypes.WindowQuestion:
                                if (reader["QuestionID"] != DBNull.Value)
                                {
                                    step_qid = reader["QuestionID"].ToString();
                                }
                                break;
                            case AvailableStepQuestionTypes.WindowSetDimension:
                                if (reader["WindowSetDimensionID"] != DBNull.Value)
                                {
                                    step_qid = reader["WindowSetDimensionID"].ToString();
                                }
                                break;
                            case AvailableStepQuestionTypes.WrappingQuestion:
                                if (reader["WrappingQuestionID"] != DBNull.Value)
                                {
                                    step_qid = reader["WrappingQuestionID"].ToString();
                                }
                                break;
                        }

                        // A member is added only when its chosen ID column held text. A step with
                        // no members, whose member columns are all null, is therefore kept as a
                        // step but gets no question.
                        if (!String.IsNullOrWhiteSpace(step_qid))
                        {
                            // A null MemberDisplayOrder becomes 0.
                            int displayOrder = 0;
                            if (reader["MemberDisplayOrder"] != DBNull.Value)
                            {
                                displayOrder = Convert.ToInt32(reader["MemberDisplayOrder"]);
                            }

                            // The question is attached to the step created or found above for the
                            // same row's stepID, with null passed as its third argument.
                            availableStepSet.AddQuestionToStep(
                                new AvailableStepQuestion(step_qid, stepQuestionType, null, displayOrder),
                                stepID
                                );
                        }
                        #endregion // add the member question information
                    }
                }
            }

            // Null here means the set ID matched no StepSets row, because every existing set
            // produces at least one row through the LEFT JOINs.
            return availableStepSet;
        }
        #endregion // StepSet(s)
    }
}
