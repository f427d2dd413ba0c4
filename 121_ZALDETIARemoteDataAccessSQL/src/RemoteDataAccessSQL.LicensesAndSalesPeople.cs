/*
 * Reads and writes SQL Server data for licenses, brand PK versions, nomenclature test answers,
 * users, shipping zones, client tax codes and sales representatives. Each public member passes a
 * lambda to m_oRetry.ExecuteWithRetry, which supplies an open connection and, in the two-argument
 * form, a transaction. Several public methods forward that connection to a private overload that
 * runs the query, so the same logic can also run inside another caller's transaction. Reads turn
 * rows into list types or a DataSet. The three save methods write inside the transaction and then
 * call UpdateUsersLastServerUpdate on the same connection and transaction. Only after the wrapper
 * returns do they send an integration update, and only when the matching sync setting is on. Many
 * methods also hold m_oLockObject, which serializes them against other code that locks it.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using System.Data.SqlClient;
using System.Data.Common;
using System.Text;
using System.Xml.Serialization;

//ZALDETIA Assemblies
using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary;
using ZALDETIA.User;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.Scheduling;
using FENMERO.ParadigmSqlRetry.SqlServer;


namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        // L3 LICENSE STUFF

        /// <summary>
        /// Returns the license data for each license the ERP Interface service has.
        /// </summary>
        /// <returns></returns>
        public GuidIntList GetLicenses()
        {
            // The list is created inside the lambda, so every run of the lambda through the
            // wrapper starts from an empty list instead of appending to rows from an earlier run.
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                GuidIntList guidIntList = new GuidIntList();

                using (SqlCommand oCmd = new SqlCommand("GetLicenses", conn)) //same DB instance = no transaction to make for this
                {
                    oCmd.CommandType = CommandType.StoredProcedure;
                    using (SqlDataReader dataToRead = oCmd.ExecuteReader())
                    {
                        while (dataToRead.Read())
                        {
                            GuidInt gi = new GuidInt();
                            // Each row yields one GuidInt, pairing ApplicationID as GuidKey with
                            // LicenseID as IntKey.
                            gi.GuidKey = (Guid)dataToRead["ApplicationID"];
                            gi.IntKey = (int)dataToRead["LicenseID"];
                            guidIntList.Add(gi);
                        }
                    }
                }

                return guidIntList;
            });
        }

        /// <summary>
        /// Returns a GUID-Int list, with the GUID being the Client ID and Int being the License ID
        /// </summary>
        /// <returns></returns>
        public GuidIntList GetClientsToLicenses(Guid userID)
        {
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                GuidIntList guidIntList = new GuidIntList();

                using (SqlCommand oCmd = new SqlCommand("GetClientsToLicenses", conn))
                {
                    oCmd.CommandType = CommandType.StoredProcedure;
                    // The user ID is the only parameter, so which client and license rows come
                    // back depends entirely on how the stored procedure filters by it.
                    oCmd.Parameters.Add(new SqlParameter("@userID", userID));
                    using (SqlDataReader dataToRead = oCmd.ExecuteReader())
                    {
                        while (dataToRead.Read())
                        {
                            GuidInt gi = new GuidInt();
                            gi.GuidKey = (Guid)dataToRead["ClientID"];
                            gi.IntKey = (int)dataToRead["LicenseID"];
                            guidIntList.Add(gi);
                        }
                    }
                }

                return guidIntList;
            });
        }

        /// <summary>
        /// This public entry opens a retried connection with a transaction and delegates to the
        /// private overload. GetBrandPKVersions reuses that overload inside its own transaction.
        /// </summary>
        public override CPBrandList GetBrandLimitedInfo(int ConfiguratorType, int PKVersion)
        {
            return m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                return GetBrandLimitedInfo(ConfiguratorType, PKVersion, conn, trans);
            });
        }

        private CPBrandList GetBrandLimitedInfo(int ConfiguratorType, int PKVersion, SqlConnection conn, SqlTransaction trans)
        {
            // Columns are read by ordinal below, so the SELECT order BrandID, BrandName,
            // BrandPKVersion must stay as written.
            string sQuery = @"SELECT BrandID, BrandName, BrandPKVersion FROM BrandVersions WHERE ConfiguratorType = @ConfiguratorType AND PKVersion = @PKVersion";

            CPBrandList oList = new CPBrandList();

            using (SqlCommand oCmd = new SqlCommand(sQuery, conn, trans))
            {
                oCmd.Parameters.AddWithValue("@ConfiguratorType", ConfiguratorType);
                oCmd.Parameters.AddWithValue("@PKVersion", PKVersion);
                using (SqlDataReader dr = oCmd.ExecuteReader())
                {
                    while (dr.Read())
                    {
                        CPBrand oBrand = new CPBrand();
                        // GetInt32 and GetString throw on NULL, so all three columns must be
                        // non-null for every matching row.
                        oBrand.BrandID = dr.GetInt32(0);
                        oBrand.DisplayName = dr.GetString(1);
                        oBrand.BrandPKVersion = dr.GetInt32(2);

                        oList.Add(oBrand);
                    }
                }
            }

            return oList;
        }

        /// <summary>
        /// Wraps the private overload in a retried transaction so the brand lookup and the map
        /// building share one connection.
        /// </summary>
        public override Dictionary<int, int> GetBrandPKVersions(int ConfiguratorType, int PKVersion)
        {
            return m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                return GetBrandPKVersions(ConfiguratorType, PKVersion, conn, trans);
            });
        }

        private Dictionary<int, int> GetBrandPKVersions(int ConfiguratorType, int PKVersion, SqlConnection conn, SqlTransaction trans)
        {
            //Default PK version if none is set
            Dictionary<int, int> dicPKVersions = new Dictionary<int, int>();

            foreach (CPBrand oBrand in GetBrandLimitedInfo(ConfiguratorType, PKVersion, conn, trans))
            {
                // Dictionary.Add throws if the query returns the same BrandID twice, so BrandID is
                // expected to be unique for a given ConfiguratorType and PKVersion.
                dicPKVersions.Add(oBrand.BrandID, oBrand.BrandPKVersion);
            }

            // With no matching brands, a single entry keyed 0 carries the requested PKVersion, so
            // the result always has at least one entry. For example, PKVersion 5 with no rows
            // yields {0: 5}, while rows (3, 7) and (4, 8) yield {3: 7, 4: 8} with no key 0.
            if (dicPKVersions.Count == 0)
            {
                dicPKVersions.Add(0, PKVersion);
            }

            return dicPKVersions;
        }

        /// <summary>
        /// Runs the private overload on a retried connection without a transaction.
        /// </summary>
        public override NomenclaturePKTestResultData GetNomenclatureTestResultData(int PKTestId)
        {
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                return GetNomenclatureTestResultData(PKTestId, conn);
            });
        }

        private NomenclaturePKTestResultData GetNomenclatureTestResultData(int PKTestId, SqlConnection conn)
        {

            // Rows are loaded into a DataTable first, so the reader is closed before the
            // projection below runs.
            using (var dt = new DataTable())
            {
                var sQuery = "SELECT PKTestGroupID, PKTestID, Question, Answer, ProductSearchVersion FROM PKTestNomenclature WHERE PKTestID = @TestID";
                // The query has no ORDER BY, so answers follow whatever row order the server
                // returns.
                using (var cmd = CreateCommand(conn, sQuery, CommandType.Text, null))
                {
                    cmd.Parameters.AddWithValue("@TestID", PKTestId);
                    using (var dr = cmd.ExecuteReader())
                        dt.Load(dr);
                }

                // The three lists are filled in lockstep, one element per row. Index i in
                // Questions, NomenclatureAnswers and NomenclatureAnswerVersion therefore comes
                // from the same row.
                var aResults = new NomenclaturePKTestResultData();

                // Field<string> returns null for a NULL column, so any of the three lists can
                // receive a null entry.
                foreach (var row in dt.AsEnumerable()
                    .Select(row => new
                    {
                        Question = row.Field<string>("Question"),
                        Answer = row.Field<string>("Answer"),
                        ProductSearchVersion = row.Field<string>("ProductSearchVersion")
                    }))
                {
                    aResults.Questions.Add(row.Question);
                    aResults.NomenclatureAnswers.Add(row.Answer);
                    aResults.NomenclatureAnswerVersion.Add(row.ProductSearchVersion);
                }

                return aResults;
            }
        }

        public override clsUserList GetUsersFromIDs(List<Guid> UserIDs)
        {
            // The lock serializes this method with every other member that locks m_oLockObject.
            lock(m_oLockObject)
            {
                bool bHaveIDs = false;

                StringBuilder strIDs = new StringBuilder();
                // The IDs are joined into one comma-terminated string that is passed to GetUsers
                // unchanged. For example, two IDs give "first,second," with a trailing comma.
                foreach (Guid UserID in UserIDs)
                {
                    bHaveIDs = true;

                    strIDs.Append(UserID.ToString());
                    strIDs.Append(",");
                }

                // An empty list returns an empty clsUserList without calling GetUsers or touching
                // the database.
                if (!bHaveIDs)
                {
                    return new clsUserList();
                }

                // GetAllUsers calls the same helper with true and an empty string, so the flag and
                // the ID string together select what GetUsers returns.
                return GetUsers(false, strIDs.ToString());
            }
        }

        public override clsUserList GetAllUsers()
        {
            lock(m_oLockObject)
            {
                return GetUsers(true, "");
            }
        }

        /// <summary>
        /// Returns a DataSet whose table named Users holds every column of users and UsersToClients
        /// for the users linked to ClientID, ordered by UserName.
        /// </summary>
        public override DataSet GetUsersForClient(Guid ClientID)
        {
            lock(m_oLockObject)
            {
                return m_oRetry.ExecuteWithRetry((conn) =>
                {
                    using (SqlCommand oCmd = new SqlCommand("select * from users inner join UsersToClients on users.userid = userstoclients.userid where userstoclients.clientid = @ClientID order by users.UserName", conn))
                    {
                        oCmd.CommandType = CommandType.Text;
                        oCmd.Parameters.AddWithValue("@ClientID", ClientID);
                        // The adapter fills the DataSet through the wrapper's connection, and the
                        // filled DataSet is returned with no open reader attached.
                        SqlDataAdapter da = new SqlDataAdapter(oCmd);
                        DataSet ds = new DataSet();
                        da.Fill(ds, "Users");

                        return ds;
                    }
                });
            }
        }

        public override NameGUIDList GetUsersForClientLimitedInfo(Guid ClientID, bool Manufacturer)
        {
            lock (m_oLockObject)
            {
                return m_oRetry.ExecuteWithRetry((conn) =>
                {
                    string sQuery;
                    // Manufacturer callers get every user regardless of client. Other callers get
                    // only users linked to ClientID through UsersToClients. Both queries order by
                    // UserName.
                    if (Manufacturer)
                    {
                        sQuery = "select UserID, UserName from users order by users.UserName";
                    }
                    else
                    {
                        sQuery = "select UserID, UserName from users inner join UsersToClients on users.userid = userstoclients.userid where userstoclients.clientid = @ClientID order by users.UserName";
                    }

                    NameGUIDList Users = new NameGUIDList();

                    using (SqlCommand oCmd = new SqlCommand(sQuery, conn))
                    {
                        oCmd.CommandType = CommandType.Text;
                        // @ClientID is bound in both branches; the manufacturer query simply does
                        // not reference it.
                        oCmd.Parameters.AddWithValue("@ClientID", ClientID);

                        using (SqlDataReader dr = oCmd.ExecuteReader())
                        {
                            while (dr.Read())
                            {
                                NameGUID User = new NameGUID();
                                // Ordinals 0 and 1 match the UserID, UserName select order shared
                                // by both queries.
                                User.ID = dr.GetGuid(0);
                                User.Name = dr.GetString(1);

                                Users.Add(User);
                            }
                        }
                    }

                    return Users;
                });
            }
        }

        public override void SaveShippingZone(ShippingZone sz)
        {

            // The read, the edit, the write and the last-update stamp all run inside one
            // transaction from the wrapper.
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                DataSet myDataSet;
                DataRow oRow;

                bool bExistingRow = false;

                using (SqlCommand dsCommand = new SqlCommand("SELECT ShippingZone.* " +
                    "FROM ShippingZone " +
                    "where ShippingZoneID = @ShippingZoneID", conn, trans))
                {
                    dsCommand.CommandType = CommandType.Text;
                    dsCommand.CommandTimeout = CommandTimeOut;
                    dsCommand.Parameters.AddWithValue("@ShippingZoneID", sz.ShippingZoneID);

                    SqlDataAdapter cmdBuilder = new SqlDataAdapter(dsCommand);
                    // Creating the SqlCommandBuilder attaches it to the adapter. That lets Update
                    // generate the INSERT or UPDATE below, even though customCB is never read.
                    SqlCommandBuilder customCB = new SqlCommandBuilder(cmdBuilder);
                    // AddWithKey brings in the primary key schema during Fill, which the command
                    // builder needs to build the WHERE clause of its UPDATE.
                    cmdBuilder.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                    myDataSet = new DataSet();
                    cmdBuilder.Fill(myDataSet, "ShippingZone");

                    // Zero rows means a new zone: NewRow creates a detached row that becomes an
                    // insert once it is added to the table. Otherwise the fetched row is edited in
                    // place and becomes an update.
                    if (myDataSet.Tables[0].Rows.Count > 0)
                    {
                        oRow = myDataSet.Tables[0].Rows[0];
                        bExistingRow = true;
                    }
                    else
                    {
                        oRow = myDataSet.Tables[0].NewRow();
                        bExistingRow = false;
                    }
                    // load the data row
                    oRow["ShippingZoneID"] = sz.ShippingZoneID;
                    oRow["Name"] = sz.Name;
                    // Blank or whitespace-only notes are stored as NULL. Non-blank notes are
                    // stored untrimmed, so " a " keeps its spaces.
                    if (sz.Notes.Trim().Length > 0)
                    {
                        oRow["Notes"] = sz.Notes;
                    }
                    else
                    {
                        oRow["Notes"] = System.DBNull.Value;
                    }

                    // Only a new row is added to the table, because the fetched row already
                    // belongs to it.
                    if (!bExistingRow)
                    {
                        myDataSet.Tables[0].Rows.Add(oRow);
                    }
                    //write the table to the DB
                    cmdBuilder.Update(myDataSet, "ShippingZone");
                }

                // Runs on the same connection and transaction, so the stamp belongs to the same
                // transaction as the zone write.
                UpdateUsersLastServerUpdate(conn, false, trans);
            });

            //Send Integration Change, if any
            if (AppConfig.DataSyncConfiguration.SyncQuoteHeaderFieldDataToERP)
            {
                // The send runs outside the retried block, after the database work has returned,
                // and only when the quote header sync setting is enabled.
                SendShippingZoneUpdate(sz);
            }
        }

        public override void SaveClientTaxCode(ClientTaxCode taxCode)
        {
            // One batch performs an upsert. If the ID exists, it updates that row and selects the
            // same ID. Otherwise it inserts a row and selects SCOPE_IDENTITY, the identity created
            // by that insert in this scope. Either way the batch returns a single value.
            string sQuery =
                @"  IF EXISTS (SELECT TOP 1 ID FROM ClientsTaxCodes WHERE ID = @ID)
                                BEGIN
	                                UPDATE ClientsTaxCodes SET Name = @Name, City = @City, County = @County, State = @State, GroupOneName = @GroupOneName, 
                                        GroupTwoName = @GroupTwoName, GroupTwoMultiplicative = @GroupTwoMultiplicative, CityRate = @CityRate, 
                                        CountyRate = @CountyRate, StateRate = @StateRate, OtherRate = @OtherRate, TaxExemptType = @TaxExemptType, 
                                        CityGroup = @CityGroup, CountyGroup = @CountyGroup, StateGroup = @StateGroup, OtherGroup = @OtherGroup, 
                                        ShippingTaxableDefault = @ShippingTaxableDefault, HandlingTaxableDefault = @HandlingTaxableDefault,
                                        MiscTaxableDefault = @MiscTaxableDefault, SurTaxRate = @SurTaxRate, SurTaxLimit = @SurTaxLimit, VendorID = @VendorID 
                                    WHERE ID = @ID

	                                SELECT @ID
                                END
                                ELSE
                                BEGIN
	                                INSERT INTO ClientsTaxCodes (Name, City, County, State, GroupOneName, GroupTwoName, GroupTwoMultiplicative, CityRate, CountyRate, 
                                        StateRate, OtherRate, TaxExemptType, CityGroup, CountyGroup, StateGroup, OtherGroup, ShippingTaxableDefault, 
                                        HandlingTaxableDefault, MiscTaxableDefault, SurTaxRate, SurTaxLimit, VendorID)
                                     VALUES (@Name, @City, @County, @State, @GroupOneName, @GroupTwoName, @GroupTwoMultiplicative, @CityRate, @CountyRate, @StateRate,
                                        @OtherRate, @TaxExemptType, @CityGroup, @CountyGroup, @StateGroup, @OtherGroup, @ShippingTaxableDefault, 
                                        @HandlingTaxableDefault, @MiscTaxableDefault, @SurTaxRate, @SurTaxLimit, @VendorID)

	                                SELECT SCOPE_IDENTITY()
                                END";

            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                using (SqlCommand dsCommand = new SqlCommand(sQuery, conn, trans))
                {
                    dsCommand.CommandTimeout = CommandTimeOut;

                    // ID is bound even for a new code; a value that matches no row sends the batch
                    // down the insert branch.
                    dsCommand.Parameters.AddWithValue("ID", taxCode.ID);
                    dsCommand.Parameters.AddWithValue("Name", taxCode.Name.Trim());
                    // City, County and State are trimmed, and an empty or whitespace-only value is
                    // sent as NULL. For example, "  " becomes NULL and " X " becomes "X".
                    dsCommand.Parameters.AddWithValue("City", taxCode.City.Trim().Length > 0 ? (object)taxCode.City.Trim() : System.DBNull.Value);
                    dsCommand.Parameters.AddWithValue("County", taxCode.County.Trim().Length > 0 ? (object)taxCode.County.Trim() : System.DBNull.Value);
                    dsCommand.Parameters.AddWithValue("State", taxCode.State.Trim().Length > 0 ? (object)taxCode.State.Trim() : System.DBNull.Value);
                    // The null-conditional operator makes a null group name NULL, because
                    // null?.Length is null and null > 0 is false. These names are not trimmed, so
                    // a whitespace-only name is stored as it is.
                    dsCommand.Parameters.AddWithValue("GroupOneName", taxCode.GroupOneName?.Length > 0 ? (object)taxCode.GroupOneName : System.DBNull.Value);
                    dsCommand.Parameters.AddWithValue("GroupTwoName", taxCode.GroupTwoName?.Length > 0 ? (object)taxCode.GroupTwoName : System.DBNull.Value);
                    dsCommand.Parameters.AddWithValue("GroupTwoMultiplicative", taxCode.GroupTwoMultiplicative);
                    dsCommand.Parameters.AddWithValue("CityRate", taxCode.CityRate);
                    dsCommand.Parameters.AddWithValue("CountyRate", taxCode.CountyRate);
                    dsCommand.Parameters.AddWithValue("StateRate", taxCode.StateRate);
                    dsCommand.Parameters.AddWithValue("OtherRate", taxCode.OtherRate);
                    dsCommand.Parameters.AddWithValue("TaxExemptType", taxCode.TaxExemptType);
                    // The group and taxable-default values go through Convert.ToInt32, so they
                    // reach the database as integers. For example, a boolean true becomes 1.
                    dsCommand.Parameters.AddWithValue("CityGroup", Convert.ToInt32(taxCode.CityGroup));
                    dsCommand.Parameters.AddWithValue("CountyGroup", Convert.ToInt32(taxCode.CountyGroup));
                    dsCommand.Parameters.AddWithValue("StateGroup", Convert.ToInt32(taxCode.StateGroup));
                    dsCommand.Parameters.AddWithValue("OtherGroup", Convert.ToInt32(taxCode.OtherGroup));
                    dsCommand.Parameters.AddWithValue("ShippingTaxableDefault", Convert.ToInt32(taxCode.ShippingTaxableDefault));
                    dsCommand.Parameters.AddWithValue("HandlingTaxableDefault", Convert.ToInt32(taxCode.HandlingTaxableDefault));
                    dsCommand.Parameters.AddWithValue("MiscTaxableDefault", Convert.ToInt32(taxCode.MiscTaxableDefault));
                    dsCommand.Parameters.AddWithValue("SurTaxRate", taxCode.SurTaxRate);
                    dsCommand.Parameters.AddWithValue("SurTaxLimit", taxCode.SurTaxLimit);
                    // VendorID is null-safe and trimmed: null or whitespace gives NULL, and " V1 "
                    // gives "V1".
                    dsCommand.Parameters.AddWithValue("VendorID", taxCode.VendorID?.Trim().Length > 0 ? (object)taxCode.VendorID.Trim() : System.DBNull.Value);

                    // ExecuteScalar returns the first column of the first row, which is the value
                    // from whichever SELECT ran. SCOPE_IDENTITY comes back as a decimal, hence
                    // Convert.ToInt32 instead of a cast.
                    object objId = dsCommand.ExecuteScalar();
                    if (objId != null)
                    {
                        // The caller's object is updated in place, so after an insert taxCode.ID
                        // holds the new identity before taxCode is passed to the integration send
                        // below.
                        taxCode.ID = Convert.ToInt32(objId);
                    }

                    // The stamp runs inside the same transaction as the upsert.
                    UpdateUsersLastServerUpdate(conn, false, trans);
                }
            });

            //Send Integration Change, if any
            if (AppConfig.DataSyncConfiguration.SyncClientDataToERP)
            {
                // Runs after the retried block and only when client data sync is enabled.
                SendClientTaxCodeUpdate(taxCode);
            }
        }

        public override void SaveSalesPerson(SalesRep salesRep)
        {
            // Follows the same fetch, edit and update pattern as SaveShippingZone, against
            // SalesRep keyed by SalesRepID.
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                DataSet myDataSet;
                DataRow oRow;

                bool bExistingRow = false;

                using (var dsCommand = new SqlCommand("SELECT SalesRep.* " +
                    "FROM SalesRep " +
                    "where SalesRepID = @SalesRepID", conn, trans))
                {
                    dsCommand.CommandType = CommandType.Text;
                    dsCommand.CommandTimeout = CommandTimeOut;
                    dsCommand.Parameters.AddWithValue("@SalesRepID", salesRep.SalesRepID);

                    SqlDataAdapter cmdBuilder = new SqlDataAdapter(dsCommand);
                    SqlCommandBuilder customCB = new SqlCommandBuilder(cmdBuilder);
                    cmdBuilder.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                    myDataSet = new DataSet();
                    cmdBuilder.Fill(myDataSet, "SalesRep");

                    if (myDataSet.Tables[0].Rows.Count > 0)
                    {
                        oRow = myDataSet.Tables[0].Rows[0];
                        bExistingRow = true;
                    }
                    else
                    {
                        oRow = myDataSet.Tables[0].NewRow();
                        bExistingRow = false;
                    }
                    // load the data row
                    oRow["SalesRepID"] = salesRep.SalesRepID;
                    oRow["SalesRepCode"] = salesRep.SalesRepCode;
                    // RepName, Notes and Active each become NULL when blank after trimming, and
                    // are otherwise stored untrimmed.
                    if (salesRep.RepName.Trim().Length > 0)
                    {
                        oRow["RepName"] = salesRep.RepName;
                    }
                    else
                    {
                        oRow["RepName"] = System.DBNull.Value;
                    }
                    if (salesRep.Notes.Trim().Length > 0)
                    {
                        oRow["Notes"] = salesRep.Notes;
                    }
                    else
                    {
                        oRow["Notes"] = System.DBNull.Value;
                    }
                    // Guid.Empty means no linked user and is stored as NULL.
                    if (salesRep.UserID != Guid.Empty)
                    {
                        oRow["UserID"] = salesRep.UserID;
                    }
                    else
                    {
                        oRow["UserID"] = System.DBNull.Value;
                    }
                    if (salesRep.Active.Trim().Length > 0)
                    {
                        oRow["Active"] = salesRep.Active;
                    }
                    else
                    {
                        oRow["Active"] = System.DBNull.Value;
                    }
                    // A territory ID of zero or less means none, so 0 or -1 stores NULL while 3
                    // stores 3.
                    if (salesRep.SalesTerritoryID > 0)
                    {
                        oRow["SalesTerritoryID"] = salesRep.SalesTerritoryID;
                    }
                    else
                    {
                        oRow["SalesTerritoryID"] = System.DBNull.Value;
                    }

                    if (!bExistingRow)
                    {
                        myDataSet.Tables[0].Rows.Add(oRow);
                    }
                    //write the table to the DB
                    cmdBuilder.Update(myDataSet, "SalesRep");
                }

                // The stamp shares the transaction with the SalesRep write.
                UpdateUsersLastServerUpdate(conn, false, trans);
            });

            //Send Integration Change, if any
            if (AppConfig.DataSyncConfiguration.SyncQuoteHeaderFieldDataToERP)
            {
                // Runs after the retried block and only when the quote header sync setting is
                // enabled.
                SendSalesRepUpdate(salesRep);
            }
        }

        public override List<string> GetUsersToSalesRepCodes()
        {
            lock(m_oLockObject)
            {
                return m_oRetry.ExecuteWithRetry((conn) =>
                {
                    List<string> sSalesRepCodes = new List<string>();

                    using (SqlCommand dsCommand = new SqlCommand("SELECT SalesRepCode FROM UsersToSalesRep INNER JOIN SalesRep ON UsersToSalesRep.SalesRepID = SalesRep.SalesRepID WHERE UsersToSalesRep.UserID = @UserID", conn))
                    {
                        dsCommand.CommandType = CommandType.Text;
                        // Codes are looked up for the gUserID field rather than for a parameter.
                        // NULL codes are skipped, so the list holds only non-null strings.
                        dsCommand.Parameters.AddWithValue("@UserID", gUserID);

                        using (var reader = dsCommand.ExecuteReader())
                        {
                            while (reader.Read())
                            {
                                if (!reader.IsDBNull(0))
                                {
                                    sSalesRepCodes.Add(reader.GetString(0));
                                }
                            }
                        }
                    }

                    return sSalesRepCodes;
                });
            }
        }

        public override List<Guid> GetUsersToSalesRepIDs()
        {
            lock(m_oLockObject)
            {
                List<Guid> SalesRepIDs = new List<Guid>();

                // Delegates to GetUsersToSalesRepIDsAndNames, which takes no lock of its own, and
                // keeps only the IDs in the same order.
                foreach (NameGUID SalesRep in GetUsersToSalesRepIDsAndNames())
                {
                    SalesRepIDs.Add(SalesRep.ID);
                }

                return SalesRepIDs;
            }
        }

        public override NameGUIDList GetUsersToSalesRepIDsAndNames()
        {
            // Calls the GetUsersToSalesReps stored procedure for gUserID. Column 0 must be the rep
            // GUID and column 1 its name, and both must be non-null because GetGuid and GetString
            // throw on NULL.
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                NameGUIDList SalesRepResults = new NameGUIDList();
                {
                    using (SqlCommand dsCommand = new SqlCommand())
                    {
                        var sSPName =
                                    "[dbo].GetUsersToSalesReps";

                        dsCommand.CommandText = sSPName;
                        dsCommand.Connection = conn;
                        dsCommand.CommandType = CommandType.StoredProcedure;

                        dsCommand.Parameters.AddWithValue("@UserID", gUserID);

                        using (var reader = dsCommand.ExecuteReader())
                        {
                            while (reader.Read())
                            {
                                NameGUID SalesRep = new NameGUID();
                                SalesRep.ID = reader.GetGuid(0);
                                SalesRep.Name = reader.GetString(1);

                                SalesRepResults.Add(SalesRep);
                            }
                        }
                    }
                }

                return SalesRepResults;
            });
        }		

        public override List<Guid> GetUserIDsForSalesPeople(List<Guid> SalesRepIDs)
        {
            lock(m_oLockObject)
            {
                return m_oRetry.ExecuteWithRetry((conn) =>
                {
                    string sSalesRepIDs;
                    List<Guid> lSalesRepIDs = new List<Guid>();

                    // An empty input list skips the query and returns an empty list.
                    if (SalesRepIDs.Count > 0)
                    {
                        // One parameter per ID is OR-ed into the WHERE clause. For example, three
                        // IDs produce "WHERE SalesRepID = @SalesRepID0 OR SalesRepID =
                        // @SalesRepID1 OR SalesRepID = @SalesRepID2", and the loop below binds
                        // @SalesRepID0 to @SalesRepID2 to SalesRepIDs[0] to SalesRepIDs[2].
                        sSalesRepIDs = "SELECT UserID FROM SalesRep WHERE SalesRepID = @SalesRepID0";
                        for (int i = 1; i < SalesRepIDs.Count; i++)
                        {
                            sSalesRepIDs += " OR SalesRepID = @SalesRepID" + i.ToString();
                        }

                        using (SqlCommand dsCommand = new SqlCommand(sSalesRepIDs, conn))
                        {
                            dsCommand.CommandType = CommandType.Text;
                            for (int i = 0; i < SalesRepIDs.Count; i++)
                            {
                                dsCommand.Parameters.AddWithValue("@SalesRepID" + i.ToString(), SalesRepIDs[i]);
                            }
                            using (var reader = dsCommand.ExecuteReader())
                            {
                                while (reader.Read())
                                {
                                    // Reps without a UserID are skipped. The result has one entry
                                    // per matching SalesRep row, so two reps sharing a user list
                                    // that user twice, while a repeated input ID still matches its
                                    // row only once.
                                    if (!reader.IsDBNull(0))
                                    {
                                        lSalesRepIDs.Add(reader.GetGuid(0));
                                    }
                                }
                            }
                        }
                    }

                    return lSalesRepIDs;
                });
            }
        }  

        //Method with results filtered by Client
        private SalesRepList GetSalesPeople(Guid? ClientID, SqlConnection pplusConn)
        {
            var SalesReps = new SalesRepList();

            // The query is assembled piecewise. With no ClientID it lists every rep. With a
            // ClientID, an inner join keeps only reps linked to that client and adds
            // CTSR.ExtraField1 to the select.
            var sQuery = "SELECT SR.SalesRepID,SR.SalesRepCode,SR.RepName,SR.Notes,SR.UserID,SR.Active,SR.SalesTerritoryID";

            bool bClient = ClientID.HasValue;
            if (bClient)
            {
                sQuery += ",CTSR.ExtraField1";
            }

            sQuery += " FROM SalesRep SR ";

            if (bClient)
            {
                sQuery += " INNER JOIN ClientsToSalesRep CTSR ON (CTSR.SalesRepID = SR.SalesRepID AND CTSR.ClientID = @ClientID)";
            }

            sQuery += " ORDER BY SR.RepName";

            // The command runs on the caller's connection with no transaction.
            var Command = new SqlCommand(sQuery, pplusConn);

            Command.CommandType = CommandType.Text;

            if (bClient)
            {
                // The client parameter is typed explicitly as UniqueIdentifier and is added only
                // when the join references it.
                var ClientParam = new SqlParameter("@ClientID", SqlDbType.UniqueIdentifier);
                ClientParam.Value = ClientID.Value;
                Command.Parameters.Add(ClientParam);
            }

            using (var dr = Command.ExecuteReader())
            {
                while (dr.Read())
                {
                    var SalesRep = new SalesRep();

                    // SalesRepID is cast directly. Every other column is checked for DBNull and,
                    // when null, left at the SalesRep default.
                    SalesRep.SalesRepID = (Guid)dr["SalesRepID"];

                    object oTemp = dr["SalesRepCode"];
                    if (oTemp != System.DBNull.Value)
                    {
                        SalesRep.SalesRepCode = oTemp.ToString();
                    }

                    oTemp = dr["RepName"];
                    if (oTemp != System.DBNull.Value)
                    {
                        SalesRep.RepName = oTemp.ToString();
                    }

                    oTemp = dr["Notes"];
                    if (oTemp != System.DBNull.Value)
                    {
                        SalesRep.Notes = oTemp.ToString();
                    }

                    oTemp = dr["UserID"];
                    if (oTemp != System.DBNull.Value)
                    {
                        SalesRep.UserID = (Guid)oTemp;
                    }

                    oTemp = dr["Active"];
                    if (oTemp != System.DBNull.Value)
                    {
                        SalesRep.Active = oTemp.ToString();
                    }

                    oTemp = dr["SalesTerritoryID"];
                    if (oTemp != System.DBNull.Value)
                    {
                        // Convert.ToInt32 accepts any numeric column type, whereas a direct int
                        // cast would require the column to be exactly int.
                        SalesRep.SalesTerritoryID = Convert.ToInt32(oTemp);
                    }

                    // ExtraField1 is in the result only for client queries, so reading it when
                    // bClient is false would throw.
                    if (bClient)
                    {
                        oTemp = dr["ExtraField1"];
                        if (oTemp != System.DBNull.Value)
                        {
                            SalesRep.AssociatedClientExtraField1 = oTemp.ToString();
                        }
                    }

                    SalesReps.Add(SalesRep);
                }
            }

            return SalesReps;
        }

        /// <summary>
        /// This public wrapper runs the private overload on a retried connection without a
        /// transaction. A null ClientID returns every rep, ordered by RepName.
        /// </summary>
        public override SalesRepList GetSalesPeople(Guid? ClientID)
        {
            //also need to filter the results on sales reps
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                return GetSalesPeople(ClientID, conn);
            });
        }
    }
}
