/*
 * Loads window-configuration lookup data from SQL Server for RemoteDataAccess: call-size answer
 * pairs, extra dimension target values, drawing offsets, and wrapping question groups with their
 * answers, and assembles wrapping group objects from them. The call-size and offset loaders share
 * one pattern under the m_sLocker lock. They check the schema version, look in a per-kind cache,
 * and on a miss run either a stored procedure (schemas at or past WebConfiguratorSP) or an inline
 * SELECT, then cache the filled list. GetMullWindowGroup ties the rest together: it takes a
 * wrapping object from the brand's PK cache when one exists, otherwise builds one and loads its
 * question groups through GetWrappingQuestions. GetWrappingQuestions calls LoadWrapAnswers once
 * for each question row.
 */
using System;
using System.Data;
using ZALDETIA.CommonLibrary.CentralizedProductFiltering;
using System.Data.SqlClient;
using System.Data.SqlServerCe;
using WeltaRia.Data;
using ZALDETIA.CommonLibrary;
using System.Linq;
using ZALDETIA.CommonLibrary.ProductGroups;

namespace WeltaRia.Data
{
    public partial class RemoteDataAccess : IInternalDataAccess
    {
        /// <summary>
        /// Returns the call-width/call-height answer pairs for one short description, loaded once
        /// and then served from m_CallSizeCache; a database null in either id column leaves that id
        /// at the object's default.
        /// </summary>
        public CallWidthToCallHeightList GetWindowCallSizeAnswers(string ShortDescription)
        {
            // Schemas before AutoPK1 get a fresh empty list that is not cached, so no query runs
            // and nothing is stored.
            if (m_eCurrentSchemaVersion < DBSchemaVersions.AutoPK1)
                return new CallWidthToCallHeightList();

            // The lock covers both the cache check and the fill, so two threads missing on the
            // same key do not both query and add.
            lock (m_sLocker)
            {
                // A null from the cache means not loaded yet; a cached empty list counts as
                // loaded, so a description with no rows is queried only once.
                var oListData = m_CallSizeCache.GetData(ShortDescription);

                if (oListData == null)
                {
                    oListData = new CallWidthToCallHeightList();
                    using (SqlConnection conn = GetSQLConnection())
                    {
                        // MeetsEgress exists only from the WindowCallSizeMeetsEgress schema on;
                        // this flag gates both adding the column to the inline SELECT and reading
                        // it below, because reading a column the result lacks throws.
                        bool hasMeetsEgress = (m_eCurrentSchemaVersion >= DBSchemaVersions.WindowCallSizeMeetsEgress);
                        using (var oCommand = new SqlCommand())
                        {
                            oCommand.Connection = conn;

                            // From WebConfiguratorSP on the stored procedure is used; earlier
                            // schemas get the inline query built in the else branch.
                            if (m_eCurrentSchemaVersion >= DBSchemaVersions.WebConfiguratorSP)
                            {
                                oCommand.CommandText = "GetWindowCallSizeAnswers";
                                oCommand.CommandType = CommandType.StoredProcedure;
                                var shortDescriptionParameter = new SqlParameter("@ShortDescription", SqlDbType.NVarChar);
                                shortDescriptionParameter.Value = ShortDescription;
                                oCommand.Parameters.Add(shortDescriptionParameter);
                            }
                            else
                            {
                                // Example: with MeetsEgress the final text is "SELECT
                                // CallHeightAnswerID, CallWidthAnswerID, MeetsEgress FROM
                                // WindowCallSizeAnswers WHERE ShortDescription =
                                // @ShortDescription"; without it the MeetsEgress column is left
                                // out.
                                string sSQL = "SELECT CallHeightAnswerID, CallWidthAnswerID" + (hasMeetsEgress ? ", MeetsEgress" : string.Empty) + " FROM WindowCallSizeAnswers";
                                sSQL += " WHERE ShortDescription = @ShortDescription";
                                oCommand.CommandText = sSQL;
                                oCommand.CommandType = CommandType.Text;
                                // A null description is sent as an empty string on this path, so
                                // the query compares against '' instead of receiving a null
                                // parameter value.
                                oCommand.Parameters.AddWithValue("@ShortDescription", (object)ShortDescription ?? string.Empty);
                            }

                            // CloseConnection closes the connection as soon as the reader closes;
                            // the enclosing using blocks still dispose everything if reading
                            // throws.
                            using (SqlDataReader reader = oCommand.ExecuteReader(CommandBehavior.CloseConnection))
                            {
                                while (reader.Read())
                                {
                                    var oData = new CallWidthToCallHeight();
                                    if (reader["CallHeightAnswerID"] != DBNull.Value)
                                        oData.HeightAnswerID = (Guid) reader["CallHeightAnswerID"];

                                    if (reader["CallWidthAnswerID"] != DBNull.Value)
                                        oData.WidthAnswerID = (Guid) reader["CallWidthAnswerID"];

                                    // The flag is tested first so the MeetsEgress column is only
                                    // touched when the schema provides it.
                                    if (hasMeetsEgress && reader["MeetsEgress"] != DBNull.Value)
                                        oData.MeetsEgress = (Boolean) reader["MeetsEgress"];

                                    oListData.Add(oData);
                                }
                                reader.Close();
                            }
                        }
                    }

                    // The list is cached even when empty, keyed by the raw short description.
                    m_CallSizeCache.AddData(oListData, ShortDescription);
                }

                return oListData;
            }
        }


        /// <summary>
        /// Same cache-then-query flow as GetWindowCallSizeAnswers, for windowsets; it reads no
        /// MeetsEgress column, so every returned pair keeps its default for that flag.
        /// </summary>
        public CallWidthToCallHeightList GetWindowsetCallSizeAnswers(string ShortDescription)
        {
            // Schemas before WindowsetCallSizes get an uncached empty list.
            if (m_eCurrentSchemaVersion < DBSchemaVersions.WindowsetCallSizes)
                return new CallWidthToCallHeightList();

            lock (m_sLocker)
            {
                CallWidthToCallHeightList oListData = m_WindowsetCallSizeCache.GetData(ShortDescription);

                if (oListData == null)
                {
                    oListData = new CallWidthToCallHeightList();
                    using (SqlConnection oConnection = GetSQLConnection())
                    {
                        // Only a stored-procedure path exists here; the WindowsetCallSizes check
                        // above is the sole schema gate before calling it.
                        var command = new SqlCommand("GetWindowsetCallSizeAnswers", oConnection) {CommandType = CommandType.StoredProcedure};
                        var shortDescriptionParameter = new SqlParameter("@ShortDescription", SqlDbType.NVarChar);
                        shortDescriptionParameter.Value = ShortDescription;
                        command.Parameters.Add(shortDescriptionParameter);

                        using (SqlDataReader oReader = command.ExecuteReader(CommandBehavior.CloseConnection))
                        {
                            while (oReader.Read())
                            {
                                var oData = new CallWidthToCallHeight();
                                if (oReader["CallHeightAnswerID"] != DBNull.Value)
                                    oData.HeightAnswerID = (Guid) oReader["CallHeightAnswerID"];

                                if (oReader["CallWidthAnswerID"] != DBNull.Value)
                                    oData.WidthAnswerID = (Guid) oReader["CallWidthAnswerID"];

                                oListData.Add(oData);
                            }
                            oReader.Close();
                        }
                    }
                    // Cached in m_WindowsetCallSizeCache, separate from the window call-size
                    // cache, so the same description can map to different lists in each.
                    m_WindowsetCallSizeCache.AddData(oListData, ShortDescription);
                }

                return oListData;
            }
        }


        /// <summary>
        /// Returns answer-id to target-value pairs for one short description and one dimension
        /// kind, cached per combination of the two.
        /// </summary>
        public DimensionAnswerTargetValueList GetWindowExtraDimensionCallSizeAnswers(string ShortDescription, MeasurementTypes TargetDimensionKind)
        {
            lock (m_sLocker)
            {
                // The key joins the description and the enum member's name with a colon, giving
                // one entry per dimension kind; e.g. description "A1" with a kind named K gives
                // "A1:K".
                string sCacheKey = ShortDescription + ":" + TargetDimensionKind.ToString();
                DimensionAnswerTargetValueList oListData = m_ExtraCallSizeCache.GetData(sCacheKey);

                if (oListData == null)
                {
                    oListData = new DimensionAnswerTargetValueList();
                    using (SqlConnection oConnection = GetSQLConnection())
                    {
                        // Below ShortSideAndRadiusDimensionFiltering no query runs, but the empty
                        // list is still cached below, so later calls for the same key return it
                        // without querying.
                        if (m_eCurrentSchemaVersion >= DBSchemaVersions.ShortSideAndRadiusDimensionFiltering)
                        {
                            var command = new SqlCommand("GetWindowExtraDimensionCallSizeAnswers", oConnection) {CommandType = CommandType.StoredProcedure};

                            var shortDescriptionParameter = new SqlParameter("@ShortDescription", SqlDbType.NVarChar);
                            shortDescriptionParameter.Value = ShortDescription;
                            command.Parameters.Add(shortDescriptionParameter);

                            var targetDimensionKindParameter = new SqlParameter("@TargetDimensionKind", SqlDbType.Int);
                            targetDimensionKindParameter.Value = (int)TargetDimensionKind;
                            command.Parameters.Add(targetDimensionKindParameter);

                            using (SqlDataReader oReader = command.ExecuteReader(CommandBehavior.CloseConnection))
                            {
                                while (oReader.Read())
                                {
                                    // A null AnswerID or TargetDimensionFloatValue leaves that
                                    // property at its default.
                                    var oData = new DimensionAnswerTargetValue();
                                    if (oReader["AnswerID"] != DBNull.Value)
                                        oData.AnswerID = (Guid) oReader["AnswerID"];

                                    // Convert.ToSingle accepts any numeric column type and narrows
                                    // it to float.
                                    if (oReader["TargetDimensionFloatValue"] != DBNull.Value)
                                        oData.TargetValue = Convert.ToSingle(oReader["TargetDimensionFloatValue"]);

                                    oListData.Add(oData);
                                }
                            }
                        }
                        // Runs on both schema paths, so an empty result is cached too.
                        m_ExtraCallSizeCache.AddData(oListData, sCacheKey);
                    }
                }
                return oListData;
            }
        }

        /// <summary>
        /// Goes through the same cache, so the first call for a key runs the query and later calls
        /// only count the cached list.
        /// </summary>
        public bool HasWindowExtraDimensionCallSizeAnswers(string ShortDescription, MeasurementTypes TargetDimensionKind)
        {
            bool bHasAnswers = false;
            if (GetWindowExtraDimensionCallSizeAnswers(ShortDescription, TargetDimensionKind).Count > 0)
                bHasAnswers = true;

            return bHasAnswers;
        }


        /// <summary>
        /// Returns the drawing offsets for a series, product type, shape, base product type and
        /// configuration; a stored value of 0 in any of those columns matches every requested
        /// value.
        /// </summary>
        public DrawingOffsetList GetDrawingOffsets(int SeriesID, ProductTypes PType, WindowTypes Shape, ProductTypes BasePType, ProductConfigurations PConf)
        {
            if (m_eCurrentSchemaVersion < DBSchemaVersions.DrawingOffsets)
                return new DrawingOffsetList();

            lock (m_sLocker)
            {
                // Example key: series 12, product type 3, shape 1, base type 0, configuration 2
                // gives "12|3|1|0|2"; each enum is keyed by its numeric value.
                string sCacheKey = SeriesID.ToString() + "|" + ((int)PType).ToString() + "|" + ((int)Shape).ToString() + "|"
                                    + ((int)BasePType).ToString() + "|" + ((int)PConf).ToString();

                DrawingOffsetList oListData = m_OffsetCache.GetData(sCacheKey);

                if (oListData == null)
                {
                    oListData = new DrawingOffsetList();
                    string sSeriesID = SeriesID.ToString();
                    string sType = ((int)PType).ToString();
                    string sShape = ((int)Shape).ToString();
                    string sPConf = ((int)PConf).ToString();
                    string sBaseType = ((int)BasePType).ToString();
                    // sNo is "0", the value each filter column is also compared against, making
                    // rows with 0 generic.
                    string sNo = 0.ToString();

                    using (SqlConnection oConnection = GetSQLConnection())
                    {
                        SqlCommand command;
                        // The stored procedure receives each requested id plus a zero for each
                        // No... parameter, mirroring the zero the inline query compares against.
                        if (m_eCurrentSchemaVersion >= DBSchemaVersions.WebConfiguratorSP)
                        {
                            command = new SqlCommand("GetDrawingOffsets", oConnection);
                            command.CommandType = CommandType.StoredProcedure;
                            var seriesIdParameter = new SqlParameter("@SeriesID", SqlDbType.Int);
                            seriesIdParameter.Value = sSeriesID;
                            command.Parameters.Add(seriesIdParameter);

                            var productTypeIdParameter = new SqlParameter("@ProductTypeID", SqlDbType.Int);
                            productTypeIdParameter.Value = sType;
                            command.Parameters.Add(productTypeIdParameter);

                            var shapeIdParameter = new SqlParameter("@ShapeID", SqlDbType.Int);
                            shapeIdParameter.Value = sShape;
                            command.Parameters.Add(shapeIdParameter);

                            var pConfIdParameter = new SqlParameter("@PConfID", SqlDbType.Int);
                            pConfIdParameter.Value = sPConf;
                            command.Parameters.Add(pConfIdParameter);

                            var baseProductTypeIdParameter = new SqlParameter("@BaseProductTypeID", SqlDbType.Int);
                            baseProductTypeIdParameter.Value = sBaseType;
                            command.Parameters.Add(baseProductTypeIdParameter);

                            var noSeriesIdParameter = new SqlParameter("@NoSeriesID", SqlDbType.Int);
                            noSeriesIdParameter.Value = sNo;
                            command.Parameters.Add(noSeriesIdParameter);

                            var noTypeParameter = new SqlParameter("@NoType", SqlDbType.Int);
                            noTypeParameter.Value = sNo;
                            command.Parameters.Add(noTypeParameter);

                            var noShapeParameter = new SqlParameter("@NoShape", SqlDbType.Int);
                            noShapeParameter.Value = sNo;
                            command.Parameters.Add(noShapeParameter);

                            var noPConfIdParameter = new SqlParameter("@NoPConfID", SqlDbType.Int);
                            noPConfIdParameter.Value = sNo;
                            command.Parameters.Add(noPConfIdParameter);

                            var noPTypeParameter = new SqlParameter("@NoPType", SqlDbType.Int);
                            noPTypeParameter.Value = sNo;
                            command.Parameters.Add(noPTypeParameter);
                        }
                        else
                        {
                            // Each clause below keeps rows whose column equals the requested id or
                            // 0; e.g. series 12 matches SeriesID 12 or 0, so generic and specific
                            // rows come back together and the list can hold several offsets of the
                            // same type.
                            string sSQL = "SELECT dof.*, doft.BackendName FROM DrawingOffsets as dof INNER JOIN DrawingOffsetTypes as doft on dof.OffsetTypeID = doft.ID WHERE ";

                            sSQL += " (SeriesID = " + sSeriesID + " OR SeriesID = " + sNo + ")";
                            sSQL += " AND (ProductTypeID = " + sType + " OR ProductTypeID = " + sNo + ")";
                            sSQL += " AND (ShapeID = " + sShape + " OR ShapeID = " + sNo + ")";
                            sSQL += " AND (ProductConfigurationID = " + sPConf + " OR ProductConfigurationID = " + sNo + ")";
                            sSQL += " AND (BaseProductTypeID = " + sBaseType + " OR BaseProductTypeID = " + sNo + ")";

                            command = new SqlCommand(sSQL, oConnection);
                            command.CommandType = CommandType.Text;

                        }

                        // No CloseConnection here; the connection is closed when the enclosing
                        // using block disposes it.
                        SqlDataReader oReader = command.ExecuteReader();
                        while (oReader.Read())
                        {
                            // Each row becomes one DrawingOffset from its offset type id and the
                            // joined type's BackendName; the stored ids are copied back, so
                            // callers can tell generic rows (0) from exact ones.
                            var oOffset = new DrawingOffset(Convert.ToInt32(oReader["OffsetTypeID"]),
                                                         Convert.ToString(oReader["BackendName"]));

                            oOffset.SeriesID = Convert.ToInt32(oReader["SeriesID"]);
                            oOffset.Shape = (WindowTypes)Convert.ToInt32(oReader["ShapeID"]);
                            oOffset.ProductType = (ProductTypes)Convert.ToInt32(oReader["ProductTypeID"]);
                            oOffset.BaseProductType = (ProductTypes)Convert.ToInt32(oReader["BaseProductTypeID"]);
                            oOffset.ProductConfiguration = (ProductConfigurations)Convert.ToInt32(oReader["ProductConfigurationID"]);
                            // OffsetValue is narrowed to float.
                            oOffset.Value = Convert.ToSingle(oReader["OffsetValue"]);

                            oListData.Add(oOffset);
                        }
                        oReader.Close();
                    }
                    // Cached under the combined key, including when no rows matched.
                    m_OffsetCache.AddData(oListData, sCacheKey);
                }

                return oListData;
            }
        }


        /// <summary>
        /// Builds the question groups for one wrapping id, each question filled with its answers,
        /// with no caching of its own; GetMullWindowGroup caches the result. Rows must arrive with
        /// all rows of a group consecutive, because a group is closed as soon as the group name
        /// changes.
        /// </summary>
        public QuestionGroupList GetWrappingQuestions(int WrapID, int WID)
        {
            QuestionGroup oGroup = null;
            QuestionGroupList groups = null;
            groups = new QuestionGroupList();

            using (SqlConnection conn = GetSQLConnection())
            {
                SqlCommand cmdQuestions;

                if (m_eCurrentSchemaVersion >= DBSchemaVersions.WebConfiguratorSP)
                {
                    cmdQuestions = new SqlCommand("GetWrappingQuestions", conn);
                    cmdQuestions.CommandType = CommandType.StoredProcedure;
                }
                else
                {
                    // Optional columns are appended only when the schema has them, and the reading
                    // code below checks the same schema versions before touching them.
                    string sSQL = "SELECT WrappingQuestions.*,WrappingQuestionGroups.groupname, WrappingQuestionGroups.backendname as groupbackendname, DefaultAnswer, WrappingQuestionGroups.GroupOrder, WrappingQuestionGroups.GroupID ";
                    if (m_eCurrentSchemaVersion >= DBSchemaVersions.IncludeInAttributeDisplay)
                    {
                        sSQL += ", IncludeInAttributeDisplay ";
                    }
                    if (m_eCurrentSchemaVersion >= DBSchemaVersions.DefaultExpandedState)
                    {
                        sSQL += ", WrappingQuestionGroups.DefaultExpandedState ";
                    }

                    sSQL += "FROM (WrappingQuestionGroups INNER JOIN WrappingQuestions ON WrappingQuestionGroups.GroupID = WrappingQuestions.GroupID) INNER JOIN WrapToQuestions ON WrappingQuestions.QuestionID = WrapToQuestions.QuestionID ";
                    sSQL += "where WrapToQuestions.WrapID = @WrapID";
                    // Ordering by GroupOrder, GroupID and then QuestionOrder keeps each group's
                    // rows together and its questions in display order, which the name-change
                    // grouping below depends on.
                    sSQL += " order by GroupOrder,  WrappingQuestions.GroupID, QuestionOrder";

                    cmdQuestions = new SqlCommand(sSQL, conn);
                    cmdQuestions.CommandType = CommandType.Text;
                }

                // Added after the branch, so both the stored procedure and the inline query
                // receive @WrapID.
                SqlParameter oParam = new SqlParameter("@WrapID", SqlDbType.Int);
                oParam.Value = WrapID;
                cmdQuestions.Parameters.Add(oParam);

                SqlDataReader readAttributes = cmdQuestions.ExecuteReader();

                // Starts empty, so the first row opens a new group.
                String sLastGroup = "";
                while (readAttributes.Read())
                {
                    //If coming to this Attribute for the first time
                    //Lets create a group to put them into

                    if (sLastGroup != (string)readAttributes["GroupName"])
                    {
                        //wrap up old group
                        if (oGroup != null)
                        {
                            // A finished group is added only when the next one starts; the last
                            // group is added after the loop.
                            groups.Add(oGroup);
                        }
                        //start new group

                        oGroup = new QuestionGroup();
                        oGroup.BackendName = Convert.ToString(readAttributes["groupbackendname"]);
                        // Group fields come from the first row of each group; later rows of that
                        // group contribute only their question columns.
                        oGroup.ID = (Guid)readAttributes["GroupID"];

                        // The name goes through DataAccessStatic.Translate keyed by the group id
                        // and the "GroupName" field, using this instance's translator settings.
                        oGroup.Name = DataAccessStatic.Translate(Convert.ToString(readAttributes["GroupName"]), TranslationTables.WrappingQuestionGroups, oGroup.ID.ToString(),
                            "GroupName", m_bEnableTranslator, m_oTranslator);

                        if (m_eCurrentSchemaVersion >= DBSchemaVersions.ShortSideAndRadiusDimensionFiltering)
                        {
                            DataAccessStatic.AddInfoLinks("WrappingQuestionGroups", oGroup, readAttributes, TranslationTables.WrappingQuestionGroups,
                                oGroup.ID.ToString(), m_bEnableTranslator, m_oTranslator);
                        }

                        if (readAttributes["GroupOrder"] != DBNull.Value)
                            oGroup.GroupOrder = (int)readAttributes["GroupOrder"];


                        // The raw, untranslated name is remembered, so the next row is compared
                        // against the database value rather than the translated text.
                        sLastGroup = Convert.ToString(readAttributes["GroupName"]);
                        if (m_eCurrentSchemaVersion >= DBSchemaVersions.DefaultExpandedState)
                        {
                            // DefaultExpandedState is unboxed as a byte and mapped onto
                            // ExpandedState by its numeric value.
                            oGroup.CurrentState = (ExpandedState)Enum.ToObject(typeof(ExpandedState), (byte)readAttributes["DefaultExpandedState"]);
                        }
                    }

                    var oQuestion = new Question();
                    // These int flags are unboxed and become true for any non-zero value.
                    oQuestion.CausesRedraw = Convert.ToBoolean((int)readAttributes["CausesRedraw"]);
                    oQuestion.QuestionID = (Guid)readAttributes["QuestionID"];
                    // The boxed value is cast straight to the enum, so the column's type must
                    // match the enum's underlying type.
                    oQuestion.QuestionType = (QuestionTypes)(readAttributes["QuestionType"]);
                    oQuestion.UOMConversion = Convert.ToBoolean((int)readAttributes["uomConversion"]);
                    oQuestion.DisplayName = DataAccessStatic.Translate(Convert.ToString(readAttributes["DisplayName"]), TranslationTables.WrappingQuestions,
                        oQuestion.QuestionID.ToString(), "DisplayName", this.m_bEnableTranslator, this.m_oTranslator);

                    if (m_eCurrentSchemaVersion >= DBSchemaVersions.ShortSideAndRadiusDimensionFiltering)
                    {
                        DataAccessStatic.AddInfoLinks(oQuestion, readAttributes, TranslationTables.WrappingQuestions,
                            oQuestion.QuestionID.ToString(), m_bEnableTranslator, m_oTranslator);
                    }

                    // Visible also sets DefaultVisible, so the starting visibility is kept
                    // alongside the current one.
                    bool bIsVisible = Convert.ToBoolean((int)readAttributes["Visible"]);
                    oQuestion.Visible = bIsVisible;
                    oQuestion.DefaultVisible = bIsVisible;
                    oQuestion.BackendName = Convert.ToString(readAttributes["BackendName"]);
                    if (readAttributes["DefaultAnswer"] != DBNull.Value)
                    {
                        oQuestion.DefaultAnswer = (string)readAttributes["DefaultAnswer"];
                    }
                    if (m_eCurrentSchemaVersion >= DBSchemaVersions.IncludeInAttributeDisplay && readAttributes["IncludeInAttributeDisplay"] != DBNull.Value)
                    {
                        oQuestion.IncludeInAttributeDisplay = Convert.ToBoolean(readAttributes["IncludeInAttributeDisplay"]);
                    }

                    // The consistency columns exist only from ConsistencyChecks on; a null in
                    // either leaves that flag at its default.
                    if (m_eCurrentSchemaVersion >= DBSchemaVersions.ConsistencyChecks)
                    {
                        if (readAttributes["ConsistencyCheck"] != DBNull.Value)
                            oQuestion.CheckConsistency = Convert.ToBoolean(readAttributes["ConsistencyCheck"]);
                        if (readAttributes["ConsistencyCheckLockedForExternal"] != DBNull.Value)
                            oQuestion.InconsistencyCheckLocked = Convert.ToBoolean(readAttributes["ConsistencyCheckLockedForExternal"]);
                    }

                    if (readAttributes["QuestionOrder"] != DBNull.Value)
                        oQuestion.QuestionOrder = (int)readAttributes["QuestionOrder"];

                    // SqlDataReader throws when a column name is absent from the result, so the
                    // question keeps its default when the column is missing or the cast fails.
                    try
                    {
                        if (readAttributes["ExcludeFromHash"] != DBNull.Value)
                            oQuestion.ExcludeFromHash = Convert.ToBoolean((int)readAttributes["ExcludeFromHash"]);
                    }
                    catch { } // ignore errors if the properties are not defined, default is false

                    try
                    {
                        if (readAttributes["UnansweredStopType"] != DBNull.Value)
                            oQuestion.UnansweredStopType = (StopTypeEnum) (int) readAttributes["UnansweredStopType"];
                    }
                    catch { }

                    if ((m_eCurrentSchemaVersion >= DBSchemaVersions.ShortSideAndRadiusDimensionFiltering) && (readAttributes["AllowDrawingPreview"] != DBNull.Value))
                    {
                        oQuestion.AllowDrawingPreview = Convert.ToBoolean(readAttributes["AllowDrawingPreview"]);
                    }

                    oQuestion.CommonLogicValue = CommonLogicValues.None;
                    // Runs a separate answers query through GetSQLConnection for each question row
                    // while this reader is still open, so a wrapping with N questions costs N + 1
                    // queries.
                    LoadWrapAnswers(oQuestion, WrapID);
                    // DefaultAnswer is assigned again after the answers are loaded, with the same
                    // column value as above.
                    if (readAttributes["DefaultAnswer"] != DBNull.Value)
                    {
                        oQuestion.DefaultAnswer = (string)readAttributes["DefaultAnswer"];
                    }

                    // Questions are appended in row order, which follows QuestionOrder within the
                    // group.
                    oGroup.Questions.Add(oQuestion);
                }
                readAttributes.Close();


                // The last group is added only if it holds a question; with no rows oGroup stays
                // null and the list stays empty.
                if (oGroup != null && oGroup.Questions.Count > 0)
                {
                    groups.Add(oGroup);
                }
            }
            // Applies defaults across the finished list, also when it is empty, using the
            // application configuration.
            DataAccessStatic.SetDefaultAnswer(groups, m_oAppConfig);

            return groups;
        }

        /// <summary>
        /// Finds the deferred conversion entry whose ID equals the enum's numeric value; a missing
        /// entry counts as not completed.
        /// </summary>
        public bool HasDeferredConversionCompleted(DeferredConversion deferredConversion)
        {
            var isComplete = false;

            var deferredConversionData = GetDeferredConversionData()
                .FirstOrDefault(deferredConversionData1 => deferredConversionData1.ID == (int) deferredConversion);

            if (deferredConversionData != null)
                isComplete = deferredConversionData.Completed;

            return isComplete;
        }

        /// <summary>
        /// Fills question.Answers with every answer linked to this wrapping id and question,
        /// ordered by AnswerOrder in the inline query. It sets question.HasHelp when any answer has
        /// a help image and never clears it.
        /// </summary>
        private void LoadWrapAnswers(Question question, int WrapID)
        {
            SqlCommand cmdAnswers;

            using (SqlConnection conn = GetSQLConnection())
            {
                if (m_eCurrentSchemaVersion >= DBSchemaVersions.WebConfiguratorSP)
                {
                    cmdAnswers = new SqlCommand("LoadWrapAnswers", conn);
                    cmdAnswers.CommandType = CommandType.StoredProcedure;
                }
                else
                {
                    cmdAnswers = new SqlCommand("SELECT WrappingAnswers.*, WrapQuestionsToAnswers.leadtime " +
                        "FROM (WrappingAnswers INNER JOIN WrapQuestionsToAnswers ON WrappingAnswers.AnswerID = WrapQuestionsToAnswers.AnswerID) INNER JOIN WrappingQuestions ON WrapQuestionsToAnswers.QuestionID = WrappingQuestions.QuestionID " +
                        "WHERE (((WrapQuestionsToAnswers.WrapID)=@WrapID) AND ((WrapQuestionsToAnswers.QuestionID) = @QuestionID)) " +
                        "order by WrappingAnswers.AnswerOrder ", conn);
                    cmdAnswers.CommandType = CommandType.Text;
                }

                // Both @WrapID and @QuestionID are added on both paths.
                SqlParameter oParam = new SqlParameter("@WrapID", SqlDbType.Int);
                oParam.Value = WrapID;
                cmdAnswers.Parameters.Add(oParam);

                oParam = new SqlParameter("@QuestionID", SqlDbType.UniqueIdentifier);
                oParam.Value = question.QuestionID;
                cmdAnswers.Parameters.Add(oParam);

                // CloseConnection closes this command's connection when its reader is disposed,
                // independently of the outer reader in GetWrappingQuestions.
                using (SqlDataReader readAttributes = cmdAnswers.ExecuteReader(CommandBehavior.CloseConnection))
                {
                    while (readAttributes.Read())
                    {
                        var oAnswer = new Answer();
                        oAnswer.ID = (Guid)readAttributes["AnswerID"];

                        if (readAttributes["HelpImage"] != DBNull.Value)
                        {
                            oAnswer.HelpImage = (string)readAttributes["HelpImage"];
                            // One answer with a help image is enough to mark the whole question as
                            // having help.
                            question.HasHelp = true;
                        }

                        if (readAttributes["HelpDescription"] != DBNull.Value)
                        {
                            oAnswer.HelpDescription = DataAccessStatic.Translate(readAttributes["HelpDescription"].ToString(),
                                TranslationTables.WrappingAnswers, oAnswer.ID.ToString(), "HelpDescription",
                                this.m_bEnableTranslator, this.m_oTranslator);
                        }

                        // DisplayName is translated, but the BackendName fallback below uses the
                        // untranslated column value.
                        oAnswer.DisplayName = DataAccessStatic.Translate(readAttributes["DisplayName"].ToString(), TranslationTables.WrappingAnswers,
                            oAnswer.ID.ToString(), "DisplayName", this.m_bEnableTranslator, this.m_oTranslator);

                        if (readAttributes["BackendName"] != DBNull.Value)
                        {
                            oAnswer.BackendName = (string)readAttributes["BackendName"];
                        }
                        else
                        {
                            // default to the display name
                            oAnswer.BackendName = (string)readAttributes["DisplayName"];
                        }

                        try //coming from an older schema where the field did not exist
                        {
                            if (readAttributes["CustomReportValue"] != DBNull.Value)
                                oAnswer.CustomReportValue = (string)readAttributes["CustomReportValue"];
                        }
                        catch
                        {
                        }

                        if (readAttributes["FloatValue"] != DBNull.Value)
                        {
                            // The unboxing cast requires the column to be a double; the value is
                            // then narrowed to float.
                            var fTempFloat = (double)readAttributes["FloatValue"];
                            //conversion double --> float

                            oAnswer.FloatValue = (float)fTempFloat;
                        }

                        // A null StringValue is passed to Translate as null, and StringValue is
                        // assigned only when Translate returns non-null, so otherwise the answer
                        // keeps its existing value.
                        string sTempString = readAttributes["StringValue"] != DBNull.Value ?
                            readAttributes["StringValue"].ToString() :
                            null;

                        sTempString = DataAccessStatic.Translate(sTempString, TranslationTables.WrappingAnswers, oAnswer.ID.ToString(), "StringValue",
                            this.m_bEnableTranslator, this.m_oTranslator);

                        if (sTempString != null)
                        {
                            oAnswer.StringValue = sTempString;
                        }

                        bool bIsVisible = Convert.ToBoolean((int)readAttributes["Visible"]);
                        oAnswer.Visible = bIsVisible;
                        oAnswer.DefaultVisible = bIsVisible;
                        // LeadTime comes from WrapQuestionsToAnswers in the inline query and is
                        // unboxed as int.
                        oAnswer.LeadTime = (int)readAttributes["LeadTime"];

                        // Hover text is read only when DataAccessStatic.HasAnswerHoverText reports
                        // that this schema version has the Text column.
                        if (DataAccessStatic.HasAnswerHoverText(this.m_eCurrentSchemaVersion))
                        {
                            if (readAttributes["Text"] != DBNull.Value)
                            {
                                oAnswer.HoverText = DataAccessStatic.Translate(readAttributes["Text"].ToString(), TranslationTables.WrappingAnswersHoverData,
                                    oAnswer.ID.ToString(), "Text", m_bEnableTranslator, m_oTranslator);
                            }
                        }

                        if (m_eCurrentSchemaVersion >= DBSchemaVersions.ShortSideAndRadiusDimensionFiltering)
                        {
                            DataAccessStatic.AddInfoLinks(oAnswer, readAttributes, TranslationTables.WrappingAnswers, oAnswer.ID.ToString(),
                                m_bEnableTranslator, m_oTranslator);
                        }

                        question.Answers.Add(oAnswer);
                    }
                }
            }
        }

        /// <summary>
        /// GetMullWindowGroup casts this result to AMullWindowGroup.
        /// </summary>
        public object GetMullWindowGroupObject()
        {
            return new MullWindowGroups();
        }

        /// <summary>
        /// Assembles one wrapping group under the shared lock. It takes the wrapping object from
        /// the brand's PK cache or builds it, fills the group properties, loads question groups
        /// when they did not come from the cache, then attaches product-group associations.
        /// </summary>
        public object GetMullWindowGroup(int WrapID, int WID, int WSID)
        {
            lock (m_sLocker)
            {
                AMullWindowGroup oMWG = (AMullWindowGroup) GetMullWindowGroupObject();

                PKCachedData oWCacheClass = null;

                bool bHasPKCache = false;
                oWCacheClass = GetPKDataCache();

                // A cache hit needs a brand cache, an entry for WrapID, and CreatingPKCache false;
                // while the PK cache is being built, every call takes the build path.
                if (!CreatingPKCache && oWCacheClass != null && oWCacheClass.WrappingCacheClass.ContainsKey(WrapID))
                {
                    // The cached entry is passed through Clone(this) rather than assigned
                    // directly; bHasPKCache then makes the code below skip loading question
                    // groups.
                    oMWG.WrappingDLL = oWCacheClass.WrappingCacheClass[WrapID].Clone(this);
                    bHasPKCache = true;
                    DataAccessStatic.LogPKCacheHitOrMiss(PKDLLTypes.Wrap, WrapID.ToString(), true, oMWG.WrappingDLL, this.m_oAppConfig,
                        CreatingPKCache, m_iCurrentBrandID, m_oPKDataCache.PKCacheUsedExclusions);
                }
                else
                {
                    oMWG.WrappingDLL = (MIREVELWrapping)this.GetMullWindowGroupClass(WrapID);
                    // A miss is logged only when a brand cache exists, so running without a PK
                    // cache produces no miss entries.
                    if (oWCacheClass != null)
                    {
                        DataAccessStatic.LogPKCacheHitOrMiss(PKDLLTypes.Wrap, WrapID.ToString(), false, oMWG.WrappingDLL, this.m_oAppConfig,
                            CreatingPKCache, m_iCurrentBrandID, m_oPKDataCache.PKCacheUsedExclusions);
                    }
                }


                DataAccessStatic.FillMullWindowGroupProperties(oMWG, WrapID, this);

                //retrieve attributes
                if (!bHasPKCache)
                {
                    // DBDriven loads groups through GetWrappingQuestions behind m_WrapQACache
                    // keyed by WrapID; FromPK loads them from PK-generated data; any other method
                    // throws.
                    if (ePKDataMethod == PKDataMethods.DBDriven)
                    {
                        // The cache is created on first use; the surrounding lock keeps two
                        // threads from both creating it.
                        if (m_WrapQACache == null)
                            m_WrapQACache = new ZALDETIACacheGeneric<int, QuestionGroupList>();

                        var vResults = m_WrapQACache.GetData(WrapID);
                        if (vResults == null)
                        {
                            vResults = GetWrappingQuestions(WrapID, WID);
                            m_WrapQACache.AddData(vResults, WrapID);
                        }

                        // The group receives the Clone of the cached list rather than the cached
                        // instance.
                        oMWG.WrappingDLL.QuestionGroups = (QuestionGroupList) vResults.Clone();

                    }
                    else if (ePKDataMethod == PKDataMethods.FromPK)
                    {
                        DataAccessStatic.LoadWrappingPKGeneratedQA(oMWG.WrappingDLL, this.m_oAppConfig);
                    }
                    else
                    {
                        // Any data method other than DBDriven or FromPK is rejected,
                        // and no group is returned.
                        throw new Exception("ERROR - no DB method? " + ePKDataMethod.ToString());
                    } // end of attributes retrieval
                }

                // The common object gets the same reference, so both see one set of groups.
                oMWG.CommonDLL.WrappingQuestionGroups = oMWG.WrappingDLL.QuestionGroups; // need to share them

                // load association of wrapping to product groups
                DataAccessStatic.LoadWrappingProductGroups(WSID, WID, oMWG.WrappingDLL, (m_oAppConfig != null && m_oAppConfig.UseProductGroupDates), this.UsedProductGroupObjectFilterTypes,
                    this.m_oProductGroupHelper, this.ProductGroups, this.m_gClientID, this.m_sBizSegmentCode, CentralizedProductFilterRules);

                return oMWG;
            }
        }

        /// <summary>
        /// GetMullWindowGroup casts this result to MIREVELWrapping.
        /// </summary>
        public object GetMullWindowGroupClass(int WrapID)
        {
            return DataAccessStatic.GetWrappingClass(WrapID, this);
        }

        /// <summary>
        /// This and the accessors below pass this instance to DataAccessStatic and return its
        /// result unchanged.
        /// </summary>
        public object GetLibrary()
        {
            return DataAccessStatic.GetLibrary(this);
        }

        public object GetPKLibrary(int ID, string ClassName)
        {
            return DataAccessStatic.GetPKLibrary(ID, ClassName, this);
        }


        /// <summary>
        /// GetCommonObject and GetCommonClass make the same call.
        /// </summary>
        public object GetCommonObject()
        {
            return DataAccessStatic.GetCommon(this);
        }

        public object GetCommonClass()
        {
            return DataAccessStatic.GetCommon(this);
        }

        /// <summary>
        /// GetWindowGroup and GetWindowGroupStandardObject make the same call.
        /// </summary>
        public object GetWindowGroup()
        {
            return DataAccessStatic.GetWindowGroup(this);
        }

        /// <summary>
        /// Reads a business segment's code on the caller's connection and leaves it open; returns
        /// "" when the schema predates PGandBSPricing, no row matches, or the value is null.
        /// </summary>
        private string GetBusinessSegmentCode(int bizSegmentID, SqlConnection pplusConn)
        {
            SqlCommand cmd = null;
            string sBizSegmentCode = "";

            if (m_eCurrentSchemaVersion >= DBSchemaVersions.WebConfiguratorSP)
            {
                cmd = new SqlCommand("GetBusinessSegmentCode", pplusConn);
                cmd.CommandType = CommandType.StoredProcedure;

                SqlParameter oParam = new SqlParameter("@BizID", SqlDbType.Int);
                oParam.Value = bizSegmentID;
                cmd.Parameters.Add(oParam);
            }
            else if (m_eCurrentSchemaVersion >= DBSchemaVersions.PGandBSPricing)
            {
                cmd = new SqlCommand("select Code from businesssegments where id = " + bizSegmentID.ToString(), pplusConn);
                cmd.CommandType = CommandType.Text;
            }

            if (cmd != null)
            {
                object oScalar = cmd.ExecuteScalar();
                // ExecuteScalar returns null when no row comes back and DBNull when the value is
                // NULL; both leave the empty default.
                if (oScalar != null && oScalar != DBNull.Value)
                {
                    sBizSegmentCode = Convert.ToString(oScalar);
                }
            }

            return sBizSegmentCode;
        }
        public object GetWindowGroupStandardObject()
        {
            return DataAccessStatic.GetWindowGroup(this);
        }

        /// <summary>
        /// This is how we test to see if we have a valid PKDataCache, and should use it (check for cache is not null,
        /// check for the brand ID)
        /// </summary>
        /// <returns></returns>
        private PKCachedData GetPKDataCache()
        {
            PKCachedData oPKData = null;

            // Null means either no PK cache is loaded or it has no entry for the current brand;
            // GetMullWindowGroup then builds the wrapping object itself.
            if (m_oPKDataCache != null && m_oPKDataCache.BrandCache.ContainsKey(m_iCurrentBrandID))
            {
                oPKData = m_oPKDataCache.BrandCache[m_iCurrentBrandID];
            }

            return oPKData;
        }
    }
}
