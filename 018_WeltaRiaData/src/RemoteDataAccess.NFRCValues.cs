using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Data;
using System.Text;
using System.Linq;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.ProductGroups;
using WeltaRia;


namespace WeltaRia.Data
{
	public partial class RemoteDataAccess
	{
		/// <summary>
		/// Service Level SQL lookup that takes a SQL string result and returns it if found. Returns null on failure.
		/// This silences the error as well. USE WITH CARE!
		/// </summary>
		/// <param name="FieldName"></param>
		/// <param name="TableName"></param>
		/// <param name="FilterField"></param>
		/// <param name="Criteria"></param>
		/// <returns></returns>
		public object GetFieldForTable(string FieldName,
										string TableName,
										string FilterField,
										string Criteria)
		{
			// Stays null when no row matches, when the value is missing, or when any exception is
			// thrown, so callers cannot tell a miss from a failure.
			object rtnValue = null;

			SqlDataReader rsLocal = null;

			using (SqlConnection cn = this.GetSQLConnection())
			{
				try
				{
					// Identifiers cannot be parameters, so each name is bracket-quoted; only the
					// criteria value travels as a parameter.
					string msql = "SELECT TOP 1 " + QuoteSqlName(FieldName) + " FROM " + QuoteSqlName(TableName) +
								  " WHERE " + QuoteSqlName(FilterField) + " = @Criteria";

					SqlCommand cmdLocal = new SqlCommand(msql, cn);
					cmdLocal.CommandType = CommandType.Text;
					// The criteria arrives as a SQL-style literal; for example "N'O''Brien'"
					// becomes the parameter value O'Brien.
					cmdLocal.Parameters.AddWithValue("@Criteria", GetCriteriaValue(Criteria));

					rsLocal = cmdLocal.ExecuteReader();

					if (rsLocal.Read())
					{
						// The column is read back by the name as passed, so a schema-qualified or
						// bracketed FieldName may fail here and fall into the catch.
						rtnValue = rsLocal[FieldName];
					}
				}
				catch
				{
					rtnValue = null;
				}
				finally
				{
					// The reader is closed here even on failure; the connection itself is released
					// by the using block.
					if (rsLocal != null)
						rsLocal.Close();
				}
			}

			return rtnValue;
		}

		/// <summary>
		/// Quotes a (possibly schema qualified) column or table name as SQL identifiers.
		/// </summary>
		private static string QuoteSqlName(string name)
		{
			// The builder is used only to quote names and never touches a connection.
			SqlCommandBuilder builder = new SqlCommandBuilder();
			// Each dot-separated part is stripped of existing brackets and quoted again, so
			// "dbo.[Items]" becomes "[dbo].[Items]". A null name becomes a single empty part.
			return string.Join(".", (name ?? string.Empty).Split('.')
				.Select(part => builder.QuoteIdentifier(part.Trim().TrimStart('[').TrimEnd(']'))));
		}

		/// <summary>
		/// Converts a criteria literal (quoted text or a plain value) into a parameter value.
		/// </summary>
		private static object GetCriteriaValue(string criteria)
		{
			// A null criteria compares as "= NULL", which matches no rows under standard SQL null
			// handling.
			if (criteria == null)
				return DBNull.Value;

			string value = criteria.Trim();
			// A leading N on a Unicode literal is dropped, so that only the quoted body is checked
			// next.
			if (value.StartsWith("N'", StringComparison.OrdinalIgnoreCase))
				value = value.Substring(1);

			// Only a value wrapped in single quotes is unquoted, with doubled quotes collapsed to
			// one. Anything else, such as 42, is passed on as the trimmed string.
			if (value.Length >= 2 && value[0] == '\'' && value[value.Length - 1] == '\'')
				return value.Substring(1, value.Length - 2).Replace("''", "'");

			return value;
		}


        /// <summary>
        /// Calculates the NFRC values for the provided <paramref name="SourceWindow"/> based the current perforamnce question selections.
        /// </summary>
        /// <param name="SourceWindow">The window to calculate the NFRC values for.</param>
        /// <param name="UFactor">The UFactor that was calulated for the <paramref name="SourceWindow"/>. -1 if a value could not be found.</param>
        /// <returns><c>true</c> if a matching NFRC value was found; otherwise <c>false</c>.</returns>
        public bool GetNFRCValues(object SourceWindow, out float UFactor)
        {
            // One throwaway variable fills all four unused out slots; its final value is
            // meaningless.
            float NotUsed = -1;
            string NotUsedExtraFields=null;
            return GetNFRCValues(SourceWindow, out UFactor, out NotUsed, out NotUsed, out NotUsed, out NotUsed, out NotUsedExtraFields, out NotUsedExtraFields);
        }

        /// <summary>
        /// Gets the NFRC lookup data for the provided <paramref name="perfRowData"/>.
        /// </summary>
        /// <param name="perfRowData">The performance row data to build a dictionary out of.</param>
        /// <returns>A dictionary whose keys are the different field categories that comprise an NFRC determination, and whos values are the values from the database provided by the <paramref name="perfRowData"/> object for the respective categories.</returns>
        public Dictionary<NFRCFields, string> GetNFRCLookupDataForRow(NFRCAnswerValues perfRowData)
        {
            using (SqlConnection cn = this.GetSQLConnection())
            {
                return DataAccessStatic.GetNFRCLookupDataForRow(cn, perfRowData, m_oNFRCRatingsDynamicTableColumnList);
            }
        }

        /// <summary>
        /// Calculates the NFRC values for the provided <paramref name="SourceWindow"/> based the current perforamnce question selections.
        /// </summary>
        /// <param name="SourceWindow">The window to calculate the NFRC values for.</param>
        /// <param name="UFactor">The UFactor that was calulated for the <paramref name="SourceWindow"/>. -1 if a value could not be found.</param>
        /// <param name="CR">The Condensation Rating that was calulated for the <paramref name="SourceWindow"/>. -1 if a value could not be found.</param>
        /// <param name="SHGC">The SHGC that was calulated for the <paramref name="SourceWindow"/>. -1 if a value could not be found.</param>
        /// <param name="VT">The VT that was calulated for the <paramref name="SourceWindow"/>. -1 if a value could not be found.</param>
        /// <param name="AL">The AL that was calulated for the <paramref name="SourceWindow"/>. -1 if a value could not be found.</param>
        /// <returns><c>true</c> if a matching NFRC value was found; otherwise <c>false</c>.</returns>
        public bool GetNFRCValues(object SourceWindow, out float UFactor, out float CR, out float SHGC, out float VT, out float AL)
        {
            string NotUsed = null;
            return GetNFRCValues(SourceWindow, out UFactor, out CR, out SHGC, out VT, out AL, out NotUsed, out NotUsed);
        }

        /// <summary>
        /// Calculates the NFRC values for the provided <paramref name="SourceWindow"/> based the current perforamnce question selections.
        /// </summary>
        /// <param name="SourceWindow">The window to calculate the NFRC values for.</param>
        /// <param name="UFactor">The UFactor that was calulated for the <paramref name="SourceWindow"/>. -1 if a value could not be found.</param>
        /// <param name="CR">The Condensation Rating that was calulated for the <paramref name="SourceWindow"/>. -1 if a value could not be found.</param>
        /// <param name="SHGC">The SHGC that was calulated for the <paramref name="SourceWindow"/>. -1 if a value could not be found.</param>
        /// <param name="VT">The VT that was calulated for the <paramref name="SourceWindow"/>. -1 if a value could not be found.</param>
        /// <param name="AL">The AL that was calulated for the <paramref name="SourceWindow"/>. -1 if a value could not be found.</param>
        /// <param name="CPD">The CPD that was calulated for the <paramref name="SourceWindow"/>.</param>
        /// <returns><c>true</c> if a matching NFRC value was found; otherwise <c>false</c>.</returns>        
        public bool GetNFRCValues(object SourceWindow, out float UFactor, out float CR, out float SHGC, out float VT, out float AL, out string CPD)
        {
            string NotUsed = string.Empty;
            return this.GetNFRCValues(SourceWindow, out UFactor, out CR, out SHGC, out VT, out AL, out NotUsed, out CPD); 
        }

        /// <summary>
        /// Calculates the NFRC values for the provided <paramref name="SourceWindow"/> based the current perforamnce question selections.
        /// </summary>
        /// <param name="SourceWindow">The window to calculate the NFRC values for.</param>
        /// <param name="UFactor">The UFactor that was calulated for the <paramref name="SourceWindow"/>. -1 if a value could not be found.</param>
        /// <param name="CR">The Condensation Rating that was calulated for the <paramref name="SourceWindow"/>. -1 if a value could not be found.</param>
        /// <param name="SHGC">The SHGC that was calulated for the <paramref name="SourceWindow"/>. -1 if a value could not be found.</param>
        /// <param name="VT">The VT that was calulated for the <paramref name="SourceWindow"/>. -1 if a value could not be found.</param>
        /// <param name="AL">The AL that was calulated for the <paramref name="SourceWindow"/>. -1 if a value could not be found.</param>
        /// <param name="extraFields">The extra fields that was calulated for the <paramref name="SourceWindow"/>.</param>
        /// <param name="CPD">The CPD that was calulated for the <paramref name="SourceWindow"/>.</param>
        /// <returns><c>true</c> if a matching NFRC value was found; otherwise <c>false</c>.</returns>
        public bool GetNFRCValues(object SourceWindow, out float UFactor, out float CR, out float SHGC, out float VT, out float AL, out string extraFields, out string CPD)
        {
            // Every output starts at its "not found" value, -1 or empty, so a false return always
            // leaves these defaults behind.
            bool rtnList = false;
            UFactor = -1f;
            CR = -1f;
            SHGC = -1;
            VT = -1;
            AL = -1;
            extraFields = string.Empty;
            CPD = string.Empty;

            //Get all the possible NFRC values.
            Dictionary<int, NFRCValue2> oNFRCValueDictionary = this.BuildNFRCValueList((AWindow)SourceWindow);
            if (oNFRCValueDictionary != null && oNFRCValueDictionary.Keys.Count > 0)
            {
                //Determine if we have a cache for the specific collection of NFRC values that we're going to start looking through.
                List<NFRCGroup2> oGroupCache = null;

                // Both caches share this window key, so the group list always lines up with the
                // candidate value list built for the same key.
                NFRCWindow oCacheKey = new NFRCWindow((AWindow)SourceWindow);

                _NFRCGroupCache.TryGetValue(oCacheKey, out oGroupCache);

                //If no cache exists, then build it, and save it for fast lookup later.
                if (oGroupCache == null)
                {
                    //Grab the actual groups, and their answers from the database.
                    oGroupCache = BuildNFRCGroupList(oNFRCValueDictionary.Keys, oNFRCValueDictionary.Keys.Count);

                    List<NFRCGroup2> oNFRCGroup = new List<NFRCGroup2>(oNFRCValueDictionary.Keys.Count);

                    // The join walks the dictionary keys in order, so groups come back in the
                    // order the value rows were first added. That order decides which group wins
                    // when several match.
                    oNFRCGroup = oNFRCValueDictionary.Keys.Join(oGroupCache, groupID => groupID, nfrcGroup => nfrcGroup.GroupID, (groupID, nfrcGroup) => nfrcGroup).ToList();

                    if (oNFRCGroup != null)
                    {
                        oGroupCache = oNFRCGroup;
                    }

                    //Save this list off for future fast lookup.
                    _NFRCGroupCache.Add(oCacheKey, oGroupCache);
                }

                NFRCGroup2 MatchingGroup = null;

                //If there are associated NFRC Groups with the possible NFRC Values
                if (oGroupCache != null)
                {
                    //Look for the Group associated with the current selected answer.
                    foreach (NFRCGroup2 oGroup in oGroupCache)
                    {
                        if (oGroup.MatchesWindowsCurrentAnswers(((AWindow)SourceWindow).QuestionGroups))
                        {
                            MatchingGroup = oGroup;
                            break;
                        }
                    }
                }

                //Grab the NFRC Value object associated with the group that the current answers put us in.
                NFRCValue2 matchingNFRCValue = null;

                //If a group was found, lookup the values.
                if (MatchingGroup != null)
                {
                    // A matched group always has a value here because the group list was built
                    // from the dictionary keys. The check still protects against a cache filled
                    // some other way.
                    if (oNFRCValueDictionary.TryGetValue(MatchingGroup.GroupID, out matchingNFRCValue))
                    {
                        // Fields that were NULL in the database remain -1 or empty even when this
                        // returns true.
                        rtnList = true; //We were able to get at least one value for one of the members of the Matching Group.

                        UFactor = matchingNFRCValue.UFactor;
                        CR = matchingNFRCValue.CR;
                        SHGC = matchingNFRCValue.SHGC;
                        VT = matchingNFRCValue.VT;
                        AL = matchingNFRCValue.AL;
                        extraFields = matchingNFRCValue.ExtraFields;
                        CPD = matchingNFRCValue.CPD;
                    }
                }
            }

            return rtnList;
        }

        /// <summary>
        /// Creates the list of NFRCValues that could possibly apply because of the given Window's attributes.
        /// </summary>
        /// <param name="SourceWindow">The window that we're trying to find a matching NFRCValue for.</param>
        /// <returns>A list of possible NFRCValues that could match the given Window.</returns>
        private Dictionary<int, NFRCValue2> BuildNFRCValueList(AWindow SourceWindow)
        {
            Dictionary<int, NFRCValue2> oCachedResults = new Dictionary<int, NFRCValue2>();

            // Schemas before 3.2 have no NFRC tables and give back an empty dictionary, which
            // makes every lookup return false.
            if (m_eCurrentSchemaVersion >= DBSchemaVersions.NFRC)
            {
                NFRCWindow oCacheKey = new NFRCWindow(SourceWindow);

                if (_NFRCValueLookupCache.ContainsKey(oCacheKey))
                {
                    oCachedResults = _NFRCValueLookupCache[oCacheKey];
                }
                else
                {
                    using (SqlConnection conn = GetSQLConnection())
                    {
                        string sqlQuery = string.Empty;
                        CommandType cmdType = CommandType.Text;

                        // From WebConfiguratorSP on the stored procedure does the work and the inline SQL
                        // below is not used. The reader below still expects GroupID and the value
                        // columns from it.
                        if (m_eCurrentSchemaVersion >= DBSchemaVersions.WebConfiguratorSP)
                        {
                            sqlQuery = "BuildNFRCValueList";
                            cmdType = CommandType.StoredProcedure;
                        }
                        else
                        {
                            // A NULL key column acts as a wildcard. Rows are sorted by how many
                            // key columns are set, most first, so the most specific row for each
                            // group is read first.
                            sqlQuery = @"SELECT [GroupID]
                                  ,[UFactor]
                                  ,[CR]
                                  ,[SHGC]
                                  ,[VT]
                                  ,[AL]
                                  {0}
                                  {1} " +
                                "FROM [NFRCValues] WHERE ([SeriesID]               = @SID   OR [SeriesID]               IS NULL) AND\r\n" +
                                   "                    ([ProductTypeID]          = @PTID  OR [ProductTypeID]          IS NULL) AND\r\n" +
                                   "                    ([ShapeID]                = @SHID  OR [ShapeID]                IS NULL) AND\r\n" +
                                   "                    ([BaseProductTypeID]      = @BPTID OR [BaseProductTypeID]      IS NULL) AND\r\n" +
                                   "                    ([ProductConfigurationID] = @PCID  OR [ProductConfigurationID] IS NULL)\r\n\r\n" +
                                   "              ORDER BY ((CASE WHEN [SeriesID]               IS NOT NULL THEN 1 ELSE 0 END) +\r\n" +
                                   "                        (CASE WHEN [ProductTypeID]          IS NOT NULL THEN 1 ELSE 0 END) +\r\n" +
                                   "                        (CASE WHEN [ShapeID]		         IS NOT NULL THEN 1 ELSE 0 END) + \r\n" +
                                   "                        (CASE WHEN [BaseProductTypeID]	     IS NOT NULL THEN 1 ELSE 0 END) + \r\n" +
                                   "                        (CASE WHEN [ProductConfigurationID] IS NOT NULL THEN 1 ELSE 0 END)) DESC\r\n" +
                                   "                {2}\r\n" +
                                   "                ,[SeriesID] DESC\r\n" +
                                   "                ,[ProductTypeID] DESC\r\n" +
                                   "                ,[ShapeID] DESC\r\n" +
                                   "                ,[BaseProductTypeID] DESC\r\n" +
                                   "                ,[ProductConfigurationID] DESC";

                            // Placeholders {0}, {1} and {2} add ExtraFields, then CPD with a
                            // QACount, then a tie-breaker that puts groups with more questions
                            // first. Each is used only when the schema has those columns.
                            if(m_eCurrentSchemaVersion >= DBSchemaVersions.CPDInNFRCValues)
                            {
                                // QACount counts the question and answer rows tied to each group
                                // and is used only for ordering.
                                string subQuery = ",[CPD],(SELECT count(*) FROM [NFRCGroupsToQandA] WHERE [NFRCValues].GroupID = [NFRCGroupsToQandA].GroupID) AS [QACount]";
                                sqlQuery = string.Format(sqlQuery, ",[ExtraFields]", subQuery,",[QACount] DESC");
                            }
                            else if (m_eCurrentSchemaVersion >= DBSchemaVersions.ExtraFieldsInNFRCValues)
                            {
                                sqlQuery = string.Format(sqlQuery, ",[ExtraFields]", string.Empty,string.Empty);
                            }
                            else
                            {
                                sqlQuery = string.Format(sqlQuery, string.Empty, string.Empty,string.Empty);
                            }
                        }

                        SqlCommand cmd = new SqlCommand(sqlQuery, conn) { CommandType = cmdType, CommandTimeout = this.m_oAppConfig.CommandTimeOut};
                        // AddWithValue infers each parameter type from the window property's type.
                        cmd.Parameters.AddWithValue("@SID", SourceWindow.SeriesID);
                        cmd.Parameters.AddWithValue("@PTID", SourceWindow.ProductTypeID);
                        cmd.Parameters.AddWithValue("@SHID", SourceWindow.ShapeID);
                        cmd.Parameters.AddWithValue("@BPTID", SourceWindow.BaseProductTypeID);
                        cmd.Parameters.AddWithValue("@PCID", SourceWindow.ProductConfigurationID);

                        using (SqlDataReader rs = cmd.ExecuteReader())
                        {
                            while (rs.Read())
                            {
                                // A group may appear in several rows at different levels of
                                // specificity; later, less specific rows for the same group are
                                // skipped.
                                int groupID = Convert.ToInt32(rs["GroupID"]);

                                //Since the Order By clause for this query grabs the most specific results first, 
                                //there is no need to go further when one is found.
                                if (!oCachedResults.ContainsKey(groupID))
                                {
                                    float UFactor = -1f, CR = -1f, SHGC = -1f, VT = -1f, AL = -1f;

                                    string extraFields = string.Empty, CPD = string.Empty;

                                    // NULL columns keep -1, which callers read as "no value".
                                    if (!Convert.IsDBNull(rs["UFactor"])) { UFactor = Convert.ToSingle(rs["UFactor"]); }
                                    if (!Convert.IsDBNull(rs["CR"])) { CR = Convert.ToSingle(rs["CR"]); }
                                    if (!Convert.IsDBNull(rs["SHGC"])) { SHGC = Convert.ToSingle(rs["SHGC"]); }
                                    if (!Convert.IsDBNull(rs["VT"])) { VT = Convert.ToSingle(rs["VT"]); }
                                    if (!Convert.IsDBNull(rs["AL"])) { AL = Convert.ToSingle(rs["AL"]); }

                                    if(m_eCurrentSchemaVersion >= DBSchemaVersions.ExtraFieldsInNFRCValues)
                                    {
                                        if (!Convert.IsDBNull(rs["ExtraFields"])) { extraFields = rs["ExtraFields"].ToString(); }                                   
                                    }

                                    if (m_eCurrentSchemaVersion >= DBSchemaVersions.CPDInNFRCValues)
                                    {
                                        if (!Convert.IsDBNull(rs["CPD"])) { CPD = rs["CPD"].ToString(); }
                                    }
                                    
                                    oCachedResults.Add(groupID, NFRCValue2.Create(groupID, UFactor, CR, SHGC, VT, AL, extraFields, CPD));
                                }
                            }
                        }
                    }

                    // Results are cached even when empty, so a window with no matching rows is
                    // never queried again under the same key.
                    _NFRCValueLookupCache.Add(oCacheKey, oCachedResults);
                }
            }

            return oCachedResults;
        }

        /// <summary>
        /// Retrieves the NFRC Group definitions from the database.
        /// </summary>
        /// <param name="GroupIDList">The list of groups whose information is to be retrieved.</param>
        /// <returns>A list of NFRCGroups with its associated Q&As that match the provided list of NFRCGroupIDs. May be an empty list if there were not any corresponding items in the database, but it will not be null or contain null entries.</returns>
        private List<NFRCGroup2> BuildNFRCGroupList(IEnumerable<int> GroupIDList, int bufferSize)
        {
            List<NFRCGroup2> NFRCGroupList = new List<NFRCGroup2>(bufferSize);

            if (m_eCurrentSchemaVersion >= DBSchemaVersions.NFRC && GroupIDList != null)
            {
                using (SqlConnection conn = GetSQLConnection())
                {
                    int count = 0;
                    // About 7 characters are reserved per ID, so 10,000 IDs need about 70,000
                    // characters.
                    StringBuilder GroupIDListBuffer = (bufferSize < 10000) ? new StringBuilder(bufferSize * 7) : new StringBuilder(70000); //7 chars for every value, plus related chars

                    foreach (int groupID in GroupIDList)
                    {
                        count += 1;
                        GroupIDListBuffer.Append(groupID).Append(",");

                        // Each SQL statement gets at most 10,000 IDs in its IN list. For 25,000
                        // IDs that means three queries of 10,000, 10,000 and 5,000.
                        if (count >= 10000) //Bucket in batches of 10,000, because SQL has a limit of 10,000 records in the IN clause
                        {
                            if (GroupIDListBuffer.Length > 0)
                            {
                                // Drops the trailing comma before the list is placed inside
                                // IN(...).
                                GroupIDListBuffer.Remove(GroupIDListBuffer.Length - 1, 1);
                                GetNFRCGroupsFromDatabase(GroupIDListBuffer, NFRCGroupList, conn);
                            }

                            // bufferSize holds the IDs still to come and only sizes the next
                            // builder.
                            bufferSize -= count;

                            if (bufferSize < 0) //Shouldn't need to resize the array again.
                            {
                                bufferSize = 10000;
                            }

                            GroupIDListBuffer = (bufferSize < 10000) ? new StringBuilder(bufferSize * 7) : new StringBuilder(70000);
                            count = 0;
                        }
                    }

                    // Sends the last partial batch; when the input is empty, no query is run.
                    if (GroupIDListBuffer.Length > 0)
                    {
                        GroupIDListBuffer.Remove(GroupIDListBuffer.Length - 1, 1);
                        GetNFRCGroupsFromDatabase(GroupIDListBuffer, NFRCGroupList, conn);
                    }
                }
            }

            return NFRCGroupList;
        }

        /// <summary>
        /// Gets a list of NFRC groups from the database, based on a provided string of group IDs.
        /// </summary>
        /// <param name="groups">The list of NFRC Group IDs that are to be collected and put into the outputList.</param>
        /// <param name="outputList">The list of NFRCGroup objects that are to be populated with the data from the database.</param>
        /// <param name="connection">The database connection that is to be used.</param>
        private void GetNFRCGroupsFromDatabase(StringBuilder groups, List<NFRCGroup2> outputList, SqlConnection connection)
        {
            // The IDs are put straight into the SQL text. They are ints written by the caller, so
            // the text holds only digits and commas.
            string sqlQuery = groups.Insert(0, "SELECT [GroupID], [QuestionGroupBackendName], [QuestionBackendName], [AnswerBackendName]\r\n" +
                              "                                FROM [NFRCGroupsToQandA] WHERE [GroupID] IN(").Append(")\r\n" + 
                              "                  ORDER BY [GroupID]").ToString();

            SqlCommand cmd = new SqlCommand(sqlQuery, connection);
            cmd.CommandTimeout = this.m_oAppConfig.CommandTimeOut;

            using (SqlDataReader rs = cmd.ExecuteReader())
            {
                NFRCGroup2 curGroup = null;
                int currentGroupID = -1;

                while (rs.Read())
                {
                    // This relies on ORDER BY GroupID, which keeps each group's rows together;
                    // unsorted rows would split one group into several objects.
                    if (rs.GetInt32(0) != currentGroupID)
                    {
                        currentGroupID = rs.GetInt32(0);
                        curGroup = new NFRCGroup2();
                        curGroup.GroupID = currentGroupID;

                        outputList.Add(curGroup);
                    }

                    ((List<NFRCQandA2>)curGroup.QandAs).Add(NFRCQandA2.Create(rs.GetString(1), rs.GetString(2), rs.GetString(3)));
                }
            }
        }

        /// <summary>
        /// Checks the given configuration object to see if the user has permission to see the object.
        /// </summary>
        /// <param name="productGroupID"> ID representing a category to check permissions against (there may not be entries in the list for this group...)</param>
        /// <returns>True if the user has permission to see configutaion objects in the given category.  This includes if the category ID was 0 or the category was not one of the three protected categories.</returns>
        public bool ProductGroupApplies(int productGroupID)
        {
            List<clsProductGroup> candidateGroups = new List<clsProductGroup>(1);

            // Only the first group with this ID is taken.
            foreach (clsProductGroup group in this.ProductGroupsByName.Values)
            {
                if (group.ID == productGroupID)
                {
                    candidateGroups.Add(group);
                    break;
                }
            }

            // IDs that match no known product group, 0 included, are always visible.
            if (candidateGroups.Count == 0)
            {
                return true;
            }

            return clsProductGroupsHelper.AmIVisible(true, candidateGroups, m_oProductGroupHelper.CompareDate, m_gClientID, this.m_sBizSegmentCode);
        }
    }
}
