using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Diagnostics;
using System.Linq;
using System.Text;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.LocalDataAccess;
using WeltaRia;
using FENMERO.ParadigmSqlRetry;

namespace WeltaRia.Data
{
    /// <summary>
    /// Class for Local Type data access.
    /// </summary>
    public partial class LocalDataAccess : IInternalDataAccess, IAppDataAccess, IDataAccess, ICloneable, IDisposable
    {
        /// <summary> gets the entry door glass defintion with all sub-properties and attempts to load any sub-collections associated with it. Result is cached.</summary>
        public EntryDoorGlassDefinition GetEntryDoorGlassDefinition(object windowObj)
        {
            // Entry door glass tables exist only from schema version 39, so older schemas always
            // return null.
            if (windowObj == null || (int)m_eCurrentSchemaVersion < 39)
                return null;


            AWindow window = (AWindow)windowObj;
            var allEntryDoorQuestionIDs = new System.Collections.Generic.HashSet<Guid>();
            foreach (Question question in GetEntryDoorQuestions(windowObj, EntryDoorQuestionCategories.Glass))
            {
                allEntryDoorQuestionIDs.Add(question.QuestionID);
            }
            //filter by visibility and order correctly
            var allEntryDoorQuestions = new List<Question>(allEntryDoorQuestionIDs.Count);
            // Walking the unit's own groups keeps only visible questions and puts them in display
            // order, which fixes both the cache key and the join order.
            foreach (QuestionGroup questionGroup in window.QuestionGroups)
            {
                foreach (Question q in questionGroup.Questions)
                {
                    if (allEntryDoorQuestionIDs.Contains(q.QuestionID) && q.Visible)
                        allEntryDoorQuestions.Add(q);
                }
            }
            System.Diagnostics.Debug.Assert(allEntryDoorQuestionIDs.Count == allEntryDoorQuestions.Count);
            // If any requested question is missing or hidden on the unit, no lookup is made and
            // nothing is cached.
            if (allEntryDoorQuestionIDs.Count != allEntryDoorQuestions.Count)
                return null;//something wrong, the unit doesn't contain all the questions

            //Create a key based upon the chosen answers for these questions
            string strKey = string.Empty;
            foreach (Question question in allEntryDoorQuestions)
            {
                // Questions without a chosen answer add their free text value instead, so two
                // units that differ only in typed values get separate cache keys. The pieces are
                // joined with no separator, and the order comes from the unit's question groups,
                // so the same answers in a different order give a different key.
                strKey = !(question.CurrentAnswer == null) ? strKey + question.CurrentAnswer.ID.ToString() : strKey + question.CurrentStringValue;
            }
            //Also include entry door group - only units of the same group will have the answers.
            strKey = strKey + window.EntryDoorGroupID.ToString();

            EntryDoorGlassDefinition entryDoorGlassDefinition = null;
            //Check our cache first to see if we already know this entry door glass definition
            if (!m_dicEntryDoorGlassDefinitions.TryGetValue(strKey, out entryDoorGlassDefinition))
            {
                //Entry Door Glass Definition Lookup
                bool isSqlite = m_ProviderType == DataProviderType.SQLite;
                StringBuilder builder = new StringBuilder();               
                builder.Append("SELECT ");
                // SQL Server Compact limits rows with TOP placed after SELECT, and SQLite limits
                // them with LIMIT at the end of the statement; the two branches must stay in step.
                if (!isSqlite)
                {
                    builder.Append("TOP 1 ");
                }
                builder.Append("D.ID, D.Name");
                if ((int)m_eCurrentSchemaVersion >= 86)
                {
                    builder.Append(",D.GlassObject");
                }
                builder.AppendLine();
                builder.Append("FROM "); //add nested () if necessary
                // One "(" per join after the first, so with three questions the FROM reads "((D
                // JOIN a) JOIN b) JOIN c"; this nesting is the form SQL Server Compact accepts for
                // chained inner joins, and SQLite accepts it too.
                for (int ii = 0; ii < allEntryDoorQuestions.Count-1; ii++)
                {
                    builder.Append("(");
                }
                builder.Append("EntryDoorGlassDefinitions D ");//* REQUIRED *
                if (allEntryDoorQuestions.Count > 0)
                {
                    int i = 0;
                    foreach (Question q in allEntryDoorQuestions)
                    {
                        string strTableName = "DTA" + i.ToString();
                        string strQuestionIDSyntax = DBFactory.GetGuidSyntax(m_ProviderType, q.QuestionID);
                        // An unanswered question is matched on Guid.Empty, so a typed value never
                        // matches a mapping row even though it is part of the cache key.
                        String strAnswerIDSyntax = DBFactory.GetGuidSyntax(m_ProviderType, q.CurrentAnswer != null ? q.CurrentAnswer.ID : Guid.Empty);
                        builder.Append(String.Format("INNER JOIN EntryDoorGlassDefinitionToAnswer {0} ON (D.ID = {0}.GlassDefinitionID ", strTableName));
                        builder.Append(String.Format("AND {0}.QuestionID = {1} AND {0}.AnswerID = {2})", strTableName, strQuestionIDSyntax, strAnswerIDSyntax));
                        // Closes the paren opened for this join on every join except the last,
                        // which matches the Count-1 opening parens written above; changing either
                        // count leaves the statement unbalanced.
                        if (i < allEntryDoorQuestions.Count - 1)
                            builder.Append(')'); //close the () for everything besides the first one
                        builder.AppendLine();
                        i++;
                    }
                }
                builder.Append("WHERE ");

                // The GroupID column exists only from schema version 67, and GlassObject only from
                // version 86; older schemas skip these parts.
                if ((int)m_eCurrentSchemaVersion >= 67)
                {
                    builder.AppendLine("D.GroupID = " + window.EntryDoorGroupID.ToString() + " AND ");
                }

                // The joins only prove that the definition has every chosen answer. This count
                // also requires that it has no other rows, so a definition keyed on extra
                // questions is not matched. With two visible questions only definitions that have
                // exactly two answer rows qualify.
                builder.AppendLine("(SELECT COUNT(*) FROM EntryDoorGlassDefinitionToAnswer WHERE GlassDefinitionID = D.ID) = " + allEntryDoorQuestions.Count.ToString());
                if (isSqlite)
                {
                    builder.Append("LIMIT 1 ");
                }
                using (IDbCommand command = pplusConn.CreateCommand())
                {
                    command.CommandText = builder.ToString();
                    using (IDataReader reader = command.ExecuteReader())
                    {
                        if (reader.Read())
                        {
                            entryDoorGlassDefinition = new EntryDoorGlassDefinition();
                            entryDoorGlassDefinition.ID = int.Parse(reader["ID"].ToString());
                            entryDoorGlassDefinition.Name = reader["Name"].ToString();
                            if ((int)m_eCurrentSchemaVersion >= 86)
                            {
                                // A NULL GlassObject is read as false, which gives the same result
                                // as an unset flag.
                                if (reader["GlassObject"] != DBNull.Value)
                                {
                                    entryDoorGlassDefinition.GlassObject = bool.Parse(reader["GlassObject"].ToString());
                                }
                                else
                                {
                                    // Older databases won't have GlassObject values but will not treat this flag as an indicator any differently
                                    // from the NULL presumption.
                                    entryDoorGlassDefinition.GlassObject = false;
                                }
                            }
                        }
                    }
                }

                if (entryDoorGlassDefinition != null)
                {
                    // The question/answer and image lists are loaded once, before caching, so
                    // cached definitions already carry them.
                    LoadEntryDoorGlassDefinitionQuestionsAnswers(entryDoorGlassDefinition);
                    LoadEntryDoorGlassDefinitionImages(entryDoorGlassDefinition);
                }
                // A null result is cached as well, so a combination with no definition is not
                // queried again for the life of this cache.
                m_dicEntryDoorGlassDefinitions.Add(strKey, entryDoorGlassDefinition);
            }

            return entryDoorGlassDefinition;
        }

        /// <summary>
        /// Attempts to locate ALL cached and uncached EntryDoorGlassDefinitions that have a lookup question with the indicated QuestionID
        /// and which has the removal lookup question's answer as one of the indicated AnswerIDs.
        /// All Glass Definitions will only be returned for unit with no entry door group otherwise.
        /// If no results are found then, then null is returned.
        /// </summary>
        /// <returns>EntryDoorGlassDefinitionList</returns>
        [Obsolete("This function does not support entry door groups. Switch to using the GetEntryDoorGlassDefinitions overload that takes in the unit's entry door group ID value.")]
        public EntryDoorGlassDefinitionList GetEntryDoorGlassDefinitions(Guid QuestionID, List<Guid> AnswerIDs)
        {
            return GetEntryDoorGlassDefinitions(QuestionID, AnswerIDs, 0);
        }

        /// <summary>
        /// Attempts to locate ALL cached and uncached EntryDoorGlassDefinitions that have a lookup question with the indicated QuestionID
        /// and which has the removal lookup question's answer as one of the indicated AnswerIDs.
        /// All Glass Definitions will only be returned for entry door group of the specified group.
        /// If no results are found then, then null is returned.
        /// </summary>
        /// <returns>EntryDoorGlassDefinitionList</returns>
        public EntryDoorGlassDefinitionList GetEntryDoorGlassDefinitions(Guid QuestionID, List<Guid> AnswerIDs, int GroupID)
        {
            // Returns null for an empty question ID, a null answer list or a schema older than 39;
            // otherwise the result is a list that may be empty.
            if (Guid.Empty.Equals(QuestionID) || AnswerIDs == null || (int)m_eCurrentSchemaVersion < 39)
                return null;

            //Create one too
            string questionID_GroupID = QuestionID.ToString() + GroupID.ToString();
            if (!m_dicMainGlassAnswersToEntryDoorGlassDefinitions.ContainsKey(questionID_GroupID))
                m_dicMainGlassAnswersToEntryDoorGlassDefinitions.Add(questionID_GroupID, new Dictionary<Guid, List<EntryDoorGlassDefinition>>());

            var uncachedAnswerIDs = new System.Collections.Generic.HashSet<Guid>();

            //per the main glass-answer id
            var entryDoorGlassDefinitionListByAnswerIDs = m_dicMainGlassAnswersToEntryDoorGlassDefinitions[questionID_GroupID];

            //Our resulting list
            EntryDoorGlassDefinitionList foundEntryDoorGlassDefinitions = new EntryDoorGlassDefinitionList();

            foreach (Guid mainGlassAnswerID in AnswerIDs)
            {
                // Answers not yet cached get an empty list at once, so an answer with no
                // definitions is cached as empty and is not queried again.
                if (!entryDoorGlassDefinitionListByAnswerIDs.ContainsKey(mainGlassAnswerID))
                {
                    uncachedAnswerIDs.Add(mainGlassAnswerID);
                    entryDoorGlassDefinitionListByAnswerIDs.Add(mainGlassAnswerID, new List<EntryDoorGlassDefinition>());
                }
                else
                {
                    foreach (EntryDoorGlassDefinition mainGlassQuestionWithAnswerIDs in entryDoorGlassDefinitionListByAnswerIDs[mainGlassAnswerID])
                    {
                        foundEntryDoorGlassDefinitions.Add(mainGlassQuestionWithAnswerIDs);
                    }
                }
            } 

            //Next check the database for any cache misses
            if (uncachedAnswerIDs.Count > 0)
            {
                // One query fetches all cache misses together. Its results fill the empty lists
                // that were just added and are appended to the result list after any cached hits.
                // If it fails, those empty lists are removed again so a later call queries again.
                Dictionary<Guid, List<EntryDoorGlassDefinition>> entryDoorGlassDefinitionEntries;
                try
                {
                    entryDoorGlassDefinitionEntries = GetEntryDoorGlassDefinitionsUncached(QuestionID, uncachedAnswerIDs, GroupID);
                }
                catch
                {
                    foreach (Guid uncachedAnswerID in uncachedAnswerIDs)
                    {
                        entryDoorGlassDefinitionListByAnswerIDs.Remove(uncachedAnswerID);
                    }
                    throw;
                }
                foreach (var entryDoorGlassDefinitionEntry in entryDoorGlassDefinitionEntries)
                {
                    foreach (var mainGlassQuestionWithAnswerIDs in entryDoorGlassDefinitionEntry.Value)
                    {
                        //Add this found group to our cache for faster lookup next time
                        entryDoorGlassDefinitionListByAnswerIDs[entryDoorGlassDefinitionEntry.Key].Add(mainGlassQuestionWithAnswerIDs);
                        //Add the entry to our result set
                        foundEntryDoorGlassDefinitions.Add(mainGlassQuestionWithAnswerIDs);
                    }
                }
            }
            
            //Return our list
            return foundEntryDoorGlassDefinitions;
        }

        /// <summary>
        /// Attempts to locate EntryDoorGlassDefinitions from the database that have a lookup question with the indicated QuestionID
        /// and which has the removal lookup question's answer as one of the indicated AnswerIDs.
        /// AnswerIDs will only be returned for the indicated entry door group.  If no results are found then, then null is returned.
        /// </summary>
        private Dictionary<Guid, List<EntryDoorGlassDefinition>> GetEntryDoorGlassDefinitionsUncached(Guid QuestionID, IEnumerable<Guid> AnswerIDs, int GroupID)
        {
            //The dictionary we will store our results in
            var dicEntryDoorGlassDefinitionsPerMainAnswerID = new Dictionary<Guid, List<EntryDoorGlassDefinition>>();
            var dicDefinitionByID = new Dictionary<int, EntryDoorGlassDefinition>();

            System.Text.StringBuilder builder = new System.Text.StringBuilder();
            builder.AppendLine("SELECT GDTA.AnswerID, GD.* ");
            builder.AppendLine("FROM   EntryDoorGlassDefinitionToAnswer GDTA ");
            builder.AppendLine("       INNER JOIN EntryDoorGlassDefinitions GD ON GDTA.GlassDefinitionID = GD.ID ");
            builder.Append("WHERE  GDTA.QuestionID = ").AppendLine(DBFactory.GetGuidSyntax(m_ProviderType, QuestionID));
            if ((int)m_eCurrentSchemaVersion >= 67)
            {
                builder.AppendLine("       AND GD.GroupID = " + GroupID.ToString());
            }
            builder.AppendLine("       AND GDTA.AnswerID IN (");

            // Builds a comma-separated IN list. The caller only gets here with at least one
            // uncached answer, so the list is never empty.
            bool bFirst = true;
            foreach (Guid AnswerID in AnswerIDs)
            {
                if (!bFirst)
                    builder.Append(", ");

                bFirst = false;
                builder.Append(DBFactory.GetGuidSyntax(m_ProviderType, AnswerID));
            }

            builder.AppendLine(")");
            using (DbCommand command = DBFactory.GetCommand(m_ProviderType, builder.ToString(), pplusConn))
            {
                using (DbDataReader reader = command.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        int definitionID = int.Parse(reader["ID"].ToString());
                        EntryDoorGlassDefinition definition;
                        if (!dicDefinitionByID.TryGetValue(definitionID, out definition))
                        {
                            definition = new EntryDoorGlassDefinition();
                            definition.ID = definitionID;
                            definition.Name = reader["Name"].ToString();
                            dicDefinitionByID.Add(definitionID, definition);
                        }
                        // A definition joined to several of the requested answers is read once per
                        // answer, and the same object is listed under each of them.
                        Guid mainGlassAnswerID = new Guid(reader["AnswerID"].ToString());
                        if (!dicEntryDoorGlassDefinitionsPerMainAnswerID.ContainsKey(mainGlassAnswerID))
                        {
                            dicEntryDoorGlassDefinitionsPerMainAnswerID.Add(mainGlassAnswerID, new List<EntryDoorGlassDefinition>());
                        }

                        dicEntryDoorGlassDefinitionsPerMainAnswerID[mainGlassAnswerID].Add(definition);
                    }
                }
            }

            LoadEntryDoorGlassDefinitionQuestionsAnswers(dicEntryDoorGlassDefinitionsPerMainAnswerID);
            LoadEntryDoorGlassDefinitionImages(dicEntryDoorGlassDefinitionsPerMainAnswerID);

            return dicEntryDoorGlassDefinitionsPerMainAnswerID;
        }

        /// <summary>Attempts to load the QuestionsAnswers property for the supplied definition from the database</summary>
        private void LoadEntryDoorGlassDefinitionQuestionsAnswers(EntryDoorGlassDefinition Definition)
        {
            if (Definition == null || (int)m_eCurrentSchemaVersion < 39)
                return;
            
            StringBuilder builder = new StringBuilder();
            builder.AppendLine("SELECT *");
            builder.AppendLine("FROM EntryDoorGlassDefinitionToAnswer");
            builder.Append("WHERE [GlassDefinitionID] = " + Definition.ID.ToString());

            // The list is replaced even when no rows come back, so the definition ends up with an
            // empty list rather than a stale one.
            Definition.QuestionsAnswers = new GenericQuestionToAnswerList();
            using (DbCommand command = DBFactory.GetCommand(m_ProviderType, builder.ToString(), pplusConn))
            {
                using (DbDataReader reader = command.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        GenericQuestionToAnswer dataEntry = new GenericQuestionToAnswer();
                        dataEntry.QuestionID = new Guid(reader["QuestionID"].ToString());
                        dataEntry.AnswerID = new Guid(reader["AnswerID"].ToString());
                        Definition.QuestionsAnswers.Add(dataEntry);
                    }
                }
            }
        }

        /// <summary>Attempts to load the QuestionsAnswers property for the supplied definitions from the database</summary>
        private void LoadEntryDoorGlassDefinitionQuestionsAnswers(IDictionary<Guid, List<EntryDoorGlassDefinition>> Definition)
        {
            if (Definition == null || (int)m_eCurrentSchemaVersion < 39)
                return;

            var builder = new System.Text.StringBuilder();
            builder.AppendLine("SELECT GlassDefinitionID, QuestionID, AnswerID");
            builder.AppendLine("FROM EntryDoorGlassDefinitionToAnswer");
            builder.Append("WHERE [GlassDefinitionID] IN (");

            // Maps each ID back to its object. A definition ID that appears under several answers
            // is added once.
            var dicDefinition = new Dictionary<int, EntryDoorGlassDefinition>();
            foreach (var mainGlassAnswerIDList in Definition.Values)
            {
                foreach (var definition in mainGlassAnswerIDList)
                {
                    if (dicDefinition.ContainsKey(definition.ID))
                        continue;
                    if (dicDefinition.Count > 0)
                    {
                        builder.Append(", ");
                    }

                    builder.Append(definition.ID);
                    dicDefinition.Add(definition.ID, definition);
                }
            }
            builder.Append(") ORDER BY GlassDefinitionID");

            // With no definitions the IN list would be empty and the SQL invalid, so the query is
            // skipped.
            if (dicDefinition.Count > 0)
            {
                using (System.Data.Common.DbCommand command = DBFactory.GetCommand(m_ProviderType, builder.ToString(), pplusConn))
                {
                    using (System.Data.Common.DbDataReader reader = command.ExecuteReader())
                    {
                        EntryDoorGlassDefinition curDefinition = null;
                        // The rows come ordered by GlassDefinitionID, so each definition's rows
                        // are next to each other. A new list is started only when the ID changes,
                        // which replaces any earlier list once per definition.
                        while (reader.Read())
                        {
                            //We want to group by the GlassDefinitionID - which the order by clause will sort by.
                            //Find the new glass definition by associating the glass definition id in the reader to the one we stored.
                            Int32 visibilityDefinitionID = Convert.ToInt32(reader["GlassDefinitionID"]);

                            //detect what our current object is - only recreate question/answer list when it changes.
                            if (curDefinition == null || curDefinition.ID != visibilityDefinitionID)
                            {
                                //Initialize the next batch
                                curDefinition = dicDefinition[visibilityDefinitionID];
                                curDefinition.QuestionsAnswers = new GenericQuestionToAnswerList();
                            }
                            curDefinition.QuestionsAnswers.Add(new GenericQuestionToAnswer(new Guid(reader["QuestionID"].ToString()), new Guid(reader["AnswerID"].ToString())));
                        }
                    }
                }
            }
        }

        /// <summary>Attempts to load the Images property for the supplied definition from the database</summary>
        private void LoadEntryDoorGlassDefinitionImages(EntryDoorGlassDefinition Definition)
        {
            if (Definition == null || (int)m_eCurrentSchemaVersion < 39)
                return;

            StringBuilder builder = new StringBuilder();
            builder.AppendLine("SELECT *");
            builder.AppendLine("FROM EntryDoorGlassDefinitionToImage");
            builder.AppendLine("WHERE [GlassDefinitionID] = " + Definition.ID.ToString());
            builder.Append("ORDER BY [ImageIndex]");

            // Images are read in ImageIndex order, which sets the order of the list.
            Definition.Images = new EntryDoorGlassDefinitionImageList();
            using (DbCommand command = DBFactory.GetCommand(m_ProviderType, builder.ToString(), pplusConn))
            {
                using (DbDataReader reader = command.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        EntryDoorGlassDefinitionImage image = new EntryDoorGlassDefinitionImage();
                        image.DefinitionID = Definition.ID;
                        image.Height = (float)Convert.ToDouble(reader["Height"]);
                        image.ImageFileName = Convert.ToString(reader["ImageFileName"]);
                        image.Index = Convert.ToInt32(reader["ImageIndex"]);
                        image.Width = (float)Convert.ToDouble(reader["Width"]);
                        Definition.Images.Add(image);
                    }
                }
            }
        }

        /// <summary>Attempts to load the Images property for the supplied definition from the database</summary>
        private void LoadEntryDoorGlassDefinitionImages(IDictionary<Guid, List<EntryDoorGlassDefinition>> Definition)
        {            
            if (Definition == null || (int)m_eCurrentSchemaVersion < 39)
                return;

            var builder = new System.Text.StringBuilder();
            builder.AppendLine("SELECT GlassDefinitionID, Height, ImageFileName, ImageIndex, Width");
            builder.AppendLine("FROM EntryDoorGlassDefinitionToImage");
            builder.AppendLine("WHERE [GlassDefinitionID] IN ( ");
           
            var dicDefinition = new Dictionary<int, EntryDoorGlassDefinition>();
            foreach (var mainGlassDefinitionList in Definition.Values)
            {
                foreach (var definition in mainGlassDefinitionList)
                {
                    if (dicDefinition.ContainsKey(definition.ID))
                        continue;
                    if (dicDefinition.Count > 0)
                    {
                        builder.Append(", ");
                    }

                    builder.Append(definition.ID);
                    dicDefinition.Add(definition.ID, definition);
                }
            }

            builder.Append(") ");
            builder.Append("ORDER BY GlassDefinitionID, ImageIndex");

            // An empty IN list is not valid SQL, so the query runs only when at least one
            // definition was gathered.
            if (dicDefinition.Count > 0)
            {
                using (System.Data.Common.DbCommand command = DBFactory.GetCommand(m_ProviderType, builder.ToString(), pplusConn))
                {
                    using (System.Data.Common.DbDataReader reader = command.ExecuteReader())
                    {
                        EntryDoorGlassDefinition curDefinition = null;
                        // Ordered by definition and then image index, so each definition's images
                        // are grouped together and kept in index order; the list is reset once,
                        // when the definition changes.
                        while (reader.Read())
                        {
                            //We want to group by the GlassDefinitionID - which the order by clause will sort by.
                            //Find the new glass definition by associating the glass definition id in the reader to the one we stored.
                            Int32 visibilityDefinitionID = Convert.ToInt32(reader["GlassDefinitionID"]);

                            //detect what our current object is - only recreate question/answer list when it changes.
                            if (curDefinition == null || curDefinition.ID != visibilityDefinitionID)
                            {
                                //Initialize the next batch
                                curDefinition = dicDefinition[visibilityDefinitionID];
                                curDefinition.Images = new EntryDoorGlassDefinitionImageList();
                            }
                            curDefinition.Images.Add(new EntryDoorGlassDefinitionImage(
                                visibilityDefinitionID,
                                Convert.ToInt32(reader["ImageIndex"]),
                                Convert.ToSingle(reader["Height"]),
                                Convert.ToSingle(reader["Width"]),
                                Convert.ToString(reader["ImageFileName"])));
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Attempts to locate an existing door slab definition that has the same Slab Width, Slab Height, and which
        /// has the same cutout definitions.  
        /// This is primarily used to see if a door slab definition needs to be created and its ID re-assigned on a 
        /// piece of hardware which has cutout graphics definitions.
        /// </summary>
        public EntryDoorSlabDefinition GetEntryDoorSlabDefinition(object window)
        {
            return this.GetEntryDoorSlabDefinition(window, null);
        }

        /// <summary>
        /// Attempts to locate an existing door slab definition that has the same Slab Width, Slab Height, and which
        /// has the same cutout definitions.  
        /// This is primarily used to see if a door slab definition needs to be created and its ID re-assigned on a 
        /// piece of hardware which has cutout graphics definitions.
        /// </summary>
        /// <param name="window">The ACT unit object.</param>
        /// <param name="parameters">Optional lookup parameters, used to manually specify certain question lookups (this is often used to import expected values from RAPID into ACT).</param>
        public EntryDoorSlabDefinition GetEntryDoorSlabDefinition(object window, EntryDoorSlabDefinitionLookupParameters parameters)
        {
            // The shared connection is wrapped in OnDemandConnection and passed along with this
            // instance's schema version and cache, so the lookup uses the same connection and
            // cache as the rest of this class.
            return DataAccessStatic.GetEntryDoorSlabDefinition(
                new OnDemandConnection(pplusConn, false),
                m_ProviderType,
                m_eCurrentSchemaVersion,
                (AWindow)window,
                parameters,
                m_oCache, m_oCacheSettings);
        }

        /// <summary>
        /// Attempts to locate and cache EntryDoorSlabDefinitions that have the indicated call width and call height.
        /// AnswerIDs will only be returned for unit with no entry door group otherwise.  If no results are found then
        /// null is returned.
        /// </summary>
        /// <returns>EntryDoorSlabDefinitionList</returns>
        [Obsolete("This function does not support entry door groups. Switch to using the GetEntryDoorSlabDefinitions(EntryDoorSlabDefinitionLookupParameters) overload.")]
        public EntryDoorSlabDefinitionList GetEntryDoorSlabDefinitions(Answer callWidth, Answer callHeight)
        {
            return GetEntryDoorSlabDefinitions(callWidth, callHeight, 0);
        }

        /// <summary>
        /// Attempts to locate and cache EntryDoorSlabDefinitions that have the indicated call width and call height.
        /// AnswerIDs will only be returned for entry door group of the specified group.  If no results are found then
        /// null is returned.
        /// NOTE: This function does NOT support entry door groups based on nominal slab size, only groups based on the
        /// Call Width and Call Height dimensions.
        /// </summary>
        /// <returns>EntryDoorSlabDefinitionList</returns>
        [Obsolete("This function does not support entry door groups based on nominal slab size, only groups based on the Call Width and Call Height dimensions. Switch to using the GetEntryDoorSlabDefinitions(EntryDoorSlabDefinitionLookupParameters) overload.")]
        public EntryDoorSlabDefinitionList GetEntryDoorSlabDefinitions(Answer callWidth, Answer callHeight, int groupID)
        {
            return GetEntryDoorSlabDefinitions(new EntryDoorSlabDefinitionLookupParameters()
            {
                CallWidth = callWidth,
                CallHeight = callHeight,
                GroupId = groupID,
                GroupSizeType = EntryDoorGroupSizeType.CallSize
            });
        }

        /// <summary>
        /// Attempts to locate and cache EntryDoorSlabDefinitions from based on the indicated call width and call height <b>OR</b>
        /// the unit's nominal slab width and height and entry door group. Specific values are based on the indicated group type.
        /// </summary>
        public EntryDoorSlabDefinitionList GetEntryDoorSlabDefinitions(EntryDoorSlabDefinitionLookupParameters parameters)
        {
            return DataAccessStatic.GetEntryDoorSlabDefinitions(
                new OnDemandConnection(pplusConn, false), 
                m_ProviderType, 
                m_eCurrentSchemaVersion, 
                parameters, 
                m_oCache, m_oCacheSettings);
        }

        /// <summary>Attempts to locate an EntryDoorSlabGlassOffsetGroup with the same called out door siding / swing types that should be paired with this EntryDoorSlabDefinition</summary>
        /// <param name="window">the ACT unit window object</param>
        /// <returns>Returns an EntryDoorSlabGlassOffsetGroup that corresponds to the Disigns pecified by the window</returns>
        public EntryDoorSlabGlassOffsetGroup GetEntryDoorSlabGlassOffsetGroup(object window)
        {
            // The slab definition is looked up first and can be null; the overload it is passed to
            // receives it as is.
            return this.GetEntryDoorSlabGlassOffsetGroup(window, GetEntryDoorSlabDefinition(window));
        }
        /// <summary>Attempts to locate an EntryDoorSlabGlassOffsetGroup with the slabDefinition and the same called out door siding / swing types</summary>
        /// <param name="window">the ACT unit window object</param>
        /// <param name="slabDefinition">a specific EntryDoorSlabDefinition with which to find a corresponding EntryDoorSlabGlassOffsetGroup with a matching load type</param>
        /// <returns>Returns an EntryDoorSlabGlassOffsetGroup that corresponds to the Disigns pecified by the window</returns>
        public EntryDoorSlabGlassOffsetGroup GetEntryDoorSlabGlassOffsetGroup(object window, EntryDoorSlabDefinition slabDefinition)
        {
            return DataAccessStatic.GetEntryDoorSlabGlassOffsetGroup(
                new OnDemandConnection(pplusConn, false), 
                m_ProviderType,
                m_eCurrentSchemaVersion,
                (AWindow)window, 
                slabDefinition, 
                m_oCache, m_oCacheSettings);
        }
        
        /// <summary>Looks up the entry door slab group offset based on the entry door group, slab definition, and chosen Main Glass answer.</summary>
        /// <param name="entryDoorGroupId">The entry door group's id value. Pass <see cref="EntryDoorGroup.InvalidID"/> if not applicable.</param>
        /// <param name="slabDefinition">The resulting slab definition.</param>
        /// <param name="mainGlassAnswer">The chosen Main Glass answer.</param>
        public EntryDoorSlabGlassOffsetGroup GetEntryDoorSlabGlassOffsetGroup(int entryDoorGroupId, EntryDoorSlabDefinition slabDefinition, WeltaRia.Answer mainGlassAnswer)
        {
            return DataAccessStatic.GetEntryDoorSlabGlassOffsetGroup(
                new OnDemandConnection(pplusConn, false), 
                m_ProviderType,
                m_eCurrentSchemaVersion,
                entryDoorGroupId,
                slabDefinition, 
                mainGlassAnswer,
                m_oCache, m_oCacheSettings);
        }

        /// <summary>Gets the entry door group size type for the given group.</summary>
        /// <param name="groupId">The entry door group's id value. Pass <see cref="EntryDoorGroup.InvalidID"/> if not applicable.</param>
        public EntryDoorGroupSizeType GetEntryDoorGroupSizeType(int groupId)
        {
            return DataAccessStatic.GetEntryDoorGroupSizeType(
                new OnDemandConnection(pplusConn, false),
                m_ProviderType,
                m_eCurrentSchemaVersion,
                groupId,
                m_oCache, m_oCacheSettings);
        }

        /// <summary>
        /// Removes empty nodes from a previously loaded Nomenclature Product Search Tree
        /// </summary>
        /// <param name="tree">the loaded tree</param>
        /// <param name="skipIDs">a bunch of tree node IDs that are included in the tree and should not be pruned (e.g., nodes that define swing answers)</param>
        public bool PruneNomenclatureProductSearchTree(TreeNodeList tree, System.Collections.Generic.HashSet<int> skipIDs)
        {
            return DataAccessStatic.PruneNomenclatureProductSearchTree(pplusConn, m_ProviderType, tree, m_eCurrentSchemaVersion, skipIDs);
        }

        public System.Collections.Generic.List<AssessmentTQProduct> GetAssessmentNomenclatureProducts()
        {
            return DataAccessStatic.GetAssessmentNomenclatureProducts(pplusConn, m_eCurrentSchemaVersion);
        }

        /// <summary>Gets the list of products mapped to Touch Quote.</summary>
        public System.Collections.Generic.List<AssessmentTQProduct> GetTouchQuoteProducts()
        {
            return DataAccessStatic.GetTouchQuoteProducts(pplusConn, m_eCurrentSchemaVersion);
        }

        /// <summary>Gets the TQ ProductID for a given Nomenclature WSID.</summary>
        public int? GetTouchQuoteProductIdFromWSID(int wsid)
        {
            return DataAccessStatic.GetTouchQuoteProductIdFromWSID(pplusConn, wsid, m_eCurrentSchemaVersion);
        }

        public string GetImportMapping()
        {
            return DataAccessStatic.GetImportMapping(pplusConn, m_eCurrentSchemaVersion);
        }

        public System.Collections.Generic.HashSet<int> GetTouchQuoteProductWindowsetFiltering(int productID)
        {
            return DataAccessStatic.GetTouchQuoteProductWindowsetFiltering(pplusConn, m_eCurrentSchemaVersion, productID);
        }

        /// <summary>
        /// Gets product info from the TouchQuote* tables for a given product
        /// </summary>
        public AssessmentTQProduct GetTouchQuoteInfo(int productId)
        {
            return DataAccessStatic.GetTouchQuoteInfo(pplusConn, productId);
        }

        /// <summary>
        /// Gets product info from the TouchQuote* tables for a given product
        /// </summary>
        public AssessmentTQProduct GetAssessmentNomenclatureInfo(int NomenclatureID)
        {
            return DataAccessStatic.GetAssessmentNomenclatureInfo(NomenclatureID, pplusConn, m_eCurrentSchemaVersion);
        }

        /// <summary>
        /// Gets the list of all mapping rules across all nomenclature windowsets.
        /// This function is cached to be run only once per backend version.
        /// </summary>
        public NomenclatureMappingRuleList GetAllNomenclatureMappingRules(int versionID)
        {
            lock (m_oLocker)
            {
                // A different version ID reloads the rules and clears the per-answer grouping, so
                // that grouping is always rebuilt from the same rule list.
                if (versionID != m_iCachedMappingRuleVersionID)
                {
                    m_oCachedMappingRulesPerAnswer = null;
                    m_oCachedMappingRules = DataAccessStatic.GetAllNomenclatureMappingRules(pplusConn, false, m_ProviderType, versionID, m_eCurrentSchemaVersion);
                    m_iCachedMappingRuleVersionID = versionID;
                }
                return m_oCachedMappingRules;
            }
        }

        /// <summary>
        /// Gets the list of mapping rules per unique nomenclature answer.
        /// This function is cached to be run only once per backend version.
        /// </summary>
        public System.Collections.Generic.Dictionary<QAPair, NomenclatureMappingRuleList> GetAllNomenclatureMappingRulesPerNomenclatureAnswer(int versionID)
        {
            lock (m_oLocker)
            {
                // Rebuilds when the version changes or after the rule cache was reset. The lock
                // can be taken again on the same thread, so calling the rule loader inside it does
                // not deadlock.
                if (versionID != m_iCachedMappingRuleVersionID || m_oCachedMappingRulesPerAnswer == null)
                {
                    var lst = this.GetAllNomenclatureMappingRules(versionID);
                    var dic = new System.Collections.Generic.Dictionary<QAPair, NomenclatureMappingRuleList>();
                    foreach (var rule in lst)
                    {
                        NomenclatureMappingRuleList ruleList;
                        if (!dic.TryGetValue(rule.NomenclatureAnswer, out ruleList))
                        {
                            // Rules are grouped under their NomenclatureAnswer, and rules that
                            // share an answer go into one list in load order.
                            dic.Add(rule.NomenclatureAnswer, ruleList = new NomenclatureMappingRuleList());
                        }
                        ruleList.Add(rule);
                    }
                    m_oCachedMappingRulesPerAnswer = dic;
                }
                return m_oCachedMappingRulesPerAnswer;
            }
        }

        /// <summary>
        /// Executes the Nomenclature product search.  This function is NOT cached to quickly return search results per product changes
        /// </summary>
        public NomenclatureSearchResultList RunNomenclatureSearch(int versionID, QAPairList questionCriteria)
        {
            lock (m_oLocker)
            {
                int count;
                // The filtered window set cache is passed by ref, so the search can replace this
                // instance's cache; holding the lock keeps that swap away from other searches
                // running at the same time.
                var lst = DataAccessStatic.RunNomenclatureSearch(pplusConn, false,
                                                                 m_ProviderType,
                                                                 versionID,
                                                                 questionCriteria,
                                                                 false,
                                                                 out count,
                                                                 oClientInfo,
                                                                 oUser,
                                                                 m_eWebContext,
                                                                 CurrentSchemaVersion,
                                                                 ref m_FilteredWindowSetsCache,
                                                                 this.CentralizedProductFilterRules,
                                                                 m_bEnableTranslator,
                                                                 m_oTranslator,
                                                                 m_oCache, m_oCacheSettings);

                // Every result is stamped with this instance's current brand.
                foreach (var item in lst)
                {
                    item.BrandID = this.CurrentBrandID;
                }

                return lst;
            }
        }

        /// <summary>
        /// Executes the Nomenclature product search but returns a count rather than the window sets list.  This function is NOT cached to
        /// quickly return search results per product changes
        /// </summary>
        public int RunNomenclatureSearchCount(int versionID, QAPairList questionCriteria)
        {
            lock (m_oLocker)
            {
                int count;
                // The same search run in count-only mode; the list it returns is discarded and
                // only the count is kept.
                DataAccessStatic.RunNomenclatureSearch(pplusConn, false, m_ProviderType, versionID, questionCriteria, true, out count, oClientInfo, oUser, m_eWebContext, CurrentSchemaVersion, ref m_FilteredWindowSetsCache, this.CentralizedProductFilterRules, m_bEnableTranslator, m_oTranslator, m_oCache, m_oCacheSettings);
                return count;
            }
        }

        /// <summary>
        /// Returns the ID from NomenclatureVersion based on the supplied version.
        /// This function is cached to only be run once per backend version.
        /// </summary>
        public int GetNomenclatureVersionID(NomenclatureVersion nomenclatureVersion)
        {
            // A null version gives 0 and never touches the cache.
            if (nomenclatureVersion == null)
            {
                return 0;
            }

            lock (m_oLocker)
            {
                // Only one backend name is cached at a time. Asking for a different name replaces
                // it, so switching back and forth between names queries each time.
                if (m_oCachedNomenclatureVersionID == null || m_oCachedNomenclatureVersionID.Name != nomenclatureVersion.NomenclatureBackendName)
                {
                    m_oCachedNomenclatureVersionID = new NameID { Name = nomenclatureVersion.NomenclatureBackendName };
                    m_oCachedNomenclatureVersionID.ID = DataAccessStatic.GetNomenclatureVersionID(pplusConn, false, m_eCurrentSchemaVersion, nomenclatureVersion);
                }
                return m_oCachedNomenclatureVersionID.ID;
            }
        }

        /// <summary>
        /// Returns whether or not the nomenclature has a given WSID in its window set.
        /// </summary>
        public bool DoesNomenclatureVersionsToWindowSetsContainWSID(int versionID, int wsid)
        {
            lock (m_oLocker)
            {
                return DataAccessStatic.DoesNomenclatureVersionsToWindowSetsContainWSID(pplusConn, false, versionID, wsid);
            }
        }

        /// <summary>
        /// Returns the list of applicable Nomenclature version backend names.
        /// This function is cached to only be run once per wsid.
        /// </summary>
        public System.Collections.Generic.List<string> GetNomenclatureBackendNamesForWindowSet(int wsid)
        {
            lock (m_oLocker)
            {
                if (m_oWindowSetToNomenclatures == null)
                {
                    m_oWindowSetToNomenclatures = new Dictionary<int, System.Collections.Generic.List<string>>();
                }

                System.Collections.Generic.List<string> bns;
                // Each window set's result is kept after the first query, including whatever value
                // the lookup returns, so the lookup runs once per wsid.
                if (!m_oWindowSetToNomenclatures.TryGetValue(wsid, out bns))
                {
                    bns = DataAccessStatic.GetNomenclatureBackendNamesForWindowSet(pplusConn, false, wsid);
                    m_oWindowSetToNomenclatures.Add(wsid, bns);
                }
                return bns;
            }
        }

        /// <summary>
        /// Returns the most recently effective nomenclature version for all windowsets.
        /// This function is cached.
        /// </summary>
        public NomenclatureVersionList GetEffectiveNomenclatureVersions()
        {
            lock (m_oLocker)
            {
                // Loaded once with the effective date in force at the first call; later changes to
                // that date are not picked up by the cached list.
                if (m_oEffectiveNomenclatureVersions == null)
                {
                    m_oEffectiveNomenclatureVersions = DataAccessStatic.GetEffectiveNomenclatureVersions(pplusConn, false, m_eCurrentSchemaVersion, this.EffectiveOrCurrentDate, false);
                }
                return m_oEffectiveNomenclatureVersions;
            }
        }

        public NomenclatureVersion GetEffectiveNomenclatureVersion(int nomenclatureWSID)
        {
            lock (m_oLocker)
            {
                // Returns null when no effective version has this window set ID.
                return this.GetEffectiveNomenclatureVersions().Find(oItem => oItem.WindowSetID == nomenclatureWSID);
            }
        }

        /// <summary>
        /// Gets the list of invisible nodes which originate from a nomenclature tree.
        /// First dictionary key is the Nomenclature Tree Node ID and the second key is the list of answer group IDs for which the item should be visible.
        /// </summary>
        public System.Collections.Generic.Dictionary<int, NomenclatureTreeNodeAnswerGroups> GetTreeNodesToAnswerIDsForVersion(string backendName)
        {
            return DataAccessStatic.GetTreeNodesToAnswerIDsForVersion(backendName, pplusConn, m_ProviderType);
        }

    }

}
