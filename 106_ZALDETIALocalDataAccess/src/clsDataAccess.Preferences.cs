/*
 * Reads and writes preference data in the local database: translated preference or Global Change
 * XML, brand version numbers, product tree image locations and overlays, pricing profiles and
 * per-contact pricing preferences. Every statement gets its connection from GetDBConnection and
 * its commands and parameters from DBFactory, using the database type held in
 * m_eCenterpointDBType. Public methods open their own connection inside a using block. The private
 * helpers take a DbConnection, so that a caller can run several statements on one open connection.
 * A pricing profile is stored as one PricingProfiles row with its preference groups serialized and
 * zipped, plus PricingProfileAssociations rows that link it to a user (type 0) or a client (type
 * 1). Saving a profile deletes its old rows and inserts new ones.
 */
using System;
using System.Collections.Generic;
using System.Data.Common;
using System.Data;
using System.Globalization;
using System.Xml;
using System.Text;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Quotation;

using System.Linq;

namespace ZALDETIA.LocalDataAccess
{
    public partial class clsDataAccess : ZALDETIA.IDataAccess.IDataAccess
    {
        #region GetLocalTranslatedXml

        /// <summary>
        /// Retrieves the preferences xml OR the Global Change XML based on the parameter given
        /// , by Configurator ID, from the local database. Indicator whether or not to retrieve preference xml
        /// if the value is true retrieve preference xml else GlobalChange xml
        /// </summary>
        /// <returns>A string containing xml properties</returns>
        public String GetLocalTranslatedXml(Guid? configID, int LCID, bool getPreferenceXML)
        {
            // Starts empty so that the fallback query below runs when the translated lookup is
            // skipped or finds nothing; if neither table has a row, the empty string is returned.
            string xml = "";
            // A null configID is replaced by the ID of the ACS configurator before either query is
            // built.
            if (configID == null)
                configID = GetConfiguratorID(ConfiguratorTypes.ACS);

            // prefs is always one of two fixed column names, and it is placed into the SQL text as
            // a column. Both TranslatedPrefsAndGCs and Configurators are queried through the same
            // name, so both must have the Preferences and GlobalChanges columns.
            string prefs = "GlobalChanges";
            if (getPreferenceXML == true)
                prefs = "Preferences";

            using (DbConnection conn = GetDBConnection())
            {
                string strQuery;

                // An LCID of -1 or below skips the translated table and goes straight to the
                // Configurators row. For example, LCID 1033 with a matching translated row returns
                // that row's XML, while LCID 1033 with no row falls through to the configurator's
                // own XML.
                if (LCID > -1)
                {
                    strQuery = String.Format("SELECT {0} AS Xml FROM TranslatedPrefsAndGCs WHERE ConfiguratorID = @ConfigID and LCID = @LCID", prefs);

                    using (DbCommand cmdXML = DBFactory.GetCommand(m_eCenterpointDBType, strQuery, conn))
                    {
                        cmdXML.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@ConfigID", configID));
                        cmdXML.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@LCID", LCID));
                        using (DbDataReader reader = cmdXML.ExecuteReader())
                        {
                            if (reader.Read())
                            {
                                // A DBNull column turns into an empty string through ToString, so
                                // a translated row whose column is null still triggers the
                                // fallback below.
                                xml = reader["Xml"].ToString();
                            }
                        }
                    }
                }

                // The fallback runs on the same open connection and reads the untranslated XML
                // stored on the configurator itself.
                if (string.IsNullOrEmpty(xml))
                {
                    strQuery = String.Format("SELECT {0} AS Xml FROM Configurators WHERE ConfiguratorID = @ConfigID", prefs);

                    using (DbCommand cmdXML = DBFactory.GetCommand(m_eCenterpointDBType, strQuery, conn))
                    {
                        cmdXML.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@ConfigID", configID));
                        using (DbDataReader reader = cmdXML.ExecuteReader())
                        {
                            if (reader.Read())
                            {
                                xml = reader["Xml"].ToString();
                            }
                        }
                    }
                }

            }
            return xml;
        }

        #endregion

        #region Get Product filter rule versions

        /// <summary>
        /// Maps each brand linked to the user through UsersToBrands to the highest VersionNumber in
        /// CentralizedProductFilterRuleVersions. GROUP BY gives one row per brand, so each
        /// dictionary key is added once. For example, brand 4 with versions 1, 2 and 5 gives the
        /// entry 4 → 5. A user with no linked brands gets an empty dictionary.
        /// </summary>
        public Dictionary<int, int> GetCentralizedProductFilterRuleVersions(Guid UserID)
        {
            Dictionary<int, int> productFilterRuleVersions = new Dictionary<int, int>();
            using (DbConnection conn = GetDBConnection())
            {

                // The user Guid is written into the SQL text in the syntax SQLHelper returns for
                // the current database type, not passed as a parameter.
                string strSelect =
                                    @" SELECT CPFRV.BrandID AS BrandID, MAX(CPFRV.VersionNumber) AS MaxVersion
                                     FROM CentralizedProductFilterRuleVersions CPFRV 
                                     INNER JOIN UsersToBrands UTB ON CPFRV.BrandID = UTB.BrandID
                                     WHERE UTB.UserID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, UserID) + @"GROUP BY CPFRV.BrandID ORDER BY CPFRV.BrandID";

                using (DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, strSelect, conn))
                {
                    using (DbDataReader reader = cmd.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            int brandId = 0;
                            int maxVersion = 0;

                            // A null BrandID or MaxVersion is stored as 0 instead of being
                            // skipped.
                            if (reader["BrandID"] != System.DBNull.Value)
                                brandId = Convert.ToInt32(reader["BrandID"]);

                            if (reader["MaxVersion"] != System.DBNull.Value)
                                maxVersion = Convert.ToInt32(reader["MaxVersion"]);

                            productFilterRuleVersions.Add(brandId, maxVersion);
                        }
                    }
                }
            }

            return productFilterRuleVersions;
        }

        #endregion

        /// <summary>
        /// Returns the PublishVersion for one brand and PK version pair, or -1 when no row matches
        /// or the column is null.
        /// </summary>
        public int GetPublishVersion(int brandID, int pkVersion)
        {
            int publishVersion = -1;

            using (DbConnection conn = GetDBConnection())
            {
                string strSelect = @"SELECT PublishVersion FROM BrandVersions WHERE BrandID = @BrandID AND PKVersion = @PKVersion";

                using (DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, strSelect, conn))
                {
                    cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@BrandID", brandID));
                    cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@PKVersion", pkVersion));

                    using (DbDataReader reader = cmd.ExecuteReader())
                    {
                        // If several rows match, each one overwrites the previous value, so the
                        // last row read wins. The direct cast requires the provider to return the
                        // column as Int32.
                        while (reader.Read())
                        {
                            if (reader["PublishVersion"] != System.DBNull.Value)
                            {
                                publishVersion = (int)reader["PublishVersion"];
                            }
                        }
                    }
                }
            }

            return publishVersion;
        }

        /// <summary>
        /// This method returs the product tree image location for each brand in a dictionary object
        /// </summary>
        /// <param name="brandIDs"></param>
        /// <returns></returns>
        public Dictionary<int, string> GetProductTreeImageLocation(List<int> brandIDs)
        {
            // A null or empty brandIDs list returns an empty dictionary without touching the
            // database.
            Dictionary<int, string> productTreeImageLocation = new Dictionary<int, string>();

            if (brandIDs != null && brandIDs.Count > 0)
            {
                string brandIdsString = "";

                foreach (var brandId in brandIDs)
                {
                    // Builds the IN list as text. For example, [3, 5] becomes "3,5," and the
                    // Substring below trims it to "3,5".
                    brandIdsString += brandId.ToString() + ",";
                }

                // Count > 0 guarantees at least one trailing comma, so removing the last character
                // never cuts an ID.
                brandIdsString = brandIdsString.Substring(0, brandIdsString.Length - 1);

                using (DbConnection conn = GetDBConnection())
                {
                    string select = @"SELECT BrandID, ProductTreeImageLocation FROM Brands WHERE BrandID In (" + brandIdsString + ")";

                    using (DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, select, conn))
                    {
                        using (DbDataReader reader = cmd.ExecuteReader())
                        {
                            while (reader.Read())
                            {
                                // Brands with a null location, and IDs with no row in Brands, are
                                // left out of the result. Callers must therefore expect fewer keys
                                // than IDs passed.
                                if (reader["ProductTreeImageLocation"] != System.DBNull.Value)
                                {
                                    productTreeImageLocation.Add((int)reader["BrandID"], (String)reader["ProductTreeImageLocation"]);
                                }
                            }
                        }
                    }
                }
            }

            return productTreeImageLocation;
        }

        /// <summary>
        /// This method returns the brand ID by the maximum pk version in a dictionary object 
        /// </summary>
        /// <param name="brandIDs"></param>
        /// <param name="numberOfBrands"></param>
        /// <returns></returns>
        public Dictionary<int, int> GetBrandByHighestPKVersion(List<int> brandIDs, int numberOfBrands)
        {
            // Finds the highest BrandPKVersion of each listed brand and keeps only the
            // numberOfBrands brands with the largest values. A null or empty list returns an empty
            // dictionary.
            Dictionary<int, int> pkVersion = new Dictionary<int, int>();
            
            if (brandIDs != null && brandIDs.Count > 0)
            {
                string brandIdsString = "";

                foreach (var brandId in brandIDs)
                {
                    brandIdsString += brandId.ToString() + ",";
                }

                brandIdsString = brandIdsString.Substring(0, brandIdsString.Length - 1);

                using (DbConnection conn = GetDBConnection())
                {
                    // MAX with GROUP BY yields one row per brand, so the Add below never meets the
                    // same BrandID twice.
                    string select = @"SELECT MAX(BrandPKVersion) AS PKVersion, BrandID FROM BrandVersions WHERE BrandID In (" + brandIdsString + ") GROUP BY BrandID";

                    using (DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, select, conn))
                    {
                        using (DbDataReader reader = cmd.ExecuteReader())
                        {
                            while (reader.Read())
                            {
                                if (reader["BrandID"] != System.DBNull.Value && reader["PKVersion"] != System.DBNull.Value)
                                {
                                    pkVersion.Add((int)reader["BrandID"], (int)reader["PKVersion"]);
                                }
                            }
                        }
                    }
                } 

                // Example: brands 3, 5 and 7 with maxima 10, 4 and 12 and numberOfBrands 2 sort as
                // 7:12, 3:10, 5:4 and return {7:12, 3:10}. A numberOfBrands of zero or less
                // returns an empty dictionary, and a value larger than the number of rows returns
                // every brand.
                pkVersion = pkVersion.OrderByDescending(obj => obj.Value)
                                      .Take(numberOfBrands)
                                      .ToDictionary(obj => obj.Key, obj => obj.Value);
            }
            return pkVersion;
        }
        #region Pricing Profiles

        /// <summary>
        /// Gets the list of pricing profiles  for a user from the local database.
        /// </summary>
        /// <param name="userID"></param>
        /// <returns></returns>
        public ZALDETIA.CommonLibrary.Preferences.PricingProfiles GetUserPricingProfiles(Guid userID, bool activeOnly)
        {
            // Today's date (no time part) in yyyy-MM-dd form, which DBFactory.GetDateSyntax turns
            // into a date literal for the current database type.
            string CurrentDate = DateTime.Today.ToString("yyyy-MM-dd");

            using (DbConnection conn = GetDBConnection())
            {
                StringBuilder sql = new StringBuilder();

                // DISTINCT is needed because one profile can be linked both to the user and to one
                // or more of the user's clients, which would otherwise produce duplicate join
                // rows.
                sql.Append(@"SELECT DISTINCT PP.ProfileID, PP.StartDate, PP.EndDate, PP.Name, PP.MarkupType FROM PricingProfiles PP 
	                            INNER JOIN PricingProfileAssociations PPA on PP.ProfileID = PPA.ProfileID ");

                sql.Append("WHERE ");

                // With activeOnly, a null StartDate or EndDate counts as open-ended, so a profile
                // shows as active when today falls inside whatever bounds are set. For example, a
                // null start with yesterday as its end is excluded.
                if (activeOnly)
                {
                    sql.Append("(PP.StartDate IS NULL OR PP.StartDate <= ");
                    sql.Append(DBFactory.GetDateSyntax(m_eCenterpointDBType, CurrentDate));
                    sql.Append(") AND (PP.EndDate IS NULL OR PP.EndDate >= ");
                    sql.Append(DBFactory.GetDateSyntax(m_eCenterpointDBType, CurrentDate));
                    sql.Append(") AND ");
                }

                // AssociationType 0 means AssociationID is the user itself. Type 1 means it is a
                // client the user belongs to through UsersToClients. @UserID appears twice in the
                // text but is added as a parameter only once.
                sql.Append(@"((PPA.AssociationType = 0 and PPA.AssociationID = @UserID)     
	                            OR (PPA.AssociationType = 1 and PPA.AssociationID IN (SELECT UsersToClients.ClientID FROM UsersToClients WHERE UsersToClients.UserID = @UserID)))
                                ORDER BY PP.Name");
              
                ZALDETIA.CommonLibrary.Preferences.PricingProfiles pricingProfiles = new ZALDETIA.CommonLibrary.Preferences.PricingProfiles();

                using (DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sql.ToString(), conn))
                {
                    cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@UserID", userID));

                    using (DbDataReader reader = cmd.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            // These list entries carry only the header columns;
                            // ProfilePreferenceGroups is not loaded here, while GetPricingProfile
                            // does load it.
                            ZALDETIA.CommonLibrary.Preferences.PricingProfile pricingProfile = new ZALDETIA.CommonLibrary.Preferences.PricingProfile();

                            if (reader["ProfileID"] != System.DBNull.Value)
                            {
                                // ProfileID is parsed from its text form, so any numeric column
                                // type the provider returns is accepted.
                                pricingProfile.ProfileID = Int32.Parse(reader["ProfileID"].ToString());
                            }

                            if (reader["Name"] != System.DBNull.Value)
                            {
                                pricingProfile.Name = reader["Name"].ToString();
                            }

                            if (reader["StartDate"] != System.DBNull.Value)
                            {
                                pricingProfile.StartDate = (DateTime)reader["StartDate"];
                            }

                            if (reader["EndDate"] != System.DBNull.Value)
                            {
                                pricingProfile.EndDate = (DateTime)reader["EndDate"];
                            }

                            if (reader["MarkupType"] != System.DBNull.Value)
                            {
                                // MarkupType is stored as an integer and cast to the MarkupTypes
                                // enum, so stored values must match the enum's numbers.
                                pricingProfile.MarkupType = (ZALDETIA.CommonLibrary.Quotation.MarkupTypes)Convert.ToInt32(reader["MarkupType"]);
                            }

                            pricingProfiles.Add(pricingProfile);
                        }
                    }
                }

                return pricingProfiles;
            }
        }

        /// <summary>
        /// Gets the pricingprofile based on profile Id
        /// </summary>
        /// <returns> PricingProfile</returns>
        public PricingProfile GetPricingProfile(int ProfileID)
        {
            // Returns null when no PricingProfiles row has this ID. Unlike the list query, this
            // reads the zipped preferences as well.
            using (DbConnection conn = GetDBConnection())
            {
                string sql = @"SELECT PP.* FROM PricingProfiles PP WHERE PP.ProfileID=@ProfileID";
                PricingProfile pricingProfile = null;
                using (DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sql, conn))
                {
                    cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@ProfileID", ProfileID));
                    using (DbDataReader reader = cmd.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            pricingProfile = new PricingProfile();
                            // ProfileID is taken from the argument, not from the row, since the
                            // WHERE clause already fixes it.
                            pricingProfile.ProfileID = ProfileID;
                            if (reader["PreferencesXMLComp"] != System.DBNull.Value)
                            {

                                // PreferencesXMLComp holds the zipped serialization of
                                // ProfilePreferenceGroups, as written by SavePricingProfile and
                                // UpdatePricingProfile through Zip.ZipData.
                                pricingProfile.ProfilePreferenceGroups.LoadSerialization(Zip.UnZipData((byte[])reader["PreferencesXMLComp"]));

                            }

                            if (reader["Name"] != System.DBNull.Value)
                            {
                                pricingProfile.Name = reader["Name"].ToString();
                            }

                            if (reader["StartDate"] != System.DBNull.Value)
                            {
                                pricingProfile.StartDate = (DateTime)reader["StartDate"];
                            }

                            if (reader["EndDate"] != System.DBNull.Value)
                            {
                                pricingProfile.EndDate = (DateTime)reader["EndDate"];
                            }

                            if (reader["MarkupType"] != System.DBNull.Value)
                            {
                                pricingProfile.MarkupType = (ZALDETIA.CommonLibrary.Quotation.MarkupTypes)Convert.ToInt32(reader["MarkupType"]);
                            }

                        }
                    }
                }

                return pricingProfile;
            }
        }

        /// <summary>
        /// Add the pricing profile to the local database. 
        /// </summary>
        /// <returns>ProfileID</returns>
        public int AddPricingProfile(PricingProfile pricingProfile)
        {
            // No ID is generated here, so the caller must set ProfileID first. Because
            // SavePricingProfile deletes before inserting, an existing profile with the same ID is
            // replaced, together with its associations.
            using (DbConnection conn = GetDBConnection())
            {
                SavePricingProfile(pricingProfile, conn);
            }

            return pricingProfile.ProfileID;
        }

        /// <summary>
        /// Updates a PricingProfile to the database.
        /// </summary>
        /// <param name="pricingProfile"></param>
        /// <returns>bool</returns>
        public bool UpdatePricingProfile(PricingProfile pricingProfile)
        {
            using (DbConnection conn = GetDBConnection())
            {
                string sql = @"UPDATE PricingProfiles SET Name=@Name, StartDate=@StartDate, EndDate=@EndDate, MarkupType=@MarkupType, PreferencesXMLComp=@Preferences 
                                            WHERE ProfileID = @ProfileID";

                // Delete and Reinsert Associations
                string sqlDeleteAssociations = @"DELETE FROM PricingProfileAssociations WHERE ProfileID=@ProfileID";

                // Associations are deleted first, the profile row is then updated, and the passed
                // list is reinserted. After the call, the table holds exactly the associations in
                // pricingProfile.ProfileAssociations.
                using (DbCommand cmdDeleteAssociations = DBFactory.GetCommand(m_eCenterpointDBType, sqlDeleteAssociations, conn))
                {
                    cmdDeleteAssociations.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@ProfileID", pricingProfile.ProfileID));
                    cmdDeleteAssociations.ExecuteNonQuery();
                }

                using (DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sql, conn))
                {
                    cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@ProfileID", pricingProfile.ProfileID));
                    cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@Name", pricingProfile.Name));

                    // DateTime.MinValue as start and DateTime.MaxValue as end are stored as NULL,
                    // which the activeOnly filter reads as open-ended. Any other value is stored
                    // with its time part dropped.
                    if (pricingProfile.StartDate != DateTime.MinValue)
                    {
                        cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@StartDate", pricingProfile.StartDate.Date));
                    }
                    else
                    {
                        cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@StartDate", DBNull.Value));
                    }

                    if (pricingProfile.EndDate != DateTime.MaxValue)
                    {
                        cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@EndDate", pricingProfile.EndDate.Date));
                    }
                    else
                    {
                        cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@EndDate", DBNull.Value));
                    }

                    cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@MarkupType", pricingProfile.MarkupType));
                    cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@Preferences", Zip.ZipData(pricingProfile.ProfilePreferenceGroups.GetSerialization())));

                    cmd.ExecuteNonQuery();

                    // A null ProfileAssociations leaves the profile with no associations, because
                    // the old ones were already removed above. Every association in the list is
                    // inserted, with no check on AssociationID.
                    if (pricingProfile.ProfileAssociations != null)
                    {
                        foreach (PricingProfileAssociation ppa in pricingProfile.ProfileAssociations)
                        {
                            //Insert Associations
                            string sqlInsertAssociations = @"INSERT INTO PricingProfileAssociations
                                        (ProfileID, AssociationID, AssociationType)
                                        VALUES
                                        (@ProfileID, @AssociationID, @AssociationType)";

                            using (DbCommand cmdSaveAssociations = DBFactory.GetCommand(m_eCenterpointDBType, sqlInsertAssociations, conn))
                            {
                                cmdSaveAssociations.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@ProfileID", pricingProfile.ProfileID));
                                cmdSaveAssociations.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@AssociationID", ppa.AssociationID));
                                cmdSaveAssociations.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@AssociationType", ppa.AssociationType));

                                cmdSaveAssociations.ExecuteNonQuery();
                            }
                        }
                    }
                }
            }

            // True is returned whether or not the UPDATE changed a row; database errors surface as
            // exceptions instead.
            return true;
        }

        /// <summary>
        /// Deletes a PricingProfile to the database.
        /// </summary>
        /// <param name="ProfileId"></param>
        /// <returns>bool</returns>
        public bool DeletePricingProfile(Int32 ProfileID)
        {
            // Removes the profile row and then its associations. It returns true even when no row
            // had this ID.
            using (DbConnection conn = GetDBConnection())
            {
                string sql = @"DELETE FROM PricingProfiles WHERE ProfileID=@ProfileID";

                using (DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sql, conn))
                {
                    cmd.CommandType = CommandType.Text;
                    cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@ProfileID", ProfileID));
                    cmd.ExecuteNonQuery();
                }

                string sqlDeleteAssociations = @"DELETE FROM PricingProfileAssociations WHERE ProfileID=@ProfileID";

                using (DbCommand cmdSaveAssociations = DBFactory.GetCommand(m_eCenterpointDBType, sqlDeleteAssociations, conn))
                {
                    cmdSaveAssociations.CommandType = CommandType.Text;
                    cmdSaveAssociations.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@ProfileID", ProfileID));
                    cmdSaveAssociations.ExecuteNonQuery();
                }
            }

            return true;
        }
        #endregion

        #region Contact profile preference

        /// <summary>
        /// Opens a connection and delegates to the private overload, which other code in the class
        /// can call on a connection it already holds.
        /// </summary>
        public ZALDETIA.CommonLibrary.Preferences.PricingProfile GetContactProfilePreference(Guid contactId)
        {
            using (DbConnection conn = GetDBConnection())
            {
                return GetContactProfilePreference(contactId, conn);
            }
        }

        /// <summary>
        /// Returns null when the contact has no row, and an empty PricingProfile when the row's
        /// column is null. Otherwise the whole PricingProfile is rebuilt from the unzipped
        /// serialization, not only its preference groups.
        /// </summary>
        private PricingProfile GetContactProfilePreference(Guid contactId, DbConnection conn)
        {
            //First get the XML string from the database.
            PricingProfile pricingProfile = null;
            string sql = @"SELECT ProfilePreferencesComp FROM ContactPricingPreferences WHERE ContactID=@ContactID";
            using (DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sql, conn))
            {
                cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@ContactID", contactId));
                using (DbDataReader reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        pricingProfile = new PricingProfile();
                        if (reader["ProfilePreferencesComp"] != System.DBNull.Value)
                        {
                            string UnzippedData = Zip.UnZipData((byte[])reader["ProfilePreferencesComp"]);
                            pricingProfile.LoadSerialization(UnzippedData);
                        }
                    }
                }
            }
            return pricingProfile;
        }

        private bool SaveContactProfilePreference(Guid contactId, ZALDETIA.CommonLibrary.Preferences.PricingProfile profile, DbConnection conn)
        {
            // This only inserts; an existing row for the contact is not removed here. It returns
            // true when the insert reports at least one affected row.
            string sql = @"INSERT INTO ContactPricingPreferences (ContactID, ProfilePreferencesComp) VALUES (@ContactID, @ProfilePreferencesComp)";

            using (DbCommand cmdInsert = DBFactory.GetCommand(m_eCenterpointDBType, sql, conn))
            {
                cmdInsert.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@ContactID", contactId));
                cmdInsert.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@ProfilePreferencesComp", Zip.ZipData(profile.GetSerialization(false, true))));
                if (cmdInsert.ExecuteNonQuery() > 0)
                {
                    return true;
                }
            }
            return false;
        }

        private bool DeleteContactProfilePreference(Guid contactId, DbConnection conn)
        {
            // Returns false when the contact had no row to delete.
            string sql = @"DELETE FROM ContactPricingPreferences WHERE ContactID=@ContactID";
            using (DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sql, conn))
            {
                cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@ContactID", contactId));
                if (cmd.ExecuteNonQuery() > 0)
                {
                    return true;
                }
            }
            return false;
        }

        #endregion

        /// <summary>
        /// Saves the collection of PricingProfiles for a given userID to the databse. 
        /// </summary>
        /// <returns>bool</returns>
        public bool SavePricingProfiles(ZALDETIA.CommonLibrary.Preferences.PricingProfiles pricingProfiles, Guid userID)
        {
            // Replaces the whole set of pricing profiles reachable by the user with the passed
            // collection, all on one connection.
            using (DbConnection conn = GetDBConnection())
            {
                // Delete profiles
                string sqlDeleteProfiles = @"DELETE FROM PricingProfiles WHERE ProfileID in
	                       (SELECT PPA.ProfileID from PricingProfileAssociations PPA 
                                WHERE 
                                    (PPA.AssociationType = 0 and PPA.AssociationID = @UserID)     
	                                    OR (PPA.AssociationType = 1 and PPA.AssociationID IN 
                                            (SELECT UsersToClients.ClientID FROM UsersToClients WHERE UsersToClients.UserID = @UserID))
                                    )";

                // Profiles must be deleted before associations, because this statement finds them
                // through PricingProfileAssociations. Deleting the associations first would leave
                // the subquery empty and keep every old profile. Profiles reached through one of
                // the user's clients are removed too, so every user of that client loses them.
                using (DbCommand cmdSaveProfiles = DBFactory.GetCommand(m_eCenterpointDBType, sqlDeleteProfiles, conn))
                {
                    cmdSaveProfiles.CommandType = CommandType.Text;
                    cmdSaveProfiles.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@UserID", userID));
                    cmdSaveProfiles.ExecuteNonQuery();
                }

                // Delete profile associations
                string sqlDeleteAssociations = @"DELETE FROM PricingProfileAssociations WHERE
                                    (AssociationType = 0 and AssociationID = @UserID)     
	                                 OR (AssociationType = 1 and AssociationID IN 
                                         (SELECT UsersToClients.ClientID FROM UsersToClients WHERE UsersToClients.UserID = @UserID))";

                // Removes the association rows pointing at the user or the user's clients, using
                // the same two association types as the query above.
                using (DbCommand cmdSaveAssociations = DBFactory.GetCommand(m_eCenterpointDBType, sqlDeleteAssociations, conn))
                {
                    cmdSaveAssociations.CommandType = CommandType.Text;
                    cmdSaveAssociations.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@UserID", userID));
                    cmdSaveAssociations.ExecuteNonQuery();
                }

                // Add back the passed pricing profiles
                foreach (PricingProfile profile in pricingProfiles)
                {
                    // Each passed profile is written through SavePricingProfile, which inserts the
                    // profile row and its associations. An empty collection leaves the user with
                    // no profiles.
                    SavePricingProfile(profile, conn);
                }
            }
            return true;
        }




        /// <summary>
        /// Saves a pricing profile to the databse. 
        /// </summary>
        /// <returns>bool</returns>
        private bool SavePricingProfile(PricingProfile pricingProfile, DbConnection dbConn)
        {

                // Delete existing profile
                string sqlDelete = @"DELETE FROM PricingProfiles WHERE ProfileID = @ProfileID";

                // Works as an upsert: the profile row with this ProfileID is deleted and
                // reinserted, then its associations are deleted and reinserted. It uses the
                // caller's connection and does not open or close one.
                using (DbCommand cmdDelete = DBFactory.GetCommand(m_eCenterpointDBType, sqlDelete, dbConn))
                {
                    cmdDelete.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@ProfileID", pricingProfile.ProfileID));
                    cmdDelete.ExecuteNonQuery();
                }

                // Save the profile - without associations
                string sqlInsert = @"INSERT INTO PricingProfiles
                                (ProfileID, Name, StartDate, EndDate, MarkupType, PreferencesXMLComp)
                                VALUES
                                (@ProfileID, @Name, @StartDate, @EndDate, @MarkupType, @Preferences)";

                using (DbCommand cmdInsert = DBFactory.GetCommand(m_eCenterpointDBType, sqlInsert, dbConn))
                {
                    cmdInsert.CommandType = CommandType.Text;
                    cmdInsert.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@ProfileID", pricingProfile.ProfileID));
                    cmdInsert.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@Name", pricingProfile.Name));

                    // The same sentinels as in UpdatePricingProfile apply: MinValue start and
                    // MaxValue end become NULL. Here, however, the full DateTime is passed,
                    // including any time part.
                    if (pricingProfile.StartDate == DateTime.MinValue)
                    {
                        cmdInsert.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@StartDate", DBNull.Value));
                    }
                    else
                    {
                        cmdInsert.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@StartDate", pricingProfile.StartDate));
                    }

                    if (pricingProfile.EndDate == DateTime.MaxValue)
                    {
                        cmdInsert.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@EndDate", DBNull.Value));
                    }
                    else
                    {
                        cmdInsert.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@EndDate", pricingProfile.EndDate));
                    }

                    cmdInsert.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@MarkupType", pricingProfile.MarkupType));
                    cmdInsert.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@Preferences", Zip.ZipData(pricingProfile.ProfilePreferenceGroups.GetSerialization())));

                    cmdInsert.ExecuteNonQuery();
                }

                // Delete Associations
                string sqlDeleteAssociations = @"DELETE FROM PricingProfileAssociations WHERE ProfileID = @ProfileID";

                // All associations of this ProfileID are cleared, so the rows inserted below
                // become the complete set.
                using (DbCommand cmdDeleteAssociations = DBFactory.GetCommand(m_eCenterpointDBType, sqlDeleteAssociations, dbConn))
                {
                    cmdDeleteAssociations.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@ProfileID", pricingProfile.ProfileID));
                    cmdDeleteAssociations.ExecuteNonQuery();
                }

                // Save Associations
                if (pricingProfile.ProfileAssociations != null)
                {
                    foreach (PricingProfileAssociation ppa in pricingProfile.ProfileAssociations)
                    {
                        // Associations with an empty AssociationID are skipped. AssociationType is
                        // cast to int so that the enum is stored as its number.
                        if (ppa.AssociationID != Guid.Empty)
                        {
                            string sqlSaveAssociations = @"INSERT INTO PricingProfileAssociations
                                                        (ProfileID, AssociationID, AssociationType)
                                                        VALUES
                                                        (@ProfileID, @AssociationID, @AssociationType)";

                            using (DbCommand cmdSaveAssociations = DBFactory.GetCommand(m_eCenterpointDBType, sqlSaveAssociations, dbConn))
                            {
                                cmdSaveAssociations.CommandType = CommandType.Text;
                                cmdSaveAssociations.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@ProfileID", pricingProfile.ProfileID));
                                cmdSaveAssociations.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@AssociationID", ppa.AssociationID));
                                cmdSaveAssociations.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@AssociationType", (int)ppa.AssociationType));
                                cmdSaveAssociations.ExecuteNonQuery();
                            }
                        }
                    }
                }

                // True is always returned on completion; failures surface as exceptions from the
                // commands.
                return true;
            }

        /// <summary>
        /// Checks to see if the global settings table has an entry for EnableCatalogVersionFilteringRules, if it does not
        /// then the configurator table setting of EnableCatalogVersionFilteringRules is returned.
        /// </summary>
        /// <returns></returns>
        public bool CatalogVersionFilteringRulesEnabled
        {
            get
            {
                // Starts false so that an unparsable global setting reads as disabled.
                bool enabled = false;

                // GlobalSettings is loaded lazily and cached on the instance. If GetGlobalSettings
                // returns null, the load is tried again on every read.
                if (GlobalSettings == null)
                {
                    GlobalSettings = GetGlobalSettings();
                }

                if (GlobalSettings != null && GlobalSettings.ContainsKey("EnableCatalogVersionFilteringRules"))
                {
                    // A global entry takes precedence over the configurator value. bool.TryParse
                    // accepts "True" or "false" in any case; a value such as "1" or "yes" fails
                    // and leaves enabled false.
                    bool.TryParse(GlobalSettings["EnableCatalogVersionFilteringRules"].Value, out enabled);
                }
                else
                {
                    // Used only when there are no global settings or the key is absent.
                    enabled = m_bConfigCatalogVersionFilteringRulesEnabled;
                }

                return enabled;
            }
        }

        /// <summary>
        /// Gets the local tree image overlays associated with Product tree nodes. 
        /// queryFilter = FilterName or FilterValue.
        /// </summary>
        /// <param name="queryFilter">Currently not used but might be used in the future to filter results.</param>
        /// <returns></returns>
        public IEnumerable<ProdNodeImageOverlay> GetProductTreeImageOverlay(string queryFilter)
        {
            CultureInfo usCultureInfo = CultureInfo.InvariantCulture;
            List<ProdNodeImageOverlay> listOfTreeImageOverlays = new List<ProdNodeImageOverlay>();

            // The SQL text comes from BuildGetProductTreeImageOverlayQuery, which receives
            // queryFilter; this method only reads the columns named below.
            string strQuery = BuildGetProductTreeImageOverlayQuery(queryFilter);

            using (DbConnection conn = GetDBConnection())
            {
                using (DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, strQuery, conn))
                {
                    using (DbDataReader reader = cmd.ExecuteReader())
                    {
                        while (reader.Read())
                        {

                            // A row is skipped when any of TreeNodeID, TreeNodeType, BrandID or
                            // ImageLocation is null.
                            if (reader["TreeNodeID"] != System.DBNull.Value && reader["TreeNodeType"] != System.DBNull.Value && reader["BrandID"] != System.DBNull.Value && reader["ImageLocation"] != System.DBNull.Value)
                            {
                               int id;
                               byte type;
                               int brandID;
                               // TreeNodeType must parse as a byte from 0 to 255. For example,
                               // "300" fails and the row is skipped without an error.
                               if(Int32.TryParse(reader["TreeNodeID"].ToString(), out id) && byte.TryParse(reader["TreeNodeType"].ToString(), out type) && Int32.TryParse(reader["BrandID"].ToString(), out brandID))
                               {
                                   DateTime sDate;
                                   DateTime eDate;
                                   // A null or unparsable date becomes DateTime.MinValue, because
                                   // DBNull gives an empty string and TryParse then fails. The
                                   // .Date below then drops any time part.
                                   DateTime.TryParse(reader["StartDate"].ToString(), out sDate);
                                   DateTime.TryParse(reader["EndDate"].ToString(), out eDate);
                                   string strImageLocation = reader["ImageLocation"].ToString();

                                   // An empty image location is skipped, even when the other
                                   // columns are valid.
                                   if (!string.IsNullOrEmpty(strImageLocation))
                                   {
                                       // Each row becomes its own ProdNodeImageOverlay holding a
                                       // one-element image list. Several rows for the same node
                                       // give several entries and are not merged.
                                       listOfTreeImageOverlays.Add(new ProdNodeImageOverlay(brandID, id, (InTreeTypes)type, new List<IImageOverlay>(){new ImageOverlay(strImageLocation, sDate.Date, eDate.Date)}));
                                   }
                               }
                            }
                        }
                    }
                }
            }
            return listOfTreeImageOverlays;
        }
 
    }
}
