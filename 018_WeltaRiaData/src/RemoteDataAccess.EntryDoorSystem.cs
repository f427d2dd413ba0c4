/*
 * Reads entry door data, meaning glass definitions, slab definitions, glass offset groups and
 * question assignments, plus TouchQuote product data and nomenclature mapping rules. Most public
 * lookups pass the current schema version and the shared cache to DataAccessStatic inside
 * m_Retry.ExecuteWithRetry. Glass definitions are instead built here with direct SQL and kept in
 * two in-memory dictionaries: one keyed by the window's current glass answers plus group ID, the
 * other keyed by question plus group and then by answer. A definition is filled in three steps:
 * the definition row, then its question-answer links, then its images. The batch loaders run after
 * the definition query and fill objects that several answer lists share. The TouchQuote methods
 * open a connection for each call without the retry wrapper, and mapping rules are cached for one
 * version ID at a time.
 */
using System    ;
using System.Collections.Generic    ;
using System.Data   ;
using System.Data.SqlServerCe   ;
using System.Data.SqlClient;
using System.Diagnostics.CodeAnalysis   ;
using System.Linq   ;
using System.Text   ;
using ZALDETIA.CommonLibrary   ;
using WeltaRia.Data.Cache ;
using FENMERO.ParadigmSqlRetry;
using FENMERO.ParadigmSqlRetry.SqlServer;
namespace WeltaRia.Data
{
	/// <summary>
	/// Implementation for Paradigm Plus for next generation.
	/// </summary>
	public partial class RemoteDataAccess : IInternalDataAccess, IAppDataAccess, IDataAccess, ICloneable, IDisposable
	{
		#region For Entity Door System
		public Question GetEntryDoorMainGlassQuestion(object window)
		{
			// The overload passes false for loadAnswers.
			return GetEntryDoorMainGlassQuestion(window, false);
		}
		public Question GetEntryDoorMainGlassQuestion(object window, bool loadAnswers)
		{
            // The window is cast to AWindow inside the retry delegate, so an argument of another
            // type throws when the delegate runs, not at the call site.
            return m_Retry.ExecuteWithRetry(connection => DataAccessStatic.GetEntryDoorMainGlassQuestion(connection, null, m_eCurrentSchemaVersion, (AWindow)window, m_oCache, m_oCacheSettings));
		}

		public List<EntryDoorQuestion> GetEntryDoorQuestionAssignments(int groupId)
		{
			// The lookup goes through the retry policy and the shared cache, with the group ID
			// passed through unchanged.
			return m_Retry.ExecuteWithRetry(connection => DataAccessStatic.GetEntryDoorQuestionAssignments(connection, null, m_eCurrentSchemaVersion, groupId, m_oCache, m_oCacheSettings));
		}

		public EntryDoorGlassDefinition GetEntryDoorGlassDefinition(object Window)
		{
			// There are no glass definitions before EntryDoorTemplates. A null window also yields null.
			if ((Window == null) || (m_eCurrentSchemaVersion < DBSchemaVersions.EntryDoorTemplates))
			{
				return null;
			}

			// The AWindow cast comes after the null check, so a null window returns null before
			// any cast.
			AWindow oWindow = (AWindow)Window;
			List<Guid> oQuestionIDs			= new List<Guid>();
			List<Question> oQuestionAnswers = new List<Question>();
			string strHashKey				= string.Empty;

			// These are the IDs of the window's Glass-category questions, read through
			// GetEntryDoorQuestions. They are only used as a membership filter below.
			foreach(Question item in (ZALDETIAArrayList3) this.GetEntryDoorQuestions(Window, EntryDoorQuestionCategories.Glass))
			{
				oQuestionIDs.Add(item.QuestionID);
			}

			// Matching questions are collected in the window's group and question order, not the
			// order of oQuestionIDs, and the cache key below follows that same order.
			foreach(QuestionGroup oQGroup in (ZALDETIAArrayList3) oWindow.QuestionGroups)
			{
				foreach(Question item in (ZALDETIAArrayList3) oQGroup.Questions)
				{
					// A hidden glass question is not collected, so it counts as missing in the
					// count check that follows.
					if (oQuestionIDs.Contains(item.QuestionID) && item.Visible == true)
					{
						oQuestionAnswers.Add(item);
					}
				}
			}

			// For example, three glass questions with one hidden give 3 against 2, so the window
			// has no glass definition yet and nothing is cached for it.
			if (oQuestionIDs.Count != oQuestionAnswers.Count)
			{
				// The Main Glass Questions requires Answers? I guess we should add these to the ignore question types
				// list if that is the case -- NOTE THAT THIS COULD POSE A PROBLEM WITH NOMENCLATURE PRODUCT SETS
				// when building the answer combinations
				return null;
			}

			foreach(Question oQuestion in oQuestionAnswers)
			{
				// The key is built from the answer ID, or from the free-text value when a question
				// has no selected answer. Parts are joined with no separator.
				strHashKey += (oQuestion.CurrentAnswer != null) ? oQuestion.CurrentAnswer.ID.ToString() : oQuestion.CurrentStringValue;
			}

            // With answers A and B in group 4, the key is A's GUID text, then B's, then "4", so
            // the same answers in another group get their own cache entry.
            strHashKey += oWindow.EntryDoorGroupID.ToString();
			// Both hits and misses are stored under the key, so a combination with no definition
			// caches null and later calls return null without querying.
			if (!m_dicEntryDoorGlassDefinitions.ContainsKey(strHashKey))
			{
				EntryDoorGlassDefinition edefGlass	= null;
				StringBuilder			   oQueryBuilder = new StringBuilder();;
				bool					   bFirstLoop	= true;; 

				// The subquery keeps a definition when the number of its answer links matching the
				// OR conditions equals the number of glass questions. With two questions, a
				// definition linked to both chosen answers counts 2 and qualifies, while one
				// linked to only one of them counts 1 and does not.
				oQueryBuilder.AppendLine("SELECT TOP 1 *");
				oQueryBuilder.AppendLine("FROM EntryDoorGlassDefinitions ");
				oQueryBuilder.AppendLine("WHERE [ID] IN");
				oQueryBuilder.AppendLine("(");
				oQueryBuilder.AppendLine("SELECT [GlassDefinitionID]");
				oQueryBuilder.AppendLine("FROM EntryDoorGlassDefinitionToAnswer ");

				if (oQuestionAnswers.Count > 0)
				{
					oQueryBuilder.AppendLine("WHERE (");

					foreach (Question question in oQuestionAnswers)
					{
						// "OR " goes before every condition except the first.
						string strSegment = (bFirstLoop == true) ? string.Empty : "OR ";
						strSegment += "([QuestionID] = '" + question.QuestionID.ToString() + "' AND [AnswerID] = '";
						// A question without a selected answer is matched against Guid.Empty in
						// the AnswerID column.
						strSegment += (question.CurrentAnswer != null) ? question.CurrentAnswer.ID.ToString() : Guid.Empty.ToString(); ;
						strSegment += "')";
					
						oQueryBuilder.AppendLine(strSegment);
						bFirstLoop = false;
					}

					oQueryBuilder.AppendLine(")");
				}

				oQueryBuilder.AppendLine("GROUP BY [GlassDefinitionID]");
				oQueryBuilder.AppendLine("HAVING COUNT(*) = " + oQuestionAnswers.Count.ToString());
				oQueryBuilder.AppendLine(")");

                // Definitions carry a GroupID column only from WindowsetCallSizes. Before that, the group
                // ID affects only the cache key.
                if (m_eCurrentSchemaVersion >= DBSchemaVersions.WindowsetCallSizes)
                {
                    // This line comes after the subquery's closing parenthesis, so the group
                    // filter applies to the definitions table in the outer WHERE, not to the
                    // answer links.
                    oQueryBuilder.AppendLine("AND [GroupID] = " + oWindow.EntryDoorGroupID.ToString());
                }

				// This query opens its own connection from GetSQLConnection and does not use
				// m_Retry. A failure here throws before the cache entry is added, so the same key
				// is queried again on the next call.
				using (SqlConnection cSQL = this.GetSQLConnection())
				using (SqlCommand oCmd = new SqlCommand(oQueryBuilder.ToString(), cSQL))
				using (SqlDataReader oDataReader = oCmd.ExecuteReader())
				{
					// TOP 1 together with the break means that only the first returned row is
					// used.
					while(oDataReader.Read())
					{
						edefGlass = new EntryDoorGlassDefinition();
						// The ID and Name columns are read through their string forms, so a null
						// Name becomes an empty string.
						edefGlass.ID = Int32.Parse(oDataReader["ID"].ToString());
						edefGlass.Name = oDataReader["Name"].ToString();

						// The GlassObject column exists only from EntryDoorDaylightOpeningOffsets. Earlier schemas
						// leave the property at its default.
						if (m_eCurrentSchemaVersion >= DBSchemaVersions.EntryDoorDaylightOpeningOffsets)
						{
							if (oDataReader["GlassObject"] != DBNull.Value)
							{
								// The column value is parsed from its string form, for example
								// "True", and a database null maps to false.
								edefGlass.GlassObject = Boolean.Parse(oDataReader["GlassObject"].ToString());
							}
							else
							{
								edefGlass.GlassObject = false;
							}
						}

						// For now this should be the only glass in the results
						break;
					}
				}

				// Answer links and images are loaded only for a found definition, with one extra
				// query each through the single-definition loaders.
				if ((edefGlass != null))
				{
					this.LoadEntryDoorGlassDefinitionQuestionsAnswers(edefGlass);
					this.LoadEntryDoorGlassDefinitionImages(edefGlass);
				}

				// The entry is added after the reader and both loaders finish, so an exception in
				// any of them leaves the key uncached.
				m_dicEntryDoorGlassDefinitions.Add(strHashKey, edefGlass);
			}

			return m_dicEntryDoorGlassDefinitions[strHashKey];
		}

		[Obsolete("This function does not support entry door groups. Switch to using the GetEntryDoorGlassDefinitions overload that takes in the unit's entry door group ID value.", false)]
		public EntryDoorGlassDefinitionList GetEntryDoorGlassDefinitions(Guid QuestionID, List<Guid> AnswerIDs)
		{
			// Calls the new overload of the function with the GroupID parameter hardcoded as 0, so that all base groups (where CallWidth = 0 and CallHeight = 0) are returned,
			// but only that 1 group per question ID
			return GetEntryDoorGlassDefinitions(QuestionID, AnswerIDs, 0);
		}

		/// <summary>
		/// Glass definitions linked to the given answers of one question within one group are
		/// returned as one flat list. Answers already cached are served first, in AnswerIDs order.
		/// The remaining answers are fetched in one batch query and added after them. A definition
		/// linked to two of the answers appears twice in the result.
		/// </summary>
		public EntryDoorGlassDefinitionList GetEntryDoorGlassDefinitions(Guid QuestionID, List<Guid> AnswerIDs, int GroupID)
		{
			// A null return covers an empty question ID, a null answer list, and schemas before
			// EntryDoorTemplates. An empty answer list instead gives an empty list and no query.
			if ((QuestionID == Guid.Empty) || (AnswerIDs == null) || (m_eCurrentSchemaVersion < DBSchemaVersions.EntryDoorTemplates))
			{
				return null;
			}

			// The outer key is the question GUID text followed by the group number, so each group
			// gets its own per-answer dictionary.
			string strHashKey	 = QuestionID.ToString() + GroupID.ToString();
            if (!m_dicMainGlassAnswersToEntryDoorGlassDefinitions.ContainsKey(strHashKey))
            {
                m_dicMainGlassAnswersToEntryDoorGlassDefinitions.Add(strHashKey, new Dictionary<Guid, List<EntryDoorGlassDefinition>>());
            }

			HashSet<Guid> uncachedAnswerIds = new HashSet<Guid>();
            Dictionary<Guid, List<EntryDoorGlassDefinition>> oCachedEntriesForThisQuestionID = m_dicMainGlassAnswersToEntryDoorGlassDefinitions[strHashKey];
            EntryDoorGlassDefinitionList combinedResults = new EntryDoorGlassDefinitionList();
			foreach(Guid answerId in AnswerIDs)
            {
				if (!oCachedEntriesForThisQuestionID.ContainsKey(answerId))
				{
					uncachedAnswerIds.Add(answerId);
					// An empty placeholder list is stored before the query runs. An answer with no
					// definitions then stays cached as empty and is not queried again. A second
					// copy of the same uncached ID in AnswerIDs finds the placeholder and adds
					// nothing.
					oCachedEntriesForThisQuestionID.Add(answerId, new List<EntryDoorGlassDefinition>());
				}
				else
				{
					foreach(EntryDoorGlassDefinition edgd in oCachedEntriesForThisQuestionID[answerId])
                    {
                        combinedResults.Add(edgd);
                    }
				}
            }

			if (uncachedAnswerIds.Count > 0)
			{
				Dictionary<Guid, List<EntryDoorGlassDefinition>> lookup;
				try
				{
					// uncachedAnswerIds is non-empty here, which keeps the IN list built by the
					// batch query from being empty.
					lookup = GetEntryDoorGlassDefinitionsUncached(QuestionID, uncachedAnswerIds, GroupID);
				}
				catch
				{
					// On failure the placeholders are removed so these answers are queried again
					// next time, and the exception is rethrown unchanged.
					foreach(Guid uncachedId in uncachedAnswerIds)
					{
						oCachedEntriesForThisQuestionID.Remove(uncachedId);
					}
					throw;
				}
				foreach(KeyValuePair<Guid, List<EntryDoorGlassDefinition>> kvp in lookup)
				{
					Guid answerId = kvp.Key;
					List<EntryDoorGlassDefinition> oGlassDefs = kvp.Value;
					foreach(EntryDoorGlassDefinition edgd in oGlassDefs)
					{
						// Each answer in lookup came from the uncached set, which already holds a
						// placeholder list, so the indexer finds it. The cached list and the
						// result share the same definition objects.
						oCachedEntriesForThisQuestionID[answerId].Add(edgd);
                        combinedResults.Add(edgd);
					}
				}
			}

			return combinedResults;
		}

		private Dictionary<Guid, List<EntryDoorGlassDefinition>> GetEntryDoorGlassDefinitionsUncached(Guid QuestionID, IEnumerable<Guid> AnswerIDs, int GroupID)
		{
			Dictionary<Guid, List<EntryDoorGlassDefinition>> dictGlassDefsPerAnswer = new Dictionary<Guid, List<EntryDoorGlassDefinition>>();
			Dictionary<int, EntryDoorGlassDefinition> dictGlassDefsById = new Dictionary<int, EntryDoorGlassDefinition>();
            StringBuilder			   oQueryBuilder = new StringBuilder();
			oQueryBuilder.AppendLine("SELECT GDTA.AnswerID, GD.* ");
			oQueryBuilder.AppendLine("FROM   EntryDoorGlassDefinitionToAnswer GDTA ");
			oQueryBuilder.AppendLine("       INNER JOIN EntryDoorGlassDefinitions GD ON GDTA.GlassDefinitionID = GD.ID ");
			oQueryBuilder.AppendLine("WHERE  GDTA.QuestionID = @QuestionID");
			if (m_eCurrentSchemaVersion >= DBSchemaVersions.WindowsetCallSizes)
			{
				oQueryBuilder.AppendLine("       AND GD.GroupID = @GroupID");
			}

			oQueryBuilder.AppendLine("       AND GDTA.AnswerID IN (");
			bool bFirstLoop = true;
			foreach(Guid answerId in AnswerIDs)
			{
				if (!bFirstLoop)
				{
					oQueryBuilder.Append(", ");
				}
				// Answer IDs are written as quoted GUID literals and joined by commas, while the
				// question ID and group ID are sent as parameters.
				oQueryBuilder.Append("'").Append(answerId).Append("'");
				bFirstLoop = false;
			}

			oQueryBuilder.AppendLine(")");

			using (SqlConnection cSQL = this.GetSQLConnection())
			using (SqlCommand oCmd = new SqlCommand(oQueryBuilder.ToString(), cSQL))
			{
				oCmd.CommandType = CommandType.Text;
				oCmd.Parameters.AddWithValue("@QuestionID", QuestionID);
				if (m_eCurrentSchemaVersion >= DBSchemaVersions.WindowsetCallSizes)
				{
					oCmd.Parameters.AddWithValue("@GroupID", GroupID);
				}

				using (SqlDataReader oDataReader = oCmd.ExecuteReader())
				{
					while(oDataReader.Read())
					{
						// The ID is read through its string form and then parsed, so a non-numeric
						// value throws FormatException.
						int iGlassDefId = Int32.Parse(Convert.ToString(oDataReader["ID"]));
						EntryDoorGlassDefinition edefGlass;
						// A definition linked to several of the answers comes back once per
						// answer. Every row with the same ID shares one object.
						if (!dictGlassDefsById.TryGetValue(iGlassDefId, out edefGlass))
						{
							edefGlass = new EntryDoorGlassDefinition();
							edefGlass.ID	= iGlassDefId;
							edefGlass.Name	= Convert.ToString(oDataReader["Name"]);
							dictGlassDefsById.Add(iGlassDefId, edefGlass);
						}
						// Rows carry the AnswerID they were joined through, which decides which
						// list the definition goes into.
						Guid answerId	= new Guid(oDataReader["AnswerID"].ToString());
						if (!dictGlassDefsPerAnswer.ContainsKey(answerId))
						{
							dictGlassDefsPerAnswer.Add(answerId, new List<EntryDoorGlassDefinition>());
						}
						dictGlassDefsPerAnswer[answerId].Add(edefGlass);
					}
				}
			}

			// Answer links and images for all distinct definitions are loaded with one query each,
			// not one per definition. A shared object is filled once and then seen in every answer
			// list that holds it.
			LoadEntryDoorGlassDefinitionQuestionsAnswers(dictGlassDefsPerAnswer);
			LoadEntryDoorGlassDefinitionImages(dictGlassDefsPerAnswer);

			return dictGlassDefsPerAnswer;
        }

		/// <summary>
		/// The question-answer links of one definition are loaded into a new list. Any earlier list
		/// is replaced, even when no rows come back.
		/// </summary>
		private void LoadEntryDoorGlassDefinitionQuestionsAnswers(EntryDoorGlassDefinition Definition)
		{
            if ((Definition == null) || (m_eCurrentSchemaVersion < DBSchemaVersions.EntryDoorTemplates))
            {
                return;
            }

            SqlCommand				   oCmd			= null;
            StringBuilder			   oQueryBuilder = new StringBuilder();

            Definition.QuestionsAnswers = new GenericQuestionToAnswerList();
			using (SqlConnection cSQL = this.GetSQLConnection())
			{
				// The stored procedure exists from WebConfiguratorSP. Earlier schemas use the inline
				// query.
				if (m_eCurrentSchemaVersion >= DBSchemaVersions.WebConfiguratorSP)
				{
					// The stored procedure is used from WebConfiguratorSP onward. Older schemas
					// read the link table directly.
					oCmd = new SqlCommand("LoadEntryDoorGlassDefinitionQuestionsAnswers", cSQL);
					oCmd.CommandType = CommandType.StoredProcedure;
					SqlParameter dataParam = new SqlParameter("@GlassDefinitionID", SqlDbType.Int);
					// The ID is given as a string to an Int parameter, and SqlClient converts it
					// when the command runs.
					dataParam.Value = Definition.ID.ToString();
					oCmd.Parameters.Add(dataParam);
				}
				else
				{
					oQueryBuilder.AppendLine("SELECT *");
					oQueryBuilder.AppendLine("FROM EntryDoorGlassDefinitionToAnswer ");
					oQueryBuilder.Append("WHERE [GlassDefinitionID] = " + Definition.ID.ToString());

					oCmd = new SqlCommand(oQueryBuilder.ToString(), cSQL);
					oCmd.CommandType = CommandType.Text;
				}

                using (SqlDataReader oDataReader = oCmd.ExecuteReader())
                {
                    while (oDataReader.Read())
                    {
						GenericQuestionToAnswer newQuestionAnswer = new GenericQuestionToAnswer();
						newQuestionAnswer.QuestionID = new Guid(Convert.ToString(oDataReader["QuestionID"]));
						newQuestionAnswer.AnswerID = new Guid(Convert.ToString(oDataReader["AnswerID"]));
						Definition.QuestionsAnswers.Add(newQuestionAnswer);
                    }
                }
			}
		}
		/// <summary>
		/// The question-answer links of every distinct definition in the dictionary are loaded with
		/// one query. Each definition gets a new list when its first row arrives. A definition with
		/// no rows keeps its QuestionsAnswers untouched.
		/// </summary>
		private void LoadEntryDoorGlassDefinitionQuestionsAnswers(IDictionary<Guid, List<EntryDoorGlassDefinition>> Definition)
		{
            if (Definition == null || (m_eCurrentSchemaVersion < DBSchemaVersions.EntryDoorTemplates))
            {
                return;
            }

			StringBuilder oQueryBuilder = new StringBuilder();
			oQueryBuilder.AppendLine("SELECT GlassDefinitionID, QuestionID, AnswerID");
			oQueryBuilder.AppendLine("FROM EntryDoorGlassDefinitionToAnswer ");
			oQueryBuilder.Append("WHERE [GlassDefinitionID] IN (");

			Dictionary<int, EntryDoorGlassDefinition> lookup = new Dictionary<int, EntryDoorGlassDefinition>();
			foreach(List<EntryDoorGlassDefinition> def in Definition.Values)
            {
                foreach(EntryDoorGlassDefinition edefGlass in def)
                {
                    // The comma is written before every ID but the first. A definition that
                    // appears in several lists is written and added only once.
                    if (lookup.ContainsKey(edefGlass.ID))
                    {
                        continue;
                    }
                    if (lookup.Count > 0)
					{
						oQueryBuilder.Append(", ");
					}
					// The ID is added to lookup after it is written, so the lookup count also
					// tells whether a comma is needed before the next ID.
					oQueryBuilder.Append(edefGlass.ID);
                    lookup.Add(edefGlass.ID, edefGlass);
                }
            }

            oQueryBuilder.Append(") ORDER BY GlassDefinitionID");
			// With no definitions the IN list would be empty and the SQL invalid, so the query is
			// skipped.
			if (lookup.Count > 0)
			{
				using (SqlConnection cSQL = this.GetSQLConnection())
				using (SqlCommand oCmd = new SqlCommand(oQueryBuilder.ToString(), cSQL))
				using (SqlDataReader oDataReader = oCmd.ExecuteReader())
				{
					EntryDoorGlassDefinition edefLastGlass = null;
					while (oDataReader.Read())
					{
						int glassDefId = Convert.ToInt32(oDataReader["GlassDefinitionID"]);
						// This grouping depends on ORDER BY GlassDefinitionID. If one definition's
						// rows were split up, a later run would replace its list and drop the
						// earlier rows.
						if ((edefLastGlass == null) || (edefLastGlass.ID != glassDefId))
						{
							// Every returned ID was placed in lookup while the IN list was built,
							// so this lookup finds it.
							edefLastGlass = lookup[glassDefId];
							edefLastGlass.QuestionsAnswers = new GenericQuestionToAnswerList();
						}
						edefLastGlass.QuestionsAnswers.Add(new GenericQuestionToAnswer(
							gQuestionID: new Guid(oDataReader["QuestionID"].ToString()),
							gAnswerID: new Guid(oDataReader["AnswerID"].ToString()))
						);
					}
				}
			}
		}

		/// <summary>
		/// The images of one definition are loaded into a new list, which replaces any earlier list
		/// even when no rows come back.
		/// </summary>
		private void LoadEntryDoorGlassDefinitionImages(EntryDoorGlassDefinition Definition)
		{
            if ((Definition == null) || (m_eCurrentSchemaVersion < DBSchemaVersions.EntryDoorTemplates))
            {
                return;
            }

            SqlCommand				   oCmd			= null;
            StringBuilder			   oQueryBuilder= new StringBuilder();
            EntryDoorGlassDefinitionImage      oImage		= null;

            Definition.Images = new EntryDoorGlassDefinitionImageList();

			using (SqlConnection cSQL = this.GetSQLConnection())
			{
				// The stored procedure exists from WebConfiguratorSP. The inline fallback orders by
				// ImageIndex itself.
				if (m_eCurrentSchemaVersion >= DBSchemaVersions.WebConfiguratorSP)
				{
					// The stored procedure is used from WebConfiguratorSP onward, and the inline
					// query below is the older-schema path.
					oCmd = new SqlCommand("LoadEntryDoorGlassDefinitionImages", cSQL);
					oCmd.CommandType = CommandType.StoredProcedure;
					SqlParameter dataParam = new SqlParameter("@GlassDefinitionID", SqlDbType.Int);
					dataParam.Value = Definition.ID.ToString();
					oCmd.Parameters.Add(dataParam);
				}
				else
				{
					oQueryBuilder.AppendLine("SELECT *");
					oQueryBuilder.AppendLine("FROM EntryDoorGlassDefinitionToImage ");
					oQueryBuilder.AppendLine("WHERE [GlassDefinitionID] = " + Definition.ID.ToString());
					oQueryBuilder.Append("ORDER BY [ImageIndex]");
				
					oCmd = new SqlCommand(oQueryBuilder.ToString(), cSQL);
					oCmd.CommandType = CommandType.Text;
				}

                using (SqlDataReader oDataReader = oCmd.ExecuteReader())
                {
                    while (oDataReader.Read())
                    {
                        oImage					   = new EntryDoorGlassDefinitionImage();
                        // DefinitionID is taken from the definition passed in, not from the row.
                        oImage.DefinitionID		   = Convert.ToInt32(Definition.ID);
                        // Numeric columns are converted to strings and then parsed, so a database
                        // null in Height, Width or ImageIndex throws FormatException.
                        oImage.Height			   = float.Parse(Convert.ToString(oDataReader["Height"]));
                        oImage.ImageFileName	   = Convert.ToString(oDataReader["ImageFileName"]);
                        oImage.Index			   = int.Parse(Convert.ToString(oDataReader["ImageIndex"]));
                        oImage.Width			   = float.Parse(Convert.ToString(oDataReader["Width"]));
                        Definition.Images.Add(oImage);
                    }
                }
			}
		}
		/// <summary>
		/// Fills the images for every definition in the dictionary using one query. A repeated
		/// ID is added once, as in the question-answer load.
		/// </summary>
		private void LoadEntryDoorGlassDefinitionImages(IDictionary<Guid, List<EntryDoorGlassDefinition>> Definition)
		{
            // The schema and null checks match the single-definition loader, so both paths skip
            // older schemas in the same way.
            if (Definition == null || (m_eCurrentSchemaVersion < DBSchemaVersions.EntryDoorTemplates))
            {
                return;
            }

			StringBuilder oQueryBuilder = new StringBuilder();
			oQueryBuilder.AppendLine("SELECT GlassDefinitionID, Height, ImageFileName, ImageIndex, Width");
			oQueryBuilder.AppendLine("FROM EntryDoorGlassDefinitionToImage");
			oQueryBuilder.AppendLine("WHERE [GlassDefinitionID] IN ( ");
			Dictionary<int, EntryDoorGlassDefinition> lookup = new Dictionary<int, EntryDoorGlassDefinition>();
			foreach(List<EntryDoorGlassDefinition> def in Definition.Values)
			{
				foreach(EntryDoorGlassDefinition edefGlass in def)
				{
					if (lookup.ContainsKey(edefGlass.ID))
					{
						continue;
					}
					if (lookup.Count > 0)
					{
						oQueryBuilder.Append(", ");
					}
					oQueryBuilder.Append(edefGlass.ID);
					lookup.Add(edefGlass.ID, edefGlass);
				}
			}
			oQueryBuilder.Append(") ");
			// Rows are ordered by definition and then by ImageIndex, so each definition's list is
			// filled in index order and the change-of-ID grouping below stays correct.
			oQueryBuilder.Append("ORDER BY GlassDefinitionID, ImageIndex");
			// As in the question-answer batch, an empty IN list is never sent.
			if (lookup.Count > 0)
			{
				using (SqlConnection cSQL = this.GetSQLConnection())
				using (SqlCommand oCmd = new SqlCommand(oQueryBuilder.ToString(), cSQL))
				using (SqlDataReader oDataReader = oCmd.ExecuteReader())
				{
		            EntryDoorGlassDefinition lastGlassDefinition = null;
					while (oDataReader.Read())
					{
						int glassDefId			   = Convert.ToInt32(oDataReader["GlassDefinitionID"]);
						// A new list is created on the first row of each definition. Definitions
						// without image rows keep their current Images value.
						if ((lastGlassDefinition == null) || (lastGlassDefinition.ID != glassDefId))
						{
							lastGlassDefinition = lookup[glassDefId];
							lastGlassDefinition.Images = new EntryDoorGlassDefinitionImageList();
						}
						lastGlassDefinition.Images.Add(new EntryDoorGlassDefinitionImage(
							DefinitionID: glassDefId,
							Index:        Convert.ToInt32(oDataReader["ImageIndex"]),
							Height:       Convert.ToSingle(oDataReader["Height"]),
							Width:        Convert.ToSingle(oDataReader["Width"]),
							ImageFileName: Convert.ToString(oDataReader["ImageFileName"])
						));
					}
				}
			}
		}

		public EntryDoorSlabDefinition GetEntryDoorSlabDefinition(object window)
		{
			// A null parameters object is passed to DataAccessStatic unchanged.
			return GetEntryDoorSlabDefinition(window, null);
		}

		public EntryDoorSlabDefinition GetEntryDoorSlabDefinition(object window, EntryDoorSlabDefinitionLookupParameters parameters)
		{
			// The window is cast to AWindow inside the delegate, and the lookup goes through the
			// retry policy and the shared cache.
			return m_Retry.ExecuteWithRetry(connection => DataAccessStatic.GetEntryDoorSlabDefinition(connection, null, m_eCurrentSchemaVersion, (AWindow)window, parameters, m_oCache, m_oCacheSettings));
		}

		[Obsolete("This function does not support entry door groups. Switch to using the GetEntryDoorSlabDefinitions(EntryDoorSlabDefinitionLookupParameters) overload.", false)]
		public EntryDoorSlabDefinitionList GetEntryDoorSlabDefinitions(Answer CallWidth, Answer CallHeight)
		{
			// Group 0 is used for this older overload.
			return GetEntryDoorSlabDefinitions(CallWidth, CallHeight, 0);
		}
		[Obsolete("This function does not support entry door groups based on nominal slab size, only groups based on the Call Width and Call Height dimensions. Switch to using the GetEntryDoorSlabDefinitions(EntryDoorSlabDefinitionLookupParameters) overload.", false)]
		public EntryDoorSlabDefinitionList GetEntryDoorSlabDefinitions(Answer CallWidth, Answer CallHeight, int GroupID)
		{
			// The older arguments are mapped onto lookup parameters with CallSize as the group
			// size type, so both older overloads end in the parameter-based lookup.
			return GetEntryDoorSlabDefinitions(new EntryDoorSlabDefinitionLookupParameters
			{
				CallWidth = CallWidth,
				CallHeight = CallHeight,
				GroupId = GroupID,
				GroupSizeType = EntryDoorGroupSizeType.CallSize
			});
		}

		public EntryDoorSlabDefinitionList GetEntryDoorSlabDefinitions(EntryDoorSlabDefinitionLookupParameters parameters)
		{
			return m_Retry.ExecuteWithRetry(connection => DataAccessStatic.GetEntryDoorSlabDefinitions(connection, null, m_eCurrentSchemaVersion, parameters, m_oCache, m_oCacheSettings));
		}

		public EntryDoorSlabGlassOffsetGroup GetEntryDoorSlabGlassOffsetGroup(object window)
		{
			// The slab definition comes from its own retried call, and that result is passed into
			// a second retried call for the offset group.
			return GetEntryDoorSlabGlassOffsetGroup(window, GetEntryDoorSlabDefinition(window)); // can skip the null check as that should never happen
		}

		public EntryDoorSlabGlassOffsetGroup GetEntryDoorSlabGlassOffsetGroup(object window, EntryDoorSlabDefinition slabDefinition)
		{
			return m_Retry.ExecuteWithRetry(connection => DataAccessStatic.GetEntryDoorSlabGlassOffsetGroup(connection, null, m_eCurrentSchemaVersion, (AWindow)window, slabDefinition, m_oCache, m_oCacheSettings));
		}

		public EntryDoorSlabGlassOffsetGroup GetEntryDoorSlabGlassOffsetGroup(int entryDoorGroupId, EntryDoorSlabDefinition slabDefinition, Answer mainGlassAnswer)
		{
			// This overload takes the group ID and main glass answer directly instead of reading
			// them from a window.
			return m_Retry.ExecuteWithRetry(connection => DataAccessStatic.GetEntryDoorSlabGlassOffsetGroup(connection, null, m_eCurrentSchemaVersion, entryDoorGroupId, slabDefinition, mainGlassAnswer, m_oCache, m_oCacheSettings));
		}

		public EntryDoorGroupSizeType GetEntryDoorGroupSizeType(int groupId)
		{
			// The group size type for a group ID is read through the retry policy and the shared
			// cache.
			return m_Retry.ExecuteWithRetry(pplusConn => 
				DataAccessStatic.GetEntryDoorGroupSizeType(pplusConn, null, m_eCurrentSchemaVersion, groupId, m_oCache, m_oCacheSettings));
		}
		#endregion
		#region For TouchQuote Tools
		/// <summary>
		/// This function takes a tree of TouchQuoteNode, and removes all the nodes that are no
		/// longer needed because they won't be able to find matching Nomenclature products
		/// based on their window types, labelcodes or handings.
		/// </summary>
        /// <param name="tree">The tree of TouchQuoteNode that we need to clean up.</param>
        /// <param name="skipIDs">IDs for products already processed, no reason to process for more matches</param>
		public bool PruneNomenclatureProductSearchTree(TreeNodeList tree, HashSet<int> skipIDs)
		{
			// Each TouchQuote method opens a connection for the call, runs the DataAccessStatic
			// method on it, and disposes it on return, without the retry wrapper.
			using (SqlConnection c = GetSQLConnection())
            {
				// The search tree is changed in place, and the skipIDs set is passed through with
				// the schema version.
				return DataAccessStatic.PruneNomenclatureProductSearchTree(c, null, tree, m_eCurrentSchemaVersion, skipIDs);
			}
		}

		/// <summary>
		/// This function takes the store procedure results and returns a list with all the matching records.
		/// </summary>
		public List<AssessmentTQProduct> GetAssessmentNomenclatureProducts()
		{
			using (SqlConnection c = GetSQLConnection())
			{
				return DataAccessStatic.GetAssessmentNomenclatureProducts(c, m_eCurrentSchemaVersion);
			}
		}

		/// <summary>
		/// This function takes the store procedure results and returns a list with all the matching records.
		/// </summary>
		public List<AssessmentTQProduct> GetTouchQuoteProducts()
		{
			using (SqlConnection c = GetSQLConnection())
			{
				return DataAccessStatic.GetTouchQuoteProducts(c, m_eCurrentSchemaVersion);
			}
		}

		public int? GetTouchQuoteProductIdFromWSID(int wsid)
		{
			using (SqlConnection c = GetSQLConnection())
			{
				// The nullable return is passed through from DataAccessStatic.
				return DataAccessStatic.GetTouchQuoteProductIdFromWSID(c, wsid, m_eCurrentSchemaVersion);
			}
		}

		public string GetImportMapping()
		{
			using (SqlConnection c = GetSQLConnection())
			{
				return DataAccessStatic.GetImportMapping(c, m_eCurrentSchemaVersion);
			}
		}

		/// <summary>
		/// This function takes the store procedure results and returns a list with all the matching records.
		/// </summary>
		public HashSet<int> GetTouchQuoteProductWindowsetFiltering(int productID)
		{
			using (SqlConnection c = GetSQLConnection())
			{
				return DataAccessStatic.GetTouchQuoteProductWindowsetFiltering(c, m_eCurrentSchemaVersion, productID);
			}
		}

		public AssessmentTQProduct GetTouchQuoteInfo(int productId)
		{
			using (SqlConnection c = GetSQLConnection())
			{
				// Unlike the other calls in this region, no schema version is passed here.
				return DataAccessStatic.GetTouchQuoteInfo(c, productId);
			}
		}

		public AssessmentTQProduct GetAssessmentNomenclatureInfo(int NomenclatureID)
		{
			using (SqlConnection c = GetSQLConnection())
            {
				// The nomenclature ID comes before the connection in this DataAccessStatic call.
				return DataAccessStatic.GetAssessmentNomenclatureInfo(NomenclatureID, c, m_eCurrentSchemaVersion);
			}
		}

		#region Rule Caching
        /// <summary>
        /// Mapping rules are cached for a single version ID. Asking for another version reloads
        /// them and replaces the cache, and asking for the same version again returns the cached
        /// list without a query.
        /// </summary>
        public NomenclatureMappingRuleList GetAllNomenclatureMappingRules(int versionID)
        {
            if (versionID != m_iCachedMappingRuleVersionID)
            {
                using (SqlConnection c = GetSQLConnection())
                {
					// The per-answer rule cache is cleared before the reload so it cannot keep
					// rules from the previous version. If the load throws, the version ID stays
					// unchanged and the next call tries again.
					m_oCachedMappingRulesPerAnswer = null;
                    m_oCachedMappingRules = DataAccessStatic.GetAllNomenclatureMappingRules(c, true, null, versionID, m_eCurrentSchemaVersion);
                    // The version ID is recorded only after the rules load successfully.
                    m_iCachedMappingRuleVersionID = versionID;
                }
            }

            return m_oCachedMappingRules;
        }
		#endregion
		#endregion
	}
}
