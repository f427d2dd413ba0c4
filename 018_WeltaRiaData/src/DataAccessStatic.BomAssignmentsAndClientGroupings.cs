using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using WeltaRia.Data.Cache;
using FENMERO.ParadigmSqlRetry;
using System.Data.SqlClient;
using ZALDETIA.LocalDataAccess;
using ZALDETIA.CommonLibrary.TerminalServer;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.CentralizedProductFiltering;
using ZALDETIA.CommonLibrary.ProductGroups;

namespace WeltaRia.Data
{
    //Disable warning for call to obsolete methods
#pragma warning disable 612

    /// <summary>
    /// This class holds static methods 
    /// used by several data access classes
    /// that can be reused to avoid duplicating code.
    /// </summary>
    // Currently, DataAccessStatic functions
    // are very general and can support multiple
    // data access library calls.
    // When a decent amount of functions
    // that are more specific to one 
    // data access class are gathered,
    // they should be moved into separate static classes.
    internal static partial class DataAccessStatic
    {
        public static WeltaRia.BillOfMaterials.BomTemplateAssignments GetBomTemplateAssignments(IInternalDataAccess dataAccess, FENMERO.ParadigmSqlRetry.OnDemandConnection conn, List<int> bomTemplateIDs)
        {
            // An empty or null id list returns assignments built from all-null collections. The IN
            // clauses below would be invalid SQL with an empty list, and no cache entry is
            // created.
            if (bomTemplateIDs == null || bomTemplateIDs.Count == 0)
            {
                return new WeltaRia.BillOfMaterials.BomTemplateAssignments(null, null, null, null, null, null);
            }

            // Ids are ints, so joining them into the IN clause cannot carry quotes. The joined
            // text also forms the cache key, so [1,2] and [2,1] are cached separately.
            var joinedTemplateIds = string.Join(",", bomTemplateIDs);

            var cacheKey = "BomTemplateStructure" + DataAccessStatic.KeySeparator + joinedTemplateIds;
            return RunCachedLookup(
                    dataAccess.Cache,
                    dataAccess.CacheSettings,
                    DataAccessCacheTimeToLiveSettings.CacheTypes.BomTemplates,
                    key: cacheKey,
                    acquireData: () =>
                    {
                        var directComponents = new List<WeltaRia.BillOfMaterials.BomTemplateAssignment>();
                        var assemblyComponents = new Dictionary<int, List<WeltaRia.BillOfMaterials.BomTemplateAssignment>>();
                        var assemblyInstructions = new Dictionary<int, List<WeltaRia.BillOfMaterials.BomTemplateAssignment>>();
                        var assemblyParts = new Dictionary<int, List<WeltaRia.BillOfMaterials.BomTemplateAssignment>>();
                        var assemblyRoutingCodes = new Dictionary<int, List<WeltaRia.BillOfMaterials.BomTemplateAssignment>>();
                        var partInstructions = new Dictionary<int, Dictionary<int, List<WeltaRia.BillOfMaterials.BomTemplateAssignment>>>();
                        // dictionary of AssemblyID to dictionary of partID to list of Template Assignments


                        using (var cmd = conn.Connection.CreateCommand())
                        {
                            // Rows arrive in assembly order, and AddGroupedItem appends, so every
                            // list keeps that order. Changing the ORDER BY changes the order of
                            // components in the result.
                            cmd.CommandText = "SELECT l.sd2asm_ShortDescID, l.sd2asm_AssemblyID, l.sd2asm_ParentAssemblyID FROM BOM_ShortDescToAssembly l INNER JOIN BOM_Assemblies i ON i.asm_ID = l.sd2asm_AssemblyID WHERE l.sd2asm_ShortDescID IN (" + joinedTemplateIds + ") ORDER BY i.asm_AssemblyOrder ASC";
                            using (var dr = cmd.ExecuteReader())
                            {
                                while (dr.Read())
                                {
                                    var assignment = new WeltaRia.BillOfMaterials.BomTemplateAssignment(dr.GetInt32(0), dr.GetInt32(1));
                                    var parentAssemblyID = ReadNullableInt(dr, 2);

                                    // A null parent marks a top-level assembly. A non-null parent
                                    // groups the assembly under that parent's id.
                                    if (!parentAssemblyID.HasValue)
                                    {
                                        // top-level assembly
                                        directComponents.Add(assignment);
                                    }
                                    else
                                    {
                                        // sub-level-assembly
                                        AddGroupedItem(assemblyComponents, parentAssemblyID.Value, assignment);
                                    }
                                }
                            }

                            // Every query reuses the same command. Each reader is disposed before
                            // CommandText changes, because a connection can hold only one open
                            // reader here.
                            cmd.CommandText = "SELECT l.sd2ai_ShortDescID, l.sd2ai_InstructionID, l.sd2ai_AssemblyID FROM BOM_ShortDescToAssemblyInstruction l INNER JOIN BOM_Instructions i ON i.inst_ID = l.sd2ai_InstructionID WHERE l.sd2ai_ShortDescID IN (" + joinedTemplateIds + ") ORDER BY i.inst_InstructionOrder ASC";
                            using (var dr = cmd.ExecuteReader())
                            {
                                while (dr.Read())
                                {
                                    var assignment = new WeltaRia.BillOfMaterials.BomTemplateAssignment(dr.GetInt32(0), dr.GetInt32(1));
                                    var assemblyID = dr.GetInt32(2);
                                    AddGroupedItem(assemblyInstructions, assemblyID, assignment);
                                }
                            }

                            cmd.CommandText = "SELECT l.sd2ap_ShortDescID, l.sd2ap_PartID, l.sd2ap_AssemblyID FROM BOM_ShortDescToAssemblyPart l INNER JOIN BOM_Parts i ON i.prt_ID = l.sd2ap_PartID WHERE l.sd2ap_ShortDescID IN (" + joinedTemplateIds + ") ORDER BY i.prt_PartOrder ASC";
                            using (var dr = cmd.ExecuteReader())
                            {
                                while (dr.Read())
                                {
                                    var assignment = new WeltaRia.BillOfMaterials.BomTemplateAssignment(dr.GetInt32(0), dr.GetInt32(1));
                                    var assemblyID = dr.GetInt32(2);
                                    AddGroupedItem(assemblyParts, assemblyID, assignment);
                                }
                            }

                            cmd.CommandText = "SELECT l.sd2rc_ShortDescID, l.sd2rc_RoutingCodeID, l.sd2rc_AssemblyID FROM BOM_AssemblyToRoutingCode l INNER JOIN BOM_RoutingCodes i ON i.rc_ID = l.sd2rc_RoutingCodeID WHERE l.sd2rc_ShortDescID IN (" + joinedTemplateIds + ") ORDER BY i.rc_Order ASC";
                            using (var dr = cmd.ExecuteReader())
                            {
                                while (dr.Read())
                                {
                                    var assignment = new WeltaRia.BillOfMaterials.BomTemplateAssignment(dr.GetInt32(0), dr.GetInt32(1));
                                    var assemblyID = dr.GetInt32(2);
                                    AddGroupedItem(assemblyRoutingCodes, assemblyID, assignment);
                                }
                            }

                            // Part instructions are keyed twice, by assembly and then by part. For
                            // example, assembly 5, part 9 goes to partInstructions[5][9].
                            cmd.CommandText = "SELECT l.sd2pi_ShortDescID, l.sd2pi_InstructionID, l.sd2pi_AssemblyID, l.sd2pi_PartID FROM BOM_ShortDescToPartInstruction l INNER JOIN BOM_Instructions i ON i.inst_ID = l.sd2pi_InstructionID WHERE l.sd2pi_ShortDescID IN (" + joinedTemplateIds + ") ORDER BY i.inst_InstructionOrder ASC";
                            using (var dr = cmd.ExecuteReader())
                            {
                                while (dr.Read())
                                {
                                    var assignment = new WeltaRia.BillOfMaterials.BomTemplateAssignment(dr.GetInt32(0), dr.GetInt32(1));
                                    var assemblyID = dr.GetInt32(2);
                                    var partID = dr.GetInt32(3);
                                    Dictionary<int, List<WeltaRia.BillOfMaterials.BomTemplateAssignment>> parts;
                                    // The inner dictionary is created on first sight of an
                                    // assembly so that later rows for the same assembly share it.
                                    if (!partInstructions.TryGetValue(assemblyID, out parts))
                                    {
                                        parts = new Dictionary<int, List<WeltaRia.BillOfMaterials.BomTemplateAssignment>>();
                                        partInstructions.Add(assemblyID, parts);
                                    }

                                    AddGroupedItem(parts, partID, assignment);
                                }
                            }
                        }

                        return new WeltaRia.BillOfMaterials.BomTemplateAssignments(directComponents, assemblyComponents, assemblyInstructions, assemblyParts, assemblyRoutingCodes, partInstructions);
                    });
        }

        /// <summary>
        /// This creates the list for a key on first use and appends, so insertion order within each
        /// group follows the reader order.
        /// </summary>
        private static void AddGroupedItem<TGroupKey, TValue>(Dictionary<TGroupKey, List<TValue>> groups, TGroupKey groupKey, TValue value)
        {
            List<TValue> items;
            if (!groups.TryGetValue(groupKey, out items))
            {
                items = new List<TValue>();
                groups.Add(groupKey, items);
            }

            items.Add(value);
        }

        /// <summary>
        /// This returns null for DBNull. Convert.ToInt32 would throw on DBNull, and an actual null
        /// is not a valid int.
        /// </summary>
        private static int? ReadNullableInt(IDataReader reader, int fieldIndex)
        {
            if (!reader.IsDBNull(fieldIndex))
            {
                return Convert.ToInt32(reader[fieldIndex]);
            }

            return null;
        }

        private static bool? ReadNullableBoolean(IDataReader reader, int fieldIndex)
        {
            if (!reader.IsDBNull(fieldIndex))
            {
                return Convert.ToBoolean(reader[fieldIndex]);
            }

            return null;
        }

        private static string ReadNullableString(IDataReader reader, int fieldIndex)
        {
            if (!reader.IsDBNull(fieldIndex))
            {
                return Convert.ToString(reader[fieldIndex]);
            }
            return null;
        }
        internal static bool IsClientInPKClientGrouping(IDbConnection connection,
           DataProviderType? providerType,
            int groupID, ClientInfo client,
            DBSchemaVersions schemaVersion, FENMEROObjectCache cache, DataAccessCacheTimeToLiveSettings cacheSettings)
        {
            return GetClientGroupingIds(connection, providerType, client, schemaVersion, cache, cacheSettings).Contains(groupID);
        }

        internal static HashSet<int> GetClientGroupingIds(IDbConnection connection,
           DataProviderType? providerType,
            ClientInfo client, DBSchemaVersions schemaVersion, FENMEROObjectCache cache, DataAccessCacheTimeToLiveSettings cacheSettings)
        {
            // A null client returns an empty set without touching the cache or the database, so
            // IsClientInPKClientGrouping is then always false.
            if (client == null)
            {
                return new HashSet<int>();
            }

            return RunCachedLookup(
               cache,
               cacheSettings,
               DataAccessCacheTimeToLiveSettings.CacheTypes.PKClientGroupingIds,
               key: "PKClientGroupingIds" + KeySeparator + 
                    client.ClientID.ToString() + KeySeparator +
                    client.IntegrationID + KeySeparator +
                    client.IntegrationID2,
                    acquireData: () => GetClientGroupingIdsImplementation(connection, providerType, client, schemaVersion));
         
        }
         
        private static HashSet<int> GetClientGroupingIdsImplementation(IDbConnection connection,
            DataProviderType? providerType,
            ClientInfo client, DBSchemaVersions schemaVersion)
        {
            var clientGroupIds = new HashSet<int>();
            if (client != null)
            {
                using (IDbCommand cmd = connection.CreateCommand())
                {
                    // A client matches by ClientID, or by IntegrationID plus IntegrationID2. A
                    // null @IntegrationID2 also matches rows whose IntegrationID2 is null or
                    // empty, because "= NULL" never matches in SQL.
                    cmd.CommandText = "select PKClientGroupingID from PKClientGroupingsToClients where (ClientID = @ClientID or (IntegrationID = @IntegrationID and (IntegrationID2 = @IntegrationID2 or ((IntegrationID2 is null or IntegrationID2 = '') and @IntegrationID2 is null))))";
                    DBFactory.AddParameterGuid(cmd, "@ClientID", client.ClientID, providerType);
                    // Schema 57 and later uses unicode string parameters, earlier schemas use
                    // ANSI. Sending the wrong type can force conversions against the column type.
                    if (schemaVersion >= DBSchemaVersions.PKTransformations)
                    { //if 57 use unicode strings
                        DBFactory.AddParameterUnicodeString(cmd, "@IntegrationID", client.IntegrationID, 50, false);
                        DBFactory.AddParameterUnicodeString(cmd, "@IntegrationID2", client.IntegrationID2, 50, true);
                    }
                    else
                    {
                        DBFactory.AddParameterAnsiString(cmd, "@IntegrationID", client.IntegrationID, 50, false);
                        DBFactory.AddParameterAnsiString(cmd, "@IntegrationID2", client.IntegrationID2, 50, true);
                    }
                    using (IDataReader dataReader = cmd.ExecuteReader())
                    {
                        while (dataReader.Read())
                        {
                            clientGroupIds.Add(dataReader.GetInt32(0));
                        }
                    }

                    // Groupings are only matched when the client has any, which saves a full table
                    // read for most clients.
                    if (client.Groupings != null && client.Groupings.Count > 0)
                    {
                        //there are  not a lot of groupings, so it is faster to bring in all groupings for the db connection and
                        //figure out in app code.
                        cmd.CommandText = "select ClientGroupingID, IntegrationID, IntegrationID2, PKClientGroupingID from PKClientGroupingsToClientGroupings";
                        // Parameters are cleared before reusing the command because the second
                        // query has no placeholders.
                        cmd.Parameters.Clear();
                        using (IDataReader dataReader = cmd.ExecuteReader())
                        {
                            while (dataReader.Read())
                            {
                                var dtgroupingID = DBFactory.GetGUID(providerType, dataReader[0]);
                                var sIntegrationID = dataReader.IsDBNull(1) ? null : dataReader.GetString(1);
                                var sIntegrationID2 = dataReader.IsDBNull(2) ? null : dataReader.GetString(2);
                                if (client.Groupings.Contains(dtgroupingID, sIntegrationID, sIntegrationID2))
                                {
                                    clientGroupIds.Add(dataReader.GetInt32(3));
                                }
                            }
                        }
                    }
                }
            }
            return clientGroupIds;
        }
       

        /// <summary>
        /// Builds the product group key and filter-rule hash if needed.
        /// </summary>
        /// <param name="cpfRuleSets">The CPF rule sets.</param>
        /// <param name="oProductGroupKey">The product group key.</param>
        internal static void BuildProductFilterRulesHash(CentralizedProductFilterRuleSet cpfRuleSets, ref ProductGroupKey oProductGroupKey)
        {
            // The hash table is built only when empty, so repeated calls reuse it. This assumes
            // rule sets are not changed after the first build.
            if (cpfRuleSets.FilterRulesHash.Count == 0)
            {
                cpfRuleSets.BuildFilterRulesHashTable();
            }
            // The key is passed by ref so a new key created here replaces the caller's null.
            if (oProductGroupKey == null)
            {
                oProductGroupKey = new ProductGroupKey();
            }
        }

        internal static string GetLocalSqlToAccessDBFullPath(
    string sqlToAccessDbRelativePath,
    ParadigmPlusAppConfig appConfig, string rootlocalDbPath)

        {
            string localDbBase;

            var localPath = rootlocalDbPath;
            // All three conditions must hold: the shared folder option is on, the sql-to-access
            // flag is set, and the process runs in a terminal session. Otherwise the caller's root
            // path is used.
            if (appConfig.UseSharedAppFolderForTerminalServices
                && appConfig.SharedDatabasesForTerminalServices.HasFlag(SharedDatabasesForTerminalServices.SqlToAccess)
                && TerminalServer.IsTerminalSession())
            {
                localPath = TerminalServer.GetTrueBaseDirectory();
            }

            // The relative path is rewritten before the extension test below, so a path the helper
            // turns into a .db3 file is resolved against the terminal-server folder rather than
            // the root path.
            sqlToAccessDbRelativePath = SQLToAccessHelper.UpdateFileNameAndExtensionForSqlToAccessRelativePath(
                  sqlToAccessDbRelativePath, localPath);
            //when Not using shared app folder keep the system in normal behavior 
            //which is look for sql to access dbs only in app path ONLY if rootPath was NOT provided as  parameter 
            //Note : if connected to SQL db instead of local, passing rootPath is not needed and not used
            //root path is used when the local metadata cl is used in background thread that does not handle a "current" directory we can check.(in a webapp)  
            if (sqlToAccessDbRelativePath.EndsWith(".db3"))
            {
                localDbBase = localPath;
            }
            else
            {
                localDbBase = rootlocalDbPath;
            }

            return System.IO.Path.Combine(
                     localDbBase,
                      sqlToAccessDbRelativePath.Trim().TrimStart(new[] { '\\' }));
        }

        /// <summary>
        /// Gets the local SQL to Access dB connection. Updates the database path for sqlite connection as per the sql to access 
        /// supports only in AdoNet via access database, the custom light speed and adonet.net connection
        /// should have provider set as MSDASQL .
        /// In future SQLite is to be given preference over Access db
        /// Note it might not work for soo called SQLToAccess on RDS which is connected  only stored procedures without the datasource
        /// </summary>
        /// <param name="sqlToAccessDbRelativePath">The SQL to Access db relative path.</param>
        /// <param name="sqlToAccessPasswordAccessKey">The SQL to Access access pword key</param>
        internal static IDbConnection GetLocalSQLToAccessDBConnection(
            string sqlToAccessDbRelativePath,
            string sqlToAccessPasswordAccessKey,
      ParadigmPlusAppConfig appConfig, string rootlocalDbPath)
        {
            var dbFullPath = GetLocalSqlToAccessDBFullPath(sqlToAccessDbRelativePath, appConfig, rootlocalDbPath);
            // The file name may be part of the relative path, so split that off first
            var matchIndex = dbFullPath.LastIndexOf(sqlToAccessDbRelativePath);
            if (matchIndex < 0)
            {
                var segmentCount = sqlToAccessDbRelativePath.Trim().TrimStart(new[] { '\\' }).Split('\\').Length;
                matchIndex = dbFullPath.Length;
                for (var i = 0; i < segmentCount && matchIndex > 0; i++)
                {
                    matchIndex = dbFullPath.LastIndexOfAny(new[] { '\\', '/' }, matchIndex - 1);
                }
                matchIndex = Math.Max(0, matchIndex + 1);
            }
            // The path is split at the last occurrence of the adjusted relative path, so the
            // prefix becomes the base directory and the remainder the file part. When the
            // relative path is not found verbatim, for example after the Trim or TrimStart in
            // GetLocalSqlToAccessDBFullPath or a renamed file, the remainder is taken as the
            // same number of trailing path segments as the relative path has.
            var baseDirectory = dbFullPath.Substring(0, matchIndex);// Let's assume the app path cannot be a substring of the database path

            return SQLToAccessHelper.
                   GetSQLToAccessDBConnection(dbFullPath.Remove(0, matchIndex),
                                    rootlocalDbPath, baseDirectory, sqlToAccessPasswordAccessKey);
        }

        private static void LoadGrilleQuestionProductGroups(
            WeltaRia.QuestionList questions,
            int WID, int WSID, int GID,
            bool IsGrilleApp,
            bool bUseProductGroups,
            ZALDETIA.CommonLibrary.ProductGroups.ProductGroupKey oProductGroupKey,
            IInternalDataAccess DataAccess,
           ZALDETIA.CommonLibrary.ProductGroups.FilteringTypes GrilleFilterType)
        {
            //identify appropriate LinkedObjectsForProductGroupsFlags and LinkedObjectsForProductGroups
            //for related flags and objects based upon which app we're in (Grille or Dealer), and which
            //we'll need throughout this method.
            LinkedObjectsForProductGroupsFlags appGrillePatternFlags, appTemplateFlags, appWindowSetFlags, appCarModelFlags;
            LinkedObjectsForProductGroups appRuleKeyForAppGrillePattern,
                appRuleKeyForAppTemplate, appRuleKeyForGrilleWindowSet, appRuleKeyForGrilleCarModel;

            //Determine if grille app 
            if (IsGrilleApp)
            {
                appGrillePatternFlags = LinkedObjectsForProductGroupsFlags.WSIDtoWIDtoGAtoGAQuestion;
                appTemplateFlags = LinkedObjectsForProductGroupsFlags.GrilleAppQuestion;
                appWindowSetFlags = LinkedObjectsForProductGroupsFlags.WSIDtoWIDtoGAtoGAQuestiontoGAAnswer;
                appCarModelFlags = LinkedObjectsForProductGroupsFlags.GrilleAppAnswer;

                appRuleKeyForAppGrillePattern = LinkedObjectsForProductGroups.WSIDtoWIDtoGAtoGAQuestion;

                appRuleKeyForAppTemplate = LinkedObjectsForProductGroups.GrilleAppQuestion;

                appRuleKeyForGrilleWindowSet = LinkedObjectsForProductGroups.WSIDtoWIDtoGAtoGAQuestiontoGAAnswer;
                appRuleKeyForGrilleCarModel = LinkedObjectsForProductGroups.GrilleAppAnswer;
            }
            else//Dealer app
            {
                appGrillePatternFlags = LinkedObjectsForProductGroupsFlags.WSIDtoWIDtoGPtoGPQuestion;
                appTemplateFlags = LinkedObjectsForProductGroupsFlags.GrillePatternQuestion;
                appWindowSetFlags = LinkedObjectsForProductGroupsFlags.WSIDtoWIDtoGPtoGPQuestiontoGPAnswer;
                appCarModelFlags = LinkedObjectsForProductGroupsFlags.GrillePatternAnswer;

                appRuleKeyForAppGrillePattern = LinkedObjectsForProductGroups.WSIDtoWIDtoGPtoGPQuestion;

                appRuleKeyForAppTemplate = LinkedObjectsForProductGroups.GrillePatternQuestion;

                appRuleKeyForGrilleWindowSet = LinkedObjectsForProductGroups.WSIDtoWIDtoGPtoGPQuestiontoGPAnswer;
                appRuleKeyForGrilleCarModel = LinkedObjectsForProductGroups.GrillePatternAnswer;
            }


            //Use final bool vars everywhere below initialized here, in order to simplify, instead of
            //following the logic of each test in each of the following acts
            bool bFilterTypeRetrivalForcarModelAppGrillePatternCommonItemTypeQuestion =
                //The feature must be on.
                bUseProductGroups &&
                //At least one action must be assigned an item.
                LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(appCarModelFlags, DataAccess.UsedProductGroupObjectFilterTypes);

            bool bFilterTypeRetrivalForGAI =
                //The feature must be on.
                bUseProductGroups &&
                //At least one action must be assigned an item.
                LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(appGrillePatternFlags, DataAccess.UsedProductGroupObjectFilterTypes);
         
            bool bFilterTypeRetrivalForTID =
                //The feature must be on.
                bUseProductGroups &&
                //At least one action must be assigned an item.
                LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(appTemplateFlags, DataAccess.UsedProductGroupObjectFilterTypes);
            bool bFilterTypeRetrivalForWindowSetQuestions = bUseProductGroups &&
                LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(
                        appWindowSetFlags, DataAccess.UsedProductGroupObjectFilterTypes);

            CentralizedProductFilterRuleSet cpfRuleSet = DataAccess.CPFRs;
            bool bCPFApplyForTID =  //Is there a cpfRuleSet? And does it have an unborderedRule?
                cpfRuleSet != null && cpfRuleSet.Count > 0 &&
                LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.GrilleAppQuestion, cpfRuleSet.UsedFilterTypes);
            bool bCPFApplyForTIDAnswer =
                cpfRuleSet != null && cpfRuleSet.Count > 0 &&
                LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.GrilleAppQuestionToAnswer, cpfRuleSet.UsedFilterTypes);

            //Found in OrderOptions.LoadOptions.
            if (bCPFApplyForTID || bCPFApplyForTIDAnswer)
            {
                BuildProductFilterRulesHash(cpfRuleSet,ref oProductGroupKey);
            }

           


            // The key object is reused and overwritten with SetData for each lookup, so each
            // result must be read before the next SetData.
            foreach (Question OneQuestion in questions)
            {
                FilteringTypes ftResult = FilteringTypes.NotFiltered;
                // ActiveProductGroup is reset first so a value from an earlier load does not
                // survive when no lookup runs.
                OneQuestion.ActiveProductGroup = null;
                if (bFilterTypeRetrivalForGAI)
                {
                    oProductGroupKey.SetData(appRuleKeyForAppGrillePattern, WSID, WID, GID, OneQuestion.QuestionID);
                  
                    ftResult = GetObjectFilterType(DataAccess, oProductGroupKey, OneQuestion);
                }
                //Arguably this is out of order, as the combination level would have it
                //come first; however, it has been placed here in order to compliment
                //the ordering in the while loop that follows below (which deals with
                //the actions related to this question), in order for efficiency to
                //not require another SelectAllQuestionCommonItems call, per the
                //assumption the PG group contains both the item-level associations and
                //the combination level ones that liken the items on the combination level.
                if (bFilterTypeRetrivalForTID && ftResult == ZALDETIA.CommonLibrary.ProductGroups.FilteringTypes.NotFiltered)
                {
                    oProductGroupKey.SetData(appRuleKeyForAppTemplate, OneQuestion.QuestionID);
                    ftResult = GetObjectFilterType(DataAccess, oProductGroupKey, OneQuestion);
                }
                // In the grille app, a CPF rule replaces any earlier result whenever the grille
                // filter type is NotFiltered or ShowedByCentralizedProductRules, even if a product group matched.
                if (IsGrilleApp && (GrilleFilterType == FilteringTypes.NotFiltered || GrilleFilterType == FilteringTypes.ShowedByCentralizedProductRules) && bCPFApplyForTID)
                {
                    oProductGroupKey.SetData(LinkedObjectsForProductGroups.GrilleAppQuestion,new Guid?( OneQuestion.QuestionID), null, null, null);
                    ftResult = cpfRuleSet.DetermineObjectRuleFilterType(oProductGroupKey);
                }

                //Find out which answers must be loaded.

                OneQuestion.FilterType = ftResult;
                foreach (Answer OneAnswer in (IEnumerable)OneQuestion.Answers)
                {
                    // Each answer starts from NotFiltered, so results never carry over from the question
                    // or from a previous answer.
                    ftResult = FilteringTypes.NotFiltered;
                    OneAnswer.ActiveProductGroup = null;
                    if (bFilterTypeRetrivalForWindowSetQuestions)
                    {
                        oProductGroupKey.SetData(appRuleKeyForGrilleWindowSet, WSID, WID, GID, OneQuestion.QuestionID, OneAnswer.ID);
                        ftResult = GetObjectFilterType(DataAccess, oProductGroupKey, OneAnswer);
                    }
                    // The car-model lookup is only a fallback for answers the window-set lookup
                    // left at NotFiltered.
                    if (bFilterTypeRetrivalForcarModelAppGrillePatternCommonItemTypeQuestion && ftResult == FilteringTypes.NotFiltered)
                    {
                        oProductGroupKey.SetData(appRuleKeyForGrilleCarModel, OneAnswer.ID);
                        ftResult = GetObjectFilterType(DataAccess, oProductGroupKey, OneAnswer);
                    }
                    if (IsGrilleApp && (OneQuestion.FilterType == FilteringTypes.NotFiltered || OneQuestion.FilterType == FilteringTypes.ShowedByCentralizedProductRules)
                        && bCPFApplyForTIDAnswer)
                    {
                        oProductGroupKey.SetData(LinkedObjectsForProductGroups.GrilleAppQuestionToAnswer, new Guid?(OneQuestion.QuestionID), new Guid?(OneAnswer.ID), null, null);
                        ftResult = cpfRuleSet.DetermineObjectRuleFilterType(oProductGroupKey);
                    }

                    //Send results to answer.
                    OneAnswer.FilterType = ftResult;
                }
            }
        }

        internal static FilteringTypes GetObjectFilterType(IInternalDataAccess dataAccess, ProductGroupKey productGroupKey, ProductGroupInterface filterObject)
        {
            return dataAccess.ProductGroupHelper.GetObjectFilterType(
                    dataAccess.ProductGroups,
                    productGroupKey,
                    dataAccess.ClientID,
                    dataAccess.BusinessSegmentCode,
                    filterObject);
        }

        /// <summary>
        /// The loop walks backwards so RemoveAt does not shift nodes that have not yet been
        /// visited.
        /// </summary>
        internal static void TrimTreeNodesWithoutWindowSetNodes(IList Tree)
        {
            //Goes through the tree, visits each node recursively, and removes any nodes that do not contain any window set nodes
            for (int i = Tree.Count - 1; i > -1; i--)
            {
                TreeNode node = (TreeNode)Tree[i];
                // Window-set nodes are always kept. Every other node is cast to NormalTreeNode, so
                // any other non-window-set type will throw here.
                if (node.NodeType != TreeNodeType.Windowset)
                {
                    NormalTreeNode normalNode = (NormalTreeNode)node; //normal node is of type NormalTreeNode
                    if (normalNode.Children != null)
                    {
                        TrimTreeNodesWithoutWindowSetNodes(normalNode.Children);  //if has children, TrimTreeNodesWithOutWindowSetNodes
                    }
                    // Children are trimmed first, so a branch whose only descendants were removed
                    // is removed itself.
                    if (normalNode.Children == null || normalNode.Children.Count == 0)
                    {
                        Tree.RemoveAt(i);  //if no normal nodes remain, remove this node
                    }
                }
            }
        }

        /// <summary>
        /// Creates the grille app from the data reader.
        /// </summary>
        /// <param name="GAI">The gai.</param>
        /// <param name="DataReader">The data reader.</param>
        /// <param name="UseGenericGrilleAppObject">If set to <c>true</c>, use the generic grille app object.</param>
        /// <param name="DataAccess">The data access.</param>
        /// <param name="readHoverText"> Dependant on if we need the HoverText to be populated</param>
        /// <returns></returns>
        private static AGrilleApp CreateGrilleAppFromDataReader(int GAI, IDataReader DataReader, bool UseGenericGrilleAppObject, IInternalDataAccess DataAccess, bool readHoverText)
        {
            object o;
            string sMoniker = DataReader["Moniker"].ToString();
            AGrilleApp grilleApp = GetGrilleAppClass(GAI, sMoniker, UseGenericGrilleAppObject, DataAccess);
            grilleApp.BarThickness = (float)Convert.ToDecimal(DataReader["BarThickness"]);
            grilleApp.ExteriorOffset = (float)Convert.ToDecimal(DataReader["ExteriorOffset"]);
            grilleApp.InteriorOffset = (float)Convert.ToDecimal(DataReader["InteriorOffset"]);
            grilleApp.InternalOffset = (float)Convert.ToDecimal(DataReader["InternalOffset"]);
            grilleApp.LightSpeedOffsetHead = (float)Convert.ToDecimal(DataReader["LightSpeedOffsetHead"]);
            grilleApp.LightSpeedOffsetSide = (float)Convert.ToDecimal(DataReader["LightSpeedOffsetSide"]);
            grilleApp.MinDistance = (float)Convert.ToDecimal(DataReader["MinDistance"]);
            grilleApp.TDL = Convert.ToBoolean(DataReader["TDL"]);
            grilleApp.Order = Convert.ToInt32(DataReader["GrilleAppOrder"]);
            // Translation lookups use GAI as the record key and the column name as the field, so
            // the key, table and field must match the translation store.
            grilleApp.DisplayName = Translate(DataReader["DisplayName"].ToString(), TranslationTables.GrilleApp, grilleApp.GAI.ToString(), "DisplayName", DataAccess.EnableTranslator, DataAccess.Translator);
            // The help columns exist only from HelpImages (10), where the queries select them; reading
            // them from an older schema would throw on the missing column.
            if (DataAccess.CurrentSchemaVersion >= DBSchemaVersions.HelpImages)
            {
                o = DataReader["HelpImage"];
                if (o != DBNull.Value)
                {
                    grilleApp.HelpImage = o.ToString().Trim();
                }
                o = DataReader["HelpDescription"];
                if (o != DBNull.Value)
                {
                    grilleApp.HelpDescription = Translate(o.ToString(), TranslationTables.GrilleApp, GAI.ToString(), "HelpDescription", DataAccess.EnableTranslator, DataAccess.Translator).Trim();
                }
            }

            // HoverText is read only when requested and the schema is 88 or later (where the query
            // selects it), otherwise it keeps its default.
            if (readHoverText && DataAccess.CurrentSchemaVersion >= DBSchemaVersions.GrilleAppTypeAndGrillePatternAnswerHover)
            {
                grilleApp.HoverText = Translate(DataReader["HoverText"].ToString(), TranslationTables.GrilleAppAnswerHoverData, GAI.ToString(), "Text", DataAccess.EnableTranslator, DataAccess.Translator).Trim();
            }
            return grilleApp;
        }

        /// <summary>
        /// Creates the grille pattern from the data reader.
        /// </summary>
        /// <param name="GPI">The gpi.</param>
        /// <param name="DataReader">The data reader.</param>
        /// <param name="UseGenericGrillePatternObject">If set to <c>true</c> [use generic grille pattern object].</param>
        /// <param name="DataAccess">The data access.</param>
        /// <returns></returns>
        private static AGrillePattern CreateGrillePatternFromDataReader(int GPI, IDataReader DataReader, bool UseGenericGrillePatternObject, IInternalDataAccess DataAccess)
        {
            object o;
            string sMoniker = DataReader["Moniker"].ToString();
            AGrillePattern grillePattern = GetGrillePatternClass(GPI, sMoniker, UseGenericGrillePatternObject, DataAccess);
            grillePattern.DisplayName = Translate(DataReader["DisplayName"].ToString(), TranslationTables.GrillePattern, grillePattern.GPI.ToString(), "DisplayName", DataAccess.EnableTranslator, DataAccess.Translator);
            grillePattern.Order = Convert.ToInt32(DataReader["GrillePatternOrder"]);
            // BackendName, IsStandardPattern and ParentGrillePatternID are read only from schema
            // 63. Null columns leave the defaults unchanged.
            if (DataAccess.CurrentSchemaVersion >= DBSchemaVersions.GrilleStandardization)
            {
                o = DataReader["BackendName"];
                if (o != DBNull.Value)
                {
                    grillePattern.BackendName = o.ToString().Trim();
                }
                o = DataReader["IsStandardPattern"];
                if (o != DBNull.Value)
                {
                    grillePattern.IsStandardGrillePattern = Convert.ToBoolean(o);
                }
                o = DataReader["ParentGrillePatternID"];
                if (o != DBNull.Value)
                {
                    grillePattern.ParentGrillePatternID = Convert.ToInt32(o);
                }
            }
            if (DataAccess.CurrentSchemaVersion >= DBSchemaVersions.HelpImages)
            {
                o = DataReader["HelpImage"];
                if (o != DBNull.Value)
                {
                    grillePattern.HelpImage = o.ToString().Trim();
                }
                o = DataReader["HelpDescription"];
                if (o != DBNull.Value)
                {
                    grillePattern.HelpDescription = Translate(o.ToString(), TranslationTables.GrillePattern, GPI.ToString(), "HelpDescription", DataAccess.EnableTranslator, DataAccess.Translator).Trim();
                }
            }
            return grillePattern;
        }
    } //end class DataAccessStatic

    //Reenable warning for call to obsolete methods
#pragma warning restore 612
} //end namespace
