/*
 * Local-database routines for several small areas: dealer vendor process IDs, one-time data
 * conversions recorded in a Conversions table, pruning contacts that have no quotes, one attribute
 * sign-off disclaimer, a three-level training catalogue, per-user message-of-the-day
 * acknowledgements, client warranty info and configurator last-update dates. Most methods open
 * their own connection through GetDBConnection, while overloads that accept a DbConnection let a
 * caller run several steps on one connection. Writes follow a replace pattern: the training tables
 * and the disclaimer are deleted before new data is inserted, and acknowledgements for the given
 * messages are removed before being added again. The dealer vendor, one-argument AddTrainingData,
 * message-of-the-day and warranty methods take m_oLockObject; the rest run without it. Training
 * data is saved and loaded as areas, then groups, then links, with child rows tied to parents by
 * the parent's ID or, when that ID is zero, by its custom ID.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using System.Xml.Serialization;

using System.Windows.Forms;

using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.MessageOfTheDay;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.StockUnitDataAccess;
using System.Diagnostics;

namespace ZALDETIA.LocalDataAccess
{
    /// <summary>
    /// Handles the Local Database Access operations
    /// </summary>
    public partial class clsDataAccess : IDataAccess.IDataAccess
    {
        #region Public Methods

        #region DealerVendorProcesses

        /// <summary>
        /// Removes the DealerVendorProcesses row matching this dealer vendor and the process's Id.
        /// A null process does nothing, and a pair with no matching row deletes nothing without
        /// raising an error.
        /// </summary>
        public void DealerVendorProcessStopped(int dealerVendorID, Process process)
        {
            lock (m_oLockObject)
            {
                if (process != null)
                {
                    using (DbConnection pplusConn = GetDBConnection())
                    {
                        string sql = "DELETE FROM DealerVendorProcesses " +
                            "WHERE DealerVendorID = ? AND ProcessID = ?";

                        using (DbCommand command = DBFactory.GetCommand(m_eCenterpointDBType, sql, pplusConn))
                        {
                            command.CommandType = CommandType.Text;

                            // The SQL uses positional ? placeholders, so parameters bind by the
                            // order they are added: dealerVendorID must go first and process.Id
                            // second, or the WHERE clause would compare each value against the
                            // wrong column.
                            DbParameter param = DBFactory.GetParameter(this.m_eCenterpointDBType);

                            param.DbType = DbType.Int32;
                            param.Value = dealerVendorID;
                            command.Parameters.Add(param);

                            param = DBFactory.GetParameter(this.m_eCenterpointDBType);

                            param.DbType = DbType.Int32;
                            param.Value = process.Id;
                            command.Parameters.Add(param);

                            command.ExecuteNonQuery();
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Returns every ProcessID in DealerVendorProcesses across all dealer vendors, in the order
        /// the database returns them and without removing duplicates; an empty table gives an empty
        /// list, never null.
        /// </summary>
        public List<int> GetAllDealerVendorProcessIDs()
        {
            List<int> processIDs = new List<int>();

            lock (m_oLockObject)
            {
                using (DbConnection pplusConn = GetDBConnection())
                {
                    string sql = "SELECT ProcessID FROM DealerVendorProcesses";

                    using (DbCommand command = DBFactory.GetCommand(m_eCenterpointDBType, sql, pplusConn))
                    {
                        command.CommandType = CommandType.Text;

                        using (DbDataReader dr = command.ExecuteReader())
                        {
                            while (dr.Read())
                            {
                                processIDs.Add(dr.GetInt32(0));
                            }
                        }
                    }
                }
            }

            return processIDs;
        }

        /// <summary>
        /// Clears the whole DealerVendorProcesses table for every dealer vendor, unlike
        /// DealerVendorProcessStopped, which removes one pair.
        /// </summary>
        public void DeleteAllDealerVendorProcesses()
        {
            lock (m_oLockObject)
            {
                using (DbConnection pplusConn = GetDBConnection())
                {
                    string sql = "DELETE FROM DealerVendorProcesses";

                    using (DbCommand command = DBFactory.GetCommand(m_eCenterpointDBType, sql, pplusConn))
                    {
                        command.ExecuteNonQuery();
                    }
                }
            }
        }

        #endregion

        #region Conversion_2_2_0_0

        //This function will insert ContactIDs in Quotes table for Local Center Point
        public void AddContactIDToQuotesTable()
        {
            // The connection is opened outside the try so the finally block can close it through
            // CloseDBConnection whether the conversion runs, is skipped or throws.
            DbConnection pplusConn = GetDBConnection();
            try
            {
                string sql;
                List<Guid> QuoteIDs = new List<Guid>();
                Boolean ClientIDNotFound = false;

                bool RecordExistsInConversionTable = false;
                // The pass runs only when HasConversionRun reports it has not completed;
                // RecordExistsInConversionTable is kept so UpdateConversionStatus later knows
                // whether to update the existing Conversions row or insert a new one.
                if (!HasConversionRun(LocalConversion.ContactID_QuotesTable, out RecordExistsInConversionTable))
                {
                    // All target QuoteIDs are read and the reader is closed before any update, so
                    // the UPDATE commands below run on the same connection with no reader still
                    // open on it.
                    sql = "Select QuoteID from Quotes where ContactID is null";

                    DbCommand QuotesCommand = DBFactory.GetCommand(this.m_eCenterpointDBType, sql, pplusConn);
                    QuotesCommand.CommandType = CommandType.Text;
                    DbDataReader rdrQuotes = QuotesCommand.ExecuteReader();

                    while (rdrQuotes.Read())
                    {
                        QuoteIDs.Add(rdrQuotes.GetGuid(0));
                    }
                    rdrQuotes.Close();

                    foreach (Guid _QuoteID in QuoteIDs)
                    {
                        //Perform Code To Update the ContactID Here
                        clsQuotation Quote = LoadQuote(_QuoteID, false);

                        // Quotes that load but have no client info or an empty ClientID keep a
                        // null ContactID and do not set the flag; only a quote that LoadQuote
                        // returns as null marks the pass as incomplete.
                        if (Quote != null)
                        {
                            if (Quote.clientinfo != null && Quote.clientinfo.ClientID != Guid.Empty)
                            {
                                // The ContactID is copied from the quote's clientinfo.ClientID,
                                // and both GUIDs are written into the SQL text through
                                // SQLHelper.GetGuidSyntax for the configured database type.
                                sql = "Update Quotes Set ContactID = " + SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, Quote.clientinfo.ClientID) +
                                       " Where QuoteID = " + SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, _QuoteID);

                                DbCommand UpdateCommand = DBFactory.GetCommand(this.m_eCenterpointDBType, sql, pplusConn);
                                UpdateCommand.CommandType = CommandType.Text;
                                UpdateCommand.ExecuteNonQuery();
                            }
                        }
                        else
                        {
                            ClientIDNotFound = true;
                        }
                    }
                    // Status 0 leaves the conversion marked as not run, so HasConversionRun
                    // returns false next time and the whole pass repeats for the quotes still
                    // missing a ContactID; status 1 stops future passes.
                    if (ClientIDNotFound)
                    {
                        UpdateConversionStatus(LocalConversion.ContactID_QuotesTable, 0, pplusConn, RecordExistsInConversionTable);
                    }
                    else
                    {
                        UpdateConversionStatus(LocalConversion.ContactID_QuotesTable, 1, pplusConn, RecordExistsInConversionTable);
                    }
                }
            }
            catch
            {
                //============================================================
                //Nothing To Do Here
                //============================================================
            }
            finally
            {
                // An exception anywhere in the try skips UpdateConversionStatus, so the
                // Conversions row keeps its previous value and the pass is tried again on the next
                // call, while updates already executed stay in place.
                CloseDBConnection(pplusConn);
            }
        }
        /// <summary>
        /// Reads the Conversions row whose ID is the enum's integer value. Returns true only when
        /// HasRun is 1; any other value, or no row at all, gives false. The out flag tells the
        /// caller whether a row exists, so a later status write can choose UPDATE over INSERT.
        /// Example: a row with HasRun 0 returns false with RecordExistsInConversionTable set to
        /// true.
        /// </summary>
        public bool HasConversionRun(LocalConversion Conversion, out bool RecordExistsInConversionTable)
        {
            using (DbConnection pplusConn = this.GetDBConnection())
            {
                // SELECT * is used only to reach the HasRun column by name; just the first
                // matching row is read.
                string sql = "Select * from Conversions where ID = " + ((int)Conversion).ToString();

                DbCommand cmd = DBFactory.GetCommand(this.m_eCenterpointDBType, sql, pplusConn);
                cmd.CommandType = CommandType.Text;
                using (DbDataReader rdr = cmd.ExecuteReader())
                {
                    if (rdr.Read())
                    {
                        RecordExistsInConversionTable = true;
                        if (Convert.ToInt32(rdr["HasRun"]) == 1)
                            return true;
                        else
                            return false;
                    }
                    else
                    {
                        RecordExistsInConversionTable = false;
                        return false;
                    }
                }
            }
        }

        /// <summary>
        /// Return the completed status for the given deferredConversion.
        /// If the conversion data is not found, return false.
        /// </summary>
        /// <param name="deferredConversion">Value from the DeferredConversion enumeration.</param>
        /// <returns></returns>
        public bool HasDeferredConversionCompleted(DeferredConversion deferredConversion)
        {
            bool hasCompleted = false;

            // The records come from GetDeferredConversionData; the first one whose ID equals the
            // enum's integer value decides the result, so any later record with the same ID is
            // ignored.
            DeferredConversionData deferredConversionData = GetDeferredConversionData().FirstOrDefault(
                deferredConversionData => 
                    deferredConversionData.ID == (int)deferredConversion
            );

            if (deferredConversionData != null)
            {
                hasCompleted = deferredConversionData.Completed;
            }

            return hasCompleted;
        }

        /// <summary>
        /// Writes HasRun for a conversion on the caller's connection rather than opening its own.
        /// With a row present it issues an UPDATE, otherwise an INSERT of (ID, HasRun). Example: a
        /// first pass that meets a missing quote inserts (ID, 0), and a later successful pass
        /// updates that row to 1.
        /// </summary>
        private void UpdateConversionStatus(LocalConversion Conversion, int HasRun, DbConnection pplusConn, bool RecordExistsInConversionTable)
        {
            string sql = string.Empty;

            if (RecordExistsInConversionTable)
            {
                sql = "Update Conversions Set HasRun = " + HasRun.ToString() + " Where ID = " + ((int)Conversion).ToString();
            }
            else
            {
                sql = "Insert into Conversions (ID, HasRun) Values (" + ((int)Conversion).ToString() + "," + HasRun.ToString() + ")";
            }

            DbCommand cmd = DBFactory.GetCommand(this.m_eCenterpointDBType, sql, pplusConn);
            cmd.CommandType = CommandType.Text;
            cmd.ExecuteNonQuery();
        }

        #endregion

        #region Delete Client With No Quotes

        /// <summary>
        /// Finds every Contacts row whose ClientID is not the ContactID of any Quotes row and
        /// passes all of them to DeleteClient in one call. The return value counts the IDs found
        /// and handed over, not a count reported back by the delete; with no such contacts
        /// DeleteClient receives an empty list and 0 is returned.
        /// </summary>
        public int DeleteContactsWithNoLocalQuotes()
        {
            int result = 0;

            //start with a list of all clients that have no local quotes, then call delete
            using (DbConnection pplusConn = GetDBConnection())
            {
                List<Guid> deleteCustomerList = new List<Guid>();
                string sql = "SELECT Contacts.ClientID FROM Contacts " +
                             "WHERE NOT EXISTS " +
                             "(SELECT 1 FROM Quotes WHERE Quotes.ContactID = Contacts.ClientID)" ;
                DbCommand command = DBFactory.GetCommand(this.m_eCenterpointDBType, sql, pplusConn);
                command.CommandType = CommandType.Text;
                using (DbDataReader rdr = command.ExecuteReader())
                {
                    while (rdr.Read())
                    {
                        // The value goes through ToString and the Guid constructor, so this works
                        // whether the provider returns the column as a Guid or as its string form.
                        deleteCustomerList.Add(new Guid(rdr["ClientID"].ToString()));
                        result++;
                    }
                }

                // The reader has been disposed by this point, so nothing is still reading Contacts
                // on this connection when DeleteClient starts.
                DeleteClient(deleteCustomerList, false, "");
            }

            //return count deleted
            return result;
        }

        #endregion

        #region Attribute Sign Off Disclaimer

        /// <summary>
        /// Return the attribute sign off disclaimer value in the database.
        /// Return an empty string if it does not exist.
        /// </summary>
        /// <returns></returns>
        public string GetAttributeSignOffDisclaimer()
        {
            var disclaimer = string.Empty;

            using (var connection = GetDBConnection())
            {
                var sql = "SELECT Disclaimer FROM AttributeSignOffDisclaimer";

                using (var command = DBFactory.GetCommand(this.m_eCenterpointDBType, sql, connection))
                using (var dataReader = command.ExecuteReader())
                {
                    // Only the first row is read; with no row or a NULL Disclaimer the empty
                    // string stays as the result.
                    if (dataReader.Read() && !dataReader.IsDBNull(0))
                    {
                        disclaimer = dataReader.GetString(0);
                    }
                }
            }

            return disclaimer;
        }

        /// <summary>
        /// Save the attribute sign off disclaimer to the database.
        /// </summary>
        /// <param name="signOffDisclaimer"></param>
        public void SaveAttributeSignOffDisclaimer(string signOffDisclaimer)
        {
            // Wraps the two-argument overload in a connection it opens and disposes, and discards
            // that overload's boolean result.
            using (var connection = GetDBConnection())
            {
                SaveAttributeSignOffDisclaimer(signOffDisclaimer, connection);
            }
        }

        /// <summary>
        /// Save the attribute sign off disclaimer to the database.
        /// Delete the disclaimer from the database if the given
        /// parameter is empty.
        /// </summary>
        /// <param name="signOffDisclaimer"></param>
        public bool SaveAttributeSignOffDisclaimer(string signOffDisclaimer, DbConnection connection)
        {
            // Whatever rows existed are removed first, so after this call the table holds only the
            // row inserted below, if any; a null or empty argument leaves the table empty and
            // GetAttributeSignOffDisclaimer then returns an empty string.
            DeleteAttributeSignOffDisclaimer(connection);

            if (!string.IsNullOrEmpty(signOffDisclaimer))
            {
                var sql = "INSERT INTO AttributeSignOffDisclaimer (Disclaimer) " +
                          "VALUES (@Disclaimer)";

                using (var command = DBFactory.GetCommand(this.m_eCenterpointDBType, sql, connection))
                {
                    // The value is passed as a named parameter rather than built into the SQL
                    // text, so quotes or other special characters in the disclaimer are stored as
                    // given.
                    command.Parameters.Add(DBFactory.GetParameter(this.m_eCenterpointDBType, 
                                                                  "@Disclaimer", 
                                                                  signOffDisclaimer));
                    command.ExecuteNonQuery();
                }
            }

            // The result is true whenever the method returns; a failed delete or insert surfaces
            // as an exception instead of a false value.
            return true;
        }

        /// <summary>
        /// Delete the record in the database that holds the attribute
        /// sign off disclaimer value.
        /// </summary>
        /// <param name="connection"></param>
        private void DeleteAttributeSignOffDisclaimer(DbConnection connection)
        {
            // Removes every row in the table, not a single record.
            var sql = "DELETE FROM AttributeSignOffDisclaimer";
            using (var command = DBFactory.GetCommand(this.m_eCenterpointDBType, sql, connection))
            {
                command.ExecuteNonQuery();
            }            
        }

        #endregion

        #region Training

        /// <summary>
        /// Takes m_oLockObject and opens a connection, then defers to the overload; the connection
        /// is disposed when the save finishes or throws.
        /// </summary>
        public bool AddTrainingData(TrainingAreaList TrainingAreas)
        {
            lock (m_oLockObject)
            {
                bool result = false;

                using (DbConnection pplusConn = this.GetDBConnection())
                {
                    result = AddTrainingData(TrainingAreas, pplusConn);
                }

                return result;
            }
        }

        /// <summary>
        /// Overload that specifies the output connection
        /// </summary>
        /// <param name="TrainingAreas"></param>
        /// <param name="Connection"></param>
        /// <returns></returns>
        public bool AddTrainingData(TrainingAreaList TrainingAreas, DbConnection Connection)
        {
            // Replace-all behaviour: all three training tables are emptied, then the whole list is
            // written, so anything not in TrainingAreas is gone after the call.
            DeleteTrainingData(Connection);
            return UpdateTrainingAreas(TrainingAreas, Connection);
        }

        /// <summary>
        /// Inserts one TrainingAreas row per area through a DataAdapter. Each area's groups, and
        /// the links beneath them, are written by UpdateTrainingGroups inside the loop, so child
        /// rows reach the database before this method's final Update sends the area rows.
        /// </summary>
        private bool UpdateTrainingAreas(TrainingAreaList TrainingAreas, DbConnection Connection)
        {
            // WHERE 1=0 returns no rows, so Fill brings in only the table's columns; every row
            // placed in the DataSet is then new and Update sends it as an insert.
            string sql = "SELECT * FROM TrainingAreas WHERE 1=0";
            DbCommand command = DBFactory.GetCommand(this.m_eCenterpointDBType, sql, Connection);
            command.CommandType = CommandType.Text;

            using (DbDataAdapter dadap = DBFactory.GetDataAdapter(this.m_eCenterpointDBType, command))
            {
                DataSet ds = new DataSet();
                DBFactory.BuildCommand(this.m_eCenterpointDBType, dadap);
                // AddWithKey makes Fill load primary-key information along with the columns.
                dadap.MissingSchemaAction = MissingSchemaAction.AddWithKey;

                dadap.Fill(ds, "TrainingAreas");

                foreach (TrainingArea Area in TrainingAreas)
                {
                    DataRow dr = ds.Tables[0].NewRow();

                    // Zero or negative IDs are treated as absent and left unset, so the column
                    // keeps the new row's default (DBNull unless the schema supplies one). The
                    // same holds for CustomAreaID, and empty strings, null sort orders and
                    // TrainingStatus.Unknown are skipped in the same way.
                    if (Area.AreaID > 0)
                        dr["AreaID"] = Area.AreaID;

                    if (Area.CustomAreaID > 0)
                        dr["CustomAreaID"] = Area.CustomAreaID;

                    if (!String.IsNullOrEmpty(Area.Name))
                        dr["Name"] = Area.Name;

                    if (!String.IsNullOrEmpty(Area.Code))
                        dr["Code"] = Area.Code;

                    if (Area.SortOrder.HasValue)
                        dr["SortOrder"] = Convert.ToInt32(Area.SortOrder.Value);

                    // Status is stored as the enum's integer value.
                    if (Area.Status != TrainingStatus.Unknown)
                        dr["Status"] = Convert.ToInt32(Area.Status);

                    // Groups are written with this area's AreaID and CustomAreaID, which is how
                    // LoadTrainingGroups later finds them.
                    UpdateTrainingGroups(Area, Area.Groups, Connection);

                    ds.Tables[0].Rows.Add(dr);
                }

                // Sends all area rows in one Update, after every area's groups and links have
                // already been inserted.
                dadap.Update(ds, "TrainingAreas");
            }

            return true;
        }

        /// <summary>
        /// Returns true immediately for a null group list. Otherwise inserts one TrainingGroups row
        /// per group, copying the parent's AreaID and CustomAreaID, each only when above zero, into
        /// every row. Example: an area with AreaID 0 and CustomAreaID 7 produces groups with a NULL
        /// AreaID and CustomAreaID 7, which matches the custom-area query in LoadTrainingGroups.
        /// </summary>
        private bool UpdateTrainingGroups(TrainingArea TrainingArea, TrainingGroupList TrainingGroups, DbConnection Connection)
        {
            if (TrainingGroups == null)
                return true;

            string sql = "SELECT * FROM TrainingGroups WHERE 1=0";
            DbCommand command = DBFactory.GetCommand(this.m_eCenterpointDBType, sql, Connection);
            command.CommandType = CommandType.Text;

            using (DbDataAdapter dadap = DBFactory.GetDataAdapter(this.m_eCenterpointDBType, command))
            {
                DataSet ds = new DataSet();
                DBFactory.BuildCommand(this.m_eCenterpointDBType, dadap);
                dadap.MissingSchemaAction = MissingSchemaAction.AddWithKey;

                dadap.Fill(ds, "TrainingGroups");

                foreach (TrainingGroup Group in TrainingGroups)
                {
                    DataRow dr = ds.Tables[0].NewRow();

                    if (TrainingArea.AreaID > 0)
                        dr["AreaID"] = TrainingArea.AreaID;

                    if (TrainingArea.CustomAreaID > 0)
                        dr["CustomAreaID"] = TrainingArea.CustomAreaID;

                    if (Group.GroupID > 0)
                        dr["GroupID"] = Group.GroupID;

                    if (Group.CustomGroupID > 0)
                        dr["CustomGroupID"] = Group.CustomGroupID;

                    if (!String.IsNullOrEmpty(Group.Name))
                        dr["Name"] = Group.Name;

                    // Convert.ToInt32 receives the nullable itself; since HasValue was checked, it
                    // boxes to the underlying value and converts that.
                    if (Group.SortOrder.HasValue)
                        dr["SortOrder"] = Convert.ToInt32(Group.SortOrder);

                    if (Group.Status != TrainingStatus.Unknown)
                        dr["Status"] = Convert.ToInt32(Group.Status);

                    // Links for this group are inserted before the group row itself is added and
                    // sent.
                    UpdateTrainingLinks(Group, Group.Links, Connection);

                    ds.Tables[0].Rows.Add(dr);
                }

                dadap.Update(ds, "TrainingGroups");
            }

            return true;
        }

        /// <summary>
        /// Returns true immediately for a null link list; otherwise inserts one TrainingLinks row
        /// per link, carrying the parent group's GroupID and CustomGroupID when each is above zero,
        /// so LoadTrainingLinks can match them by the same rule.
        /// </summary>
        private bool UpdateTrainingLinks(TrainingGroup TrainingGroup, TrainingLinkList TrainingLinks, DbConnection Connection)
        {
            if (TrainingLinks == null)
                return true;

            string sql = "SELECT * FROM TrainingLinks WHERE 1=0";
            DbCommand command = DBFactory.GetCommand(this.m_eCenterpointDBType, sql, Connection);
            command.CommandType = CommandType.Text;

            using (DbDataAdapter dadap = DBFactory.GetDataAdapter(this.m_eCenterpointDBType, command))
            {
                DataSet ds = new DataSet();
                DBFactory.BuildCommand(this.m_eCenterpointDBType, dadap);
                dadap.MissingSchemaAction = MissingSchemaAction.AddWithKey;

                dadap.Fill(ds, "TrainingLinks");

                foreach (TrainingLink Link in TrainingLinks)
                {
                    DataRow dr = ds.Tables[0].NewRow();

                    if (TrainingGroup.GroupID > 0)
                        dr["GroupID"] = TrainingGroup.GroupID;

                    if (TrainingGroup.CustomGroupID > 0)
                        dr["CustomGroupID"] = TrainingGroup.CustomGroupID;

                    if (Link.LinkID > 0)
                        dr["LinkID"] = Link.LinkID;

                    if (Link.CustomLinkID > 0)
                        dr["CustomLinkID"] = Link.CustomLinkID;

                    if (!String.IsNullOrEmpty(Link.Name))
                        dr["Name"] = Link.Name;

                    if (!String.IsNullOrEmpty(Link.Link))
                        dr["Link"] = Link.Link;

                    if (Link.SortOrder.HasValue)
                        dr["SortOrder"] = Convert.ToInt32(Link.SortOrder);

                    if (Link.Status != TrainingStatus.Unknown)
                        dr["Status"] = Convert.ToInt32(Link.Status);

                    ds.Tables[0].Rows.Add(dr);
                }

                dadap.Update(ds, "TrainingLinks");
            }

            return true;
        }

        /// <summary>
        /// Empties TrainingAreas, TrainingGroups and TrainingLinks in that order on the caller's
        /// connection, removing every row in each table.
        /// </summary>
        private void DeleteTrainingData(DbConnection pplusConn)
        {
            string sql = "DELETE FROM TrainingAreas";

            DbCommand command = DBFactory.GetCommand(this.m_eCenterpointDBType, sql, pplusConn);
            command.ExecuteNonQuery();

            sql = "DELETE FROM TrainingGroups";
            command = DBFactory.GetCommand(this.m_eCenterpointDBType, sql, pplusConn);
            command.ExecuteNonQuery();

            sql = "DELETE FROM TrainingLinks";
            command = DBFactory.GetCommand(this.m_eCenterpointDBType, sql, pplusConn);
            command.ExecuteNonQuery();
        }

        /// <summary>
        /// Rebuilds the full tree: areas are read in SortOrder then Name order and, for each one,
        /// its groups and their links are loaded on the same connection. Returns an empty list when
        /// TrainingAreas has no rows.
        /// </summary>
        public TrainingAreaList LoadTrainingAreas()
        {
            TrainingAreaList Areas = new TrainingAreaList();

            using (DbConnection pplusConn = this.GetDBConnection())
            {
                string sql = "SELECT * FROM TrainingAreas ORDER BY SortOrder, Name";

                using (DbCommand command = DBFactory.GetCommand(this.m_eCenterpointDBType, sql, pplusConn))
                {
                    command.CommandType = CommandType.Text;

                    using (DbDataReader dr = command.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            TrainingArea Area = new TrainingArea();

                            // SetStandardData fills the area from the current row; CustomAreaID is
                            // read separately and keeps its default when the column is NULL.
                            Area.SetStandardData(dr);

                            if (dr["CustomAreaID"] != DBNull.Value)
                                Area.CustomAreaID = Convert.ToInt32(dr["CustomAreaID"]);

                            // This nested query runs while the area reader is still open on
                            // pplusConn, so the provider must allow more than one open reader per
                            // connection.
                            Area.Groups = LoadTrainingGroups(Area, pplusConn);

                            Areas.Add(Area);
                        }
                    }
                }
            }

            return Areas;
        }

        /// <summary>
        /// Selects groups by the area's AreaID when it is above zero, otherwise by AreaID IS NULL
        /// plus CustomAreaID. Example: AreaID 3 gives "WHERE AreaID = 3"; AreaID 0 with
        /// CustomAreaID 7 gives "WHERE AreaID IS NULL AND CustomAreaID = 7". Results are ordered by
        /// SortOrder, then Name.
        /// </summary>
        private TrainingGroupList LoadTrainingGroups(TrainingArea Area, DbConnection Connection)
        {
            TrainingGroupList Groups = new TrainingGroupList();

            using (DbCommand command = DBFactory.GetCommand(this.m_eCenterpointDBType))
            {
                string sql = "SELECT * FROM TrainingGroups";

                if (Area.AreaID > 0)
                    sql += " WHERE AreaID = " + Area.AreaID.ToString();
                else
                    sql += " WHERE AreaID IS NULL AND CustomAreaID = " + Area.CustomAreaID.ToString();

                sql += " ORDER BY SortOrder, Name";

                command.CommandText = sql;
                // The command is created without text or connection, so both are set here before
                // it executes.
                command.Connection = Connection;
                command.CommandType = CommandType.Text;

                using (DbDataReader dr = command.ExecuteReader())
                {
                    while (dr.Read())
                    {
                        TrainingGroup Group = new TrainingGroup();

                        Group.SetStandardData(dr);

                        if (dr["CustomGroupID"] != DBNull.Value)
                            Group.CustomGroupID = Convert.ToInt32(dr["CustomGroupID"]);

                        // Links are loaded per group while this reader is still open, adding a
                        // third level of nested readers on the one connection.
                        Group.Links = LoadTrainingLinks(Group, Connection);

                        Groups.Add(Group);
                    }
                }
            }

            return Groups;
        }

        /// <summary>
        /// Applies the same rule one level down: GroupID when above zero, otherwise GroupID IS NULL
        /// with the group's CustomGroupID. Example: GroupID 0 and CustomGroupID 12 gives "WHERE
        /// GroupID IS NULL AND CustomGroupID = 12".
        /// </summary>
        private TrainingLinkList LoadTrainingLinks(TrainingGroup Group, DbConnection Connection)
        {
            TrainingLinkList Links = new TrainingLinkList();

            using (DbCommand command = DBFactory.GetCommand(this.m_eCenterpointDBType))
            {
                string sql = "SELECT * FROM TrainingLinks";

                if (Group.GroupID > 0)
                    sql += " WHERE GroupID = " + Group.GroupID.ToString();
                else
                    sql += " WHERE GroupID IS NULL AND CustomGroupID = " + Group.CustomGroupID.ToString();

                sql += " ORDER BY SortOrder, Name";

                command.CommandText = sql;
                command.Connection = Connection;
                command.CommandType = CommandType.Text;

                using (DbDataReader dr = command.ExecuteReader())
                {
                    while (dr.Read())
                    {
                        TrainingLink Link = new TrainingLink();

                        Link.SetStandardData(dr);

                        if (dr["CustomLinkID"] != DBNull.Value)
                            Link.CustomLinkID = Convert.ToInt32(dr["CustomLinkID"]);

                        Links.Add(Link);
                    }
                }
            }

            return Links;
        }

        #endregion

        #region Message of the day data

        /// <summary>
        /// Returns the IDs of messages the user has acknowledged; Guid.Empty skips the query and
        /// yields an empty list. NULL MOTDID values are skipped and repeated IDs are added once, so
        /// the result has no duplicates.
        /// </summary>
        public List<Guid> GetAcknowledgedMOTDIDs(Guid userID)
        {
            lock (m_oLockObject)
            {
                List<Guid> motdIDs = new List<Guid>();

                if (userID != Guid.Empty)
                {
                    string sql = "SELECT MOTDID FROM UserToAcknowledgedMOTD " +
                                 "WHERE UserID = " + SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, userID);

                    using (DbConnection pplusConn = this.GetDBConnection())
                    {
                        using (DbCommand command = DBFactory.GetCommand(this.m_eCenterpointDBType, sql, pplusConn))
                        {
                            using (DbDataReader dr = command.ExecuteReader())
                            {
                                while (dr.Read())
                                {
                                    if (dr[0] != DBNull.Value)
                                    {
                                        Guid id = dr.GetGuid(0);

                                        if (!motdIDs.Contains(id))
                                            motdIDs.Add(id);
                                    }
                                }
                            }
                        }
                    }
                }

                return motdIDs;
            }
        }

        /// <summary>
        /// Deletes acknowledgement rows for the given messages in one statement; nothing runs for
        /// an empty list, which also avoids an empty IN list. With Guid.Empty as the user the
        /// UserID filter is left out, and the listed messages are removed for every user.
        /// </summary>
        public void RemoveUserToAcknowledgedMOTDIDs(Guid userID, clsMessageOfTheDayList MOTDs)
        {
            lock (m_oLockObject)
            {
                if (MOTDs.Count > 0)
                {
                    // Example: user U with messages A and B builds "DELETE FROM
                    // UserToAcknowledgedMOTD WHERE UserID = U AND  MOTDID IN (A, B)", each GUID
                    // written by SQLHelper.GetGuidSyntax.
                    StringBuilder sql = new StringBuilder("DELETE FROM UserToAcknowledgedMOTD WHERE ");

                    if (userID != Guid.Empty)
                        sql.Append("UserID = " + SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, userID) + " AND ");

                    sql.Append(" MOTDID IN (");

                    // The first flag keeps a comma from being written before the first ID.
                    bool first = true;
                    foreach (clsMessageOfTheDay motd in MOTDs)
                    {
                        if (!first)
                            sql.Append(", ");
                        else
                            first = false;

                        sql.Append(SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, motd.ID));
                    }

                    sql.Append(")");

                    using (DbConnection pplusConn = this.GetDBConnection())
                    {
                        using (DbCommand command = DBFactory.GetCommand(this.m_eCenterpointDBType, sql.ToString(), pplusConn))
                        {
                            command.ExecuteNonQuery();
                        }
                    }                    
                }
            }
        }

        /// <summary>
        /// Records that the user acknowledged each given message and does nothing for Guid.Empty or
        /// an empty list. It holds m_oLockObject while calling RemoveUserToAcknowledgedMOTDIDs,
        /// which takes the same lock; C# locks are re-entrant on one thread, so this does not
        /// block.
        /// </summary>
        public void AddUserToAcknowledgedMOTDIDs(Guid userID, clsMessageOfTheDayList MOTDs)
        {
            lock (m_oLockObject)
            {
                if (userID != Guid.Empty && MOTDs.Count > 0)
                {
                    //delete any specified MOTDs from the table so we don't end up with duplicates
                    RemoveUserToAcknowledgedMOTDIDs(userID, MOTDs);

                    // As in the training writes, WHERE 1 = 0 returns only the schema, so each row
                    // added below is new and Update inserts it.
                    string sql = "SELECT UserID, MOTDID FROM UserToAcknowledgedMOTD WHERE 1 = 0";

                    using (DbConnection pplusConn = this.GetDBConnection())
                    {
                        using (DbCommand command = DBFactory.GetCommand(this.m_eCenterpointDBType, sql, pplusConn))
                        {
                            using (DbDataAdapter adapter = DBFactory.GetDataAdapter(this.m_eCenterpointDBType, command))
                            {
                                command.CommandType = CommandType.Text;

                                DBFactory.BuildCommand(this.m_eCenterpointDBType, adapter);
                                adapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;

                                using (DataSet ds = new DataSet())
                                {
                                    adapter.Fill(ds, "UserToAcknowledgedMOTD");

                                    // iOldCount is 0 here because Fill brought back no rows, so
                                    // the comparison below passes once any message row has been
                                    // added.
                                    int iOldCount = ds.Tables[0].Rows.Count;

                                    foreach (clsMessageOfTheDay motd in MOTDs)
                                    {
                                        DataRow dr = ds.Tables[0].NewRow();

                                        dr["MOTDID"] = motd.ID;
                                        // DataRow lookup by column name falls back to a
                                        // case-insensitive match, so "userID" reaches the UserID
                                        // column selected above.
                                        dr["userID"] = userID;

                                        ds.Tables[0].Rows.Add(dr);
                                    }

                                    if (ds.Tables[0].Rows.Count > iOldCount)
                                        adapter.Update(ds, "UserToAcknowledgedMOTD");
                                }
                            }
                        }
                    }                    
                }
            }
        }
        #endregion

        #region Installed Clients

        /// <summary>
        /// Reads one client's FulfillmentType and EligibleForExtendedWarranty. Without a matching
        /// row, or where a column is NULL, the outputs keep their defaults of -1 and false.
        /// </summary>
        public void GetClientInstallWarrantyInfo(Guid clientID, out int fulfillmentType, out bool isEligibleForWarranty)
        {
            lock (m_oLockObject)
            {
                fulfillmentType = -1;
                isEligibleForWarranty = false;

                string sql = "SELECT FulfillmentType, EligibleForExtendedWarranty FROM Clients WHERE ClientID = @ClientID";

                using (DbConnection pplusConn = this.GetDBConnection())
                {
                    using (DbCommand command = DBFactory.GetCommand(this.m_eCenterpointDBType, sql, pplusConn))
                    {
                        DbParameter param = DBFactory.GetParameter(this.m_eCenterpointDBType, "ClientID");
                        param.DbType = DbType.Guid;
                        param.Value = clientID;
                        command.Parameters.Add(param);

                        using (DbDataReader dr = command.ExecuteReader())
                        {
                            if (dr.Read())
                            {
                                if (!dr.IsDBNull(0))
                                    fulfillmentType = dr.GetInt32(0);

                                if (!dr.IsDBNull(1))
                                    isEligibleForWarranty = Convert.ToBoolean(dr.GetInt16(1));
                            }
                        }
                    }
                }                
            }
        }

        #endregion

        #region Quote Data

        /// <summary>
        /// Returns the QuoteID of the first Quotes row whose Field1 equals the given value, or
        /// Guid.Empty when none matches. A null argument is searched as the empty string, so it can
        /// match rows whose Field1 is empty but not rows where it is NULL.
        /// </summary>
        public Guid GetQuoteIDFromQuotesField1Value(string Field1Value)
        {
            Guid quoteId = Guid.Empty;

            using (DbConnection pplusConn = this.GetDBConnection())
            {
                string sql = "SELECT Quotes.QuoteID FROM Quotes WHERE Field1 = @Field1";

                using (DbCommand command = DBFactory.GetCommand(this.m_eCenterpointDBType, sql, pplusConn))
                {
                    command.Parameters.Add(DBFactory.GetParameter(this.m_eCenterpointDBType,
                                                                  "@Field1",
                                                                  Field1Value ?? string.Empty));

                    using (DbDataReader dr = command.ExecuteReader())
                    {
                        // Only the first row is used when several quotes share the same Field1
                        // value.
                        if (dr.Read() && !dr.IsDBNull(0))
                        {
                            quoteId = dr.GetGuid(0);
                        }
                    }
                }
            }

            return quoteId;
        }

        #endregion

        #region Attribute Sync Data

        /// <summary>
        /// Builds a map with at most one entry: the Vertex configurator's ID mapped to
        /// PrefLastUpdated when the flag is true, otherwise to GCLastUpdated. No matching
        /// Configurators row gives an empty dictionary.
        /// </summary>
        public Dictionary<Guid, DateTime> GetPrefsGlobalChangesLastUpdateDate(bool getPrefsLastUpdateDate)
        {
            var configIdToDates = new Dictionary<Guid, DateTime>();

            using (DbConnection pplusConn = this.GetDBConnection())
            {
                string sqlSelect;

                if (getPrefsLastUpdateDate)
                {
                    sqlSelect = "SELECT ConfiguratorID, PrefLastUpdated FROM Configurators " +
                                "WHERE ConfiguratorID = @ConfigID";
                }
                else
                {
                    sqlSelect = "SELECT ConfiguratorID, GCLastUpdated FROM Configurators " +
                                "WHERE ConfiguratorID = @ConfigID";
                }

                using (DbCommand command = DBFactory.GetCommand(this.m_eCenterpointDBType, sqlSelect, pplusConn))
                {
                    // The configurator ID comes from GetConfiguratorID for
                    // ConfiguratorTypes.Vertex, so only that configurator's dates are returned.
                    command.Parameters.Add(
                        DBFactory.GetParameter(this.m_eCenterpointDBType,
                            "@ConfigID",
                            GetConfiguratorID(ConfiguratorTypes.Vertex)));

                    using (DbDataReader dr = command.ExecuteReader())
                    {
                        if (dr.Read())
                        {
                            // Example: a row whose GCLastUpdated is NULL, read with the flag
                            // false, yields one entry mapping the configurator ID to
                            // DateTime.MinValue.
                            if (dr[1] != DBNull.Value)
                            {
                                configIdToDates.Add(dr.GetGuid(0), dr.GetDateTime(1));
                            }
                            else
                            {
                                configIdToDates.Add(dr.GetGuid(0), DateTime.MinValue);
                            }
                        }
                    }
                }
            }

            return configIdToDates;
        }

        #endregion

        #endregion
    }
}
