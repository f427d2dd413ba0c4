/*
 * Reads and writes lookup and per-client data for a partial data-access class: a sales rep's
 * default window store parsed from XML, client-to-installer charge links, a client's installation
 * value, metal markup effective dates, color codes, reason and responsibility codes, and client
 * disclaimers. Most methods open a connection with GetDBConnection, build a text command through
 * DBFactory for the provider in m_eCenterpointDBType, map reader rows onto list objects, and
 * release the connection with CloseDBConnection. Each write comes as a pair: one overload works on
 * a caller-supplied DbConnection, and a wrapper takes m_oLockObject, opens a connection, calls
 * that overload and closes the connection. The write overloads delete existing rows before writing
 * the new set. The pricing and color-code lookups instead open their own IDbConnection from
 * clsDataAccessStatic.GetSQLToAccessDBConnection and dispose it with using.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Data.Common;
using System.Data;
using System.Text.RegularExpressions;

using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationConfiguration;
using System.Windows.Forms;
using WeltaRia.WebCommon;
using System.Xml;
using ZALDETIA.CommonLibrary.NameValue;

namespace ZALDETIA.LocalDataAccess
{
    public partial class clsDataAccess : IDataAccess.IDataAccess
    {
        #region utility routines

        /// <summary>
        /// Spec 20120710 - Allow a user's window store default value to be stored and retrieved from the Users extra data. This is temporary
        /// until a more robust way to allow customers to create new profile of custom data to be used and associated to a user. Then we 
        /// will  determine how to access this data
        /// For now - we will use the ExtraData field in the salesrep table
        /// </summary>
        public int GetSalesRepWindowStore(Guid SalesRepID)
        {
            // Stays 0 when no SalesRep row matches, ExtraData is null, the element is absent, or
            // loading or parsing throws.
            int windowStoreID = 0;
            DbConnection pplusConn = GetDBConnection();

            // SQLHelper.GetGuidSyntax formats the GUID literal for the provider in
            // m_eCenterpointDBType.
            string sql = "Select ExtraData FROM SalesRep where SalesRep.salesrepid = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, SalesRepID);

            DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sql, pplusConn);
            cmd.CommandType = CommandType.Text;

            DbDataReader rdr = cmd.ExecuteReader();
            // Only the first matching row is read.
            if (rdr.Read())
            {
                string extraData = "";
                if (rdr["ExtraData"] != DBNull.Value)
                {
                    extraData = rdr["ExtraData"].ToString();
                    // Any exception from loading the XML or parsing the number is swallowed, so
                    // the method returns 0 instead of throwing.
                    try
                    {
                        XmlDocument doc = new XmlDocument();
                        // A null XmlResolver stops LoadXml from fetching external resources such
                        // as DTDs referenced by the stored text.
                        doc.XmlResolver = null;
                        doc.LoadXml(extraData);
                        // Matches only a direct child of the root element. For example,
                        // "<Data><UserWindowStoreDefaultID>7</UserWindowStoreDefaultID></Data>"
                        // yields 7.
                        XmlNode node = doc.DocumentElement.SelectSingleNode("UserWindowStoreDefaultID");

                        if (node != null)
                        {
                            // int.Parse throws on text such as "abc", and the empty catch then
                            // leaves the result at 0.
                            windowStoreID = int.Parse(node.InnerText);
                        }
                    }
                    catch { }
                }
            }
            // On the normal path the connection is released whether or not a row or element was
            // found.
            CloseDBConnection(pplusConn);

            return windowStoreID;
        }

        /// <summary>
        /// Works on the caller's connection. It first deletes every ClientsToInstallers row for the
        /// clients in AffectedClients, then inserts one row per list entry. A client that appears
        /// only in the list keeps its existing rows. Returns true on every path that does not
        /// throw.
        /// </summary>
        public bool AddClientInstallers(ClientInstallersList alClientInstallersList, ClientsList AffectedClients, DbConnection Connection)
        {
            // When AffectedClients is null or empty, no delete runs and the method only adds rows.
            if (AffectedClients != null && AffectedClients.Count > 0)
            {
                this.DeleteClientInstallers(AffectedClients, Connection);
            }

            if (alClientInstallersList != null && alClientInstallersList.Count > 0)
            {
                DbCommand cmd;
                // One command is prepared once and reused for every insert; only the parameter
                // values change per entry.
                cmd = DBFactory.GetCommand(m_eCenterpointDBType);
                cmd.Connection = Connection;

                // The placeholders are positional, so the parameters must be added in the same
                // order as this column list. Reordering the Parameters.Add calls below would write
                // values into the wrong columns.
                cmd.CommandText = "INSERT INTO ClientsToInstallers (ClientID, InstallerID, Charge, CustomerCharge, ManufacturerCharge, InstallerType) VALUES (?, ?, ?, ?, ?, ?)";
                cmd.CommandType = CommandType.Text;

                DbParameter clientId = DBFactory.GetParameter(m_eCenterpointDBType);
                clientId.DbType = DbType.Guid;
                cmd.Parameters.Add(clientId);

                DbParameter installerId = DBFactory.GetParameter(m_eCenterpointDBType);
                installerId.DbType = DbType.Guid;
                cmd.Parameters.Add(installerId);

                DbParameter charge = DBFactory.GetParameter(m_eCenterpointDBType);
                charge.DbType = DbType.Double;
                cmd.Parameters.Add(charge);

                DbParameter customerCharge = DBFactory.GetParameter(m_eCenterpointDBType);
                customerCharge.DbType = DbType.Double;
                cmd.Parameters.Add(customerCharge);

                DbParameter manufacturerCharge = DBFactory.GetParameter(m_eCenterpointDBType);
                manufacturerCharge.DbType = DbType.Double;
                cmd.Parameters.Add(manufacturerCharge);

                DbParameter installerType = DBFactory.GetParameter(m_eCenterpointDBType);
                installerType.DbType = DbType.Int32;
                cmd.Parameters.Add(installerType);

                foreach (ClientInstallers currInstaller in alClientInstallersList)
                {
                    // Assigning values in a different order is harmless, because binding follows
                    // the order of Add, not the order of assignment.
                    installerId.Value = currInstaller.InstallerID;
                    clientId.Value = currInstaller.ClientID;
                    charge.Value = currInstaller.Charge;
                    customerCharge.Value = currInstaller.CustomerCharge;
                    manufacturerCharge.Value = currInstaller.ManufacturerCharge;
                    // The enum is stored as its integer value; GetInstallerClientCharges casts it
                    // back to InstallationLineType.
                    installerType.Value = Convert.ToInt32(currInstaller.InstallerType);
                    cmd.ExecuteNonQuery();
                }
            }
            return true;
        }

        /// <summary>
        /// Serialises with the other methods that lock m_oLockObject on this instance, and owns the
        /// connection for the duration of the call.
        /// </summary>
        public bool AddClientInstallers(ClientInstallersList alClientInstallersList, ClientsList AffectedClients)
        {
            lock (m_oLockObject)
            {
                DbConnection pplusConn = GetDBConnection();

                bool bResults = AddClientInstallers(alClientInstallersList, AffectedClients, pplusConn);
                CloseDBConnection(pplusConn);
                return bResults;
            }


        }

        /// <summary>
        /// Deletes every row in Installers on the given connection, with no filter.
        /// </summary>
        private void DeleteInstallers(DbConnection pplusConn)
        {
            string sSql = "DELETE FROM Installers";

            DbCommand cmd;
            cmd = DBFactory.GetCommand(m_eCenterpointDBType, sSql, pplusConn);
            cmd.ExecuteNonQuery();
        }


        /// <summary>
        /// GetClientListSQL supplies the parenthesised list that follows IN; the command is
        /// disposed after it runs.
        /// </summary>
        private void DeleteClientInstallers(ClientsList ClientsToDelete, DbConnection pplusConn)
        {
            string sSql = "DELETE FROM ClientsToInstallers WHERE ClientID IN " + GetClientListSQL(ClientsToDelete);

            using (DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sSql, pplusConn))
            {
                cmd.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Returns true when at least one ClientsToInstallers row exists for the client.
        /// </summary>
        public bool GetWhetherClientAssociatedWithInstaller(Guid gClientID)
        {
            lock (m_oLockObject)
            {
                bool bReturn = false;
                DbCommand cmd = null;
                DbConnection pplusConn = GetDBConnection();

                // Only the two SQL Server providers and SQLite are handled; any other provider leaves
                // cmd null, so the next line throws. The cases differ only in TOP/LIMIT syntax.
                switch (m_eCenterpointDBType)
                {
                    case DataProviderType.SQLCE:
                        // The GUID is written as a quoted literal from Guid.ToString, which gives
                        // the hyphenated 36-character form, rather than through
                        // SQLHelper.GetGuidSyntax.
                        cmd = DBFactory.GetCommand(m_eCenterpointDBType, "SELECT TOP 1 1 FROM ClientsToInstallers WHERE ClientID = '" + gClientID.ToString() + "'", pplusConn);
                        break;

                    case DataProviderType.SqlServer:
                        cmd = DBFactory.GetCommand(m_eCenterpointDBType, "SELECT TOP (1) 1 FROM ClientsToInstallers WHERE ClientID = '" + gClientID.ToString() + "'", pplusConn);
                        break;

                    case DataProviderType.SQLite:
                        cmd = DBFactory.GetCommand(m_eCenterpointDBType, "SELECT 1 FROM ClientsToInstallers WHERE ClientID = '" + gClientID.ToString() + "' LIMIT 1", pplusConn);
                        break;
                }
                cmd.CommandType = CommandType.Text;
                DbDataReader rdr = cmd.ExecuteReader();

                // One Read is enough, because any returned row means an association exists.
                if (rdr.Read())
                    bReturn = true;

                rdr.Close();
                CloseDBConnection(pplusConn);
                return bReturn;
            }
        }

        //Get Client Installer charges
        public ClientInstallersList GetInstallerClientCharges(Guid gClientID)
        {
            // Returns every installer charge row for the client. The list is empty when there are
            // none.
            lock (m_oLockObject)
            {
                string sSql;
                DbConnection pplusConn = GetDBConnection();

                DbDataReader rdr;


                ClientInstallersList alInstallerCharges = new ClientInstallersList();
                ClientInstallers ClientInstallerCharges = null;

                sSql = "select CTI.* from ClientsToInstallers CTI " +
                    " WHERE CTI.ClientID = '" + gClientID.ToString() + "'";

                DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sSql, pplusConn);
                cmd.CommandType = CommandType.Text;

                rdr = cmd.ExecuteReader();

                while (rdr.Read())
                {
                    ClientInstallerCharges = new ClientInstallers();
                    // ClientID comes from the argument instead of the row, because the query
                    // already filters on it.
                    ClientInstallerCharges.ClientID = gClientID;
                    // Cast directly with no null check, so the column must hold a value that the
                    // provider returns as a Guid.
                    ClientInstallerCharges.InstallerID = (System.Guid)rdr["InstallerID"];

                    // A null charge becomes 0.0, so a stored null and a stored zero read back the
                    // same. The two charge columns below follow the same rule.
                    if (rdr["Charge"] != DBNull.Value)
                        ClientInstallerCharges.Charge = Convert.ToDouble(rdr["Charge"]);
                    else
                        ClientInstallerCharges.Charge = 0.0;

                    if (rdr["CustomerCharge"] != DBNull.Value)
                        ClientInstallerCharges.CustomerCharge = Convert.ToDouble(rdr["CustomerCharge"]);
                    else
                        ClientInstallerCharges.CustomerCharge = 0.0;

                    if (rdr["ManufacturerCharge"] != DBNull.Value)
                        ClientInstallerCharges.ManufacturerCharge = Convert.ToDouble(rdr["ManufacturerCharge"]);
                    else
                        ClientInstallerCharges.ManufacturerCharge = 0.0;

                    if (rdr["InstallerType"] != DBNull.Value)
                        ClientInstallerCharges.InstallerType = (InstallationLineType)(int)Int16.Parse(rdr["InstallerType"].ToString());
                    else
                        ClientInstallerCharges.InstallerType = InstallationLineType.Plain;

                    alInstallerCharges.Add(ClientInstallerCharges);
                }

                CloseDBConnection(pplusConn);
                return alInstallerCharges;
            }
        }

        /// <summary>
        /// Returns the Installation value from the client's Clients row, or 0 when no row matches
        /// or the column is null.
        /// </summary>
        public int GetClientInstallation(Guid ClientID)
        {
            lock (m_oLockObject)
            {
                string sSql;
                DbConnection pplusConn = GetDBConnection();

                DbDataReader rdr;

                int iReturn = 0;


                sSql = "Select Installation from Clients where ClientID = '" + ClientID.ToString() + "'";

                DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sSql, pplusConn);
                cmd.CommandType = CommandType.Text;
                rdr = cmd.ExecuteReader();

                // Every row is read, so if several rows matched, the last non-null value would be
                // the one returned.
                while (rdr.Read())
                {
                    if (rdr["Installation"] != DBNull.Value)
                        iReturn = Convert.ToInt32(rdr["Installation"]);
                }
                CloseDBConnection(pplusConn);

                return iReturn;
            }
        }
        #endregion

        #region pricing
        /// <summary>
        /// Get the metal markup effective dates for the given clientID, oldest first. 
        /// </summary>
        public List<DateTime> GetMarkupEffectiveDates(Guid clientID)
        {
            // The dates come back oldest first because of the ORDER BY in the query.
            List<DateTime> results = new List<DateTime>();

            // The connection is built from the pricing settings m_sPricing, m_sPricingAccessKey
            // and m_sDataBasePath. It is opened here and disposed by the using block.
            using (IDbConnection conn = clsDataAccessStatic.GetSQLToAccessDBConnection(m_oAppConfig, m_sPricing, m_sPricingAccessKey, m_sDataBasePath))
            {
                conn.Open();

                // The provider type is taken from this connection instead of m_eCenterpointDBType,
                // so the GUID literal matches whatever provider the pricing connection uses.
                DataProviderType type = DBFactory.GetDataProviderTypeFromConnection(conn);

                using (DbCommand cmd = DBFactory.GetCommand("SELECT EffectiveDate FROM MetaMarkupEffectiveDate where ClientID = " + SQLHelper.GetGuidSyntax(type, clientID) + " ORDER BY EffectiveDate ASC", conn))
                {
                    cmd.CommandType = CommandType.Text;

                    using (DbDataReader rdr = cmd.ExecuteReader())
                    {
                        while (rdr.Read())
                        {
                            // Null dates are skipped, so the list can be shorter than the number
                            // of matching rows.
                            if (rdr["EffectiveDate"] != DBNull.Value)
                                results.Add((DateTime)rdr["EffectiveDate"]);
                        }
                    }
                }
            }
            return results;
        }
        #endregion

        #region Color Code related

        /// <summary>
        /// Builds the WHERE clause from a color type and an optional search. For example, ("CS1",
        /// "Description", "Blue*") gives (ColorType = 'PR' OR ColorType = 'SC') and Description
        /// Like 'Blue%'.
        /// </summary>
        public ColorCodeList GetColorCodes(string ColorCodeType, string Field, string SearchString)
        {

            ColorCodeList results = new ColorCodeList();
            using (IDbConnection conn = clsDataAccessStatic.GetSQLToAccessDBConnection(m_oAppConfig, m_sColorCodes, m_sColorCodesAccessKey, m_sDataBasePath))
            {
                conn.Open();
                string sSql = "select ID, ColorCode, Description, ColorFlag, ColorType from ColorCodes where ";
                bool bAddedWhere = false;

                // The upper-cased value only picks the case. CS1 maps to types PR and SC, and CS2
                // maps to EW and E2. Any other value of up to two characters is used as given, so
                // "pr" is compared with 'pr'.
                switch (ColorCodeType.ToUpper())
                {
                    case "CS1":
                        sSql += " (ColorType = 'PR' OR ColorType = 'SC') ";
                        bAddedWhere = true;
                        break;
                    case "CS2":
                        sSql += " (ColorType = 'EW' OR ColorType = 'E2') ";
                        bAddedWhere = true;
                        break;
                    default:
                        if (ColorCodeType.Length <= 2)
                        {
                            // Doubling single quotes keeps a quote inside the value within the SQL
                            // string literal.
                            sSql += " (ColorType = '" + ColorCodeType.Replace("'", "''") + "') ";
                            bAddedWhere = true;
                        }
                        break;
                }


                // An empty SearchString adds no search condition, leaving only the type filter.
                if (SearchString != String.Empty)
                {
                    // The type filter and the search are joined with AND only when a type
                    // condition was written.
                    if (bAddedWhere)
                        sSql += " and ";

                    // Field is used as a column name only if it consists of word characters and
                    // dots, such as "Description" or "ColorCodes.Description". Anything else falls
                    // back to ColorCode.
                    if (!String.IsNullOrEmpty(Field) && Regex.IsMatch(Field, @"^[\w.]+$"))
                        sSql += " " + Field + " ";
                    else
                        sSql += " ColorCode ";

                    // Asterisks act as wildcards: "RED*" becomes Like 'RED%'. Without an asterisk
                    // the match is exact equality.
                    if (SearchString.Contains("*"))
                    {
                        SearchString = SearchString.Replace("*", "%");
                        sSql += " Like '" + SearchString.Replace("'", "''") + "'";
                    }
                    else
                        sSql += " = '" + SearchString.Replace("'", "''") + "'";
                }
                // This DBFactory.GetCommand overload takes no provider type, unlike the calls that
                // use m_eCenterpointDBType.
                using (DbCommand cmd = DBFactory.GetCommand(sSql, conn))
                {
                    cmd.CommandType = CommandType.Text;

                    using (DbDataReader rdr = cmd.ExecuteReader())
                    {
                        while (rdr.Read())
                        {
                            ColorCode myCode = new ColorCode();
                            // A null column leaves the matching ColorCode property at its default.
                            if (rdr["ID"] != DBNull.Value) myCode.ID = int.Parse(rdr["ID"].ToString());
                            if (rdr["ColorCode"] != DBNull.Value) myCode.Code = rdr["ColorCode"].ToString();
                            if (rdr["Description"] != DBNull.Value) myCode.Description = rdr["Description"].ToString();
                            if (rdr["ColorType"] != DBNull.Value) myCode.ColorType = rdr["ColorType"].ToString();
                            results.Add(myCode);
                        }
                    }
                }
            }
            return results;
        }

        #endregion

        #region Reason Code related
        /// <summary>
        /// Applicaiton Tables : Reason Codes
        /// Retreives all the reason codes from the server based on the given filter values
        /// </summary>
        /// <returns>ReasonCodeList</returns>
        public ReasonCodeList GetReasonCodes(bool OnlyActive, bool OnCreditMemo, bool OnReturns, bool OnOrderEntry, bool OnService, bool AllowDeleted)
        {
            DbConnection pplusConn = GetDBConnection();

            ReasonCodeList ReasonCodes = new ReasonCodeList();
            bool bSqlHasWhere = false;

            string sSql = String.Empty;
            // The four base queries come from OnlyActive and AllowDeleted. bSqlHasWhere is set
            // true only for the last query, which has no WHERE clause, and the code below then
            // adds " WHERE " when it is true.
            if (OnlyActive && !AllowDeleted)
                sSql = "SELECT ReasonCodes.* FROM ReasonCodes WHERE IsActive = 1 AND Deleted = 0";
            else if (OnlyActive)
                sSql = "SELECT ReasonCodes.* FROM ReasonCodes WHERE IsActive = 1";
            else if (!AllowDeleted)
                sSql = "SELECT ReasonCodes.* FROM ReasonCodes WHERE Deleted = 0";
            else
            {
                sSql = "SELECT ReasonCodes.* FROM ReasonCodes";
                bSqlHasWhere = true;
            }

            string sFilter = String.Empty;
            // Each selected usage adds "column = 1 OR", so a code matches if it is allowed on any
            // of the selected usages. With no usage selected, no usage filter is applied.
            if (OnCreditMemo) sFilter += " AllowOnCreditMemo = 1 OR";
            if (OnReturns) sFilter += " AllowOnReturns = 1 OR";
            if (OnOrderEntry) sFilter += " AllowOnOrderEntry = 1 OR";
            if (OnService) sFilter += " AllowOnService = 1 OR";

            if (sFilter != String.Empty)
            {
                // Example: OnCreditMemo and OnService give " AllowOnCreditMemo = 1 OR
                // AllowOnService = 1 OR", which trims to " AllowOnCreditMemo = 1 OR AllowOnService
                // = 1 ". The parentheses in the AND branch keep these ORs from binding with the
                // base conditions.
                sFilter = sFilter.Substring(0, sFilter.Length - 2); //Truncate the last 'OR'
                if (bSqlHasWhere)
                    sSql = sSql + " WHERE " + sFilter;
                else
                    sSql = sSql + " AND (" + sFilter + ")";
            }
            // The results are sorted by Code regardless of which filters apply.
            sSql += " ORDER BY Code ASC";

            DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sSql, pplusConn);
            cmd.CommandType = CommandType.Text;
            DbDataReader rdr = cmd.ExecuteReader();
            while (rdr.Read())
            {
                ReasonCode code = new ReasonCode();
                // ID is parsed without a null check; every other column is optional.
                code.ID = int.Parse(rdr["ID"].ToString());
                if (rdr["Code"] != DBNull.Value) code.Code = rdr["Code"].ToString();
                if (rdr["Description"] != DBNull.Value) code.Description = rdr["Description"].ToString();
                // Dates are parsed from their string form with DateTime.Parse, which uses the
                // current culture.
                if (rdr["StartDate"] != DBNull.Value) code.StartDate = DateTime.Parse(rdr["StartDate"].ToString());
                if (rdr["EndDate"] != DBNull.Value) code.EndDate = DateTime.Parse(rdr["EndDate"].ToString());
                // Flag columns are parsed as integers and then converted: "0" gives false, and any
                // other integer such as "1" gives true. Text like "True" would make int.Parse
                // throw. The same rule applies to every flag below.
                if (rdr["AllowOnCreditMemo"] != DBNull.Value) code.AllowOnCreditMemo = Convert.ToBoolean(int.Parse(rdr["AllowOnCreditMemo"].ToString()));
                if (rdr["AllowOnReturns"] != DBNull.Value) code.AllowOnReturns = Convert.ToBoolean(int.Parse(rdr["AllowOnReturns"].ToString()));
                if (rdr["AllowOnOrderEntry"] != DBNull.Value) code.AllowOnOrderEntry = Convert.ToBoolean(int.Parse(rdr["AllowOnOrderEntry"].ToString()));
                if (rdr["AllowOnService"] != DBNull.Value) code.AllowOnService = Convert.ToBoolean(int.Parse(rdr["AllowOnService"].ToString()));
                // DiscountPct is parsed from its string form with double.Parse, which uses the
                // current culture.
                if (rdr["DiscountPct"] != DBNull.Value) code.DiscountPct = double.Parse(rdr["DiscountPct"].ToString());
                if (rdr["DiscountType"] != DBNull.Value) code.DiscountType = rdr["DiscountType"].ToString();
                if (rdr["MfgDateRequired"] != DBNull.Value) code.MfgDateRequired = Convert.ToBoolean(int.Parse(rdr["MfgDateRequired"].ToString()));
                if (rdr["ReferenceRequired"] != DBNull.Value) code.ReferenceRequired = Convert.ToBoolean(int.Parse(rdr["ReferenceRequired"].ToString()));
                if (rdr["GLCode"] != DBNull.Value) code.GLCode = rdr["GLCode"].ToString();
                if (rdr["CommentRequired"] != DBNull.Value) code.CommentRequired = Convert.ToBoolean(int.Parse(rdr["CommentRequired"].ToString()));
                if (rdr["IsActive"] != DBNull.Value) code.IsActive = Convert.ToBoolean(int.Parse(rdr["IsActive"].ToString()));
                if (rdr["Deleted"] != DBNull.Value) code.Deleted = Convert.ToBoolean(int.Parse(rdr["Deleted"].ToString()));

                ReasonCodes.Add(code);
            }
            rdr.Close();
            CloseDBConnection(pplusConn);
            return ReasonCodes;
        }
        /// <summary>
        /// Applicaiton Tables : Reason Codes
        /// Add the given set of reason code to server
        /// </summary>
        /// <returns>bool</returns>
        public bool AddReasonCodes(ReasonCodeList rcl, DbConnection Connection)
        {
            // Every existing reason code is deleted first, so after a run that does not throw, the
            // table holds exactly the codes in rcl.
            this.DeleteReasonCodes(Connection);
            // "where 1=0" returns no rows, so Fill only loads the schema and produces an empty
            // table to add new rows to.
            DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, "Select * from ReasonCodes where 1=0", Connection);
            cmd.CommandType = CommandType.Text;
            using (DbDataAdapter daptr = DBFactory.GetDataAdapter(m_eCenterpointDBType, cmd))
            {
                DataSet ds = new DataSet();
                // Populate DataAdapter with standard Insert, Update and Delete commands.
                DBFactory.BuildCommand(m_eCenterpointDBType, daptr);

                // AddWithKey also loads primary-key information into the DataSet schema.
                daptr.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                daptr.Fill(ds, "ReasonCodes");

                foreach (ReasonCode code in rcl)
                {
                    DataRow row = ds.Tables[0].NewRow();
                    // The ID is written explicitly from each code rather than left to the
                    // database.
                    row["ID"] = code.ID;
                    row["Code"] = code.Code;
                    row["Description"] = code.Description;
                    row["StartDate"] = code.StartDate;
                    row["EndDate"] = code.EndDate;
                    row["AllowOnCreditMemo"] = code.AllowOnCreditMemo;
                    row["AllowOnReturns"] = code.AllowOnReturns;
                    row["AllowOnOrderEntry"] = code.AllowOnOrderEntry;
                    row["AllowOnService"] = code.AllowOnService;
                    row["DiscountPct"] = code.DiscountPct;
                    row["DiscountType"] = code.DiscountType;
                    row["MfgDateRequired"] = code.MfgDateRequired;
                    row["ReferenceRequired"] = code.ReferenceRequired;
                    row["GLCode"] = code.GLCode;
                    row["CommentRequired"] = code.CommentRequired;
                    row["IsActive"] = code.IsActive;
                    row["Deleted"] = code.Deleted;
                    ds.Tables[0].Rows.Add(row);
                    // Update runs once per code. After each call, the rows already sent are
                    // accepted as unchanged, so each call inserts only the row just added.
                    daptr.Update(ds, "ReasonCodes");
                }
            }
            return true;
        }

        /// <summary>
        /// Serialises with other methods that lock m_oLockObject, and owns the connection for the
        /// call.
        /// </summary>
        public bool AddReasonCodes(ReasonCodeList rcl)
        {
            lock (m_oLockObject)
            {
                DbConnection pplusConn = GetDBConnection();

                bool bResults = AddReasonCodes(rcl, pplusConn);
                CloseDBConnection(pplusConn);
                return bResults;
            }
        }

        /// <summary>
        /// Deletes every row in ReasonCodes with no filter; AddReasonCodes relies on this before it
        /// inserts.
        /// </summary>
        private void DeleteReasonCodes(DbConnection pplusConn)
        {
            string sSql = "delete from ReasonCodes";
            DbCommand cmd;
            cmd = DBFactory.GetCommand(m_eCenterpointDBType, sSql, pplusConn);
            cmd.ExecuteNonQuery();
        }
        #endregion
        #region ResponsibilityCode related
        /// <summary>
        /// Applicaiton Tables : Responsibility Codes
        /// Retreives all the responsibility codes
        /// </summary>
        /// <returns>ResponsibilityCodeList</returns>
        public ResponsibilityCodeList GetResponsibilityCodes()
        {
            // Returns every responsibility code, unfiltered and in whatever order the database
            // returns them. Rows are mapped with the same null and flag rules as reason codes.
            DbConnection pplusConn = GetDBConnection();

            ResponsibilityCodeList ResponsibilityCodes = new ResponsibilityCodeList();
            string sSql = "SELECT ResponsibilityCodes.* FROM ResponsibilityCodes";

            DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sSql, pplusConn);
            cmd.CommandType = CommandType.Text;
            DbDataReader rdr = cmd.ExecuteReader();
            while (rdr.Read())
            {
                ResponsibilityCode code = new ResponsibilityCode();
                code.ID = int.Parse(rdr["ID"].ToString());
                if (rdr["Code"] != DBNull.Value) code.Code = rdr["Code"].ToString();
                if (rdr["Description"] != DBNull.Value) code.Description = rdr["Description"].ToString();
                if (rdr["StartDate"] != DBNull.Value) code.StartDate = DateTime.Parse(rdr["StartDate"].ToString());
                if (rdr["EndDate"] != DBNull.Value) code.EndDate = DateTime.Parse(rdr["EndDate"].ToString());
                if (rdr["AllowOnOrderMgmt"] != DBNull.Value) code.AllowOnOrderMgmt = Convert.ToBoolean(int.Parse(rdr["AllowOnOrderMgmt"].ToString()));
                
                ResponsibilityCodes.Add(code);
            }
            rdr.Close();
            CloseDBConnection(pplusConn);
            return ResponsibilityCodes;
        }

        #endregion
        #region Disclaimer Related
        /// <summary>
        /// Returns the disclaimer text for the given ID, or an empty string when no row matches or
        /// the text is null.
        /// </summary>
        public string GetClientDisclaimer(int id)
        {
            lock (m_oLockObject)
            {
                string sSql;
                DbDataReader rdr;
                string retVal = String.Empty;

                DbConnection pplusConn = GetDBConnection();

                // The integer ID is concatenated as its decimal text, for example 12 becomes "ID =
                // 12".
                sSql = "SELECT disclaimer from clientdisclaimers where ID = " + id;

                DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sSql, pplusConn);
                cmd.CommandType = CommandType.Text;
                rdr = cmd.ExecuteReader();

            

                if (rdr.Read())
                {
                    if (!rdr.IsDBNull(0))
                        retVal = rdr.GetString(0);
                }
                rdr.Close();
                CloseDBConnection(pplusConn);

                return retVal;
            }

        }

        /// <summary>
        /// Returns an id and title pair for each disclaimer of the client, for callers that need
        /// the list without the disclaimer text.
        /// </summary>
        public NameIDList GetDisclaimersForClientLimitedInfo(Guid clientID)
        {
            lock (m_oLockObject)
            {
                string sSql;
                DbDataReader rdr;
                NameIDList retVal = new NameIDList();

                DbConnection pplusConn = GetDBConnection();

                sSql = "SELECT id, title from clientdisclaimers where clientid = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, clientID);

                DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sSql, pplusConn);
                cmd.CommandType = CommandType.Text;
                rdr = cmd.ExecuteReader();

                while (rdr.Read())
                {
                    NameID ni = new NameID();
                    ni.ID = Convert.ToInt32(rdr[0]);
                    // The title is read without a null check, so a null title would throw here.
                    ni.Name = rdr.GetString(1);
                    retVal.Add(ni);
                }
                rdr.Close();
                CloseDBConnection(pplusConn);

                return retVal;
            }
        }

        /// <summary>
        /// Returns the ID of the client's default disclaimer, or 0 when none is marked. If several
        /// are marked, only the first row read is used.
        /// </summary>
        public int GetDefaultDisclaimerForClient(Guid clientID)
        {
            lock (m_oLockObject)
            {
                string sSql;
                DbDataReader rdr;
                int retVal = 0;

                DbConnection pplusConn = GetDBConnection();

                sSql = "SELECT ID from clientdisclaimers where clientid = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, clientID) + " and isdefault = 1";

                DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sSql, pplusConn);
                cmd.CommandType = CommandType.Text;
                rdr = cmd.ExecuteReader();

                if (rdr.Read())
                {
                    retVal = Convert.ToInt32(rdr[0]);
                }
                rdr.Close();
                CloseDBConnection(pplusConn);

                return retVal;
            }
        }

        /// <summary>
        /// First calls DeleteClientDisclaimersForUser with clientID and this.UserID on the same
        /// connection. Then, for each disclaimer, it updates or inserts the ClientDisclaimers row
        /// by ID and writes the disclaimer text through UpdateClientDisclaimer.
        /// </summary>
        public bool AddClientDisclaimers(WeltaRia.WebCommon.ClientDisclaimerList lstDisclaimers, Guid clientID, DbConnection Connection)
        {

            this.DeleteClientDisclaimersForUser(clientID, this.UserID, Connection);
            foreach (WeltaRia.WebCommon.ClientDisclaimer code in lstDisclaimers)
            {
                string sqlToGetClientDisclaimers = "Select * from ClientDisclaimers where ID = " + code.ID;
               
                DbCommand cmdClietDisclaimers = DBFactory.GetCommand(m_eCenterpointDBType, sqlToGetClientDisclaimers, Connection);
                cmdClietDisclaimers.CommandType = CommandType.Text;
                using(DbDataAdapter daptr = DBFactory.GetDataAdapter(m_eCenterpointDBType, cmdClietDisclaimers))
                {

                    DataSet ds = new DataSet();
                    // Populate DataAdapter with standard Insert, Update and Delete commands.
                    DBFactory.BuildCommand(m_eCenterpointDBType, daptr);

                    daptr.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                    daptr.Fill(ds, "ClientDisclaimers");
                    DataRow row;

                    // The result of the fetch by ID decides the action: no row means a new row is
                    // inserted, otherwise the existing row is edited in place.
                    if (ds.Tables[0].Rows.Count == 0)
                    {
                        row = ds.Tables[0].NewRow();
                    }
                    else
                    {
                        row = ds.Tables[0].Rows[0];
                    }
                    // On an existing row, ID is rewritten with the same value it was selected by.
                    row["ID"] = code.ID;
                    row["ClientID"] = code.ClientID;
                    row["Title"] = code.Title;
                    // IsDefault is stored as 1 or 0.
                    row["IsDefault"] = Convert.ToInt32(code.IsDefault);
                    // The count is still 0 for a new row, because NewRow does not attach the row
                    // to the table; this adds it.
                    if (ds.Tables[0].Rows.Count == 0)
                        ds.Tables[0].Rows.Add(row);

                    // Depending on the row's state, Update issues the insert or update command
                    // that BuildCommand generated.
                    daptr.Update(ds, "ClientDisclaimers");
                }
                // The disclaimer text is written separately, after its row has been saved, on the
                // same connection.
                this.UpdateClientDisclaimer(code.Disclaimer, code.ID, Connection);
            }
            return true;
        }

        /// <summary>
        /// Serialises with other methods that lock m_oLockObject, and owns the connection for the
        /// call.
        /// </summary>
        public bool AddClientDisclaimers(WeltaRia.WebCommon.ClientDisclaimerList lstDisclaimers, Guid clientID)
        {
            lock (m_oLockObject)
            {
                DbConnection pplusConn = GetDBConnection();

                bool bResults = AddClientDisclaimers(lstDisclaimers, clientID, pplusConn);
                CloseDBConnection(pplusConn);
                return bResults;
            }

        }

        #endregion
    }
}
