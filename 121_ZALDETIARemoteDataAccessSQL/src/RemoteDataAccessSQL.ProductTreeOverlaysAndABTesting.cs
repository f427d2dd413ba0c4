/*
 * Stores and reads several kinds of settings in SQL Server: pricing profiles with their
 * associations, product tree overlay image rules and image paths, global settings, active A/B
 * tests and per-quote test codes, synchronization timestamps and quote hash code type versions.
 * Each public method passes a lambda to m_oRetry.ExecuteWithRetry, which supplies a connection
 * and, for the writing overloads, a transaction that every command in that call is bound to.
 * Pricing profile writes end by calling a stored procedure keyed by profile ID, and overlay rule
 * saves end with UpdateUsersLastServerUpdate, inside the same transaction as the edits. The
 * private A/B test helpers take the caller's connection, and transaction where needed, instead of
 * opening their own.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Data;
using System.Text.RegularExpressions;
using System.Windows.Forms;

using ZALDETIA.IDataAccess;
using ZALDETIA.StockUnitDataAccess;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.History;
using System.Text;
using ZALDETIA.CommonLibrary.ABTesting;
using WeltaRia.WebCommon;
using static System.FormattableString;


#region rmcc.begin
#pragma warning disable 0612
#endregion

namespace ZALDETIA.RemoteDataAccessSQL
{
    /// <summary>
    /// Remote data access over MS-SQL
    /// </summary>
    public partial class RemoteDataAccessSQL : ZALDETIA.IDataAccess.ARemoteDataAccessSQL
    {
        #region IRemoteDataAccess

        /// <summary>
        /// Inserts the profile row and reads back its new identity, then inserts one association
        /// row per entry under that ID, all on the supplied transaction. The batch ends with SELECT
        /// SCOPE_IDENTITY(), so ExecuteScalar returns the identity of this insert rather than the
        /// first column of the inserted row.
        /// </summary>
        public override int AddPricingProfile(PricingProfile pricingProfile)
        {

            return m_oRetry.ExecuteWithRetry<int>(
                (conn, trans) =>
                {
                    int profileID = -1;

                    using (SqlCommand cmd = new SqlCommand(
                                @"INSERT INTO PricingProfiles
                                (Name, StartDate, EndDate, MarkupType, PreferencesXMLComp)
                                VALUES
                                (@Name, @StartDate, @EndDate, @MarkupType, @PreferencesXMLComp); 
                                Select SCOPE_IDENTITY()", conn, trans))
                    {
                        cmd.CommandType = CommandType.Text;

                        cmd.Parameters.AddWithValue("@Name", pricingProfile.Name);
                        // DateTime.MinValue is stored as NULL, meaning no start. Any other value
                        // keeps only its date part, so a start at 14:30 on some day is stored as
                        // midnight of that day.
                        if (pricingProfile.StartDate != DateTime.MinValue)
                            cmd.Parameters.AddWithValue("@StartDate", pricingProfile.StartDate.Date);
                        else
                            cmd.Parameters.AddWithValue("@StartDate", DBNull.Value);

                        // DateTime.MaxValue is stored as NULL, meaning open-ended; other end dates
                        // are cut to their date part in the same way as the start.
                        if (pricingProfile.EndDate != DateTime.MaxValue)
                            cmd.Parameters.AddWithValue("@EndDate", pricingProfile.EndDate.Date);
                        else
                            cmd.Parameters.AddWithValue("@EndDate", DBNull.Value);

                        cmd.Parameters.AddWithValue("@MarkupType", pricingProfile.MarkupType);
                        // The preference groups are serialized and then compressed with
                        // Zip.ZipData, so the PreferencesXMLComp column holds compressed bytes and
                        // any reader must unzip them.
                        cmd.Parameters.AddWithValue("@PreferencesXMLComp", Zip.ZipData(pricingProfile.ProfilePreferenceGroups.GetSerialization()));

                        // When the scalar text does not parse, TryParse resets profileID to 0
                        // rather than leaving -1. The check below then skips the associations, and
                        // 0 is returned.
                        int.TryParse(cmd.ExecuteScalar().ToString(), out profileID);

                        // A null association list, or an identity that is not positive, leaves the
                        // profile with no association rows.
                        if (pricingProfile.ProfileAssociations != null && profileID > 0)
                        {
                            foreach (PricingProfileAssociation assoc in pricingProfile.ProfileAssociations)
                            {
                                using (SqlCommand cmd2 = new SqlCommand(
                                    @"INSERT INTO PricingProfileAssociations
                                        (ProfileID, AssociationID, AssociationType)
                                        VALUES
                                        (@ProfileID, @AssociationID, @AssociationType)", conn, trans))
                                {
                                    cmd2.CommandType = CommandType.Text;

                                    cmd2.Parameters.AddWithValue("@ProfileID", profileID);
                                    cmd2.Parameters.AddWithValue("@AssociationID", assoc.AssociationID);
                                    cmd2.Parameters.AddWithValue("@AssociationType", assoc.AssociationType);

                                    cmd2.ExecuteNonQuery();
                                }
                            }
                        }
                    }

                    // Runs after the profile row and its associations are written, so the stored
                    // procedure sees them inside the same transaction.
                    UpdateUserLastServerUpdateForPricingPofile(conn, profileID, trans);

                    return profileID;
                });
        }

        /// <summary>
        /// Replaces the associations as a whole. It deletes every existing association row for the
        /// profile, updates the profile row, then reinserts the current list. The result is true
        /// whenever no exception escapes, because affected row counts are never checked, so an
        /// unknown ProfileID also returns true.
        /// </summary>
        public override bool UpdatePricingProfile(PricingProfile pricingProfile)
        {
            return m_oRetry.ExecuteWithRetry<bool>(
                (conn, trans) =>
                {
                    // This call runs against the profile's state before any change. The matching
                    // call at the end of the lambda runs after the new associations are written.
                    UpdateUserLastServerUpdateForPricingPofile(conn, pricingProfile.ProfileID, trans);

                    string updateCmd =
                        @"UPDATE PricingProfiles SET Name=@Name, StartDate=@StartDate, EndDate=@EndDate, MarkupType=@MarkupType, PreferencesXMLComp=@PreferencesXMLComp 
                                            WHERE ProfileID = @ProfileID";

                    // Deleting before reinserting means the stored associations end up exactly as
                    // the list gives them, duplicates included. A null or empty list leaves none.
                    using (SqlCommand editCmd = new SqlCommand("DELETE FROM PricingProfileAssociations WHERE ProfileID=@ProfileID", conn, trans))
                    {
                        editCmd.CommandType = CommandType.Text;
                        editCmd.Parameters.AddWithValue("@ProfileID", pricingProfile.ProfileID);
                        editCmd.ExecuteNonQuery();
                    }

                    using (SqlCommand cmd = new SqlCommand(updateCmd, conn, trans))
                    {
                        cmd.CommandType = CommandType.Text;

                        cmd.Parameters.AddWithValue("@ProfileID", pricingProfile.ProfileID);
                        cmd.Parameters.AddWithValue("@Name", pricingProfile.Name);

                        // Uses the same MinValue/MaxValue-to-NULL and date-only rules as
                        // AddPricingProfile, so add and update store matching values.
                        if (pricingProfile.StartDate != DateTime.MinValue)
                            cmd.Parameters.AddWithValue("@StartDate", pricingProfile.StartDate.Date);
                        else
                            cmd.Parameters.AddWithValue("@StartDate", DBNull.Value);

                        if (pricingProfile.EndDate != DateTime.MaxValue)
                            cmd.Parameters.AddWithValue("@EndDate", pricingProfile.EndDate.Date);
                        else
                            cmd.Parameters.AddWithValue("@EndDate", DBNull.Value);

                        cmd.Parameters.AddWithValue("@MarkupType", pricingProfile.MarkupType);
                        cmd.Parameters.AddWithValue("@PreferencesXMLComp", Zip.ZipData(pricingProfile.ProfilePreferenceGroups.GetSerialization()));

                        cmd.ExecuteNonQuery();

                        if (pricingProfile.ProfileAssociations != null)
                        {
                            foreach (PricingProfileAssociation assoc in pricingProfile.ProfileAssociations)
                            {
                                using (SqlCommand cmd2 = new SqlCommand(
                                    @"INSERT INTO PricingProfileAssociations
                                        (ProfileID, AssociationID, AssociationType)
                                        VALUES
                                        (@ProfileID, @AssociationID, @AssociationType)", conn, trans))
                                {
                                    cmd2.CommandType = CommandType.Text;

                                    cmd2.Parameters.AddWithValue("@ProfileID", pricingProfile.ProfileID);
                                    cmd2.Parameters.AddWithValue("@AssociationID", assoc.AssociationID);
                                    cmd2.Parameters.AddWithValue("@AssociationType", assoc.AssociationType);

                                    cmd2.ExecuteNonQuery();
                                }
                            }
                        }
                    }

                    UpdateUserLastServerUpdateForPricingPofile(conn, pricingProfile.ProfileID, trans);

                    return true;
                });
        }

        /// <summary>
        /// Deletes the profile and its associations in one batch on one transaction. It returns
        /// true even when no row matched the ID.
        /// </summary>
        public override bool DeletePricingProfile(int ProfileID)
        {
            return m_oRetry.ExecuteWithRetry<bool>(
                (conn, trans) =>
                {
                    using (SqlCommand cmd = new SqlCommand(
                                @"DELETE FROM PricingProfiles WHERE ProfileID = @ProfileID;
                                DELETE FROM PricingProfileAssociations WHERE ProfileID = @ProfileID;", conn, trans))
                    {
                        cmd.CommandType = CommandType.Text;

                        cmd.Parameters.AddWithValue("@ProfileID", ProfileID);

                        cmd.ExecuteNonQuery();
                    }

                    // Runs after the rows are removed and passes only the ID, so the procedure
                    // cannot read the deleted profile's data here.
                    UpdateUserLastServerUpdateForPricingPofile(conn, ProfileID, trans);

                    return true;
                });
        }

        /// <summary>
        /// sets the proper last server update dates to reflect that pricing rules are changed.
        /// </summary>
        /// <param name="conn"></param>
        /// <param name="profileID"></param>
        /// <param name="trans"></param>
        private void UpdateUserLastServerUpdateForPricingPofile(SqlConnection conn, int profileID, SqlTransaction trans)
        {
            // Calls the stored procedure on the caller's connection and transaction, so its
            // changes belong to the same transaction as the profile edits.
            using (SqlCommand cmd = new SqlCommand("UpdateUserLastUpdatedDateForPricingProfile", conn, trans))
            {
                cmd.CommandType = CommandType.StoredProcedure;
                cmd.Parameters.AddWithValue("@ProfileID", profileID);
                cmd.ExecuteNonQuery();
            }
        }

        #endregion

        #region Product Tree Image Overrides

        /// <summary>
        /// Gets all product tree image override objects from the data store and returns them as a generic list.
        /// </summary>
        /// <param name="brandID"></param>
        public override List<ImageOverlayTreeNode> LoadProductTreeOverlayImageRules(int brandID)
        {
            // Each row from the LoadProductTreeOverlayImageRules procedure for the brand becomes
            // one node. A NULL column leaves that property at the node's default value.
            return m_oRetry.ExecuteWithRetry<List<ImageOverlayTreeNode>>(
                (conn) =>
                {
                    List<ImageOverlayTreeNode> returnList = new List<ImageOverlayTreeNode>();

                    using (SqlCommand cmd = new SqlCommand("LoadProductTreeOverlayImageRules", conn))
                    {
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.AddWithValue("@BrandID", brandID);

                        using (SqlDataReader reader = cmd.ExecuteReader())
                        {
                            while (reader.Read())
                            {
                                ImageOverlayTreeNode overlayNode = new ImageOverlayTreeNode();
                                if (reader["TreeNodeID"] != DBNull.Value)
                                {
                                    overlayNode.ID = Convert.ToInt32(reader["TreeNodeID"]);
                                }

                                if (reader["TreeNodeType"] != DBNull.Value)
                                {
                                    // Enum.Parse accepts either a member name or numeric text.
                                    // Numeric text is accepted even when it matches no defined
                                    // member, while other text throws and ends the whole load.
                                    overlayNode.SetTreeType((InTreeTypes) Enum.Parse(typeof(InTreeTypes), reader["TreeNodeType"].ToString()));
                                }

                                if (reader["ImageLocation"] != DBNull.Value)
                                {
                                    overlayNode.ImageLocation = reader["ImageLocation"].ToString();
                                }

                                DateTime tempValue;

                                // The date goes through ToString and DateTime.TryParse. A value
                                // that fails to parse is skipped without error, and the node keeps
                                // its default date.
                                object startDate = reader["StartDate"];
                                if (startDate != DBNull.Value && DateTime.TryParse(startDate.ToString(), out tempValue))
                                {
                                    overlayNode.StartDate = tempValue;
                                }

                                object endDate = reader["EndDate"];
                                if (endDate != DBNull.Value && DateTime.TryParse(endDate.ToString(), out tempValue))
                                {
                                    overlayNode.EndDate = tempValue;
                                }

                                returnList.Add(overlayNode);
                            }
                        }
                    }

                    return returnList;
                }
            );
        }

        /// <summary>
        /// Remove all unused image override paths
        /// </summary>
        public override void CleanupUnusedImagePaths()
        {
            // Deletes every image row whose ID no rule references through ImageID. Under SQL NOT
            // IN rules, a single NULL ImageID in the rules table makes the condition unknown for
            // every row, and nothing is deleted.
            m_oRetry.ExecuteWithRetry(
                (conn, trans) =>
                {
                    using (SqlCommand saveCmd = new SqlCommand(        
                        @"DELETE FROM [ProductTreeOverlayImages] WHERE ID NOT IN (SELECT ImageID FROM [ProductTreeOverlayImageRules])",
                        conn, trans))
                    {
                        saveCmd.ExecuteNonQuery();
                    }
                }
            );
        }

        /// <summary>
        /// Saves each of the passed in image overlay rules for the given brand to the data store.
        /// </summary>
        /// <param name="list"></param>
        /// <param name="brandID"></param>
        public override void SaveProductTreeImageOverlayRules(List<ImageOverlayTreeNode> list, int brandID)
        {
            // One command object is reused for every node. Parameters are added for each node and
            // cleared after execution, so the next node does not add the same names twice. An
            // empty list runs no procedure calls but still updates the users' last server update.
            m_oRetry.ExecuteWithRetry(
                (conn, trans) =>
                {
                    using (SqlCommand saveCmd = new SqlCommand("SaveProductOverlayImageRule", conn, trans))
                    {
                        saveCmd.CommandType = CommandType.StoredProcedure;
                        foreach (ImageOverlayTreeNode overlayImage in list)
                        {
                            saveCmd.Parameters.AddWithValue("@TreeNodeID", overlayImage.ID);
                            // The tree node type is sent to the stored procedure as its integer
                            // value.
                            saveCmd.Parameters.AddWithValue("@TreeNodeType", (int) overlayImage.Type);
                            saveCmd.Parameters.AddWithValue("@BrandID", brandID);
                            saveCmd.Parameters.AddWithValue("@ImageLocation", overlayImage.ImageLocation);
                            // Both dates go through the helper, which turns only DateTime.MinValue
                            // into NULL. An EndDate of DateTime.MaxValue is therefore passed as a
                            // real date.
                            saveCmd.Parameters.AddWithValue("@StartDate", SetProductTreeImageOverlayRulesDates(overlayImage.StartDate));

                            saveCmd.Parameters.AddWithValue("@EndDate", SetProductTreeImageOverlayRulesDates(overlayImage.EndDate));

                            saveCmd.ExecuteNonQuery();
                            saveCmd.Parameters.Clear();
                        }
                    }

                    // Runs once after all rules are saved, inside the same transaction.
                    UpdateUsersLastServerUpdate(conn, true, trans);
                }
            );
        }

        /// <summary>
        /// Returns DBNull if the date passed in is equal to DateTime.MinValue otherwise returns the date.
        /// </summary>
        /// <param name="dateToAdd"></param>
        /// <returns></returns>
        private object SetProductTreeImageOverlayRulesDates(DateTime dateToAdd)
        {
            // Only an exact DateTime.MinValue maps to DBNull. Every other value, MaxValue
            // included, is returned boxed as object so that either result fits AddWithValue.
            if (dateToAdd.Equals(DateTime.MinValue))
            {
                return DBNull.Value;
            }
            
            return dateToAdd;
        }

        #endregion

        #region Product Tree Overlay Image Rules

        /// <summary>
        /// Get a collection of product tree overlay image rules.
        /// </summary>
        /// <returns>The collection of product tree overlay image rules </returns>
        public override ProductTreeOverlayImageRuleEntityList GetProductTreeOverlayImageRules()
        {
            // Reads the whole rules table with no brand filter. A row is kept only when its IDs
            // and type parse; other rows are skipped without error.
            return m_oRetry.ExecuteWithRetry<ProductTreeOverlayImageRuleEntityList>(
                (conn) =>
                {
                    var overlayImageRules = new ProductTreeOverlayImageRuleEntityList();

                    using (var cmd = new SqlCommand(@"SELECT TreeNodeID, TreeNodeType, BrandID, ImageID, StartDate, EndDate 
                                    from ProductTreeOverlayImageRules", conn))
                    using (var reader = cmd.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            int treeNodeId;
                            int brandId;
                            int imageId;
                            byte treeNodeType;
                            // A NULL ImageID is not checked against DBNull directly, but its
                            // ToString gives an empty string, TryParse fails and the row is
                            // dropped. TreeNodeType must fit a byte (0 to 255), or the row is
                            // dropped too.
                            if (reader["TreeNodeID"] != DBNull.Value && reader["TreeNodeType"] != DBNull.Value &&
                                reader["BrandID"] != DBNull.Value && int.TryParse(reader["TreeNodeID"].ToString(), out treeNodeId) &&
                                byte.TryParse(reader["TreeNodeType"].ToString(), out treeNodeType) && int.TryParse(reader["BrandID"].ToString(), out brandId) &&
                                int.TryParse(reader["ImageID"].ToString(), out imageId))
                            {
                                DateTime startDate;
                                DateTime endDate;
                                // The dates are not checked for NULL. A NULL gives an empty
                                // string, TryParse fails and sets DateTime.MinValue, so a NULL end
                                // date reads as MinValue here, while GetProductTreeImageOverlay
                                // reads it as MaxValue.
                                DateTime.TryParse(reader["StartDate"].ToString(), out startDate);
                                DateTime.TryParse(reader["EndDate"].ToString(), out endDate);

                                var productTreeOverlayImageRuleEntity = new ProductTreeOverlayImageRuleEntity()
                                {
                                    BrandId = brandId,
                                    TreeNodeId = treeNodeId,
                                    ImageId = imageId,
                                    TreeNodeType = treeNodeType,
                                    StartDate = startDate,
                                    EndDate = endDate
                                };
                                overlayImageRules.Add(productTreeOverlayImageRuleEntity);
                            }
                        }
                    }
                    return overlayImageRules;
                });
        }

        /// <summary>
        /// Get a collection of product tree overlay image file paths.
        /// </summary>
        /// <returns>The collection of product tree overlay image rules file paths</returns>
        public override ProductTreeOverlayImageToFilePathEntityList GetProductTreeOverlayImageFilePaths()
        {
            // Returns every image row that has a non-NULL, integer ID and a non-empty location.
            return m_oRetry.ExecuteWithRetry<ProductTreeOverlayImageToFilePathEntityList>(
                (conn) =>
                {
                    var overlayImages = new ProductTreeOverlayImageToFilePathEntityList();

                    using (var cmd = new SqlCommand("SELECT ID, ImageLocation " +
                                                    "from ProductTreeOverlayImages", conn))
                    using (var reader = cmd.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            int id;
                            string imageLocation;
                            if (reader["ID"] != DBNull.Value && reader["ImageLocation"] != DBNull.Value &&
                                int.TryParse(reader["ID"].ToString(), out id))
                            {
                                imageLocation = reader["ImageLocation"].ToString();
                                // Only null or empty locations are skipped; a whitespace-only
                                // location is kept.
                                if (string.IsNullOrEmpty(imageLocation)) { continue; }
                                var imageEntity = new ProductTreeOverlayImageToFilePathEntity()
                                {
                                    ID = id, ImageLocation = imageLocation
                                };
                                overlayImages.Add(imageEntity);
                            }
                        }

                    }
                    return overlayImages;
                });
        }

        /// <summary>
        /// Get a collection of product tree overlay image file paths that match based on the filter condition being passed in.
        /// </summary>
        /// <param name="queryFilter"></param>
        /// <returns>The collection of ProductTree Image Overlay rules </returns>

        public override IEnumerable<ProdNodeImageOverlay> GetProductTreeImageOverlay(string queryFilter)
        {
            // Runs the query built from the caller's filter. It turns each joined row that has
            // node, type, brand and image location into an overlay entry holding exactly one
            // image.
            return m_oRetry.ExecuteWithRetry<List<ProdNodeImageOverlay>>(
                (conn) =>
                {
                    var overlayList = new List<ProdNodeImageOverlay>();

                    using (var cmd = new SqlCommand(BuildGetProductTreeImageOverlayQuery(queryFilter), conn))
                    {
                        using (var reader = cmd.ExecuteReader())
                        {
                            while (reader.Read())
                            {
                                if (reader["TreeNodeID"] == DBNull.Value || reader["TreeNodeType"] == DBNull.Value ||
                                     reader["BrandID"] == DBNull.Value || reader["ImageLocation"] == DBNull.Value)
                                    continue;

                                // Entries are not merged, so a tree node with three rules appears
                                // three times in the result, each time with one overlay.
                                var overlayEntry = new ProdNodeImageOverlay(Convert.ToInt32(reader["BrandID"]), Convert.ToInt32(reader["TreeNodeID"]),
                                    (InTreeTypes)Convert.ToInt32(reader["TreeNodeType"]), new List<IImageOverlay>());

                                // A missing start or end date leaves the image shown from the beginning or without end.
                                DateTime startDate = reader["StartDate"] == DBNull.Value ? DateTime.MinValue : Convert.ToDateTime(reader["StartDate"]);
                                DateTime endDate = reader["EndDate"] == DBNull.Value ? DateTime.MaxValue : Convert.ToDateTime(reader["EndDate"]);
                                overlayEntry.AddImageOverlay(new ImageOverlay(Convert.ToString(reader["ImageLocation"]), startDate, endDate));

                                overlayList.Add(overlayEntry);
                            }
                        }
                    }

                    return overlayList;

                });
        }

        /// <summary>
        /// Joins rules to images on ImageID. Because this is an inner join, a rule whose image row
        /// is missing returns nothing.
        /// </summary>
        private string BuildGetProductTreeImageOverlayQuery(string queryFilter)
        {
            StringBuilder newQuery = new StringBuilder();
                                    newQuery.Append(@"SELECT PTOIR.TreeNodeID, PTOIR.TreeNodeType, PTOIR.BrandID, PTOIR.StartDate, PTOIR.EndDate, PTOI.ImageLocation  
                                        FROM ProductTreeOverlayImageRules PTOIR 
                                        INNER JOIN ProductTreeOverlayImages PTOI on PTOIR.ImageID = PTOI.ID");

            // A null or empty filter adds no WHERE clause and returns all joined rows. Otherwise
            // the filter is appended verbatim and must be a valid SQL condition over the aliases
            // PTOIR and PTOI; for example, "PTOIR.BrandID = 3" produces "... WHERE PTOIR.BrandID =
            // 3".
            if (!String.IsNullOrEmpty(queryFilter))
            {
                newQuery.Append(" WHERE ");
                newQuery.Append(queryFilter);
            }

            return newQuery.ToString();
        }

        #endregion

        #region GlobalSettings
        /// <summary>
        /// Query the value of a global setting from the database
        /// </summary>
        /// <param name="settingName"></param>
        /// <returns></returns>
        public override string GetGlobalSetting(string settingName)  
        {
            // Returns the SettingValue of the first matching row as text. It returns an empty
            // string when no row matches and also when the value is NULL, since DBNull.ToString
            // gives an empty string.
            return m_oRetry.ExecuteWithRetry<string>((conn) =>
            {
                string value = "";

                using (SqlCommand cmd = new SqlCommand("SELECT SettingValue FROM GlobalSettings WHERE SettingName = @SettingName", conn))
                {
                    // A null setting name is searched as an empty string, which keeps the
                    // parameter from being null.
                    cmd.Parameters.AddWithValue("@SettingName", settingName ?? string.Empty);

                    SqlDataReader reader = cmd.ExecuteReader();
                    if (reader.Read())
                    {
                        value = reader["SettingValue"].ToString();
                    }
                    reader.Close();
                }

                return value;
            });
        }

        /// <summary>
        /// Hands the connection string to ApplicationDatabaseSchema and passes the field by
        /// reference, so that helper can both read and write the value kept on this instance
        /// between calls.
        /// </summary>
        public override bool IsCalnovioEnvironment()
        {
            return ApplicationDatabaseSchema.IsCalnovioEnvironment(ConnectionString, ref m_IsCalnovioEnvironment);            
        }

        #endregion

        #region A/B Testing

        /// <summary>
        /// Retrieves all current A/B tests.
        /// </summary>
        /// <returns>A list containing all active A/B tests.</returns>
        /// <remarks>
        /// A/B tests will be included in the collection if they have status = 0, 
        /// EndDate = null or EndDate is greater than today and it's start date is less than
        /// or equal to today. 
        /// </remarks>
        public override ABTestDefinitionCollection GetAllABTests()
        {
            // DateTime.Today is a date at midnight. A test starting today is included, and one
            // whose EndDate equals today is already excluded by the strict greater-than. The open
            // reader is handed to FillABTestDefinitions, which builds the collection before the
            // reader is disposed.
            return m_oRetry.ExecuteWithRetry<ABTestDefinitionCollection>(
                (SqlConnection conn) =>
                {
                    const string sqlTestStatusAndLastUpdated =
                        @"SELECT TestCode, Status, ActionCode, StartDate, EndDate, TestDefinition, LastUpdated 
                                    FROM ABTestDefinitions WHERE Status = 0 AND StartDate <= @today AND (EndDate IS NULL OR EndDate > @today)";

                    ABTestDefinitionCollection coll;

                    using (SqlCommand cmd = new SqlCommand(sqlTestStatusAndLastUpdated, conn))
                    {
                        cmd.Parameters.AddWithValue("@today", DateTime.Today);
                        using (SqlDataReader re = cmd.ExecuteReader())
                        {
                            coll = ABTestDefinition.FillABTestDefinitions(re);
                        }
                    }

                    return coll;
                }
            );
        }


        /// <summary>
        /// Makes the stored codes for one quote match the given collection through a
        /// SqlDataAdapter. It loads the existing rows, adds the codes that are missing, changes the
        /// ones whose values differ and marks the rest deleted. A single Update then sends an
        /// INSERT, UPDATE or DELETE for each row according to its state, on the caller's
        /// transaction.
        /// </summary>
        private void SaveABTestCodes(Guid quotationID, ABTestCodeCollection testCodes, SqlConnection pplusConn, SqlTransaction trans)
        {
            string selectCmd =
                 @"SELECT QuoteID,Code,ActionCode,TestGroup,Reason FROM ABTestCodes WHERE QuoteID = @QuoteID";

            string updateCmd =
                    @"UPDATE ABTestCodes SET ActionCode = @ActionCode, TestGroup = @TestGroup, Reason = @Reason WHERE QuoteID = @QuoteID AND Code = @Code";

            string deleteCmd =
                    @"DELETE FROM ABTestCodes WHERE QuoteID = @QuoteID AND Code = @Code";

            string insertCmd =
                    @"INSERT INTO ABTestCodes (QuoteID,Code,ActionCode,TestGroup,Reason) VALUES (@QuoteID,@Code,@ActionCode,@TestGroup,@Reason)";

            using (SqlCommand selectCommand = new SqlCommand(selectCmd, pplusConn, trans))
            using (SqlCommand updateCommand = new SqlCommand(updateCmd, pplusConn, trans))
            using (SqlCommand deleteCommand = new SqlCommand(deleteCmd, pplusConn, trans))
            using (SqlCommand insertCommand = new SqlCommand(insertCmd, pplusConn, trans))
            {
                selectCommand.Parameters.AddWithValue("@QuoteID", quotationID);

                // These parameters are bound to source column names, so the adapter fills them
                // from each changed row during Update. @QuoteID is a fixed value because every row
                // belongs to the same quote.
                updateCommand.Parameters.Add("@ActionCode", SqlDbType.VarChar, 50, "ActionCode");
                updateCommand.Parameters.Add("@TestGroup", SqlDbType.Int, 4, "TestGroup");
                updateCommand.Parameters.Add("@Reason", SqlDbType.Int, 4, "Reason");
                updateCommand.Parameters.AddWithValue("@QuoteID", quotationID);
                updateCommand.Parameters.Add("@Code", SqlDbType.VarChar, 50, "Code");

                deleteCommand.Parameters.AddWithValue("@QuoteID", quotationID);
                deleteCommand.Parameters.Add("@Code", SqlDbType.VarChar, 50, "Code");

                insertCommand.Parameters.AddWithValue("@QuoteID", quotationID);
                insertCommand.Parameters.Add("@Code", SqlDbType.VarChar, 50, "Code");
                insertCommand.Parameters.Add("@ActionCode", SqlDbType.VarChar, 50, "ActionCode");
                insertCommand.Parameters.Add("@TestGroup", SqlDbType.Int, 4, "TestGroup");
                insertCommand.Parameters.Add("@Reason", SqlDbType.Int, 4, "Reason");

                using (SqlDataAdapter da = new SqlDataAdapter(selectCommand))
                {
                    da.UpdateCommand = updateCommand;
                    da.DeleteCommand = deleteCommand;
                    da.InsertCommand = insertCommand;

                    DataTable abTestCodeTable = new DataTable();

                    da.Fill(abTestCodeTable);

                    // The key is set after Fill so that Rows.Find can look rows up by (QuoteID,
                    // Code). Setting it fails if the loaded rows already hold a duplicate pair.
                    abTestCodeTable.PrimaryKey = new DataColumn[] 
                    { 
                        abTestCodeTable.Columns["QuoteID"],
                        abTestCodeTable.Columns["Code"]
                    };

                    foreach (ABTestCode testCode in testCodes)
                    {
                        // A code not found gets a new row in the Added state, which the adapter
                        // turns into an INSERT.
                        DataRow checkRow = abTestCodeTable.Rows.Find(new object[] { quotationID, testCode.Code });

                        if (checkRow == null)
                        {
                            checkRow = abTestCodeTable.NewRow();
                            checkRow["QuoteID"] = quotationID;
                            checkRow["Code"] = testCode.Code;
                            checkRow["ActionCode"] = testCode.ActionCode;
                            checkRow["TestGroup"] = (int)testCode.Group;
                            checkRow["Reason"] = (int)testCode.Reason;
                            abTestCodeTable.Rows.Add(checkRow);
                        }
                        else
                        {
                            // Each field is written only when it differs, so a row whose values
                            // all match stays Unchanged and Update sends no statement for it.
                            ConditionalUpdate(checkRow, "ActionCode", testCode.ActionCode);
                            ConditionalUpdate(checkRow, "TestGroup", (int)testCode.Group);
                            ConditionalUpdate(checkRow, "Reason", (int)testCode.Reason);
                        }
                    }

                    // Delete on a loaded row only marks it Deleted without removing it from Rows,
                    // so the loop keeps enumerating. The adapter later turns these rows into
                    // DELETE statements keyed on QuoteID and Code.
                    foreach (DataRow row in abTestCodeTable.Rows)
                    {
                        if (!testCodes.HasTestCode(row["Code"].ToString()))
                        {
                            row.Delete();
                        }
                    }

                    da.Update(abTestCodeTable);
                }
            }
        }

        /// <summary>
        /// Reads the codes for a quote on the caller's connection, using column ordinals that
        /// follow the SELECT order: Code, ActionCode, TestGroup, Reason. GetString and GetInt32
        /// need non-NULL values in all four columns.
        /// </summary>
        private ABTestCodeCollection GetTestCodesForQuote(Guid quoteID, SqlConnection connection)
        {
            ABTestCodeCollection codes = new ABTestCodeCollection();

            const string getSQL = @"SELECT Code,ActionCode,TestGroup,Reason FROM ABTestCodes WHERE QuoteID = @QuoteID";

            using (SqlCommand cmd = new SqlCommand(getSQL, connection))
            {
                cmd.Parameters.AddWithValue("@QuoteID", quoteID);
                using (SqlDataReader rdr = cmd.ExecuteReader())
                {
                    while (rdr.Read())
                    {
                        codes.AddTestCode(rdr.GetString(0), rdr.GetString(1),
                            (ABTestGroup)rdr.GetInt32(2), (ABTestGroupReason)rdr.GetInt32(3));
                    }
                }
            }

            return codes;
        }

        /// <summary>
        /// Casts the current cell to T and compares it with the new value, and writes the value
        /// only when they differ. It returns true when it writes. T must match the stored type,
        /// which is why callers pass group and reason as int; for example, an ActionCode equal to
        /// the stored one returns false and leaves the row untouched.
        /// </summary>
        private bool ConditionalUpdate<T>(DataRow row, string field, T value) where T : IEquatable<T>
        {
            if (!value.Equals((T)row[field]))
            {
                row[field] = value;
                return true;
            }
            return false;
        }

        #endregion

        #region Synchronization Local Tables

        /// <summary>
        /// Sends the table type's integer value as TypeID. When no row matches, ExecuteScalar
        /// returns null and the method returns DateTime.MinValue.
        /// </summary>
        public override DateTime GetSynchronizationTableLastModified(LocalSynchronizationTableType tableType)
        {
            return m_oRetry.ExecuteWithRetry<DateTime>((conn) =>
            {
                object lastModifiedTableFromSQL;
                DateTime lastModifiedTable = DateTime.MinValue;

                using (SqlCommand cmd = conn.CreateCommand())
                {
                    cmd.CommandText = "SELECT LastModified FROM LocalSynchronizationTables WHERE TypeID = @TypeID";
                    cmd.Parameters.AddWithValue("@TypeID", Convert.ToInt32(tableType));
                    lastModifiedTableFromSQL = cmd.ExecuteScalar();
                }

                if (lastModifiedTableFromSQL != null)
                {
                    lastModifiedTable = Convert.ToDateTime(lastModifiedTableFromSQL);
                }

                return lastModifiedTable;
            });
        }

        #endregion

        #region Quote Hash Code Type Version

        public override QuoteHashCodeTypeVersion GetQuoteHashCodeTypeVersion(Guid quoteID)
        {
            // Hands the connection and transaction from the retry wrapper to the static helper,
            // which does the actual lookup.
            return m_oRetry.ExecuteWithRetry<QuoteHashCodeTypeVersion>((conn, trans) => 
            {
                return RemoteDataAccessSQLStatic.GetQuoteHashCodeTypeVersion(quoteID, conn, trans);
            });
        }

        #endregion
    }
}

#region rmcc.end
#pragma warning restore 0612
#endregion
