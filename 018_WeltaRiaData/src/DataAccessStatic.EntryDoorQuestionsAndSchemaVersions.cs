using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text;
using ZALDETIA.CommonLibrary;
using ZALDETIA.LocalDataAccess;
using WeltaRia.Data.Cache;
using FENMERO.ParadigmSqlRetry;

namespace WeltaRia.Data
{
	internal partial class DataAccessStatic
	{
		/// <summary>
		/// Get the "nearest" named offset group name for a given <see cref="EntryDoorSlabDefinition"/> and the main glass answer for an <see cref="WeltaRia.AWindow"/> unit.
		/// </summary>
		/// <param name="connection">The <see cref="OnDemandConnection"/> to the database to query</param>
		/// <param name="localDataProviderType">The <see cref="DataProviderType"/> for the database type</param>
		/// <param name="schemaVersion">The database schema version</param>
		/// <param name="unit">The window unit</param>
		/// <param name="slabDefinition">The <see cref="EntryDoorSlabDefinition"/></param>
		/// <param name="cache">The <see cref="FENMEROObjectCache"/>, if any</param>
		/// <param name="cacheSettings">The <see cref="DataAccessCacheTimeToLiveSettings"/>, if any</param>
		/// <returns>A <see cref="EntryDoorSlabGlassOffsetGroup"/> instance or null</returns>
		/// <remarks>Returns NULL if:<br/>
		/// 1. The unit is null<br/>
		/// 2. The schema is older than version 39<br/>
		/// 3. The group was not found in the database<br/>
		/// 
		/// This is a helper method that allows for the main glass question to be assigned only once before the
		/// cached entry door slab offset group ID is determined.
		/// </remarks>
		internal static EntryDoorSlabGlassOffsetGroup GetEntryDoorSlabGlassOffsetGroup(OnDemandConnection connection, DataProviderType? localDataProviderType, DBSchemaVersions schemaVersion,
			AWindow unit, EntryDoorSlabDefinition slabDefinition, FENMEROObjectCache cache, DataAccessCacheTimeToLiveSettings cacheSettings)
		{
			if (unit == null)
				return null;

			if (schemaVersion < DBSchemaVersions.EntryDoorTemplates)
				return null;

			Question mainGlassQuestion = GetEntryDoorMainGlassQuestion(connection, localDataProviderType, schemaVersion, unit, cache, cacheSettings);
			Answer mainGlassAnswer = mainGlassQuestion?.CurrentAnswer;

			return GetEntryDoorSlabGlassOffsetGroup(connection, localDataProviderType, schemaVersion, unit.EntryDoorGroupID, slabDefinition, mainGlassAnswer, cache, cacheSettings);
		}

		/// <summary>
		/// Get the "nearest" named offset group name for a given <see cref="EntryDoorSlabDefinition"/> and the main glass answer for an <see cref="WeltaRia.AWindow"/> unit.
		/// </summary>
		/// <param name="connection">The <see cref="OnDemandConnection"/> to the database to query</param>
		/// <param name="localDataProviderType">The <see cref="DataProviderType"/> for the database type</param>
		/// <param name="schemaVersion">The database schema version</param>
		/// <param name="entryDoorGroupId">The associated entry door template group ID</param>
		/// <param name="slabDefinition">The <see cref="EntryDoorSlabDefinition"/></param>
		/// <param name="mainGlassAnswer">The main glass answer</param>
		/// <param name="cache">The <see cref="FENMEROObjectCache"/>, if any</param>
		/// <param name="cacheSettings">The <see cref="DataAccessCacheTimeToLiveSettings"/>, if any</param>
		/// <returns>A <see cref="EntryDoorSlabGlassOffsetGroup"/> instance or null</returns>
		/// <remarks>Returns NULL if:<br/>
		/// 1. The schema is older than version 39<br/>
		/// 2. The group was not found in the database
		/// </remarks>
		internal static EntryDoorSlabGlassOffsetGroup GetEntryDoorSlabGlassOffsetGroup(OnDemandConnection connection, DataProviderType? localDataProviderType, DBSchemaVersions schemaVersion,
			int entryDoorGroupId, EntryDoorSlabDefinition slabDefinition, Answer mainGlassAnswer, FENMEROObjectCache cache, DataAccessCacheTimeToLiveSettings cacheSettings)
		{
			if (schemaVersion < DBSchemaVersions.EntryDoorTemplates)
				return null;

			// A missed lookup is cached as a new EntryDoorSlabGlassOffsetGroup instead of null, so
			// misses are cached too; the ID check below turns that placeholder back into null.
			// This relies on a default-constructed group having a negative ID.
			EntryDoorSlabGlassOffsetGroup offsetGroup = RunCachedLookup(cache, cacheSettings,
				DataAccessCacheTimeToLiveSettings.CacheTypes.EntryDoorTemplate,
				string.Join(KeySeparator, "GetEntryDoorSlabGlassOffsetGroup", entryDoorGroupId, slabDefinition?.ID ?? 0,
					mainGlassAnswer?.ID ?? Guid.Empty),
				() => GetEntryDoorSlabGlassOffsetGroup(connection, localDataProviderType, schemaVersion,
					entryDoorGroupId, slabDefinition, mainGlassAnswer) ?? new EntryDoorSlabGlassOffsetGroup());

			// Negative IDs come only from the placeholder cached for a missed lookup, so callers
			// never see it.
			return offsetGroup.ID >= 0 ? offsetGroup : null;
		}

		/// <summary>
		/// Get the "nearest" named offset group name for a given <see cref="EntryDoorSlabDefinition"/>
		/// and the main glass answer for an <see cref="WeltaRia.AWindow"/> unit.
		/// </summary>
		/// <param name="connection">The <see cref="OnDemandConnection"/> to the database to query</param>
		/// <param name="localDataProviderType">The <see cref="DataProviderType"/> for the database type</param>
		/// <param name="schemaVersion">The database schema version</param>
		/// <param name="groupId">The parent. entry door template, group ID</param>
		/// <param name="slabDefinition">The <see cref="EntryDoorSlabDefinition"/></param>
		/// <param name="mainGlassAnswer">The main glass answer</param>
		/// <returns>A <see cref="EntryDoorSlabGlassOffsetGroup"/> instance or null</returns>
		/// <remarks>Returns NULL if:<br/>
		/// 1. The group was not found in the database
		/// </remarks>
		private static EntryDoorSlabGlassOffsetGroup GetEntryDoorSlabGlassOffsetGroup(OnDemandConnection connection, DataProviderType? localDataProviderType, DBSchemaVersions schemaVersion,
			int groupId, EntryDoorSlabDefinition slabDefinition, Answer mainGlassAnswer)
		{
			// A null answer or slab is queried as Guid.Empty or 0. These match no case unless the
			// database holds such values, so the result is then null.
			var answerID = mainGlassAnswer?.ID ?? Guid.Empty;
			int slabDefinitionID = slabDefinition?.ID ?? 0;

			EntryDoorSlabGlassOffsetGroup offsetGroup = null;

			using (var cmd = connection.Connection.CreateCommand())
			{
				var sb = new StringBuilder();
				sb.Append("SELECT ");

				// SQL Server and SQL Server Compact limit rows with TOP at the start of the query,
				// while SQLite uses LIMIT at the end; both keep only the first row after the ORDER
				// BY.
				if (localDataProviderType != DataProviderType.SQLite)
					sb.Append("TOP 1 ");
				sb.Append("OG.Name, OG.ID FROM EntryDoorSlabGlassOffsetGroups OG");
				sb.AppendLine();
				sb.Append("INNER JOIN EntryDoorSlabGlassOffsetCases OC");
				sb.AppendLine(" ON OC.GroupID = OG.ID");
				// A case with SlabDefinitionID -1 matches any slab. Sorting descending puts a case
				// for the exact slab ahead of the -1 wildcard, which is what makes the result the
				// "nearest" group. For example, with cases -1 and 12 for slab 12, case 12 is
				// picked.
				sb.AppendLine("WHERE (OC.SlabDefinitionID = -1 OR OC.SlabDefinitionID = @SlabDefinitionID)");
				// EntryDoorGroupID exists only from schema 67 on. On older schemas groups are not
				// filtered by entry door group, and the parameter below must be added under the
				// same condition.
				if (schemaVersion >= DBSchemaVersions.WindowsetCallSizes)
					sb.AppendLine("AND OG.EntryDoorGroupID = @EntryDoorGroupID");
				// The leading space keeps this on its own token when the schema 67 line is
				// skipped.
				sb.AppendLine(" AND OC.GlassAnswerID = @GlassAnswerID");
				sb.AppendLine("ORDER BY OC.SlabDefinitionID DESC");
				if (localDataProviderType == DataProviderType.SQLite)
					sb.Append("LIMIT 1");
				cmd.CommandText = sb.ToString();

				DBFactory.AddParameterInt32(cmd, "@SlabDefinitionID", slabDefinitionID);
				if (schemaVersion >= DBSchemaVersions.WindowsetCallSizes)
					DBFactory.AddParameterInt32(cmd, "@EntryDoorGroupID", groupId);
				DBFactory.AddParameterGuid(cmd, "@GlassAnswerID", answerID, localDataProviderType);
				using (var dr = cmd.ExecuteReader())
				{
					while (dr.Read())
					{
						offsetGroup = new EntryDoorSlabGlassOffsetGroup(Convert.ToInt32(dr["ID"]), dr["Name"].ToString());
						// The answer is cloned so the cached group does not share the caller's
						// Answer instance, which may change later.
						offsetGroup.Cases.Add(new EntryDoorSlabGlassOffsetCase(slabDefinition, mainGlassAnswer != null ? (Answer)mainGlassAnswer.Clone() : null));
						// Only the first row is used; the SQL already limits the result to one
						// row.
						break;
					}
				}

				if (offsetGroup != null)
				{
					var offsets = new StringBuilder();
					var daylightOffsets = new StringBuilder();

					offsets.AppendLine("SELECT [Order], CenterOffsetX, OffsetX, OffsetY FROM EntryDoorSlabGlassOffsets");
					offsets.AppendLine();
					offsets.AppendLine("WHERE GroupID = @ID ORDER BY [Order]");
					if (schemaVersion >= DBSchemaVersions.EntryDoorDaylightOpeningOffsets)
					{
						daylightOffsets.AppendLine("SELECT ID, OffsetType, OffsetValue FROM EntryDoorDaylightOpeningOffsets");
						daylightOffsets.AppendLine();
						daylightOffsets.AppendLine("WHERE GroupID = @ID");
					}

					// The same command object is reused, so parameters from the group query are
					// cleared before @ID is added.
					cmd.Parameters.Clear();
					DBFactory.AddParameterInt32(cmd, "@ID", offsetGroup.ID);

					// For SqlServer each SELECT runs as its own command. The other providers
					// run both statements in one batch and step to the second result with
					// NextResult.
					if (localDataProviderType == DataProviderType.SqlServer)
					{
						cmd.CommandText = offsets.ToString();
						using (var reader = cmd.ExecuteReader())
						{
							EntryDoorSlabGlassOffsetsRead(reader, offsetGroup);
						}

						if (daylightOffsets.Length > 0)
						{
							cmd.CommandText = daylightOffsets.ToString();

							using (var reader = cmd.ExecuteReader())
							{
								EntryDoorDaylightOpeningOffsetsRead(reader, offsetGroup);
							}
						}
					}
					else
					{
						// Before schema 86 the daylight builder is empty, so the batch ends with
						// an empty statement after the separator. Only the first result is read in
						// that case.
						cmd.CommandText = string.Join(";\n", offsets.ToString(), daylightOffsets.ToString());
						using (var reader = cmd.ExecuteReader())
						{
							EntryDoorSlabGlassOffsetsRead(reader, offsetGroup);
							// The schema check keeps the reader from calling NextResult when no
							// daylight query was sent.
							if (schemaVersion >= DBSchemaVersions.EntryDoorDaylightOpeningOffsets && reader.NextResult())
							{
								EntryDoorDaylightOpeningOffsetsRead(reader, offsetGroup);
							}
						}
					}
				}
			}

			return offsetGroup;
		}

		private static void EntryDoorSlabGlassOffsetsRead(IDataReader reader,
			EntryDoorSlabGlassOffsetGroup offsetGroup)
		{
			while (reader.Read())
			{
				// A null CenterOffsetX reads as false and a null OffsetX as 0. OffsetY and Order
				// must not be null, or Convert throws.
				offsetGroup.Offsets.Add(new EntryDoorSlabGlassOffset(offsetGroup.ID, Convert.ToInt32(reader["Order"]),
					reader["CenterOffsetX"] != DBNull.Value && Convert.ToBoolean(Convert.ToInt32(reader["CenterOffsetX"])),
					reader["OffsetX"] != DBNull.Value ? Convert.ToSingle(reader["OffsetX"]) : 0.0f,
					Convert.ToSingle(reader["OffsetY"])));
			}
		}

		private static void EntryDoorDaylightOpeningOffsetsRead(IDataReader reader,
			EntryDoorSlabGlassOffsetGroup offsetGroup)
		{
			while (reader.Read())
			{
				offsetGroup.DaylightOpeningOffsets.Add(new EntryDoorDaylightOpeningOffset
				{
					GroupID = offsetGroup.ID,
					ID = Convert.ToInt32(reader["ID"]),
					OffsetType = (DaylightOpeningOffsetType)Convert.ToInt32(reader["OffsetType"]),
					OffsetValue = Convert.ToSingle(reader["OffsetValue"])
				});
			}
		}

		/// <summary>
		/// Retrieves a list of the window questions assigned to entry door templates.
		/// </summary>
		/// <param name="unit">The window unit whose <see cref="AWindow.QuestionGroups"/> property will be queried</param>
		internal static List<Question> GetWindowEntryDoorQuestions(OnDemandConnection connection,
			DataProviderType? localDataProviderType, DBSchemaVersions schemaVersion, AWindow unit,
			FENMEROObjectCache cache, DataAccessCacheTimeToLiveSettings cacheSettings)
		{
			// This returns null, not an empty list, for a null unit or a schema before 39; callers
			// must tell the two apart.
			if (unit == null || schemaVersion < DBSchemaVersions.EntryDoorTemplates)
				return null;

			// The assignments come in FilterOrder. Questions the unit does not have are dropped,
			// so the result may be shorter than the assignment list.
			return GetEntryDoorQuestionAssignments(connection, localDataProviderType, schemaVersion,
					unit.EntryDoorGroupID, cache, cacheSettings)
				.Select(q => unit.QuestionGroups.FindQuestion(q.Id))
				.Where(q => q != null)
				.ToList();
		}

		/// <summary>
		/// Retrieves a list of the windows question assigned to entry door templates that have a given <see cref="EntryDoorQuestionCategories"/>.
		/// </summary>
		/// <param name="unit">The window unit whose <see cref="AWindow.QuestionGroups"/> property will be queried</param>
		/// <param name="level">The desired <see cref="EntryDoorQuestionCategories"/></param>
		/// <returns>A <see cref="QuestionList"/> with the matching window questions or null if the parameters didn't resolve</returns>
		internal static QuestionList GetEntryDoorQuestions(OnDemandConnection connection, DataProviderType? localDataProviderType,
			DBSchemaVersions schemaVersion, AWindow unit, EntryDoorQuestionCategories level, FENMEROObjectCache cache, DataAccessCacheTimeToLiveSettings cacheSettings)
		{
			if (schemaVersion < DBSchemaVersions.EntryDoorTemplates)
				return null;

			if (unit == null)
				return null;

			return new QuestionList(GetEntryDoorQuestionAssignments(connection, localDataProviderType, schemaVersion,
					unit.EntryDoorGroupID, cache, cacheSettings)
				.Where(q => q.Category == level)
				.Select(q => unit.QuestionGroups.FindQuestion(q.Id))
				.Where(q => q != null).ToList());
		}
		/// <summary>
		/// Gets the window's entry door main glass question.
		/// </summary>
		/// <param name="unit">The window unit whose <see cref="AWindow.QuestionGroups"/> property will be queried</param>
		/// <returns>The main glass <see cref="Question"/> or null</returns>
		internal static Question GetEntryDoorMainGlassQuestion(OnDemandConnection connection, DataProviderType? localDataProviderType,
			DBSchemaVersions schemaVersion, AWindow unit, FENMEROObjectCache cache, DataAccessCacheTimeToLiveSettings cacheSettings)
		{
			if (schemaVersion < DBSchemaVersions.EntryDoorTemplates)
				return null;

			if (unit == null)
				return null;

			// When more than one assignment is flagged as main glass, the first in FilterOrder
			// wins.
			var mainGlassQ = GetEntryDoorQuestionAssignments(connection, localDataProviderType, schemaVersion,
				unit.EntryDoorGroupID, cache, cacheSettings).FirstOrDefault(q => q.MainGlass);

			return mainGlassQ == null ? null :
				unit.QuestionGroups.FindQuestion(mainGlassQ.Id);
		}

		/// <summary>
		/// Gets a dictionary for all the window's entry door questions and the <see cref="EntryDoorQuestion"/> instance that declared each.
		/// </summary>
		/// <param name="unit">The window unit whose <see cref="AWindow.QuestionGroups"/> property will be queried</param>
		/// <returns>The dictionary</returns>
		internal static Dictionary<EntryDoorQuestion, Question> GetEntryDoorQuestions(OnDemandConnection connection, DataProviderType? localDataProviderType,
			DBSchemaVersions schemaVersion, AWindow unit, FENMEROObjectCache cache, DataAccessCacheTimeToLiveSettings cacheSettings)
		{
			// Like its siblings this overload returns null before schema 39; before schema
			// 67 the assignment query is not filtered by group.
			if (schemaVersion < DBSchemaVersions.EntryDoorTemplates)
				return null;

			if (unit == null)
				return null;

			var dict = new Dictionary<EntryDoorQuestion, Question>();
			foreach (var dq in GetEntryDoorQuestionAssignments(connection, localDataProviderType, schemaVersion,
				unit.EntryDoorGroupID, cache, cacheSettings))
			{
				var q = unit.QuestionGroups.FindQuestion(dq.Id);
				// Dictionary.Add throws if the same EntryDoorQuestion key appears twice, for
				// example from a duplicate assignment row, depending on how EntryDoorQuestion
				// defines equality.
				if (q != null) dict.Add(dq, q);
			}

			return dict;
		}

		/// <summary>
		/// Gets the entry door window questions.
		/// </summary>
		/// <param name="groupId">The parent entry door group ID</param>
		/// <returns>A <see cref="List{EntryDoorQuestion}"/> of entry door questions or the empty list if none are found</returns>
		internal static List<EntryDoorQuestion> GetEntryDoorQuestionAssignments(OnDemandConnection connection,
			DataProviderType? localDataProviderType, DBSchemaVersions schemaVersion, int groupId,
			FENMEROObjectCache cache, DataAccessCacheTimeToLiveSettings cacheSettings)
		{
			// The cache key holds only the group ID, so entries for different connections or
			// schemas share a key within one cache.
			return RunCachedLookup(cache, cacheSettings, DataAccessCacheTimeToLiveSettings.CacheTypes.EntryDoorTemplate,
				string.Join(KeySeparator, "GetEntryDoorQuestionAssignments", groupId),
				() => GetEntryDoorQuestionAssignments(connection, localDataProviderType, schemaVersion, groupId));
		}

		private static List<EntryDoorQuestion> GetEntryDoorQuestionAssignments(OnDemandConnection connection,
			DataProviderType? localDataProviderType, DBSchemaVersions schemaVersion, int groupId)
		{
			var lst = new List<EntryDoorQuestion>();

			using (var cmd = connection.Connection.CreateCommand())
			{
				var sb = new StringBuilder();
				sb.Append("SELECT QuestionID, Category, IsMainGlassQuestion FROM EntryDoorQuestionAssignment");
				sb.AppendLine();

				// Before schema 67 there is no GroupID column, so every assignment is returned
				// whatever groupId is given.
				if (schemaVersion >= DBSchemaVersions.WindowsetCallSizes)
					sb.AppendLine("WHERE GroupID = @GroupID");
				sb.AppendLine("ORDER BY FilterOrder");
				cmd.CommandText = sb.ToString();
				
				if (schemaVersion >= DBSchemaVersions.WindowsetCallSizes)
					DBFactory.AddParameterInt32(cmd, "@GroupID", groupId);

				using (var dr = cmd.ExecuteReader())
				{
					while (dr.Read())
					{
						lst.Add(new EntryDoorQuestion(DBFactory.GetGUID(localDataProviderType, dr["QuestionID"]),
							(EntryDoorQuestionCategories)Convert.ToInt32(dr["Category"]),
							Convert.ToBoolean(dr["IsMainGlassQuestion"])));
					}
				}
			}

			return lst;
		}

		/// <summary>
		/// Gets the entry door group's size type
		/// </summary>
		/// <param name="groupId">The entry door group ID</param>
		/// <returns>An <see cref="EntryDoorGroupSizeType"/>. If the schema is older than version 106, the group ID is 0 or no size type
		/// is stored for the group, the return value will be <see cref="EntryDoorGroupSizeType.CallSize"/></returns>
		internal static EntryDoorGroupSizeType GetEntryDoorGroupSizeType(OnDemandConnection connection,
			DataProviderType? localDataProviderType, DBSchemaVersions schemaVersion, int groupId, FENMEROObjectCache cache, DataAccessCacheTimeToLiveSettings cacheSettings)
		{
			return RunCachedLookup(cache, cacheSettings, DataAccessCacheTimeToLiveSettings.CacheTypes.EntryDoorTemplate,
				string.Join(KeySeparator, "GetEntryDoorGroupSizeType", groupId.ToString()),
				() => GetEntryDoorGroupSizeType(connection, localDataProviderType, schemaVersion, groupId));
		}

		private static EntryDoorGroupSizeType GetEntryDoorGroupSizeType(OnDemandConnection connection,
			DataProviderType? localDataProviderType, DBSchemaVersions schemaVersion, int groupId)
		{
			// Every fallback path returns CallSize, so callers cannot tell a stored CallSize from
			// a missing row or an unknown ID.
			if (schemaVersion < DBSchemaVersions.NominalSizeEdsTemplates)
				return EntryDoorGroupSizeType.CallSize;

			if (groupId == 0)
				return EntryDoorGroupSizeType.CallSize;

			using (var cmd = connection.Connection.CreateCommand())
			{
				var sb = new StringBuilder("SELECT SizeType FROM EntryDoorGroupDefinitions");
				sb.AppendLine();
				sb.AppendLine("WHERE ID = @GroupID");
				cmd.CommandText = sb.ToString();

				DBFactory.AddParameterInt32(cmd, "@GroupID", groupId);

				var result = cmd.ExecuteScalar();
				if (result == null || result == DBNull.Value)
					return EntryDoorGroupSizeType.CallSize;

				// An ID with no matching enumeration value also falls back to CallSize instead of
				// throwing.
				return AEnumeration.TryGetFromId<EntryDoorGroupSizeType>(Convert.ToInt32(result)) ?? EntryDoorGroupSizeType.CallSize;
			}
		}

		#region Schema Version 0

		//------------------------------
		//	GetDBSchemaVersion()
		//
		//	This function gets the version from the
		//	database.
		//
		//	Created: 07/25/2009
		//------------------------------
		public static DBSchemaVersions GetDBSchemaVersion(IDbConnection Connection, bool RemoteMode) // this is your indicator of schema version 0
		{
			DBSchemaVersions result = DBSchemaVersions.NotSet;
			try
			{
				using (var dbCommand = Connection.CreateCommand())
				{
					var SQL = "SELECT SchemaVersion FROM DBSchema";
					dbCommand.CommandText = SQL;

					var value = dbCommand.ExecuteScalar();
					if (value != null && value != DBNull.Value)
						result = (DBSchemaVersions)Convert.ToInt32(value);
				}
			}
			catch
			{
			}//ignore all exceptions, versions 0 - 18 don't have this table, perhaps

			if (result == DBSchemaVersions.NotSet)
				result = DBSchemaVersions.Initial;

			return result;
		}
		#endregion

		#region Schema Version 19

		public static GrilleQuestionGroup GetGrilleQuestionGroupFull(IDbConnection Connection,
			bool RemoteMode, DBSchemaVersions SchemaVersion, bool EnableTranslator, Translator Translator,
			ref GrilleQuestionGroup CachedGroup)
		{
			// A clone is returned so callers cannot change the cached instance. The cache is
			// filled at the end of the method, even for schemas before 19, where it holds an empty
			// group.
			if (CachedGroup != null)
				return (GrilleQuestionGroup)CachedGroup.Clone();

			GrilleQuestionGroup result = new GrilleQuestionGroup();

			if (SchemaVersion >= DBSchemaVersions.GrilleQuestionGroup)
			{
				GetGrilleQuestionGroup(Connection, RemoteMode, SchemaVersion, ref result);

				using (var cmd = Connection.CreateCommand())
				{
					var SQL = "SELECT * FROM GrilleQuestions";
					// GQID 1 is the default type question and GQID 2 the default pattern question;
					// rows with other IDs are ignored by the switch.
					SQL += " WHERE GQID = 1 OR GQID = 2"; //default type and default pattern questions
					cmd.CommandText = SQL;

					var defaultTypeQuestion = result.GrilleTypeQuestion;
					var defaultPatternQuestion = result.GrillePatternQuestion;
					using (var reader = cmd.ExecuteReader())
					{
						while (reader.Read())
						{
							GrilleQuestion question = null;
							var ID = Convert.ToInt32(reader["GQID"]);
							switch (ID)
							{
								case 1:
									question = defaultTypeQuestion;
									break;
								case 2:
									question = defaultPatternQuestion;
									break;
							}

							if (question != null)
							{
								// These direct casts throw on DBNull, so DisplayName, BackendName,
								// NoneSelectedName and DefaultVisible must be non-null in the
								// table.
								question.DisplayName = (string)reader["DisplayName"];
								question.BackendName = (string)reader["BackendName"];
								question.NoneSelectedName = (string)reader["NoneSelectedName"];
								question.Visible = (bool)reader["DefaultVisible"];
								
								if (SchemaVersion >= DBSchemaVersions.GrilleQuestionStopTypes)
								{
									if (reader["UnansweredStopType"] != DBNull.Value)
										question.UnansweredStopType = (StopTypeEnum)Convert.ToInt32(reader["UnansweredStopType"]);
								}

								if (SchemaVersion >= DBSchemaVersions.GrilleQuestionMarketingText)
								{
									var marketingText = reader["MarketingText"];
									if (marketingText != DBNull.Value)
										question.MarketingText = marketingText.ToString();
								}
							}
						}
					}

					// Translation runs after all rows are read, so the raw database text is what
					// gets translated.
					result.Name = Translate(result.Name, TranslationTables.NameOverride, result.ID.ToString(), "DisplayName", EnableTranslator, Translator);

					// This relies on GetGrilleQuestionGroup leaving the type and pattern questions
					// non-null, because TranslateGrilleQuestion reads the ID without a null check.
					TranslateGrilleQuestion(defaultTypeQuestion, SchemaVersion, EnableTranslator, Translator);
					TranslateGrilleQuestion(defaultPatternQuestion, SchemaVersion, EnableTranslator, Translator);
				}
			}

			CachedGroup = (GrilleQuestionGroup)result.Clone();

			return result;
		}

		private static void TranslateGrilleQuestion(GrilleQuestion GrilleQuestion, DBSchemaVersions SchemaVersion, bool EnableTranslator, Translator Translator)
		{
			string ID = GrilleQuestion.ID.ToString();

			GrilleQuestion.DisplayName = Translate(GrilleQuestion.DisplayName, TranslationTables.GrilleQuestions, ID, "DisplayName", EnableTranslator, Translator);
			GrilleQuestion.NoneSelectedName = Translate(GrilleQuestion.NoneSelectedName, TranslationTables.GrilleQuestions, ID, "NoneSelectedName", EnableTranslator, Translator);

			if (SchemaVersion >= DBSchemaVersions.GrilleQuestionMarketingText)
			{
				GrilleQuestion.MarketingText = Translate(GrilleQuestion.MarketingText, TranslationTables.GrilleQuestions, ID, "MarketingText", EnableTranslator, Translator);
			}
		}

		//------------------------------
		//	GetGrilleQuestionGroup(IDbConnection Connection, bool RemoteMode, DBSchemaVersions SchemaVersion, ref GrilleQuestionGroup GQG)
		//
		//	This function gets the id, name, current state and group order for grilles
		//
		//	Created: 09/30/2010
		//------------------------------
		public static void GetGrilleQuestionGroup(IDbConnection Connection, bool RemoteMode, DBSchemaVersions? SchemaVersion, ref GrilleQuestionGroup GQG)
		{
			// A null schema version is treated as new enough, so the query runs.
			if ((!SchemaVersion.HasValue) || (SchemaVersion.GetValueOrDefault(DBSchemaVersions.NotSet) >= DBSchemaVersions.GrilleQuestionGroup))
			{
				var SQL = "SELECT * FROM GrilleQuestionGroup ";
				SQL += "WHERE GQGID = 1";
				using (var cmd = Connection.CreateCommand())
				{
					cmd.CommandText = SQL;
					using (var DR = cmd.ExecuteReader())
					{
						if (DR.Read())
						{
							// When no row is found a passed-in group is left unchanged and a null
							// one stays null.
							if (GQG == null)
								GQG = new GrilleQuestionGroup();
							GQG.BackendName = DR["BackendName"].ToString();
							GQG.Name = DR["DisplayName"].ToString();
							GQG.CurrentState = Convert.ToBoolean(DR["DefaultExpandedState"]) ? ExpandedState.Expanded : ExpandedState.Collapsed;
							GQG.GroupOrder = Convert.ToInt32(DR["GQGOrder"]);
							GQG.ID = 1;
						}
					}
				}
			}

		}

		//------------------------------
		//	GetGrilleQuestionGroupOrder(IDbConnection Connection, bool RemoteMode, DBSchemaVersions SchemaVersion)
		//
		//	This function gets the group order for grilles
		//
		//	Created: 09/30/2010
		//------------------------------
		public static int GetGrilleQuestionGroupOrder(IDbConnection Connection, bool RemoteMode, DBSchemaVersions? SchemaVersion)
		{
			int Result = 0;
			if ((!SchemaVersion.HasValue) || (SchemaVersion.GetValueOrDefault(DBSchemaVersions.NotSet) >= DBSchemaVersions.GrilleQuestionGroup))
			{
				var SQL = "SELECT GQGOrder FROM GrilleQuestionGroup ";
				SQL += "WHERE GQGID = 1";
				using (var cmd = Connection.CreateCommand())
				{
					cmd.CommandText = SQL;
					var value = cmd.ExecuteScalar();
					if (value != null && value != DBNull.Value)
						Result = Convert.ToInt32(value);
				}
			}

			return Result;
		}

		#endregion

		#region Schema Version 97

		public static InTreeList GetProductCategories(IDbConnection connection, int catalogLevelProductCategoryId, IInternalDataAccess dataAccess)
		{
			InTreeList result = new InTreeList();

			using (var cmd = connection.CreateCommand())
			{
				// A negative ID lists every category linked to at least one window set. DISTINCT
				// removes repeats caused by several links to the same category.
				if (catalogLevelProductCategoryId < 0)
				{
					cmd.CommandText = "SELECT DISTINCT rpc.CategoryID, rpc.DisplayName FROM RetailProductCategories rpc " +
									  "INNER JOIN WindowSetsToRetailProductCategories wstrpc ON rpc.CategoryID = wstrpc.CategoryID";
				}
				else
				{
					cmd.CommandText = "SELECT rpc.CategoryID, rpc.DisplayName FROM RetailProductCategories rpc " +
									  "WHERE rpc.CategoryID = @categoryId";
				}

				// The parameter is added in both branches, even when the SQL does not use it.
				DBFactory.AddParameterInt32(cmd, "@categoryId", catalogLevelProductCategoryId);

				using (var reader = cmd.ExecuteReader())
				{
					while (reader.Read())
					{
						ImageOverlayTreeNode node = new ImageOverlayTreeNode
						{
							ID = reader.GetInt32(0),
							Name = reader.GetString(1)
						};
						node.SetTreeType(InTreeTypes.ProductCategory);
						result.Add(node);
					}
				}
			}
			return result;
		}
		public static Guid? GetQuestionGroupForWindowQuestion(IDbConnection connection, Guid questionId, IInternalDataAccess dataAccess)
		{
			Guid? result = null;

			using (var cmd = connection.CreateCommand())
			{
				cmd.CommandText = "SELECT q.GroupID FROM Questions q WHERE q.QuestionID = @qId";

				DBFactory.AddParameterGuid(cmd, "@qId", questionId, dataAccess.LocalDataProviderType);

				var value = cmd.ExecuteScalar();
				if (value != null && value != DBNull.Value)
					result = DBFactory.GetGUID(dataAccess.LocalDataProviderType, value);
			}

			return result;
		}

		#endregion
	}
}
