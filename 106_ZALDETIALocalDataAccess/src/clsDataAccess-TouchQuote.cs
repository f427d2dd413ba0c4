/*
 * Keeps per-user touch quote data in the local database: presentation files, UI colours and logos,
 * and touch quote for Windows projects. GetTouchQuotePresentations and SaveTouchQuotePresentations
 * read and merge PresentationFiles together with the UsersToPresentations link table. The save
 * chooses update or insert from the local list the caller passes in. SaveTouchQuoteUIConfiguration
 * and LoadTouchQuoteUIConfiguration write and read four columns of the Users row with positional ?
 * placeholders, and the loader decodes the logos from base64. LoadProjectsForTQ4Win and
 * GetTQ4WinProjectsAndQuotesToDownload read Quotes rows by user and TabletQuoteType while holding
 * m_oLockObject.
 */
using System;
using System.Data;
using System.Data.Common;
using System.Data.SqlClient;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;
using ZALDETIA.WCF;

namespace ZALDETIA.LocalDataAccess
{
    public partial class clsDataAccess: ZALDETIA.IDataAccess.IDataAccess
    {

        #region Public Methods

        /// <summary>
        /// Guid.Empty returns every presentation, while any other UserID limits the list to
        /// presentations linked to that user in UsersToPresentations. Columns are read by position,
        /// so the select list order must match the reader indexes below.
        /// </summary>
        public List<WBCPresentation> GetTouchQuotePresentations(Guid UserID)
        {
            bool bFilterForUser = (UserID != Guid.Empty);
            string sql = "SELECT ID,FileExtension,Date,FileName,Description FROM PresentationFiles";
            if (bFilterForUser)
            {
                sql += " INNER JOIN UsersToPresentations ON PresentationFiles.ID = UsersToPresentations.PresentationID WHERE UsersToPresentations.UserID = @UserID";
            }

            List<WBCPresentation> list = new List<WBCPresentation>();

            using (DbConnection cnn = GetDBConnection())
            using (DbCommand cmd = DBFactory.GetCommand(this.m_eCenterpointDBType, sql, cnn))
            {
                if (bFilterForUser)
                {
                    // The @UserID parameter exists only when the user filter was added to the SQL.
                    DbParameter param = cmd.CreateParameter();
                    param.DbType = DbType.Guid;
                    param.ParameterName = "@UserID";
                    param.Value = UserID;
                    cmd.Parameters.Add(param);
                }

                using (DbDataReader reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        WBCPresentation record = new WBCPresentation();
                        record.ID = (Guid)reader[0];
                        // FileExtension is stored as an integer and cast to the enum.
                        record.FileExtension = (TabletPresentationFileExtensionType)Convert.ToInt32(reader[1]);
                        record.Date = (DateTime)reader[2];
                        record.FileName = reader[3].ToString();
                        object oDescription = reader[4];
                        // A null Description becomes an empty string. A null FileName also ends up
                        // empty, because DBNull.ToString returns an empty string.
                        record.Description = (oDescription == DBNull.Value) ? String.Empty : oDescription.ToString();
                        list.Add(record);
                    }
                }
            }

            return list;
        }

        /// <summary>
        /// Writes every remote presentation into PresentationFiles, updating those whose ID appears
        /// in LocalPresentations and inserting the rest. It then makes the UsersToPresentations
        /// links for UserID match the remote set, deleting stale links and adding missing ones.
        /// Presentations that are absent from the remote list stay in PresentationFiles; only their
        /// link to this user is removed.
        /// </summary>
        public void SaveTouchQuotePresentations(List<WBCPresentation> RemotePresentations, List<WBCPresentation> LocalPresentations, Guid UserID)
        {
            // hash starts as every remote ID. After the link read below, it shrinks to the IDs the
            // user is not yet linked to.
            HashSet<Guid> hash = new HashSet<Guid>();

            using (DbConnection cnn = GetDBConnection())
            using (DbCommand cmd = cnn.CreateCommand())
            {
                // One command and one set of parameters are reused for every statement; only
                // CommandText and the values change from row to row.
                DbParameter param_ID = cmd.CreateParameter();
                param_ID.DbType = DbType.Guid;
                param_ID.ParameterName = "@ID";

                DbParameter param_FileExtension = cmd.CreateParameter();
                param_FileExtension.DbType = DbType.Int32;
                param_FileExtension.ParameterName = "@FileExtension";

                DbParameter param_Date = cmd.CreateParameter();
                param_Date.DbType = DbType.DateTime;
                param_Date.ParameterName = "@Date";

                DbParameter param_FileName = cmd.CreateParameter();
                param_FileName.DbType = DbType.String;
                param_FileName.ParameterName = "@FileName";

                DbParameter param_Description = cmd.CreateParameter();
                param_Description.DbType = DbType.String;
                param_Description.ParameterName = "@Description";

                cmd.Parameters.AddRange(new DbParameter[] { param_ID, param_FileExtension, param_Date, param_FileName, param_Description });

                //SAVE TABLE: PresentationFiles

                foreach (WBCPresentation wbcPresentation in RemotePresentations)
                {
                    Guid id = wbcPresentation.ID;

                    hash.Add(id);

                    bool bExistsLocally = false;
                    foreach (WBCPresentation wbcPresentationLocal in LocalPresentations)
                    {
                        if (wbcPresentationLocal.ID == id)
                        {
                            bExistsLocally = true;
                            break;
                        }
                    }

                    // Example: remote {A, B} with local {B} inserts A and updates B.
                    if (bExistsLocally)
                    {
                        cmd.CommandText = "UPDATE PresentationFiles SET FileExtension = @FileExtension, Date = @Date, FileName = @FileName, Description = @Description WHERE ID = @ID";
                    }
                    else
                    {
                        cmd.CommandText = "INSERT PresentationFiles (ID, FileExtension, Date, FileName, Description) VALUES (@ID, @FileExtension, @Date, @FileName, @Description)";
                    }

                    param_ID.Value = id;
                    // The enum value is assigned to an Int32 parameter, and the provider converts
                    // it.
                    param_FileExtension.Value = wbcPresentation.FileExtension;
                    param_Date.Value = wbcPresentation.Date;
                    param_FileName.Value = wbcPresentation.FileName;
                    param_Description.Value = wbcPresentation.Description;

                    cmd.ExecuteNonQuery();
                }

                //SAVE TABLE: UsersToPresentations

                List<Guid> del = new List<Guid>();

                // Clearing detaches the five presentation parameters, so the link query carries
                // only @UserID. param_ID is added back after it for the delete and insert
                // statements.
                cmd.Parameters.Clear();

                cmd.CommandText = "SELECT PresentationID FROM UsersToPresentations WHERE UserID = @UserID";

                DbParameter param_UserID = cmd.CreateParameter();
                param_UserID.DbType = DbType.Guid;
                param_UserID.ParameterName = "@UserID";
                param_UserID.Value = UserID;
                cmd.Parameters.Add(param_UserID);

                using (DbDataReader reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        Guid id = (Guid)reader[0];

                        // Trace: remote {A, B} with the user linked to {B, C}. B is removed from
                        // hash and C goes into del, so C's link is deleted and a link for A is
                        // inserted.
                        if (hash.Contains(id))
                        {
                            hash.Remove(id);
                        }
                        else
                        {
                            del.Add(id);
                        }
                    }
                }

                cmd.Parameters.Add(param_ID);

                // Each stale link is deleted with its own statement, reusing the bound @UserID.
                cmd.CommandText = "DELETE FROM UsersToPresentations WHERE UserID = @UserID AND PresentationID = @ID";
                foreach (Guid id in del)
                {
                    param_ID.Value = id;
                    cmd.ExecuteNonQuery();
                }

                cmd.CommandText = "INSERT UsersToPresentations (UserID, PresentationID) VALUES (@UserID, @ID)";
                foreach (Guid id in hash)
                {
                    param_ID.Value = id;
                    cmd.ExecuteNonQuery();
                }
            }
        }

        /// <summary>
        /// Updates the four UI columns of the user's Users row. The ? placeholders are positional,
        /// so parameters carry no names and must be added in the order TitleBarColor,
        /// ActiveButtonColor, TitleBarLogo, WaterMarkLogo, UserID. Null or empty values are stored
        /// as NULL, and nothing is written when no row has that UserID.
        /// </summary>
        public void SaveTouchQuoteUIConfiguration(Guid UserID, UpdateUserUIConfigParams UIConfiguration)
        {
            using (DbConnection cnn = GetDBConnection())
            using (DbCommand cmd = cnn.CreateCommand())
            {
                cmd.CommandText = "UPDATE Users SET TitleBarColor = ?, ActiveButtonColor = ?, TitleBarLogo = ?, WaterMarkLogo = ? WHERE UserID = ?";

                DbParameter param = cmd.CreateParameter();
                param.DbType = DbType.String;
                param.Size = 6;
                param.Value = (!String.IsNullOrEmpty(UIConfiguration.titlebarcolor)) ? UIConfiguration.titlebarcolor : ((object)DBNull.Value);
                cmd.Parameters.Add(param);

                param = cmd.CreateParameter();
                param.DbType = DbType.String;
                param.Size = 6;
                param.Value = (!String.IsNullOrEmpty(UIConfiguration.activebuttoncolor)) ? UIConfiguration.activebuttoncolor : ((object)DBNull.Value);
                cmd.Parameters.Add(param);

                // On SQL Server the logos get an NText parameter from DBFactory; other providers
                // use a plain String parameter.
                if (this.m_eCenterpointDBType == DataProviderType.SqlServer)
                {
                    param = DBFactory.GetParameter(this.m_eCenterpointDBType, SqlDbType.NText);
                }
                else
                {
                    param = cmd.CreateParameter();
                    param.DbType = DbType.String;
                }
                param.Value = (!String.IsNullOrEmpty(UIConfiguration.titlebarlogo)) ? UIConfiguration.titlebarlogo : ((object)DBNull.Value);
                cmd.Parameters.Add(param);

                if (this.m_eCenterpointDBType == DataProviderType.SqlServer)
                {
                    param = DBFactory.GetParameter(this.m_eCenterpointDBType, SqlDbType.NText);
                }
                else
                {
                    param = cmd.CreateParameter();
                    param.DbType = DbType.String;
                }
                param.Value = (!String.IsNullOrEmpty(UIConfiguration.watermarklogo)) ? UIConfiguration.watermarklogo : ((object)DBNull.Value);
                cmd.Parameters.Add(param);

                param = cmd.CreateParameter();
                param.DbType = DbType.Guid;
                param.Value = UserID;
                cmd.Parameters.Add(param);

                cmd.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// All four outputs start null and stay null when no row matches or a column is null. The
        /// logo columns hold base64 text that is decoded to bytes here, and text that is not valid
        /// base64 makes Convert.FromBase64String throw FormatException.
        /// </summary>
        public void LoadTouchQuoteUIConfiguration(Guid UserID, out string TitleBarColor, out string ActiveButtonColor, out byte[] TitleBarLogo, out byte[] WatermarkLogo)
        {
            TitleBarColor = ActiveButtonColor = null;
            TitleBarLogo = WatermarkLogo = null;

            using (DbConnection cnn = GetDBConnection())
            using (DbCommand cmd = cnn.CreateCommand())
            {
                // The single positional ? is filled by the one unnamed Guid parameter added below.
                cmd.CommandText = "SELECT TitleBarColor,ActiveButtonColor,TitleBarLogo,WatermarkLogo FROM Users WHERE UserID = ?";

                DbParameter param = cmd.CreateParameter();
                param.DbType = DbType.Guid;
                param.Value = UserID;
                cmd.Parameters.Add(param);

                using (DbDataReader reader = cmd.ExecuteReader())
                {
                    if (reader.Read())
                    {
                        object value = reader[0];
                        if (value != DBNull.Value)
                        {
                            TitleBarColor = value.ToString();
                        }

                        value = reader[1];
                        if (value != DBNull.Value)
                        {
                            ActiveButtonColor = value.ToString();
                        }

                        value = reader[2];
                        if (value != DBNull.Value)
                        {
                            TitleBarLogo = Convert.FromBase64String(value.ToString());
                        }

                        value = reader[3];
                        if (value != DBNull.Value)
                        {
                            WatermarkLogo = Convert.FromBase64String(value.ToString());
                        }
                    }
                }
            }
        }

        /// <summary>
        /// The touch quote for Windows projects of the user held here (Quotes rows of TabletQuoteType SiteMeasurement,
        /// as the touch quote saves a new project; deleted ones left out), for its project list: the appointment is the
        /// site measurement date, the customer and address the job's.
        /// </summary>
        public List<ZALDETIA.CommonLibrary.Quotation.WBCProjectForTQForWindows> LoadProjectsForTQ4Win(Guid UserID)
        {
            List<ZALDETIA.CommonLibrary.Quotation.WBCProjectForTQForWindows> list = new List<ZALDETIA.CommonLibrary.Quotation.WBCProjectForTQForWindows>();
            // Deleted quotes are excluded while a null Status is kept. Status <> @Deleted alone
            // would drop null rows, because that comparison is never true for null.
            string sql = "SELECT QuoteID, SiteMeasurementDate, JobName, JobName2, JobAddress, JobAddress2, JobCity, JobState, JobZip, QuoteName, "
                + "WBCCategories, IntegrationID, FollowUpDate, JobBusinessPhone, JobBusinessPhone2, JobMobilePhone, JobMobilePhone2, JobPhone "
                + "FROM Quotes WHERE UserID = @UserID AND TabletQuoteType = @TabletQuoteType AND (Status IS NULL OR Status <> @Deleted)";
            lock (this.m_oLockObject)
            {
                using (DbConnection cnn = GetDBConnection())
                using (DbCommand cmd = DBFactory.GetCommand(this.m_eCenterpointDBType, sql, cnn))
                {
                    cmd.Parameters.Add(DBFactory.GetParameter(this.m_eCenterpointDBType, "@UserID", UserID));
                    cmd.Parameters.Add(DBFactory.GetParameter(this.m_eCenterpointDBType, "@TabletQuoteType", (int)TabletQuoteType.SiteMeasurement));
                    cmd.Parameters.Add(DBFactory.GetParameter(this.m_eCenterpointDBType, "@Deleted", (int)ZALDETIA.CommonLibrary.Quotation.QuoteStatus.Deleted));
                    using (DbDataReader reader = cmd.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            ZALDETIA.CommonLibrary.Quotation.WBCProjectForTQForWindows project = new ZALDETIA.CommonLibrary.Quotation.WBCProjectForTQForWindows();
                            // Fields are read by position in the select list. Text columns become
                            // empty strings through TextOrEmpty, dates become nullable, and
                            // IntegrationID keeps null.
                            project.ProjectID = (Guid)reader[0];
                            project.AppointmentTime = reader[1] == DBNull.Value ? (DateTime?)null : Convert.ToDateTime(reader[1]);
                            project.CustomerName1 = TextOrEmpty(reader[2]);
                            project.CustomerName2 = TextOrEmpty(reader[3]);
                            project.Address1 = TextOrEmpty(reader[4]);
                            project.Address2 = TextOrEmpty(reader[5]);
                            project.City = TextOrEmpty(reader[6]);
                            project.State = TextOrEmpty(reader[7]);
                            project.Zip = TextOrEmpty(reader[8]);
                            project.ProjectName = TextOrEmpty(reader[9]);
                            // A null WBCCategories maps to NotSpecified. Otherwise the integer is
                            // cast to the flags enum; for example, a stored 3 combines the flags
                            // whose values are 1 and 2.
                            project.ProductCategories = reader[10] == DBNull.Value ? WBCProductCategoryFlags.NotSpecified : (WBCProductCategoryFlags)Convert.ToInt32(reader[10]);
                            project.IntegrationID = reader[11] == DBNull.Value ? null : reader[11].ToString();
                            project.FollowUpDate = reader[12] == DBNull.Value ? (DateTime?)null : Convert.ToDateTime(reader[12]);
                            project.WorkPhone1 = TextOrEmpty(reader[13]);
                            project.WorkPhone2 = TextOrEmpty(reader[14]);
                            project.MobilePhone1 = TextOrEmpty(reader[15]);
                            project.MobilePhone2 = TextOrEmpty(reader[16]);
                            project.HomePhone = TextOrEmpty(reader[17]);
                            list.Add(project);
                        }
                    }
                }
            }
            return list;
        }

        /// <summary>
        /// The touch quote for Windows projects and quotes of the user held here (TabletQuoteType SiteMeasurement or
        /// Assessment) with the time of their last server update (DateTime.MinValue when never updated from the
        /// server): what the client tells the server it has, so that only new or changed quotes come back.
        /// </summary>
        public List<Tuple<Guid, DateTime>> GetTQ4WinProjectsAndQuotesToDownload(Guid UserID)
        {
            List<Tuple<Guid, DateTime>> list = new List<Tuple<Guid, DateTime>>();
            // Status is not filtered here, so unlike the project list this includes deleted
            // quotes.
            string sql = "SELECT QuoteID, LastServerUpdate FROM Quotes WHERE UserID = @UserID AND TabletQuoteType IN (@Project, @Quote)";
            lock (this.m_oLockObject)
            {
                using (DbConnection cnn = GetDBConnection())
                using (DbCommand cmd = DBFactory.GetCommand(this.m_eCenterpointDBType, sql, cnn))
                {
                    cmd.Parameters.Add(DBFactory.GetParameter(this.m_eCenterpointDBType, "@UserID", UserID));
                    cmd.Parameters.Add(DBFactory.GetParameter(this.m_eCenterpointDBType, "@Project", (int)TabletQuoteType.SiteMeasurement));
                    cmd.Parameters.Add(DBFactory.GetParameter(this.m_eCenterpointDBType, "@Quote", (int)TabletQuoteType.Assessment));
                    using (DbDataReader reader = cmd.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            list.Add(new Tuple<Guid, DateTime>((Guid)reader[0], reader[1] == DBNull.Value ? DateTime.MinValue : Convert.ToDateTime(reader[1])));
                        }
                    }
                }
            }
            return list;
        }

        /// <summary>
        /// Maps a database null to an empty string and any other value to its ToString text.
        /// </summary>
        private static string TextOrEmpty(object value)
        {
            return value == DBNull.Value ? string.Empty : value.ToString();
        }

        #endregion
    }
}
