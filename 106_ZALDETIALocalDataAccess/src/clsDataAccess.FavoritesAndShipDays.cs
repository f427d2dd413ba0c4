/*
 * Stores user preferences, saved favorites and pricing preferences in the local database, reads
 * ship days for shipping addresses, and loads client information through a per-client cache. A
 * favorite lives in two places: a row in the Favorites table, and a folder named from its
 * FavoriteID under msSavePath + FAVORITEDIRECTORY that holds a unit configuration file and a
 * drawing file. SaveFavorite writes the row and then the files, and DeleteFavorite removes the row
 * and then the folder. GetFavorite turns a reader row into a Favorite and can pull the files back
 * in through LoadFavoriteFile. The database work runs under m_oLockObject, except in
 * HasShippingDay and the cache lookup in GetConfiguratorClientInfo, so calls that take the lock
 * run one at a time on this instance.
 */
using System;
using System.Collections;
using System.Data;
using System.Data.Common;
using System.Globalization;
using System.IO;
using System.Text;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.IDataAccess;
using ZALDETIA.StockUnitDataAccess;
using System.Windows.Forms;
using Ionic.Zip;



namespace ZALDETIA.LocalDataAccess
{
	public partial class clsDataAccess : ZALDETIA.IDataAccess.IDataAccess
	{
		/// <summary>
		/// Save the user preferences to the database 
		/// </summary>
		public void SavePreferences(clsPreferencesList alPrefs)
		{
         // The lock keeps the delete, the re-insert and the adapter updates together, so two saves
         // on this instance cannot interleave their rows.
         lock (m_oLockObject)
         {
            // When translation is switched on, the list that gets stored is the one
            // TranslatePreferenceList returns, not the list the caller passed in.
            if (QuotingPreferences.CheckForTranslation)
            {
               alPrefs = QuotingPreferences.TranslatePreferenceList(alPrefs, false);
            }

            string insert = "";
            IDbCommand dcomm;
            DataSet mds;
            DataRow drNew;

            // One connection serves the delete, the select and every adapter update, and it is
            // released through CloseDBConnection at the end.
            DbConnection dConn = GetDBConnection();

            //delet old ones
            insert = "delete from Preferences where UserID = '" + this.UserID.ToString() + "'";
            // Every existing row for the user is removed first, so the save is a full replace. A
            // preference missing from alPrefs is gone afterwards, and an empty list leaves the
            // user with no rows.
            dcomm = DBFactory.GetCommand(m_eCenterpointDBType, insert, dConn);
            dcomm.CommandType = CommandType.Text;
            dcomm.ExecuteNonQuery();

            // Run right after the delete, this select returns an empty table. It is filled only to
            // give the DataSet the Preferences columns, so that NewRow has the right schema.
            insert = "select * from Preferences where UserID = '" + this.UserID.ToString() + "'";
            dcomm = DBFactory.GetCommand(m_eCenterpointDBType, insert, dConn);
            dcomm.CommandType = CommandType.Text;

            using (DbDataAdapter da = DBFactory.GetDataAdapter(m_eCenterpointDBType, dcomm))
            {
               // BuildCommand is run on the adapter before Fill, and da.Update below relies on the
               // adapter having commands it can use to insert the added rows.
               DBFactory.BuildCommand(m_eCenterpointDBType, da);
               mds = new DataSet();
               da.Fill(mds, "Preferences");

               // The explicit cast needs alPrefs to be an ArrayList at run time, or it throws
               // InvalidCastException.
               foreach (clsPreferences oPref in (ArrayList)alPrefs)
               {
                  drNew = mds.Tables["Preferences"].NewRow();
                  // UserID comes from this instance, not from the preference object, so every row
                  // is filed under the current user.
                  drNew["UserID"] = this.UserID;
                  drNew["Name"] = oPref.Name;
                  drNew["QuestionAnswerName"] = oPref.AnswerName;
                  drNew["QuestionAnswerValue"] = oPref.AnswerValue;
                  drNew["GroupName"] = oPref.GroupName;
                  drNew["HeaderName"] = oPref.HeaderName;
                  drNew["BrandID"] = oPref.BrandID;
                  drNew["BackendGroupName"] = oPref.BackendGroupName;
                  mds.Tables["Preferences"].Rows.Add(drNew);

                  // Update runs inside the loop after each Add. Rows that were already written
                  // have had their changes accepted, so each call sends only the row just added.
                  // If a call throws, the preferences written before it stay stored.
                  da.Update(mds, "Preferences");
               }
            }

            CloseDBConnection(dConn);
         }
      }

      /// <summary>
      /// Returns whether or not the favorites physically exist (i.e.: Unit Configuration and Drawing files exist).
      /// </summary>
      /// <param name="favoriteID"></param>
      /// <returns></returns>
      public bool IsFavoriteFilesExist(int favoriteID)
      {
         bool retVal = false;
         // No separator is added between FAVORITEDIRECTORY and the id, so the folder name depends
         // on how that constant ends. SaveFavoriteFile builds the path the same way. For id 42 the
         // files are dir\UnitConfig-42 and dir\UnitDrawing-42, with no extension.
         string dir = msSavePath + FAVORITEDIRECTORY + favoriteID.ToString();
         //config file name = UnitConfig AND favoriteID
         string unitConfigFileName = dir + "\\UnitConfig-" + favoriteID.ToString();
         string drawingFileName = dir + "\\UnitDrawing-" + favoriteID.ToString();
        
         // Returns true only when both files are present. SaveFavoriteFile skips a part whose
         // bytes are null, so a favorite saved without drawing bytes can report false here.
         if (File.Exists(unitConfigFileName) && File.Exists(drawingFileName))
         {
            retVal = true;
         }
         return retVal;
      }

      /// <summary>
      /// Deletes a particular favorite file from the Favorites path.
      /// </summary>
      /// <param name="favoriteID"></param>
      /// <returns></returns>
      private bool DeleleteFavoriteFile(int favoriteID)
      {
         string dir = msSavePath + FAVORITEDIRECTORY + favoriteID.ToString();
         // A missing folder is not treated as an error, and the method returns true either way.
         // The recursive delete removes the folder with everything in it, and any exception from
         // Directory.Delete reaches the caller.
         if (System.IO.Directory.Exists(dir))
         {
            System.IO.Directory.Delete(dir, true);
         }
         return true;
      }
      
      /// <summary>
      /// Saves a favorite file to the Favorites folder.
      /// </summary>
      /// <param name="favorite"></param>
      public void SaveFavoriteFile(Favorite favorite)
      {
         // A favorite whose LineItemMaster is null writes no files and creates no folders.
         if (favorite.LineItemMaster != null)
         {
            string parentDirectoryPath = msSavePath + FAVORITEDIRECTORY;
            string directoryPath = parentDirectoryPath + favorite.FavoriteID.ToString();
            string unitConfigFileName = directoryPath + "\\UnitConfig-" + favorite.FavoriteID.ToString();
            string drawingFileName = directoryPath + "\\UnitDrawing-" + favorite.FavoriteID.ToString();

            // The parent folder and then the per-favorite folder are created when needed, before
            // any file is written.
            if (!System.IO.Directory.Exists(parentDirectoryPath))
            {
               System.IO.Directory.CreateDirectory(parentDirectoryPath);
            }
            if (!System.IO.Directory.Exists(directoryPath))
            {
               System.IO.Directory.CreateDirectory(directoryPath);
            }
            byte[] unitConfig = null;
            // Each part is written only when its bytes are non-null. A null part leaves any file
            // already on disk for that part untouched.
            if (favorite.LineItemMaster.UnitConfigurationNative != null)
            {
               unitConfig = favorite.LineItemMaster.UnitConfigurationNative;

               // The previous file is deleted first, so SaveFile always writes to a path where no
               // file exists.
               if (File.Exists(unitConfigFileName))
               { 
                  File.Delete(unitConfigFileName);
               }
              
               SaveFile(unitConfigFileName, unitConfig);
            }

            byte[] unitDrawing = null;
            if (favorite.LineItemMaster.SerializedDrawingPrimesNative != null)
            {
               unitDrawing = favorite.LineItemMaster.SerializedDrawingPrimesNative;

               if (File.Exists(drawingFileName))
               { 
                  File.Delete(drawingFileName);
               }
               
                SaveFile(drawingFileName, unitDrawing);
             }
         }
      }

      /// <summary>
      /// Loads the Favorite file
      /// </summary>
      /// <param name="favorite"></param>
      /// <param name="loadUnitConfiguration"></param>
      /// <param name="loadUnitDrawing"></param>
      private void LoadFavoriteFile(Favorite favorite, bool loadUnitConfiguration, bool loadUnitDrawing)
      {
         bool mirrored = false;
         string dir = msSavePath + FAVORITEDIRECTORY + favorite.FavoriteID.ToString();
         // The drawing file name here is FAVORITEDRAWING + id, while SaveFavoriteFile writes
         // "UnitDrawing-" + id. The loader finds the saved drawing only when FAVORITEDRAWING holds
         // that same prefix.
         string drawingFileName = FAVORITEDRAWING + favorite.FavoriteID.ToString();

         string unitConfigurationFilename = dir + "\\UnitConfig-" + favorite.FavoriteID.ToString();

         string layoutOperation = string.Empty;
         byte[] unitConfigurationNative = null;
         bool containsLayoutMacro = false;
         
         // A favorite with no line item gets a new one, with the favorite's BrandID and a quantity
         // of 1, so the loaded bytes have an object to land on.
         if (favorite.LineItemMaster == null)
         {
            favorite.LineItemMaster = new clsLineItemMaster();
            favorite.LineItemMaster.BrandID = favorite.BrandID;
            favorite.LineItemMaster.Quantity = 1;
         }

         // The single & evaluates both sides, so File.Exists runs even when loadUnitDrawing is
         // false. The result is the same as it would be with &&.
         if (File.Exists(dir + @"\" + drawingFileName) & loadUnitDrawing)
         {
            // GetMainDrawingFromFile takes the folder and the bare file name separately, and its
            // result replaces the line item's drawing bytes.
            favorite.LineItemMaster.SerializedDrawingPrimesNative = GetMainDrawingFromFile(dir, drawingFileName, true, out mirrored);
         }

         // A missing configuration file is skipped without error. The line item then keeps
         // whatever configuration bytes it already had, or none if it was just created above.
         if (File.Exists(unitConfigurationFilename) && loadUnitConfiguration)
         {
            // The native bytes come back through the out argument and are copied onto the line
            // item afterwards.
            UnitConfigurationHelper.LoadUnitConfigurationFromFile(unitConfigurationFilename, favorite.LineItemMaster, DesiredUnitConfigurationFormat.Native, out layoutOperation, out unitConfigurationNative, true, out containsLayoutMacro, m_oAppConfig.EnablePOFunctionality);
            favorite.LineItemMaster.UnitConfigurationNative = unitConfigurationNative;
         }
      }

      /// <summary>
      /// Save a favorite.
      /// </summary>
      /// <param name="favorite"></param>
      /// <returns></returns>
      public bool SaveFavorite(Favorite favorite)
      {
         // The Change and UpdateHashCode actions switch to the UPDATE statement. Every other
         // action inserts a row under the FavoriteID the caller supplies.
         bool doUpdate = false;

         lock (m_oLockObject)
         {
            string insert = "INSERT INTO Favorites(FavoriteID, UserID, ClientID, BrandID, Name, Description, LastUpdated, UnitConfigHashCode, UnitConfigHashCheckDigit, UnitDrawingHashCode, UnitDrawingHashCheckDigit) VALUES (@FavoriteID, @UserID, @ClientID, @BrandID, @Name, @Description, @LastUpdated, @UnitConfigHashCode, @UnitConfigHashCheckDigit, @UnitDrawingHashCode, @UnitDrawingHashCheckDigit)";
            if (favorite.UserAction == FavoriteActions.Change || favorite.UserAction == FavoriteActions.UpdateHashCode)
            {
               doUpdate = true;
               insert = @"UPDATE Favorites SET UserID = @UserID, ClientID = @ClientID, BrandID = @BrandID, Name = @Name, Description = @Description, 
                          LastUpdated = @LastUpdated, UnitConfigHashCode = @UnitConfigHashCode, UnitConfigHashCheckDigit = @UnitConfigHashCheckDigit, 
                          UnitDrawingHashCode = @UnitDrawingHashCode, UnitDrawingHashCheckDigit = @UnitDrawingHashCheckDigit WHERE FavoriteID = @FavoriteID ";
            }

            using (IDbConnection dConn = GetDBConnection())
            {
               using (IDbCommand dcomm = DBFactory.GetCommand(m_eCenterpointDBType, insert, dConn))
               {
                  // @FavoriteID is added first for the insert and last for the update, matching
                  // where it appears in each statement's text. This order matters for providers
                  // that bind parameters by position rather than by name.
                  if (!doUpdate)
                  {
                     dcomm.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@FavoriteID", favorite.FavoriteID));
                  }
                  dcomm.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@UserID", favorite.UserID));
                  dcomm.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@ClientID", favorite.ClientID));
                  dcomm.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@BrandID", favorite.BrandID));
                  dcomm.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@Name", favorite.Name));
                  dcomm.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@Description", favorite.Description));
                  // Formatting the time to whole seconds and parsing it back drops fractional
                  // seconds. For example, 10:15:30.750 is stored as 10:15:30.
                  dcomm.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@LastUpdated", DateTime.ParseExact(favorite.LastUpdatedDate.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture), "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)));
                  dcomm.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@UnitConfigHashCode", favorite.UnitConfigHashCode));
                  dcomm.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@UnitConfigHashCheckDigit", favorite.UnitConfigHashCheckDigit));
                  dcomm.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@UnitDrawingHashCode", favorite.UnitDrawingHashCode));
                  dcomm.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@UnitDrawingHashCheckDigit", favorite.UnitDrawingHashCheckDigit));
                  if (doUpdate)
                  {
                     dcomm.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@FavoriteID", favorite.FavoriteID));
                  }
                  dcomm.ExecuteNonQuery();
               }
            }

            // The files are written after the row has been executed, still inside the lock. If
            // writing a file throws, the database row stays in place.
            SaveFavoriteFile(favorite);
         }

         // Always returns true, so failures show up only as exceptions.
         return true;
      }

      /// <summary>
      /// The one flag controls both the configuration and the drawing load. If no row matches, the
      /// result is an empty new Favorite rather than null.
      /// </summary>
      public Favorite GetUserFavorite(int favoriteID, bool LoadUnitConfiguration)
      {
         Favorite retVal = new Favorite();

         lock (m_oLockObject)
         {
            StringBuilder sql = new StringBuilder();
            sql.AppendLine("SELECT C.ClientName, F.FavoriteID, F.UserID, F.ClientID, F.BrandID, F.Name, F.Description, F.LastUpdated, F.UnitConfigHashCode, F.UnitConfigHashCheckDigit, F.UnitDrawingHashCode, F.UnitDrawingHashCheckDigit FROM Favorites F ");
            sql.AppendLine("LEFT JOIN Clients C ON F.ClientID = C.ClientID WHERE F.FavoriteID = @favoriteID ORDER BY F.Name");

            using (IDbConnection dConn = GetDBConnection())
            {
               using (IDbCommand dcomm = DBFactory.GetCommand(m_eCenterpointDBType, sql.ToString(), dConn))
               {
                  dcomm.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@favoriteID", favoriteID));

                  using (IDataReader dReader = dcomm.ExecuteReader())
                  {
                     // The loop keeps the last row it reads, so if several rows matched the id,
                     // the last one returned would win.
                     while (dReader.Read())
                     {
                        retVal = GetFavorite((DbDataReader)dReader, LoadUnitConfiguration, LoadUnitConfiguration);
                     }
                  }
               }
            }
         }

         return retVal;
      }

      /// <summary>
      /// Maps the reader's current row to a Favorite. The reader must be positioned on a row that
      /// carries every column of the favorites select. Text columns that can be null become empty
      /// strings and check digits that can be null become 0. ClientName is null when the LEFT JOIN
      /// finds no client, so it also becomes empty. A null UserID, ClientID, BrandID or LastUpdated
      /// would throw while it is parsed.
      /// </summary>
      private Favorite GetFavorite(DbDataReader oReader, bool LoadUnitConfiguration, bool LoadUnitDrawing)
      {
         Favorite retVal = new Favorite();

         retVal.ClientName = oReader["ClientName"] != DBNull.Value ? oReader["ClientName"].ToString() : string.Empty;
         retVal.FavoriteID = Convert.ToInt32(oReader["FavoriteID"].ToString());
         retVal.UserID = new Guid(oReader["UserID"].ToString());
         retVal.ClientID = new Guid(oReader["ClientID"].ToString());
         retVal.BrandID = int.Parse(oReader["BrandID"].ToString());
         retVal.Name = oReader["Name"].ToString();
         retVal.Description = oReader["Description"] != DBNull.Value ? oReader["Description"].ToString() : string.Empty;
         // LastUpdated is turned into a string and parsed back with Convert.ToDateTime, both in
         // the current culture. The round trip depends on that culture reading the format it
         // wrote.
         retVal.LastUpdatedDate = Convert.ToDateTime(oReader["LastUpdated"].ToString());
         retVal.UnitConfigHashCode = oReader["UnitConfigHashCode"] != DBNull.Value ? oReader["UnitConfigHashCode"].ToString() : string.Empty;
         retVal.UnitConfigHashCheckDigit = oReader["UnitConfigHashCheckDigit"] != DBNull.Value ? Convert.ToInt32(oReader["UnitConfigHashCheckDigit"]) : 0;
         retVal.UnitDrawingHashCode = oReader["UnitDrawingHashCode"] != DBNull.Value ? oReader["UnitDrawingHashCode"].ToString() : string.Empty;
         retVal.UnitDrawingHashCheckDigit = oReader["UnitDrawingHashCheckDigit"] != DBNull.Value ? Convert.ToInt32(oReader["UnitDrawingHashCheckDigit"]) : 0;
         
         // The files are read from disk only when at least one flag is set. Otherwise only the row
         // data is returned.
         if (LoadUnitConfiguration || LoadUnitDrawing)
         {
            LoadFavoriteFile(retVal, LoadUnitConfiguration, LoadUnitDrawing);
         }

         return retVal;
      }

      /// <summary>
      /// Returns the user's favorites ordered by name, or an empty collection when the user has
      /// none.
      /// </summary>
      public Favorites GetAllUserFavorites(Guid userID, bool LoadUnitConfiguration, bool LoadUnitDrawing)
      {
         Favorites retVal = new Favorites();

         lock (m_oLockObject)
         {
            StringBuilder sql = new StringBuilder();
            sql.AppendLine("SELECT C.ClientName, F.FavoriteID, F.UserID, F.ClientID, F.BrandID, F.Name, F.Description, F.LastUpdated, F.UnitConfigHashCode, F.UnitConfigHashCheckDigit, F.UnitDrawingHashCode, F.UnitDrawingHashCheckDigit FROM Favorites F ");
            sql.AppendLine("LEFT JOIN Clients C ON F.ClientID = C.ClientID WHERE F.USERID = @userID ORDER BY F.Name");

            using (IDbConnection dConn = GetDBConnection())
            {
               using (IDbCommand dcomm = DBFactory.GetCommand(m_eCenterpointDBType, sql.ToString(), dConn))
               {
                  dcomm.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@UserID", userID));

                  using (IDataReader dReader = dcomm.ExecuteReader())
                  {
                     while (dReader.Read())
                     {
                        // With either flag set, each row triggers file reads in LoadFavoriteFile,
                        // so loading many favorites means one disk read per favorite for each part
                        // requested.
                        Favorite oFav = GetFavorite((DbDataReader)dReader, LoadUnitConfiguration, LoadUnitDrawing);
                        retVal.Add(oFav);
                     }
                  }
               }
            }
         }

         return retVal;
      }

      /// <summary>
      /// Returns users total count of favorites.
      /// </summary>
      /// <param name="userID"></param>
      /// <returns></returns>
      public int GetUserFavoriteCount(Guid userID)
      {
         int retVal = 0;

         lock (m_oLockObject)
         {
            string sql = "SELECT Count(*) AS FavoritesCount FROM Favorites WHERE UserID = @UserID ";

            using (IDbConnection dConn = GetDBConnection())
            {
               using (IDbCommand dcomm = DBFactory.GetCommand(m_eCenterpointDBType, sql, dConn))
               {
                  dcomm.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@UserID", userID));
                  using (IDataReader dReader = dcomm.ExecuteReader())
                  {
                     while (dReader.Read())
                     {
                        // The direct cast requires the provider to return COUNT(*) as a 32-bit
                        // integer; a 64-bit value would throw InvalidCastException.
                        retVal = (Int32)dReader["FavoritesCount"];
                        // An aggregate query returns a single row, so the first read is enough.
                        break;
                     }
                  }
               }
            }
         }

         return retVal;
      }

      /// <summary>
      /// Deletes users favorite.
      /// </summary>
      /// <param name="favoriteID"></param>
      /// <param name="userID"></param>
      /// <returns></returns>
      public bool DeleteFavorite(int favoriteID, Guid userID)
      {
         bool retVal = false;

         lock (m_oLockObject)
         {
            // The row is deleted by FavoriteID alone. The favorite's folder is removed after the
            // row.
            string sql = "DELETE FROM Favorites WHERE FavoriteID = @FavoriteID ";

            using (IDbConnection dConn = GetDBConnection())
            {
               using (IDbCommand dcomm = DBFactory.GetCommand(m_eCenterpointDBType, sql, dConn))
               {
                  dcomm.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@FavoriteID", favoriteID));
                  dcomm.ExecuteNonQuery();
               }
            }

            // The result comes from DeleleteFavoriteFile, which returns true whether or not the
            // folder existed. The method therefore returns true unless something throws.
            retVal = DeleleteFavoriteFile(favoriteID);
         }

         return retVal;
      }

      /// <summary>
      /// Returns whether or not the favorite name has already been used by the user.
      /// </summary>
      /// <param name="userID"></param>
      /// <param name="favoriteName"></param>
      /// <returns></returns>
      public bool IsFavoriteNameUnique(Guid userID, string favoriteName)
      {
         bool retVal = false;

         lock (m_oLockObject)
         {
            string sql = "SELECT COUNT(*) FROM Favorites WHERE Name = @FavoriteName AND UserID = @UserID";
            
            using (IDbConnection dConn = GetDBConnection())
            {
               using (IDbCommand dcomm = DBFactory.GetCommand(m_eCenterpointDBType, sql, dConn))
               {
                  dcomm.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@FavoriteName", favoriteName));
                  dcomm.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@UserID", userID));
                  // A count of zero means the name is free for this user. Whether names differing
                  // only in case count as equal depends on the database's collation. As with the
                  // favorites count, the scalar must come back as an Int32 for the cast to work.
                  if ((int)dcomm.ExecuteScalar() <= 0)
                  {
                     retVal = true;
                  }
               }
            }
         }

         return retVal;
      }

      /// <summary>
		/// return the ship date of the quote based on the master record ID
		/// </summary>
      public DateTime GetShipDate(Guid QuoteID)
      {
         // This data access has no ship date support, so every call throws NotSupportedException.
         throw new NotSupportedException();
      }

		/// <summary>
		/// return the Date Requested of the quote based on the master record ID
		/// </summary>
      public DateTime GetDateRequested(Guid QuoteID)
      {
         // Always throws NotSupportedException.
         throw new NotSupportedException();
      }

		/// <summary>
		/// return the order date of the quote based on the master record ID
		/// </summary>
      public DateTime GetOrderDate(Guid QuoteID)
      {
         // Always throws NotSupportedException.
         throw new NotSupportedException();
      }
		/// <summary>
		/// Save the pricing pref to the server
		/// </summary>
		/// <param name="marginAmt"></param>
		/// <param name="marginPct"></param>
		/// <param name="tax1"></param>
		/// <param name="tax2"></param>
		/// <param name="freightPct"></param>
		/// <param name="freightAmt"></param>
		/// <param name="laborAmt"></param>
		/// <param name="laborPct"></param>
		/// <param name="freightTaxable"></param>
		/// <param name="laborTaxable"></param>
		/// <param name="cpcMarginAmt"></param>
		/// <param name="cpcMarginPct"></param>
		/// <param name="pricingType"></param>
      public void SaveQuotePrefs(float marginAmt, float marginPct, double tax1, double tax2, float freightPct, float freightAmt, float laborAmt, float laborPct, bool freightTaxable, bool laborTaxable, float cpcMarginAmt, float cpcMarginPct, MarkupTypes pricingType, string disclaimer)
      {
         // This is an upsert on UserPricingPreferences. The user's row is read, created if it is
         // missing, overwritten field by field, and written back through the adapter.
         lock (m_oLockObject)
         {
            string insert = "";
            IDbCommand dcomm;
            DataSet mds;
            DataRow drNew;

            using (DbConnection dConn = GetDBConnection())
            {
                insert = "SELECT * FROM UserPricingPreferences WHERE UserID = @UserID";
                dcomm = DBFactory.GetCommand(m_eCenterpointDBType, insert, dConn);

                dcomm.CommandType = CommandType.Text;
                DbParameter parm = DBFactory.GetParameter(m_eCenterpointDBType, "@UserID", this.UserID);
                // The parameter type is set explicitly to Guid after GetParameter creates it.
                parm.DbType = DbType.Guid;
                dcomm.Parameters.Add(parm);

                using (DbDataAdapter da = DBFactory.GetDataAdapter(m_eCenterpointDBType, dcomm))
                {
                   DBFactory.BuildCommand(m_eCenterpointDBType, da);
                   // AddWithKey loads the table's primary key into the schema, which the adapter
                   // needs in order to match the existing row when it writes an update.
                   da.MissingSchemaAction = MissingSchemaAction.AddWithKey;

                   mds = new DataSet();
                   da.Fill(mds, "Preferences");
                   bool newRow = false;
                   // If a row exists, the first one is changed in place. Otherwise a new row is
                   // started, holding the current UserID.
                   if (mds.Tables["Preferences"].Rows != null && mds.Tables["Preferences"].Rows.Count > 0)
                   {
                      drNew = mds.Tables["Preferences"].Rows[0];
                   }
                   else
                   {
                      drNew = mds.Tables["Preferences"].NewRow();
                      drNew["UserID"] = this.UserID;
                      newRow = true;
                   }

                   // Numeric values are stored as invariant-culture strings, so 12.5 becomes
                   // "12.5" even when the current culture uses a comma as the decimal separator.
                   drNew["MarginPercent"] = marginPct.ToString(CultureInfo.InvariantCulture);
                   drNew["MarginAmount"] = marginAmt.ToString(CultureInfo.InvariantCulture);
                   drNew["CPCMarginPercent"] = cpcMarginPct.ToString(CultureInfo.InvariantCulture);
                   drNew["CPCMarginAmount"] = cpcMarginAmt.ToString(CultureInfo.InvariantCulture);
                   drNew["Tax1"] = tax1.ToString(CultureInfo.InvariantCulture);
                   drNew["Tax2"] = tax2.ToString(CultureInfo.InvariantCulture);
                   drNew["FreightPercent"] = freightPct.ToString(CultureInfo.InvariantCulture);
                   drNew["FreightAmount"] = freightAmt.ToString(CultureInfo.InvariantCulture);
                   drNew["LaborPercent"] = laborPct.ToString(CultureInfo.InvariantCulture);
                   drNew["LaborAmount"] = laborAmt.ToString(CultureInfo.InvariantCulture);
                   drNew["LaborTaxable"] = laborTaxable;
                   drNew["FreightTaxable"] = freightTaxable;
                   drNew["PricingType"] = (int)pricingType;


                   // An existing row is already in the table, so only a new row needs to be added
                   // before Update.
                   if (newRow)
                      mds.Tables["Preferences"].Rows.Add(drNew);

                   da.Update(mds, "Preferences");
                }

                // SaveDisclaimer runs on the same open connection after the pricing row has been
                // written.
                SaveDisclaimer(dConn, disclaimer);           

                CloseDBConnection(dConn);

             }
          }
       }

		/// <summary>
		/// Gets the Ship Day of the week for a date requested
		/// </summary>
		/// <param name="ShippingID"></param>
		/// <returns></returns>
      public DayOfWeek GetShipDay(Guid ShippingID)
      {
         lock (m_oLockObject)
         {
            // Monday is the result when no address matches. The WHERE clause already requires at
            // least one day flag to equal 1.
            DayOfWeek shipDay = DayOfWeek.Monday;

            DbConnection dConn = GetDBConnection();
            // The columns come back in Monday-to-Sunday order.
            IDataReader reader = DBFactory.GetCommand(m_eCenterpointDBType, "select ShipMonday, ShipTuesday, ShipWenesday, ShipThursday, ShipFriday, ShipSaturday, ShipSunday from ClientsShipAddresses where (ShipMonday = 1 or ShipTuesday = 1 or ShipWenesday = 1 or ShipThursday = 1 or ShipFriday = 1 or ShipSaturday = 1 or ShipSunday = 1) and id = '" + ShippingID.ToString() + "'", dConn).ExecuteReader();

            if (reader.Read())
            {
               // The checks run in that order and the first flag equal to 1 wins. An address
               // shipping on Tuesday and Friday yields Tuesday. GetInt32 requires the flag columns
               // to be 32-bit integers.
               if (!reader.IsDBNull(0) && reader.GetInt32(0) == 1)
               {
                  shipDay = DayOfWeek.Monday;
               }
               else if (!reader.IsDBNull(1) && reader.GetInt32(1) == 1)
               {
                  shipDay = DayOfWeek.Tuesday;
               }
               else if (!reader.IsDBNull(2) && reader.GetInt32(2) == 1)
               {
                  shipDay = DayOfWeek.Wednesday;
               }
               else if (!reader.IsDBNull(3) && reader.GetInt32(3) == 1)
               {
                  shipDay = DayOfWeek.Thursday;
               }
               else if (!reader.IsDBNull(4) && reader.GetInt32(4) == 1)
               {
                  shipDay = DayOfWeek.Friday;
               }
               else if (!reader.IsDBNull(5) && reader.GetInt32(5) == 1)
               {
                  shipDay = DayOfWeek.Saturday;
               }
               else if (!reader.IsDBNull(6) && reader.GetInt32(6) == 1)
               {
                  shipDay = DayOfWeek.Sunday;
               }
            }
            reader.Close();
            CloseDBConnection(dConn);

            return shipDay;
         }
		}

		/// <summary>
		/// This method checks to see if the daylist table has enteries for the shipping id passed in
		/// </summary>
		/// <param name="ShippingID"></param>
		/// <returns></returns>
      public bool HasShippingDay(Guid ShippingID)
      {
         // Runs without m_oLockObject. It returns true when the address exists and has at least
         // one day flag set to 1.
         bool bRetVal = false;

         DbConnection dConn = GetDBConnection();
         // This is the same filter GetShipDay uses, so when this returns false, GetShipDay falls
         // back to Monday.
         IDataReader reader = DBFactory.GetCommand(m_eCenterpointDBType, "select id from ClientsShipAddresses where (ShipMonday = 1 or ShipTuesday = 1 or ShipWenesday = 1 or ShipThursday = 1 or ShipFriday = 1 or ShipSaturday = 1 or ShipSunday = 1) and id = '" + ShippingID.ToString() + "'", dConn).ExecuteReader();

         if (reader.Read())
         {
            bRetVal = true;
         }
         reader.Close();
         CloseDBConnection(dConn);

         return bRetVal;
      }

      /// <summary>
      /// Gets the Client Info from the client database and initializes the passed in ClientInfo object with the Client Info
      /// </summary>
      /// <param name="ClientID"></param>
      /// <param name="pplusConn"></param>
      private ClientInfo GetConfiguratorClientInfoFromDatabase(Guid ClientID, IDbConnection pplusConn)
      {
         // Runs three queries on the caller's connection: the client row, its parent clients, and
         // its groupings. The caller opens and disposes the connection. If no client row exists,
         // the result holds only ClientID, plus any parents and groupings that are found.
         string sqlCommand = "";
         ClientInfo info = new ClientInfo();
         info.ClientID = ClientID;

         sqlCommand = "SELECT Clients.ClientName, Clients.BillName, Clients.IntegrationID, Clients.BillCountry, Clients.CurrencyCode, "
             + "Clients.Tax1, Clients.Tax2, Clients.TaxID, Clients.ExtraField1, Clients.ExtraField2, Clients.ExtraField3, "
             + "Clients.ExtraField4, Clients.ExtraField5, Clients.ExtraField6, Clients.ExtraField7, Clients.ExtraField8, "
             + "Clients.ExtraField9, Clients.ExtraField10, Clients.ExtraField11, Clients.ExtraField12, Clients.ExtraField13, "
             + "Clients.ExtraField14, Clients.ExtraField15, Clients.ExtraField16, Clients.ExtraField17, Clients.ExtraField18, "
             + "Clients.ExtraField19, Clients.ExtraField20, Clients.ExtraField21, Clients.ExtraField22, Clients.ExtraField23, "
             + "Clients.ExtraField24, Clients.ExtraField25, Clients.ExtraFieldLarge, Clients.ReleaseScreensOption, Clients.IntegrationID2 "
             + "FROM Clients WHERE Clients.ClientID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ClientID);

         IDbCommand cmd = null;
         try
         {
            using (cmd = DBFactory.GetCommand(m_eCenterpointDBType, sqlCommand, pplusConn))
            {
               cmd.CommandType = CommandType.Text;
               using (IDataReader r = cmd.ExecuteReader())
               {
                  if (r.Read())
                  {
                     if (r["ClientName"] != System.DBNull.Value)
                     {
                        info.ClientName = (string)r["ClientName"];
                     }
                     if (r["BillName"] != System.DBNull.Value)
                     {
                        info.BillingName = (string)r["BillName"];
                     }
                     if (r["IntegrationID"] != System.DBNull.Value)
                     {
                        info.IntegrationID = Convert.ToString(r["IntegrationID"]);
                     }
                     if (r["BillCountry"] != System.DBNull.Value)
                     {
                        info.Country = (string)r["BillCountry"];
                     }
                     if (r["CurrencyCode"] != System.DBNull.Value)
                     {
                        info.CurrencyCode = (string)r["CurrencyCode"];
                        // "USD" is stored as "US", and every other currency code passes through
                        // unchanged.
                        if (info.CurrencyCode == "USD")
                        {
                           info.CurrencyCode = "US";
                        }
                     }
                     if (r["Tax1"] != System.DBNull.Value)
                     {
                        info.Tax1 = Convert.ToSingle(r["Tax1"]);
                     }
                     if (r["Tax2"] != System.DBNull.Value)
                     {
                        info.Tax2 = Convert.ToSingle(r["Tax2"]);
                     }
                     if (r["TaxID"] != System.DBNull.Value)
                     {
                        info.TaxID = (string)r["TaxID"];
                     }
                     // Fields are read by name from ExtraField1 up to NumberOfExtraFields. The
                     // select lists 25 of them, so that constant must not exceed 25, or the lookup
                     // names a column missing from the result.
                     for (int i = 1; i <= NumberOfExtraFields; i++)
                     {
                        string fieldName = "ExtraField" + i.ToString();
                        if (r[fieldName] != System.DBNull.Value)
                        {
                           info.set_ExtraField(i, r[fieldName].ToString());
                        }
                     }
                     if (r["ExtraFieldLarge"] != System.DBNull.Value)
                     {
                        info.ExtraFieldLarge = (string)r["ExtraFieldLarge"];
                     }
                     if (r["ReleaseScreensOption"] != System.DBNull.Value)
                     {
                        info.ReleaseScreensOption = (ReleaseScreensOption)Convert.ToInt32(r["ReleaseScreensOption"]);
                     }
                     if (r["IntegrationID2"] != System.DBNull.Value)
                     {
                        info.IntegrationID2 = Convert.ToString(r["IntegrationID2"]);
                     }
                  }
               }
            }
         }
         finally
         {
            if (cmd != null)
            {
               cmd.Dispose();
            }
         }

         // Each ClientsToClients row that names this client as the child adds a parent entry whose
         // only set member is its ID.
         sqlCommand = "SELECT ClientID AS ParentClientID FROM ClientsToClients WHERE ChildClientID = "
            + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ClientID);

         cmd = null;
         try
         {
            using (cmd = DBFactory.GetCommand(m_eCenterpointDBType, sqlCommand, pplusConn))
            {
               cmd.CommandType = CommandType.Text;
               using (IDataReader r = cmd.ExecuteReader())
               {
                  while (r.Read())
                  {
                     if (r["ParentClientID"] != System.DBNull.Value)
                     {
                        // The direct Guid cast requires the provider to return this column as a
                        // Guid.
                        info.ParentClientIDs.Add(new NameGUID
                        {
                           ID = (Guid)r["ParentClientID"]
                        });
                     }
                  }
               }
            }
         }
         finally
         {
            if (cmd != null)
            {
               cmd.Dispose();
            }
         }

         sqlCommand =
         "SELECT cg.ClientGroupingID, cg.GroupBackendName, cg.GroupType, cg.IntegrationID, cg.IntegrationID2 "
       + "FROM ClientsToClientGroupings c2cg "
       + "INNER JOIN ClientGroupings cg ON c2cg.ClientGroupingID = cg.ClientGroupingID "
       + "WHERE c2cg.ClientID = @ClientID";

         cmd = null;
         try
         {
            using (cmd = DBFactory.GetCommand(m_eCenterpointDBType, sqlCommand, pplusConn))
            {
               cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@ClientID", ClientID));
               using (IDataReader r = cmd.ExecuteReader())
               {
                  while (r.Read())
                  {
                     ClientGrouping group = new ClientGrouping();
                     // ClientGroupingID and GroupBackendName are cast without a null check, so
                     // both must be non-null. GroupType and the two integration ids are optional.
                     group.ClientGroupingID = (Guid)r["ClientGroupingID"];
                     group.GroupBackendName = (string)r["GroupBackendName"];

                     var v = r["GroupType"];
                     if (v != DBNull.Value)
                        group.GroupType = (string)v;

                     v = r["IntegrationID"];
                     if (v != DBNull.Value)
                        group.IntegrationID = (string)v;

                     v = r["IntegrationID2"];
                     if (v != DBNull.Value)
                     {
                        group.IntegrationID2 = (string)v;
                     }

                     info.Groupings.Add(group);
                  }
               }
            }
         }
         finally
         {
            if (cmd != null)
            {
               cmd.Dispose();
            }
         }

         return info;
      }

      /// <summary>
      /// Get the client information for the given client.
      /// </summary>
      /// <param name="ClientID"></param>
      /// <returns></returns>
      public ClientInfo GetConfiguratorClientInfo(Guid ClientID)
      {
         ClientInfo retVal = null;
         DataCachedByClient cacheData;
         // The cache lookup and the insert of a new cache entry happen before the lock is taken.
         // Only the database load runs under m_oLockObject.
         if (!m_oDataAccessCache.ClientCache.TryGetValue(ClientID, out cacheData))
         {
            cacheData = new DataCachedByClient();
            m_oDataAccessCache.ClientCache[ClientID] = cacheData;
         }

         retVal = cacheData.ClientInfo;
         // Client info is loaded once for each client and then kept. Later calls return the same
         // object, so database changes made after the first load are not seen through this method.
         if (retVal == null)
         {
            lock (m_oLockObject)
            {
               using (IDbConnection pplusConn = GetDBConnection())
               {
                  retVal = GetConfiguratorClientInfoFromDatabase(ClientID, pplusConn);
               }
               // The result is cached even when no client row was found, so a missing client is
               // not queried again.
               cacheData.ClientInfo = retVal;
            }
         }

         return retVal;
      }
	}

}
