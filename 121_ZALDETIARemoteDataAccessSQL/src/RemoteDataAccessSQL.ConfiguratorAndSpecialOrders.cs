/*
 * Reads special-order lines, special-order quotes, status definitions, client ship addresses,
 * quote IDs, configurator IDs and client details for the configurator from SQL Server. Each public
 * method passes its work to m_oRetry.ExecuteWithRetry as a delegate that receives a SqlConnection,
 * and builds its result inside that delegate. Private overloads take an existing connection, so
 * composite calls such as GetClientInformationPassedToConfigurator run several lookups on one
 * connection. The special-order queries are assembled by string concatenation, and the
 * SwitchToLatestDBSchemaVersion flag chooses between two table layouts. The special-order methods
 * first call GetSpecialOrderStatuses to find the ID of the status named "Error", which they then
 * exclude.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Text;
using System.Web;
using System.Windows.Forms;
using FENMERO.ParadigmSqlRetry.SqlServer;
using ZALDETIA.CommonLibrary;
using ZALDETIA.IDataAccess;
using System.Net.Http;

namespace ZALDETIA.RemoteDataAccessSQL
{
    /// <summary>
    /// Remote data access for using with SQL Server 2000, 2005 and 2008.
    /// </summary>
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        /// <summary>
        /// Get the unit statuses that are in scope based on the auxcriteria
        /// </summary>
        /// <param name="SpecialUnitStatus">ID of the SpecialOrderStatus in the SpecialOrderStatuses table. Can also be -1 for ALL Uncompleted Units</param>
        /// <param name="QuoteNumber"></param>
        /// <param name="SearchCriteria"></param>
        /// <returns></returns>
        public override SpecialOrderDisplayList GetSpecialOrderLinesDynamic(int SpecialUnitStatus, string QuoteNumber, string SearchCriteria,
            bool IncludeClientsTable, string ColumnsFromClientsTable, DateTime[] DateParameters)
        {
            // Without client columns the work is handed to the four-argument overload, which takes
            // no ColumnsFromClientsTable text, so everything below assumes client columns are to
            // be selected and joined.
            if (!IncludeClientsTable)
                return GetSpecialOrderLinesDynamic(SpecialUnitStatus, QuoteNumber, SearchCriteria, DateParameters);

            // Everything that touches the database runs inside this delegate, and the result list
            // is created inside it too, so each run of the delegate starts with an empty list.
            return m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn)
            {
                SpecialOrderDisplayList sub = new SpecialOrderDisplayList();

                // GetSpecialOrderStatuses runs its own ExecuteWithRetry call before this query is
                // built. Lines in the status whose name is "Error" are filtered out by both
                // branches below.
                int errorStatus = GetSpecialOrderStatuses().FindSpecialOrderID("Error");

                // The result of HaveDescriptionColumn decides whether both the plain and
                // compressed description columns are selected, and later how the description is
                // read.
                bool haveColumn = this.HaveDescriptionColumn();

                // ColumnsFromClientsTable is spliced straight into the column list just ahead of
                // further columns, so it needs a trailing comma. The EndsWith check also stops a
                // rerun of this delegate from adding a second comma to the captured parameter. A
                // null value throws NullReferenceException here.
                if (!ColumnsFromClientsTable.EndsWith(","))
                    ColumnsFromClientsTable += ",";

                // The columns read back by name further down (Clientid, LineItemID, MasterNumber,
                // Token and so on) must all appear in this select list. TerritoryID is not listed
                // here, so it must come from ColumnsFromClientsTable.
                String query = "select Lineitems.lineitemid, quotes.quotenumber, quotes.ClientID, lineitems.LineNumber, lineitemmaster.linenumber as masternumber, lineitemmaster.ItemID, lineitems.SpecialOrderStatusID, lineitemmaster.lineitemmasterid, quotes.quoteid, quotes.userid, quotes.SpecialOrderEngineerOnOrder, Quotes.EngineeringDate, Quotes.SpecialOrderAssignedToUserID, Quotes.SpecialOrderOwnerUserID, Quotes.Token, Quotes.OrderDate, Quotes.FirstSentToEngineeringDate, " + ColumnsFromClientsTable;

                // Newer version of database - I do an INNER JOIN and pull the correct SpecialOrderApproval
                if (SwitchToLatestDBSchemaVersion)
                {
                    // In the newer schema the approval, work status and compressed change document
                    // are stored per line in LineItemsSpecialOrderUnit. In the older schema they
                    // live on Lineitems, and the change document there is plain text.
                    query += " LineItemsSpecialOrderUnit.SpecialOrderApproval, LineItemsSpecialOrderUnit.SpecialOrderWorkStatus, LineItemsSpecialOrderUnit.SpecialOrderChangesDocumentComp, ";
                }
                else
                {
                    // Old version of database - the SpecialOrderApproval should be in the Lineitems table
                    query += " Lineitems.SpecialOrderApproval, Lineitems.SpecialOrderChangesDocument, ";
                }

                // allow for backwards compatibility in case column 'Description' doesn't exist
                if (haveColumn)
                {
                    // The column list ends here without a comma because the FROM clause comes
                    // next.
                    query += "lineitems.Description, lineitems.DescriptionComp ";
                }
                else
                {
                    query += "lineitems.DescriptionComp ";
                }

                // In this mode the outer query returns every line of any master that has at least
                // one matching line. The matching is done in a subquery that stays open until the
                // closing parenthesis is added after SearchCriteria.
                if (AppConfig.ShowAllLinesForSpecialOrderLIMsInCustomProcess)
                {
                    // The outer query joins Clients and, in the new schema, uses a LEFT join to
                    // LineItemsSpecialOrderUnit, so sibling lines without a unit row still appear
                    // and their unit columns come back as DBNull.
                    query +=
                        " from lineitems inner join lineitemmaster on lineitemmaster.lineitemmasterid = lineitems.lineitemmasterid inner join quotes on quotes.quoteid = lineitemmaster.quoteid ";
                    query += " LEFT OUTER JOIN Clients ON Clients.ClientID = Quotes.ClientID ";
                    if (SwitchToLatestDBSchemaVersion)
                    {
                        query +=
                            " left JOIN LineItemsSpecialOrderUnit ON LineItemsSpecialOrderUnit.LineItemID = lineitems.lineitemid ";
                    }

                    // The subquery opened here receives the joins and WHERE filters appended
                    // below, so in this mode the filters choose masters and not individual lines.
                    query +=
                        "where lineitems.lineitemmasterid in (select lineitems.lineitemmasterid  from lineitems inner join lineitemmaster on lineitemmaster.lineitemmasterid = lineitems.lineitemmasterid inner join quotes on quotes.quoteid = lineitemmaster.quoteid ";
                }
                else
                {
                    // In the normal mode the FROM clause is the final one and the filters below
                    // apply directly to each returned line.
                    query +=
                        " FROM LineItems INNER JOIN LineItemMaster on LineItemMaster.LineItemMasterID = LineItems.LineItemMasterID INNER JOIN Quotes ON Quotes.QuoteID = LineItemMaster.QuoteID ";
                }

                //Newer database schema ... Join LineItemsSpecialOrderUnit
                if (SwitchToLatestDBSchemaVersion)
                {
                    // This INNER JOIN keeps only lines that have a LineItemsSpecialOrderUnit row.
                    // In show-all mode it sits inside the subquery, so it limits which masters
                    // match, not which sibling lines are shown.
                    query +=
                        " INNER JOIN LineItemsSpecialOrderUnit ON LineItemsSpecialOrderUnit.LineItemID = lineitems.lineitemid ";
                }

                // In show-all mode this is the second Clients join and sits inside the subquery,
                // which lets SearchCriteria refer to Clients columns there as well.
                query += " LEFT OUTER JOIN Clients ON Clients.ClientID = Quotes.ClientID ";

                // A status of -1 selects every special-order line on an ordered quote except lines
                // in the Error status. Any other value selects only lines with exactly that
                // SpecialOrderStatusID.
                if (SpecialUnitStatus == -1) //then they want ALL uncompleted Special Units
                {
                    query += " where Quotes.status = " + Convert.ToInt32(Quotation.QuoteStatus.Ordered).ToString();

                    if (!SwitchToLatestDBSchemaVersion)
                    {
                        // The old schema marks a special unit with either of two flags, while the
                        // new schema checks only SpecialOrderUnitTiny.
                        query += " and (lineitems.SpecialOrderUnit = 1 or lineitems.SpecialOrderUnitTiny = 1) ";
                    }
                    else
                    {
                        query += " and (lineitems.SpecialOrderUnitTiny = 1) ";
                    }

                    query += " and lineitems.SpecialOrderStatusID <> " + errorStatus.ToString();
                }
                else
                {
                    query += " where Quotes.status = " + Convert.ToInt32(Quotation.QuoteStatus.Ordered).ToString();

                    if (!SwitchToLatestDBSchemaVersion)
                    {
                        query += " and (lineitems.SpecialOrderUnit = 1 or lineitems.SpecialOrderUnitTiny = 1) ";
                    }
                    else
                    {
                        query += " and (lineitems.SpecialOrderUnitTiny = 1) ";
                    }

                    // Example: with SpecialUnitStatus 5 and an Error ID of 9 under the new schema,
                    // the clause reads "where Quotes.status = <Ordered as int> and
                    // (lineitems.SpecialOrderUnitTiny = 1) and lineitems.SpecialOrderStatusID = 5
                    // and lineitems.SpecialOrderStatusID <> 9".
                    query += " and lineitems.SpecialOrderStatusID = " + SpecialUnitStatus.ToString() + " and lineitems.SpecialOrderStatusID <> " + errorStatus.ToString();
                }

                // A null or empty QuoteNumber adds no filter. Otherwise the text goes through
                // MakeSQLStatementSafeNoQuotes and then MakeSQLStatementForWildCardSearch before
                // it is placed in quotes after LIKE.
                if (QuoteNumber != null && QuoteNumber.Length > 0)
                {
                    query += " AND quotes.quotenumber like '" + SQLHelper.MakeSQLStatementForWildCardSearch(SQLHelper.MakeSQLStatementSafeNoQuotes(QuoteNumber)) + "'";
                }

                // SearchCriteria is appended unchanged after the WHERE clause, so it has to begin
                // with its own connector such as " AND ". It is also where the @Start/@End date
                // parameters added below are referenced.
                query += SearchCriteria;

                if (AppConfig.ShowAllLinesForSpecialOrderLIMsInCustomProcess)
                {
                    // This parenthesis closes the show-all subquery, so the ORDER BY that follows
                    // applies to the outer query.
                    query += ") ";
                }

                // Rows are ordered by quote number, then master line number, then line number, and
                // the list is filled in that order.
                query += " order by quotes.quotenumber, lineitemmaster.linenumber, lineitems.linenumber";

                using (SqlCommand objLinesSQL = new SqlCommand(query, conn))
                {
                    objLinesSQL.CommandTimeout = CommandTimeOut;
                    objLinesSQL.CommandType = CommandType.Text;

                    // When DateParameters is not null it must have at least six entries, in the
                    // order start/end creation date, start/end engineering date, start/end
                    // first-engineering date. An entry equal to DateTime.MinValue means that bound
                    // is unset, and its parameter is not added.
                    if (DateParameters != null)
                    {
                        if (DateParameters[0] != DateTime.MinValue) // @StartCreationDate
                            objLinesSQL.Parameters.Add(new SqlParameter("@StartCreationDate", DateParameters[0]));

                        if (DateParameters[1] != DateTime.MinValue)//@EndCreationDate
                            objLinesSQL.Parameters.Add(new SqlParameter("@EndCreationDate", DateParameters[1]));

                        if (DateParameters[2] != DateTime.MinValue)//@StartEngineeringDate
                            objLinesSQL.Parameters.Add(new SqlParameter("@StartEngineeringDate", DateParameters[2]));

                        if (DateParameters[3] != DateTime.MinValue)//@EndEngineeringDate
                            objLinesSQL.Parameters.Add(new SqlParameter("@EndEngineeringDate", DateParameters[3]));

                        if (DateParameters[4] != DateTime.MinValue)//@StartFirstEngineeringDate
                            objLinesSQL.Parameters.Add(new SqlParameter("@StartFirstEngineeringDate", DateParameters[4]));

                        if (DateParameters[5] != DateTime.MinValue)//@EndFirstEngineeringDate
                            objLinesSQL.Parameters.Add(new SqlParameter("@EndFirstEngineeringDate", DateParameters[5]));
                    }

                    using (SqlDataReader objQuoteLinesReader = objLinesSQL.ExecuteReader())
                    {
                        while (objQuoteLinesReader.Read())
                        {
                            SpecialOrderDisplay orderDisplay = new SpecialOrderDisplay();
                            // These columns are cast directly with no DBNull check. A null
                            // ClientID, line ID, master ID, numbers, quote ID, quote number or
                            // UserID would make the cast throw InvalidCastException.
                            orderDisplay.ClientID = (Guid)objQuoteLinesReader["Clientid"];
                            orderDisplay.LineItemID = (Guid)objQuoteLinesReader["LineItemID"];
                            orderDisplay.LineItemMasterID = (Guid)objQuoteLinesReader["LineItemMasterID"];
                            orderDisplay.LineNumber = (int)objQuoteLinesReader["LineNumber"];
                            orderDisplay.MasterNumber = (int)objQuoteLinesReader["MasterNumber"];
                            orderDisplay.QuoteID = (Guid)objQuoteLinesReader["QuoteID"];
                            orderDisplay.QuoteNumber = (string)objQuoteLinesReader["QuoteNumber"];
                            orderDisplay.UserID = (Guid)objQuoteLinesReader["UserID"];
                            // Nullable columns are copied only when they hold a value; otherwise
                            // the property keeps whatever default SpecialOrderDisplay gives it.
                            if (objQuoteLinesReader["ItemID"] != DBNull.Value)
                            {
                                orderDisplay.ItemID = (int)objQuoteLinesReader["ItemID"];
                            }
                            if (objQuoteLinesReader["FirstSentToEngineeringDate"] != DBNull.Value)
                            {
                                orderDisplay.FirstSentToEngineeringDate = Convert.ToDateTime(objQuoteLinesReader["FirstSentToEngineeringDate"]);
                            }

                            // Stats info
                            if (objQuoteLinesReader["TerritoryID"] != DBNull.Value)
                            {
                                // The reader indexer throws IndexOutOfRangeException if
                                // TerritoryID is not among the columns selected through
                                // ColumnsFromClientsTable.
                                orderDisplay.TerritoryID = (string)objQuoteLinesReader["TerritoryID"];
                            }
                            if (objQuoteLinesReader["EngineeringDate"] != DBNull.Value)
                            {
                                orderDisplay.EngineeringDate = Convert.ToDateTime(objQuoteLinesReader["EngineeringDate"]);
                            }
                            if (objQuoteLinesReader["OrderDate"] != DBNull.Value)
                            {
                                orderDisplay.OrderDate = Convert.ToDateTime(objQuoteLinesReader["OrderDate"]);
                            }

                            if (objQuoteLinesReader["SpecialOrderAssignedToUserID"] != DBNull.Value)
                                orderDisplay.AssignedToUserID = (Guid)objQuoteLinesReader["SpecialOrderAssignedToUserID"];
                            if (objQuoteLinesReader["SpecialOrderOwnerUserID"] != DBNull.Value)
                                orderDisplay.OwnerUserID = (Guid)objQuoteLinesReader["SpecialOrderOwnerUserID"];
                            // Token and OrderPending get explicit fallbacks, String.Empty and
                            // false, when the column is null.
                            if (objQuoteLinesReader["Token"] != DBNull.Value)
                                orderDisplay.Token = objQuoteLinesReader["Token"].ToString();
                            else
                                orderDisplay.Token = String.Empty;
                            if (objQuoteLinesReader["SpecialOrderEngineerOnOrder"] != DBNull.Value)
                                orderDisplay.OrderPending = Convert.ToBoolean(objQuoteLinesReader["SpecialOrderEngineerOnOrder"]);
                            else
                                orderDisplay.OrderPending = false;

                            // The work status below is read only under the new schema, where the
                            // column is selected. It is parsed from its text as an int and cast to
                            // SpecialOrderWorkStatuses, with 0 as the fallback for null or the old
                            // schema.
                            if (objQuoteLinesReader["SpecialOrderStatusID"] != DBNull.Value)
                                orderDisplay.SpecialOrderStatusID = (int)objQuoteLinesReader["SpecialOrderStatusID"];

                            // if using the newer version of database, get the work status
                            if (SwitchToLatestDBSchemaVersion && objQuoteLinesReader["SpecialOrderWorkStatus"] != DBNull.Value)
                                orderDisplay.SpecialOrderWorkStatus = (Quotation.SpecialOrderWorkStatuses)int.Parse(objQuoteLinesReader["SpecialOrderWorkStatus"].ToString());
                            else
                                orderDisplay.SpecialOrderWorkStatus = 0;

                            // The approval column is converted with Convert.ToInt32 in the old
                            // schema and with Convert.ToInt16 in the new one. Under the new schema
                            // a value outside the Int16 range throws OverflowException.
                            if (objQuoteLinesReader["SpecialOrderApproval"] != DBNull.Value)
                            {
                                if (!SwitchToLatestDBSchemaVersion)
                                {
                                    orderDisplay.Approval = Convert.ToInt32(objQuoteLinesReader["SpecialOrderApproval"]);
                                }
                                else
                                {
                                    orderDisplay.Approval =
                                        (int)Convert.ToInt16(objQuoteLinesReader["SpecialOrderApproval"]);
                                }
                            }

                            // if using the earlier version of database, column name is Description
                            if (haveColumn)
                            {
                                // The compressed DescriptionComp is preferred and unpacked with
                                // Zip.UnZipData. The plain Description column is used only when
                                // the compressed one is null and the column exists.
                                if (objQuoteLinesReader["DescriptionComp"] != DBNull.Value)
                                    orderDisplay.Description = Zip.UnZipData((byte[])objQuoteLinesReader["DescriptionComp"]);
                                else if (objQuoteLinesReader["Description"] != DBNull.Value)
                                    orderDisplay.Description = (String)objQuoteLinesReader["Description"];
                            }
                            else
                            {
                                if (objQuoteLinesReader["DescriptionComp"] != DBNull.Value)
                                {
                                    orderDisplay.Description = Zip.UnZipData((byte[])objQuoteLinesReader["DescriptionComp"]);
                                }
                            }
                            // The change document comes compressed from LineItemsSpecialOrderUnit
                            // in the new schema and as plain text from Lineitems in the old one.
                            // It ends up in UserComments.
                            if (SwitchToLatestDBSchemaVersion)
                            {
                                if (objQuoteLinesReader["SpecialOrderChangesDocumentComp"] != DBNull.Value)
                                    orderDisplay.UserComments = Zip.UnZipData((byte[])objQuoteLinesReader["SpecialOrderChangesDocumentComp"]);
                            }
                            else
                            {
                                if (objQuoteLinesReader["SpecialOrderChangesDocument"] != DBNull.Value)
                                {
                                    orderDisplay.UserComments = objQuoteLinesReader["SpecialOrderChangesDocument"].ToString();
                                }
                            }
                            // Each row becomes one entry, so in show-all mode the list also holds
                            // sibling lines that did not match the filters themselves.
                            sub.Add(orderDisplay);
                        }
                    }
                }
                return sub;
            });
        }

        /// <summary>
        /// Get the quote statuses that are in scope based on the auxcriteria
        /// </summary>
        /// <param name="SpecialUnitStatus">ID of the SpecialOrderStatu in the SpecialOrderStatuses table.</param>
        /// <param name="QuoteNumber"></param>
        /// <returns></returns>
        public override SpecialOrderDisplayList GetSpecialOrderQuotesDynamic(int SpecialUnitStatus, string QuoteNumber)
        {
            // Returns quote-level special-order entries whose QuoteSpecialOrderUnit status equals
            // SpecialUnitStatus. Unlike the line method, -1 gets no special handling here and
            // matches only a status ID of -1.
            return m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn)
            {
                SpecialOrderDisplayList sub = new SpecialOrderDisplayList();

                // The status list is fetched once here and used to find the ID of the status named
                // "Error".
                Quotation.SpecialOrderStatusList statuses = GetSpecialOrderStatuses();

                int errorStatus = statuses.FindSpecialOrderID("Error");
                int defaultCustomStatus = statuses.DefaultStatusID(Quotation.SpecialOrderTypes.Quote);
                int finalStatus = statuses.FinalStatusID;

                string query =
                    "SELECT Quotes.QuoteNumber, Quotes.ClientID, Quotes.QuoteID, Quotes.UserID, Quotes.QuoteName, Quotes.EngineeringDate, Quotes.FirstSentToEngineeringDate, ";
                query += "QuoteSpecialOrderUnit.SpecialOrderStatusID, QuoteSpecialOrderUnit.SpecialOrderWorkStatus ";
                query +=
                    "FROM Quotes INNER JOIN QuoteSpecialOrderUnit ON QuoteSpecialOrderUnit.QuoteID = Quotes.QuoteID ";

                // The unqualified Status column here refers to Quotes.Status, and only ordered
                // quotes are kept.
                query += " WHERE Status = " + Convert.ToInt32(Quotation.QuoteStatus.Ordered).ToString();

                // Special Order - or customer requested review (either unit status, or the SpecialReview flag)
                query +=
                    @" AND (QuoteSpecialOrderUnit.SpecialOrderQuote = 1 OR QuoteSpecialOrderUnit.SpecialOrderUserRequestedReview = 1) ";

                // A quote qualifies if it is flagged as a special order or a user asked for a
                // review, and its status is the requested one but not Error.
                query += " AND QuoteSpecialOrderUnit.SpecialOrderStatusID = " + SpecialUnitStatus.ToString() +
                         " AND QuoteSpecialOrderUnit.SpecialOrderStatusID <> " + errorStatus.ToString();

                if (QuoteNumber != null && QuoteNumber.Length > 0)
                {
                    query += " AND quotes.quotenumber like '" + SQLHelper.MakeSQLStatementForWildCardSearch(SQLHelper.MakeSQLStatementSafeNoQuotes(QuoteNumber)) + "'";
                }

                query += " ORDER BY Quotes.QuoteNumber";

                using (SqlCommand cmd = new SqlCommand(query, conn))
                {
                    cmd.CommandTimeout = CommandTimeOut;
                    cmd.CommandType = CommandType.Text;
                    using (SqlDataReader rdr = cmd.ExecuteReader())
                    {
                        while (rdr.Read())
                        {
                            // Every column is null-checked before use, so a null value leaves that
                            // property at its default instead of throwing.
                            SpecialOrderDisplay nextOrderDisplay = new SpecialOrderDisplay();
                            if (rdr["Clientid"] != DBNull.Value)
                            {
                                nextOrderDisplay.ClientID = (Guid)rdr["Clientid"];
                            }
                            if (rdr["QuoteID"] != DBNull.Value)
                            {
                                nextOrderDisplay.QuoteID = (Guid)rdr["QuoteID"];
                            }
                            if (rdr["QuoteNumber"] != DBNull.Value)
                            {
                                nextOrderDisplay.QuoteNumber = rdr["QuoteNumber"].ToString();
                            }

                            if (rdr["SpecialOrderStatusID"] != DBNull.Value)
                                nextOrderDisplay.SpecialOrderStatusID = (int)rdr["SpecialOrderStatusID"];

                            // The work status goes through text and int.Parse and is then cast to
                            // the enum, with 0 when the column is null.
                            if (rdr["SpecialOrderWorkStatus"] != DBNull.Value)
                                nextOrderDisplay.SpecialOrderWorkStatus =
                                    (Quotation.SpecialOrderWorkStatuses)int.Parse(
                                        rdr["SpecialOrderWorkStatus"].ToString());
                            else
                                nextOrderDisplay.SpecialOrderWorkStatus = 0;

                            if (rdr["UserID"] != DBNull.Value)
                            {
                                nextOrderDisplay.UserID = (Guid)rdr["UserID"];
                            }
                            if (rdr["QuoteName"] != DBNull.Value)
                            {
                                // There is no line description at the quote level, so the quote
                                // name is used as the Description.
                                nextOrderDisplay.Description = rdr["QuoteName"].ToString();
                            }
                            if (rdr["FirstSentToEngineeringDate"] != DBNull.Value)
                            {
                                nextOrderDisplay.FirstSentToEngineeringDate = Convert.ToDateTime(rdr["FirstSentToEngineeringDate"]);
                            }
                            if (rdr["EngineeringDate"] != DBNull.Value)
                            {
                                nextOrderDisplay.EngineeringDate = Convert.ToDateTime(rdr["EngineeringDate"]);
                            }
                            //Some defaults
                            nextOrderDisplay.LineItemID = Guid.Empty;
                            // Empty line IDs and line numbers of -1 mark this entry as a whole
                            // quote rather than a line, so code reading a mixed list can tell them
                            // apart.
                            nextOrderDisplay.LineItemMasterID = Guid.Empty;
                            nextOrderDisplay.LineNumber = -1;
                            nextOrderDisplay.MasterNumber = -1;

                            sub.Add(nextOrderDisplay);
                        }
                    }
                }
                return sub;
            });
        }

        /// <summary>
        /// Returns the list of possible statuses. The index of each
        /// item is used as a status indicator.
        /// </summary>
        /// <returns></returns>
        public override Quotation.SpecialOrderStatusList GetSpecialOrderStatuses()
        {
            // Loads every row of SpecialOrderStatuses, sorted by Name. Both special-order query
            // methods call this first, so each of them makes at least one extra round trip.
            return m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn)
            {
                Quotation.SpecialOrderStatusList list = new Quotation.SpecialOrderStatusList();
                using (
                    SqlCommand cmd = new SqlCommand("SELECT ID, Name, DefaultFor, IsFinal FROM SpecialOrderStatuses ORDER BY Name", conn))
                {
                    cmd.CommandType = CommandType.Text;
                    cmd.CommandTimeout = CommandTimeOut;
                    using (SqlDataReader rdr = cmd.ExecuteReader())
                    {
                        while (rdr.Read())
                        {
                            Quotation.SpecialOrderStatusDynamic specialOrderStatus = new Quotation.SpecialOrderStatusDynamic();
                            // ID and Name are read by ordinal with typed getters, which throw on
                            // DBNull, so both columns must be non-null.
                            specialOrderStatus.ID = rdr.GetInt32(0);
                            specialOrderStatus.Name = rdr.GetString(1);

                            // A null IsFinal or DefaultFor leaves the property at its default.
                            // DefaultFor holds an integer that is cast to SpecialOrderTypes.
                            if (rdr["IsFinal"] != DBNull.Value)
                                specialOrderStatus.IsFinal = Convert.ToBoolean(rdr["IsFinal"]);

                            if (rdr["DefaultFor"] != DBNull.Value)
                                specialOrderStatus.DefaultFor = (Quotation.SpecialOrderTypes)Convert.ToInt32(rdr["DefaultFor"]);

                            list.Add(specialOrderStatus);
                        }
                    }
                }
                return list;
            });
        }
        
        /// <summary>
        /// Get the client addresses for one Client
        /// </summary>
        /// <param name="ClientID"></param>
        /// <returns></returns>
        public override DataSet GetClientAddressList(Guid ClientID)
        {
            // Returns a DataSet with one table named ClientsShipAddresses holding the client's
            // ship addresses sorted by Name. A client with no addresses gets an empty table.
            return m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn)
            {
                DataSet objAddressSet = null;

                String query = "select ID, Name, DefaultShipAddress, ExtraData from ClientsShipAddresses where clientid = @ClientID order by Name";
                using (SqlCommand objAddressSQL = new SqlCommand(query, conn))
                {
                    objAddressSQL.CommandTimeout = CommandTimeOut;
                    objAddressSQL.CommandType = CommandType.Text;
                    objAddressSQL.Parameters.Add(new SqlParameter("@ClientID", SqlDbType.UniqueIdentifier) { Value = ClientID });

                    // SqlDataAdapter.Fill runs the parameterised command on the connection passed
                    // to the delegate and loads all rows into the new DataSet.
                    SqlDataAdapter objAddressAdapter = new SqlDataAdapter(objAddressSQL);

                    objAddressSet = new DataSet();
                    objAddressAdapter.Fill(objAddressSet, "ClientsShipAddresses");
                }
                return objAddressSet;
            });
        }

        /// <summary>
        /// Works on a connection the caller already holds and sets no CommandTimeout, so the
        /// SqlCommand default applies. It returns Guid.Empty when ShippingID is empty, when no
        /// address row matches, or when DefaultShippingMethodID is null.
        /// </summary>
        private Guid GetDefaultShippingMethod(Guid ShippingID, SqlConnection pplusConn)
        {
            Guid shipping = System.Guid.Empty;

            //First get the ship address record
            if (ShippingID != System.Guid.Empty)
            {
                using (SqlCommand objSQL = new SqlCommand("SELECT DefaultShippingMethodID from ClientsShipAddresses where ID = @ShippingID", pplusConn))
                {
                    objSQL.CommandType = CommandType.Text;
                    objSQL.Parameters.Add(new SqlParameter("@ShippingID", SqlDbType.UniqueIdentifier) { Value = ShippingID });

                    using (SqlDataReader objReader = objSQL.ExecuteReader())
                    {
                        // Only the first row is read, because ID identifies a single ship address.
                        if (objReader.Read())
                        {
                            if (!objReader.IsDBNull(0))
                                shipping = objReader.GetGuid(0);
                        }
                    }
                }
            }

            return shipping;
        }

        /// <summary>
        /// Gets the default shipping method for a shipping record if any is associated with it
        /// </summary>
        /// <param name="ShippingID">Shipping record id</param>
        /// <returns>No DefaultShippingMethodID is associated with the ClientsShipAddresses record 
        /// or the ShippingID was empty then Guid.Empty is returned.</returns>
        public override Guid GetDefaultShippingMethod(Guid ShippingID)
        {
            // Runs the connection-taking overload inside the retry helper, returning Guid.Empty at
            // once for an empty ShippingID without issuing a query.
            return m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn)
            {
                Guid shipping = System.Guid.Empty;

                //First get the ship address record
                if (ShippingID != System.Guid.Empty)
                {
                    shipping = this.GetDefaultShippingMethod(ShippingID, conn);
                }

                return shipping;
            });
        }

        /// <summary>
        /// Should be used when information about few quotes (not all of them) is required
        /// </summary>
        /// <returns></returns>
        public override QuoteInfoList GetQuoteIDs()
        {
            // The lock on m_oLockObject makes this call wait for, and block, other holders of the
            // lock, such as GetConfiguratorClientInfo, while the retry call runs.
            lock(m_oLockObject)
            {
                return m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn)
                {
                    QuoteInfoList quoteInfo = new QuoteInfoList();

                    // Quotes with a null quote number are excluded, which keeps GetString(1) from
                    // meeting DBNull. QuoteID is read with GetGuid and must be non-null.
                    using (SqlCommand objQuotesIDCommand = new SqlCommand("Select QuoteID, quotenumber from Quotes where quotenumber is not null order by QuoteNumber", conn))
                    {
                        objQuotesIDCommand.CommandTimeout = CommandTimeOut;
                        objQuotesIDCommand.CommandType = CommandType.Text;

                        using (SqlDataReader objReader = objQuotesIDCommand.ExecuteReader())
                        {
                            while (objReader.Read())
                            {
                                QuoteInfo ID = new QuoteInfo();
                                ID.QuoteID = objReader.GetGuid(0);
                                ID.QuoteNumber = objReader.GetString(1);
                                quoteInfo.Add(ID);
                            }
                        }
                    }
                    return quoteInfo;
                });
            }
        }

        /// <summary>
        /// Gets the Configurator ID by the type.
        /// </summary>
        /// <param name="type">ConfiguratorType to be retrieved.</param>
        /// <returns>Returns the ID associated with the ConfiguratorType, Returns Guid.Empty if it wasn't found.</returns>
        public override Guid GetConfiguratorID(ConfiguratorTypes type)
        {
            // Uses the retry overload whose delegate gets both a connection and a transaction, and
            // passes both to the private lookup.
            return m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn, SqlTransaction trans)
            {
                return this.GetConfiguratorID(type, conn, trans);
            });
        }

        /// <summary>
        /// Gets the Configurator ID by the type.
        /// </summary>
        /// <param name="type">ConfiguratorType to be retrieved.</param>
        /// <param name="conn">Connection object to be used</param>
        /// <param name="trans">Transaction to be used.</param>
        /// <returns>Returns the ID associated with the ConfiguratorType, Returns Guid.Empty if it wasn't found.</returns>
        private Guid GetConfiguratorID(ConfiguratorTypes type, SqlConnection conn, SqlTransaction trans)
        {
            string objConfiguratoridSQLSTRING = "Select ConfiguratorID from Configurators where ConfiguratorType = ";

            // The enum's integer value is appended to the SQL text instead of being sent as a
            // parameter. Example: a type whose value is 2 produces "... where ConfiguratorType =
            // 2".
            using (SqlCommand objConfiguratoridSQL = new SqlCommand(objConfiguratoridSQLSTRING + System.Convert.ToInt32(type).ToString(), conn, trans))
            {
                objConfiguratoridSQL.CommandType = CommandType.Text;

                using (SqlDataReader objConfigReader = objConfiguratoridSQL.ExecuteReader())
                {
                    // Only the first matching row is used. Returning from inside the using blocks
                    // still disposes the reader and the command.
                    if (objConfigReader.Read())
                    {
                        return objConfigReader.GetGuid(0);
                    }
                }
            }

            // Reached when no configurator has this type, which gives the Guid.Empty result
            // described above.
            return Guid.Empty;
        }

        /// <summary>
        /// Builds a ClientInfo in three steps on one connection: the Clients row, then the parent
        /// client links, then the groupings. If no Clients row exists the result still carries the
        /// ClientID, any parents and any groupings.
        /// </summary>
        private ClientInfo GetConfiguratorClientInfo(Guid ClientID, SqlConnection pplusConn)
        {
            ClientInfo client = new ClientInfo();
            client.ClientID = ClientID;

            // The ordinal reads below (1 to 5) depend on this column order: ClientName, BillName,
            // IntegrationID, BillCountry, CurrencyCode. Reordering the SELECT would read the wrong
            // columns.
            using (SqlCommand objSQLClient =
                new SqlCommand("SELECT Clients.ClientID, Clients.ClientName, Clients.BillName, Clients.IntegrationID, Clients.BillCountry, Clients.CurrencyCode, Clients.Tax1, Clients.Tax2, Clients.TaxID,  Clients.ExtraField1, Clients.ExtraField2, Clients.ExtraField3, Clients.ExtraField4, Clients.ExtraField5, Clients.ExtraField6, Clients.ExtraField7, Clients.ExtraField8, Clients.ExtraField9, Clients.ExtraField10, Clients.ExtraField11, Clients.ExtraField12, Clients.ExtraField13, Clients.ExtraField14, Clients.ExtraField15, Clients.ExtraField16, Clients.ExtraField17, Clients.ExtraField18, Clients.ExtraField19, Clients.ExtraField20, Clients.ExtraField21, Clients.ExtraField22, Clients.ExtraField23, Clients.ExtraField24, Clients.ExtraField25, Clients.ExtraFieldLarge, Clients.ReleaseScreensOption, Clients.IntegrationID2 FROM Clients WHERE Clients.ClientID = @ClientID", pplusConn))
            {
                objSQLClient.Parameters.Add(new SqlParameter("@ClientID", SqlDbType.UniqueIdentifier));
                objSQLClient.Parameters["@ClientID"].Value = ClientID;

                objSQLClient.CommandType = CommandType.Text;

                using (SqlDataReader rClient = objSQLClient.ExecuteReader())
                {
                    if (rClient.Read())
                    {
                        if (rClient["ClientName"] != DBNull.Value)
                            client.ClientName = rClient.GetString(1);

                        if (rClient["BillName"] != DBNull.Value)
                            client.BillingName = rClient.GetString(2);

                        if (rClient["IntegrationID"] != DBNull.Value)
                            client.IntegrationID = rClient.GetString(3);

                        if (rClient["BillCountry"] != DBNull.Value)
                            client.Country = rClient.GetString(4);

                        if (rClient["CurrencyCode"] != DBNull.Value)
                            client.CurrencyCode = rClient.GetString(5);

                        // The tax rates are converted with Convert.ToSingle, so any numeric column
                        // type is accepted and stored as float.
                        if (rClient["Tax1"] != DBNull.Value)
                            client.Tax1 = Convert.ToSingle(rClient["Tax1"]);

                        if (rClient["Tax2"] != DBNull.Value)
                            client.Tax2 = Convert.ToSingle(rClient["Tax2"]);

                        if (rClient["TaxID"] != DBNull.Value)
                            client.TaxID = (String)rClient["TaxID"];

                        //get extra fields
                        for (int i = 1; i <= RemoteDataAccessSQL.NumberOfExtraFields; i++)
                        {
                            // The loop reads ExtraField1 through ExtraField<NumberOfExtraFields>
                            // by name. Because the SELECT lists only fields 1 to 25, a larger
                            // NumberOfExtraFields would make the indexer throw. Each value is
                            // stored through the ClientInfo indexer under its number.
                            string strField = "ExtraField" + i.ToString();

                            if (rClient[strField] != DBNull.Value)
                                client[i] = rClient[strField].ToString();
                        }

                        if (rClient["ExtraFieldLarge"] != DBNull.Value)
                            client.ExtraFieldLarge = (String)rClient["ExtraFieldLarge"];

                        if (rClient["ReleaseScreensOption"] != DBNull.Value)
                            client.ReleaseScreensOption = (ReleaseScreensOption)Convert.ToInt32(rClient["ReleaseScreensOption"]);

                        if (rClient["IntegrationID2"] != DBNull.Value)
                            client.IntegrationID2 = Convert.ToString(rClient["IntegrationID2"]);
                    }
                }
            }

            //get their parent clients
            using (SqlCommand objSQLClient = new SqlCommand("SELECT ClientID AS ParentClientID FROM ClientsToClients WHERE ChildClientID = @ClientID", pplusConn))
            {
                // The first reader has been disposed by now. That matters because a connection
                // without multiple active result sets allows only one open reader at a time.
                objSQLClient.Parameters.Add(new SqlParameter("@ClientID", SqlDbType.UniqueIdentifier));
                objSQLClient.Parameters["@ClientID"].Value = ClientID;

                objSQLClient.CommandType = CommandType.Text;

                using (SqlDataReader rClient = objSQLClient.ExecuteReader())
                {
                    while (rClient.Read())
                    {
                        // Only the ID of each parent is filled in; the name part of NameGUID is
                        // left unset.
                        if (rClient["ParentClientID"] != DBNull.Value)
                            client.ParentClientIDs.Add(new NameValue.NameGUID() { ID = (Guid)rClient["ParentClientID"] });
                    }
                }
            }

            //get the client groupings
            RemoteDataAccessSQLStatic.GetClientGroupingsForClient(pplusConn, ClientID, client.Groupings, null);

            // By this point GetClientGroupingsForClient has filled client.Groupings in place on
            // the same connection, with null passed as its last argument.
            return client;
        }

        /// <summary>
        /// Wraps the connection-taking overload in the retry helper and holds m_oLockObject, the
        /// same lock GetQuoteIDs uses, for the whole call.
        /// </summary>
        public override ClientInfo GetConfiguratorClientInfo(Guid ClientID)
        {
            lock(m_oLockObject)
            {
                return m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn) { return GetConfiguratorClientInfo(ClientID, conn); });
            }
        }

        /// <summary>
        /// Only call this from the Configurator, it retrieves everything you need in terms of client information and it is pretty fast
        /// </summary>
        /// <param name="ClientID"></param>
        /// <param name="ClientShippingID"></param>
        /// <param name="GetClientShippingInfo"></param>
        /// <param name="EffectiveDate"></param>
        /// <param name="LoadWarranties"></param>
        /// <returns></returns>
        public override ClientInformationPassedToConfigurator GetClientInformationPassedToConfigurator(Guid ClientID, Guid ClientShippingID, bool GetClientShippingInfo, DateTime EffectiveDate, bool LoadWarranties, List<int> forcedPromotions)
        {
            // Collects client details, shipping info, discounts, promotions and warranties on one
            // retry-managed connection, so a rerun rebuilds the whole result. The private
            // GetConfiguratorClientInfo is called directly here, so m_oLockObject is not taken.
            return m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn)
            {
                ClientInformationPassedToConfigurator res = new ClientInformationPassedToConfigurator();

                ClientInfo client;
                client = GetConfiguratorClientInfo(ClientID, conn);
                // Shipping details are loaded only when requested and the ID is not empty. The
                // ship-address discounts below depend only on the ID being non-empty.
                if (GetClientShippingInfo && ClientShippingID != System.Guid.Empty)
                {
                    client.DatabaseShippingInfo = GetConfiguratorClientShippingInfo(ClientShippingID, conn);
                }

                DiscountInfoList discounts = new DiscountInfoList();
                // Discounts are collected in a fixed order: client discounts for EffectiveDate
                // first, then ship-address discounts, then discounts that come with active
                // promotions.
                discounts.AddRange(GetDiscountsForClient(ClientID, EffectiveDate, conn));

                if (ClientShippingID != System.Guid.Empty)
                    discounts.AddRange(GetDiscountsForClientShipAddr(ClientShippingID, EffectiveDate, conn));

                PromotionList promotions = null;
                DiscountInfoList promotionDiscounts;
                // GetActivePromotions returns both the promotion list and its discounts through
                // out parameters. forcedPromotions is passed through unchanged.
                GetActivePromotions(ClientID, EffectiveDate, out promotions, out promotionDiscounts, forcedPromotions, conn);
                discounts.AddRange(promotionDiscounts);

                res.ClientInfo = client;
                res.Discounts = discounts;
                res.Promotions = promotions;
                // When warranties are not requested, an empty WarrantyList is returned instead of
                // null, so callers can enumerate it without checking.
                res.Warranties = (LoadWarranties)
                    ? GetWarrantiesAvailable(ClientID, conn)
                    : new WarrantyList();

                return res;
            });
        }
    }
}
