/*
 * Reads question data from a database connection into in-memory objects: the question groups and
 * questions of a window, the layout questions and system settings of a window set, and a filtered,
 * sorted product tree. Each query's column list grows with the DBSchemaVersions value passed in,
 * and each reader touches an optional column only under a matching version check, so the select
 * and the read must use the same checks. Text taken from rows goes through Translate, keyed by a
 * translation table, a row id and a field name. The AddInfoLinks helpers build an aliased select
 * fragment for the three InfoLink columns and read the values back under the same names from a
 * reader or a DataRow. Answers and default answers are filled in only after the main reader is
 * disposed.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Data.SqlServerCe;
using System.Data.SQLite;
using System.Collections;
using System.Collections.Generic;
using System.Collections.Concurrent;
using WeltaRia;
using ZALDETIA.LocalDataAccess;
using ZALDETIA.CommonLibrary;
using System.Runtime.ConstrainedExecution;
using FENMERO.ParadigmSqlRetry;
using System.Linq;
using ZALDETIA.CommonLibrary.ProductGroups;
using ZALDETIA.CommonLibrary.CentralizedProductFiltering;
using System.Runtime;
using System.IO.Compression;
using WeltaRia.Data.Cache;

namespace WeltaRia.Data
{
	internal partial class DataAccessStatic
	{
		#region AddInfoLinks

		/// <summary>
		/// Fills window.QuestionGroups with groups and their questions for window.WID, then loads
		/// answers and applies defaults. Rows arrive sorted by group and then by question order, so
		/// one pass is enough: a new QuestionGroup starts whenever GroupID differs from the
		/// previous row's, and each question is appended to the group that is currently open. New
		/// groups are appended to the window's list and are not merged with groups it already
		/// holds.
		/// </summary>
		internal static void LoadWindowQuestions(AWindow window, IDbConnection Connection,
			DBSchemaVersions SchemaVersion, bool EnableTranslator, Translator Translator, bool RemoteMode, ParadigmPlusAppConfig AppConfig)
		{
			// questions.* supplies every per-question column read below, including the optional
			// ones whose reads are gated on the schema version; the group and link columns are
			// named explicitly.
			string strSQL = "SELECT questions.*, questiongroups.groupname, QuestionGroups.backendname as groupbackendname, WindowsToQuestions.DefinesStandard, QuestionGroups.GroupOrder, DefaultAnswer";
			if (SchemaVersion >= DBSchemaVersions.DefaultExpandedState)
				strSQL += ", QuestionGroups.DefaultExpandedState";
			if (SchemaVersion >= DBSchemaVersions.GrilleQuestionMarketingText)
				strSQL += ", QuestionGroups.InfoLinkURL as QuestionGroupInfoLinkURL, QuestionGroups.InfoLinkIconURL as QuestionGroupInfoLinkIconURL, QuestionGroups.InfoLinkToolTipMessage as QuestionGroupInfoLinkToolTipMessage";

			// The parenthesised first join is then joined to WindowsToQuestions, so only questions
			// linked to the window come back, each row carrying its group's columns.
			strSQL += " FROM (QuestionGroups";
			strSQL += " INNER JOIN Questions";
			strSQL += " ON QuestionGroups.GroupID = Questions.GroupID) INNER JOIN WindowsToQuestions";
			strSQL += " ON Questions.QuestionID = WindowsToQuestions.QuestionID";
			strSQL += " WHERE windowstoquestions.WindowID = @WindowID";
			// GroupID sits between GroupOrder and QuestionOrder so that two groups with the same
			// GroupOrder still come back as separate, contiguous runs; without it their questions
			// could interleave, and the change test below would open the same group more than
			// once.
			strSQL += " ORDER BY GroupOrder, Questions.GroupID, QuestionOrder";
			using (IDbCommand command = Connection.CreateCommand())
			{
				command.CommandText = strSQL;
				command.CommandType = System.Data.CommandType.Text;
				IDbDataParameter param = command.CreateParameter();
				param.ParameterName = "@WindowID";
				param.DbType = System.Data.DbType.Int32;
				param.Value = window.WID;
				command.Parameters.Add(param);
				// Holds the group being filled across rows. It stays null until the first row, so
				// that row always opens a group.
				QuestionGroup group = null;
				using (IDataReader reader = command.ExecuteReader())
				{
					while (reader.Read())
					{
						// GroupID is parsed from its string form, so the same code works whether
						// the provider returns a Guid or text.
						Guid groupID = new Guid(reader["GroupID"].ToString());
						if (group == null || groupID != group.ID)
						{
							// A group's own fields are read once, from the first row of its run;
							// later rows of the same group contribute only question columns.
							group = new QuestionGroup();
							group.ID = groupID;
							group.Name = Translate(reader["GroupName"].ToString(),
                                                   TranslationTables.QuestionGroups,
                                                   group.ID.ToString(), "GroupName", EnableTranslator, Translator);
							// The group's backend name must not be NULL, because the direct cast
							// does not accept DBNull.
							group.BackendName = (string) reader["groupbackendname"];
							group.GroupOrder = Convert.ToInt32(reader["GroupOrder"]);
                            
							if (SchemaVersion >= DBSchemaVersions.DefaultExpandedState)
                            {
                                // A NULL DefaultExpandedState leaves CurrentState at the value
                                // QuestionGroup starts with.
                                if (reader["DefaultExpandedState"] != System.DBNull.Value)
                                    group.CurrentState = (ExpandedState)Convert.ToInt32(reader["DefaultExpandedState"]);
								//Info LinK URLS
                                if (SchemaVersion >= DBSchemaVersions.GrilleQuestionMarketingText)
                                {
                                    // These aliased group columns are only selected from GrilleQuestionMarketingText
                                    // on. This check sits inside the DefaultExpandedState block, so both versions
                                    // must be reached.
                                    if (reader["QuestionGroupInfoLinkURL"] != System.DBNull.Value)
                                        group.InfoLinkURL = Translate(reader["QuestionGroupInfoLinkURL"].ToString(),
                                                                      TranslationTables.QuestionGroups,
                                                                      groupID.ToString(), "InfoLinkURL",
                                                                      EnableTranslator, Translator);
                                    if (reader["QuestionGroupInfoLinkIconURL"] != System.DBNull.Value)
                                        group.InfoLinkIconURL = Translate(reader["QuestionGroupInfoLinkIconURL"].ToString(),
                                                                          TranslationTables.QuestionGroups,
                                                                          groupID.ToString(), "InfoLinkIconURL",
                                                                          EnableTranslator, Translator);
                                    if (reader["QuestionGroupInfoLinkToolTipMessage"] != System.DBNull.Value)
                                        group.InfoLinkToolTipMessage = Translate(reader["QuestionGroupInfoLinkToolTipMessage"].ToString(),
                                                                                 TranslationTables.QuestionGroups,
                                                                                 groupID.ToString(), "InfoLinkToolTipMessage",
                                                                                 EnableTranslator, Translator);
                                }
                            }
                            // The group is added before its questions are read; questions from the
                            // following rows are appended to this same object.
                            window.QuestionGroups.Add(group);
						}

                        Question question = new Question();
						// Flag columns are stored as integers, and any nonzero value maps to true:
						// 2 gives true and 0 gives false.
						question.CausesRedraw = Convert.ToBoolean(Convert.ToInt32(reader["CausesRedraw"]));
						question.QuestionID = new Guid(reader["QuestionID"].ToString());
						question.QuestionType = (QuestionTypes) Convert.ToInt32(reader["QuestionType"]);
						question.UOMConversion = Convert.ToBoolean(Convert.ToInt32(reader["uomConversion"]));
						// One value seeds both Visible and DefaultVisible, so DefaultVisible keeps
						// the loaded value even if Visible is changed later.
						bool visible = Convert.ToBoolean(Convert.ToInt32(reader["Visible"]));
						question.Visible = visible;
						question.DefaultVisible = visible;
						question.BackendName = (string) reader["BackendName"];
						question.CommonLogicValue = (CommonLogicValues) Convert.ToInt32(reader["CommonLogicValue"]);
						question.DeletesGlass = Convert.ToBoolean(Convert.ToInt32(reader["DeleteGlass"]));
						question.QuestionOrder = Convert.ToInt32(reader["QuestionOrder"]);
						// Unlike the flags above, only exactly 1 counts as true here: a value of 2
						// gives false.
						question.DefinesStandard = Convert.ToInt32(reader["DefinesStandard"]) == 1; 
                        question.DisplayName = Translate(reader["DisplayName"].ToString(), TranslationTables.Questions, question.QuestionID.ToString(), "DisplayName", EnableTranslator, Translator);

						// defaultAnswerVal is reused below as a scratch holder for each optional
						// column, not only for the default answer.
						Object defaultAnswerVal = reader["DefaultAnswer"];
						if (defaultAnswerVal != System.DBNull.Value)
						{
							question.DefaultAnswer = Convert.ToString(defaultAnswerVal);
						}
                        //Info Link URLS
                        if (SchemaVersion >= DBSchemaVersions.GrilleQuestionMarketingText)
                        {
                            // These question-level InfoLink columns come through questions.*,
                            // while the group-level ones above use the QuestionGroup aliases.
                            defaultAnswerVal = reader["InfoLinkURL"];
                            if (defaultAnswerVal != System.DBNull.Value)
                            {
                                question.InfoLinkURL = Translate(defaultAnswerVal.ToString(), 
                                                                TranslationTables.Questions, 
                                                                question.QuestionID.ToString(), "InfoLinkURL", 
                                                                EnableTranslator, Translator);
                            }

                            defaultAnswerVal = reader["InfoLinkIconURL"];
                            if (defaultAnswerVal != System.DBNull.Value)
                            {
                                question.InfoLinkIconURL = Translate(defaultAnswerVal.ToString(),
                                                                     TranslationTables.Questions,
                                                                     question.QuestionID.ToString(), "InfoLinkIconURL",
                                                                     EnableTranslator, Translator);
                            }

                            // The tooltip column is stored in MarketingText, while the translation
                            // key still uses the field name InfoLinkToolTipMessage.
                            defaultAnswerVal = reader["InfoLinkToolTipMessage"];
                            if (defaultAnswerVal != System.DBNull.Value)
                            {
                                question.MarketingText = Translate(defaultAnswerVal.ToString(),
                                                                   TranslationTables.Questions, 
                                                                   question.QuestionID.ToString(), "InfoLinkToolTipMessage", 
                                                                   EnableTranslator, Translator);
                            }
                        }
                        // ExcludeFromHash has no schema check. If the column lookup or the
                        // conversion throws, the exception is swallowed and ExcludeFromHash keeps
                        // its default.
                        try
						{
							defaultAnswerVal = reader["ExcludeFromHash"];
							if (defaultAnswerVal != System.DBNull.Value)
							{
								question.ExcludeFromHash = Convert.ToBoolean(Convert.ToInt32(defaultAnswerVal));
							}
						}
						catch
						{ }

						if (SchemaVersion >= DBSchemaVersions.IncludeInAttributeDisplay)
						{
							defaultAnswerVal = reader["IncludeInAttributeDisplay"];
							if (defaultAnswerVal != System.DBNull.Value)
							{
								question.IncludeInAttributeDisplay = Convert.ToBoolean(defaultAnswerVal);
							}
						}
						if (SchemaVersion >= DBSchemaVersions.ConsistencyChecks)
						{
							defaultAnswerVal = reader["ConsistencyCheck"];
							if (defaultAnswerVal != System.DBNull.Value)
							{
								question.CheckConsistency = Convert.ToBoolean(defaultAnswerVal);
							}
							defaultAnswerVal = reader["ConsistencyCheckLockedForExternal"];
							if (defaultAnswerVal != System.DBNull.Value)
							{
								question.InconsistencyCheckLocked = Convert.ToBoolean(defaultAnswerVal);
							}
						}

						if (SchemaVersion >= DBSchemaVersions.PKTransformations)
						{
							defaultAnswerVal = reader["PreserveOnTransform"];
							if (defaultAnswerVal != System.DBNull.Value)
							{
								// Any positive value counts as preserve, so 3 gives true, while
								// zero or a negative value gives false.
								question.PreserveOnTransform = (Convert.ToInt32(defaultAnswerVal) > 0);
							}

                        }

                        // A failing lookup or conversion leaves UnansweredStopType at its default.
                        try
                        {
                            if (reader["UnansweredStopType"] != System.DBNull.Value)
                                question.UnansweredStopType = (StopTypeEnum)Convert.ToInt32(reader["UnansweredStopType"]);
                        }
                        catch
                        { }//Ignore old versions lacking the column.

                        // The && short-circuits, so the column is looked up only when the schema
                        // version says it was selected.
                        if (SchemaVersion >= DBSchemaVersions.SchemaVersion_1_10 && reader["RequireAllUnitsInWindowSetSelected"] != System.DBNull.Value)
                            question.RequireAllUnitsInWindowSetSelected = Convert.ToBoolean(reader["RequireAllUnitsInWindowSetSelected"]);

                        if (SchemaVersion >= DBSchemaVersions.ShortSideAndRadiusDimensionFiltering && reader["AllowDrawingPreview"] != System.DBNull.Value)
                            question.AllowDrawingPreview = Convert.ToBoolean(reader["AllowDrawingPreview"]);

						// group is never null here, because the first row always opens one above.
						group.Questions.Add(question);
					}
				}
			}

			// This runs after the reader is disposed, so the connection has no open reader when
			// the answer query executes. Answers are loaded before SetDefaultAnswer runs over the
			// groups.
			LoadWindowQuestionAnswers(window, Connection, SchemaVersion, EnableTranslator, Translator, RemoteMode);
            SetDefaultAnswer(window.QuestionGroups, window.ParadigmPlusAppConfig);
		}

		/// <summary>
		/// This is the shortest overload and has no column prefix. It delegates to the prefix form,
		/// which in turn delegates to the prefix-and-suffix form that does the reading.
		/// </summary>
		public static void AddInfoLinks(IInfoLinkEntity item, IDataReader reader, TranslationTables translationTables, string id, bool enableTranslator, Translator translator)
		{
			AddInfoLinks("", item, reader, translationTables, id, enableTranslator, translator);
		}

		public static void AddInfoLinks(string prefix, IInfoLinkEntity item, IDataReader reader, TranslationTables translationTables, string id, bool enableTranslator, Translator translator)
		{
			AddInfoLinks(prefix, item, reader, "", translationTables, id, enableTranslator, translator);
		}
		/// <summary>
		/// Reads the three InfoLink columns named prefix + field + suffix. For example, prefix
		/// "LayoutQuestions" reads LayoutQuestionsInfoLinkURL, which matches the alias that
		/// AddInfoLinksSelect("LayoutQuestions") writes. A NULL column becomes an empty string
		/// through DBNull's ToString, and all three values are then translated. A missing column
		/// makes the indexer throw, and nothing here catches it.
		/// </summary>
		public static void AddInfoLinks(string prefix, IInfoLinkEntity item, IDataReader reader, string suffix, TranslationTables translationTables, string id, bool enableTranslator, Translator translator)
		{
            item.InfoLinkURL = reader[prefix + "InfoLinkURL" + suffix].ToString();
            item.InfoLinkToolTipMessage = reader[prefix + "InfoLinkToolTipMessage" + suffix].ToString();
            item.InfoLinkIconURL = reader[prefix + "InfoLinkIconURL" + suffix].ToString();

            TranslateInfoLinks(item, translationTables, id, enableTranslator, translator);
		}

        /// <summary>
        /// Translates each InfoLink field in place under the same table and id, using the same
        /// field names that LoadWindowQuestions uses for question and group InfoLinks.
        /// </summary>
        private static void TranslateInfoLinks(IInfoLinkEntity item, TranslationTables translationTables, string id, bool enableTranslator, Translator translator)
        {
            item.InfoLinkURL = Translate(item.InfoLinkURL, translationTables, id, "InfoLinkURL", enableTranslator, translator);
            item.InfoLinkToolTipMessage = Translate(item.InfoLinkToolTipMessage, translationTables, id, "InfoLinkToolTipMessage", enableTranslator, translator);
            item.InfoLinkIconURL = Translate(item.InfoLinkIconURL, translationTables, id, "InfoLinkIconURL", enableTranslator, translator);
        }

		/// <summary>
		/// DataRow counterpart of the reader overloads, in which tableName serves as the
		/// column-name prefix.
		/// </summary>
		public static void AddInfoLinks(string tableName, IInfoLinkEntity item, DataRow dataRow, TranslationTables translationTables, string id, bool enableTranslator, Translator translator)
		{
            AddInfoLinks(tableName, item, dataRow, "", translationTables, id, enableTranslator, translator);
        }

		public static void AddInfoLinks(string tableName, IInfoLinkEntity item, DataRow dataRow, string suffix, TranslationTables translationTables, string id, bool enableTranslator, Translator translator)
		{
			// As in the reader version, a NULL value becomes an empty string through ToString
			// before translation.
			item.InfoLinkURL = dataRow[tableName + "InfoLinkURL" + suffix].ToString();
            item.InfoLinkToolTipMessage = dataRow[tableName + "InfoLinkToolTipMessage" + suffix].ToString();
            item.InfoLinkIconURL = dataRow[tableName + "InfoLinkIconURL" + suffix].ToString();

            TranslateInfoLinks(item, translationTables, id, enableTranslator, translator);
		}
		/// <summary>
		/// Builds the select fragment with no table qualifier and no suffix.
		/// </summary>
		private static string AddInfoLinksSelect()
		{
			return AddInfoLinksSelect("", "");
		}
		public static string AddInfoLinksSelect(string Prefix)
        {
            return AddInfoLinksSelect(Prefix, "");
        }

        /// <summary>
        /// Builds a fragment meant to be appended to an existing column list: it starts with a
        /// comma and ends with a space. With Prefix "LayoutQuestions" and an empty suffix, the
        /// first item is ",LayoutQuestions.InfolinkURL as LayoutQuestionsInfolinkURL". With an
        /// empty Prefix no dot is written, giving ",InfolinkURL as InfolinkURL". The suffix is
        /// added to both the source column and the alias.
        /// </summary>
        public static string AddInfoLinksSelect(string Prefix, string sSuffix)
		{
			string strSQL = "";
			strSQL += "," + Prefix + (!string.IsNullOrEmpty(Prefix) ? "." : "") + "InfolinkURL" + sSuffix + " as " + Prefix + "InfolinkURL" + sSuffix +
				"," + Prefix + (!string.IsNullOrEmpty(Prefix) ? "." : "") + "InfolinkIconURL" + sSuffix + " as " + Prefix + "InfolinkIconURL" + sSuffix +
				"," + Prefix + (!string.IsNullOrEmpty(Prefix) ? "." : "") + "InfoLinkToolTipMessage" + sSuffix + " as " + Prefix + "InfoLinkToolTipMessage" + sSuffix + " ";
			return strSQL;
		}
		#endregion
		
		/// <summary>
		/// Returns the layout questions linked to window set WSID in QuestionOrder, each with its
		/// answers loaded and defaults applied. A WSID with no linked rows gives an empty list.
		/// </summary>
		internal static QuestionList GetWindowSetLayoutQuestions(int WSID, DBSchemaVersions SchemaVersion, bool IsRemote, DataProviderType? LocalDataProviderType,
			bool EnableTranslator, Translator Translator, IDbConnection Connection, ParadigmPlusAppConfig AppConfig)
		{
			QuestionList layoutQuestions = new QuestionList();

			// Each optional column appended below must match a gated read in the loop that
			// follows.
			string strSQL = "SELECT LayoutQuestions.QuestionID,LayoutQuestions.Visible,LayoutQuestions.DisplayName,LayoutQuestions.QuestionType,LayoutQuestions.uomConversion,LayoutQuestions.CallQuestionChangeLogic,LayoutQuestions.QuestionOrder,layoutquestions.layoutquestiontype,LayoutQuestions.backendname,LayOutQuestions.questionorder,WindowSetsToLayoutQuestions.DefaultAnswer";
			if (SchemaVersion >= DBSchemaVersions.IncludeInAttributeDisplay)
				strSQL += ",IncludeInAttributeDisplay";

			if (SchemaVersion >= DBSchemaVersions.ConsistencyChecks)
				strSQL += ",ConsistencyCheck,ConsistencyCheckLockedForExternal";

			// The InfoLink columns are selected only from schema 66 on. The read at
			// AddInfoLinks below uses the same check.
			if (SchemaVersion >= DBSchemaVersions.ShortSideAndRadiusDimensionFiltering)
				strSQL += AddInfoLinksSelect("LayoutQuestions");

			strSQL += " FROM LayoutQuestions ";
			strSQL += "INNER JOIN WindowSetsToLayoutQuestions ";
			strSQL += "ON LayoutQuestions.QuestionID = WindowSetsToLayoutQuestions.QuestionID ";
			strSQL += "WHERE WindowSetsToLayoutQuestions.WindowSetID = @WSID order by LayoutQuestions.QuestionOrder";

			using (IDbCommand cmd = Connection.CreateCommand())
			{
				cmd.CommandType = CommandType.Text; 
				cmd.CommandText = strSQL;
				IDbDataParameter WSIDParam = cmd.CreateParameter();
				WSIDParam.ParameterName = "@WSID";
				WSIDParam.DbType = System.Data.DbType.Int32;
				WSIDParam.Value = WSID;
				cmd.Parameters.Add(WSIDParam);

				// All rows are read first; answers are fetched per question only after this reader
				// is disposed.
				using (IDataReader reader = cmd.ExecuteReader())
				{
					while (reader.Read())
					{
						Question question = new Question();
						question.QuestionID = new Guid(reader["QuestionID"].ToString());
						question.QuestionType = (QuestionTypes) Convert.ToInt32(reader["QuestionType"]);
						question.UOMConversion = Convert.ToBoolean(Convert.ToInt32(reader["uomConversion"]));
                        question.DisplayName = Translate(reader["DisplayName"].ToString(), TranslationTables.LayoutQuestions, question.QuestionID.ToString(), "DisplayName", EnableTranslator, Translator);
						bool visible = Convert.ToBoolean(Convert.ToInt32(reader["Visible"]));
						question.Visible = visible;
						question.DefaultVisible = visible;						
						question.LayoutQuestionType = (LayoutQuestionTypes) Convert.ToInt32(reader["LayoutQuestionType"]);
						question.BackendName = (string) reader["BackendName"];
						// The prefix must match the one passed to AddInfoLinksSelect above, so
						// that the aliased column names line up.
						if (SchemaVersion >= DBSchemaVersions.ShortSideAndRadiusDimensionFiltering)
							AddInfoLinks("LayoutQuestions", question, reader, TranslationTables.LayoutQuestions, question.QuestionID.ToString(), EnableTranslator, Translator);

						if (SchemaVersion >= DBSchemaVersions.IncludeInAttributeDisplay && reader["IncludeInAttributeDisplay"] != System.DBNull.Value)
							question.IncludeInAttributeDisplay = Convert.ToBoolean(reader["IncludeInAttributeDisplay"]);

						if (SchemaVersion >= DBSchemaVersions.ConsistencyChecks)
						{
							if (reader["ConsistencyCheck"] != System.DBNull.Value)
								question.CheckConsistency = Convert.ToBoolean(reader["ConsistencyCheck"]);
							if (reader["ConsistencyCheckLockedForExternal"] != System.DBNull.Value)
								question.InconsistencyCheckLocked = Convert.ToBoolean(reader["ConsistencyCheckLockedForExternal"]);
						}

						// A NULL QuestionOrder leaves the property at the Question default, even
						// though the SQL sorted rows by that column.
						if (reader["QuestionOrder"] != System.DBNull.Value)
							question.QuestionOrder = Convert.ToInt32(reader["QuestionOrder"]);

						// A non-NULL default answer is cast directly to string, so the column must
						// hold text.
						Object dfval = reader["DefaultAnswer"];
						if (dfval != System.DBNull.Value)
						{
							question.DefaultAnswer = (string) reader["DefaultAnswer"];
						}

						layoutQuestions.Add(question);
					}
				}

				//Add the answers for each windowset question
				foreach (Question question in layoutQuestions)
				{
					// Makes one GetLayoutQuestionAnswers call per question, passing the window set
					// id with each.
					question.Answers = GetLayoutQuestionAnswers(WSID, question, Connection, IsRemote, LocalDataProviderType, EnableTranslator, Translator, SchemaVersion);
				}
				// Runs only after every question has its answers.
				SetDefaultAnswer(layoutQuestions, AppConfig);
			}
			return layoutQuestions;
		}

		/// <summary>
		/// Returns the name/value settings of one window set. Remote connections call a stored
		/// procedure and local ones run inline SQL, and both must return ID, Name and SysValue
		/// columns.
		/// </summary>
		internal static SystemSettingList GetWindowSetSystemSettings(int windowSetID, DBSchemaVersions schemaVersion, bool remote, IDbConnection connection)
		{
			SystemSettingList sysSettings = new SystemSettingList();

			using (IDbCommand command = connection.CreateCommand())
			{
				// The parameter is added before the command type is chosen, so the same @WSID
				// parameter serves both the procedure and the text query.
				DBFactory.AddParameterInt32(command, "@WSID", windowSetID);
				if (remote)
				{
					command.CommandType = System.Data.CommandType.StoredProcedure;
					// From NonSP (16) on the procedure has no sp_ prefix; DefaultExpandedState (15) itself
					// still uses the sp_ procedure name.
					if (schemaVersion >= DBSchemaVersions.NonSP)
						command.CommandText = "GetWindowSetSystemSettings";
					else
						command.CommandText = "sp_GetWindowSetSystemSettings";
				}
				else
				{
					command.CommandType = System.Data.CommandType.Text;
					command.CommandText = "select ID, Name, SysValue from WindowSetSystemSettings where WindowSetID = @WSID";
				}

				using (IDataReader reader = command.ExecuteReader())
				{
					while (reader.Read())
					{
						SystemSetting sysSetting = new SystemSetting();
						sysSetting.ID = new Guid(reader["ID"].ToString());
						sysSetting.Name = (string) reader["Name"];
						// SysValue is read as a double and then narrowed to float, so values
						// beyond float precision are rounded; for example, 0.1 is kept as the
						// nearest float.
						sysSetting.Value = (float) Convert.ToDouble(reader["SysValue"]);
						sysSettings.Add(sysSetting);
					}
				}
			}
			return sysSettings;
		}

		/// <summary>
		/// Builds the product tree as a pipeline: load all nodes, filter them by security and
		/// product groups, link them into a hierarchy, apply centralized product filters, rename
		/// nodes with client alternate descriptions, sort, then optionally attach window sets and
		/// prune. Each stage that can empty the tree is followed by an early return of the empty
		/// list. filteredWindowsetsCache is passed by ref to both the product-filter stage and the
		/// window-set stage, so they share one set.
		/// </summary>
		internal static TreeNodeList BuildProductTreeList(
				bool loadWindowsetsIntoTree,
				int tokenID, bool pruneTreeNodesWithoutWindowsets, 
				string securityXML, OnDemandConnection connection,
				DataProviderType? localDataProviderType, 
				DBSchemaVersions schemaVersion,
				ParadigmPlusAppConfig appConfig,
				LinkedObjectsForProductGroupsFlags usedProductGroupObjectFilterTypes, 
				clsProductGroupsHelper productGroupHelper, Hashtable productGroups, ZALDETIA.CommonLibrary.ClientInfo client, ZALDETIA.User.clsUser user, WebConfiguratorContext currentContext,
				string businessSegmentCode, int brandID,
				bool enableTranslator, Translator translator,
				HashSet<int> restrictToWindowSetIDs,
				ref HashSet<int> filteredWindowsetsCache,
				CentralizedProductFilterRuleSet cpfRuleSets,
				WeltaRia.Data.Cache.FENMEROObjectCache cache,
				DataAccessCacheTimeToLiveSettings cacheSettings
			)
        {
			TreeNodeList results = new TreeNodeList();

			// A missing client is replaced with a default ClientInfo, so that client.ClientID and
			// the filters below always have an object to read.
			if (client == null)
				client = new ZALDETIA.CommonLibrary.ClientInfo();

			//Load all of the tree objects and any cached dependencies needed to apply any filtering and sorting
			List<CachedTreeNode> allTreeNodes = DataAccessStatic.LoadTreeTable(schemaVersion, localDataProviderType, connection, cache, cacheSettings, enableTranslator, translator);
			if (allTreeNodes.Count == 0)
				return results;

			//Apply filtering to remove tree nodes that are not allowed due to security or prod group restrictions
			List<CachedTreeNode> filteredTreeNodes = DataAccessStatic.FilterTreeRecords(allTreeNodes, securityXML, appConfig, tokenID,
				usedProductGroupObjectFilterTypes, productGroupHelper, productGroups, client, businessSegmentCode);
			if (filteredTreeNodes.Count == 0)
				return results;

			//Convert to in-memory node. Note that while some filtering has occured there may be some tree nodes that have no windowset descendants in the results. They still need to be stripped out. Because the filtering is based on products for windowsets, we don't have anything to filter at this stage.
			Dictionary<int, TreeNodeWithParent> treeNodeToParent = ConvertTreeNodes(filteredTreeNodes, brandID);

			//Organize nodes of the tree into a hierarchy
			BuildHierarchy(treeNodeToParent, results);
			if (results.Count == 0)
				return results;

			//Check centralized product filtering to remove tree nodes that are not applicable.
			ApplyProductFilters(results, ref filteredWindowsetsCache, connection, localDataProviderType, client, user, currentContext, schemaVersion, cache, cacheSettings, cpfRuleSets);
			if (results.Count == 0)
				return results;

			//Apply the client's alternate descriptions to the tree nodes.
			var altDescriptions = DataAccessStatic.GetAltDescriptions(client.ClientID, connection, schemaVersion, localDataProviderType, cache, cacheSettings);
			// Alternate descriptions whose TreeID is null, or whose node was filtered out before
			// ConvertTreeNodes, are skipped by the TryGetValue lookup.
			if (altDescriptions.Count > 0)
			{
				foreach (var altDescription in altDescriptions)
				{
					TreeNodeWithParent updateCandidate;
					if (altDescription.TreeID != null && treeNodeToParent.TryGetValue(altDescription.TreeID.Value, out updateCandidate))
						updateCandidate.TreeNode.DisplayName = altDescription.AlternateNodeName;
				}
			}

			//Now sort heirarchically using the utility methods
			TreeNodeComparer comparer = new TreeNodeComparer();
			// Sorts the top-level nodes here and each subtree recursively below. Every top-level
			// node must be a NormalTreeNode, or the cast throws.
			results.Sort(comparer);
			foreach (var node in results)
				SortTreeChildren((NormalTreeNode) node, comparer);

			// Sorting has already happened before window sets are attached.
			if (loadWindowsetsIntoTree)
			{
				foreach (TreeNode node in results)
					AddWindowSets((NormalTreeNode) node,
						restrictToWindowSetIDs,
						appConfig, usedProductGroupObjectFilterTypes,
						brandID,
						productGroupHelper, productGroups, client, user, currentContext,
						businessSegmentCode, 
						securityXML,
						localDataProviderType,
						connection,
						enableTranslator, translator,
						schemaVersion,
						ref filteredWindowsetsCache,
						cpfRuleSets,
						cache, cacheSettings
					);

				// With window sets loaded, pruning looks for window-set child nodes in the tree
				// itself.
				if (pruneTreeNodesWithoutWindowsets)
					TrimTreeNodesWithoutWindowSetNodes(results);
			}
			else if (pruneTreeNodesWithoutWindowsets)
			{
				// Without loaded window sets, pruning relies on the tree IDs returned by
				// GetIncludedTreeIDs. The second argument is true exactly when no restriction set
				// was given.
				TrimTree(results, GetIncludedTreeIDs(restrictToWindowSetIDs, (restrictToWindowSetIDs == null), localDataProviderType, connection, false, cache, cacheSettings));
			}
			return results;
        }

		/// <summary>
		/// Reports whether the Tree table has a Tag column by trying to read that column. The probe
		/// also succeeds on an empty table, because ExecuteScalar then returns null without an
		/// error.
		/// </summary>
		private static bool HasTreeTagColumn(OnDemandConnection connection, DBSchemaVersions schemaVersion, DataProviderType? localDataProviderType)
		{
			bool hasTagCol = true;
			// Only schemas up to 3 are probed. Newer schemas are assumed to have the Tag column.
			if (schemaVersion <= DBSchemaVersions.IncludeInAttributeDisplay)
			{
				//See if the tree table has a tag column. Not sure why we need to do this, the tag column was added to the records in version 1.3
				using (IDbCommand cmdCheckTag = connection.Connection.CreateCommand())
				{
					cmdCheckTag.CommandType = CommandType.Text;
					//Read a single row: TOP 1 for most providers, LIMIT 1 for this local provider
					bool isSQLCE = (localDataProviderType.HasValue && localDataProviderType.Value == DataProviderType.SQLCE);
					string checkTagTxt = "SELECT ";
					if (!isSQLCE)
						checkTagTxt += "TOP 1 ";
					checkTagTxt += "Tag FROM Tree";
					if (isSQLCE)
						checkTagTxt += " LIMIT 1";
					cmdCheckTag.CommandText = checkTagTxt;

					try
					{
						cmdCheckTag.ExecuteScalar();
					}
					catch //these are used to detect the presence of a column so don't really write something to the event viewer for this
					{
						// Any failure counts as a missing Tag column, including a missing Tree
						// table or a connection error.
						hasTagCol = false;
					}
				}
			}
			// Schemas above the probed range skip the query and return the initial true.
			return hasTagCol;
		}

	}
}
