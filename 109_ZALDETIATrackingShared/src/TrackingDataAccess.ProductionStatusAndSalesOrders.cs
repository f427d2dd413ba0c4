/*
 * Reads production tracking data for work orders, line items and sales orders, and changes a line
 * item's production status while notifying everyone working on its quote. A status change runs a
 * stored procedure, builds XML with CreateUpdateLineItemProductionStatusMessage, and passes it to
 * PostMessageForQuote. PostMessageForQuote looks up the quote's users in UserToQuotes and has
 * AddMessage insert one MessageQueue row per user, all on the caller's open connection. Loading a
 * sales order runs GetSalesOrderNumBased, then FillSalesOrder, then GetLineItemsForQuote and the
 * quote header XML parsers. Most public methods catch exceptions from their query work, show an
 * ErrorHandler dialog, and return whatever they built so far; LockLineItem lets exceptions reach
 * its caller.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using System.Data.SqlClient;
using System.Text;
using ZALDETIA.CommonLibrary.Inventory;
using ZALDETIA.CommonLibrary.Security;
using ZALDETIA.CommonLibrary.Scheduling;
using System.Data;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.Errorhandler;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.TrackingShared
{
    public partial class TrackingDataAccess
    {
        #region Database Access Functions
        /// <summary>
        /// Returns one PurchasePartInfo per special-order part sequence on the work order's
        /// assembly instances, with purchase order details when a purchase record exists. The query
        /// text is built with a StringBuilder, but every input goes through a parameter. On any
        /// exception the ErrorHandler dialog is shown and the items read so far are returned, so
        /// callers may get a partial list instead of an exception.
        /// </summary>
        public List<PurchasePartInfo> GetPurchasePartsForWorkOrder(int WorkOrderID)
        {
            List<PurchasePartInfo> ret = new List<PurchasePartInfo>();
            StringBuilder sb = new StringBuilder();
            SqlConnection conn = null;
            SqlCommand comm = null;
            SqlDataReader reader = null;

            try
            {
                conn = GetFENMEROConn();

                // The left outer joins keep part sequences that have no PurchasedParts row. For
                // those rows the purchase order number, cost, status, comment and dates come back
                // NULL, and the DBNull checks below leave them at the PurchasePartInfo defaults.
                sb.Append("SELECT PO.PurchaseOrderNumber,PPG.Description,PPG.Cost,PP.Status,PPG.Comment,PP.ActualReceivedDate,");
                sb.Append("PP.ExpectedReceiveDate,P.Code,PartSequence.SequenceNumber,PP.LastReceivedDate,PO.PurchaseDate,PartSequence.Rack,PartSequence.Slot,PartSequence.Location,PartSequence.SubLocation,");
                // Name and AssemDesc come from correlated subqueries on the instance's assembly.
                // They are not DBNull-checked below, so if no Assemblies row matches,
                // Convert.ToString turns the NULL into an empty string.
                sb.Append("Name = (SELECT Assm.Name FROM dbo.Assemblies Assm WHERE Assm.AssemblyID = AI.AssemblyID), ");
                sb.Append("AssemDesc = (SELECT Assm.Description FROM dbo.Assemblies Assm WHERE Assm.AssemblyID = AI.AssemblyID), ");
                // Alternate is 1 only for a rejected instance whose rework cause is one of the two
                // bound text values, and 0 otherwise. It is never NULL, so its DBNull check always
                // passes.
                sb.Append("Alternate = CASE WHEN AI.Reject = 1 AND AI.ReworkCause IN (@ReworkCause1, @ReworkCause2) THEN 1 ELSE 0 END ");
                sb.Append("FROM dbo.PartSequences PartSequence ");
                sb.Append("INNER JOIN dbo.AssemblyInstances AI ON AI.AssemblyInstanceID = PartSequence.AssemblyInstanceID ");
                sb.Append("INNER JOIN dbo.Parts P ON P.PartID = PartSequence.PartID ");
                sb.Append("LEFT OUTER JOIN dbo.PurchasedParts PP ON PP.PartSequenceID = PartSequence.PartSequenceID ");
                sb.Append("LEFT OUTER JOIN dbo.PurchasedPartsGroups PPG ON PPG.PurchasedPartsGroupsID = PP.PurchasedPartsGroupsID ");
                sb.Append("LEFT OUTER JOIN dbo.PurchaseOrders PO ON PO.PurchaseOrderID = PPG.PurchaseOrderID ");
                sb.Append("WHERE P.SpecialOrder = 1 ");
                // Rejected instances stay in the result only when their part sequence has a status
                // above zero; instances that are not rejected are always included.
                sb.Append("AND (AI.Reject = 0 OR PartSequence.Status > 0) ");
                sb.Append("AND AI.WorkOrderID = @WorkOrderID ");

                comm = new SqlCommand(sb.ToString(), conn);
                comm.CommandType = CommandType.Text;
                SetCommandTimeOut(ref comm);

                comm.Parameters.AddWithValue("@WorkOrderID", WorkOrderID);
                // The rework causes are matched by exact text, so these values must equal what is
                // stored in AssemblyInstances.ReworkCause.
                comm.Parameters.AddWithValue("@ReworkCause1", "Designated alternate");
                comm.Parameters.AddWithValue("@ReworkCause2", "Replaced by alternate");

                reader = comm.ExecuteReader();
                while (reader.Read())
                {
                    PurchasePartInfo pp = new PurchasePartInfo();
                    if (reader["PurchaseOrderNumber"] != DBNull.Value)
                        pp.PONum = Convert.ToString(reader["PurchaseOrderNumber"]);
                    pp.Assembly = Convert.ToString(reader["Name"]);
                    pp.AssemblyDescription = Convert.ToString(reader["AssemDesc"]);

                    if (reader["Status"] != DBNull.Value)
                        pp.Status = Convert.ToInt32(reader["Status"]);
                    if (reader["Comment"] != DBNull.Value)
                        pp.Comment = Convert.ToString(reader["Comment"]);
                    // Cost is rounded to single precision before it is widened to double, so a
                    // stored 12.34 arrives as 12.340000152587891.
                    if (reader["Cost"] != DBNull.Value)
                        pp.Cost = Convert.ToDouble(Convert.ToSingle(reader["Cost"]));
                    if (reader["Description"] != DBNull.Value)
                        pp.Description = Convert.ToString(reader["Description"]);
                    if (reader["ExpectedReceiveDate"] != DBNull.Value)
                        pp.ExpectedDate = (DateTime)reader["ExpectedReceiveDate"];
                    // The check uses "Code" and the read uses "code". The data reader's name
                    // lookup falls back to a case-insensitive match, so both find the same column.
                    if (reader["Code"] != DBNull.Value)
                        pp.PartNumber = Convert.ToString(reader["code"]);
                    if (reader["SequenceNumber"] != DBNull.Value)
                        pp.PartSequence = Convert.ToInt32(reader["SequenceNumber"]);
                    if (reader["PurchaseDate"] != DBNull.Value)
                        pp.PurchaseDate = (DateTime)reader["PurchaseDate"];
                    if (reader["ActualReceivedDate"] != DBNull.Value)
                        pp.ActualReceivedDate = (DateTime)reader["ActualReceivedDate"];
                    if (reader["LastReceivedDate"] != DBNull.Value)
                        pp.LastReceivedDate = (DateTime)reader["LastReceivedDate"];
                    if (reader["Rack"] != DBNull.Value)
                        pp.Rack = Convert.ToString(reader["Rack"]);
                    if (reader["Slot"] != DBNull.Value)
                        pp.Slot = Convert.ToString(reader["Slot"]);
                    if (reader["Location"] != DBNull.Value)
                        pp.Location = Convert.ToString(reader["Location"]);
                    if (reader["SubLocation"] != DBNull.Value)
                        pp.SubLocation = Convert.ToString(reader["SubLocation"]);

                    // Convert.ToBoolean turns the 0 or 1 from the CASE expression into false or
                    // true.
                    if (reader["Alternate"] != DBNull.Value)
                        pp.IsForAlternateAssembly = Convert.ToBoolean(reader["Alternate"]);

                    ret.Add(pp);
                }
            }
            catch (Exception ex)
            {
                ErrorHandler EH = new ErrorHandler(ex);
                EH.ShowDialog();
                EH.Dispose();
            }
            finally
            {
                // reader and conn stay null when GetFENMEROConn or the command setup throws, which
                // is why each is checked before cleanup.
                if (reader != null)
                {
                    reader.Close();
                    reader.Dispose();
                }
                if (conn != null)
                {
                    conn.Close();
                    conn.Dispose();
                }
            }

            return ret;
        }

        /// <summary>
        /// Returns the unit configuration XML of the line item's master record. It is stored
        /// compressed in lineitemmaster.unitconfigurationcomp and expanded with Zip.UnZipData.
        /// Returns null when no line item matches, when the column is NULL, or after an exception
        /// has been shown through the ErrorHandler dialog.
        /// </summary>
        public string GetLineItemUnitConfigurationXML(Guid LineItemID)
        {
            SqlConnection conn = null;
            SqlCommand comm;
            DataSet results = new DataSet();
            string szUnitConfigField = "unitconfigurationcomp";
            string szReturn = null;

            // The connection is acquired outside the try block, so a failure here reaches the
            // caller rather than the ErrorHandler dialog.
            conn = GetFENMEROConn();
            try
            {
                // The column name comes from the local constant szUnitConfigField and is aliased
                // to ConfigurationXML, the name read below; the line item id is a parameter.
                comm = new SqlCommand("select lim." + szUnitConfigField + " as ConfigurationXML from lineitems as li inner join lineitemmaster as lim on li.lineitemmasterid = lim.lineitemmasterid where li.lineitemid = @LineItemID", conn);
                comm.Parameters.AddWithValue("@LineItemID", LineItemID);
                SetCommandTimeOut(ref comm);
                SqlDataAdapter da = new SqlDataAdapter(comm);
                SqlCommandBuilder builder = new SqlCommandBuilder(da);

                da.Fill(results);
                // Rows.Count is checked first so an unknown id yields null instead of an index
                // exception. The cast to byte[] that follows expects a binary column.
                if (results.Tables[0].Rows.Count > 0 && results.Tables[0].Rows[0]["ConfigurationXML"] != DBNull.Value)
                {
                    szReturn = ZALDETIA.CommonLibrary.Zip.UnZipData((byte[])results.Tables[0].Rows[0]["ConfigurationXML"]);
                }
            }
            catch (Exception ex)
            {
                ErrorHandler EH = new ErrorHandler(ex);
                EH.ShowDialog();
                EH.Dispose();
            }
            finally
            {
                if (conn != null)
                {
                    conn.Close();
                    conn.Dispose();
                }
            }
            return szReturn;
        }

        /// <summary>
        /// Sets a line item back to the given production status through the
        /// RollbackLineItemProductionStatus procedure, then notifies every user and machine
        /// attached to its quote. If the current status already equals status, nothing is written
        /// and true is returned. Otherwise the result comes from PostMessageForQuote. False is
        /// returned when the procedure yields no rows or when an exception is shown through the
        /// ErrorHandler dialog. LineItemNumber and QuoteNumber appear only in the message name.
        /// </summary>
        public bool RollbackLineItemProductionStatus(Guid LineItemID, ProductionStatus status, string LineItemNumber, string QuoteNumber, string username, Guid machineID)
        {
            bool bReturn = false;
            SqlConnection conn = null;

            // GetProductionStatus opens its own connection and runs outside the try block, so its
            // exceptions reach the caller. A missing line item or a NULL status reads as
            // ProductionStatus.None, so rolling such an item back to None returns true without
            // calling the procedure.
            if (GetProductionStatus(LineItemID) != status)
            {
                try
                {
                    conn = GetFENMEROConn();
                    SqlCommand comm = new SqlCommand("RollbackLineItemProductionStatus", conn);
                    SqlParameter param = null;

                    #region Create Params
                    param = new SqlParameter("@LineItemID", SqlDbType.UniqueIdentifier);
                    param.Value = LineItemID;
                    comm.Parameters.Add(param);

                    param = new SqlParameter("@Status", SqlDbType.Int);
                    param.Value = Convert.ToInt32(status);
                    comm.Parameters.Add(param);

                    param = new SqlParameter("@MachineID", SqlDbType.UniqueIdentifier);
                    param.Value = machineID;
                    comm.Parameters.Add(param);

                    // The user name is sent as VarChar with size 50.
                    param = new SqlParameter("@UserName", SqlDbType.VarChar);
                    param.Size = 50;
                    param.Value = username;
                    comm.Parameters.Add(param);

                    #endregion

                    comm.CommandType = CommandType.StoredProcedure;
                    SetCommandTimeOut(ref comm);

                    // Fill is used so the procedure's first result row can supply QuoteID,
                    // LineItemMasterID and LastServerUpdate. Values that are missing stay
                    // Guid.Empty and DateTime.MinValue and are still written into the message.
                    SqlDataAdapter dataAdapter = new SqlDataAdapter(comm);
                    DataTable dt = new DataTable();
                    dataAdapter.Fill(dt);
                    Guid quoteID = Guid.Empty;
                    Guid lineitemmasterid = Guid.Empty;
                    DateTime LineItemLastServerUpdate = DateTime.MinValue;
                    if (dt != null && dt.Rows.Count > 0)
                    {
                        if (dt.Rows[0]["QuoteID"] != DBNull.Value)
                            quoteID = (Guid)dt.Rows[0]["QuoteID"];
                        if (dt.Rows[0]["LineItemMasterID"] != DBNull.Value)
                            lineitemmasterid = (Guid)dt.Rows[0]["LineItemMasterID"];
                        if (dt.Rows[0]["LastServerUpdate"] != DBNull.Value)
                            LineItemLastServerUpdate = Convert.ToDateTime(dt.Rows[0]["LastServerUpdate"]);
                        // The message carries the requested status and the update time returned by
                        // the procedure. That time also becomes the MessageDate of every queue
                        // row.
                        string szMessage = this.CreateUpdateLineItemProductionStatusMessage(quoteID, lineitemmasterid, LineItemID, LineItemLastServerUpdate, status);
                        string szMessageName = "LineItem#: " + LineItemNumber + " has been unlocked for SalesOrder #: " + QuoteNumber;
                        // Posting reuses the still-open conn, so it has to run before the finally
                        // block closes that connection.
                        bReturn = this.PostMessageForQuote(quoteID, szMessage, szMessageName, true, true, conn, LineItemLastServerUpdate);
                    }
                }
                catch (Exception ex)
                {
                    ErrorHandler EH = new ErrorHandler(ex);
                    EH.ShowDialog();
                    EH.Dispose();
                }
                finally
                {
                    if (conn != null)
                        conn.Close();
                }
            }
            else
            {
                bReturn = true;
            }
            return bReturn;
        }

        /// <summary>
        /// Marks a line item as in production through UpdateLineItemsProductionStatus, which
        /// returns the line item master, the quote and a production status as output parameters. A
        /// lock message stating InProduction is posted to the quote's users only when that returned
        /// status equals ProductionStatus.None. No exception is caught here, so database, format
        /// and posting errors reach the caller. The using blocks dispose the command and the
        /// connection.
        /// </summary>
        public void LockLineItem(Guid lineItemID, string lineItemNumber, string quoteNumber)
        {
            using (SqlConnection conn = GetFENMEROConn())
            {
                using (SqlCommand comm = new SqlCommand("UpdateLineItemsProductionStatus", conn))
                {
                    comm.CommandType = CommandType.StoredProcedure;
                    // The timeout is read directly from m_iCommandTimeout instead of being set
                    // through SetCommandTimeOut.
                    comm.CommandTimeout = m_iCommandTimeout;
                    comm.Parameters.AddWithValue("@LineItemID", lineItemID);

                    comm.Parameters.Add("@LineItemMasterID", SqlDbType.UniqueIdentifier).Direction = ParameterDirection.Output;
                    comm.Parameters.Add("@QuoteID", SqlDbType.UniqueIdentifier).Direction = ParameterDirection.Output;
                    comm.Parameters.Add("@ProductionStatus", SqlDbType.SmallInt).Direction = ParameterDirection.Output;

                    comm.ExecuteNonQuery();

                    // The output GUIDs are converted through their string form. A NULL output
                    // becomes an empty string, and new Guid then throws FormatException.
                    Guid lineitemmasterid = new Guid(Convert.ToString(comm.Parameters["@LineItemMasterID"].Value));
                    Guid QuoteID = new Guid(Convert.ToString(comm.Parameters["@QuoteID"].Value));

                    if (Convert.ToInt16(comm.Parameters["@ProductionStatus"].Value) == (short)ProductionStatus.None)
                    {
                        // The database server's current time is used both as LastServerUpdate in
                        // the XML and as the MessageDate of every queue row.
                        DateTime time = this.GetServerTime();

                        string szMessage = CreateUpdateLineItemProductionStatusMessage(QuoteID, lineitemmasterid, lineItemID, time, ProductionStatus.InProduction);
                        string szMessageName = "LineItem#: " + lineItemNumber + " has been locked for SalesOrder #: " + quoteNumber;
                        // The boolean returned by PostMessageForQuote is ignored here.
                        this.PostMessageForQuote(QuoteID, szMessage, szMessageName, true, true, conn, time);
                    }
                }
            }
        }

        /// <summary>
        /// Builds the "updatequote" message XML. The shape is ZALDETIAMessage, then
        /// messagedata/updatedatabase/quote, then
        /// LineItemMasters/LineItemMaster/LineItems/LineItem/productionstatus. Readers of the queue
        /// depend on these element names and this nesting.
        /// </summary>
        private string CreateUpdateLineItemProductionStatusMessage(Guid QuoteID, Guid LineItemMasterID, Guid LineItemID, DateTime LastServerUpdate, ProductionStatus status)
        {
            StringBuilder sb = new StringBuilder();
            // Output is indented and has no XML declaration, so the returned string starts at the
            // ZALDETIAMessage element.
            XmlWriterSettings configuration = new XmlWriterSettings();
            configuration.Indent = true;
            configuration.OmitXmlDeclaration = true;
            configuration.ConformanceLevel = ConformanceLevel.Auto;
            XmlWriter wr = XmlWriter.Create(sb, configuration);
            wr.WriteStartElement("ZALDETIAMessage");
            wr.WriteAttributeString("type", "updatequote");
            // The invariant culture keeps the LastServerUpdate text independent of the machine's
            // regional settings; the format is month/day/year followed by a 24-hour time.
            IFormatProvider format = System.Globalization.CultureInfo.InvariantCulture;

            wr.WriteStartElement("messagedata", null);

            wr.WriteStartElement("updatedatabase");
            wr.WriteStartElement("quote", null);
            wr.WriteStartElement("quoteid", null);
            wr.WriteString(QuoteID.ToString());
            wr.WriteEndElement();


            wr.WriteStartElement("LastServerUpdate", null);
            wr.WriteString(LastServerUpdate.ToString(format));
            wr.WriteEndElement();  // LastServerUpdate

            wr.WriteStartElement("LineItemMasters", null);
            wr.WriteStartElement("LineItemMaster", null);
            wr.WriteAttributeString("ID", LineItemMasterID.ToString());

            wr.WriteStartElement("LineItems", null);
            wr.WriteStartElement("LineItem", null);
            wr.WriteAttributeString("ID", LineItemID.ToString());

            wr.WriteStartElement("productionstatus", null);
            // The status is written as its integer value, not as the enum name.
            wr.WriteString(Convert.ToInt32(status).ToString());
            wr.WriteEndElement(); // productionstatus
            wr.WriteEndElement();  //LineItem
            wr.WriteEndElement();  // LineItems

            wr.WriteEndElement();  // LineItemMaster
            wr.WriteEndElement(); // LineItemMasters

            wr.WriteEndElement(); // Quote
            wr.WriteEndElement(); // UpdateDatabase
            wr.WriteEndElement(); //messagedata

            // backgroundprocessing and displaymessagetouser are children of ZALDETIAMessage,
            // written after messagedata closes. Both always contain the text true, whatever flags
            // are later passed to PostMessageForQuote.
            wr.WriteStartElement("backgroundprocessing", null);
            wr.WriteString("true");
            wr.WriteEndElement();  //backgroundprocessing

            wr.WriteStartElement("displaymessagetouser", null);
            wr.WriteString("true");
            wr.WriteEndElement();  //displaymessagetouser

            wr.WriteEndElement(); //ZALDETIAMessage
            // Flushing before sb.ToString ensures all buffered output is in the builder.
            wr.Flush();
            wr.Close();
            return sb.ToString();
        }

        /// <summary>
        /// Inserts one MessageQueue row for each UserToQuotes row of the quote by calling
        /// AddMessage with that row's user and machine ids. A quote with no linked users produces
        /// no messages. The method returns true whenever it finishes without throwing. Exceptions
        /// are not caught here and go to the calling method. conn is used as given; callers pass
        /// the connection they already hold and close it themselves.
        /// </summary>
        private bool PostMessageForQuote(Guid QuoteID, string Message, string MessageName, bool BackGroundProcessing, bool DisplayMessageToUser, SqlConnection conn, DateTime LastUpdated)
        {
            string szSql = "SELECT UserID, MachineID from UserToQuotes where QuoteID = @QuoteID";
            SqlCommand comm = new SqlCommand(szSql, conn);
            comm.Parameters.AddWithValue("@QuoteID", QuoteID);
            comm.CommandType = CommandType.Text;
            SetCommandTimeOut(ref comm);
            SqlDataAdapter da = new SqlDataAdapter(comm);
            DataSet data = new DataSet();
            da.Fill(data, "UserToQuotes");
            if (data.Tables[0].Rows.Count > 0)
            {
                foreach (DataRow dr in data.Tables[0].Rows)
                {
                    // UserID and MachineID are cast directly to Guid, so a NULL in either column
                    // throws InvalidCastException and stops the remaining inserts.
                    AddMessage((Guid)dr["UserID"], (Guid)dr["MachineID"], Message, MessageName,
                        BackGroundProcessing, DisplayMessageToUser, conn, LastUpdated);
                }
            }
            return true;
        }

        /// <summary>
        /// Inserts a single MessageQueue row. The select with 1=0 returns no rows but gives the
        /// DataSet the table's columns. AddWithKey adds the key information the SqlCommandBuilder
        /// needs to generate the INSERT that da.Update runs. Each call creates a new MessageID, and
        /// the processing, read and error flags all start at 0.
        /// </summary>
        private void AddMessage(Guid UserID, Guid MachineID, string Message, string sMessageName,
            bool BackGroundProcessing, bool DisplayMessageToUser, SqlConnection conn, DateTime LastUpdated)
        {
            SqlCommand comm = new SqlCommand("Select * from MessageQueue where 1=0", conn);
            comm.CommandType = CommandType.Text;
            SetCommandTimeOut(ref comm);
            SqlDataAdapter da = new SqlDataAdapter(comm);
            DataSet data = new DataSet();
            SqlCommandBuilder builder = new SqlCommandBuilder(da);
            da.MissingSchemaAction = MissingSchemaAction.AddWithKey;
            da.Fill(data, "MessageQueue");
            DataRow msgRow = data.Tables[0].NewRow();
            msgRow["MachineID"] = MachineID;
            msgRow["userid"] = UserID;
            msgRow["MessageText"] = Message;
            msgRow["MessageDate"] = LastUpdated;
            msgRow["MessageName"] = sMessageName;
            msgRow["MessageID"] = Guid.NewGuid();
            // The boolean flags are stored as the integers 0 or 1.
            msgRow["BackGroundProcessing"] = Convert.ToInt32(BackGroundProcessing);
            msgRow["DisplayMessageToUser"] = Convert.ToInt32(DisplayMessageToUser);
            msgRow["ProcessingFinished"] = 0;
            msgRow["MessageRead"] = 0;
            msgRow["ErrorOccurred"] = 0;
            data.Tables[0].Rows.Add(msgRow);
            da.Update(data, "MessageQueue");
        }

        /// <summary>
        /// Reads the line item's productionstatus on a separate connection. The result is
        /// ProductionStatus.None when no row matches or the value is NULL. GetInt32 requires the
        /// column to be an int.
        /// </summary>
        private ProductionStatus GetProductionStatus(Guid LineItemID)
        {
            ProductionStatus ret = ProductionStatus.None;

            SqlConnection conn = this.GetFENMEROConn();
            SqlCommand cmd = new SqlCommand("select productionstatus from lineitems where lineitemid = @LineItemID", conn);
            cmd.Parameters.AddWithValue("@LineItemID", LineItemID);
            SetCommandTimeOut(ref cmd);
            SqlDataReader reader = cmd.ExecuteReader();
            if (reader.Read() && reader.IsDBNull(0) == false)
            {
                ret = (ProductionStatus)reader.GetInt32(0);
            }
            reader.Close();
            conn.Close();
            return ret;
        }

        /// <summary>
        /// Runs GetLineItemAssemblyStatus for the line item and returns its three result sets,
        /// named WorkOrders, AssemblyInstances and LineItemStatus in that order. If fewer than
        /// three result sets come back, the index exception is shown through the ErrorHandler
        /// dialog and the DataSet is returned as far as it was filled and renamed.
        /// </summary>
        public DataSet GetLineItemAssemblyStatus(LineItem li)
        {
            SqlConnection conn = null;
            SqlCommand cmd = null;
            DataSet retData = new DataSet();
            conn = GetFENMEROConn();

            try
            {
                cmd = new SqlCommand("GetLineItemAssemblyStatus", conn);

                SetCommandTimeOut(ref cmd);
                cmd.CommandType = CommandType.StoredProcedure;

                // The line item GUID is passed as a VarChar in its default string form.
                CreateParams(ref cmd, "@LineItemID", SqlDbType.VarChar, li.LineItemID.ToString());

                SqlDataAdapter adapter = new SqlDataAdapter(cmd);
                adapter.Fill(retData, "LineItemStatus");
                // Fill names the tables LineItemStatus, LineItemStatus1 and LineItemStatus2.
                // Renaming index 0 first frees the name LineItemStatus, so the third table can
                // take it without a duplicate-name error.
                retData.Tables[0].TableName = "WorkOrders";
                retData.Tables[1].TableName = "AssemblyInstances";
                retData.Tables[2].TableName = "LineItemStatus";
            }
            catch (Exception ex)
            {
                ErrorHandler EH = new ErrorHandler(ex);
                EH.ShowDialog();
                EH.Dispose();

            }
            finally
            {
                if (conn != null)
                {
                    conn.Close();
                    conn.Dispose();
                }
            }
            return retData;
        }

        /// <summary>
        /// Looks up a sales order by its number through GetSalesOrderNumBased and fills it from the
        /// first row only, including its line items. An unknown number returns a new, empty
        /// SalesOrder, and so does a failure after the ErrorHandler dialog. The lock on this
        /// instance is re-entered on the same thread when FillSalesOrder calls
        /// GetLineItemsForQuote, which locks the same object.
        /// </summary>
        public SalesOrder GetSalesOrderNumBased(string SalesOrderNumber)
        {
            lock (this)
            {

                SqlConnection conn = null;
                SqlCommand comm = null;
                SqlDataReader reader = null;
                SalesOrder oSalesOrder = new SalesOrder();

                try
                {
                    conn = GetFENMEROConn();
                    comm = new SqlCommand("GetSalesOrderNumBased", conn);
                    CreateParams(ref comm, "@QuoteNumber", SqlDbType.VarChar, SalesOrderNumber);

                    comm.CommandType = CommandType.StoredProcedure;
                    SetCommandTimeOut(ref comm);

                    reader = comm.ExecuteReader();

                    List<string> columns = GetColumnsFromSqlDataReader(reader);

                    if (reader.Read())
                    {
                        FillSalesOrder(oSalesOrder, reader);
                    }
                }
                catch (Exception Ex)
                {
                    ErrorHandler EH = new ErrorHandler(Ex);
                    EH.ShowDialog();
                    EH.Dispose();
                }

                finally
                {
                    if (reader != null)
                    {
                        reader.Close();
                        reader.Dispose();
                    }
                    if (conn != null)
                    {
                        conn.Close();
                        conn.Dispose();
                    }
                }

                return oSalesOrder;
            }
        }

        /// <summary>
        /// Copies values from the current reader row into oSalesOrder, but only for columns that
        /// are present and not NULL, so result sets with fewer columns still fill what they can.
        /// The QuoteID branch loads the line items through GetLineItemsForQuote on a separate
        /// connection while this reader stays open. Exceptions from unzipping or parsing reach the
        /// caller's catch.
        /// </summary>
        private void FillSalesOrder(SalesOrder oSalesOrder, SqlDataReader oReader)
        {
            List<string> cols = GetColumnsFromSqlDataReader(oReader);

            if (cols.Contains("QuoteID") && oReader["QuoteID"] != DBNull.Value)
            {
                oSalesOrder.QuoteID = (Guid)oReader["QuoteID"];
                oSalesOrder.LineItems = GetLineItemsForQuote(oSalesOrder.QuoteID);
            }

            if (cols.Contains("QuoteNumber") && oReader["QuoteNumber"] != DBNull.Value)
                oSalesOrder.SalesOrderNumber = Convert.ToString(oReader["QuoteNumber"]);

            if (cols.Contains("PONumber") && oReader["PONumber"] != DBNull.Value)
                oSalesOrder.PurchaseOrderNumber = Convert.ToString(oReader["PONumber"]);

            if (cols.Contains("QuoteHeaderComp") && oReader["QuoteHeaderComp"] != DBNull.Value)
            {
                // The compressed header is unzipped once, and the same XML text is parsed twice:
                // once for ship-to and once for bill-to.
                string szXml = ZALDETIA.CommonLibrary.Zip.UnZipData((byte[])oReader["QuoteHeaderComp"]);
                oSalesOrder.ShipTo = ParseShippingFromQuoteHeader(szXml);
                oSalesOrder.BillTo = ParseBillingFromQuoteHeader(szXml);
            }

            // QuoteStatus and ManufacturingStatus are cast from integers without a range check; a
            // number that is not defined becomes an enum value with no name.
            if (cols.Contains("QuoteStatus") && oReader["QuoteStatus"] != DBNull.Value)
                oSalesOrder.QuoteStatus = (QuoteStatus)Convert.ToInt32(oReader["QuoteStatus"]);

            if (cols.Contains("ManufacturingStatus") && oReader["ManufacturingStatus"] != DBNull.Value)
                oSalesOrder.ManufacturingStatus = (ScheduledStatus)Convert.ToInt32(oReader["ManufacturingStatus"]);

            if (cols.Contains("RetentionBillDate") && oReader["RetentionBillDate"] != DBNull.Value)
                oSalesOrder.RetentionBillDate = Convert.ToDateTime(oReader["RetentionBillDate"]);
        }

        /// <summary>
        /// Returns the ship-to contact from Shipping/ShippingAddress under the header's root
        /// element, or null when the root, Shipping or ShippingAddress is missing. Each field
        /// element holds its value in its first attribute, which GetAttrValue reads. A missing
        /// field element leaves that ContactInfo property unset. Malformed XML throws from LoadXml.
        /// </summary>
        private ContactInfo ParseShippingFromQuoteHeader(string sXML)
        {
            ContactInfo oShipTo = null;
            XmlDocument doc = new XmlDocument();
            XmlNode node;

            doc.LoadXml(sXML);

            XmlNode root = doc.DocumentElement;

            if (root != null)
            {
                // SelectSingleNode with a plain name matches only direct children, and names are
                // compared case-sensitively.
                XmlNode ShippingNode = root.SelectSingleNode("Shipping");

                if (ShippingNode != null)
                {
                    XmlNode ShippingAddressNode = ShippingNode.SelectSingleNode("ShippingAddress");
                    if (ShippingAddressNode != null)
                    {
                        oShipTo = new ContactInfo();

                        node = ShippingAddressNode.SelectSingleNode("name");
                        if (node != null)
                            oShipTo.Name = this.GetAttrValue(node, 0);

                        node = ShippingAddressNode.SelectSingleNode("address1");
                        if (node != null)
                            oShipTo.Address1 = this.GetAttrValue(node, 0);

                        node = ShippingAddressNode.SelectSingleNode("address2");
                        if (node != null)
                            oShipTo.Address2 = this.GetAttrValue(node, 0);

                        node = ShippingAddressNode.SelectSingleNode("address3");
                        if (node != null)
                            oShipTo.Address3 = this.GetAttrValue(node, 0);

                        node = ShippingAddressNode.SelectSingleNode("city");
                        if (node != null)
                            oShipTo.City = this.GetAttrValue(node, 0);

                        node = ShippingAddressNode.SelectSingleNode("state");
                        if (node != null)
                            oShipTo.State = this.GetAttrValue(node, 0);

                        node = ShippingAddressNode.SelectSingleNode("zip");
                        if (node != null)
                            oShipTo.ZipCode = this.GetAttrValue(node, 0);

                        node = ShippingAddressNode.SelectSingleNode("phone");
                        if (node != null)
                            oShipTo.Phone = this.GetAttrValue(node, 0);

                        node = ShippingAddressNode.SelectSingleNode("fax");
                        if (node != null)
                            oShipTo.Fax = this.GetAttrValue(node, 0);
                    }
                }
            }

            return oShipTo;
        }

        /// <summary>
        /// Works like ParseShippingFromQuoteHeader but reads Billing/BillingAddress; the local
        /// named ShippingNode holds the Billing element.
        /// </summary>
        private ContactInfo ParseBillingFromQuoteHeader(string sXML)
        {
            ContactInfo oBillTo = null;
            XmlDocument doc = new XmlDocument();
            XmlNode node;

            doc.LoadXml(sXML);

            XmlNode root = doc.DocumentElement;

            if (root != null)
            {
                XmlNode ShippingNode = root.SelectSingleNode("Billing");

                if (ShippingNode != null)
                {
                    XmlNode BillingAddressNode = ShippingNode.SelectSingleNode("BillingAddress");
                    if (BillingAddressNode != null)
                    {
                        oBillTo = new ContactInfo();

                        node = BillingAddressNode.SelectSingleNode("name");
                        if (node != null)
                            oBillTo.Name = this.GetAttrValue(node, 0);

                        node = BillingAddressNode.SelectSingleNode("address1");
                        if (node != null)
                            oBillTo.Address1 = this.GetAttrValue(node, 0);

                        node = BillingAddressNode.SelectSingleNode("address2");
                        if (node != null)
                            oBillTo.Address2 = this.GetAttrValue(node, 0);

                        node = BillingAddressNode.SelectSingleNode("address3");
                        if (node != null)
                            oBillTo.Address3 = this.GetAttrValue(node, 0);

                        node = BillingAddressNode.SelectSingleNode("city");
                        if (node != null)
                            oBillTo.City = this.GetAttrValue(node, 0);

                        node = BillingAddressNode.SelectSingleNode("state");
                        if (node != null)
                            oBillTo.State = this.GetAttrValue(node, 0);

                        node = BillingAddressNode.SelectSingleNode("zip");
                        if (node != null)
                            oBillTo.ZipCode = this.GetAttrValue(node, 0);

                        node = BillingAddressNode.SelectSingleNode("phone");
                        if (node != null)
                            oBillTo.Phone = this.GetAttrValue(node, 0);

                        node = BillingAddressNode.SelectSingleNode("fax");
                        if (node != null)
                            oBillTo.Fax = this.GetAttrValue(node, 0);

                    }
                }

            }

            return oBillTo;
        }

        /// <summary>
        /// Returns the value of the attribute at index Count, or null when the node has no
        /// attributes. Every caller passes 0, which the Count &gt; 0 check guarantees exists. The
        /// attribute's name is not checked, so whichever attribute comes first supplies the value.
        /// </summary>
        private string GetAttrValue(XmlNode node, int Count)
        {
            XmlNamedNodeMap NamedNodeMap = node.Attributes;
            if (NamedNodeMap.Count > 0)
            {
                return NamedNodeMap.Item(Count).Value;
            }

            return null;

        }

        /// <summary>
        /// Returns one LineItem per row of GetLineItemsForQuoteFENMERO for the quote; each is
        /// filled by FillLineItem with false as its third argument. On an exception the dialog is
        /// shown and the items read so far are returned. The lock on the instance serializes calls
        /// with GetSalesOrderNumBased and lets the nested call from FillSalesOrder in on the same
        /// thread.
        /// </summary>
        public List<LineItem> GetLineItemsForQuote(Guid QuoteID)
        {

            lock (this)
            {
                SqlConnection SQLConn = null;
                SqlCommand SQLComm = null;
                List<LineItem> ReturnedLineItems = new List<LineItem>();
                SqlDataReader reader = null;
                try
                {
                    SQLConn = this.GetFENMEROConn();

                    SQLComm = new SqlCommand("GetLineItemsForQuoteFENMERO", SQLConn);
                    // The quote id is passed as a UniqueIdentifier here, unlike the VarChar line
                    // item id sent by GetLineItemAssemblyStatus.
                    CreateParams(ref SQLComm, "@QuoteID", SqlDbType.UniqueIdentifier, QuoteID);

                    SQLComm.CommandType = CommandType.StoredProcedure;
                    SetCommandTimeOut(ref SQLComm);
                    reader = SQLComm.ExecuteReader();

                    while (reader.Read())
                    {
                        LineItem li = new LineItem();
                        FillLineItem(li, reader, false);
                        ReturnedLineItems.Add(li);
                    }// end while
                }
                catch (Exception Ex)
                {
                    ErrorHandler EH = new ErrorHandler(Ex);
                    EH.ShowDialog();
                    EH.Dispose();
                }
                finally
                {
                    if (reader != null)
                        reader.Close();
                    if (SQLConn != null)
                    {
                        SQLConn.Close();
                        SQLConn.Dispose();
                    }
                }
                return ReturnedLineItems;
            }
        }

        #endregion

    }
}
