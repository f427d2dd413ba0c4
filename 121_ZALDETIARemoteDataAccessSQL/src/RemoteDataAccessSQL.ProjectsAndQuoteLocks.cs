/*
 * Stores and loads projects with their question answers in SQL Server, and reads and changes the
 * lock columns that record which user or process holds a project or a quote. Project methods take
 * m_oLockObject, so calls on one instance run one at a time; most public methods hand their SQL
 * work to m_oRetry.ExecuteWithRetry, which supplies the connection and sometimes a transaction.
 * AddOrSaveProject first reads the stored hash through GetProjectLastServerUpdateAndHashcode and
 * resolves the ID through GetProjectID, then writes the header and, only when the hash differs,
 * replaces the answers. GetQuoteLock and LockQuoteOrContinueLock first try LockQuoteExclusive and
 * then inspect the Locked column on the same connection.
 */
#region Using directives

using ZALDETIA.CommonLibrary.Constants;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.History;
using ZALDETIA.IDataAccess;
using WeltaRia;
using ZALDETIA.StockUnitDataAccess;
using Microsoft.SqlServer.Server;
using System;
using System.Data;
using System.Data.SqlClient;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using static ZALDETIA.CommonLibrary.Constants.GeneralConstants;

#endregion

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL : ZALDETIA.IDataAccess.ARemoteDataAccessSQL
    {
        #region Bundles

        #endregion  Bundles
        #region Projects

        /// <summary>
        /// Writes the project header inside the caller's connection and transaction, replacing its
        /// answers only when the stored hash differs. It returns whether the save counts as done,
        /// and projectID ends as the server's ID for the row.
        /// </summary>
        private bool AddOrSaveProject(ProjectData project, out int projectID, DateTime lastServerUpdate, SqlConnection pplusConn, SqlTransaction trans)
        {
            // Monitor locks are reentrant, so the nested locks taken by
            // GetProjectLastServerUpdateAndHashcode and GetProjectID on this thread do not block.
            lock (m_oLockObject)
            {
                bool bProjectChanged = false;
                SqlDataReader drP = null;
                SqlCommand cmdProjectData = null;
                bool bProjectExists = false;
                bool bTransactionMade = false;
                // Longer answers are cut to this many characters before insert, so a
                // 2500-character answer is stored as its first 2000.
                const int sMaxAnswerLength = 2000;
                // Starts as the caller's ID, so on the early return below the out value is simply
                // project.ProjectID.
                projectID = project.ProjectID;

                // In opportunity mode, a project without a real opportunity (empty or "-1") is not
                // written at all, and the method reports success.
                if (AppConfig != null && AppConfig.ProjectLevelDataForOpportunities)
                {
                    if (String.IsNullOrEmpty(project.OpportunityID) || project.OpportunityID == "-1")
                    {
                        return true;
                    }
                }

                DateTime lastServerProjectUpdate;
                int hashCode = -1;
                GetProjectLastServerUpdateAndHashcode(project.ProjectID, out lastServerProjectUpdate, out hashCode);
                // A missing row or a null HashCode leaves hashCode at -1, which counts as changed;
                // otherwise a stored 12345 against a current hash of 12345 means unchanged.
                bProjectChanged = hashCode == -1 || hashCode != project.GetHashCode();

                // A negative ProjectID means the project has no known row yet, so a lookup by name
                // or opportunity is tried before choosing between the update and add procedures.
                bProjectExists = projectID >= 0;
                if (!bProjectExists)
                {
                    projectID = GetProjectID(project.ProjectName, project.OpportunityID, AppConfig != null ? AppConfig.ProjectLevelDataForOpportunities : false);
                    bProjectExists = projectID >= 0;
                }
                if (bProjectExists)
                {
                    // An existing project is updated by ID; the add procedure gets no ID and
                    // returns the new one in its result.
                    cmdProjectData = new SqlCommand("UpdateProject", pplusConn, trans);
                    cmdProjectData.Parameters.AddWithValue("@ProjectID", projectID);
                }
                else
                {
                    cmdProjectData = new SqlCommand("AddProject", pplusConn, trans);
                }
                cmdProjectData.Parameters.AddWithValue("@ProjectName", project.ProjectName);
                cmdProjectData.Parameters.AddWithValue("@PriceOnTable", project.PriceOnTable);
                cmdProjectData.Parameters.AddWithValue("@GainedEntry", project.GainedEntry);
                // The hash is sent as a string and read back with Convert.ToInt32 in
                // GetProjectLastServerUpdateAndHashcode.
                cmdProjectData.Parameters.AddWithValue("@HashCode", project.GetHashCode().ToString());
                // Formatting to whole seconds and parsing back drops fractions, so 12:00:05.750 is
                // stored as 12:00:05; the result then passes through GetValidSQLDateTime.
                cmdProjectData.Parameters.AddWithValue("@LastServerUpdate", GetValidSQLDateTime(DateTime.ParseExact(lastServerUpdate.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture), "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)));

                // DateTime.MinValue stands for "no gained-entry date" and is stored as NULL.
                if (project.GainedEntryDate != DateTime.MinValue)
                {
                    cmdProjectData.Parameters.AddWithValue("@GainedEntryDate", DateTime.ParseExact(project.GainedEntryDate.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture), "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture));
                }
                else
                {
                    cmdProjectData.Parameters.AddWithValue("@GainedEntryDate", DBNull.Value);
                }

                // An empty opportunity ID is stored as NULL rather than as an empty string.
                if (!String.IsNullOrEmpty(project.OpportunityID))
                {
                    cmdProjectData.Parameters.AddWithValue("@OpportunityID", project.OpportunityID);
                }
                else
                {
                    cmdProjectData.Parameters.AddWithValue("@OpportunityID", DBNull.Value);
                }

                cmdProjectData.CommandType = CommandType.StoredProcedure;
                cmdProjectData.CommandTimeout = CommandTimeOut;

                // Both procedures return the project's ID in their first column; it replaces
                // projectID whenever it is not NULL.
                using (drP = cmdProjectData.ExecuteReader())
                {
                    if (drP.Read())
                        if (drP["ProjectID"] != DBNull.Value)
                            projectID = drP.GetInt32(0);

                    // With no answers the save counts as done; with answers it counts as done only
                    // if unchanged, otherwise it waits for the insert below. E.g. changed with 3
                    // answers gives false, then true after da.Update.
                    bTransactionMade = project.Answers.Count == 0 ? true : !bProjectChanged;
                }

                // An unchanged project keeps its header write but skips the answer rewrite and the
                // save hook.
                if (!bProjectChanged)
                {
                    return bTransactionMade;
                }
                // All stored answers are deleted first so the insert below replaces them instead
                // of adding duplicates; with no answers this leaves the project with none.
                cmdProjectData = new SqlCommand("DeleteProjectAnswers", pplusConn, trans);
                cmdProjectData.Parameters.AddWithValue("@ProjectID", projectID);
                cmdProjectData.CommandType = CommandType.StoredProcedure;
                cmdProjectData.ExecuteNonQuery();

                if (project.Answers.Count > 0)
                {
                    DataSet ds = new DataSet();
                    // WHERE 1=0 returns no rows, only the table schema, giving the DataSet the
                    // ProjectsData columns and key to build new rows against.
                    cmdProjectData = new SqlCommand("SELECT * FROM ProjectsData WHERE 1=0", pplusConn, trans);
                    cmdProjectData.CommandType = CommandType.Text;
                    using (SqlDataAdapter da = new SqlDataAdapter(cmdProjectData))
                    {
                        // The builder generates the INSERT that da.Update uses for the rows added
                        // below, which are all in the Added state.
                        SqlCommandBuilder cmd = new SqlCommandBuilder(da);
                        da.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                        da.Fill(ds, "ProjectsData");
                        //Add the Project Data.
                        foreach (ProjectAnswer drPA in project.Answers)
                        {
                            DataRow newRow = ds.Tables[0].NewRow();
                            newRow["ProjectID"] = projectID;
                            newRow["QuestionID"] = drPA.QuestionID;
                            newRow["Answer"] = drPA.Answer.Length > sMaxAnswerLength ? drPA.Answer.Substring(0, sMaxAnswerLength) : drPA.Answer;
                            ds.Tables[0].Rows.Add(newRow);
                        }
                        if (ds.Tables[0].Rows.Count > 0)
                        {
                            bTransactionMade = true;
                            da.Update(ds, "ProjectsData");
                        }
                    }
                }

                //Now send HOOK that the project was saved in SQL.
                if (bTransactionMade)
                {
                    // The second argument tells the hook whether the project existed before (1) or
                    // was added (0).
                    ExecuteCustomStoredProcedureOnProjectSQLSave(projectID, bProjectExists?1:0, pplusConn, trans);
                }
                return bTransactionMade;
            }
        }

        /// <summary>
        /// Public entry point; it runs the private overload on the connection and transaction
        /// supplied by m_oRetry.
        /// </summary>
        public override ProjectData LoadProject(int projectID)
        {
            return m_oRetry.ExecuteWithRetry<ProjectData>((conn, trans) =>
            {
                return LoadProject(projectID, conn, trans);
            });
        }

        /// <summary>
        /// Builds a ProjectData from the header procedure and then the answers procedure. An ID of
        /// -1 returns an empty ProjectData without touching the database.
        /// </summary>
        private ProjectData LoadProject(int projectID, SqlConnection conn, SqlTransaction trans)
        {
            lock (m_oLockObject)
            {
                ZALDETIA.CommonLibrary.Quotation.ProjectData opData = new ZALDETIA.CommonLibrary.Quotation.ProjectData();

                    if (projectID != -1)
                    {
                        SqlCommand cmdProjectData = new SqlCommand("LoadProject", conn, trans);

                        cmdProjectData.CommandType = CommandType.StoredProcedure;
                        cmdProjectData.Parameters.AddWithValue("@ProjectID", projectID);
                        cmdProjectData.CommandTimeout = CommandTimeOut;

                        using (SqlDataReader drP = cmdProjectData.ExecuteReader())
                        {
                            if (drP.Read())
                            {
                                opData.ProjectID = projectID;
                                // Header columns are read by position in this fixed order: name,
                                // price-on-table byte, gained-entry flag, last server update,
                                // gained-entry date, opportunity ID; NULL columns keep the
                                // ProjectData defaults.
                                int iIndex = 0;
                                if (drP[iIndex] != DBNull.Value)
                                    opData.ProjectName = drP.GetString(iIndex);
                                if (drP[++iIndex] != DBNull.Value)
                                    opData.PriceOnTable = drP.GetByte(iIndex);
                                if (drP[++iIndex] != DBNull.Value)
                                    opData.GainedEntry = drP.GetBoolean(iIndex);
                                if (drP[++iIndex] != DBNull.Value)
                                    opData.LastServerUpdate = DateTime.ParseExact(drP.GetDateTime(iIndex).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture), "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture);
                                if (drP[++iIndex] != DBNull.Value)
                                    opData.GainedEntryDate = DateTime.ParseExact(drP.GetDateTime(iIndex).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture), "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture);
                                if (drP[++iIndex] != DBNull.Value)
                                    opData.OpportunityID = drP.GetString(iIndex);
                            }
                        }

                        // Answers are loaded even when the header read found no row, in which case
                        // ProjectID stays at its default.
                        cmdProjectData = new SqlCommand("LoadProjectData", conn, trans);
                        cmdProjectData.CommandType = CommandType.StoredProcedure;
                        cmdProjectData.Parameters.AddWithValue("@ProjectID", projectID);
                        cmdProjectData.CommandTimeout = CommandTimeOut;

                        using (SqlDataReader drP = cmdProjectData.ExecuteReader())
                        {
                            while (drP.Read())
                            {
                                ProjectAnswer answers = new ProjectAnswer();

                                // Column 0 of each answer row is not read; question ID and answer
                                // text are columns 1 and 2.
                                int iIndex = 1;
                                if (drP[iIndex] != DBNull.Value)
                                    answers.QuestionID = drP.GetInt32(iIndex);
                                if (drP[++iIndex] != DBNull.Value)
                                    answers.Answer = drP.GetString(iIndex);

                                opData.Answers.Add(answers);
                            }
                        }
                    }

                return opData;
            }
        }

        /// <summary>
        /// Returns true when a row exists for the project. lastUpdated stays DateTime.MinValue and
        /// hashCode stays -1 when there is no row or the column is NULL.
        /// </summary>
        public override bool GetProjectLastServerUpdateAndHashcode(int projectID, out DateTime lastUpdated, out int hashCode)
        {
            // Out parameters cannot be captured by a lambda, so the values are gathered in locals
            // and copied out after ExecuteWithRetry returns.
            DateTime lastUpdatedtemp;
            int hashCodetemp;
            lock (m_oLockObject)
            {
                lastUpdatedtemp = DateTime.MinValue;
                hashCodetemp = -1;

                bool lastUpdated1 = m_oRetry.ExecuteWithRetry<bool>((conn) =>
                {
                    bool bFill = false;
                    SqlCommand cmd = new SqlCommand("GetProjectLastServerUpdateAndHashcode", conn);
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.Parameters.AddWithValue("@ProjectID", projectID);
                    cmd.CommandTimeout = CommandTimeOut;
                    using (SqlDataReader drProjects = cmd.ExecuteReader())
                    {
                        if (drProjects.Read())
                        {
                            // The columns are checked by name but read by position, so
                            // LastServerUpdate must be column 0 and HashCode column 1.
                            if (drProjects["LastServerUpdate"] != DBNull.Value)
                                lastUpdatedtemp = DateTime.ParseExact((drProjects.GetDateTime(0)).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture), "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture);

                            if (drProjects["HashCode"] != DBNull.Value)
                                hashCodetemp = Convert.ToInt32(drProjects.GetString(1));
                            bFill = true;
                        }
                    }
                    return bFill;
                });
                lastUpdated = lastUpdatedtemp;
                hashCode = hashCodetemp;
                return lastUpdated1;
            }
        }

        /// <summary>
        /// Returns the server ID for a project, or -1 when none is found or the inputs cannot
        /// identify one.
        /// </summary>
        public override int GetProjectID(string projectName, string opportunityID, bool UseOpportunityIDForProjects)
        {
            // The application setting overrides the caller's flag, so in opportunity mode the
            // lookup is always by opportunity.
            if (AppConfig != null && AppConfig.ProjectLevelDataForOpportunities)
            {
                UseOpportunityIDForProjects = true;
            }

            if (UseOpportunityIDForProjects)
            {
                // In opportunity mode, an empty or "-1" opportunity yields -1 without a query.
                if (String.IsNullOrEmpty(opportunityID) || opportunityID == "-1")
                {
                    return -1; ;
                }
            }
            // A project name is required in both modes, even though the opportunity lookup does
            // not send it.
            if (string.IsNullOrEmpty(projectName))
            {
                return -1;
            }
            lock (m_oLockObject)
            {
                return m_oRetry.ExecuteWithRetry<int>((conn) =>
                {
                    int projID = -1;
                    SqlCommand pcommand;
                    if (UseOpportunityIDForProjects)
                    {
                        pcommand = new SqlCommand("GetProjectIDForOpportunity", conn);
                        pcommand.CommandType = CommandType.StoredProcedure;
                        pcommand.Parameters.AddWithValue("@OpportunityID", opportunityID);
                        pcommand.CommandTimeout = CommandTimeOut;
                    }
                    else
                    {
                        pcommand = new SqlCommand("GetProjectID", conn);
                        pcommand.CommandType = CommandType.StoredProcedure;
                        pcommand.Parameters.AddWithValue("@ProjectName", projectName);
                        pcommand.CommandTimeout = CommandTimeOut;
                    }
                    using (SqlDataReader drProjects = pcommand.ExecuteReader())
                    {
                        if (drProjects.Read())
                        {
                            // The ID is read from column 0, so the procedures must return
                            // ProjectID first.
                            if (drProjects["ProjectID"] != DBNull.Value)
                                projID = drProjects.GetInt32(0);
                        }
                    }
                    return projID;
                });
            }
        }

        /// <summary>
        /// Returns the stored project name, or an empty string when no row is found or the name is
        /// NULL.
        /// </summary>
        public override string GetProjectName(int projectID)
        {
            lock (m_oLockObject)
            {
                return m_oRetry.ExecuteWithRetry<string>((conn) =>
                {
                    string ProjectName = string.Empty;
                    SqlCommand pcommand = new SqlCommand("GetProjectName", conn);
                    pcommand.CommandType = CommandType.StoredProcedure;
                    pcommand.Parameters.AddWithValue("@ProjectID", projectID);
                    pcommand.CommandTimeout = CommandTimeOut;
                    using (SqlDataReader drProjects = pcommand.ExecuteReader())
                    {
                        if (drProjects.Read())
                        {
                            if (drProjects["ProjectName"] != DBNull.Value)
                                ProjectName = drProjects["ProjectName"].ToString();
                        }
                    }
                    return ProjectName;
                });
            }
        }

        /// <summary>
        /// Returns true only when the procedure returns a row whose UserLock is NULL; no row gives
        /// false.
        /// </summary>
        public override bool UnlockProject(int projectID)
        {
            lock (m_oLockObject)
            {
                return m_oRetry.ExecuteWithRetry<bool>((conn) =>
                {
                    bool bProjectUnlocked = false;
                    SqlCommand command = new SqlCommand("UnlockProject", conn);
                    command.CommandType = CommandType.StoredProcedure;
                    command.Parameters.AddWithValue("@ProjectID", projectID);
                    command.CommandTimeout = CommandTimeOut;

                    using (SqlDataReader drq = command.ExecuteReader())
                    {
                        if (drq.Read())
                        {
                            if (drq["UserLock"] == DBNull.Value)
                                bProjectUnlocked = true;
                        }
                    }
                    return bProjectUnlocked;
                });
            }
        }

        /// <summary>
        /// Asks the procedure to lock the project for userID, optionally taking over an existing
        /// lock, and classifies both the lock now held and the one before. No result row gives
        /// Error.
        /// </summary>
        public override LockReason GetProjectLock(int projectID, Guid userID, bool stealLock, out LockReason prevLock)
        {
            LockReason prevLockTemp;
            lock (m_oLockObject)
            {
                prevLockTemp = LockReason.Error;
                LockReason res = m_oRetry.ExecuteWithRetry<LockReason>((conn) =>
                {
                    LockReason returnValue = LockReason.Error;
                    // Locals are reset inside the lambda so each run of it starts from the
                    // defaults.
                    Guid lockID = Guid.Empty;
                    Guid lockIDPrev = Guid.Empty;
                    prevLockTemp = LockReason.Error;

                    SqlCommand command = new SqlCommand("GetProjectLock", conn);
                    command.CommandType = CommandType.StoredProcedure;
                    command.Parameters.AddWithValue("@ProjectID", projectID);
                    command.Parameters.AddWithValue("@UserID", userID);
                    command.Parameters.AddWithValue("@StealLock", stealLock);
                    command.Parameters.Add("@PrevLockID", SqlDbType.UniqueIdentifier);
                    command.Parameters["@PrevLockID"].Direction = ParameterDirection.Output;
                    command.CommandTimeout = CommandTimeOut;

                    using (SqlDataReader drq = command.ExecuteReader())
                    {
                        if (drq.Read())
                        {
                            if (drq["UserLock"] != DBNull.Value)
                            {
                                lockID = (Guid)drq["UserLock"];
                                // An empty GUID marks a lock held by the source application rather
                                // than by a user.
                                if (lockID == System.Guid.Empty)
                                {
                                    returnValue = LockReason.LockedBySourceApp;
                                }
                                else if (lockID == userID || lockID == UserID)
                                {
                                    // The lock counts as the current user's when it matches either
                                    // the userID argument or this instance's UserID.
                                    returnValue = LockReason.LockedByCurrentUser;
                                }
                                else
                                {
                                    returnValue = LockReason.LockedByAnotherUser;
                                }
                            }
                            else
                            {
                                // A returned row with a NULL UserLock means the lock was not
                                // obtained.
                                returnValue = LockReason.LockedFailed;
                            }
                        }
                    }

                    // Output parameters are filled only once the reader has been closed, so the
                    // previous lock is read after the using block.
                    object objLockIDPrev = command.Parameters["@PrevLockID"].Value;
                    if (objLockIDPrev != null && objLockIDPrev != DBNull.Value)
                    {
                        lockIDPrev = (Guid)objLockIDPrev;
                        if (lockIDPrev == System.Guid.Empty)
                        {
                            prevLockTemp = LockReason.LockedBySourceApp;
                        }
                        else if (lockIDPrev == userID)
                        {
                            // Unlike the current lock, the previous lock is matched only against
                            // the userID argument.
                            prevLockTemp = LockReason.LockedByCurrentUser;
                        }
                        else
                        {
                            prevLockTemp = LockReason.LockedByAnotherUser;
                        }
                    }
                    else
                    {
                        // A NULL previous lock ID is reported as LockedFailed.
                        prevLockTemp = LockReason.LockedFailed;
                    }
                    return returnValue;
                });
                prevLock = prevLockTemp;
                return res;
            }
        }
        #endregion

        #region Quotations
        /// <summary>
        /// Tries to take the quote lock for userID; if that changes no row, it reports who holds
        /// the lock instead, checked on the same connection.
        /// </summary>
        public override LockReason GetQuoteLock(Guid quoteID, Guid userID)
        {
            lock (m_oLockObject)
            {
                return m_oRetry.ExecuteWithRetry<LockReason>((conn) =>
                {
                    if (LockQuoteExclusive(quoteID, userID, conn))
                        return LockReason.Success;
                    else
                        return QuoteLocked(quoteID, userID, conn);
                });
            }
        }

        /// <summary>
        /// Uses the gUserID field as the user to compare against.
        /// </summary>
        public override LockReason QuoteLocked(Guid quoteID)
        {
            return m_oRetry.ExecuteWithRetry<LockReason>((conn) =>
            {
                return QuoteLocked(quoteID, gUserID, conn);
            });
        }

        /// <summary>
        /// Maps the Locked column of the quote to a LockReason. No matching row leaves Error; NULL
        /// gives NotSpecified.
        /// </summary>
        private LockReason QuoteLocked(Guid quoteID, Guid userID, SqlConnection conn)
        {
            LockReason returnValue = LockReason.Error;
            using (SqlCommand quoteLockCheck = CreateCommand(conn, "Select QuoteID, Locked from Quotes where QuoteID = @QuoteID", CommandType.Text, null))
            {
                quoteLockCheck.Parameters.Add("@QuoteID", SqlDbType.UniqueIdentifier).Value = quoteID;

                using (SqlDataReader drq = quoteLockCheck.ExecuteReader())
                {
                    // If several rows matched, the last one read decides the result.
                    while (drq.Read())
                    {
                        // The order of checks matters: a caller whose userID equals
                        // OrderProcessUserID gets LockedByCurrentUser, never
                        // LockedForOrderProcessing.
                        if (!drq.IsDBNull(1))
                        {
                            if ((Guid)drq[1] == Guid.Empty)
                            {
                                returnValue = LockReason.LockedBySourceApp;
                            }
                            else if ((Guid)drq[1] == userID)
                            {
                                returnValue = LockReason.LockedByCurrentUser;
                            }
                            else if ((Guid)drq[1] == ZALDETIA.CommonLibrary.Constants.GeneralConstants.OrderProcessUserID)
                            {
                                returnValue = LockReason.LockedForOrderProcessing;
                            }
                            else
                            {
                                returnValue = LockReason.LockedByAnotherUser;
                            }
                        }
                        else
                            returnValue = LockReason.NotSpecified;
                    }
                }
            }
            return returnValue;
        }

        /// <summary>
        /// Returns true when userID now holds the lock, either newly taken (newLock true) or
        /// already held by the same ID (newLock false). A quote locked by someone else gives false,
        /// false.
        /// </summary>
        public override bool LockQuoteOrContinueLock(Guid quoteID, Guid userID, out bool newLock)
        {
            bool newLockTemp = false;
            bool res = m_oRetry.ExecuteWithRetry<bool>((conn) =>
            {
                newLockTemp = LockQuoteExclusive(quoteID, userID, conn);
                if (newLockTemp)
                    return true;

                // Reached only when the exclusive lock changed no row; checks whether the existing
                // lock already belongs to this user.
                return QuoteIsLocked(quoteID, userID, conn);
            });
            newLock = newLockTemp;

            return res;
        }

        public override bool LockQuoteExclusive(Guid quoteID, Guid userID)
        {
            return m_oRetry.ExecuteWithRetry<bool>((conn) =>
            {
                return LockQuoteExclusive(quoteID, userID, conn);
            });
        }

        /// <summary>
        /// Succeeds when the procedure reports at least one affected row.
        /// </summary>
        private bool LockQuoteExclusive(Guid quoteID, Guid userID, SqlConnection conn)
        {
            using (SqlCommand command = CreateCommand(conn, "LockQuoteExclusive", CommandType.StoredProcedure, null))
            {
                command.Parameters.Add("@QuoteID", SqlDbType.UniqueIdentifier).Value = quoteID;
                command.Parameters.Add("@UserID", SqlDbType.UniqueIdentifier).Value = userID;

                return command.ExecuteNonQuery() > 0;
            }
        }

        /// <summary>
        /// True only when a quote row has Locked equal to lockID; ExecuteScalar returns null when
        /// no row matches.
        /// </summary>
        private bool QuoteIsLocked(Guid quoteID, Guid lockID, SqlConnection conn)
        {
            string sql = "SELECT 1 FROM Quotes WHERE QuoteID = @QuoteID AND Locked = @UserID";
            using (SqlCommand command = CreateCommand(conn, sql, CommandType.Text, null))
            {
                command.Parameters.Add("@QuoteID", SqlDbType.UniqueIdentifier).Value = quoteID;
                command.Parameters.Add("@UserID", SqlDbType.UniqueIdentifier).Value = lockID;
                object retVal = command.ExecuteScalar();
                return retVal != null && retVal != DBNull.Value;
            }
        }

        /// <summary>
        /// Resolves the lock holder of a quote to a display name on the same connection and
        /// transaction.
        /// </summary>
        public override string GetLockUserName(Guid QuoteID)
        {
            return m_oRetry.ExecuteWithRetry<string>((conn, trans) =>
            {
                Guid LockID = Guid.Empty;
                string LockName = null;
                using (SqlCommand command = new SqlCommand("Select Locked from Quotes where QuoteID = @QuoteID", conn, trans))
                {
                    command.CommandType = CommandType.Text;
                    command.Parameters.AddWithValue("@QuoteID", QuoteID);
                    command.CommandTimeout = CommandTimeOut;
                    using (SqlDataReader dr = command.ExecuteReader())
                    {
                        if (dr.Read())
                        {
                            object o = dr["Locked"];
                            // A NULL Locked column gives the resource "not found" user text.
                            if (o == null || o == DBNull.Value)
                            {
                                LockName = CommonLibraryResources.Strings.NotFoundUser;
                            }
                            else
                                LockID = (Guid)o;
                        }
                    }
                    if (string.IsNullOrEmpty(LockName))
                    {
                        // An empty lock ID is shown as the server process; a missing quote row
                        // also leaves LockID empty and so gets this name too.
                        if (LockID == Guid.Empty)
                            LockName = "[server process]";
                        else
                            LockName = GetUserName(LockID, conn, trans);
                    }
                }
                return LockName;
            });
        }

        /// <summary>
        /// Returns the stored lock time unchanged, or DateTime.MinValue when no row is found or the
        /// column is NULL.
        /// </summary>
        public override DateTime GetLockTime(Guid QuoteID)
        {
            return m_oRetry.ExecuteWithRetry<DateTime>((conn) =>
            {
                DateTime dt = DateTime.MinValue;

                using (SqlCommand command = new SqlCommand("Select LockedTime from Quotes where QuoteID = @QuoteID", conn))
                {
                    command.CommandType = CommandType.Text;
                    command.Parameters.AddWithValue("@QuoteID", QuoteID);
                    command.CommandTimeout = CommandTimeOut;
                    using (SqlDataReader dr = command.ExecuteReader())
                    {
                        if (dr.Read())
                        {
                            if (!dr.IsDBNull(0))
                                dt = dr.GetDateTime(0);
                        }
                    }
                }
                return dt;

            });
        }

        /// <summary>
        /// Passes both quote and user to the procedure, which decides what is unlocked.
        /// </summary>
        public override void UnlockQuote(Guid quoteID, Guid userID)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {

                using (SqlCommand command = CreateCommand(conn, "UnlockQuote", CommandType.StoredProcedure, trans))
                {
                    command.Parameters.Add("@QuoteID", SqlDbType.UniqueIdentifier).Value = quoteID;
                    command.Parameters.Add("@UserID", SqlDbType.UniqueIdentifier).Value = userID;
                    command.ExecuteNonQuery();
                }
            });
        }

        /// <summary>
        /// Removes the lock whatever user holds it, then records a lock-history entry.
        /// </summary>
        public override void ForceUnlockQuote(Guid quoteID, bool evenRemoveServerLocks)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                using (SqlCommand command = CreateCommand(conn, "ForceUnlockQuote", CommandType.StoredProcedure, trans))
                {
                    command.Parameters.Add("@QuoteID", SqlDbType.UniqueIdentifier).Value = quoteID;
                    // The procedure expects the inverse flag: evenRemoveServerLocks true sends
                    // KeepServerLocks 0.
                    command.Parameters.Add("@KeepServerLocks", SqlDbType.Bit).Value = !evenRemoveServerLocks;
                    command.ExecuteNonQuery();
                }
            });
            // The history entry is written only after ExecuteWithRetry has returned, using this
            // instance's UserID and MachineID rather than the previous holder.
            _historyService.CreateLockQuoteHistory(true, quoteID, UserID, MachineID, DateTime.MinValue, "Source not set");
        }

        /// <summary>
        /// Reads all three lock columns of a quote; returns true when the row exists, with NULL
        /// columns left as null in the outputs.
        /// </summary>
        public bool GetLockInfoForQuote(Guid quoteID, out Guid? locked, out DateTime? lockTime, out int? serverProcessingLockID)
        {
            Guid? lockedtemp;
            DateTime? lockTimetemp;
            int? serverProcessingLockIDtemp;
            lockedtemp = null;
            lockTimetemp = null;
            serverProcessingLockIDtemp = null;
            bool returnValue = m_oRetry.ExecuteWithRetry<bool>((conn) =>
            {
                bool bFill = false;

                // Reset inside the lambda so each run of it starts from null rather than from a
                // previous run's values.
                lockedtemp = null;
                lockTimetemp = null;
                serverProcessingLockIDtemp = null;

                using (SqlCommand command = new SqlCommand("SELECT Locked, LockedTime, ServerProcessingLockID FROM Quotes WHERE QuoteID = @QuoteID", conn))
                {

                    command.CommandType = CommandType.Text;
                    // A fixed 600-second timeout is used here instead of CommandTimeOut.
                    command.CommandTimeout = 600;
                    command.Parameters.AddWithValue("@QuoteID", quoteID);

                    using (SqlDataReader dr = command.ExecuteReader())
                    {
                        if (dr.Read())
                        {
                            if (dr["Locked"] != DBNull.Value)
                            {
                                // The value goes through its string form, so any value whose text
                                // parses as a GUID is accepted.
                                lockedtemp = new Guid(dr["Locked"].ToString());
                            }

                            if (dr["LockedTime"] != DBNull.Value)
                            {
                                lockTimetemp = Convert.ToDateTime(dr["LockedTime"]);
                            }

                            if (dr["ServerProcessingLockID"] != DBNull.Value)
                            {
                                serverProcessingLockIDtemp = Convert.ToInt32(dr["ServerProcessingLockID"]);
                            }

                            bFill = true;
                        }
                    }
                }
                return bFill;
            });

            locked = lockedtemp;
            lockTime = lockTimetemp;
            serverProcessingLockID = serverProcessingLockIDtemp;
            return returnValue;
        }
        #endregion QPlus Specific

        #region Quote Disclaimer
        /// <summary>
        /// Disclaimers are not stored by this data access: both getters return an empty string and
        /// both save overloads ignore their input.
        /// </summary>
        public override string GetDisclaimer()
        {
            return "";
        }

        public override string GetQuoteDisclaimer(Guid QuoteID)
        {
            return "";
        }

        public override void SaveDisclaimer(string Disclaimer)
        {
            //Do nothing.
        }
        public override void SaveDisclaimer(string Disclaimer, Guid QuoteID)
        {
            //Do nothing.
        }
        #endregion Quote Disclaimer

        #region User(s)

        /// <summary>
        /// Reads one column of the Users row for the given user name, chosen by name at run time,
        /// and returns it trimmed and upper-cased, or an empty string when there is no row or the
        /// value is NULL.
        /// </summary>
        public override string GetUserTerritory(string UserName, string ColumnNameInUsersTable)
        {
            return m_oRetry.ExecuteWithRetry<string>((conn) =>
            {
                string userTerrotoryID = "";
                // The column name is placed inside square brackets with any "]" doubled, so a name
                // such as a]b becomes [a]]b]; a null name gives empty brackets.
                string cmdtext = "SELECT U.[" + (ColumnNameInUsersTable ?? string.Empty).Replace("]", "]]") + "] FROM Users U WHERE U.UserName = @UserName";

                using (SqlCommand pcommand = new SqlCommand(cmdtext, conn))
                {
                    pcommand.CommandTimeout = CommandTimeOut;
                    pcommand.CommandType = CommandType.Text;
                    // The parameter type comes from DetermineI18NStatus for this connection
                    // string, with a length of 50; a null user name is sent as an empty string.
                    pcommand.Parameters.Add("@UserName", ParadigmPlus.DetermineI18NStatus.GetVarCharType(this.ConnectionString), 50).Value = UserName ?? string.Empty;

                    using (SqlDataReader drs = pcommand.ExecuteReader())
                    {
                        if (drs.Read())
                        {
                            if (!drs.IsDBNull(0))
                                userTerrotoryID = drs.GetString(0);
                        }
                        // Normalises the result, so " north " becomes "NORTH"; GetString requires
                        // the chosen column to hold text.
                        userTerrotoryID = userTerrotoryID.Trim().ToUpper();

                    }
                }
                return userTerrotoryID;
            });
        }
        #endregion
    }
}
