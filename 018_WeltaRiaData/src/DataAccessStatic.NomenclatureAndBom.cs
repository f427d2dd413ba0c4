/*
 * Reads nomenclature data and bill-of-materials reference tables from the database into in-memory
 * objects. The nomenclature methods build their SQL per call, checking the schema version first,
 * and rebuild grouped structures from rows that the query sorts so that rows with the same key
 * arrive together. The two mapping methods first resolve the version through
 * GetNomenclatureVersionForBackendName and then query by that version's backend name. Each BOM
 * method passes its query to RunCachedLookup as a delegate, along with the cache, the cache
 * settings, a cache type and a string key. It then copies the returned collection into a new one
 * before handing it to the caller.
 */
using ZALDETIA.LocalDataAccess;
using System;
using System.Collections.Generic;
using System.Data;
using Diag = System.Diagnostics;
using System.Globalization;
using System.Text;
using ZALDETIA.CommonLibrary;
using WeltaRia.BillOfMaterials;
using System.Data.SQLite;
using System.Linq;
using System.Runtime.Caching;

namespace WeltaRia.Data
{
    /// <summary>
    /// Contains static methods relating to DataAccess that are too large to fit in the existing DataAccess partial class files.
    /// </summary>
    /// <remarks>
    /// 
    /// If the DataAccess.*.cs files need to be reorganized, consider moving static methods here before adding new files.
    /// Also, consider whether a new class file is better than adding methods to an existing *.cs file.
    /// 
    /// If a DataAccess.*.cs file is split or reduced, consider moving the methods here, so they are easier to find.
    /// 
    /// </remarks>
    internal partial class DataAccessStatic
    {
        /// <summary>
        /// Gets the nomenclatures and versions that are effective on a particular date
        /// </summary>
        /// <param name="connection"></param>
        /// <param name="remote"></param>
        /// <param name="schemaVersion"></param>
        /// <param name="effectiveDate"></param>
        /// <param name="matchingNomenclatureEffectiveFrom">If true a nomenclature edition that begins on the ruledate is returned. Otherwise the previous edition is returned</param>
        /// <returns></returns>
        internal static NomenclatureVersionList GetEffectiveNomenclatureVersions(IDbConnection connection,
            bool remote, DBSchemaVersions schemaVersion, DateTime effectiveDate, bool matchingNomenclatureEffectiveFrom)
        {
            // One NomenclatureVersion is added per row, so a nomenclature with no version before
            // the date is simply absent from the list rather than present with empty fields.
            NomenclatureVersionList retVal = new NomenclatureVersionList();
            using (IDbCommand q = connection.CreateCommand())
            {
                // If the dates do not match (and this isn't an initial edition of the nomenclature) we must return the edition of the nomenclature current before the rule date.  We are doing a '<' comparison 
                // however on dates that have a hh:mm:ss value that is non-zero e.g. 2008-01-01 04:25:15 is later than 2008-01-01 00:00:00.  To deal with this we would have to typically call DateTime.AddMilliseconds
                // on the effective date with some arbitrary value. Taking the date alone is cleaner and using millisecond values doesn't otherwise give any improved accuracy - we are dealing with simulated database time abstraction;
                // the nomenclature files are decoded down to a day period anyway.
                if (!matchingNomenclatureEffectiveFrom)
                {
                    // With the strict '<' comparison below, dropping the time of day makes an
                    // edition that starts on the rule date itself count as not yet in force.
                    // For example, a rule date of 2008-01-01 04:25:15 becomes 2008-01-01, so the
                    // edition before one effective from 2008-01-01 00:00:00 is picked.
                    effectiveDate = effectiveDate.Date;
                }
                // The parameter is bound before the SQL text exists; only its name has to match
                // the @EffDt placeholder used in the subquery below.
                DBFactory.AddParameterDate(q, "@EffDt", effectiveDate);
                // The ordinal of every column appended here is fixed by the order of the Append
                // calls, and the reader below depends on it: columns 0 to 6 are always present,
                // while the role and root node columns are appended only when the schema checks
                // allow.
                StringBuilder tsql = new StringBuilder(527);
                tsql.Append("select nv.BackendName, nv.DisplayName, ws.WindowSetID, ws.DISPNAME, n.ID, n.BackendName, nv.EffectiveFrom");
                // NomenclatureRole is selected only when HasNomenclatureRole approves the schema
                // version, and the reader checks the same condition before reading column 7.
                if (HasNomenclatureRole(schemaVersion))
                {
                    tsql.Append(", n.NomenclatureRole");
                }
                if (schemaVersion >= DBSchemaVersions.Nomenclature)
                {
                    tsql.Append(", n.RootNodeID ");
                }
                tsql.AppendLine();
                // The first join is wrapped in parentheses so that the left join to WindowSets is
                // applied to the result of the inner join.
                tsql.Append("from (Nomenclatures n").AppendLine();
                tsql.Append("inner join NomenclatureVersions nv").AppendLine();
                tsql.AppendLine("on n.ID = nv.NomenclatureID)");
                // This is a left join, so a nomenclature without a window set still returns a row,
                // with WindowSetID and DISPNAME as null.
                tsql.Append("left join WindowSets ws").AppendLine();
                tsql.AppendLine("on n.WindowSetID = ws.WindowSetID");
                // The correlated subquery picks, for each nomenclature, the latest EffectiveFrom
                // before the cut-off. For example, with editions from 2007-06-01 and 2008-01-01
                // and a rule date of 2008-01-01, the '<=' branch returns the 2008 edition and the
                // '<' branch returns the 2007 edition. When no edition qualifies, max() yields
                // null and the equality matches nothing.
                tsql.AppendLine("where nv.EffectiveFrom = (");
                tsql.AppendLine("  select max(nv2.EffectiveFrom)");
                tsql.Append("  from NomenclatureVersions nv2").AppendLine();
                tsql.AppendLine("  where nv2.NomenclatureID = nv.NomenclatureID");
                if (matchingNomenclatureEffectiveFrom)
                {
                    tsql.AppendLine("  and nv2.EffectiveFrom <= @EffDt");
                }
                else
                {
                    tsql.AppendLine("  and nv2.EffectiveFrom < @EffDt");
                }
                tsql.AppendLine(")");
                q.CommandText = tsql.ToString();
                using (IDataReader dr = q.ExecuteReader())
                {
                    while (dr.Read())
                    {
                        NomenclatureVersion nv = new NomenclatureVersion();
                        nv.VersionBackendName = dr.GetString(0);
                        nv.VersionDisplayName = dr.GetString(1);
                        // The window set columns come from the left join, so they are checked for
                        // null before being read.
                        if (!dr.IsDBNull(2))
                        {
                            nv.WindowSetID = Convert.ToInt32(dr[2]);
                        }
                        if (!dr.IsDBNull(3))
                        {
                            nv.WindowSetDisplayName = dr.GetString(3);
                        }
                        nv.NomenclatureID = Convert.ToInt32(dr[4]);
                        nv.NomenclatureBackendName = dr.GetString(5);
                        nv.EffectiveFrom = Convert.ToDateTime(dr[6]);
                        // Column 7 is read only under the same HasNomenclatureRole test that added
                        // it to the select list.
                        if (HasNomenclatureRole(schemaVersion) && !dr.IsDBNull(7))
                        {
                            nv.Role = (NomenclatureRoles)Convert.ToInt32(dr[7]);
                        }
                        if (schemaVersion >= DBSchemaVersions.Nomenclature && !dr.IsDBNull(8))
                        {
                            nv.RootNodeID = Convert.ToInt32(dr[8]);
                        }
                        retVal.Add(nv);
                    }
                }
            }
            return retVal;
        }

        /// <summary>
        /// Pull the TreeID and AnswerID relations from the DB.
        /// </summary>
        /// <param name="backendName">BackendName of the Nomenclature Version. This is user friendly display name.
        /// Should be unique.</param>
        /// <param name="connection">IDbConnection to Paradigm database.</param>
        /// <param name="providerType">The Guid type used to parse Answer Id strings.</param>
        /// <returns></returns>
        internal static Dictionary<int, NomenclatureTreeNodeAnswerGroups> GetTreeNodesToAnswerIDsForVersion(
            string backendName, IDbConnection connection, Nullable<DataProviderType> providerType)
        {
            // Maps each tree node ID to its answer groups, with one inner list of answer IDs for
            // each question under that node.
            Dictionary<int, NomenclatureTreeNodeAnswerGroups> treeNodesToAnswerID = new Dictionary<int, NomenclatureTreeNodeAnswerGroups>();
            using (IDbCommand command = connection.CreateCommand())
            {
                // The ORDER BY on TreeNodeID and QuestionID is what the loop below relies on. Rows
                // for one node, and for one question within it, must be adjacent, or
                // Dictionary.Add would meet the same node ID twice and throw. The NQTA.VersionID
                // condition keeps question links from other versions out of the result.
                string commandText = "SELECT NTNTA.TreeNodeID, " + "NQTA.QuestionID, NTNTA.AnswerID " + "FROM ((NomenclatureTreeNodesToAnswers NTNTA " + "INNER JOIN NomenclatureVersions NV ON NV.ID = NTNTA.VersionID) " + "INNER JOIN Nomenclatures N ON N.ID = NV.NomenclatureID) " + "INNER JOIN NomenclatureQuestionsToAnswers NQTA ON NQTA.AnswerID = NTNTA.AnswerID " + "WHERE NV.BackendName = @BackendName AND NQTA.VersionID = NV.ID " + "ORDER BY NTNTA.TreeNodeID, NQTA.QuestionID";
                command.CommandText = commandText;
                IDbDataParameter param1 = command.CreateParameter();
                param1.ParameterName = "@BackendName";
                param1.DbType = DbType.String;
                param1.Value = backendName;
                command.Parameters.Add(param1);
                using (IDataReader dataReader = command.ExecuteReader())
                {
                    // -1 acts as the "no node yet" marker, so the first row always opens a new
                    // group.
                    int lastTreeNodeID = -1;
                    Guid lastQuestionID = Guid.Empty;
                    NomenclatureTreeNodeAnswerGroups answerGroups = null;
                    NomenclatureTreeNodeAnswers answerList = null;
                    while (dataReader.Read())
                    {
                        int treeNodeID = Convert.ToInt32(dataReader["TreeNodeID"]);
                        // Example: rows (5,Q1,A1), (5,Q1,A2), (5,Q2,A3), (7,Q1,A4) produce 5 →
                        // [[A1,A2],[A3]] and 7 → [[A4]].
                        if (lastTreeNodeID != treeNodeID)
                        {
                            lastTreeNodeID = treeNodeID;
                            //Add new trees and node
                            answerGroups = new NomenclatureTreeNodeAnswerGroups();
                            treeNodesToAnswerID.Add(lastTreeNodeID, answerGroups);
                            // The last question is reset at each new node, so the same question ID
                            // under the next node still starts a fresh answer list.
                            lastQuestionID = Guid.Empty;
                        }
                        // Question and answer IDs go through DBFactory.GetGUID with the provider
                        // type, because the stored form of a GUID differs between providers.
                        Guid questionID = DBFactory.GetGUID(providerType, dataReader["QuestionID"]);
                        if (questionID != lastQuestionID)
                        {
                            lastQuestionID = questionID;
                            answerList = new NomenclatureTreeNodeAnswers();
                            answerGroups.Add(answerList);
                        }
                        Guid answerID = DBFactory.GetGUID(providerType, dataReader["AnswerID"]);
                        answerList.Add(answerID);
                    }
                }
            }
            return treeNodesToAnswerID;
        }

        /// <summary>
        /// Returns TRUE if the nomenclature version specified contains at least one nomenclature answer which has been mapped to a window set.
        /// </summary>
        /// <param name="nomenclatureVersion"></param>
        /// <param name="connection"></param>
        /// <param name="schemaVersion"></param>
        /// <param name="remote"></param>
        /// <returns></returns>
        internal static bool BrandContainsMappingToNomenclatureVersion(NomenclatureVersion nomenclatureVersion, IDbConnection connection, DBSchemaVersions schemaVersion, bool remote)
        {
            // v8.9 is the schema version where mapping of nomenclature answers to window set was introduced.
            if (schemaVersion < DBSchemaVersions.Nomenclature)
            {
                // It means the database is old and doesn't store answer to window set information.
                return false;
            }

            // The caller's version is resolved to a database row first, and the query below uses
            // the backend name from that row rather than from the argument.
            NomenclatureVersion nomenclatureVersion_ = GetNomenclatureVersionForBackendName(connection, remote, schemaVersion, nomenclatureVersion);
            if (nomenclatureVersion_ == null)
            {
                // Couldn't fetch effective nomenclature.
                return false;
            }

            using (IDbCommand command = connection.CreateCommand())
            {
                // The joins match the mapping query in
                // GetGuidedProductSelectionMappingsForVersion. Only window sets whose series
                // template has Type = 1 and an entry in SeriesToSeriesFamily are counted. {0} and
                // {1} are the slots for the row limit.
                string commandText =
                    @"SELECT {0} NATWS.NomenclatureAnswerID, NATWS.WindowSetID, WS.TreeID, STSF.SeriesFamilyID " +
                    @"FROM (((NomenclatureAnswersToWindowSets  NATWS " +
                    @"INNER JOIN NomenclatureVersions NV ON NV.ID = NATWS.VersionID) " +
                    @"INNER JOIN WindowSets WS ON WS.WindowSetID = NATWS.WindowSetID) " +
                    @"INNER JOIN Templates T ON WS.SeriesID = T.ID) " +
                    @"INNER JOIN SeriesToSeriesFamily STSF ON T.ID = STSF.SeriesID WHERE T.Type = 1 " +
                    @"AND NV.BackendName = @BackendName {1}";

                // Limiting to one row uses different syntax per engine: SQLite takes LIMIT 1 after
                // the WHERE clause, while the other provider takes TOP 1 right after SELECT. The
                // unused slot is filled with an empty string.
                if (connection is SQLiteConnection)
                {
                    command.CommandText = string.Format(commandText, string.Empty, @"LIMIT 1");
                }
                else
                {
                    command.CommandText = string.Format(commandText, @"TOP 1", string.Empty);
                }

                IDbDataParameter param1 = command.CreateParameter();
                param1.ParameterName = "@BackendName";
                param1.DbType = System.Data.DbType.String;
                param1.Value = nomenclatureVersion_.VersionBackendName;
                command.Parameters.Add(param1);

                using (IDataReader dataReader = command.ExecuteReader())
                {
                    // Read() returns true only when at least one mapping row exists, and that is
                    // the method's result.
                    return dataReader.Read();
                }
            }
        }


        /// <summary>
        /// Pull the mapping from answers to window sets from database
        /// </summary>
        /// <param name="nomenclatureVersion"></param>
        /// <param name="connection"></param>
        /// <param name="providerType"></param>
        /// <param name="schemaVersion"></param>
        /// <returns></returns>
        internal static List<GpsWindowSetMapping> GetGuidedProductSelectionMappingsForVersion(NomenclatureVersion nomenclatureVersion, IDbConnection connection, Nullable<DataProviderType> providerType, DBSchemaVersions schemaVersion)
        {
            // An empty list is returned, not null, when the schema is too old or the version
            // cannot be resolved, so callers can iterate it without checks.
            List<GpsWindowSetMapping> mappings = new List<GpsWindowSetMapping>();

            if (schemaVersion < DBSchemaVersions.Nomenclature)
            {
                // We shouldn't pull this data if the database is old (this data is introduced in v8.9)
                return mappings;
            }

            // A null provider type is treated as a remote connection; any provider value means
            // local.
            bool remote = providerType.HasValue ? false : true;

            NomenclatureVersion nomenclatureVersion_ = GetNomenclatureVersionForBackendName(connection, remote, schemaVersion, nomenclatureVersion);
            if (nomenclatureVersion_ == null)
            {
                // Couldn't fetch effective nomenclature.
                return mappings;
            }

            using (IDbCommand command = connection.CreateCommand())
            {
                // The joins and filters match BrandContainsMappingToNomenclatureVersion. Ordering
                // by WindowSetID keeps all answer rows of a window set together, which the
                // grouping loop depends on.
                command.CommandText = "SELECT NATWS.NomenclatureAnswerID, NATWS.WindowSetID, WS.TreeID, STSF.SeriesFamilyID " +
                             "FROM (((NomenclatureAnswersToWindowSets  NATWS " +
                             "INNER JOIN NomenclatureVersions NV ON NV.ID = NATWS.VersionID) " +
                            "INNER JOIN WindowSets WS ON WS.WindowSetID = NATWS.WindowSetID) " +
                            "INNER JOIN Templates T ON WS.SeriesID = T.ID) " +
                            "INNER JOIN SeriesToSeriesFamily STSF ON T.ID = STSF.SeriesID WHERE T.Type = 1 " +
                            "AND NV.BackendName = @BackendName ORDER BY NATWS.WindowSetID";

                // Add parameter and bind value.
                IDbDataParameter param1 = command.CreateParameter();
                param1.ParameterName = "@BackendName";
                param1.DbType = System.Data.DbType.String;
                param1.Value = nomenclatureVersion_.VersionBackendName;
                command.Parameters.Add(param1);

                using (IDataReader dataReader = command.ExecuteReader())
                {
                    // int.MinValue is used as the "no window set yet" marker, so the first row
                    // always starts a mapping.
                    int lastWindowSetID = int.MinValue;
                    GpsWindowSetMapping gpsWindowSetMap = null;
                    while (dataReader.Read())
                    {
                        int winID = Convert.ToInt32(dataReader["WindowSetID"]);
                        // A new mapping starts whenever the window set ID changes. TreeID and
                        // SeriesFamilyID are taken from the first row of each group, and later
                        // rows only add answer IDs.
                        if (lastWindowSetID != winID)
                        {
                            lastWindowSetID = winID;
                            gpsWindowSetMap = new GpsWindowSetMapping();
                            gpsWindowSetMap.WindowSetID = winID;
                            gpsWindowSetMap.BrandProductTreeNodeID = Convert.ToInt32(dataReader["TreeID"]);
                            gpsWindowSetMap.SeriesFamilyID = Convert.ToInt32(dataReader["SeriesFamilyID"]);

                            // AnswerIDs is a HashSet, so an answer that appears on several rows of
                            // one window set is stored once.
                            gpsWindowSetMap.AnswerIDs = new HashSet<Guid>();
                            mappings.Add(gpsWindowSetMap);
                        }

                        gpsWindowSetMap.AnswerIDs.Add(DBFactory.GetGUID(providerType, dataReader["NomenclatureAnswerID"]));
                    }
                }
            }
            return mappings;
        }

        /// <summary>
        /// Databases below the BomTemplateIDs schema version get an empty list without the cache or
        /// the connection being used.
        /// </summary>
        public static IReadOnlyList<BomTemplate> GetBomTemplates(IInternalDataAccess dataAccess, FENMERO.ParadigmSqlRetry.OnDemandConnection conn)
        {
            if (dataAccess.CurrentSchemaVersion < DBSchemaVersions.BomTemplateIDs)
            {
                return new List<BomTemplate>();
            }
            // The list that RunCachedLookup returns is copied into a new List, so the caller does
            // not get the instance returned by the lookup.
            return new List<BomTemplate>(RunCachedLookup(dataAccess.Cache, dataAccess.CacheSettings, DataAccessCacheTimeToLiveSettings.CacheTypes.BomTemplates, "BomTemplates", delegate ()
            {
                List<BomTemplate> templates = new List<BomTemplate>();

                // Nullable columns are read as nulls, so values missing from the database
                // are passed to the BOM Template as null.
                using (IDbCommand cmd = conn.Connection.CreateCommand())
                {
                    // The select order fixes the constructor arguments: only sd_ID is read as a
                    // required int, and every other column goes through ReadNullableInt or
                    // ReadNullableString.
                    cmd.CommandText = "select sd_ID, sd_DescriptionTypeID, sd_ShortDescription, sd_SeriesID, " +
                        "sd_ProductTypeID, sd_ShapeID, sd_BaseProductTypeID, sd_ProductConfigurationID, sd_SubUnitTypeID " +
                        "from BOM_ShortDescID";

                    using (IDataReader dr = cmd.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            templates.Add(new BomTemplate(
                                dr.GetInt32(0),
                                ReadNullableInt(dr, 1),
                                ReadNullableString(dr, 2),
                                ReadNullableInt(dr, 3),
                                ReadNullableInt(dr, 4),
                                ReadNullableInt(dr, 5),
                                ReadNullableInt(dr, 6),
                                ReadNullableInt(dr, 7),
                                ReadNullableInt(dr, 8)));
                        }
                    }
                }

                return templates;
            }));
        }

        /// <summary>
        /// Unlike GetBomTemplates, there is no schema version check here. The lookup is registered
        /// under the BomTemplates cache type with its own key, "UnitsOfMeasure".
        /// </summary>
        public static IReadOnlyList<UnitOfMeasureDefinition> GetBomUnitsOfMeasure(IInternalDataAccess dataAccess, FENMERO.ParadigmSqlRetry.OnDemandConnection conn)
        {

            return new List<UnitOfMeasureDefinition>(RunCachedLookup(dataAccess.Cache,
                dataAccess.CacheSettings, DataAccessCacheTimeToLiveSettings.CacheTypes.BomTemplates, "UnitsOfMeasure",
                delegate ()
            {
                List<UnitOfMeasureDefinition> uoms = new List<UnitOfMeasureDefinition>();

                using (IDbCommand cmd = conn.Connection.CreateCommand())
                {
                    // Description is quoted in square brackets in the select list.
                    cmd.CommandText = "select ID, Measurement, MeasureType, [Description], UOMType " +
                        "from BOM_UnitOfMeasure";

                    using (IDataReader dr = cmd.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            // The constructor order differs from the select order. It takes ID
                            // (0), MeasureType (2), UOMType (4), Measurement (1) as a required
                            // string, and Description (3) as a nullable string.
                            uoms.Add(new UnitOfMeasureDefinition(dr.GetInt32(0), ReadNullableInt(dr, 2),
                                ReadNullableInt(dr, 4), dr.GetString(1), ReadNullableString(dr, 3)));
                        }
                    }
                }
                return uoms;
            }));
        }

        public static IReadOnlyDictionary<int, IReadOnlyList<InstructionUnitOfMeasure>> GetBomInstructionUnitsOfMeasure(IInternalDataAccess dataAccess, FENMERO.ParadigmSqlRetry.OnDemandConnection conn)
        {
            // The lookup yields mutable lists keyed by instruction ID. An instruction can have
            // several unit-of-measure rows, which is why the values are lists.
            Dictionary<int, List<InstructionUnitOfMeasure>> rawUoms = RunCachedLookup(dataAccess.Cache,
                dataAccess.CacheSettings, DataAccessCacheTimeToLiveSettings.CacheTypes.BomTemplates, "InstructionUnitsOfMeasure",
                delegate ()
            {
                var uoms = new Dictionary<int, List<InstructionUnitOfMeasure>>();

                using (IDbCommand cmd = conn.Connection.CreateCommand())
                {
                    cmd.CommandText = "select InstID, UOMID, RoundingPrecision, PrecisionUOM, RoundingDirection " +
                      "from BOM_InstructionToUnitOfMeasure";

                    using (IDataReader dr = cmd.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            int instructionID = dr.GetInt32(0);  // Instruction ID

                            // The arguments are the instruction ID, UOMID (1), PrecisionUOM (3),
                            // RoundingPrecision (2) converted to float with the invariant culture
                            // so the conversion does not depend on the current culture, and
                            // RoundingDirection (4) cast to GeneralMath.RoundDirection.
                            var uom = new InstructionUnitOfMeasure(instructionID, dr.GetInt32(1),
                                dr.GetInt32(3), Convert.ToSingle(dr[2], System.Globalization.CultureInfo.InvariantCulture),
                                (GeneralMath.RoundDirection)Convert.ToInt32(dr[4]));
                            // AddGroupedItem is given the dictionary and the instruction ID as the
                            // key for this row.
                            AddGroupedItem(uoms, uom.InstructionID, uom);
                        }
                    }
                }

                return uoms;
            });

            // Both levels are copied into a new dictionary and new lists, so the caller never
            // receives the dictionary or the lists that RunCachedLookup returned.
            var uomsCopy = new Dictionary<int, IReadOnlyList<InstructionUnitOfMeasure>>(rawUoms.Count);
            foreach (var kvp in rawUoms)
            {
                uomsCopy.Add(kvp.Key, new List<InstructionUnitOfMeasure>(kvp.Value));
            }
            return uomsCopy;
        }

        public static IReadOnlyDictionary<int, AssemblyDefinition> GetBomAssemblyDefinitions(IInternalDataAccess dataAccess, FENMERO.ParadigmSqlRetry.OnDemandConnection conn)
        {
            return new Dictionary<int, AssemblyDefinition>(RunCachedLookup(dataAccess.Cache,
                dataAccess.CacheSettings, DataAccessCacheTimeToLiveSettings.CacheTypes.BomTemplates, "AssemblyDefinitions",
                delegate ()
            {
                Dictionary<int, AssemblyDefinition> assemblies = new Dictionary<int, AssemblyDefinition>();

                using (IDbCommand cmd = conn.Connection.CreateCommand())
                {
                    cmd.CommandText = "select asm_ID, asm_Name, asm_AssemblyOrder, " +
                        "asm_AssemblyTypeEnumIndex, asm_Purchased, asm_SpecialOrder, asm_ParentAssemblyID " +
                        "from BOM_Assemblies";

                    using (IDataReader dr = cmd.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            int assemblyID = dr.GetInt32(0);
                            // A null name becomes an empty string. asm_AssemblyOrder is read with
                            // GetInt32 and is not null-tolerant.
                            String assemblyName = ReadNullableString(dr, 1) ?? String.Empty;
                            int assemblyOrder = dr.GetInt32(2);
                            var asmType = (BomAssemblyTypes)Convert.ToInt32(dr[3]);
                            bool? purchased = ReadNullableBoolean(dr, 4);
                            bool? specialOrder = ReadNullableBoolean(dr, 5);
                            int? parentID = ReadNullableInt(dr, 6);
                            // Note the argument order: specialOrder is passed before purchased,
                            // the reverse of the order the columns are read in.
                            var assembly = new AssemblyDefinition(assemblyID, assemblyName, assemblyOrder,
                                asmType, specialOrder, purchased, parentID);
                            // Keys are asm_ID, so a repeated ID in BOM_Assemblies makes Add throw.
                            assemblies.Add(assembly.ID, assembly);
                        }
                    }
                }
                return assemblies;
            }));
        }

        public static IReadOnlyDictionary<int, InstructionDefinition> GetBomInstructionDefinitions(IInternalDataAccess dataAccess, FENMERO.ParadigmSqlRetry.OnDemandConnection conn)
        {
            return new Dictionary<int, InstructionDefinition>(RunCachedLookup(dataAccess.Cache,
                dataAccess.CacheSettings, DataAccessCacheTimeToLiveSettings.CacheTypes.BomTemplates, "InstructionDefinitions",
                delegate ()
            {
                Dictionary<int, InstructionDefinition> insts = new Dictionary<int, InstructionDefinition>();

                using (IDbCommand cmd = conn.Connection.CreateCommand())
                {
                    cmd.CommandText = "select inst_ID, inst_Name, inst_InstructionOrder, " +
                                      "inst_InstructionTypeEnumIndex, inst_Clasification " +
                                      "from BOM_Instructions";

                    using (IDataReader dr = cmd.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            InstructionClassifications classifications;
                             // The result of TryParse is not checked. When the text is not a name
                             // of InstructionClassifications, classifications keeps its default
                             // value (zero) and the row is still loaded.
                             Enum.TryParse<InstructionClassifications>(dr.GetString(4), out classifications);

                            // The arguments are inst_ID, the name (empty if null), the order, the
                            // type cast from inst_InstructionTypeEnumIndex, and the parsed
                            // classification.
                            InstructionDefinition inst = new InstructionDefinition(dr.GetInt32(0),
                                ReadNullableString(dr, 1) ?? String.Empty, dr.GetInt32(2), (InstructionTypes)Convert.ToInt32(dr[3]),classifications);
                            insts.Add(inst.ID, inst);
                        }
                    }
                }
                return insts;
            }));
        }

        public static IReadOnlyDictionary<int, PartDefinition> GetBomPartDefinitions(IInternalDataAccess dataAccess, FENMERO.ParadigmSqlRetry.OnDemandConnection conn)
        {
            return new Dictionary<int, PartDefinition>(RunCachedLookup(dataAccess.Cache,
                dataAccess.CacheSettings, DataAccessCacheTimeToLiveSettings.CacheTypes.BomTemplates, "PartDefinitions",
                delegate ()
            {
                Dictionary<int, PartDefinition> parts = new Dictionary<int, PartDefinition>();

                using (IDbCommand cmd = conn.Connection.CreateCommand())
                {
                    cmd.CommandText = "select prt_ID, prt_Name, prt_PartOrder, prt_Purchased, prt_SpecialOrder from BOM_Parts";

                    using (IDataReader dr = cmd.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            var partID = dr.GetInt32(0);  // Part ID
                            var nm = ReadNullableString(dr, 1) ?? String.Empty;
                            var order = dr.GetInt32(2);
                            bool? purchased = ReadNullableBoolean(dr, 3);
                            bool? specialOrder = ReadNullableBoolean(dr, 4);
                            // As with assemblies, specialOrder comes before purchased in the
                            // constructor, while the columns are read with purchased first.
                            var part = new PartDefinition(partID, nm, order, specialOrder, purchased);
                            // Parts are keyed by prt_ID, and a duplicate ID makes Add throw.
                            parts.Add(part.ID, part);
                        }
                    }
                }
                return parts;
            }));
        }

        public static IReadOnlyDictionary<int, RoutingCodeDefinition> GetBomRoutingCodeDefinitions(IInternalDataAccess dataAccess, FENMERO.ParadigmSqlRetry.OnDemandConnection conn)
        {
            return new Dictionary<int, RoutingCodeDefinition>(RunCachedLookup(dataAccess.Cache,
                dataAccess.CacheSettings, DataAccessCacheTimeToLiveSettings.CacheTypes.BomTemplates, "RoutingCodeDefinitions",
                delegate ()
            {
                var rtgCodes = new Dictionary<int, RoutingCodeDefinition>();

                using (IDbCommand cmd = conn.Connection.CreateCommand())
                {
                    // All three columns are read with non-nullable getters, and each routing code
                    // is keyed by rc_ID.
                    cmd.CommandText = "select rc_ID, rc_Code, rc_Order from BOM_RoutingCodes";

                    using (IDataReader dr = cmd.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            var rtgCode = new RoutingCodeDefinition(dr.GetInt32(0), // Routing Code ID
                                dr.GetString(1),  // Code
                                dr.GetInt32(2)); // Order
                            rtgCodes.Add(rtgCode.ID, rtgCode);
                        }
                    }
                }
                // This dictionary is what RunCachedLookup receives from the delegate. The caller
                // gets the copy made in the return statement above.
                return rtgCodes;
            }));
        }
    }
}
