/*
 * Builds and runs the quote search query from a SqlSearchParameters object and turns each row into
 * a QuoteSearchResult; three smaller lookups fetch one quote by number, its ship date or its
 * requested date. SearchForQuote writes the SQL into a StringBuilder in a fixed order. That order
 * is the SELECT list, the security filters (appended to the caller's WhereClauses and
 * SqlParameters), joins chosen by RequiredJoins flags, the WHERE clauses joined with AND, the
 * caller's ORDER BY text and an optional MAXDOP hint. For archive searches, Quotes references in
 * the finished text are then rewritten to the archive view's name. Each result's dealer vendor
 * details are filled in over a second connection while the first reader stays open. Every method
 * does its database work inside a delegate given to m_oRetry.ExecuteWithRetry, which supplies the
 * SqlConnection.
 */
#region Using Statements
using System;
using System.Net.Mail;
using System.Data.SqlClient;
using System.Drawing.Printing;
using System.Collections.Generic;
using System.Data;
using System.Reflection;
using System.Text;
using System.Web;

using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.IDataAccess;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.StockUnitDataAccess;
using ZALDETIA.CommonLibrary.AdvancedSearch;
using FENMERO.ParadigmSqlRetry.SqlServer;

using ZALDETIA.User;

#endregion

namespace ZALDETIA.RemoteDataAccessSQL
{
    partial class RemoteDataAccessSQL
    {
        #region AdvancedSearch Methods
        /// <summary>
        /// Returns an empty list for null SearchParams; otherwise each result row becomes one
        /// QuoteSearchResult, in reader order. The query text depends on SearchArchive and on
        /// whether AppConfig.QuoteArchiveSearchFields is set, which picks ArchiveQuoteSearchCustom
        /// over ArchiveQuoteSearch. It also depends on the user's manufacturer status, on the
        /// security policy and on the RequiredJoins flags. WhereClauses and OrderByClause are text
        /// supplied by the caller and are copied into the command as they stand.
        /// </summary>
        public override QuoteSearchResultList SearchForQuote(SqlSearchParameters SearchParams)
        {
            // All SQL work happens in this delegate, which receives its open SqlConnection from
            // m_oRetry; the list the delegate returns is the method's result.
            return m_oRetry.ExecuteWithRetry<QuoteSearchResultList>(delegate(SqlConnection conn) {
                // The list is created inside the delegate, so each run of the delegate starts from
                // an empty list.
                QuoteSearchResultList Results = new QuoteSearchResultList();

                // A null parameter object yields an empty list before any SQL text is built.
                if( SearchParams == null )
                {
                    return Results;
                }

                // Buffer holds the whole statement; pieces are appended in the order SQL requires,
                // and for archive searches the rename near the end edits this same buffer.
                StringBuilder Buffer = new StringBuilder();

                Buffer.Append("SELECT ");
                    
                // Zero or a negative maximum leaves the row count unlimited; a maximum of 50
                // writes "SELECT TOP 50 ".
                if( SearchParams.MaxNumberOfResults > 0 )
                {
                    Buffer.Append("TOP " + SearchParams.MaxNumberOfResults.ToString() + " ");
                }

                // The archive branch selects every column of an archive view plus two Clients
                // columns and already names its FROM source. The joins below are written against
                // Quotes and only fit this source after the Quotes-to-view rename at the end.
                if (SearchParams.SearchArchive)
                {
                    // A non-empty QuoteArchiveSearchFields setting switches the source to the
                    // custom archive view; the same test is repeated for the rights clause and for
                    // the rename, so all three point at one view.
                    if (!String.IsNullOrEmpty(AppConfig.QuoteArchiveSearchFields))
                    {
                        Buffer.AppendLine("Clients.IntegrationID As ClientIntegrationID, Clients.ClientName, ");
                        Buffer.AppendLine("ArchiveQuoteSearchCustom.* FROM ArchiveQuoteSearchCustom");
                    }
                    else
                    {
                        Buffer.AppendLine("Clients.IntegrationID As ClientIntegrationID, Clients.ClientName, ");
                        Buffer.AppendLine("ArchiveQuoteSearch.* FROM ArchiveQuoteSearch");
                    }
                }
                else
                {
                    // Shipping address columns get a QSA prefix and client columns a Client
                    // prefix; these aliases are the names the row-mapping code checks with
                    // columns.Contains, so renaming one here means changing the matching read
                    // below.
                    Buffer.AppendLine(" Quotes.QuoteID, Quotes.QuoteNumber, Quotes.IntegrationID, Quotes.IntegrationID2, Quotes.PONumber, Quotes.DealerPONumber, Quotes.Status, Quotes.ProjectName, Quotes.QuoteName, Quotes.CreationDate, ");
                    Buffer.AppendLine(" Quotes.Field1, Quotes.Field2, Quotes.Field3, Quotes.Field4, Quotes.ClientID, Quotes.UserID, Quotes.FirstOrderDate, Quotes.ChildType, Quotes.SalesRepCode, QuoteContact.ContactComp, ");
                    Buffer.AppendLine(" QuoteShippingAddress.Name As QSAName, QuoteShippingAddress.Address1 As QSAAddress1 , QuoteShippingAddress.Address2 As QSAAddress2, QuoteShippingAddress.Address3 As QSAAddress3, QuoteShippingAddress.City As QSACity, ");
                    Buffer.AppendLine(" QuoteShippingAddress.State As QSAState, QuoteShippingAddress.Country As QSACountry, QuoteShippingAddress.PostalCode As QSAPostalCode, QuoteShippingAddress.County As QSACounty, QuoteShippingAddress.Phone As QSAPhone, ");
                    Buffer.AppendLine(" QuoteShippingAddress.Fax As QSAFax, QuoteShippingAddress.ClientShippingRecordID As QSAClientShippingRecordID, QuoteShippingAddress.AddressOverride As QSAAddressOverride, QuoteShippingAddress.Lot As QSALot, ");
                    Buffer.AppendLine(" QuoteShippingAddress.CustomField1 AS QSACustomField1, QuoteShippingAddress.CustomField2 AS QSACustomField2, QuoteShippingAddress.CustomField3 AS QSACustomField3, ");
                    Buffer.AppendLine(" Clients.IntegrationID As ClientIntegrationID, Clients.IntegrationID2 As ClientIntegrationID2, Clients.ClientName, Users.UserName ");

                    // Optional columns are selected only when asked for; the mapping code tests
                    // for their presence, so leaving them out just leaves those result fields
                    // unset.
                    if (SearchParams.ShowAggregateQuoteStatuses)
                    {
                        Buffer.AppendLine(", Quotes.ManufacturingStatus ");
                    }

                    if (SearchParams.ShowWorkflowQuotesAsOrdered)
                    {
                        Buffer.AppendLine(", Quotes.WorkflowQueueStatus ");
                    }

                    // IncidentNumber and ContactComp come from CustomOrderVerification and
                    // QuoteContact, which are always left-joined below, so these columns resolve
                    // in every live-table query.
                    Buffer.AppendLine(", CustomOrderVerification.IncidentNumber AS IncidentNumber ");

                    Buffer.AppendLine(", Quotes.Opportunity AS OpportunityID ");
                    
                    Buffer.AppendLine(", Quotes.SiteMeasurementDate, Quotes.FollowupDate ");

                    Buffer.AppendLine(", Quotes.LastServerUpdate ");

                    // FROM Quotes is written with no join yet; every join below, including the
                    // UsersToClients filter join, attaches to it.
                    Buffer.AppendLine("FROM Quotes ");
                }
                
                // Looked up once and used twice: in the rights condition below and for the
                // per-client join.
                bool userIsManufacturer = UserIsManufacturer(SearchParams.UserID);

                // if imports are blocked from the dynamic rep structure, or if "SearchWithinViewableRights" is forced to true because 
                // there is a security policy that prevents reps from accessing their own quotes.
                if ((SearchParams.SearchWithinViewableRights || (userIsManufacturer == false && SearchParams.ImportAllQuotes == false)))
                {
                    // only return the data that is for the users rep group or quotes created by the Rep
                    string whereClause = string.Empty;

                    // @UserID is added only if the caller's list has no parameter of that name,
                    // compared case-insensitively, so at most one such parameter exists however
                    // many of the filters below need it.
                    if (SearchParams.SearchWithinViewableRights == true)
                    {
                        //  for historical reasons, coming out of the search builder into old quotes will mean that the security clause is not there
                        if (SearchParams.SqlParameters.Exists(delegate(SqlParameterInfo info) { return info.Name.Equals("@UserID", StringComparison.OrdinalIgnoreCase); }) == false)
                        {
                            SqlParameterInfo userIdParameter = new SqlParameterInfo();
                            userIdParameter.Type = SqlDbType.UniqueIdentifier;
                            userIdParameter.Name = "@UserID";
                            userIdParameter.Value = SearchParams.UserID;
                            SearchParams.SqlParameters.Add(userIdParameter);
                        }
                    }

                    // Builds a filter admitting quotes the user created or quotes whose
                    // SalesRepCode belongs to a sales rep linked to the user through
                    // UsersToSalesRep. Each form opens two parentheses and closes only the inner
                    // one; the outer one is closed below once the text is non-empty.
                    if (SearchParams.SearchWithinViewableRights == true)
                    {
                        if (SearchParams.SearchArchive)
                        {
                            if (!String.IsNullOrEmpty(AppConfig.QuoteArchiveSearchFields))
                            {
                                whereClause = "(ArchiveQuoteSearchCustom.UserID = @UserID OR ArchiveQuoteSearchCustom.SalesRepCode IN ";
                            }
                            else
                            {
                                whereClause = "(ArchiveQuoteSearch.UserID = @UserID OR ArchiveQuoteSearch.SalesRepCode IN ";
                            }
                            whereClause += "(SELECT SalesRepCode FROM UsersToSalesRep ";
                            whereClause += "INNER JOIN SalesRep ON UsersToSalesRep.SalesRepID = SalesRep.SalesRepID WHERE UsersToSalesRep.UserID = @UserID)";
                        }
                        else
                        {
                            whereClause = "(Quotes.UserID = @UserID OR Quotes.SalesRepCode IN (SELECT SalesRepCode FROM UsersToSalesRep INNER JOIN SalesRep ON UsersToSalesRep.SalesRepID = SalesRep.SalesRepID WHERE UsersToSalesRep.UserID = @UserID)";
                        }
                    }


                    // whereClause is still empty when the block was entered only because the user
                    // is not a manufacturer and ImportAllQuotes is false; then nothing is added
                    // here and the UsersToClients join below restricts the rows.
                    if (!string.IsNullOrEmpty(whereClause))
                    {
                        // Balances the brackets, e.g. "(Quotes.UserID = @UserID OR
                        // Quotes.SalesRepCode IN (SELECT ... = @UserID)" plus ")" closes the outer
                        // group.
                        whereClause += ")";
                        // WhereClauses belongs to the caller's SearchParams and is appended to in
                        // place, so the added filters remain in that object after the call.
                        SearchParams.WhereClauses.Add(whereClause);
                    }
                }

                
                
                //If user policy is configured to only allow a user to access their own quotes then
                //  - Make sure @UserID sql param exists
                //  - Add a where clause filtering where Quotes.UserID = @UserID
                if (ZALDETIA.User.UserSecurityParser.ValidateSecurity(GetUserSecurity(), "CanOnlyAccessOwnQuotes"))
                {
                    // Same guard as above: the own-quotes policy filter reuses an @UserID
                    // parameter that the caller or the rights block has already supplied.
                    if (SearchParams.SqlParameters.Exists(delegate(SqlParameterInfo info) { return info.Name.Equals("@UserID", StringComparison.OrdinalIgnoreCase); }) == false)
                    {
                        SqlParameterInfo userIdParameter = new SqlParameterInfo();
                        userIdParameter.Type = SqlDbType.UniqueIdentifier;
                        userIdParameter.Name = "@UserID";
                        userIdParameter.Value = SearchParams.UserID;
                        SearchParams.SqlParameters.Add(userIdParameter);
                    }

                    // Written against Quotes like the other filters; for archive searches the
                    // rename later turns "(Quotes.UserID" into the view's UserID column.
                    SearchParams.WhereClauses.Add("Quotes.UserID = @UserID ");
                }

                // if the user is restricted to a certain set of dealers, then we need to apply a where clause to make sure they only get those results.
                if (!userIsManufacturer)
                {
                    // Non-manufacturer users see only quotes whose client is linked to them: the
                    // INNER JOIN drops quotes with no UsersToClients row, and the where clause
                    // keeps only this user's links.
                    string usersToClientsTable = "UsersToClients";
                    Buffer.AppendLine(" INNER JOIN " + usersToClientsTable + " ON " + usersToClientsTable + ".ClientID = Quotes.ClientID ");
                    SearchParams.WhereClauses.Add(usersToClientsTable + ".UserID = @UserID ");

                    //  for historical reasons, coming out of the search builder into old quotes will mean that the security clause is not there
                    if (SearchParams.SqlParameters.Exists(delegate(SqlParameterInfo info) { return info.Name.Equals("@UserID", StringComparison.OrdinalIgnoreCase); }) == false)
                    {
                        // The UsersToClients clause needs @UserID even when neither earlier filter
                        // added it, so the same existence check runs again.
                        SqlParameterInfo userIdParameter = new SqlParameterInfo();
                        userIdParameter.Type = SqlDbType.UniqueIdentifier;
                        userIdParameter.Name = "@UserID";
                        userIdParameter.Value = SearchParams.UserID;
                        SearchParams.SqlParameters.Add(userIdParameter);
                    }
                }
                
                // Each flag is tested with (RequiredJoins & flag) == flag. The all-shipping form
                // is checked first and also joins Clients, so when both client flags are set only
                // this branch runs and Clients is joined once. With neither flag, Clients is
                // left-joined so that quotes without a client still appear, and their ClientName
                // later falls back to "None".
                if ((SearchParams.RequiredJoins & SqlSearchParameters.SearchJoins.INNER_JOIN_CLIENTS_ALL_SHIPPING) == SqlSearchParameters.SearchJoins.INNER_JOIN_CLIENTS_ALL_SHIPPING)
                {
                    Buffer.AppendLine(" INNER JOIN dbo.Clients ON Quotes.ClientID = Clients.ClientID LEFT JOIN dbo.ClientsShipAddresses ON Clients.ClientID = ClientsShipAddresses.ClientID ");
                }
                else if ((SearchParams.RequiredJoins & SqlSearchParameters.SearchJoins.INNER_JOIN_CLIENTS) == SqlSearchParameters.SearchJoins.INNER_JOIN_CLIENTS)
                {
                    Buffer.AppendLine(" INNER JOIN dbo.Clients ON Quotes.ClientID = Clients.ClientID ");
                }
                else
                {
                    Buffer.AppendLine(" LEFT JOIN dbo.Clients ON Quotes.ClientID = Clients.ClientID");
                }

                // The inner join, used only when asked for, drops quotes without a shipping
                // address row; the left join keeps them and their QSA fields stay unset.
                if ((SearchParams.RequiredJoins & SqlSearchParameters.SearchJoins.INNER_JOIN_QUOTE_SHIPPING_ADDRESS) == SqlSearchParameters.SearchJoins.INNER_JOIN_QUOTE_SHIPPING_ADDRESS)
                {
                    Buffer.AppendLine(" INNER JOIN dbo.QuoteShippingAddress ON Quotes.QuoteID = QuoteShippingAddress.QuoteID ");
                }
                else
                {
                    Buffer.AppendLine(" LEFT JOIN dbo.QuoteShippingAddress ON Quotes.QuoteID = QuoteShippingAddress.QuoteID ");
                }
                 
                // In archive searches Users is joined only when the inner-join flag asks for it,
                // because the archive view already carries user columns as the note says. Live
                // searches always get at least the left join, which the UserName column in the
                // select list needs.
                if ((SearchParams.RequiredJoins & SqlSearchParameters.SearchJoins.INNER_JOIN_USERS) == SqlSearchParameters.SearchJoins.INNER_JOIN_USERS)
                {
                    Buffer.AppendLine(" INNER JOIN dbo.Users ON Quotes.UserID = Users.UserID ");
                }
                else if(!SearchParams.SearchArchive)   //NOTE: ArchiveQuoteSearch already has a UserName and UserID column
                {
                    Buffer.AppendLine(" LEFT JOIN dbo.Users ON Users.UserID = Quotes.UserID ");
                }
                 
                // Keeps only quotes that have at least one DealerVendorQuotes row.
                if ((SearchParams.RequiredJoins & SqlSearchParameters.SearchJoins.INNER_JOIN_DEALER_VENDOR_QUOTES) == SqlSearchParameters.SearchJoins.INNER_JOIN_DEALER_VENDOR_QUOTES)
                {
                    Buffer.AppendLine(" INNER JOIN dbo.DealerVendorQuotes ON Quotes.QuoteID = DealerVendorQuotes.QuoteID ");
                }

                // Reaches DealerVendors through the quote's line items, so only quotes with a line
                // item that points at a dealer vendor remain.
                if ((SearchParams.RequiredJoins & SqlSearchParameters.SearchJoins.INNER_JOIN_DEALER_VENDORS) == SqlSearchParameters.SearchJoins.INNER_JOIN_DEALER_VENDORS)
                {
                    Buffer.AppendLine(" INNER JOIN dbo.LineItemMaster ON Quotes.QuoteID = LineItemMaster.QuoteID INNER JOIN dbo.DealerVendors ON DealerVendors.ID = LineItemMaster.DealerVendorID ");
                }

                // An inner join to LineItemMaster yields one row per matching line item. The
                // reader loop turns every row into its own result, so a quote with three line
                // items comes back three times.
                if ((SearchParams.RequiredJoins & SqlSearchParameters.SearchJoins.INNER_JOIN_LINE_ITEM_MASTER) == SqlSearchParameters.SearchJoins.INNER_JOIN_LINE_ITEM_MASTER)
                {
                    Buffer.AppendLine(" INNER JOIN dbo.LineItemMaster ON Quotes.QuoteID = LineItemMaster.QuoteID ");
                }

                // Matches on SalesRepCode, so quotes whose code has no SalesRep row are excluded.
                if ((SearchParams.RequiredJoins & SqlSearchParameters.SearchJoins.INNER_JOIN_SALES_REP) == SqlSearchParameters.SearchJoins.INNER_JOIN_SALES_REP)
                {
                    Buffer.AppendLine(" INNER JOIN dbo.SalesRep ON Quotes.SalesRepCode = SalesRep.SalesRepCode ");
                }

                // These two left joins are always written because the live-table select list reads
                // IncidentNumber and ContactComp from them.
                Buffer.AppendLine(" LEFT JOIN dbo.CustomOrderVerification ON Quotes.QuoteID = CustomOrderVerification.QuoteID ");

                Buffer.AppendLine(" LEFT JOIN dbo.QuoteContact ON Quotes.QuoteID = QuoteContact.QuoteID ");

                if ((SearchParams.RequiredJoins & SqlSearchParameters.SearchJoins.INNER_JOIN_QUOTE_BILLING_ADDRESS) == SqlSearchParameters.SearchJoins.INNER_JOIN_QUOTE_BILLING_ADDRESS)
                {
                    Buffer.AppendLine(" INNER JOIN dbo.QuoteBillingAddress ON Quotes.QuoteID = QuoteBillingAddress.QuoteID ");
                }

                // The product category and project information joins are left joins. They make
                // those tables available to the caller's where or order text without removing
                // quotes that have no matching row.
                if ((SearchParams.RequiredJoins & SqlSearchParameters.SearchJoins.LEFT_JOIN_PRODUCT_CATEGORY_TO_QUOTE) == SqlSearchParameters.SearchJoins.LEFT_JOIN_PRODUCT_CATEGORY_TO_QUOTE)
                {
                    Buffer.AppendLine(" LEFT JOIN dbo.WBCProductCategoryToQuote ON Quotes.QuoteID = WBCProductCategoryToQuote.QuoteID ");

                }

                if ((SearchParams.RequiredJoins & SqlSearchParameters.SearchJoins.LEFT_JOIN_CUSTOMER_PROJECT_INFORMATION) == SqlSearchParameters.SearchJoins.LEFT_JOIN_CUSTOMER_PROJECT_INFORMATION)
                {
                    Buffer.AppendLine(" LEFT JOIN dbo.CustomerProjectInformation ON Quotes.QuoteID = CustomerProjectInformation.QuoteID ");

                }

                // The three sold-to address joins are inner joins, so each one requested removes
                // quotes that lack that address row.
                if ((SearchParams.RequiredJoins & SqlSearchParameters.SearchJoins.INNER_JOIN_QUOTE_SOLD_TO_BILLING_ADDRESS) == SqlSearchParameters.SearchJoins.INNER_JOIN_QUOTE_SOLD_TO_BILLING_ADDRESS)
                {
                    Buffer.AppendLine(" INNER JOIN dbo.QuoteSoldToBillingAddress ON Quotes.QuoteID = QuoteSoldToBillingAddress.QuoteID ");
                }

                if ((SearchParams.RequiredJoins & SqlSearchParameters.SearchJoins.INNER_JOIN_QUOTE_SOLD_TO_SHIPPING_ADDRESS) == SqlSearchParameters.SearchJoins.INNER_JOIN_QUOTE_SOLD_TO_SHIPPING_ADDRESS)
                {
                    Buffer.AppendLine(" INNER JOIN dbo.QuoteSoldToShippingAddress ON Quotes.QuoteID = QuoteSoldToShippingAddress.QuoteID ");
                }

                if ((SearchParams.RequiredJoins & SqlSearchParameters.SearchJoins.INNER_JOIN_QUOTE_SOLD_TO_JOB_INFO_ADDRESS) == SqlSearchParameters.SearchJoins.INNER_JOIN_QUOTE_SOLD_TO_JOB_INFO_ADDRESS)
                {
                    Buffer.AppendLine(" INNER JOIN dbo.QuoteSoldToJobInfoAddress ON Quotes.QuoteID = QuoteSoldToJobInfoAddress.QuoteID ");
                }

                // Each clause is wrapped in parentheses and the clauses are joined with AND, so an
                // OR inside one clause stays inside it; clauses A and B become " WHERE " followed
                // by "(A) AND (B)".
                if (SearchParams.WhereClauses.Count > 0)
                {
                    Buffer.AppendLine(" WHERE ");
                }

                for (int i = 0; i < SearchParams.WhereClauses.Count; i++)
                {
                    if (i > 0)
                    {
                        Buffer.Append(" AND ");
                    }
                    Buffer.Append("(" + SearchParams.WhereClauses[i] + ")");
                }

                // This string is expected to be empty if there is no order by clause.
                Buffer.AppendLine(SearchParams.OrderByClause);

                // The caller's OrderByClause has been appended as it stands, right after the last
                // clause, so any leading space and keyword have to be part of that text. MAXDOP 1
                // is a SQL Server query hint that limits the plan to one processor; it goes last,
                // after ORDER BY.
                if (!SearchParams.AllowParallelism)
                {
                    Buffer.AppendLine("OPTION(MAXDOP 1)");
                }

                // The rename runs over the whole text, including joins, caller clauses and ORDER
                // BY, and only catches Quotes references after a space, an opening parenthesis or
                // a comma. For example, " ON Quotes.ClientID" becomes " ON
                // ArchiveQuoteSearch.ClientID" and "(Quotes.UserID = @UserID )" becomes
                // "(ArchiveQuoteSearch.UserID = @UserID )". A Quotes reference after any other
                // character is left unchanged.
                if (SearchParams.SearchArchive)
                {
                    if (!String.IsNullOrEmpty(AppConfig.QuoteArchiveSearchFields))
                    {
                        Buffer = Buffer.Replace(" Quotes.", " ArchiveQuoteSearchCustom.");
                        Buffer = Buffer.Replace("(Quotes.", "(ArchiveQuoteSearchCustom.");
                        Buffer = Buffer.Replace(",Quotes.", ",ArchiveQuoteSearchCustom.");
                    }
                    else
                    {
                        Buffer = Buffer.Replace(" Quotes.", " ArchiveQuoteSearch.");
                        Buffer = Buffer.Replace("(Quotes.", "(ArchiveQuoteSearch.");
                        Buffer = Buffer.Replace(",Quotes.", ",ArchiveQuoteSearch.");
                    }
                }

                // Each entry in SqlParameters is bound with AddWithValue, so its SQL type is
                // inferred from the value's .NET type; the Type set on the SqlParameterInfo is not
                // used here.
                using( SqlCommand command = new SqlCommand())
                {
                    command.Connection = conn;
                    command.CommandText = Buffer.ToString();
                    command.CommandTimeout = CommandTimeOut;

                    foreach (SqlParameterInfo parameter in SearchParams.SqlParameters)
                    {
                        command.Parameters.AddWithValue(parameter.Name, parameter.Value);
                    }

                    using (SqlDataReader dr = command.ExecuteReader())
                    {
                        // Column names are captured once, from the first row, because the live
                        // select list and the archive views' SELECT * give different column sets.
                        // Each optional field is read only after checking this list, since
                        // SqlDataReader throws when indexed by a name it does not have.
                        List<string> columns = null;

                        while (dr.Read())
                        {
                            if (columns == null)
                            {
                                columns = new List<string>();
                                for (int i = 0; i < dr.FieldCount; i++)
                                    columns.Add(dr.GetName(i));
                            }

                            QuoteSearchResult oResult = new QuoteSearchResult();
                            // QuoteID, and below it QuoteNumber and UserID, are read without a
                            // column check, so every result set must include them; QuoteID and
                            // UserID must also be non-null, or the Guid cast fails.
                            oResult.QuotationID = (Guid)dr["QuoteID"];

                            if (dr["QuoteNumber"] != DBNull.Value)
                            {
                                oResult.QuoteNumber = (string)dr["QuoteNumber"];
                            }

                            if (columns.Contains("IntegrationID") && dr["IntegrationID"] != DBNull.Value)
                            {
                                oResult.IntegrationID = (string)dr["IntegrationID"];
                            }

                            if (columns.Contains("IntegrationID2") && dr["IntegrationID2"] != DBNull.Value)
                            {
                                oResult.IntegrationID2 = (string)dr["IntegrationID2"];
                            }

                            if (columns.Contains("PONumber") && dr["PONumber"] != DBNull.Value)
                            {
                                oResult.PONumber = (string)dr["PONumber"];
                            }

                            if (columns.Contains("DealerPONumber") && dr["DealerPONumber"] != DBNull.Value)
                            {
                                oResult.DealerPONumber = (string)dr["DealerPONumber"];
                            }

                            // Status is unboxed straight to QuoteStatus, which works only when the
                            // stored type matches the enum's underlying type. ManufacturingStatus
                            // goes through Convert.ToInt32 and accepts any convertible numeric
                            // type.
                            if (columns.Contains("Status") && dr["Status"] != DBNull.Value)
                            {
                                oResult.Status = (QuoteStatus)dr["Status"];
                            }

                            if (columns.Contains("ManufacturingStatus") && dr["ManufacturingStatus"] != DBNull.Value)
                            {
                                oResult.ManufacturingStatus = (Scheduling.ScheduledStatus)Convert.ToInt32(dr["ManufacturingStatus"]);
                            }

                            if (columns.Contains("ProjectName") && dr["ProjectName"] != DBNull.Value)
                            {
                                oResult.ProjectName = (string)dr["ProjectName"];
                            }
                            
                            if (columns.Contains("QuoteName") && dr["QuoteName"] != DBNull.Value)
                            {
                                oResult.QuotationName = (string)dr["QuoteName"];
                            }
                            
                            if (columns.Contains("ClientIntegrationID") && dr["ClientIntegrationID"] != DBNull.Value)
                            {
                                oResult.ClientIntegrationID = (string)dr["ClientIntegrationID"];
                            }

                            if (columns.Contains("ClientIntegrationID2") && dr["ClientIntegrationID2"] != DBNull.Value)
                            {
                                oResult.ClientIntegrationID2 = (string)dr["ClientIntegrationID2"];
                            }

                            // CreationDate, and later FirstOrderDate, are unboxed to DateTime, so
                            // those columns must hold date-time values; the other dates below go
                            // through Convert.ToDateTime.
                            if (columns.Contains("CreationDate") && dr["CreationDate"] != DBNull.Value)
                            {
                                oResult.CreationDate = (DateTime)dr["CreationDate"];
                            }

                            // ExtraFields always holds exactly four strings, Field1 to Field4 in
                            // order, with "" for a missing column or a null value, so the indexed
                            // reads below never go out of range.
                            oResult.ExtraFields = new List<string>(new string[] {
                                columns.Contains("Field1") && dr["Field1"] != DBNull.Value ? (string)dr["Field1"] : "",
                                columns.Contains("Field2") && dr["Field2"] != DBNull.Value ? (string)dr["Field2"] : "",
                                columns.Contains("Field3") && dr["Field3"] != DBNull.Value ? (string)dr["Field3"] : "",
                                columns.Contains("Field4") && dr["Field4"] != DBNull.Value ? (string)dr["Field4"] : ""
                            });

                            // Field1 also serves as the lot and, when
                            // AppConfig.ShowCustomQuoteStatusTab is on, as a custom status. It is
                            // parsed only if its text exactly names a CustomQuoteStatus member,
                            // since Enum.IsDefined on a string is case-sensitive. Any other text,
                            // an empty field, or the setting being off gives the enum's default
                            // value.
                            oResult.Lot = oResult.ExtraFields[0];
                            if( !string.IsNullOrEmpty(oResult.ExtraFields[0]) 
                                && AppConfig.ShowCustomQuoteStatusTab
                                && Enum.IsDefined(typeof(CustomQuoteStatus), oResult.ExtraFields[0].ToString()))
                            {
                                oResult.CustomQuoteStatusValue = (CustomQuoteStatus)Enum.Parse(typeof(CustomQuoteStatus), oResult.ExtraFields[0].ToString());
                            }
                            else
                            {
                                oResult.CustomQuoteStatusValue = default(CustomQuoteStatus);
                            }
                            // Field2 and Field3 feed Block and Model; Field4 is kept only in
                            // ExtraFields.
                            oResult.Block = oResult.ExtraFields[1];
                            oResult.Model = oResult.ExtraFields[2];
                            
                            if (columns.Contains("ClientID") && dr["ClientID"] != DBNull.Value)
                            {
                                oResult.ClientID = (Guid)dr["ClientID"];
                            }

                            PersonalInfoTag PIT = new PersonalInfoTag();
                            // The quote's owner is carried in a PersonalInfoTag whose only field
                            // set here is gUserID.
                            PIT.gUserID = (Guid)dr["UserID"];
                            oResult.PIT = PIT;

                            if (columns.Contains("SalesRepCode") && dr["SalesRepCode"] != DBNull.Value)
                            {
                                oResult.SalesRepCode = (string)dr["SalesRepCode"];
                            }

                            // ContactComp holds compressed bytes; they are unzipped with
                            // Zip.UnZipData and the result is handed to the client info object's
                            // LoadSerialization.
                            if (columns.Contains("ContactComp") && dr["ContactComp"] != DBNull.Value)
                            {
                                //Load Client Info from User's personal Info (Ship-To moved to package level)
                                oResult.clientinfo.LoadSerialization(Zip.UnZipData((byte[])dr["ContactComp"]));
                            }

                            if (columns.Contains("WorkflowQueueStatus") && dr["WorkflowQueueStatus"] != DBNull.Value)
                            {
                                oResult.WorkflowQueueStatus = Convert.ToInt32(dr["WorkflowQueueStatus"]);
                            }

                            if (columns.Contains("SiteMeasurementDate") && dr["SiteMeasurementDate"] != DBNull.Value)
                            {
                                oResult.SiteMeasurementDate = Convert.ToDateTime(dr["SiteMeasurementDate"]);
                            }

                            if (columns.Contains("FollowupDate") && dr["FollowupDate"] != DBNull.Value)
                            {
                                oResult.FollowUpDate = Convert.ToDateTime(dr["FollowupDate"]);
                            }

                            if (columns.Contains("LastServerUpdate") && dr["LastServerUpdate"] != DBNull.Value)
                            {
                                oResult.LastServerUpdate = Convert.ToDateTime(dr["LastServerUpdate"]);
                            }

                            QuoteShippingInfo quoteShippingInfo = new QuoteShippingInfo();

                            if (columns.Contains("QSAName") && dr["QSAName"] != DBNull.Value)
                            {
                                quoteShippingInfo.Name = (string)dr["QSAName"];
                            }

                            if (columns.Contains("QSAAddress1") && dr["QSAAddress1"] != DBNull.Value)
                            {
                                quoteShippingInfo.Address1 = (string)dr["QSAAddress1"];
                            }

                            // QuoteShippingAddress is read after QSAAddress1, so when a result set
                            // carries both columns its value replaces the QSA one;
                            // QuoteShippingLot overrides QSALot the same way below.
                            if (columns.Contains("QuoteShippingAddress") && dr["QuoteShippingAddress"] != DBNull.Value)
                            {
                                quoteShippingInfo.Address1 = (string)dr["QuoteShippingAddress"];
                            }

                            if (columns.Contains("QSAAddress2") && dr["QSAAddress2"] != DBNull.Value)
                            {
                                quoteShippingInfo.Address2 = (string)dr["QSAAddress2"];
                            }

                            if (columns.Contains("QSAAddress3") && dr["QSAAddress3"] != DBNull.Value)
                            {
                                quoteShippingInfo.Address3 = (string)dr["QSAAddress3"];
                            }

                            if (columns.Contains("QSALot") && dr["QSALot"] != DBNull.Value)
                            {
                                quoteShippingInfo.Lot = (string)dr["QSALot"];
                            }

                            if (columns.Contains("QuoteShippingLot") && dr["QuoteShippingLot"] != DBNull.Value)
                            {
                                quoteShippingInfo.Lot = (string)dr["QuoteShippingLot"];
                            }

                            if (columns.Contains("QSACity") && dr["QSACity"] != DBNull.Value)
                            {
                                quoteShippingInfo.City = (string)dr["QSACity"];
                            }

                            if (columns.Contains("QSAState") && dr["QSAState"] != DBNull.Value)
                            {
                                quoteShippingInfo.State = (string)dr["QSAState"];
                            }

                            if (columns.Contains("QSACountry") && dr["QSACountry"] != DBNull.Value)
                            {
                                quoteShippingInfo.Country = (string)dr["QSACountry"];
                            }

                            if (columns.Contains("QSAPostalCode") && dr["QSAPostalCode"] != DBNull.Value)
                            {
                                quoteShippingInfo.PostalCode = (string)dr["QSAPostalCode"];
                            }

                            if (columns.Contains("QSACounty") && dr["QSACounty"] != DBNull.Value)
                            {
                                quoteShippingInfo.County = (string)dr["QSACounty"];
                            }

                            if (columns.Contains("QSAPhone") && dr["QSAPhone"] != DBNull.Value)
                            {
                                quoteShippingInfo.Phone = (string)dr["QSAPhone"];
                            }

                            if (columns.Contains("QSAFax") && dr["QSAFax"] != DBNull.Value)
                            {
                                quoteShippingInfo.Fax = (string)dr["QSAFax"];
                            }

                            if (columns.Contains("QSAClientShippingRecordID") && dr["QSAClientShippingRecordID"] != DBNull.Value)
                            {
                                // The record ID is unboxed to Guid, so that column must hold a
                                // uniqueidentifier; the three custom fields use ToString and
                                // accept any column type.
                                quoteShippingInfo.ClientShippingRecordID = (Guid)dr["QSAClientShippingRecordID"];
                            }

                            if (columns.Contains("QSAAddressOverride") && dr["QSAAddressOverride"] != DBNull.Value)
                            {
                                // Convert.ToBoolean accepts a bit column or a number, where any
                                // non-zero value means true.
                                quoteShippingInfo.AddressOverride = Convert.ToBoolean(dr["QSAAddressOverride"]);
                            }

                            if (columns.Contains("QSACustomField1") && dr["QSACustomField1"] != DBNull.Value)
                            {
                                quoteShippingInfo.CustomField1 = dr["QSACustomField1"].ToString();
                            }

                            if (columns.Contains("QSACustomField2") && dr["QSACustomField2"] != DBNull.Value)
                            {
                                quoteShippingInfo.CustomField2 = dr["QSACustomField2"].ToString();
                            }

                            if (columns.Contains("QSACustomField3") && dr["QSACustomField3"] != DBNull.Value)
                            {
                                quoteShippingInfo.CustomField3 = dr["QSACustomField3"].ToString();
                            }

                            // The shipping object is attached even when no QSA column was present,
                            // so callers get an object with unset fields rather than null.
                            oResult.quoteShippingInfo = quoteShippingInfo;

                            if (columns.Contains("FirstOrderDate") && dr["FirstOrderDate"] != DBNull.Value)
                            {
                                oResult.FirstOrderDate = (DateTime)dr["FirstOrderDate"];
                            }
                            
                            if (columns.Contains("ChildType") && dr["ChildType"] != DBNull.Value)
                            {
                                oResult.ChildType = (ChildQuoteTypes)dr["ChildType"];
                            }

                            // ClientName, UserName, CustomerEventNumber and OpportunityID fall
                            // back to the literal "None" when the column is absent or null, as
                            // happens when the left join to Clients finds no client.
                            if (columns.Contains("ClientName") && dr["ClientName"] != DBNull.Value)
                            {
                                oResult.ClientName = (string)dr["ClientName"];
                            }
                            else
                            {
                                oResult.ClientName = "None";
                            }
                            
                            if (columns.Contains("UserName") && dr["UserName"] != DBNull.Value)
                            {
                                oResult.UserName = (string)dr["UserName"];
                            }
                            else
                            {
                                oResult.UserName = "None";
                            }

                            if (columns.Contains("IncidentNumber") && dr["IncidentNumber"] != DBNull.Value)
                            {
                                oResult.CustomerEventNumber = (string)dr["IncidentNumber"];
                            }
                            else
                            {
                                oResult.CustomerEventNumber = "None";
                            }

                            if (columns.Contains("OpportunityID") && dr["OpportunityID"] != DBNull.Value)
                            {
                                oResult.OpportunityID = (string)dr["OpportunityID"];
                            }
                            else
                            {
                                oResult.OpportunityID = "None";
                            }

                            // Vendor details are loaded per result over a second connection,
                            // conn2, because dr is still open on conn, and both loaders share
                            // conn2. DealerVendors is cleared inside the delegate so that running
                            // the delegate again does not add the same vendors twice.
                            m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn2) {
                                oResult.DealerVendors.Clear();
                                LoadDealerVendorQuotesForSearch(oResult, conn2);
                                LoadNonFENMEROVendorInfo(oResult, conn2);
                            });

                            // Results keep the reader's order, which follows the caller's ORDER BY
                            // text when there is one.
                            Results.Add(oResult);
                        }
                    }
                }
                            
                return Results;
            });
        }
       
        #endregion

        /// <summary>
        /// Resolves a quote number to its QuoteID with a VarChar(50) parameter, then loads the full
        /// quote through LoadQuote. Returns null when no row matches or the QuoteID is null. If
        /// several quotes share the number, only the first row read is used, and with no ORDER BY
        /// the server decides which row comes first.
        /// </summary>
        public override clsQuotation LoadQuoteFromQuoteNumber(string QuoteNumber)
        {
            // Guid.Empty marks "not found" and is tested after the delegate returns.
            Guid gQuoteID = Guid.Empty;

            m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn) {
                using( SqlCommand command = new SqlCommand("Select QuoteID from Quotes where QuoteNumber = @QuoteNumber", conn) )
                {
                    SqlParameter parameter = new SqlParameter("@QuoteNumber", SqlDbType.VarChar, 50);
                    parameter.Value = QuoteNumber;
                    command.Parameters.Add(parameter);
                    command.CommandTimeout = CommandTimeOut;
                    command.CommandType = CommandType.Text;

                    using (SqlDataReader dr = command.ExecuteReader())
                    {
                        // Only the first row is inspected; a missing row or a null QuoteID leaves
                        // gQuoteID empty.
                        if (dr.Read() && dr["QuoteID"] != DBNull.Value)
                        {
                            gQuoteID = (Guid)dr[0];
                        }
                    }
                }
            });

            // LoadQuote is called after the delegate has returned, not inside it.
            if (gQuoteID != Guid.Empty)
            {
                return LoadQuote(gQuoteID);
            }
            return null;
        }

        /// <summary>
        /// Reads the ship date from the column that matches the quote's schema version: EVERYTHING
        /// reads ShipDate, SMALL reads ShipDateSmall, and any other version throws. No row or a
        /// null value gives DateTime.MinValue.
        /// </summary>
        public override DateTime GetShipDate(Guid QuoteID)
        {
            return m_oRetry.ExecuteWithRetry<DateTime>(delegate(
                    SqlConnection conn) { 
                        string query;
                        DateTime shipDate = DateTime.MinValue;

                        // The version is fetched before the query text is chosen, because it
                        // decides which column to select.
                        QuoteRowSchemaVersions schemaVersion = GetQuoteSchemaVersion(QuoteID);

                        switch (schemaVersion)
                        { 
                            case QuoteRowSchemaVersions.EVERYTHING:
                                query = "Select ShipDate from Quotes where QuoteID = @QuoteID";
                                break;
                            case QuoteRowSchemaVersions.SMALL:
                                query = "Select ShipDateSmall from Quotes where QuoteID = @QuoteID";
                                break;
                            // Any version other than the two handled ones raises an exception
                            // rather than falling back to a column.
                            default:
                                throw new System.Exception("Unhandled schema version " + schemaVersion.ToString());
                        }
                        
                        using( SqlCommand command = new SqlCommand(query, conn))
                        {   
                            command.Parameters.AddWithValue("@QuoteID", QuoteID);
                            command.CommandTimeout = CommandTimeOut;
                            command.CommandType = CommandType.Text;

                            using (SqlDataReader dr = command.ExecuteReader())
                            {
                                // IsDBNull is checked first because GetDateTime throws on a null
                                // value.
                                if (dr.Read() && !dr.IsDBNull(0))
                                {
                                    shipDate = dr.GetDateTime(0);
                                }
                            }		

                            return shipDate;
                        }
            });
        }

        /// <summary>
        /// Always reads DateRequestedSmall, whatever the schema version, and returns
        /// DateTime.MinValue for a missing row or a null value.
        /// </summary>
        public override DateTime GetDateRequested(Guid QuoteID)
        {
            return m_oRetry.ExecuteWithRetry<DateTime>(delegate(
                    SqlConnection conn) { 
                DateTime DateRequested = DateTime.MinValue;
                using( SqlCommand command = new SqlCommand("Select DateRequestedSmall from Quotes Where QuoteID = @QuoteID", conn))
                {
                    // The ID is bound as its string form, so AddWithValue types the parameter as
                    // text and the comparison with QuoteID relies on SQL Server's conversion. No
                    // CommandTimeout is set here, so the SqlCommand default of 30 seconds applies
                    // instead of CommandTimeOut.
                    command.Parameters.AddWithValue("@QuoteID", QuoteID.ToString());

                    using (SqlDataReader reader = command.ExecuteReader())
                    {
                        if(reader.Read() && ! reader.IsDBNull(0))
                        {
                            DateRequested = reader.GetDateTime(0);
                        }
                    }
                }
                // DateTime.MinValue stands for "no date" here, as it does in GetShipDate.
                return DateRequested;
            });
        }
    }
}
