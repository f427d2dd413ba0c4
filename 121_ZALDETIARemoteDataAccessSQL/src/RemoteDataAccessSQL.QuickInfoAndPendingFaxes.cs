/*
 * Reads fax queue entries and quote summaries from SQL Server into the shared data objects. Each
 * method builds its SQL text by joining strings, opens its own connection, reads rows with a
 * SqlDataReader and copies the columns into the objects, skipping nullable columns that hold
 * DBNull so those properties keep their defaults. The fax readers then reuse the still-open
 * connection to attach each entry's secondary list through GetFaxQueueSecondary, which they can do
 * only after their reader has been disposed. GetQuoteQuickInfo runs its query under m_oLockObject
 * and, once the connection is closed, can load child quotes through GetQuoteChildren.
 */
using System;
using System.Text;
using System.Data;
using System.Data.SqlClient;
using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary;
using System.Web.UI.HtmlControls;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL: ARemoteDataAccessSQL
    {
       

        /// <summary>
        /// Loads a fax queue entry. The fax bits are only read when
        /// IncludeFaxData is set, so that they need not be held in memory
        /// or sent over the network when they are not needed.
        /// </summary>
        public FaxQueueData GetFaxQueue_NoBits(Guid ID, bool IncludeFaxData)
        {
            // Starts as an empty object, so if no row matches the ID the caller gets it back with
            // default values rather than null; if several rows matched, each one would overwrite
            // the fields and the last row read would win.
            FaxQueueData data = new FaxQueueData();
            
            StringBuilder query = new StringBuilder();
            query.Append("SELECT ID,ParentID,ParentIDType,");
            // The column and its trailing comma are added together, so the select list stays valid
            // either way: with the flag it reads "ParentIDType,FaxData,FaxDataType", and without
            // it "ParentIDType,FaxDataType".
            if (IncludeFaxData)
            {
                query.Append("FaxData,");
            }
            query.Append("FaxDataType,FaxSource,FaxStatus,QueueDate,SentDate,ErrorMessage,SubmitterUserID,IntegrationID,FaxNumber,EmailAddress,TryCount,Locked,Header,FileName,EmailAddressFrom,FaxNumberFrom,HoldDate FROM FaxQueue WHERE ID='");
            
            // Guid.ToString() gives the hyphenated 36-character form, which the surrounding quotes
            // turn into a string literal that SQL Server compares against the ID column.
            query.Append(ID.ToString());
            query.Append("'");

            // The connection stays open after the reader block ends so that GetFaxQueueSecondary
            // can reuse it below.
            using (SqlConnection conn = new SqlConnection(m_sDatabaseConnection))
            {
                conn.Open();
                using(SqlCommand cmd = new SqlCommand(query.ToString(), conn))
                {
                    cmd.CommandTimeout = CommandTimeOut;
                    cmd.CommandType = CommandType.Text;
                    using(SqlDataReader results = cmd.ExecuteReader())
                    {
                        while (results.Read())
                        {
                            if (IncludeFaxData)
                            {
                                // This column has no DBNull check, so every row read with
                                // IncludeFaxData set must hold bytes; the stored bytes are passed
                                // through Zip.UnZipDataByte before being kept.
                                data.FaxData = CommonLibrary.Zip.UnZipDataByte((byte[])results["FaxData"]);
                            }
                            // The columns read without a DBNull check are treated as required: a
                            // NULL in any of them makes the cast throw InvalidCastException. The
                            // enum casts are unboxing conversions, so they work only if the
                            // column's boxed type matches the enum's underlying type.
                            data.ID = ((Guid)results["ID"]);
                            if (results["ParentID"] != System.DBNull.Value)
                            {
                                data.ParentID = ((Guid)results["ParentID"]);
                            }
                            if (results["ParentIDType"] != System.DBNull.Value)
                            {
                                data.FaxDataParentIDType = ((CommonLibrary.FaxDataParentIDTypes)results["ParentIDType"]);
                            }
                            data.FaxDataType = ((CommonLibrary.FaxDataTypes)results["FaxDataType"]);
                            data.FaxDataSource = ((CommonLibrary.FaxDataSources)results["FaxSource"]);
                            data.FaxStatus = ((CommonLibrary.FaxStatuses)results["FaxStatus"]);
                            data.QueueDate = ((System.DateTime)results["QueueDate"]);
                            data.SubmitterUserID = ((Guid)results["SubmitterUserID"]);
                            data.TryCount = ((int)results["TryCount"]);
                            if (results["Header"] != System.DBNull.Value)
                            {
                                data.Header = ((string)results["Header"]);
                            }
                            if (results["SentDate"] != System.DBNull.Value)
                            {
                                data.SentDate = ((DateTime)results["SentDate"]);
                            }
                            if (results["ErrorMessage"] != System.DBNull.Value)
                            {
                                data.ErrorMessage = ((string)results["ErrorMessage"]);
                            }
                            if (results["IntegrationID"] != System.DBNull.Value)
                            {
                                // Convert.ToString is used here instead of a cast, so the value is
                                // turned into text whatever type the column holds.
                                data.IntegrationID = Convert.ToString(results["IntegrationID"]);
                            }
                            if (results["FaxNumber"] != System.DBNull.Value)
                            {
                                data.FaxNumber = ((string)results["FaxNumber"]);
                            }
                            if (results["EmailAddress"] != System.DBNull.Value)
                            {
                                data.Email = ((string)results["EmailAddress"]);
                            }
                            if (results["EmailAddressFrom"] != System.DBNull.Value)
                            {
                                data.EmailAddressFrom = ((string)results["EmailAddressFrom"]);
                            }
                            if (results["FaxNumberFrom"] != System.DBNull.Value)
                            {
                                data.FaxNumberFrom = ((string)results["FaxNumberFrom"]);
                            }

                        }
                    }
                }

                // This runs only after the reader's using block has disposed it, because SqlClient
                // normally refuses a second command on a connection that still has an open reader.
                // When no row was found, it is called with whatever ID the empty object holds, not
                // the requested one.
                data.FaxQueueSecondaryList = GetFaxQueueSecondary(data.ID, conn);
            }

            return data;
        }
        /// <summary>
        /// Returns every outbound fax with the given status; a ParentID of Guid.Empty drops the
        /// parent filter, so faxes from all parents are listed. Each entry comes back without
        /// FaxData and with its secondary list attached.
        /// </summary>
        public FaxQueueDataList GetPendingOutBoundFaxes(Guid ParentID, FaxStatuses status)
        {
            FaxQueueDataList list = new FaxQueueDataList();

            string theQuery;

            if (ParentID != System.Guid.Empty)
            {
                // The enums are written into the SQL as their integer values. For example, a
                // status whose value is 2 makes the text end in "and FaxStatus = 2".
                theQuery = "Select ID, ParentID, ParentIDType, FaxDataType, FaxSource, FaxStatus, QueueDate, SentDate, ErrorMessage, SubmitterUserID, IntegrationID, FaxNumber, EmailAddress, TryCount, Locked, header, FaxNumberFrom, EmailAddressFrom from FaxQueue where ParentID = '" + ParentID.ToString() + "' and FaxSource = " + Convert.ToInt32(FaxDataSources.Outbound).ToString() + " and FaxStatus = " + Convert.ToInt32(status).ToString();
            }
            else
            {
                theQuery = "Select ID, ParentID, ParentIDType, FaxDataType, FaxSource, FaxStatus, QueueDate, SentDate, ErrorMessage, SubmitterUserID, IntegrationID, FaxNumber, EmailAddress, TryCount, Locked, header, FaxNumberFrom, EmailAddressFrom from FaxQueue where FaxSource = " + Convert.ToInt32(FaxDataSources.Outbound).ToString() + " and FaxStatus = " + Convert.ToInt32(status).ToString();
            }

            using (SqlConnection conn = new SqlConnection(m_sDatabaseConnection))
            {
                conn.Open();
                using (SqlCommand cmd = new SqlCommand(theQuery, conn))
                {
                    cmd.CommandTimeout = CommandTimeOut;
                    cmd.CommandType = CommandType.Text;
                    using (SqlDataReader results = cmd.ExecuteReader())
                    {
                        while (results.Read())
                        {
                            // A new object is made for each row, so rows never share state; the
                            // mapping matches GetFaxQueue_NoBits except that FaxData is never
                            // read.
                            FaxQueueData faxData = new FaxQueueData();
                            faxData.ID = ((Guid)results["ID"]);
                            if (results["ParentID"] != System.DBNull.Value)
                            {
                                faxData.ParentID = ((Guid)results["ParentID"]);
                            }
                            if (results["ParentIDType"] != System.DBNull.Value)
                            {
                                faxData.FaxDataParentIDType = ((CommonLibrary.FaxDataParentIDTypes)results["ParentIDType"]);
                            }
                            faxData.FaxDataType = ((CommonLibrary.FaxDataTypes)results["FaxDataType"]);
                            faxData.FaxDataSource = ((CommonLibrary.FaxDataSources)results["FaxSource"]);
                            faxData.FaxStatus = ((CommonLibrary.FaxStatuses)results["FaxStatus"]);
                            faxData.QueueDate = ((System.DateTime)results["QueueDate"]);
                            faxData.SubmitterUserID = ((Guid)results["SubmitterUserID"]);
                            faxData.TryCount = ((int)results["TryCount"]);
                            // The query selects "header" in lower case; the reader's name lookup
                            // falls back to a case-insensitive match, so "Header" still finds it.
                            if (results["Header"] != System.DBNull.Value)
                            {
                                faxData.Header = ((string)results["Header"]);
                            }
                            if (results["SentDate"] != System.DBNull.Value)
                            {
                                faxData.SentDate = ((DateTime)results["SentDate"]);
                            }
                            if (results["ErrorMessage"] != System.DBNull.Value)
                            {
                                faxData.ErrorMessage = ((string)results["ErrorMessage"]);
                            }
                            if (results["IntegrationID"] != System.DBNull.Value)
                            {
                                faxData.IntegrationID = Convert.ToString(results["IntegrationID"]);
                            }
                            if (results["FaxNumber"] != System.DBNull.Value)
                            {
                                faxData.FaxNumber = ((string)results["FaxNumber"]);
                            }
                            if (results["EmailAddress"] != System.DBNull.Value)
                            {
                                faxData.Email = ((string)results["EmailAddress"]);
                            }
                            if (results["FaxNumberFrom"] != System.DBNull.Value)
                            {
                                faxData.FaxNumberFrom = (string)results["FaxNumberFrom"];
                            }
                            if (results["EmailAddressFrom"] != System.DBNull.Value)
                            {
                                faxData.EmailAddressFrom = (string)results["EmailAddressFrom"];
                            }

                            list.Add(faxData);
                        }
                    }


                    // Secondary lists are loaded only after the reader block above has closed.
                    // This costs one extra query per fax on the same connection, so a list of 20
                    // faxes runs 21 queries in all.
                    foreach (FaxQueueData faxData in list)
                    {
                        faxData.FaxQueueSecondaryList = GetFaxQueueSecondary(faxData.ID, conn);
                    }
                }
            }

            return list;
        }

        // The caller passes the FROM, WHERE and ORDER BY part of the statement
        // as a string, to avoid one function per search condition.
        //
        // Because of this, a SQL injection that is not possible in other
        // parts of the DataAccess Layer becomes possible!
        public QuoteLimitedInfoList GetQuoteQueueQuickInfo(int MaxCount, string FromWhereOrder)
        {
            // The caller's text is added straight after the select list, so it must begin with the
            // FROM clause and must name the Quotes table, because every selected column is
            // qualified with "Quotes.".
            QuoteLimitedInfoList a_oList = new QuoteLimitedInfoList();

            string front;

            // A negative MaxCount means no row limit. Zero is not negative, so it gives "SELECT
            // TOP 0" and the list comes back empty.
            if(MaxCount < 0)
            {
                front = "SELECT ";
            }
            else
            {
                // No space is added after the number because the field list starts with one.
                // MaxCount 50 gives "SELECT TOP 50 Quotes.QuoteID, ...".
                front = "SELECT TOP " + MaxCount.ToString();
            }

            string fields = " Quotes.QuoteID, Quotes.QuoteName, Quotes.ProjectName, Quotes.status, Quotes.quotelocation, Quotes.quotenumber, Quotes.errorstatus, Quotes.FlagStatus, Quotes.readonly, Quotes.HasNoManufacturerLines, Quotes.HasLinesThatHaveNotBeenOrdered, Quotes.IsInvoiced, Quotes.ChildType, Quotes.EarliestLRD, Quotes.AllLinesPastLRD, Quotes.ManufacturingStatus, Quotes.PONumber, Quotes.CreationDate, Quotes.QuoteType, Quotes.TotalDealerPrice, Quotes.TotalTwoStepPrice, Quotes.TotalCustomerPrice, ";

            // MAX(1) over a quote with no child rows yields NULL, not 0, so HasChildQuotes is
            // either 1 or NULL and the NULL case leaves the property at its default.
            fields += "HasChildQuotes = (SELECT MAX(1) FROM QuotesToQuotes WHERE QuotesToQuotes.ParentQuoteID = Quotes.QuoteID) ";

            // The field list ends in a space, so a caller string such as "FROM Quotes WHERE ..."
            // can follow it directly.
            fields += ", Quotes.Opportunity ";

            using (SqlConnection conn = new SqlConnection(m_sDatabaseConnection))
            {
                conn.Open();
                SqlCommand cmdGetList = new SqlCommand(front + fields + FromWhereOrder, conn);

                using (SqlDataReader a_oReader = cmdGetList.ExecuteReader())
                {
                    while (a_oReader.Read())
                    {
                        QuoteLimitedInfo a_oQuote = new QuoteLimitedInfo();
                        // QuoteID, Status and QuoteLocation are read without DBNull checks, so a
                        // NULL in any of them throws while the list is being built.
                        a_oQuote.QuoteID = (Guid)a_oReader["QuoteID"];
                        a_oQuote.Status = (CommonLibrary.Quotation.QuoteStatus)a_oReader["Status"];
                        a_oQuote.Location = (CommonLibrary.Quotation.QuoteLocations)a_oReader["QuoteLocation"];

                        if (a_oReader["QuoteName"] != System.DBNull.Value)
                        {
                            a_oQuote.QuoteName = (string)a_oReader["QuoteName"];
                        }

                        if (a_oReader["ProjectName"] != System.DBNull.Value)
                        {
                            a_oQuote.ProjectName = (string)a_oReader["ProjectName"];
                        }

                        if (a_oReader["QuoteNumber"] != System.DBNull.Value)
                        {
                            a_oQuote.QuoteNumber = (string)a_oReader["QuoteNumber"];
                        }

                        if (a_oReader["ErrorStatus"] != System.DBNull.Value)
                        {
                            // Convert.ToInt16 accepts any numeric column type, and the result is
                            // then cast to the QuoteErrors enum.
                            a_oQuote.QuoteError = (CommonLibrary.Quotation.QuoteErrors)((short)(Convert.ToInt16(a_oReader["ErrorStatus"])));
                        }

                        if (a_oReader["FlagStatus"] != System.DBNull.Value)
                        {
                            a_oQuote.QuoteFlag = (CommonLibrary.Quotation.QuoteFlags)(Convert.ToInt32(a_oReader["FlagStatus"]));
                        }

                        if (a_oReader["ReadOnly"] != System.DBNull.Value)
                        {
                            // The value is unboxed as int before the conversion, so a ReadOnly
                            // column of another type, such as bit, makes the cast throw; any
                            // non-zero int means true.
                            a_oQuote.ReadOnly = Convert.ToBoolean((int)a_oReader["ReadOnly"]);
                        }

                        if (a_oReader["HasLinesThatHaveNotBeenOrdered"] != System.DBNull.Value)
                        {
                            a_oQuote.HasLinesThatHaveNotBeenOrdered = Convert.ToBoolean(a_oReader["HasLinesThatHaveNotBeenOrdered"]);
                        }

                        if (a_oReader["HasNoManufacturerLines"] != System.DBNull.Value)
                        {
                            a_oQuote.HasNoManufacturerLines = Convert.ToBoolean(a_oReader["HasNoManufacturerLines"]);
                        }

                        if (a_oReader["ChildType"] != System.DBNull.Value)
                        {
                            a_oQuote.ChildType = (CommonLibrary.Quotation.ChildQuoteTypes)(Convert.ToInt32(a_oReader["ChildType"]));
                        }

                        if (a_oReader["IsInvoiced"] != System.DBNull.Value)
                        {
                            // The value goes through ToInt32 first, so any non-zero number, or a
                            // bit column, gives true.
                            a_oQuote.Invoiced = Convert.ToBoolean(Convert.ToInt32(a_oReader["IsInvoiced"]));
                        }

                        if (a_oReader["EarliestLRD"] != System.DBNull.Value)
                        {
                            a_oQuote.EarliestLRD = Convert.ToDateTime(a_oReader["EarliestLRD"]);
                        }

                        if (a_oReader["AllLinesPastLRD"] != System.DBNull.Value)
                        {
                            a_oQuote.AllLinesPastLRD = Convert.ToBoolean(a_oReader["AllLinesPastLRD"]);
                        }

                        if (a_oReader["HasChildQuotes"] != System.DBNull.Value)
                        {
                            // Since the subquery returns only 1 or NULL, reaching this line always
                            // sets HasChildQuotes to true.
                            a_oQuote.HasChildQuotes = Convert.ToBoolean(a_oReader["HasChildQuotes"]);
                        }

                        if (a_oReader["ManufacturingStatus"] != System.DBNull.Value)
                        {
                            a_oQuote.ManufacturingStatus = (CommonLibrary.Scheduling.ScheduledStatus)(Convert.ToInt32(a_oReader["ManufacturingStatus"]));
                        }

                        if (a_oReader["PONumber"] != System.DBNull.Value)
                        {
                            a_oQuote.PONumber = (string)a_oReader["PONumber"];
                        }

                        if (a_oReader["CreationDate"] != System.DBNull.Value)
                        {
                            a_oQuote.CreationDate = Convert.ToDateTime(a_oReader["CreationDate"]);
                        }

                        if (a_oReader["QuoteType"] != System.DBNull.Value)
                        {
                            a_oQuote.QuoteType = (CommonLibrary.Quotation.QuoteTypes)(Convert.ToInt32(a_oReader["QuoteType"]));
                        }

                        if (a_oReader["TotalDealerPrice"] != System.DBNull.Value)
                        {
                            a_oQuote.TotalDealerPrice = Convert.ToDouble(a_oReader["TotalDealerPrice"]);
                        }

                        if (a_oReader["TotalTwoStepPrice"] != System.DBNull.Value)
                        {
                            a_oQuote.TotalTwoStepPrice = Convert.ToDouble(a_oReader["TotalTwoStepPrice"]);
                        }

                        if (a_oReader["TotalCustomerPrice"] != System.DBNull.Value)
                        {
                            a_oQuote.TotalCustomerPrice = Convert.ToDouble(a_oReader["TotalCustomerPrice"]);
                        }

                        if (a_oReader["Opportunity"] != System.DBNull.Value)
                        {
                            a_oQuote.OpportunityID = (string)a_oReader["Opportunity"];
                        }

                        // Rows are added in the order the caller's ORDER BY clause gives, or in
                        // whatever order the server returns when there is none.
                        a_oList.Add(a_oQuote);
                    }
                }
            }

            return a_oList;
        }

        /// <summary>
        /// Returns the summary of one quote. AddQuoteChildren asks for its child quotes as well,
        /// but they are loaded only when the quote was found and has children.
        /// </summary>
        public QuoteLimitedInfo GetQuoteQuickInfo(Guid QuoteID, bool AddQuoteChildren)
        {
            QuoteLimitedInfo a_oProject = new QuoteLimitedInfo();
            bool hasSomethingFound = false;

            // The lock serialises this query with any other code on this instance that locks
            // m_oLockObject; the child lookup below runs outside it.
            lock(m_oLockObject)
            {
                using(SqlConnection conn = new SqlConnection(m_sDatabaseConnection))
                {
                    conn.Open();
                    // Unlike GetQuoteQueueQuickInfo, this query leaves out FlagStatus, ChildType,
                    // IsInvoiced, EarliestLRD, AllLinesPastLRD and the two line flags, so those
                    // properties keep their defaults here.
                    using (SqlCommand cmdGetList = new SqlCommand("Select QuoteID, QuoteName, ProjectName, status, quotelocation, quotenumber, errorstatus, readonly, ManufacturingStatus, " +
                        "PONumber, CreationDate, QuoteType, TotalDealerPrice, TotalTwoStepPrice, TotalCustomerPrice, " +
                        "Opportunity, " +
                        "haschildquotes = (SELECT MAX(1) FROM QuotesToQuotes WHERE QuotesToQuotes.ParentQuoteID = Quotes.QuoteID) " +
                        "from Quotes where QuoteID = '" + QuoteID.ToString() + "' order by ProjectName", conn))
                    {
                        cmdGetList.CommandTimeout = CommandTimeOut;
                        cmdGetList.CommandType = CommandType.Text;
                        // Status is preset to None before reading, so a caller can tell that no
                        // quote matched by seeing None together with otherwise default fields.
                        a_oProject.Status = CommonLibrary.Quotation.QuoteStatus.None;
                        using (SqlDataReader a_oReader = cmdGetList.ExecuteReader())
                        {

                            while (a_oReader.Read())
                            {
                                // This flag records that at least one row was read, and it gates
                                // the child lookup after the lock.
                                hasSomethingFound = true;

                                a_oProject.QuoteID = ((Guid)a_oReader["QuoteID"]);

                                if (a_oReader["QuoteName"] != System.DBNull.Value)
                                {
                                    a_oProject.QuoteName = ((string)a_oReader["QuoteName"]);
                                }

                                if (a_oReader["ProjectName"] != System.DBNull.Value)
                                {
                                    a_oProject.ProjectName = ((string)a_oReader["ProjectName"]);
                                }

                                if (a_oReader["QuoteNumber"] != System.DBNull.Value)
                                {
                                    a_oProject.QuoteNumber = ((string)a_oReader["QuoteNumber"]);
                                }

                                if (a_oReader["ErrorStatus"] != System.DBNull.Value)
                                {
                                    a_oProject.QuoteError = (CommonLibrary.Quotation.QuoteErrors)((short)(Convert.ToInt16(a_oReader["ErrorStatus"])));
                                }

                                if (a_oReader["ReadOnly"] != System.DBNull.Value)
                                {
                                    a_oProject.ReadOnly = Convert.ToBoolean((int)a_oReader["ReadOnly"]);
                                }

                                // Status and QuoteLocation are required here: a NULL in either
                                // makes the cast throw.
                                a_oProject.Status = ((CommonLibrary.Quotation.QuoteStatus)a_oReader["Status"]);

                                a_oProject.Location = ((CommonLibrary.Quotation.QuoteLocations)a_oReader["QuoteLocation"]);

                                if (a_oReader["HasChildQuotes"] != System.DBNull.Value)
                                {
                                    a_oProject.HasChildQuotes = Convert.ToBoolean(a_oReader["HasChildQuotes"]);
                                }

                                if (a_oReader["ManufacturingStatus"] != System.DBNull.Value)
                                {
                                    a_oProject.ManufacturingStatus = (CommonLibrary.Scheduling.ScheduledStatus)(Convert.ToInt32(a_oReader["ManufacturingStatus"]));
                                }

                                if(a_oReader["PONumber"] != System.DBNull.Value)
                                {
                                    a_oProject.PONumber = ((string)a_oReader["PONumber"]);
                                }

                                if (a_oReader["CreationDate"] != System.DBNull.Value)
                                {
                                    a_oProject.CreationDate = Convert.ToDateTime(a_oReader["CreationDate"]);
                                }

                                if(a_oReader["QuoteType"] != System.DBNull.Value)
                                {
                                    a_oProject.QuoteType = (CommonLibrary.Quotation.QuoteTypes)(Convert.ToInt32(a_oReader["QuoteType"]));
                                }

                                if(a_oReader["TotalDealerPrice"] != System.DBNull.Value)
                                {
                                    a_oProject.TotalDealerPrice = Convert.ToDouble(a_oReader["TotalDealerPrice"]);
                                }

                                if(a_oReader["TotalTwoStepPrice"] != System.DBNull.Value)
                                {
                                    a_oProject.TotalTwoStepPrice = Convert.ToDouble(a_oReader["TotalTwoStepPrice"]);
                                }

                                if(a_oReader["TotalCustomerPrice"] != System.DBNull.Value)
                                {
                                    a_oProject.TotalCustomerPrice = Convert.ToDouble(a_oReader["TotalCustomerPrice"]);
                                }

                                if(a_oReader["Opportunity"] != System.DBNull.Value)
                                {
                                    a_oProject.OpportunityID = (string)a_oReader["Opportunity"];
                                }
                            }
                        }
                    }
                }
            }

            // All three conditions must hold. For a quote that does not exist, HasChildQuotes
            // keeps its default and hasSomethingFound is false, so no child lookup runs. The
            // lookup happens after the connection has been closed and the lock released.
            if(hasSomethingFound && AddQuoteChildren && a_oProject.HasChildQuotes)
            {
                a_oProject.Children = GetQuoteChildren(QuoteID);
            }

            return a_oProject;
        }



		/// <summary>
		/// Tells whether the reader has a column with exactly the given name by checking each
		/// column in turn. The == comparison is case-sensitive, so "header" does not match a column
		/// named "Header", unlike the reader's indexer. A reader with no fields returns false.
		/// </summary>
		private bool DetermineIfFieldExistsInReader(SqlDataReader reader, string fieldToCheckFor)
		{
			for(int i = 0; i < reader.FieldCount; i++)
			{
				if(reader.GetName(i) == fieldToCheckFor)
				{
					return true;
				}
			}

			return false;
		}
    }
}
