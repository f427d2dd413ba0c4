/*
 * Saves and reads a user's preferences and saved favorites in SQL Server, and works out which
 * favorites a client must add, update or delete to match the server. Database work runs inside
 * m_oRetry or m_oRetryNoEnlist ExecuteWithRetry callbacks, which supply a connection and, for
 * writes, a transaction. Each favorite write also stamps the user's last-updated time on that same
 * connection and transaction. Reads turn rows into Favorite objects through GetFavorite, and
 * drawings are loaded afterwards on the same connection once the reader has been disposed. Syncing
 * calls IsFavoriteExist once per local favorite, then GetNewUpdateFavorites, whose WHERE text and
 * parameters come from BuildWhereForGetFavoritesByID.
 */
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Globalization;
using System.Text;
using FENMERO.ParadigmSqlRetry.SqlServer;
using FENMERO.UnitConfigurationDataAccess;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        /// <summary>
        /// Replaces every stored preference of the current user (this.UserID, not a value taken
        /// from the list) with the contents of alPrefs. It deletes the user's rows, then loads the
        /// table schema through a DataSet, adds one new row per preference and writes them back
        /// with adapter-generated INSERTs. The lock on m_oLockObject lets only one save run at a
        /// time on this instance.
        /// </summary>
        public override void SavePreferences(ZALDETIA.CommonLibrary.Preferences.clsPreferencesList alPrefs)
        {
            lock (m_oLockObject)
            {
                //need to check for translation
                if (ZALDETIA.CommonLibrary.Preferences.QuotingPreferences.CheckForTranslation)
                {
                    // Translation swaps in a new list before any database work, so the rows
                    // written below hold the translated values.
                    alPrefs = ZALDETIA.CommonLibrary.Preferences.QuotingPreferences.TranslatePreferenceList(alPrefs, false);
                }

                // The delete and the inserts receive the same conn and trans, so they run as one
                // unit of work rather than as separate commands.
                m_oRetryNoEnlist.ExecuteWithRetry((conn, trans) =>
                {
                    //first delete all current preferences 
                    string cmdString = "DELETE FROM Preferences WHERE UserID = @UserID";
                    SqlCommand oCommand = new SqlCommand(cmdString, conn, trans);
                    SqlParameter userIdParameter = new SqlParameter("@UserID", SqlDbType.UniqueIdentifier);
                    userIdParameter.Value = this.UserID;
                    oCommand.Parameters.Add(userIdParameter);
                    oCommand.CommandType = CommandType.Text;
                    oCommand.CommandTimeout = CommandTimeOut;
                    oCommand.ExecuteNonQuery();

                    //insert new preferences
                    cmdString = "SELECT * FROM Preferences WHERE UserID = @UserID";
                    oCommand = new SqlCommand(cmdString, conn, trans);
                    userIdParameter = new SqlParameter("@UserID", SqlDbType.UniqueIdentifier);
                    userIdParameter.Value = this.UserID;
                    oCommand.Parameters.Add(userIdParameter);
                    oCommand.CommandType = CommandType.Text;
                    oCommand.CommandTimeout = CommandTimeOut;
                    // The SELECT is used mainly for its schema: after the delete above it matches
                    // no rows for this user within the transaction. SqlCommandBuilder derives the
                    // INSERT that Update will need from this SELECT text.
                    SqlDataAdapter oDataAdapter = new SqlDataAdapter(oCommand);
                    SqlCommandBuilder commandBuilder = new SqlCommandBuilder(oDataAdapter);
                    DataSet dsData = new DataSet();
                    // AddWithKey brings the column and key schema into the DataSet, so NewRow
                    // below has every column even when the fill returns no data.
                    oDataAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                    oDataAdapter.Fill(dsData, "Preferences");

                    //clear out rows
                    dsData.Tables[0].Rows.Clear();

                    //build out the new rows
                    DataRow newRow;
                    // Rows.Clear above removes any filled rows outright rather than marking them
                    // Deleted, so Update sends only INSERTs, one per preference here. An empty
                    // list leaves the user with no preferences at all.
                    foreach (ZALDETIA.CommonLibrary.Preferences.clsPreferences cPrefs in alPrefs)
                    {
                        newRow = dsData.Tables[0].NewRow();
                        // Each row gets a fresh Guid ID, so repeated saves never reuse the IDs of
                        // the deleted rows.
                        newRow["ID"] = System.Guid.NewGuid();
                        newRow["UserID"] = this.UserID;
                        newRow["Name"] = cPrefs.Name;
                        newRow["QuestionAnswerName"] = cPrefs.AnswerName;
                        newRow["QuestionAnswerValue"] = cPrefs.AnswerValue;
                        newRow["GroupName"] = cPrefs.GroupName;
                        newRow["BrandID"] = cPrefs.BrandID;
                        newRow["BackendGroupName"] = cPrefs.BackendGroupName;
                        newRow["HeaderName"] = cPrefs.HeaderName;
                        dsData.Tables[0].Rows.Add(newRow);
                    }
                    // Only rows in the Added state produce commands. With three preferences in
                    // alPrefs, this sends three INSERT statements.
                    oDataAdapter.Update(dsData, "Preferences");
                });
            }
        }

        /// <summary>
        /// Runs the UpdateUserLastUpdated procedure on the caller's connection and inside the
        /// caller's transaction, so the timestamp change belongs to the same unit of work as the
        /// favorite write that triggered it.
        /// </summary>
        private void UpdateUserLastUpdated(Guid userID, SqlConnection conn, SqlTransaction trans)
        {
            using (SqlCommand command = new SqlCommand("UpdateUserLastUpdated", conn, trans))
            {
                command.CommandTimeout = CommandTimeOut;
                command.CommandType = CommandType.StoredProcedure;
                command.Parameters.AddWithValue("@UserID", userID);
                command.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Inserts the favorite when FavoriteID is 0 and updates it otherwise. Either statement
        /// ends with a SELECT of the ID, which is written back into favorite.FavoriteID. It then
        /// saves the unit configuration hash, ensures a drawing hash entry exists and stamps the
        /// user's last-updated time. It returns true once all of these steps have run.
        /// </summary>
        public override bool SaveFavorite(Favorite favorite)
        {
            // The branch is decided once, outside the callback. A retry therefore takes the same
            // INSERT or UPDATE path even though the first attempt may already have set FavoriteID.
            bool isNewFavorite = favorite.FavoriteID == 0;
            return m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                string cmdString;
                if (isNewFavorite)
                {
                    // SCOPE_IDENTITY returns the identity value generated by this INSERT in the
                    // current scope, which becomes the new favorite's ID.
                    cmdString = @"INSERT INTO Favorites
	                                (UserID, ClientID, BrandID, Name, [Description], LastUpdated, UnitConfigHashCode, UnitConfigHashCheckDigit, UnitDrawingHashCode, UnitDrawingHashCheckDigit, Tags) 
	                            VALUES 
	                                (@UserID, @ClientID, @BrandID, @Name, @Description, @LastUpdated, @UnitConfigHashCode, @UnitConfigHashCheckDigit, @UnitDrawingHashCode, @UnitDrawingHashCheckDigit, @Tags)
	                            SELECT SCOPE_IDENTITY() AS ID";
				}
				else
				{
                    // The trailing SELECT echoes @FavoriteID, so the reader returns the ID even
                    // when no row matched the WHERE.
                    cmdString = @"UPDATE Favorites SET UserID = @UserID, ClientID = @ClientID, BrandID = @BrandID, Name = @Name, [Description] = @Description, 
                                LastUpdated = @LastUpdated, UnitConfigHashCode = @UnitConfigHashCode, UnitConfigHashCheckDigit = @UnitConfigHashCheckDigit, UnitDrawingHashCode = @UnitDrawingHashCode,
                                UnitDrawingHashCheckDigit = @UnitDrawingHashCheckDigit, Tags = @Tags
                                WHERE FavoriteID = @FavoriteID 
                                SELECT @FavoriteID AS ID";
                }

                using (SqlCommand command = new SqlCommand(cmdString, conn, trans))
                {
                    command.CommandTimeout = CommandTimeOut;
                    command.CommandType = CommandType.Text;
                    // @FavoriteID is added in both branches. The INSERT text does not refer to it.
                    command.Parameters.AddWithValue("@FavoriteID", favorite.FavoriteID);
                    command.Parameters.AddWithValue("@UserID", favorite.UserID);
                    command.Parameters.AddWithValue("@ClientID", favorite.ClientID);
                    command.Parameters.AddWithValue("@BrandID", favorite.BrandID);
                    command.Parameters.AddWithValue("@Description", favorite.Description);
                    // Formatting to "yyyy-MM-dd HH:mm:ss" and parsing back drops fractional
                    // seconds. For example, 10:15:30.789 is stored as 10:15:30.
                    // BuildWhereForGetFavoritesByID applies the same truncation when comparing
                    // times.
                    command.Parameters.AddWithValue("@LastUpdated", DateTime.ParseExact(favorite.LastUpdatedDate.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture), "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture));
                    command.Parameters.AddWithValue("@Name", favorite.Name);
                    command.Parameters.AddWithValue("@UnitConfigHashCode", favorite.UnitConfigHashCode);
                    command.Parameters.AddWithValue("@UnitConfigHashCheckDigit", favorite.UnitConfigHashCheckDigit);
                    command.Parameters.AddWithValue("@UnitDrawingHashCode", favorite.UnitDrawingHashCode);
                    command.Parameters.AddWithValue("@UnitDrawingHashCheckDigit", favorite.UnitDrawingHashCheckDigit);
                    // A parameter whose Value is null is not sent to SQL Server at all.
                    // DBNull.Value is used instead so that missing tags are stored as NULL.
                    if (favorite.Tags != null)
                    {
                        command.Parameters.AddWithValue("@Tags", favorite.Tags);
                    }
                    else
                    {
                        command.Parameters.AddWithValue("@Tags", DBNull.Value);
                    }
                    using (SqlDataReader oReader = command.ExecuteReader())
                    {
                        while (oReader.Read())
                        {
                            // The reader yields the single ID row from the trailing SELECT. A NULL
                            // ID leaves FavoriteID as it was.
                            if (oReader["ID"] != DBNull.Value)
                            {
                                favorite.FavoriteID = Convert.ToInt32(oReader["ID"]);
                            }
                        }
                    }
                }

                // The unit configuration hash save is not given conn or trans. It receives its own
                // lock object, m_oUnitConfigHashLock, together with a deferred callback for the
                // attribute data.
                m_oUnitConfigurationDataAccess.SaveUnitConfigHash
                (
                    favorite.LineItemMaster.IsUnitConfigurationLoaded,
                    favorite.LineItemMaster.UnitConfigurationHashCode,
                    favorite.LineItemMaster.UnitConfigurationHashCheckDigit,
                    string.Empty,
                    0,
                    favorite.LineItemMaster.UnitConfigurationNative,
                    () => GenerateAttributeData(favorite.LineItemMaster), // we want this done when we have the lock!
                    m_oUnitConfigHashLock
                );
                //reset the unit drawing hash Entry
                EnsureUnitDrawingHashEntryExists(
                    favorite.LineItemMaster.UnitDrawingHashCode,
                    favorite.LineItemMaster.UnitDrawingHashCheckDigit,
                    favorite.LineItemMaster.SerializedDrawingPrimesNative,
                    CommandTimeOut, string.Empty, 0);

                //update last updated field in user table for current user
                UpdateUserLastUpdated(favorite.UserID, conn, trans);

                return true;
            });
        }

        /// <summary>
        /// Reads one favorite through the GetUserFavorite procedure. If no row comes back, the
        /// result is a new, empty Favorite. If several rows come back, the last one wins. Drawing
        /// data is loaded only when loadUnitConfiguration is set.
        /// </summary>
        public override Favorite GetUserFavorite(int favoriteID, bool loadUnitConfiguration)
        {
            return m_oRetryNoEnlist.ExecuteWithRetry((conn) =>
            {
                Favorite favorite = new Favorite();
                using (SqlCommand command = new SqlCommand("GetUserFavorite", conn))
                {
                    command.CommandTimeout = CommandTimeOut;
                    command.CommandType = CommandType.StoredProcedure;
                    command.Parameters.AddWithValue("@FavoriteID", favoriteID);

                    using (SqlDataReader oReader = command.ExecuteReader())
                    {
                        while (oReader.Read())
                        {
                            favorite = GetFavorite(oReader, loadUnitConfiguration);
                        }
                    }
                }

				// The drawing is fetched after the reader's using block has ended, because an open
				// data reader occupies the connection. The check "> -1" accepts 0, which is also
				// what GetFavorite stores for a NULL check digit.
				if (loadUnitConfiguration && !string.IsNullOrEmpty(favorite.UnitDrawingHashCode) && (favorite.UnitDrawingHashCheckDigit > -1))
				{
					favorite.LineItemMaster.SerializedDrawingPrimesNative = RemoteDataAccessSQLStatic.LoadUnitDrawingHash(favorite.UnitDrawingHashCode, favorite.UnitDrawingHashCheckDigit, conn, CommandTimeOut);
				}

				return favorite;
            });
        }

        /// <summary>
        /// Maps the reader's current row into a new Favorite. FavoriteID, UserID, ClientID,
        /// BrandID, Name and LastUpdated are converted without a DBNull check, so those columns
        /// must hold values. Nullable text columns become string.Empty, and nullable check digits
        /// become 0.
        /// </summary>
        private Favorite GetFavorite(SqlDataReader oReader, bool loadUnitConfiguration)
        {
            Favorite favorite = new Favorite();
            favorite.ClientName = (oReader["ClientName"] != DBNull.Value ? oReader["ClientName"].ToString() : string.Empty);
            favorite.FavoriteID = Convert.ToInt32(oReader["FavoriteID"].ToString());
            favorite.UserID = new Guid(oReader["UserID"].ToString());
            favorite.ClientID = new Guid(oReader["ClientID"].ToString());
            favorite.BrandID = int.Parse(oReader["BrandID"].ToString());
            favorite.Name = oReader["Name"].ToString();
            favorite.Description = (oReader["Description"] != DBNull.Value ? oReader["Description"].ToString() : string.Empty);
            favorite.LastUpdatedDate = Convert.ToDateTime(oReader["LastUpdated"].ToString());
            favorite.UnitConfigHashCode = (oReader["UnitConfigHashCode"] != DBNull.Value ? oReader["UnitConfigHashCode"].ToString() : string.Empty);
            favorite.UnitConfigHashCheckDigit = (oReader["UnitConfigHashCheckDigit"] != DBNull.Value ? Convert.ToInt32(oReader["UnitConfigHashCheckDigit"]) : 0);
            favorite.UnitDrawingHashCode = (oReader["UnitDrawingHashCode"] != DBNull.Value ? oReader["UnitDrawingHashCode"].ToString() : string.Empty);
            favorite.UnitDrawingHashCheckDigit = (oReader["UnitDrawingHashCheckDigit"] != DBNull.Value ? Convert.ToInt32(oReader["UnitDrawingHashCheckDigit"]) : 0);
            // Gives the favorite a default line item with the favorite's brand and a quantity of
            // 1, so the unit configuration and drawing loads have an object to fill.
            if (favorite.LineItemMaster == null)
            {
                favorite.LineItemMaster = new clsLineItemMaster();
                favorite.LineItemMaster.BrandID = favorite.BrandID;
                favorite.LineItemMaster.Quantity = 1;
            }
            // This load runs once per row while the caller's reader is still open, and only when a
            // configuration hash code is present.
            if (loadUnitConfiguration && !string.IsNullOrEmpty(favorite.UnitConfigHashCode) && favorite.UnitConfigHashCheckDigit > -1)
            {
                favorite.LineItemMaster.UnitConfigurationNative = LoadUnitConfigHash(favorite.UnitConfigHashCode, favorite.UnitConfigHashCheckDigit);
            }

            return favorite;
        }

        /// <summary>
        /// Returns every favorite of userID in reader order, each mapped by GetFavorite. When
        /// LoadUnitDrawing is set, drawings are loaded one per favorite in a second pass, after the
        /// reader is closed.
        /// </summary>
        public override Favorites GetAllUserFavorites(Guid userID, bool loadUnitConfiguration, bool LoadUnitDrawing)
        {
            return m_oRetryNoEnlist.ExecuteWithRetry((conn) =>
            {
                Favorites favorites = new Favorites();
                using (SqlCommand command = new SqlCommand("GetAllUserFavorites", conn))
                {
                    command.CommandTimeout = CommandTimeOut;
                    command.CommandType = CommandType.StoredProcedure;
                    command.Parameters.AddWithValue("@UserID", userID);

                    using (SqlDataReader oReader = command.ExecuteReader())
                    {
                        while (oReader.Read())
                        {
                            Favorite favorite = GetFavorite(oReader, loadUnitConfiguration);
                            favorites.Add(favorite);
                        }
                    }
                }

                if (LoadUnitDrawing)
                {
                    foreach (Favorite favorite in favorites)
                    {
                        if (!string.IsNullOrEmpty(favorite.UnitDrawingHashCode) && (favorite.UnitDrawingHashCheckDigit > -1))
                        {
                            favorite.LineItemMaster.SerializedDrawingPrimesNative = RemoteDataAccessSQLStatic.LoadUnitDrawingHash(favorite.UnitDrawingHashCode, favorite.UnitDrawingHashCheckDigit, conn, CommandTimeOut);
                        }
                    }
                }

                return favorites;
            });
        }

        /// <summary>
        /// Takes column 0 of the last row returned by GetUserFavoriteCount and returns 0 when there
        /// are no rows. The (int) cast requires that column to be an int.
        /// </summary>
        public override int GetUserFavoriteCount(Guid userID)
        {
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                int userFavoriteCount = 0;
                using (SqlCommand command = new SqlCommand("GetUserFavoriteCount", conn))
                {
                    command.CommandTimeout = CommandTimeOut;
                    command.CommandType = CommandType.StoredProcedure;
                    command.Parameters.AddWithValue("@UserID", userID);

                    using (SqlDataReader oReader = command.ExecuteReader())
                    {
                        while (oReader.Read())
                        {
                            userFavoriteCount = (int)oReader[0];
                        }
                    }
                }

                return userFavoriteCount;
            });
        }

        /// <summary>
        /// The DeleteFavorite procedure receives only favoriteID. userID is used just to stamp the
        /// last-updated time inside the same transaction.
        /// </summary>
        public override bool DeleteFavorite(int favoriteID, Guid userID)
        {
            return m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                using (SqlCommand command = new SqlCommand("DeleteFavorite", conn, trans))
                {
                    command.CommandTimeout = CommandTimeOut;
                    command.CommandType = CommandType.StoredProcedure;
                    command.Parameters.AddWithValue("@FavoriteID", favoriteID);
                    command.ExecuteNonQuery();
                }

                //update last updated field in user table for current user
                UpdateUserLastUpdated(userID, conn, trans);

                return true;
            });
        }

        /// <summary>
        /// The name counts as unique when the procedure's scalar count is zero or less. The (int)
        /// cast requires the scalar to be a non-null int.
        /// </summary>
        public override bool IsFavoriteNameUnique(Guid userID, string favroiteName)
        {
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                bool isUnique = false;
                using (SqlCommand command = new SqlCommand("IsFavoriteNameUnique", conn))
                {
                    command.CommandTimeout = CommandTimeOut;
                    command.CommandType = CommandType.StoredProcedure;
                    command.Parameters.AddWithValue("@FavoriteName", favroiteName);
                    command.Parameters.AddWithValue("@UserID", userID);

                    int matchingFavoriteCount = (int)command.ExecuteScalar();
                    if (matchingFavoriteCount <= 0)
                    {
                        isUnique = true;
                    }
                }
                return isUnique;
            });
        }

        /// <summary>
        /// Builds the list of changes for a client from its local favorites. Favorites missing on
        /// the server are marked DELETE; this sets UserAction on the caller's own objects.
        /// Favorites whose server copy is newer are returned as UPDATE, and the user's server
        /// favorites not in the local list are returned as ADD. For example, with local {1,2,3},
        /// where 2 is gone from the server, 3 is newer there and the server also holds 4, the
        /// result is 2 DELETE, 3 UPDATE, 4 ADD. An empty local list returns an empty result, with
        /// no ADD entries.
        /// </summary>
        public override Favorites GetUserSyncFavorites(Favorites localFavorites, Guid userID)
        {
            Favorites favorites = new Favorites();
            Favorites newUpdateFavorites = new Favorites();
            if (localFavorites.Count > 0)
            {
                foreach (Favorite favorite in localFavorites)
                {
                    if (!IsFavoriteExist(favorite.FavoriteID))
                    {
                        favorite.UserAction = FavoriteActions.DELETE;
                        favorites.Add(favorite);
                    }
                }
                // The update query runs only if at least one local favorite still exists. It is
                // still given the whole list, and the deleted IDs simply match no rows.
                if (favorites.Count != localFavorites.Count)
                {
                    newUpdateFavorites = GetNewUpdateFavorites(localFavorites, false, userID);
                    if (newUpdateFavorites.Count > 0)
                    {
                        favorites.AddRange(newUpdateFavorites);
                    }
                }
                // The ADD query runs whenever the local list is non-empty, even when every local
                // favorite was deleted.
                newUpdateFavorites = GetNewUpdateFavorites(localFavorites, true, userID);
                if (newUpdateFavorites.Count > 0)
                {
                    favorites.AddRange(newUpdateFavorites);
                }
            }
            return favorites;
        }

        /// <summary>
        /// Runs the dynamically built query. With LoadNewFavorite set, it returns the user's server
        /// favorites whose IDs are not in the local list, marked ADD. Otherwise it returns local
        /// IDs whose stored LastUpdated is later than the local one, marked UPDATE. Unit
        /// configuration is always loaded, and drawings are loaded after the reader is disposed.
        /// </summary>
        private Favorites GetNewUpdateFavorites(Favorites localFavorites, bool LoadNewFavorite, Guid userID)
        {
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                Favorites favorites = new Favorites();
                using (SqlCommand command = new SqlCommand())
                {
                    // The builder adds the numbered parameters to this same command object, so it
                    // must run on this command before ExecuteReader.
                    string whereClause = BuildWhereForGetFavoritesByID(localFavorites, LoadNewFavorite, userID, command);
                    StringBuilder Query = new StringBuilder();
                    Query.AppendLine("SELECT C.ClientName, F.FavoriteID, F.UserID, F.ClientID, F.BrandID, F.Name, F.Description, F.LastUpdated, F.UnitConfigHashCode, F.UnitConfigHashCheckDigit, F.UnitDrawingHashCode, F.UnitDrawingHashCheckDigit FROM Favorites F ");
                    Query.AppendLine("LEFT JOIN Clients C ON F.ClientID = C.ClientID WHERE ");
                    Query.AppendLine(whereClause);

                    command.CommandText = Query.ToString();
                    command.Connection = conn;

                    using (SqlDataReader oReader = command.ExecuteReader())
                    {
                        while (oReader.Read())
                        {
                            Favorite favorite = GetFavorite(oReader, true);
                            if (LoadNewFavorite)
                            {
                                favorite.UserAction = FavoriteActions.ADD;
                            }
                            else
                            {
                                favorite.UserAction = FavoriteActions.UPDATE;
                            }
                            favorites.Add(favorite);
                        }
                    }
                }
                foreach (Favorite favorite in favorites)
                {
                    if (!string.IsNullOrEmpty(favorite.UnitDrawingHashCode) && (favorite.UnitDrawingHashCheckDigit > -1))
                    {
                        favorite.LineItemMaster.SerializedDrawingPrimesNative = RemoteDataAccessSQLStatic.LoadUnitDrawingHash(favorite.UnitDrawingHashCode, favorite.UnitDrawingHashCheckDigit, conn, CommandTimeOut);
                    }
                }
                return favorites;
            });
        }

        /// <summary>
        /// Asks the IsFavoriteExist procedure for a match count and returns true only when it is
        /// greater than zero. GetUserSyncFavorites calls this once per local favorite, one query
        /// each.
        /// </summary>
        private bool IsFavoriteExist(int FavortieID)
        {
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                bool favoriteExist = false;
                using (SqlCommand command = new SqlCommand("IsFavoriteExist", conn))
                {
                    command.CommandTimeout = CommandTimeOut;
                    command.CommandType = CommandType.StoredProcedure;
                    command.Parameters.AddWithValue("@FavoriteID", FavortieID);

                    int matchingFavoriteCount = (int)command.ExecuteScalar();
                    if (matchingFavoriteCount > 0)
                    {
                        favoriteExist = true;
                    }
                }
                return favoriteExist;
            });
        }

        private string BuildWhereForGetFavoritesByID(Favorites localFavorites, bool loadNewFavorite, Guid userID, SqlCommand command)
        {
            StringBuilder whereClause = new StringBuilder();
            int count = 0;
            if (loadNewFavorite)
            {
                whereClause.Append("F.FavoriteID NOT IN (");
            }
            foreach (Favorite favorite in localFavorites)
            {
                count++;
                // The number is shared by @FavoriteID and @LastUpdated, so each pair in the clause
                // refers to the same local favorite.
                command.Parameters.AddWithValue("@FavoriteID" + count, favorite.FavoriteID);
                if (!loadNewFavorite)
                {
                    //update condition
                    string topperClause = " (FavoriteID = @FavoriteID" + count + " AND  F.LastUpdated > @LastUpdated" + count + ") ";
                    // This uses the same whole-second truncation as SaveFavorite. A local time of
                    // 10:15:30.700 becomes 10:15:30, so a stored 10:15:30 is not greater and the
                    // favorite is not returned as an update.
                    command.Parameters.AddWithValue("@LastUpdated" + count, DateTime.ParseExact(favorite.LastUpdatedDate.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture), "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture));
                    whereClause.AppendLine(topperClause);
                    // The separator is left out after the last item by comparing the running count
                    // with the list size. Three favorites give two " OR " joins.
                    if (count != localFavorites.Count)
                    {
                        whereClause.AppendLine(" OR ");
                    }
                }
                else
                {
                    whereClause.Append("@FavoriteID" + count);
                    if (count != localFavorites.Count)
                    {
                        whereClause.Append(",");
                    }
                }
            }
            if (loadNewFavorite)
            {
                // Only the new-favorite query is limited to userID. The update conditions match by
                // FavoriteID alone.
                whereClause.Append(") AND F.UserID = @UserID");
                command.Parameters.AddWithValue("@UserID", userID);
            }
            return whereClause.ToString();
        }
    }
}
