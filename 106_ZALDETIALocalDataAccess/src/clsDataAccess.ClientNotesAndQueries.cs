/*
 * Reads and writes client data in a local database: fax numbers for printing, client notes and
 * note types, responsibility codes, a quote-equality check, database version numbers and free-form
 * queries. Most methods build SQL text in which GUIDs are formatted by SQLHelper.GetGuidSyntax for
 * m_eCenterpointDBType, run it through DBFactory on a connection from GetDBConnection, and release
 * it with CloseDBConnection. The Add wrappers without a connection argument take m_oLockObject,
 * open a connection, call the overload that takes one, and close it. Those overloads neither lock
 * nor close, so a caller can run several of them on one shared connection. Each Add first deletes
 * the existing rows and then inserts through a DataAdapter whose commands come from
 * DBFactory.BuildCommand.
 */
using System;
using System.Data;
using ZALDETIA.CommonLibrary;
using ZALDETIA.IDataAccess;
using System.Data.OleDb;
using ZALDETIA.ApplicationConfiguration;
using System.Data.Common;
using System.Data.SqlServerCe;

namespace ZALDETIA.LocalDataAccess
{
    public partial class clsDataAccess : ZALDETIA.IDataAccess.IDataAccess
    {
        #region IDataAccess Members

        #region Client Fax Numbers for Printing

        /// <summary>
        /// Builds the fax list in three passes on one connection, in this order: contacts linked to
        /// the client, contacts linked to the ship-to address, then the address's own Fax column.
        /// Contacts with an empty fax are skipped. A contact's DefaultFax comes from
        /// SendOrderAckToThisFax. Example: two unflagged contacts, option UseShipTo and an address
        /// fax give three entries, and only the last is marked default.
        /// </summary>
        public FaxNumberForFaxFormList GetClientFaxNumbers(Guid gClientID, Guid gClientShipAddressID, EmailAddressOptions DefaultFaxNumberOption)
        {
            // The lock covers opening, all three queries and closing, so concurrent calls on this
            // object run one after another.
            lock (m_oLockObject)
            {
                DbDataReader rdr;
                DbConnection conn;
                string SqlQuery;
                FaxNumberForFaxFormList faxByRoleList = new FaxNumberForFaxFormList();
                conn = GetDBConnection();

                // First see if the client has contact records...
                SqlQuery = "SELECT ClientContacts.* FROM ClientContacts ";
                SqlQuery += "INNER JOIN ClientsToClientContacts ON ClientsToClientContacts.ClientContactID = ClientContacts.ClientContactID ";
                SqlQuery += "WHERE ClientsToClientContacts.ClientID = " +
                    ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, gClientID);
                DbCommand command = DBFactory.GetCommand(m_eCenterpointDBType, SqlQuery, conn);
                command.CommandType = CommandType.Text;
                rdr = command.ExecuteReader();

                FaxNumberForFaxForm faxByRole;
                // Set by a flagged contact in either contact pass; it decides whether the
                // address's own fax may become the default.
                bool bDefaultFaxFoundInContactList = false;
                while (rdr.Read())//client rec
                {
                    if (!String.IsNullOrEmpty((string)rdr["FaxNumber"]))
                    {
                        faxByRole = new FaxNumberForFaxForm();
                        faxByRole.FaxNumber = (string)rdr["FaxNumber"];
                        faxByRole.Name = (string)rdr["Name"];
                        faxByRole.Role = (string)rdr["Role"];
                        faxByRole.Type = FaxNumberForFaxFormType.Client;
                        faxByRole.DefaultFax = Convert.ToBoolean(rdr["SendOrderAckToThisFax"]);
                        if (faxByRole.DefaultFax) bDefaultFaxFoundInContactList = true;
                        faxByRoleList.Add(faxByRole);
                    }

                }

                // The reader is closed before the next command reuses the same connection.
                rdr.Close();

                // Then see if the client ship to address has contact records...
                if (!gClientShipAddressID.Equals(Guid.Empty))
                {
                    SqlQuery = "SELECT ClientContacts.* FROM ClientContacts ";
                    SqlQuery += "INNER JOIN ClientShippingAddressesToClientContacts ON ClientShippingAddressesToClientContacts.ClientContactID = ClientContacts.ClientContactID ";
                    SqlQuery += "WHERE ClientShippingAddressesToClientContacts.ClientShippingAddressID = " +
                        ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, gClientShipAddressID);
                    DbCommand command2 = DBFactory.GetCommand(m_eCenterpointDBType, SqlQuery, conn);
                    command2.CommandType = CommandType.Text;
                    rdr = command2.ExecuteReader();
                    while (rdr.Read())//clientshipaddress rec
                    {
                        if (!String.IsNullOrEmpty((string)rdr["FaxNumber"]))
                        {
                            faxByRole = new FaxNumberForFaxForm();
                            faxByRole.FaxNumber = (string)rdr["FaxNumber"];
                            faxByRole.Name = (string)rdr["Name"];
                            faxByRole.Role = (string)rdr["Role"];
                            // Contacts of the ship-to address get their own type, separate from
                            // the address's own number tagged below.
                            faxByRole.Type = FaxNumberForFaxFormType.ClientShipAddress;
                            faxByRole.DefaultFax = Convert.ToBoolean(rdr["SendOrderAckToThisFax"]);
                            if (faxByRole.DefaultFax) bDefaultFaxFoundInContactList = true;
                            faxByRoleList.Add(faxByRole);
                        }
                    }
                    rdr.Close();
                }

                // Then see if the client and Shipping have numbers...
                if (!gClientShipAddressID.Equals(Guid.Empty))
                {
                    SqlQuery = "SELECT ClientsShipAddresses.Fax FROM ClientsShipAddresses ";
                    SqlQuery += "WHERE ClientsShipAddresses.ID = " +
                        ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, gClientShipAddressID);
                    DbCommand command3 = DBFactory.GetCommand(m_eCenterpointDBType, SqlQuery, conn);
                    command3.CommandType = CommandType.Text;
                    rdr = command3.ExecuteReader();
                    while (rdr.Read())
                    {
                        // Only this column is checked for DBNull before the cast; a NULL or empty
                        // Fax adds no entry.
                        if (rdr["Fax"] != DBNull.Value && !String.IsNullOrEmpty((string)rdr["Fax"]))
                        {
                            faxByRole = new FaxNumberForFaxForm();
                            faxByRole.FaxNumber = (string)rdr["Fax"];
                            faxByRole.Type = FaxNumberForFaxFormType.ClientShippingAddress;
                            // Default only when no contact was flagged and the caller asked for
                            // the ship-to number. With a flagged contact, or with any other
                            // option, the address fax is listed but not marked default.
                            faxByRole.DefaultFax = (!bDefaultFaxFoundInContactList) &&
                               (DefaultFaxNumberOption == EmailAddressOptions.UseShipTo);
                            faxByRoleList.Add(faxByRole);
                        }
                    }
                    rdr.Close();
                }

                CloseDBConnection(conn);
                return faxByRoleList;
            }
        }

        #endregion

        #region Client Notes

        /// <summary>
        /// Replaces stored notes. It first deletes notes for ClientID, or for every client linked
        /// to this.UserID when ClientID is empty. It then upserts each note by its ID and writes
        /// the note text separately. It returns true or throws; it takes no lock and leaves
        /// Connection open for the caller.
        /// </summary>
        public bool AddClientNotes(ClientNoteList alNotes, Guid ClientID, System.Data.Common.DbConnection Connection)
        {
            DeleteClientNotesForUser(ClientID, this.UserID, Connection);
            foreach (ClientNote c in alNotes)
            {
                // ClientNote is not selected, so the adapter's generated commands leave that
                // column alone; the text is written afterwards by UpdateClientNotes.
                string SqlQuery = "Select ID, ClientID, NoteType, EntryDate, ExtraField1 from ClientNotes where ID = " +
                    ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, c.ID);
                DbCommand command = DBFactory.GetCommand(m_eCenterpointDBType, SqlQuery, Connection);
                command.CommandType = CommandType.Text;
                using (DbDataAdapter oDA = DBFactory.GetDataAdapter(m_eCenterpointDBType, command))
                {
                    DataSet ds;
                    DataRow dr;

                    ds = new DataSet();
                    DBFactory.BuildCommand(m_eCenterpointDBType, oDA);
                    // AddWithKey loads key information with the columns, so the filled table
                    // carries the schema the new or updated row needs.
                    oDA.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                    oDA.Fill(ds, "ClientNotes");
                    // No stored row with this ID means a new row to insert; otherwise the existing
                    // row is edited in place and Update turns it into an UPDATE.
                    if (ds.Tables[0].Rows.Count == 0)
                    {
                        dr = ds.Tables[0].NewRow();
                    }
                    else
                    {
                        dr = ds.Tables[0].Rows[0];
                    }
                    dr["ID"] = c.ID;
                    dr["ClientID"] = c.ClientID;
                    dr["NoteType"] = c.NoteType.ID;
                    dr["EntryDate"] = c.EntryDate;
                    dr["ExtraField1"] = c.ExtraField1;
                    // The count is still zero here for a new row because it has not been added
                    // yet, so only a new row is attached; an existing row is already in the table.
                    if (ds.Tables[0].Rows.Count == 0)
                    {
                        ds.Tables[0].Rows.Add(dr);
                    }

                    oDA.Update(ds, "ClientNotes");
                }
                // Runs after the row exists, because UpdateClientNotes only updates by ID and
                // would change nothing for a missing row.
                UpdateClientNotes(c.Note, c.ID, Connection);
            }
            return true;
        }

        public bool AddClientNotes(ClientNoteList alNotes, Guid ClientID)
        {
            lock (m_oLockObject)
            {
                DbConnection conn = GetDBConnection();
                bool bRet = AddClientNotes(alNotes, ClientID, conn);
                CloseDBConnection(conn);
                return bRet;
            }
        }

        /// <summary>
        /// Replaces the whole ClientNoteTypes table. The "1=0" query returns no rows, only the
        /// schema, so the table starts empty and every row added is an insert. An empty list leaves
        /// the table cleared. Returns true or throws.
        /// </summary>
        public bool AddClientNoteTypes(ClientNoteTypeList alTypes, System.Data.Common.DbConnection Connection)
        {
            DeleteClientNoteTypes(Connection);
            string SqlQuery = "Select * from ClientNoteTypes where 1=0";
            DbCommand command = DBFactory.GetCommand(m_eCenterpointDBType, SqlQuery, Connection);
            command.CommandType = CommandType.Text;
            using (DbDataAdapter oDA = DBFactory.GetDataAdapter(m_eCenterpointDBType, command))
            {
                DataSet ds;
                DataRow dr;

                ds = new DataSet();
                DBFactory.BuildCommand(m_eCenterpointDBType, oDA);
                oDA.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                oDA.Fill(ds, "ClientNoteTypes");
                foreach (ClientNoteType c in alTypes)
                {
                    dr = ds.Tables[0].NewRow();
                    dr["ID"] = c.ID;
                    dr["Name"] = c.Name;
                    // The enum is stored as its integer value; GetClientNoteType casts it back
                    // when notes are read.
                    dr["NoteType"] = Convert.ToInt32(c.NoteType);
                    ds.Tables[0].Rows.Add(dr);
                    // Update runs per row. Rows sent by earlier calls are accepted and no longer
                    // pending, so each call inserts just the newest row.
                    oDA.Update(ds, "ClientNoteTypes");
                }
            }
            return true;
        }

        public bool AddClientNoteTypes(ClientNoteTypeList alTypes)
        {
            lock (m_oLockObject)
            {
                DbConnection conn = GetDBConnection();
                bool bRet = AddClientNoteTypes(alTypes, conn);
                CloseDBConnection(conn);
                return bRet;
            }
        }

        /// <summary>
        /// Reads every note of one client. NoteType is resolved through GetClientNoteType, and the
        /// stored note bytes are decompressed with cPassword. A NULL note or ExtraField1 leaves
        /// that property unset.
        /// </summary>
        public ClientNoteList GetClientNotes(Guid ClientID)
        {
            ClientNoteList clientNoteList = new ClientNoteList();
            DbConnection conn = GetDBConnection();
            string SqlQuery = "select ID, ClientNote, NoteType, EntryDate, ExtraField1 from ClientNotes where clientid = " +
                ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ClientID);
            DbCommand command = DBFactory.GetCommand(m_eCenterpointDBType, SqlQuery, conn);
            DbDataReader reader = command.ExecuteReader();
            while (reader.Read())
            {
                ClientNote rec = new ClientNote();
                // Type IDs other than 0 and 1 cause a lookup on a second connection while this
                // reader is still open.
                rec.NoteType = GetClientNoteType((int)reader["NoteType"]);
                rec.EntryDate = (DateTime)reader["EntryDate"];
                rec.ID = (Guid)reader["ID"];
                if (reader["ClientNote"] != DBNull.Value)
                {
                    // Reverses the ZipData compression in UpdateClientNotes; both sides use the
                    // same cPassword.
                    rec.Note = ZALDETIA.CommonLibrary.Zip.UnZipData((byte[])reader["ClientNote"], cPassword);
                }
                if (reader["ExtraField1"] != DBNull.Value)
                    rec.ExtraField1 = (string)reader["ExtraField1"];
                clientNoteList.Add(rec);
            }
            reader.Close();
            CloseDBConnection(conn);
            return clientNoteList;
        }

        /// <summary>
        /// Same as the overload above, but the type filter is the enum's integer value written into
        /// the SQL.
        /// </summary>
        public ClientNoteList GetClientNotes(Guid ClientID, ClientNoteTypes NoteType)
        {
            ClientNoteList clientNoteList = new ClientNoteList();
            DbConnection conn = GetDBConnection();
            string SqlQuery = "SELECT ID, ClientNote, NoteType, EntryDate, ExtraField1 FROM ClientNotes WHERE NoteType = " +
                Convert.ToInt32(NoteType).ToString() + " AND ClientID = " +
                ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ClientID);
            DbCommand command = DBFactory.GetCommand(m_eCenterpointDBType, SqlQuery, conn);
            DbDataReader reader = command.ExecuteReader();
            while (reader.Read())
            {
                ClientNote rec = new ClientNote();
                rec.NoteType = GetClientNoteType((int)reader["NoteType"]);
                rec.EntryDate = (DateTime)reader["EntryDate"];
                rec.ID = (Guid)reader["ID"];
                if (reader["ClientNote"] != DBNull.Value)
                {
                    rec.Note = ZALDETIA.CommonLibrary.Zip.UnZipData((byte[])reader["ClientNote"], cPassword);
                }
                if (reader["ExtraField1"] != DBNull.Value)
                    rec.ExtraField1 = (string)reader["ExtraField1"];
                clientNoteList.Add(rec);
            }
            reader.Close();
            CloseDBConnection(conn);
            return clientNoteList;
        }
        #endregion

        #region Quotation

        /// <summary>
        /// Returns true when a Quotes row has this QuotationID and matches every compared field
        /// exactly, so a difference in any one field gives false. Empty strings, DateTime.MinValue
        /// and Guid.Empty are compared as IS NULL. Text values go in as parameters; IDs, flags and
        /// dates are written into the SQL.
        /// </summary>
        private bool QuoteDataExists(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQD)
        {
            lock (m_oLockObject)
            {
                bool retVal = false;
                string SqlQuery;
                DbConnection conn = GetDBConnection();
                // The command is created with empty text so parameters can be added as the clauses
                // are built; the finished text is assigned just before execution.
                DbCommand command = DBFactory.GetCommand(m_eCenterpointDBType, String.Empty, conn);
                SqlQuery = "Select QuoteID from Quotes where QuoteID = " +
                    ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, oQD.QuotationID);
                // The quote's own user ID wins; when it is empty, the gUserID of this data-access
                // object is used.
                if (!oQD.PIT.gUserID.Equals(Guid.Empty))
                {
                    SqlQuery += " AND UserID = " + ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, oQD.PIT.gUserID);
                }
                else
                {
                    SqlQuery += " AND UserID = " + ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, gUserID);
                }
                SqlQuery += " AND ClientID = " + ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, oQD.ClientID);
                // Convert.ToInt32 turns enums into their numbers and booleans into 1 or 0,
                // matching integer columns.
                SqlQuery += " AND ErrorStatus = " + Convert.ToInt32(oQD.QuoteError).ToString();
                SqlQuery += " AND FlagStatus = " + Convert.ToInt32(oQD.QuoteFlag).ToString();
                SqlQuery += " AND ReadOnly = " + Convert.ToInt32(oQD.ReadOnly).ToString();
                SqlQuery += " AND HasNoManufacturerLines = " + Convert.ToInt32(oQD.HasNoManufacturerLines).ToString();
                SqlQuery += " AND HasLinesThatHaveNotBeenOrdered = " + Convert.ToInt32(oQD.HasLinesThatHaveNotBeenOrdered).ToString();
                SqlQuery += " AND ChildType = " + Convert.ToInt32(oQD.ChildType).ToString();
                SqlQuery += " AND IsInvoiced = " + Convert.ToInt32(oQD.IsInvoiced).ToString();
                if (!oQD.LastServerUpdate.Equals(DateTime.MinValue))
                {
                    // Formatted to whole seconds, so a stored value is only matched when it also
                    // carries no fractional seconds.
                    SqlQuery += " AND LastServerUpdate = " +
                        DBFactory.GetDateSyntax(m_eCenterpointDBType, oQD.LastServerUpdate.ToString("yyyy-MM-dd HH:mm:ss"));
                }
                else
                {
                    SqlQuery += " AND LastServerUpdate is null";
                }
                if (!oQD.TwoStepCompanyID.Equals(Guid.Empty))
                {
                    SqlQuery += " AND TwoStepCompanyID = " + ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, oQD.TwoStepCompanyID);
                }
                else
                {
                    SqlQuery += " AND TwoStepCompanyID is null";
                }
                // A null or empty text means the column must be NULL; otherwise it must equal the
                // parameter. The four text fields below follow the same rule.
                if (oQD.UserQuoteNumber == null || oQD.UserQuoteNumber.Length == 0)
                {
                    SqlQuery += " AND QuoteNumber is null";
                }
                else
                {
                    SqlQuery += " AND QuoteNumber = @QuoteNumber";
                    command.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@QuoteNumber", oQD.UserQuoteNumber));
                }
                if (oQD.ProjectName == null || oQD.ProjectName.Length == 0)
                {
                    SqlQuery += " AND ProjectName is null";
                }
                else
                {
                    SqlQuery += " AND ProjectName = @ProjectName";
                    command.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@ProjectName", oQD.ProjectName));
                }
                if (oQD.QuotationName == null || oQD.QuotationName.Length == 0)
                {
                    SqlQuery += " AND QuoteName is null";
                }
                else
                {
                    SqlQuery += " AND QuoteName = @QuoteName";
                    command.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@QuoteName", oQD.QuotationName));
                }
                if (oQD.SalesRepCode == null || oQD.SalesRepCode.Length == 0)
                {
                    SqlQuery += " AND SalesRepCode is null";
                }
                else
                {
                    SqlQuery += " AND SalesRepCode = @SalesRepCode";
                    command.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@SalesRepCode", oQD.SalesRepCode));
                }
                DateTime Test = oQD.BookDate;
                if (oQD.BookDate.Equals(DateTime.MinValue))
                {
                    SqlQuery += " AND BookDate is null";
                }
                else
                {
                    SqlQuery += " AND BookDate = " +
                            DBFactory.GetDateSyntax(m_eCenterpointDBType, oQD.BookDate.ToString("yyyy-MM-dd HH:mm"));
                }
                SqlQuery += " AND Status = " + Convert.ToInt32(oQD.Status).ToString();
                SqlQuery += " AND QuoteLocation = " + Convert.ToInt32(oQD.Location).ToString();
                // Unlike the other fields, ContactID gets no IS NULL clause when it is absent; it
                // is simply not compared.
                if (oQD.clientinfo != null && !oQD.clientinfo.ClientID.Equals(Guid.Empty))
                {
                    SqlQuery += " AND ContactID = " + ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, oQD.clientinfo.ClientID);
                }
                if (oQD.clientinfo != null)
                {
                    SqlQuery += " AND ContactName = @ContactName";
                    // With clientinfo present, a null ShipName is compared as an empty string
                    // rather than as IS NULL.
                    command.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@ContactName",
                        (object)oQD.clientinfo.ShipName ?? String.Empty));
                }
                else
                {
                    SqlQuery += " AND ContactName is null";
                }
                // Trim makes a whitespace-only PO number count as absent, while the other text
                // fields only check for zero length.
                if (oQD.PONumber != null && oQD.PONumber.Trim().Length > 0)
                {
                    SqlQuery += " AND PONumber = @PONumber";
                    command.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@PONumber", oQD.PONumber));
                }
                else
                {
                    SqlQuery += " AND PONumber is null";
                }
                if (oQD.CreationDate.Equals(DateTime.MinValue))
                {
                    SqlQuery += " AND CreationDate is null";
                }
                else
                {
                    SqlQuery += " AND CreationDate = " +
                            DBFactory.GetDateSyntax(m_eCenterpointDBType, oQD.CreationDate.ToString("yyyy-MM-dd HH:mm:ss"));
                }
                command.CommandText = SqlQuery;
                command.CommandType = CommandType.Text;
                DbDataReader reader;
                reader = command.ExecuteReader();
                // One matching row is enough; the count of matches is not used.
                if (reader.Read())
                {
                    retVal = true;
                }
                reader.Close();
                CloseDBConnection(conn);
                return retVal;
            }
        }

        #endregion

        #region Client Note Type

        /// <summary>
        /// IDs 0 and 1 are built straight from the ClientNoteTypes enum, using its member name as
        /// Name, with no database access. Every other ID is read from the ClientNoteTypes table.
        /// </summary>
        private ClientNoteType GetClientNoteType(int ID)
        {
            if (ID >= 0 && ID <= 1)
            {
                return new ClientNoteType(ID, ((ClientNoteTypes)ID).ToString(), (ClientNoteTypes)ID);
            }
            else
            {
                return LoadClientNoteType(ID);
            }
        }

        #endregion

        #region LoadClientNoteType

        /// <summary>
        /// Uses its own connection. When no row has this ID, it returns a default-constructed
        /// ClientNoteType rather than null.
        /// </summary>
        private ClientNoteType LoadClientNoteType(int ID)
        {
            string SqlQuery;
            DbDataReader reader;
            ClientNoteType record = new ClientNoteType();
            DbConnection conn = GetDBConnection();
            SqlQuery = "Select ID, Name, NoteType from ClientNoteTypes where ID = " + ID.ToString();
            DbCommand command = DBFactory.GetCommand(m_eCenterpointDBType, SqlQuery, conn);
            command.CommandType = CommandType.Text;
            reader = command.ExecuteReader();
            if (reader.Read())
            {
                record.ID = reader.GetInt32(0);
                record.Name = reader.GetString(1);
                record.NoteType = (ClientNoteTypes)reader.GetInt32(2);
            }
            reader.Close();
            CloseDBConnection(conn);
            return record;
        }

        #endregion

        #region Responsibility Code
        /// <summary>
        /// Same replace-all pattern as AddClientNoteTypes: delete every code, get an empty schema
        /// with "1=0", then insert and Update one row at a time. Returns true or throws.
        /// </summary>
        public bool AddResponsibilityCodes(ResponsibilityCodeList rcl, System.Data.Common.DbConnection Connection)
        {
            DeleteResponsibilityCodes(Connection);
            string SqlQuery = "Select * from ResponsibilityCodes where 1=0";
            DbCommand command = DBFactory.GetCommand(m_eCenterpointDBType, SqlQuery, Connection);
            command.CommandType = CommandType.Text;
            using (DbDataAdapter oDA = DBFactory.GetDataAdapter(m_eCenterpointDBType, command))
            {
                DataSet ds;
                DataRow dr;

                ds = new DataSet();
                DBFactory.BuildCommand(m_eCenterpointDBType, oDA);
                oDA.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                oDA.Fill(ds, "ResponsibilityCodes");
                foreach (ResponsibilityCode rc in rcl)
                {
                    dr = ds.Tables[0].NewRow();
                    dr["ID"] = rc.ID;
                    dr["Code"] = rc.Code;
                    dr["Description"] = rc.Description;
                    dr["StartDate"] = rc.StartDate;
                    dr["EndDate"] = rc.EndDate;
                    dr["AllowOnOrderMgmt"] = rc.AllowOnOrderMgmt;
                    ds.Tables[0].Rows.Add(dr);
                    oDA.Update(ds, "ResponsibilityCodes");
                }
            }
            return true;
        }

        public bool AddResponsibilityCodes(ResponsibilityCodeList rcl)
        {
            lock (m_oLockObject)
            {
                DbConnection conn = GetDBConnection();
                bool bRet = AddResponsibilityCodes(rcl, conn);
                CloseDBConnection(conn);
                return bRet;
            }
        }
        #endregion

        #region Version Check
        /// <summary>
        /// Reads the version from the reporting database through ReportConnectionString and
        /// m_eDataProvider, not through the main connection.
        /// </summary>
        public int GetReportsVersion()
        {
            return GetCurrentDBVersion("Reporting.mdb", ReportConnectionString, m_eDataProvider);
        }

        /// <summary>
        /// This overload assumes the SqlServer provider.
        /// </summary>
        private int GetCurrentDBVersion(string databaseName, string ConnString)
        {
            return GetCurrentDBVersion(databaseName, ConnString, DataProviderType.SqlServer);
        }

        /// <summary>
        /// Opens and disposes its own connection from the given string, independent of
        /// GetDBConnection. The result is MAX(CurrentVersion) read as an int, or 0 when the reader
        /// returns no row. databaseName is not used in the query.
        /// </summary>
        private int GetCurrentDBVersion(string databaseName, string ConnString, DataProviderType ProviderType)
        {
            int version = -1;

            using (DbConnection conn = DBFactory.GetConnection(ProviderType, ConnString))
            {
                conn.Open();
                string SqlQuery = "SELECT MAX(CurrentVersion) FROM DatabaseVersion";
                using (DbCommand command = DBFactory.GetCommand(ProviderType, SqlQuery, conn))
                {
                    command.CommandType = CommandType.Text;
                    using (DbDataReader reader = command.ExecuteReader())
                    {
                        if (reader.Read())
                        {
                            version = reader.GetInt32(0);
                        }
                        else
                            version = 0;
                    }
                }
            }
            return version;
        }
        #endregion

        #region Delete Operations
        /// <summary>
        /// Removes every responsibility code. AddResponsibilityCodes calls it before reinserting,
        /// on the same connection.
        /// </summary>
        private void DeleteResponsibilityCodes(DbConnection pplusConn)
        {
            string cmdStr = "delete from ResponsibilityCodes";
            DbCommand update = DBFactory.GetCommand(m_eCenterpointDBType, cmdStr, pplusConn);
            update.ExecuteNonQuery();
        }

        private void DeleteClientNoteTypes(DbConnection pplusConn)
        {
            string cmdStr = "delete from ClientNoteTypes";
            DbCommand update = DBFactory.GetCommand(m_eCenterpointDBType, cmdStr, pplusConn);
            update.ExecuteNonQuery();
        }

        /// <summary>
        /// With a client ID, deletes that client's disclaimers. With Guid.Empty, it collects every
        /// client linked to userID through UsersToClients and deletes the disclaimers of each one.
        /// </summary>
        private void DeleteClientDisclaimersForUser(Guid clientID, Guid userID, DbConnection conn)
        {
            string SqlQuery;
            DbCommand command;
            if (!clientID.Equals(Guid.Empty))
            {
                SqlQuery = "delete from ClientDisclaimers where clientid = " +
                    ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, clientID);
                command = DBFactory.GetCommand(m_eCenterpointDBType, SqlQuery, conn);
                command.ExecuteNonQuery();
            }
            else
            {
                // The parenthesised nested join is the form Access-style SQL needs when more than
                // two tables are joined.
                SqlQuery = "SELECT Clients.ClientID FROM Users INNER JOIN (Clients INNER JOIN " +
                    "UsersToClients ON Clients.ClientID = UsersToClients.ClientID) ON Users.UserID = UsersToClients.UserID " +
                    "WHERE (((Users.UserID)=" + ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, userID) + "))";
                command = DBFactory.GetCommand(m_eCenterpointDBType, SqlQuery, conn);
                command.CommandType = CommandType.Text;
                DataSet ds;
                using (DbDataAdapter oDA = DBFactory.GetDataAdapter(m_eCenterpointDBType, command))
                {
                    ds = new DataSet();
                    oDA.Fill(ds, "Clients");
                }
                Guid cID = Guid.Empty;
                foreach (DataRow dr in ds.Tables[0].Rows)
                {
                    cID = (Guid)dr[0];
                    string SqlQ1 = "delete from ClientDisclaimers where clientid = " +
                    ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, cID);
                    DbCommand command1 = DBFactory.GetCommand(m_eCenterpointDBType, SqlQ1, conn);
                    command1.ExecuteNonQuery();
                }
            }
        }

        /// <summary>
        /// First resolves which clients to clear, then deletes their notes one client at a time.
        /// With a ClientID, that client is used only if it exists in Clients, so an unknown ID
        /// deletes nothing. With Guid.Empty, every client linked to UserID is cleared.
        /// </summary>
        private void DeleteClientNotesForUser(Guid ClientID, Guid UserID, DbConnection conn)
        {
            string SqlQuery;
            if (!ClientID.Equals(Guid.Empty))
            {
                SqlQuery = "select clients.clientid from clients where clientid =" +
                    ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ClientID);
            }
            else
            {
                SqlQuery = "SELECT Clients.ClientID FROM Users INNER JOIN (Clients INNER JOIN UsersToClients ON Clients.ClientID = UsersToClients.ClientID) ON Users.UserID = UsersToClients.UserID WHERE (((Users.UserID)=" +
                    ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, UserID) + "))";
            }
            DbCommand command = DBFactory.GetCommand(m_eCenterpointDBType, SqlQuery, conn);
            command.CommandType = CommandType.Text;
            DataSet ds;
            using (DbDataAdapter oDA = DBFactory.GetDataAdapter(m_eCenterpointDBType, command))
            {
                ds = new DataSet();
                oDA.Fill(ds, "ClientNotes");
            }
            Guid cID = Guid.Empty;
            foreach (DataRow dr in ds.Tables[0].Rows)
            {
                string SqlQ1;
                cID = (Guid)dr[0];
                SqlQ1 = "delete from ClientNotes where clientid = " +
                    ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, cID);
                DbCommand command1 = DBFactory.GetCommand(m_eCenterpointDBType, SqlQ1, conn);
                command1.ExecuteNonQuery();

            }
        }
        #endregion

        #region Update

        /// <summary>
        /// Picks the parameter style from the connection: a DataSource containing ".mdb" gets
        /// positional "?" placeholders with unnamed parameters, and anything else gets named
        /// parameters. A null or empty disclaimer is stored as NULL.
        /// </summary>
        private void UpdateClientDisclaimer(string disclaimer, int ID, DbConnection pplusConn)
        {
            bool IsCeDb = pplusConn.DataSource.Contains(".mdb");
            string cmdStr = null;
            if (IsCeDb)
            {
                cmdStr = "update ClientDisclaimers set Disclaimer = ? where ID = ?";
            }
            else
            {
                cmdStr = "update ClientDisclaimers set Disclaimer = @Disclaimer where ID = @ID";
            }
            DbCommand update = DBFactory.GetCommand(m_eCenterpointDBType, cmdStr, pplusConn);
            update.CommandText = cmdStr;
            update.CommandType = CommandType.Text;
            // With positional placeholders, parameters bind in the order they are added, so the
            // disclaimer must be added before the ID below.
            update.Parameters.Clear();
            DbParameter parDisclaimer = DBFactory.GetParameter(m_eCenterpointDBType);
            DbParameter parID = DBFactory.GetParameter(m_eCenterpointDBType);
            if (IsCeDb)
            {
                parDisclaimer.DbType = DbType.String;
                if (disclaimer != null && disclaimer.Length > 0)
                {
                    parDisclaimer.Value = disclaimer;
                }
                else
                {
                    parDisclaimer.Value = DBNull.Value;
                }
                parID.DbType = DbType.Int32;
                parID.Value = ID;

            }
            else
            {
                if (disclaimer != null && disclaimer.Length > 0)
                {
                    parDisclaimer = DBFactory.GetParameter(m_eCenterpointDBType,
                        "@Disclaimer", disclaimer);
                }
                else
                {
                    parDisclaimer = DBFactory.GetParameter(m_eCenterpointDBType,
                        "@Disclaimer", DBNull.Value);
                }
                parID = DBFactory.GetParameter(m_eCenterpointDBType, "@ID", ID);
            }
            update.Parameters.Add(parDisclaimer);
            update.Parameters.Add(parID);
            update.ExecuteNonQuery();
        }

        /// <summary>
        /// Compresses the note with cPassword before storing it; GetClientNotes decompresses with
        /// the same password. A null or empty note clears the column to NULL. Only the row with
        /// this ID changes.
        /// </summary>
        private void UpdateClientNotes(string Note, Guid ID, DbConnection pplusConn)
        {
            string cmdStr = "update clientnotes set ClientNote = @ClientNote where ID = @ID";
            DbCommand update = DBFactory.GetCommand(m_eCenterpointDBType, cmdStr, pplusConn);
            if (Note != null && Note.Length > 0)
            {
                byte[] zippedClientNote = ZALDETIA.CommonLibrary.Zip.ZipData(Note, cPassword);
                update.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType,
                    "@ClientNote", zippedClientNote));
            }
            else
            {
                update.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType,
                    "@ClientNote", DBNull.Value));
            }
            update.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@ID", ID));
            update.ExecuteNonQuery();
        }

        #endregion

        #region Custom Query
        /// <summary>
        /// Runs any SQL text on the main database and returns the rows as a table named
        /// "CustomQuery". The finally block closes the connection even when Fill throws. It takes
        /// no lock.
        /// </summary>
        public DataSet GetDataSetFromQuery(string SqlQuery)
        {
            DbConnection conn = GetDBConnection();
            DataSet resultDataSet = new DataSet();
            try
            {
                DbCommand command = DBFactory.GetCommand(m_eCenterpointDBType, SqlQuery, conn);
                command.CommandType = CommandType.Text;
                using (DbDataAdapter adapter = DBFactory.GetDataAdapter(m_eCenterpointDBType, command))
                {
                    adapter.Fill(resultDataSet, "CustomQuery");
                }
            }
            finally
            {
                CloseDBConnection(conn);
            }
            return resultDataSet;
        }
        #endregion

        #region GetDataSetFromQueryForCenterpoint2
        /// <summary>
        /// Runs SQL on a separate database reached through clsDataAccessStatic with the
        /// "centerpoint2" name, m_sCenterPoint2AccessKey and m_sDataBasePath. The using block
        /// disposes the connection instead of calling CloseDBConnection. The DBFactory overloads
        /// here take no database type. The result is a table named "CustomQuery".
        /// </summary>
        public DataSet GetDataSetFromQueryForCenterpoint2(string SqlQuery)
        {
            DataSet ds = new DataSet();
            using (IDbConnection oConnection =
                clsDataAccessStatic.GetSQLToAccessDBConnection(
                    m_oAppConfig, "centerpoint2",
                    m_sCenterPoint2AccessKey, m_sDataBasePath))
            {
                oConnection.Open();
                using (DbCommand command = DBFactory.GetCommand(SqlQuery, oConnection))
                {
                    command.CommandType = CommandType.Text;
                    using (DbDataAdapter adapter = DBFactory.GetDataAdapter(command))
                    {
                        adapter.Fill(ds, "CustomQuery");
                    }
                }
            }
            return ds;
        }
        #endregion

        #endregion
    }
}
