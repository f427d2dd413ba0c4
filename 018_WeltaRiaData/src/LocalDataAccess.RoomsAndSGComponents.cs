/*
 * Loads stored result dimensions and their answers, builds a Room with its questions and answers
 * from the catalogue, and lists spacer-glass component records (backers, spacers, boxes, caming,
 * caming widths, groove types, metal materials) from the SG_ tables. Result dimensions are read
 * through the connection passed in, with OleDb syntax. Their answers are read through a new OleDb
 * connection built from a design point connection string. Room and SG reads use the shared
 * pplusConn and m_ProviderType, and most of them hold m_oLocker. GetRoom builds the standard Room
 * first, then loads questions, then each question's answers, then applies default answers.
 */
using System;
using System.Data;
using System.Collections;
using System.Data.Common;
using System.Data.OleDb;
using System.Data.SqlServerCe;
using System.Data.SQLite;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia;
using ZALDETIA.LocalDataAccess;

namespace WeltaRia.Data
{
	public partial class LocalDataAccess : IInternalDataAccess
	{
        /// <summary>
        /// This function loads the parameters for the specified result from the specified Pplus connection. This is mainly
        /// used because the Result class is dependent on the Window class.
        /// </summary>
        /// <param name="ID">ID of the result to load parameters for.</param>
        /// <param name="conn">A Pplus connection to retrieve the result parameters from.</param>
        /// <returns>The dimensions of the result.</returns>
        private DimensionList LoadResultWindowsetDimensions(Guid ID, IDbConnection conn,
                                                            bool SelectedQuestionsOnly, string DesignPointConnectionString)
        {
            // Reads every dimension row for result ID from conn. For each row it builds a
            // Dimension and fills its Answers with a second query through
            // LoadResultWindowsetDimensionAnswers. Dimensions are added in the query's order. The
            // SQL always uses OleDb GUID syntax, whatever m_ProviderType is.
            DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, "LoadResultWindowsetDimensions");

            DimensionList WinDimensions = new DimensionList();

            // With SelectedQuestionsOnly true, the text becomes "select * from
            // ResultWindowsetDimensions where resultid = <guid literal> and selected = 1 order by
            // selected desc, displayname". Without the flag, unselected rows are also returned,
            // sorted after the selected ones.
            string sSQL = "select * from ResultWindowsetDimensions where resultid = " + ZALDETIA.LocalDataAccess.DBFactory.GetGuidSyntax(DataProviderType.OleDb, ID);
            if (SelectedQuestionsOnly) sSQL += " and selected = 1";
            sSQL += " order by selected desc, displayname";

            using (DbCommand comm = ZALDETIA.LocalDataAccess.DBFactory.GetCommand(DataProviderType.OleDb, sSQL, conn))
            {
                using (DbDataReader dReader = comm.ExecuteReader())
                {

                    while (dReader.Read())
                    {
                        Dimension oDimension = new Dimension();

                        // The stored current value is marked as answered by the user.
                        // Convert.ToSingle throws on a DBNull CurrentFloatValue, so that column
                        // must hold a value for every row read.
                        oDimension.SetValueAndAnsweredBy(Convert.ToSingle(dReader["CurrentFloatValue"]), AnsweredBy.User);

                        oDimension.DisplayName = (string)dReader["DisplayName"];
                        // The ID is parsed from the column's text form, so the column must render
                        // as GUID text that new Guid accepts, or a FormatException ends the load.
                        oDimension.DimensionID = new Guid(dReader["DimensionID"].ToString());
                        oDimension.MeasurementKind = (MeasurementTypes)Convert.ToInt32(dReader["MeasurementTypes"]);
                        // The same SelectedQuestionsOnly flag also filters the answers. Each
                        // dimension therefore costs one extra connection open and query against
                        // DesignPointConnectionString, not against conn.
                        oDimension.Answers = LoadResultWindowsetDimensionAnswers(ID, oDimension.DimensionID, SelectedQuestionsOnly, DesignPointConnectionString);

                        WinDimensions.Add(oDimension);
                    }
                }
            }

            DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);
            return WinDimensions;
        }

        private AnswerList LoadResultWindowsetDimensionAnswers(Guid ID, Guid DimensionID,
                                                               bool SelectedAnswersOnly, string DesignPointConnectionString)
        {
            // Opens its own OleDb connection from DesignPointConnectionString and reads the
            // answers stored for one result and dimension. Selected answers come first, then the
            // rest by display name. Each row becomes an Answer with ID, FloatValue, DisplayName
            // and BackendName.
            DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, "LoadResultWindowsetDimensionAnswers");

            AnswerList WinDimensionAnswers = new AnswerList();

            // This connection is opened here and closed after the command and reader have been
            // disposed by their using blocks.
            IDbConnection conn = new OleDbConnection();
            conn.ConnectionString = DesignPointConnectionString;
            conn.Open();
            string sSQL = "select * from ResultWindowsetDimensionAnswers where resultid = " + ZALDETIA.LocalDataAccess.DBFactory.GetGuidSyntax(DataProviderType.OleDb, ID) + " and DimensionID = " + ZALDETIA.LocalDataAccess.DBFactory.GetGuidSyntax(DataProviderType.OleDb, DimensionID);
            if (SelectedAnswersOnly) sSQL += " and selected = 1";
            sSQL += " order by selected desc, displayname";

            using (DbCommand comm = ZALDETIA.LocalDataAccess.DBFactory.GetCommand(DataProviderType.OleDb, sSQL, conn))
            {
                using (DbDataReader dReader = comm.ExecuteReader())
                {

                    while (dReader.Read())
                    {
                        Answer oAnswer = new Answer();

                        oAnswer.ID = new Guid(dReader["AnswerID"].ToString());
                        oAnswer.FloatValue = Convert.ToSingle(dReader["FloatValue"]);
                        // Rows in this table supply only a float value, so the string value is
                        // explicitly left null.
                        oAnswer.StringValue = null;
                        oAnswer.DisplayName = (string)dReader["DisplayName"];
                        oAnswer.BackendName = (string)dReader["BackendName"];

                        WinDimensionAnswers.Add(oAnswer);
                    }
                }
            }

            conn.Close();
            DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);
            return WinDimensionAnswers;
        }

        //****************************
        // Room
        //****************************
        private Room GetRoomStandardObject()
        {
            // Builds a Room that shares this data access object's settings: the app config, debug
            // mode, performance list, property bag, markup date, library, pricing version and
            // quote. GetRoom then adds the questions.
            Room roomObject = new Room();

            roomObject.DataAccess = this;
            roomObject.ParadigmPlusAppConfig = m_oAppConfig;
            roomObject.DebugMode = debugmode;
            roomObject.paradigmPerformanceList = this.ppl;
            roomObject.PropertyBag = this.m_ahPropertyBag;
            roomObject.MarkupDate = this.MarkupDate;

            // The library is looked up once per Room, through DataAccessStatic.GetLibrary with
            // this instance.
            roomObject.LibraryObject = DataAccessStatic.GetLibrary(this);

            roomObject.PricingVersion = m_ePricingVersion;
			roomObject.Quote = m_oQuote;

            // The comment default comes from the app config, so it is set only when a config is
            // present. The config reference itself is assigned above even when it is null.
            if (m_oAppConfig != null)
            {
                roomObject.CommentRoomField = m_oAppConfig.CommentDefaultValue;
            }

            // Discounts, promotions and warranties are assigned only when non-null, so a null
            // field here leaves whatever value the new Room already had.
            if (m_oAvailableDiscounts != null)
            {
                roomObject.AvailableDiscountInfos = m_oAvailableDiscounts;
            }

            if (m_oAvailablePromotions != null)
            {
                roomObject.AvailablePromotions = m_oAvailablePromotions;
            }

            if (m_oWarrantiesAvailable != null)
            {
                roomObject.WarrantiesAvailable = m_oWarrantiesAvailable;
            }

            return roomObject;
        }

        public object GetRoom()
        {
            // Holds m_oLocker for the whole build, so the room and its question and answer queries
            // run one caller at a time on this instance. The Room returned by
            // GetRoomStandardObject is held as an ARoom.
            lock (m_oLocker)
            {
                DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, "GetRoom");

                ARoom roomObject = GetRoomStandardObject();

                // Room questions exist only from schema ScriptNotes onward. On older catalogues, the room
                // is returned with no questions.
                if (m_eCurrentSchemaVersion >= DBSchemaVersions.ScriptNotes) this.LoadRoomQuestions(roomObject);

                DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);
                return roomObject;
            }
        }

        private void LoadRoomQuestions(ARoom oRoom)
        {
            // Reads all room questions in QuestionOrder from pplusConn and adds them to
            // oRoom.RoomQuestions. It then loads each question's answers and finally applies
            // default answers. The selected columns depend on the current schema version.
            DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, "LoadRoomQuestions");

            QuestionInt oQuestion;

            string sSQL = "SELECT Q.QuestionID, Q.Visible, Q.DisplayName, Q.QuestionType, Q.ConvertUOM, Q.QuestionOrder, Q.BackendName, Q.IncludeInAttributeDisplay, Q.DefaultAnswer ";
            // These consistency columns exist only from schema ConsistencyChecks onward. The read further down
            // checks the same version, so selecting them and reading them stay paired.
            if (m_eCurrentSchemaVersion >= DBSchemaVersions.ConsistencyChecks) sSQL += ", Q.ConsistencyCheck, Q.ConsistencyCheckLockedForExternal ";
            sSQL += "FROM RoomQuestions Q ORDER BY Q.QuestionOrder";

            using (DbCommand comm = ZALDETIA.LocalDataAccess.DBFactory.GetCommand(m_ProviderType, sSQL, pplusConn))
            {
                comm.CommandType = CommandType.Text;

                using (DbDataReader dReader = comm.ExecuteReader())
                {
                    while (dReader.Read())
                    {
                        oQuestion = new QuestionInt();

                        oQuestion.QuestionID = Convert.ToInt32(dReader["QuestionID"]);
                        // Visible and DefaultVisible both take the stored flag, so DefaultVisible
                        // keeps the catalogue value even if Visible is changed later.
                        bool visible = Convert.ToBoolean(dReader["Visible"]);
                        oQuestion.Visible = visible;
                        oQuestion.DefaultVisible = visible;
                        // The translation is keyed by the question ID text within the
                        // RoomQuestions table and its DisplayName field. With the translator
                        // disabled, the stored text is passed to Translate unchanged.
                        oQuestion.DisplayName = DataAccessStatic.Translate(((string)dReader["DisplayName"]),
                                                                            (WeltaRia.TranslationTables.RoomQuestions),
                                                                            (oQuestion.QuestionID).ToString(), "DisplayName", m_bEnableTranslator, m_oTranslator);
                        oQuestion.QuestionType = (QuestionTypes)Convert.ToInt32(dReader["QuestionType"]);
                        oQuestion.UOMConversion = Convert.ToBoolean(dReader["ConvertUOM"]);
                        oQuestion.QuestionOrder = Convert.ToInt32(dReader["QuestionOrder"]);
                        // A null BackendName falls back to the raw DisplayName column, not the
                        // translated one, so the backend name never depends on the active
                        // language.
                        object oVal = dReader["BackendName"];
                        if (oVal == System.DBNull.Value)
                        {
                            oQuestion.BackendName = (string)dReader["DisplayName"];
                        }
                        else
                        {
                            oQuestion.BackendName = (string)oVal;
                        }
                        // IncludeInAttributeDisplay and DefaultAnswer are optional: a DBNull
                        // leaves the question's own default value in place.
                        oVal = dReader["IncludeInAttributeDisplay"];
                        if (oVal != System.DBNull.Value)
                        {
                            oQuestion.IncludeInAttributeDisplay = Convert.ToBoolean(oVal);
                        }
                        oVal = dReader["DefaultAnswer"];
                        if (oVal != System.DBNull.Value)
                        {
                            oQuestion.DefaultAnswer = (string)oVal;
                        }
                        if (m_eCurrentSchemaVersion >= DBSchemaVersions.ConsistencyChecks)
                        {
                            oVal = dReader["ConsistencyCheck"];
                            if (oVal != System.DBNull.Value)
                            {
                                oQuestion.CheckConsistency = Convert.ToBoolean(oVal);
                            }
                            oVal = dReader["ConsistencyCheckLockedForExternal"];
                            if (oVal != System.DBNull.Value)
                            {
                                oQuestion.InconsistencyCheckLocked = Convert.ToBoolean(oVal);
                            }
                        }

                        oRoom.RoomQuestions.Add(oQuestion);
                    }
                }
            }

            // Answers are loaded only after the question reader has been disposed. Each answer
            // query on pplusConn therefore runs with no question reader still open on that
            // connection.
            foreach (QuestionInt q in oRoom.RoomQuestions)
            {
                this.LoadRoomQuestionAnswers(q);
            }

            // Default answers are applied last, when every question already holds its full answer
            // list.
            DataAccessStatic.SetDefaultAnswer(oRoom.RoomQuestions, oRoom.ParadigmPlusAppConfig);

            DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);
        }

        private void LoadRoomQuestionAnswers(QuestionInt oQuestion)
        {
            // Reads the answers linked to one question through RoomQuestionsToRoomAnswers, ordered
            // by AnswerOrder, and appends them to oQuestion.Answers. Translation, help, backend
            // name and value columns are filled only where they are not DBNull.
            DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, "LoadRoomQuestionAnswers");

            AnswerInt oAnswer;

            string sSQL = "SELECT A.* ";
            sSQL += "FROM (RoomQuestions Q INNER JOIN RoomQuestionsToRoomAnswers QTA ON Q.QuestionID = QTA.QuestionID) INNER JOIN RoomAnswers A ON QTA.AnswerID = A.AnswerID ";
            // For QuestionID 7 the clause reads "WHERE QTA.QuestionID=7 ORDER BY AnswerOrder". The
            // ID is an int, so it is written into the text directly.
            sSQL += "WHERE QTA.QuestionID=" + oQuestion.QuestionID.ToString() + " ";
            sSQL += "ORDER BY AnswerOrder";

            using (DbCommand comm = ZALDETIA.LocalDataAccess.DBFactory.GetCommand(m_ProviderType, sSQL, pplusConn))
            {
                comm.CommandType = CommandType.Text;

                using (DbDataReader dReader = comm.ExecuteReader())
                {
                    while (dReader.Read())
                    {
                        oAnswer = new AnswerInt();
                        oAnswer.AnswerID = Convert.ToInt32(dReader["AnswerID"]);
                        bool visible = Convert.ToBoolean(dReader["Visible"]);
                        oAnswer.Visible = visible;
                        oAnswer.DefaultVisible = visible;
                        oAnswer.DisplayName = DataAccessStatic.Translate(((string)dReader["DisplayName"]),
                                                                          (WeltaRia.TranslationTables.RoomAnswers),
                                                                          (oAnswer.ID).ToString(), "DisplayName", m_bEnableTranslator, m_oTranslator);
                        if (dReader["AnswerOrder"] != System.DBNull.Value) oAnswer.Order = Convert.ToInt32(dReader["AnswerOrder"]);
                        // The help image is trimmed before its length is tested. "img.png" sets
                        // HasHelp on the question, while "   " becomes "" and leaves HasHelp as it
                        // was. Nothing here sets HasHelp back to false.
                        if (dReader["HelpImage"] != System.DBNull.Value)
                        {
                            oAnswer.HelpImage = ((string)dReader["HelpImage"]).Trim();
                            if (oAnswer.HelpImage.Length > 0) oQuestion.HasHelp = true;
                        }
                        if (dReader["HelpDescription"] != System.DBNull.Value)
                        {
                            oAnswer.HelpDescription = DataAccessStatic.Translate((string)dReader["HelpDescription"], (WeltaRia.TranslationTables.RoomAnswers), (oAnswer.ID).ToString(), "HelpDescription", m_bEnableTranslator, m_oTranslator).Trim();
                        }
                        // As with questions, a null BackendName falls back to the untranslated
                        // DisplayName column.
                        if (dReader["BackendName"] != System.DBNull.Value) oAnswer.BackendName = (string)dReader["BackendName"]; else oAnswer.BackendName = (string)dReader["DisplayName"];
                        // FloatValue is read as a double and then narrowed to float, so the
                        // provider's numeric column type does not matter. The value may lose
                        // precision beyond float range.
                        if (dReader["FloatValue"] != System.DBNull.Value) oAnswer.FloatValue = Convert.ToSingle(Convert.ToDouble(dReader["FloatValue"]));
                        if (dReader["StringValue"] != System.DBNull.Value)
                        {
                            oAnswer.StringValue = DataAccessStatic.Translate(((string)dReader["StringValue"]), (WeltaRia.TranslationTables.RoomAnswers), (oAnswer.AnswerID).ToString(), "StringValue", m_bEnableTranslator, m_oTranslator);
                        }
                        oQuestion.Answers.Add(oAnswer);
                    }
                }
            }

            DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);
        }

        private PKDataMethods DeterminePKVersionAccess()
        {
            // Delegates to DataAccessStatic using sBasePath, the base path of this instance.
            return DataAccessStatic.DeterminePKVersionAccess(sBasePath);
        }

        #region Favorites
        /// <summary>
        /// Obsolete; favorites are no longer loaded.
        /// </summary>
        /// <param name="ID">The ID of the favorite.</param>
        /// <returns>An empty array list.</returns>
        [Obsolete]
        public ArrayList LoadFavorite(int ID)
        {
            // The ID is ignored, and a new empty list with capacity 1 is returned on every call.
            return new ArrayList(1);
        }

        /// <summary>
        /// Obsolete; favorites are no longer loaded.
        /// </summary>
        /// <returns>An empty array list.</returns>
        [Obsolete]
        public System.Collections.ArrayList FindAllFavorite()
        {
            return new ArrayList();
        }
        #endregion

        //spacer functions
        public ArrayList GetSGBackerList()
        {
            // Reads all rows of SG_Backer under m_oLocker and maps each row to a Backer. Any
            // failure while querying or filling ends in the empty list created here.
            ArrayList alBacker = new ArrayList();

            lock (m_oLocker)
            {
                try
                {
                    string sSQL = "SELECT * FROM SG_Backer ";
                    using (DbCommand cmd = ZALDETIA.LocalDataAccess.DBFactory.GetCommand(m_ProviderType, sSQL, pplusConn))
                    {
                        cmd.CommandType = CommandType.Text;

                        using (DbDataAdapter adapter = ZALDETIA.LocalDataAccess.DBFactory.GetDataAdapter(m_ProviderType, cmd))
                        {
                            DataSet ds = new DataSet();
                            adapter.Fill(ds);

                            if (ds.Tables[0].Rows.Count > 0)
                            {
                                foreach (DataRow dr in ds.Tables[0].Rows)
                                {
                                    Backer oBacker = new Backer();

                                    // Each field has its own try, so a DBNull, a non-string value
                                    // or a missing column leaves just that property unset while
                                    // the Backer is still added. Thickness is taken from the Width
                                    // column.
                                    try { oBacker.Thickness = (string)dr["Width"]; }
                                    catch { }
                                    try { oBacker.PartName = (string)dr["Name"]; }
                                    catch { }
                                    try { oBacker.PartNumber = (string)dr["PartNumber"]; }
                                    catch { }
                                    try { oBacker.Description = (string)dr["Description"]; }
                                    catch { }
                                    try { oBacker.Type = (string)dr["Type"]; }
                                    catch { }
                                    alBacker.Add(oBacker);
                                }
                            }
                        }
                    }
                }
                catch
                {
                    // without changing signature, just return the empty array list
                }
            }
            return alBacker;
        }

        public ArrayList GetSGSpacerList(string sSpacerType, string sSpacerWidth, float fSpacerMaxThickness)
        {
            // Returns spacers filtered by type and width in SQL, and optionally by thickness in
            // memory, ordered by type. A null sSpacerType or sSpacerWidth throws on .Length inside
            // the try, which yields the empty list.
            ArrayList alSpacer = new ArrayList();

            lock (m_oLocker)
            {
                try
                {
                    string sSQL = "SELECT * FROM SG_Spacer ";
                    // WHERE is added only when at least one filter is non-empty. For type "A" and
                    // width "" the text becomes "SELECT * FROM SG_Spacer  WHERE
                    // (((SG_Spacer.Type)='A')) ORDER BY SG_Spacer.Type". When both are given, they
                    // are joined with AND.
                    if (sSpacerType.Length > 0 || sSpacerWidth.Length > 0)
                    {
                        sSQL += " WHERE";
                    }
                    if (sSpacerType.Length > 0)
                    {
                        // Single quotes are doubled so they stay inside the string literal. For
                        // example, O'B is written as 'O''B'.
                        sSQL = sSQL
              + " (((SG_Spacer.Type)='" + sSpacerType.Replace("'", "''") + "'))";
                    }
                    if ((sSpacerType.Length > 0) && (sSpacerWidth.Length > 0))
                    {
                        sSQL += " AND";
                    }
                    if (sSpacerWidth.Length > 0)
                    {
                        sSQL = sSQL
              + " (((SG_Spacer.Width)='" + sSpacerWidth.Replace("'", "''") + "'))";
                    }
                    sSQL += " ORDER BY SG_Spacer.Type ";

                    using (DbCommand cmd = ZALDETIA.LocalDataAccess.DBFactory.GetCommand(m_ProviderType, sSQL, pplusConn))
                    {
                        cmd.CommandType = CommandType.Text;

                        using (DbDataAdapter adapter = ZALDETIA.LocalDataAccess.DBFactory.GetDataAdapter(m_ProviderType, cmd))
                        {
                            DataSet ds = new DataSet();
                            adapter.Fill(ds);

                            if (ds.Tables[0].Rows.Count > 0)
                            {
                                foreach (DataRow dr in ds.Tables[0].Rows)
                                {
                                    Spacer oSpacer = new Spacer();

                                    try { oSpacer.Thickness = (string)dr["Thickness"]; }
                                    catch { }
                                    try { oSpacer.WidthInch = (string)dr["Width"]; }
                                    catch { }
                                    try { oSpacer.Heartline = (string)dr["Heartline"]; }
                                    catch { }
                                    try { oSpacer.Type = (string)dr["Type"]; }
                                    catch { }
                                    try { oSpacer.ChannelType = (string)dr["ChannelType"]; }
                                    catch { }
                                    try { oSpacer.PartName = (string)dr["Name"]; }
                                    catch { }
                                    try { oSpacer.PartNumber = (string)dr["PartNumber"]; }
                                    catch { }
                                    try { oSpacer.Description = (string)dr["Description"]; }
                                    catch { }
                                    alSpacer.Add(oSpacer);
                                }

                                // A value of zero or below turns the filter off. Otherwise only
                                // spacers whose Thickness, as parsed by SGFunctions.GetDecimal and
                                // cast to float, equals fSpacerMaxThickness exactly are kept. With
                                // 0.5 and thicknesses "0.5" and "0.75", only the first is kept.
                                if (fSpacerMaxThickness > 0)
                                {
                                    // filtering by max thickness should always occur
                                    for (int i = 0; i < alSpacer.Count; i++)
                                    {
                                        if ((float)SGFunctions.GetDecimal(((Spacer)alSpacer[i]).Thickness) != fSpacerMaxThickness)
                                        {
                                            // Stepping i back after RemoveAt checks the element
                                            // that shifted into slot i. For [a, b], removing a at
                                            // 0 makes i -1, and the loop increment then tests b at
                                            // 0.
                                            alSpacer.RemoveAt(i--);
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
                catch
                {
                    // without changing signature, just return the empty array list
                }
            }
            return alSpacer;
        }

        public ArrayList GetSGBoxList(string sBoxType, string sBoxWidth)
        {
            // Returns boxes from SG_Box, filtered by type, width, both or neither, and ordered by
            // type. Each row maps to a Box with per-field error tolerance. A null argument or any
            // query failure yields the empty list.
            ArrayList alBox = new ArrayList();

            lock (m_oLocker)
            {
                try
                {

                    string sSQL = "SELECT * FROM SG_Box ";
                    // Exactly one WHERE form is chosen. With type "T" and width "1" the filter is
                    // (Type='T') AND (Width='1'). With only one of them, just that column is
                    // tested. With both empty, all rows are returned.
                    if ((sBoxType.Length > 0) && (sBoxWidth.Length > 0))
                    {
                        sSQL = sSQL + "WHERE (((SG_Box.Type)='" + sBoxType.Replace("'", "''")
                          + "') AND ((SG_Box.Width)='" + sBoxWidth.Replace("'", "''") + "')) ";
                    }
                    else if (sBoxType.Length > 0)
                    {
                        sSQL = sSQL + "WHERE (((SG_Box.Type)='" + sBoxType.Replace("'", "''") + "')) ";
                    }
                    else if (sBoxWidth.Length > 0)
                    {
                        sSQL = sSQL + "WHERE (((SG_Box.Width)='" + sBoxWidth.Replace("'", "''") + "')) ";
                    }
                    sSQL += "ORDER BY SG_Box.Type ";

                    using (DbCommand cmd = ZALDETIA.LocalDataAccess.DBFactory.GetCommand(m_ProviderType, sSQL, pplusConn))
                    {
                        cmd.CommandType = CommandType.Text;

                        using (DbDataAdapter adapter = ZALDETIA.LocalDataAccess.DBFactory.GetDataAdapter(m_ProviderType, cmd))
                        {
                            DataSet ds = new DataSet();
                            adapter.Fill(ds);

                            if (ds.Tables[0].Rows.Count > 0)
                            {
                                foreach (DataRow dr in ds.Tables[0].Rows)
                                {
                                    Box oBox = new Box();

                                    try { oBox.WidthInch = (string)dr["Width"]; }
                                    catch { }
                                    try { oBox.Type = (string)dr["Type"]; }
                                    catch { }
                                    try { oBox.Material = (string)dr["Material"]; }
                                    catch { }
                                    try { oBox.PartName = (string)dr["Name"]; }
                                    catch { }
                                    try { oBox.PartNumber = (string)dr["PartNumber"]; }
                                    catch { }
                                    try { oBox.HeartlineInch = (string)dr["HeartlineOffset"]; }
                                    catch { }
                                    try { oBox.Description = (string)dr["Description"]; }
                                    catch { }
                                    alBox.Add(oBox);
                                }
                            }
                        }
                    }
                }
                catch
                {
                    // without changing signature, just return the empty array list
                }
            }
            return alBox;
        }

        public ArrayList GetSGCamingList(string sMaterial)
        {
            // Returns caming records, either all of them or those linked to one box material, and
            // maps each to a Caming. Failures, including a null sMaterial, end in the empty list.
            ArrayList alCaming = new ArrayList();

            lock (m_oLocker)
            {
                try
                {
                    string sSQL;
                    // With a material, the query joins SG_Box to SG_BoxToCaming on material and
                    // then to SG_Caming. Several SG_Box rows with the same material would repeat a
                    // caming row, so DISTINCT collapses those repeats. Neither branch sets an
                    // ORDER BY.
                    if (sMaterial.Length > 0)
                    {
                        sSQL = "SELECT DISTINCT SG_Caming.* ";
                        sSQL += "FROM (SG_Box INNER JOIN SG_BoxToCaming ON SG_Box.Material = SG_BoxToCaming.Box) INNER JOIN SG_Caming ON SG_BoxToCaming.Caming = SG_Caming.Material ";
                        sSQL = sSQL + "WHERE (((SG_BoxToCaming.Box)='" + sMaterial.Replace("'", "''") + "')) ";
                    }
                    else
                    {
                        sSQL = "SELECT * FROM SG_Caming ";
                    }

                    using (DbCommand cmd = ZALDETIA.LocalDataAccess.DBFactory.GetCommand(m_ProviderType, sSQL, pplusConn))
                    {
                        cmd.CommandType = CommandType.Text;

                        using (DbDataAdapter adapter = ZALDETIA.LocalDataAccess.DBFactory.GetDataAdapter(m_ProviderType, cmd))
                        {
                            DataSet ds = new DataSet();
                            adapter.Fill(ds);

                            if (ds.Tables[0].Rows.Count > 0)
                            {
                                foreach (DataRow dr in ds.Tables[0].Rows)
                                {
                                    Caming oCaming = new Caming();

                                    try { oCaming.WidthInch = (string)dr["Width"]; }
                                    catch { }
                                    try { oCaming.Material = (string)dr["Material"]; }
                                    catch { }
                                    try { oCaming.PartName = (string)dr["Name"]; }
                                    catch { }
                                    try { oCaming.PartNumber = (string)dr["PartNumber"]; }
                                    catch { }
                                    try { oCaming.Description = (string)dr["Description"]; }
                                    catch { }
                                    try { oCaming.HeartlineInch = (string)dr["HeartlineOffset"]; }
                                    catch { }
                                    alCaming.Add(oCaming);
                                }
                            }
                        }
                    }
                }
                catch
                {
                    // without changing signature, just return the empty array list
                }
            }
            return alCaming;
        }
        public ArrayList GetSGCamingWidths()
        {
            // Returns the distinct Width values of SG_Caming as strings, under m_oLocker.
            ArrayList alCaming = new ArrayList();

            lock (m_oLocker)
            {
                try
                {
                    string sSQL = "SELECT DISTINCT Width FROM SG_Caming ";

                    using (DbCommand cmd = ZALDETIA.LocalDataAccess.DBFactory.GetCommand(m_ProviderType, sSQL, pplusConn))
                    {
                        cmd.CommandType = CommandType.Text;

                        using (DbDataAdapter adapter = ZALDETIA.LocalDataAccess.DBFactory.GetDataAdapter(m_ProviderType, cmd))
                        {
                            DataSet ds = new DataSet();
                            adapter.Fill(ds);

                            if (ds.Tables[0].Rows.Count > 0)
                            {
                                foreach (DataRow dr in ds.Tables[0].Rows)
                                {
                                    // A DBNull or non-string width fails the cast and is skipped,
                                    // so the list can be shorter than the row count.
                                    try { alCaming.Add((string)dr["Width"]); }
                                    catch { }
                                }
                            }
                        }
                    }
                }
                catch
                {
                    // without changing signature, just return the empty array list
                }
            }
            return alCaming;
        }

        public ArrayList GetSGGrooveTypeList()
        {
            // Reads SG_GrooveTypes with a data reader into Groove objects. The typed getters throw
            // on DBNull or a mismatched column type. The single outer catch then keeps the grooves
            // read so far and drops the rest, and a query failure returns an empty list.
            ArrayList alGrooveType = new ArrayList();

            try
            {
                using (DbCommand cmd = ZALDETIA.LocalDataAccess.DBFactory.GetCommand(m_ProviderType,
                                                                                "SELECT * FROM SG_GrooveTypes",
                                                                                pplusConn))
                {
                    using (DbDataReader rdr = cmd.ExecuteReader())
                    {
                        while (rdr.Read())
                        {
                            Groove groove = new Groove();

                            groove.ID = rdr.GetInt32(rdr.GetOrdinal("ID"));
                            groove.Name = rdr.GetString(rdr.GetOrdinal("Name"));
                            groove.Description = rdr.GetString(rdr.GetOrdinal("Description"));

                            alGrooveType.Add(groove);
                        }
                    }
                }
            }
            catch { }

            return alGrooveType;
        }

        public ArrayList GetSGMetalMaterialList()
        {
            // Works like the groove list for SG_MetalMaterials. A failure in any row stops the
            // read, and the metals read before it are returned.
            ArrayList alMetalMaterial = new ArrayList();

            try
            {
                using (DbCommand cmd = ZALDETIA.LocalDataAccess.DBFactory.GetCommand(m_ProviderType,
                                                                                "SELECT * FROM SG_MetalMaterials",
                                                                                pplusConn))
                {
                    using (DbDataReader rdr = cmd.ExecuteReader())
                    {
                        while (rdr.Read())
                        {
                            MetalMaterial metal = new MetalMaterial();

                            metal.ID = rdr.GetInt32(rdr.GetOrdinal("ID"));
                            metal.Name = rdr.GetString(rdr.GetOrdinal("Name"));
                            metal.Description = rdr.GetString(rdr.GetOrdinal("Description"));

                            alMetalMaterial.Add(metal);
                        }
                    }
                }
            }
            catch { }

            return alMetalMaterial;
        }
    }
}
