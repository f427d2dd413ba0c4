/*
 * Reads and writes the SQL Server data behind online updates, translation editing and pricing
 * profiles, as part of the RemoteDataAccessSQL class. Each public method puts its work in a lambda
 * passed to m_oRetry.ExecuteWithRetry. Readers use the connection-only form; writers use the
 * (conn, trans) form and bind every command to that transaction. The translation methods share one
 * layout: a base table named by the caller, a companion table named with "Translations" appended,
 * joined on the caller's key columns, with an LCID column choosing the language. Table and column
 * names are bracket-quoted by QuoteSqlName; most values travel as SQL parameters, though LCID
 * values are formatted into the text.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Data;
using System.Data.SqlClient;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Xml.Serialization;
using System.Resources;
using System.Runtime.CompilerServices;
using System.Runtime.Serialization.Formatters.Binary;
using System.Windows.Forms;
using System.Data.SqlTypes;
using System.Drawing.Text;
using System.Globalization;

using ZALDETIA.CommonLibrary;
using IDALib = ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.Preferences;
using FENMERO.ParadigmSqlRetry.SqlServer;
using ZALDETIA.CommonLibrary.Quotation;
using System.Web;

namespace ZALDETIA.RemoteDataAccessSQL
    {
    public partial class RemoteDataAccessSQL : IDALib.ARemoteDataAccessSQL
        {
        #region Online Update
        /// <summary>
        /// Returns one CPBrand per brand linked to the client through ClientsToBrands, carrying
        /// that brand's highest BrandPKVersion.
        /// </summary>
        public override CPBrandList GetBrandsAndVersionsForClient(Guid clientID)
            {
            // The result list is created inside the lambda, so if ExecuteWithRetry runs the body
            // again, nothing from an earlier attempt carries over.
            return m_oRetry.ExecuteWithRetry((conn) => {
                CPBrandList brandVersions = new CPBrandList();


                // GROUP BY BrandID with MAX gives one row per brand. For example, versions 3, 7
                // and 5 of brand 12 collapse to the single pair (12, 7).
                string query = "SELECT BV.BrandID, MAX(BV.BrandPKVersion) as BrandPKVersion" +
                    " FROM BrandVersions BV " +
                    " INNER JOIN ClientsToBrands CTB ON BV.BrandID = CTB.BrandID" +
                    " WHERE CTB.ClientID = @ClientID" +
                    " GROUP BY BV.BrandID";

                using (var command = new SqlCommand(query, conn))
                    {
                    command.Parameters.AddWithValue("@ClientID", clientID);

                    using (SqlDataReader dataReader = command.ExecuteReader())
                        {
                        while (dataReader.Read())
                            {
                            // MAX yields NULL only when every version of a brand is NULL, so such
                            // brands are skipped rather than given a made-up version.
                            if (dataReader["BrandID"] != DBNull.Value && dataReader["BrandPKVersion"] != DBNull.Value)
                                {
                                var brandVersion = new CPBrand();
                                brandVersion.BrandID = Convert.ToInt32(dataReader["BrandID"]);
                                brandVersion.BrandPKVersion = Convert.ToInt32(dataReader["BrandPKVersion"]);

                                brandVersions.Add(brandVersion);
                                }
                            }
                        }
                    }
                return brandVersions;
            });
            }

        //There are many one to many clients to machine relationships so we shouldn't attempt to sort out who has to download individual brands
        //as a client server can't necessarily make decisions on behalf of an entire machine of autoloaders.
        public override Dictionary<Guid, MachineDownloadInformation> GetMachinePKDownloadInformationFromClient(Guid clientID)
            {
            // Builds a map from machine ID to download details in three passes. The first pass
            // reads CPFR log maxima per machine and brand. The second reads every PK log row and
            // attaches the matching CPFR version, using -1 when there is none. The third adds
            // machines and brands that appear only in the CPFR logs. The CPFR pass must run first,
            // because the PK pass looks up machineToBrandMap.
            return m_oRetry.ExecuteWithRetry((conn) => {
                Dictionary<Guid, MachineDownloadInformation> machineDownloadInformations = new Dictionary<Guid, MachineDownloadInformation>();

                // Maps machine ID to (brand ID to highest CPFR version). It is filled by the first
                // query and read by both later passes.
                Dictionary<Guid, Dictionary<int, int>> machineToBrandMap = new Dictionary<Guid, Dictionary<int, int>>();
                // Filled in the same branch as machineToBrandMap, so every machine key in that map
                // also has a name here. The last pass depends on this when it indexes machineNames
                // directly.
                Dictionary<Guid, string> machineNames = new Dictionary<Guid, string>();


                //Construct CPFR Report.
                string query = "SELECT LOG.BrandID, MAX(LOG.CPFRVersion) as CPFRVersion, LOG.MachineID, M.MachineName FROM AutoLoaderCPFRLogging LOG " + Environment.NewLine
                    + "INNER JOIN Machines M ON LOG.MachineID = M.MachineID"
                    + Environment.NewLine + "WHERE M.MachineID IN ("
                    + Environment.NewLine + "    SELECT MachineID"
                    + Environment.NewLine + "    FROM UsersToMachines "
                    + Environment.NewLine + "    WHERE UserID IN ("
                    + Environment.NewLine + "        SELECT UserID"
                    + Environment.NewLine + "        FROM Users "
                    + Environment.NewLine + "        WHERE UserName IN ("
                    + Environment.NewLine + "            SELECT IntegrationID"
                    + Environment.NewLine + "            FROM Clients "
                    + Environment.NewLine + "            WHERE ClientID = @ClientID)))"
                    + Environment.NewLine + "GROUP BY LOG.MachineID, LOG.BrandID, M.MachineName";


                // The query in use finds the machines of users whose UserName equals the client's
                // IntegrationID, through UsersToMachines. GROUP BY with MAX(CPFRVersion) gives
                // each machine and brand its highest CPFR version.
                using (var command = new SqlCommand(query, conn))
                    {
                    command.Parameters.AddWithValue("@ClientID", clientID);

                    using (SqlDataReader dataReader = command.ExecuteReader())
                        {
                        while (dataReader.Read())
                            {
                            // A row is used only when all four columns are present. A missing name
                            // would otherwise break the invariant between the two maps.
                            if (dataReader["MachineID"] != DBNull.Value && dataReader["BrandID"] != DBNull.Value && dataReader["CPFRVersion"] != DBNull.Value && dataReader["MachineName"] != DBNull.Value)
                                {
                                Guid machineID = new Guid(dataReader["MachineID"].ToString());
                                if (!machineToBrandMap.ContainsKey(machineID))
                                    {
                                    machineToBrandMap.Add(machineID, new Dictionary<int, int>());
                                    }

                                Dictionary<int, int> brandVersionPair = machineToBrandMap[machineID];

                                int brandID = Convert.ToInt32(dataReader["BrandID"]);
                                int version = Convert.ToInt32(dataReader["CPFRVersion"]);

                                // Only the first value seen for a machine and brand is kept, so a
                                // later duplicate row cannot overwrite it.
                                if (!brandVersionPair.ContainsKey(brandID))
                                    {
                                    brandVersionPair.Add(brandID, version);
                                    }

                                string machineName = dataReader["MachineName"].ToString();

                                if (!machineNames.ContainsKey(machineID))
                                    {
                                    machineNames.Add(machineID, machineName);
                                    }
                                }
                            }
                        }
                    }


                //Construct PK Report.
                string pkQuery = "SELECT LOG.MachineID, LOG.BrandID, LOG.BrandVersion, M.MachineName, M.AutoloaderLastStarted," + Environment.NewLine
                    + "(SELECT MAX(PublishVersion) FROM BrandVersions WHERE BrandID = LOG.BrandID AND BrandPKVersion = LOG.BrandVersion) as PublishVersion" + Environment.NewLine
                    + "FROM AutoLoaderPKLogging LOG " + Environment.NewLine
                    + "INNER JOIN Machines M ON LOG.MachineID = M.MachineID" + Environment.NewLine
                    + "WHERE M.MachineID IN (" + Environment.NewLine
                    + "    SELECT MachineID" + Environment.NewLine
                    + "    FROM UsersToMachines " + Environment.NewLine
                    + "    WHERE UserID IN (" + Environment.NewLine
                    + "        SELECT UserID" + Environment.NewLine
                    + "        FROM Users " + Environment.NewLine
                    + "        WHERE UserName IN (" + Environment.NewLine
                    + "            SELECT IntegrationID" + Environment.NewLine
                    + "            FROM Clients " + Environment.NewLine
                    + "            WHERE ClientID = @ClientID)))" + Environment.NewLine
                    + "ORDER BY LOG.MachineID, LOG.BrandID, LOG.BrandVersion";


                // Unlike the CPFR query, this one is not grouped: every PK log row becomes its own
                // entry. The ORDER BY makes each brand's list come out in ascending BrandVersion
                // order. The subquery takes PublishVersion from the BrandVersions row with the
                // same brand and PK version.
                using (var command = new SqlCommand(pkQuery, conn))
                    {

                    command.Parameters.AddWithValue("@ClientID", clientID);

                    using (SqlDataReader dataReader = command.ExecuteReader())
                        {
                        while (dataReader.Read())
                            {
                            // Rows with a NULL MachineID are dropped entirely. Guid.Empty is only
                            // the value the variable starts with.
                            Guid machineID = Guid.Empty;
                            if (dataReader["MachineID"] != DBNull.Value)
                                {
                                machineID = new Guid(dataReader["MachineID"].ToString());

                                var autoloaderDownloadInformation = new AutoloaderDownloadInformation();

                                // If BrandID is NULL the property keeps its default, and the entry
                                // is grouped under that default brand key below.
                                if (dataReader["BrandID"] != DBNull.Value)
                                    {
                                    autoloaderDownloadInformation.BrandID = Convert.ToInt32(dataReader["BrandID"]);
                                    }
                                if (dataReader["BrandVersion"] != DBNull.Value)
                                    {
                                    autoloaderDownloadInformation.BrandPKVersion = Convert.ToInt32(dataReader["BrandVersion"]);
                                    }
                                if (dataReader["PublishVersion"] != DBNull.Value)
                                    {
                                    autoloaderDownloadInformation.PublishVersion = Convert.ToInt32(dataReader["PublishVersion"]);
                                    }
                                else
                                    {
                                    // -1 marks a PK version that has no matching BrandVersions
                                    // row, so the subquery returned NULL.
                                    autoloaderDownloadInformation.PublishVersion = -1;
                                    }

                                //Add in CPFR version if the machine has one (ensure the correct version is retrieved from the brand id):
                                if (machineToBrandMap.ContainsKey(machineID) && machineToBrandMap[machineID].ContainsKey(autoloaderDownloadInformation.BrandID))
                                    {
                                    // Every PK entry for a brand gets the same CPFR version, the
                                    // machine's maximum for that brand from the first pass.
                                    autoloaderDownloadInformation.CPFRVersion = machineToBrandMap[machineID][autoloaderDownloadInformation.BrandID];
                                    }
                                else
                                    {
                                    autoloaderDownloadInformation.CPFRVersion = -1;
                                    }

                                //Add to our map.
                                if (!machineDownloadInformations.ContainsKey(machineID))
                                    {
                                    // The machine record is created from the first PK row seen for
                                    // the machine. Its name and AutoloaderLastStarted come from
                                    // that row, and later rows only add download entries.
                                    var machineInfo = new MachineDownloadInformation();
                                    machineInfo.MachineID = machineID;
                                    if (dataReader["MachineName"] != DBNull.Value)
                                        {
                                        machineInfo.MachineName = dataReader["MachineName"].ToString();
                                        }
                                    if (dataReader["AutoloaderLastStarted"] != DBNull.Value)
                                        {
                                        machineInfo.AutoloaderLastStarted = Convert.ToDateTime(dataReader["AutoloaderLastStarted"]);
                                        }

                                    machineInfo.BrandsToDownloads = new Dictionary<int, AutoloaderDownloadInformationList>();

                                    machineDownloadInformations.Add(machineID, machineInfo);
                                    }

                                MachineDownloadInformation downloadInfo = machineDownloadInformations[machineID];

                                if (!downloadInfo.BrandsToDownloads.ContainsKey(autoloaderDownloadInformation.BrandID))
                                    {
                                    // Each brand has one list per machine, and later rows for the
                                    // same brand are appended to it in query order.
                                    AutoloaderDownloadInformationList downloadList = new AutoloaderDownloadInformationList();
                                    downloadInfo.BrandsToDownloads.Add(autoloaderDownloadInformation.BrandID, downloadList);
                                    }

                                downloadInfo.BrandsToDownloads[autoloaderDownloadInformation.BrandID].Add(autoloaderDownloadInformation);
                                }
                            }
                        }
                    }

                //Empties (i.e. machines that have no pk logs).
                foreach (KeyValuePair<Guid, Dictionary<int, int>> cpfrMap in machineToBrandMap)
                    {
                    // Covers two cases: machines with CPFR logs but no PK logs, and, on machines
                    // that do have PK logs, brands that have only a CPFR log. Example: if machine
                    // M logged CPFR brand 9 version 1 and no PK rows for brand 9, M gets
                    // BrandsToDownloads[9] holding one entry {CPFR 1, PK -1, Publish -1}.
                    Guid machinePK = cpfrMap.Key;

                    if (!machineDownloadInformations.ContainsKey(machinePK))
                        {
                        var machineInfo = new MachineDownloadInformation();
                        machineInfo.MachineID = machinePK;
                        // Safe to index directly because of the invariant kept by the first pass.
                        machineInfo.MachineName = machineNames[machinePK];
                        machineInfo.BrandsToDownloads = new Dictionary<int, AutoloaderDownloadInformationList>();
                        // Machines without PK rows never went through the PK query, so their
                        // last-start time is fetched separately, one query per machine.
                        string autoloaderQuery = "SELECT AutoloaderLastStarted FROM Machines WHERE MachineID = @MachineID";
                        using (var command = new SqlCommand(autoloaderQuery, conn))
                            {
                            command.Parameters.AddWithValue("@MachineID", machinePK);
                            using (SqlDataReader dataReader = command.ExecuteReader())
                                {
                                // If there is no row or the value is NULL, AutoloaderLastStarted
                                // keeps its default.
                                if (dataReader.Read() && dataReader["AutoloaderLastStarted"] != DBNull.Value)
                                    {
                                    machineInfo.AutoloaderLastStarted = Convert.ToDateTime(dataReader["AutoloaderLastStarted"]);
                                    }
                                }
                            }

                        machineDownloadInformations.Add(machinePK, machineInfo);
                        }

                    MachineDownloadInformation downloadInfo = machineDownloadInformations[machinePK];

                    foreach (KeyValuePair<int, int> brandToCPFR in cpfrMap.Value)
                        {
                        int brandID = brandToCPFR.Key;
                        int cpfrVersion = brandToCPFR.Value;

                        if (!downloadInfo.BrandsToDownloads.ContainsKey(brandID))
                            {
                            AutoloaderDownloadInformationList downloadList = new AutoloaderDownloadInformationList();

                            // A brand already present from PK rows is left as it is. Only brands
                            // with no PK entry get this single entry, which uses -1 for both PK
                            // and publish versions.
                            AutoloaderDownloadInformation autoloaderDownloadInformation = new AutoloaderDownloadInformation();
                            autoloaderDownloadInformation.CPFRVersion = cpfrVersion;
                            autoloaderDownloadInformation.BrandID = brandID;
                            autoloaderDownloadInformation.BrandPKVersion = -1;
                            autoloaderDownloadInformation.PublishVersion = -1;


                            downloadList.Add(autoloaderDownloadInformation);
                            downloadInfo.BrandsToDownloads.Add(brandID, downloadList);
                            }
                        }
                    }


                // Worked example: M has CPFR brand 5 at version 3, and PK rows for brand 5 at
                // versions 10 and 11 and brand 7 at version 2. The result is BrandsToDownloads[5]
                // = [{PK 10, CPFR 3}, {PK 11, CPFR 3}] and [7] = [{PK 2, CPFR -1}].
                return machineDownloadInformations;
            });
            }

        #endregion

        #region Translation Manager
        /// <summary>
        /// Returns a DataSet with a table named "TranslationEdit". It holds one row per base-table
        /// row, showing the key columns and, for each translation column, the base value as
        /// Default&lt;col&gt; beside the translated value for the given culture, or NULL where none
        /// exists.
        /// </summary>
        public override DataSet LoadTranslationData(string Table, List<string> KeyColumns, List<string> TranslationColumns, CultureInfo CultureInfo)
            {
            return m_oRetry.ExecuteWithRetry((conn) => {
                // The translation table takes its name from the base table plus "Translations",
                // and it must repeat the base table's key column names and have an LCID column.
                string translationTable = string.Format("{0}Translations", Table);
                string tableIdentifier = QuoteSqlName(Table);
                string translationIdentifier = QuoteSqlName(translationTable);

                //Retrieve SQL Statement for this table
                string strSQL = "SELECT ";
                foreach (string l_Column in KeyColumns)
                    {
                    // Example: for Table "Items", key "ID", column "Name" and LCID 1036, the SQL
                    // becomes SELECT [Items].[ID],[Items].[Name] AS
                    // [DefaultName],[ItemsTranslations].[Name] FROM [Items] LEFT OUTER JOIN
                    // [ItemsTranslations] ON [Items].[ID] = [ItemsTranslations].[ID] AND
                    // [ItemsTranslations].LCID = 1036.
                    strSQL += string.Format("{0}.{1},", tableIdentifier, QuoteSqlName(l_Column));
                    }

                foreach (string col in TranslationColumns)
                    {
                    strSQL += string.Format("{0}.{1} AS {2},", tableIdentifier, QuoteSqlName(col), QuoteSqlName("Default" + col));
                    strSQL += string.Format("{0}.{1},", translationIdentifier, QuoteSqlName(col));
                    }

                // Each column fragment ends with a comma, so the final one is trimmed before FROM
                // is appended.
                strSQL = strSQL.TrimEnd(new char[] { ',' });
                // A LEFT OUTER JOIN keeps every base row, even one with no translation yet. At
                // least one key column is needed to form the ON clause.
                strSQL += string.Format(" FROM {0} LEFT OUTER JOIN {1} ON ", tableIdentifier, translationIdentifier);

                bool first = true;
                foreach (string l_Column in KeyColumns)
                    {
                    if (!first)
                        strSQL += " And ";

                    strSQL += string.Format("{0}.{1} = {2}.{1}", tableIdentifier, QuoteSqlName(l_Column), translationIdentifier);
                    first = false;

                    }

                // The LCID test sits in the ON clause rather than in WHERE, so translations in
                // other languages only null out the translated columns and never remove base rows.
                strSQL += string.Format(" AND {0}.LCID = {1}", translationIdentifier, CultureInfo.LCID);

                // The table whose name equals TranslationTables.Correct.ToString() gets an extra
                // filter: only rows with a NULL or zero Status are listed.
                if (Table == TranslationTables.Correct.ToString())
                    {
                    strSQL += " WHERE Status is NULL OR Status = 0";
                    }

                DataSet ds = new DataSet();
                using (SqlCommand cmd = new SqlCommand(strSQL, conn))
                    {
                    cmd.CommandType = CommandType.Text;
                    SqlDataAdapter dataAdapter = new SqlDataAdapter(cmd);
                    // AddWithKey copies primary-key information into the filled DataTable's
                    // schema.
                    dataAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;

                    dataAdapter.Fill(ds, "TranslationEdit");
                    }
                return ds;
            });
            }

        /// <summary>
        /// Upserts one translation row per row of data for the given culture, then deletes
        /// translation rows whose translation columns are all empty, then calls
        /// UpdateUsersLastServerUpdate. The columns of data must be named after every key and
        /// translation column. It returns true once all steps finish; an exception propagates out
        /// of the lambda instead.
        /// </summary>
        public override bool SaveTranslationData(string Table, DataTable data, List<string> KeyColumns, List<string> TranslationColumns, CultureInfo CultureInfo)
            {
            return m_oRetry.ExecuteWithRetry((conn, trans) => {
                bool isSuccessful = false;

                string translationTable = string.Format("{0}Translations", Table);
                string translationIdentifier = QuoteSqlName(translationTable);
                // Each input row gets its own SELECT, adapter and Update, all run on the shared
                // transaction.
                foreach (DataRow row in data.Rows)
                    {
                    string strSQL = string.Format("SELECT * FROM {0} WHERE ", translationIdentifier);
                    bool first = true;
                    List<SqlParameter> keyParameters = new List<SqlParameter>();
                    foreach (string col in KeyColumns)
                        {
                        if (!first)
                            strSQL += " And ";
                        // Parameters are numbered in order, @Key0, @Key1 and so on. Key values are
                        // passed as strings.
                        string paramName = string.Format("@Key{0}", keyParameters.Count);
                        strSQL += string.Format("{0}.{1} = {2}", translationIdentifier, QuoteSqlName(col), paramName);
                        keyParameters.Add(new SqlParameter(paramName, row[col].ToString()));
                        first = false;
                        }

                    // The LCID is written into the SQL text as a quoted literal, not passed as a
                    // parameter.
                    strSQL += string.Format(" AND {0}.LCID='{1}'", translationIdentifier, CultureInfo.LCID);

                    //Create and fill the data set
                    DataSet ds = new DataSet();

                    SqlCommand selectCommand = new SqlCommand(strSQL, conn, trans);
                    selectCommand.Parameters.AddRange(keyParameters.ToArray());
                    SqlDataAdapter dataAdapter = new SqlDataAdapter(selectCommand);
                    // SqlCommandBuilder derives the INSERT and UPDATE statements from the SELECT.
                    // This needs the SELECT to return a primary key or unique column of the
                    // translation table.
                    SqlCommandBuilder cmdBuilder = new SqlCommandBuilder(dataAdapter);
                    dataAdapter.Fill(ds, translationTable);

                    bool newRow = false;
                    DataRow currRow;
                    //If the result table is empty add a new row
                    if (ds.Tables[translationTable].Rows.Count > 0)
                        {
                        // When the key and LCID match, the existing row is updated in place.
                        currRow = ds.Tables[translationTable].Rows[0];
                        }
                    else
                        {
                        // With no match, a new row is built with the key values and LCID. It is
                        // added to the table only after the translation columns are copied.
                        currRow = ds.Tables[translationTable].NewRow();
                        foreach (string col in KeyColumns)
                            {
                            currRow[col] = row[col];
                            }
                        currRow["LCID"] = CultureInfo.LCID;
                        newRow = true;
                        }

                    // Every translation column is overwritten from the input, including empty
                    // values, which the DELETE below then removes.
                    foreach (string col in TranslationColumns)
                        {
                        currRow[col] = row[col];
                        }

                    if (newRow)
                        ds.Tables[translationTable].Rows.Add(currRow);

                    //Update the result back to the database
                    SqlCommandBuilder updateBuilder = new SqlCommandBuilder(dataAdapter);
                    dataAdapter.UpdateCommand = updateBuilder.GetUpdateCommand();
                    // Update sends an INSERT for a row added with Rows.Add and an UPDATE for a
                    // fetched row that was changed.
                    dataAdapter.Update(ds, translationTable);
                    }

                //Remove any translation table entries that have only spaces for the translation value
                string sqlStr = string.Format("DELETE FROM {0} WHERE ", translationIdentifier);
                bool firstCol = true;
                foreach (string col in TranslationColumns)
                    {
                    if (!firstCol)
                        sqlStr += " AND ";
                    // Conditions are joined with AND, so a row is deleted only when every
                    // translation column is NULL or ''. SQL Server pads for string equality, so a
                    // value of only spaces also equals ''.
                    sqlStr += string.Format(" ({0} IS NULL OR {0}='')", QuoteSqlName(col));
                    firstCol = false;
                    }

                // Runs once after the loop and covers every row in the table, not only the rows
                // just saved.
                new SqlCommand(sqlStr, conn, trans).ExecuteNonQuery();

                //Notifies active clients that translation tables have changed.
                UpdateUsersLastServerUpdate(conn, false, trans);

                // Reached only when no command threw.
                isSuccessful = true;
                return isSuccessful;
            });
            }

        /// <summary>
        /// Returns true when the named table holds at least one row. An empty table gives false.
        /// </summary>
        public override bool IsTableNeedExport(string Table)
            {
            return m_oRetry.ExecuteWithRetry((conn) => {
                string strSQL = string.Format("SELECT Count(*) FROM {0}", QuoteSqlName(Table));
                int recordCount = 0;

                using (SqlCommand cmd = new SqlCommand(strSQL, conn))
                    {
                    cmd.CommandType = System.Data.CommandType.Text;
                    // COUNT(*) returns an int in SQL Server, so the direct cast matches the
                    // scalar's type.
                    recordCount = (int)cmd.ExecuteScalar();
                    }
                return recordCount > 0;
            });
            }

        /// <summary>
        /// Returns a "TranslationEdit" table for one culture. It holds the Default&lt;col&gt; base
        /// values, the translated values, the translation LCID and the base key columns, in that
        /// column order.
        /// </summary>
        public override DataTable GetDataTableFromSQL(string Table, List<string> KeyColumns, List<string> TranslationColumns, CultureInfo culture)
            {
            return m_oRetry.ExecuteWithRetry((conn) => {
                StringBuilder sbSelect = new StringBuilder();

                string translationTable = string.Format("{0}Translations", Table);
                string tableIdentifier = QuoteSqlName(Table);
                string translationIdentifier = QuoteSqlName(translationTable);

                sbSelect.Append("SELECT ");

                foreach (string col in TranslationColumns)
                    {
                    sbSelect.AppendFormat("{0}.{1} AS {2}, ", tableIdentifier, QuoteSqlName(col), QuoteSqlName("Default" + col));
                    }

                foreach (string col in TranslationColumns)
                    {
                    sbSelect.AppendFormat("{0}.{1}, ", translationIdentifier, QuoteSqlName(col));
                    }

                // This column order differs from LoadTranslationData, where the key columns come
                // first and base and translated values alternate.
                sbSelect.AppendFormat("{0}.LCID, ", translationIdentifier);

                for (int x = 0; x < KeyColumns.Count; x++)
                    {
                    sbSelect.AppendFormat("{0}.{1}", tableIdentifier, QuoteSqlName(KeyColumns[x]));

                    if (x != KeyColumns.Count - 1)
                        {
                        sbSelect.Append(", ");
                        }
                    }

                sbSelect.AppendFormat(" FROM {0} LEFT OUTER JOIN {1} ON ", tableIdentifier, translationIdentifier);
                bool first = true;
                foreach (string col in KeyColumns)
                    {
                    if (!first)
                        sbSelect.Append(" And ");
                    sbSelect.AppendFormat("{0}.{1} = {2}.{1}", tableIdentifier, QuoteSqlName(col), translationIdentifier);
                    first = false;
                    }

                // Here the LCID test is in WHERE, allowing either the culture's LCID or NULL. Base
                // rows with no translation at all come back with NULLs, but a base row whose only
                // translations are in other cultures is left out of the result.
                sbSelect.AppendFormat(" WHERE  (LCID = '{0}' OR LCID IS NULL)", culture.LCID);

                if (Table == TranslationTables.Correct.ToString())
                    {
                    sbSelect.Append(" AND (Status is NULL OR Status = 0)");
                    }

                DataSet ds = new DataSet();
                using (SqlCommand cmd = new SqlCommand(sbSelect.ToString(), conn))
                    {
                    cmd.CommandType = System.Data.CommandType.Text;
                    SqlDataAdapter dataAdapter = new SqlDataAdapter(cmd);
                    dataAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                    dataAdapter.Fill(ds, "TranslationEdit");
                    }

                // Only the filled table is returned, not its DataSet.
                return ds.Tables["TranslationEdit"];
            });
            }

        /// <summary>
        /// Saves one edited cell from a "TranslationEdit"-style grid row into the translation table
        /// for a culture. The row must have "ID", "ID2", "ID3"… for the keys, "FIELD" naming the
        /// edited translation column, and a value column named after the culture.
        /// </summary>
        public override void SaveRowToDatabase(string Table, List<string> KeyColumns, List<string> TranslationColumns, DataRow row, CultureInfo culture)
            {
            m_oRetry.ExecuteWithRetry((conn, trans) => {
                string idField1 = "ID";
                string fieldField = "FIELD";
                string tableName = "TranslationEdit";
                // Example: a culture whose EnglishName is "French (France)" gives the column name
                // "FRENCH (FRANCE) VALUE".
                string translatedValueField = culture.EnglishName.ToUpper() + " VALUE";

                StringBuilder sbSelect = new StringBuilder();
                List<SqlParameter> keyParameters = new List<SqlParameter>();

                string translationTable = string.Format("{0}Translations", Table);
                string translationIdentifier = QuoteSqlName(translationTable);
                sbSelect.AppendFormat("SELECT * FROM {0} WHERE ", translationIdentifier);
                for (int x = 0; x < KeyColumns.Count; x++)
                    {
                    string paramName = string.Format("@Key{0}", x);
                    if (x == 0)
                        {
                        sbSelect.AppendFormat("{0}.{1} = {2}", translationIdentifier, QuoteSqlName(KeyColumns[x]), paramName);
                        // The first key column reads row["ID"]. Key column x (from 1 up) reads
                        // row["ID" + (x + 1)], so the second key uses "ID2" and the third uses
                        // "ID3".
                        keyParameters.Add(new SqlParameter(paramName, row[idField1].ToString()));
                        }
                    else
                        {
                        sbSelect.AppendFormat(" And {0}.{1} = {2}", translationIdentifier, QuoteSqlName(KeyColumns[x]), paramName);
                        keyParameters.Add(new SqlParameter(paramName, row[string.Format("ID{0}", x + 1)].ToString()));
                        }
                    }

                // As in SaveTranslationData, the LCID goes into the SQL text as a quoted literal.
                sbSelect.AppendFormat(" AND {0}.LCID = '{1}'", translationIdentifier, culture.LCID);

                DataSet ds = new DataSet();
                using (SqlCommand cmd = new SqlCommand(sbSelect.ToString(), conn, trans))
                    {
                    cmd.CommandType = System.Data.CommandType.Text;
                    cmd.Parameters.AddRange(keyParameters.ToArray());
                    SqlDataAdapter dataAdapter = new SqlDataAdapter(cmd);
                    dataAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                    dataAdapter.Fill(ds, tableName);

                    //Find out if the exact row exists or not
                    bool newRow = false;
                    DataRow currRow;
                    //If the result table is empty add a new row
                    if (ds.Tables[tableName].Rows.Count > 0)
                        {
                        currRow = ds.Tables[tableName].Rows[0];
                        }
                    else
                        {
                        // With no existing row, a new one is filled with the same ID, ID2… mapping
                        // and the culture's LCID.
                        currRow = ds.Tables[tableName].NewRow();
                        for (int x = 0; x < KeyColumns.Count; x++)
                            {
                            if (x == 0)
                                {
                                currRow[KeyColumns[x]] = row[idField1].ToString();
                                }
                            else
                                {
                                currRow[KeyColumns[x]] = row[string.Format("ID{0}", x + 1)].ToString();
                                }
                            }
                        currRow["LCID"] = culture.LCID;
                        newRow = true;
                        }

                    //Copy the columns to the modified row
                    foreach (string col in TranslationColumns)
                        {

                        //If this is the edited field then copy the value
                        if (col == row[fieldField].ToString())
                            {
                            // Only the column whose name equals row["FIELD"] is written, and the
                            // comparison is case-sensitive. Other translation columns of an
                            // existing row are left as they are.
                            currRow[col] = row[translatedValueField];
                            }
                        }

                    if (newRow)
                        ds.Tables[tableName].Rows.Add(currRow);

                    //Update the result back to the database
                    SqlCommandBuilder updateBuilder = new SqlCommandBuilder(dataAdapter);
                    dataAdapter.UpdateCommand = updateBuilder.GetUpdateCommand();
                    // Inserts or updates the single row. With a new row whose FIELD matches no
                    // column, the inserted row carries only keys and LCID.
                    dataAdapter.Update(ds, tableName);

                    //Notifies active clients that translation tables have changed.
                    UpdateUsersLastServerUpdate(conn, false, trans);
                    }
            });
            }

        /// <summary>
        /// Deletes, inside the retry transaction, every translation row whose translation columns
        /// are all NULL or empty. The statement is the same as the one at the end of
        /// SaveTranslationData.
        /// </summary>
        public override void DeleteEmptyRows(string Table, List<string> TranslationColumns)
            {
            m_oRetry.ExecuteWithRetry((conn, trans) => {
                string translationTable = string.Format("{0}Translations", Table);

                string sqlStr = string.Format("DELETE FROM {0} WHERE ", QuoteSqlName(translationTable));
                bool firstCol = true;
                foreach (string col in TranslationColumns)
                    {
                    if (!firstCol)
                        sqlStr += " AND ";
                    // AND joins the columns, so a row that has any one column filled is kept.
                    sqlStr += string.Format(" ({0} IS NULL OR {0}='')", QuoteSqlName(col));
                    firstCol = false;
                    }

                new SqlCommand(sqlStr, conn, trans).ExecuteNonQuery();
            });
            }

        /// <summary>
        /// Wraps a name in brackets and doubles any closing bracket inside it, so "a]b" becomes
        /// "[a]]b]".
        /// </summary>
        private static string QuoteSqlName(string name)
            {
            return "[" + name.Replace("]", "]]") + "]";
            }
        #endregion Translation Manager

        #region Preferences

        /// <summary>
        /// Lists profile summaries (ID, name, dates, markup type) reachable from the user, ordered
        /// by name. Preference groups and associations are not read by this query.
        /// </summary>
        public override PricingProfiles GetUserPricingProfiles(Guid userID, bool activeOnly)
            {
            return m_oRetry.ExecuteWithRetry((conn) => {
                PricingProfiles profiles = new PricingProfiles();

                StringBuilder sbSelect = new StringBuilder();
                sbSelect.Append(@"SELECT DISTINCT PP.ProfileID, PP.Name, PP.StartDate, PP.EndDate, PP.MarkupType FROM PricingProfiles PP 
	                            INNER JOIN PricingProfileAssociations PPA on PP.ProfileID = PPA.ProfileID ");

                sbSelect.Append("WHERE ");
                // When activeOnly is set, a NULL StartDate or EndDate counts as open-ended. A
                // profile that ended yesterday is excluded; one with no dates is always included.
                if (activeOnly)
                    {
                    sbSelect.Append("(PP.StartDate IS NULL OR PP.StartDate <= dbo.GetTodaySmallDate()) ");
                    sbSelect.Append("AND (PP.EndDate IS NULL OR PP.EndDate >= dbo.GetTodaySmallDate()) ");
                    sbSelect.Append("AND ");
                    }
                // Type 0 matches the user directly, and type 1 matches any client linked to the
                // user in UsersToClients. DISTINCT returns a profile once even when both paths
                // match.
                sbSelect.Append(@"((PPA.AssociationType = 0 and PPA.AssociationID = @UserID)     
	                            OR (PPA.AssociationType = 1 and PPA.AssociationID IN (SELECT UsersToClients.ClientID FROM UsersToClients WHERE UsersToClients.UserID = @UserID)))
                                ORDER BY PP.Name");

                using (SqlCommand cmd = new SqlCommand(sbSelect.ToString(), conn))
                    {
                    cmd.CommandType = CommandType.Text;
                    cmd.Parameters.AddWithValue("@UserID", userID);

                    using (SqlDataReader dataReader = cmd.ExecuteReader())
                        {
                        while (dataReader.Read())
                            {
                            PricingProfile profile = new PricingProfile();

                            if (dataReader["ProfileID"] != DBNull.Value)
                                profile.ProfileID = int.Parse(dataReader["ProfileID"].ToString());
                            if (dataReader["Name"] != DBNull.Value)
                                profile.Name = dataReader["Name"].ToString();

                            if (dataReader["StartDate"] != DBNull.Value)
                                profile.StartDate = (DateTime)dataReader["StartDate"];
                            if (dataReader["EndDate"] != DBNull.Value)
                                profile.EndDate = (DateTime)dataReader["EndDate"];
                            if (dataReader["MarkupType"] != DBNull.Value)
                                profile.MarkupType = (MarkupTypes)Convert.ToInt32(dataReader["MarkupType"]);

                            profiles.Add(profile);
                            }
                        }
                    }

                return profiles;
            });
            }

        /// <summary>
        /// Loads one profile with its decompressed preferences and its associations. It returns
        /// null when no PricingProfiles row has that ID.
        /// </summary>
        public override PricingProfile GetPricingProfile(int ProfileID)
            {
            return m_oRetry.ExecuteWithRetry((conn) => {
                // A single batch returns two result sets: first the profile row, then its
                // association rows. They are read in that order through NextResult.
                string sqlStr = @"SELECT PP.* FROM PricingProfiles PP WHERE PP.ProfileID=@ProfileID;
                                    SELECT PPA.* FROM PricingProfileAssociations PPA WHERE PPA.ProfileID=@ProfileID;";

                PricingProfile profile = null;

                using (SqlCommand cmd = new SqlCommand(sqlStr, conn))
                    {
                    cmd.CommandType = CommandType.Text;
                    cmd.Parameters.AddWithValue("@ProfileID", ProfileID);
                    using (SqlDataReader dataReader = cmd.ExecuteReader())
                        {
                        while (dataReader.Read())
                            {
                            profile = new PricingProfile();
                            profile.ProfileID = ProfileID;

                            // PreferencesXMLComp holds compressed bytes, which Zip.UnZipData
                            // expands before LoadSerialization reads them.
                            if (dataReader["PreferencesXMLComp"] != DBNull.Value)
                                profile.ProfilePreferenceGroups.LoadSerialization(Zip.UnZipData((byte[])dataReader["PreferencesXMLComp"]));

                            if (dataReader["Name"] != DBNull.Value)
                                profile.Name = dataReader["Name"].ToString();

                            if (dataReader["StartDate"] != DBNull.Value)
                                profile.StartDate = (DateTime)dataReader["StartDate"];
                            if (dataReader["EndDate"] != DBNull.Value)
                                profile.EndDate = (DateTime)dataReader["EndDate"];
                            if (dataReader["MarkupType"] != DBNull.Value)
                                profile.MarkupType = (MarkupTypes)Convert.ToInt32(dataReader["MarkupType"]);
                            }

                        // Associations are read only if a profile row was found. Association rows
                        // missing either column are skipped.
                        if (dataReader.NextResult() && profile != null)
                            {
                            while (dataReader.Read())
                                {
                                if (dataReader["AssociationID"] != DBNull.Value && dataReader["AssociationType"] != DBNull.Value)
                                    {
                                    var association = new PricingProfileAssociation();
                                    association.AssociationID = new Guid(dataReader["AssociationID"].ToString());
                                    association.AssociationType = (PricingProfile.AssociationTypes)Convert.ToInt32(dataReader["AssociationType"]);

                                    profile.ProfileAssociations.Add(association);
                                    }
                                }
                            }
                        }
                    }

                // ProfileID on the result comes from the argument, not from the column.
                return profile;
            });
            }

        #endregion Preferences
        }
    }
