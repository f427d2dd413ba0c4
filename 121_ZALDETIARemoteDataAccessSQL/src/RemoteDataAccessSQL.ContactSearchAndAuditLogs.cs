/*
 * Reads and writes contact and audit-log data in SQL Server for the RemoteDataAccessSQL class.
 * FillContactRow copies a ClientsStruct into a DataRow, turning blank strings and zero numbers
 * into DBNull and zipping the disclaimer and brand-discount data. PerformContactSearch builds a
 * WHERE clause from the search list and the user's permissions. It runs a COUNT query to work out
 * the page count, then a second, possibly nested, TOP query to fetch one page of summary rows. The
 * audit methods build SELECT text, optionally filtered and capped, map each reader row into the
 * IntegrationLog list types, and run each query inside a lambda passed to
 * m_oRetry.ExecuteWithRetry, which supplies the connection.
 */
using System;
using System.Linq;
using System.Xml.Serialization;
using System.Data;
using System.Data.SqlClient;
using System.Text;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using ZALDETIA.User;
using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary.NameValue;
using FENMERO.ParadigmSqlRetry.SqlServer;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        #region "Contacts"
        /// <summary>
        /// Copies the fields of oCD into the matching columns of myDataRow. Blank strings become
        /// DBNull, and numeric fields become DBNull at zero; the split phone and fax number parts
        /// also become DBNull when negative. Only DisclaimerPreference is null-checked, so every
        /// other string field must be non-null because its Length is read directly. The row is only
        /// filled here, not added to a table or saved.
        /// </summary>
        private void FillContactRow(DataRow myDataRow, ClientsStruct oCD)
        {
            // Booleans are stored as 1 or 0 through Convert.ToInt32, here and for CreditHold and
            // BillingAsShip below.
            myDataRow["HavePreferences"] = Convert.ToInt32(oCD.HavePreferences);
            // The disclaimer is compressed by Zip.ZipData before it is stored; a null or empty
            // value is stored as NULL instead.
            if (oCD.DisclaimerPreference != null && oCD.DisclaimerPreference.Length > 0)
                myDataRow["Disclaimer"] = Zip.ZipData(oCD.DisclaimerPreference);
            else
                myDataRow["Disclaimer"] = DBNull.Value;
            // Each Ship and Bill text field below follows the same rule: an empty string is
            // written as DBNull, so the column holds NULL rather than an empty string.
            if (oCD.ShipName.Length == 0)
                myDataRow["ShipName"] = DBNull.Value;
            else
                myDataRow["ShipName"] = oCD.ShipName;
            if (oCD.ShipAddr1.Length == 0)
                myDataRow["ShipAddr1"] = DBNull.Value;
            else
                myDataRow["ShipAddr1"] = oCD.ShipAddr1;
            if (oCD.ShipAddr2.Length == 0)
                myDataRow["ShipAddr2"] = DBNull.Value;
            else
                myDataRow["ShipAddr2"] = oCD.ShipAddr2;
            if (oCD.ShipCity.Length == 0)
                myDataRow["ShipCity"] = DBNull.Value;
            else
                myDataRow["ShipCity"] = oCD.ShipCity;
            if (oCD.ShipState.Length == 0)
                myDataRow["ShipState"] = DBNull.Value;
            else
                myDataRow["ShipState"] = oCD.ShipState;
            if (oCD.ShipZip.Length == 0)
                myDataRow["ShipZip"] = DBNull.Value;
            else
                myDataRow["ShipZip"] = oCD.ShipZip;
            if (oCD.ShipPhone.Length == 0)
                myDataRow["ShipPhone"] = DBNull.Value;
            else
                myDataRow["ShipPhone"] = oCD.ShipPhone;
            if (oCD.ShipFax.Length == 0)
                myDataRow["ShipFax"] = DBNull.Value;
            else
                myDataRow["ShipFax"] = oCD.ShipFax;
            // Only a ShipDiscount of exactly 0 is stored as NULL; any other value, negative
            // included, is stored as it is.
            if (oCD.ShipDiscount == 0)
                myDataRow["ShipDiscount"] = DBNull.Value;
            else
                myDataRow["ShipDiscount"] = oCD.ShipDiscount;
            if (oCD.ShipPaymentTerm.Length == 0)
                myDataRow["ShipPaymentTerm"] = DBNull.Value;
            else
                myDataRow["ShipPaymentTerm"] = oCD.ShipPaymentTerm;
            myDataRow["CreditHold"] = Convert.ToInt32(oCD.CreditHold);
            if (oCD.IntegrationID.Length == 0)
                myDataRow["IntegrationID"] = DBNull.Value;
            else
                myDataRow["IntegrationID"] = Convert.ToString(oCD.IntegrationID);
            if (oCD.BillName.Length == 0)
                myDataRow["BillName"] = DBNull.Value;
            else
                myDataRow["BillName"] = oCD.BillName;
            if (oCD.BillAddr1.Length == 0)
                myDataRow["BillAddr1"] = DBNull.Value;
            else
                myDataRow["BillAddr1"] = oCD.BillAddr1;
            if (oCD.BillAddr2.Length == 0)
                myDataRow["BillAddr2"] = DBNull.Value;
            else
                myDataRow["BillAddr2"] = oCD.BillAddr2;
            if (oCD.BillCity.Length == 0)
                myDataRow["BillCity"] = DBNull.Value;
            else
                myDataRow["BillCity"] = oCD.BillCity;
            if (oCD.BillState.Length == 0)
                myDataRow["BillState"] = DBNull.Value;
            else
                myDataRow["BillState"] = oCD.BillState;
            if (oCD.BillZip.Length == 0)
                myDataRow["BillZip"] = DBNull.Value;
            else
                myDataRow["BillZip"] = oCD.BillZip;
            if (oCD.BillPhone.Length == 0)
                myDataRow["BillPhone"] = DBNull.Value;
            else
                myDataRow["BillPhone"] = oCD.BillPhone;
            if (oCD.BillFax.Length == 0)
                myDataRow["BillFax"] = DBNull.Value;
            else
                myDataRow["BillFax"] = oCD.BillFax;
            if (oCD.BillCustomerInfo.Length == 0)
                myDataRow["BillCustomerInfo"] = DBNull.Value;
            else
                myDataRow["BillCustomerInfo"] = oCD.BillCustomerInfo;
            if (oCD.ShipCustomerInfo.Length == 0)
                myDataRow["ShipCustomerInfo"] = DBNull.Value;
            else
                myDataRow["ShipCustomerInfo"] = oCD.ShipCustomerInfo;
            if (oCD.Lot.Length == 0)
                myDataRow["Lot"] = DBNull.Value;
            else
                myDataRow["Lot"] = oCD.Lot;
            if (oCD.ShipCountry.Length == 0)
                myDataRow["ShipCountry"] = DBNull.Value;
            else
                myDataRow["ShipCountry"] = oCD.ShipCountry;
            if (oCD.BillCountry.Length == 0)
                myDataRow["BillCountry"] = DBNull.Value;
            else
                myDataRow["BillCountry"] = oCD.BillCountry;
            if (oCD.ShipCounty.Length == 0)
                myDataRow["ShipCounty"] = DBNull.Value;
            else
                myDataRow["ShipCounty"] = oCD.ShipCounty;
            if (oCD.BillCounty.Length == 0)
                myDataRow["BillCounty"] = DBNull.Value;
            else
                myDataRow["BillCounty"] = oCD.BillCounty;
            myDataRow["BillingAsShip"] = Convert.ToInt32(oCD.BillingSameAsShipping);
            // A CustAccountID of 0 is stored as NULL; any other value goes through
            // Convert.ToInt32.
            if (oCD.CustAccountID == 0)
                myDataRow["CustAccountID"] = DBNull.Value;
            else
                myDataRow["CustAccountID"] = Convert.ToInt32(oCD.CustAccountID);
            // Brand discounts are serialized with GetSerialization and then zipped into one
            // column. An empty collection is stored as NULL, so ShipBrandDiscounts itself must not
            // be null because Count is read directly.
            if (oCD.ShipBrandDiscounts.Count == 0)
                myDataRow["ShipBrandDiscountsComp"] = DBNull.Value;
            else
                myDataRow["ShipBrandDiscountsComp"] = Zip.ZipData(oCD.ShipBrandDiscounts.GetSerialization());
            // ClientDisclaimerID is written as it is, with no NULL mapping.
            myDataRow["ClientDisclaimerID"] = oCD.ClientDisclaimerID;
            
            // The split phone and fax numbers use a > 0 test, so zero and negative numbers become
            // NULL. Country codes and extensions are strings and become NULL when empty.
            if (oCD.BillPhoneNumber > 0)
                myDataRow["BillPhoneNumber"] = oCD.BillPhoneNumber;
            else
                myDataRow["BillPhoneNumber"] = DBNull.Value;

            if (oCD.BillPhoneAreaCode > 0)
                myDataRow["BillPhoneAreaCode"] = oCD.BillPhoneAreaCode;
            else
                myDataRow["BillPhoneAreaCode"] = DBNull.Value;

            if (oCD.BillPhoneCountryCode.Length > 0)
                myDataRow["BillPhoneCountry"] = oCD.BillPhoneCountryCode;
            else
                myDataRow["BillPhoneCountry"] = DBNull.Value;

            if (oCD.BillPhoneExtension.Length > 0)
                myDataRow["BillPhoneExtension"] = oCD.BillPhoneExtension;
            else
                myDataRow["BillPhoneExtension"] = DBNull.Value;

            if (oCD.BillFaxNumber > 0)
                myDataRow["BillFaxNumber"] = oCD.BillFaxNumber;
            else
                myDataRow["BillFaxNumber"] = DBNull.Value;

            if (oCD.BillFaxAreaCode > 0)
                myDataRow["BillFaxAreaCode"] = oCD.BillFaxAreaCode;
            else
                myDataRow["BillFaxAreaCode"] = DBNull.Value;

            if (oCD.BillFaxCountryCode.Length > 0)
                myDataRow["BillFaxCountry"] = oCD.BillFaxCountryCode;
            else
                myDataRow["BillFaxCountry"] = DBNull.Value;

            if (oCD.BillFaxExtension.Length > 0)
                myDataRow["BillFaxExtension"] = oCD.BillFaxExtension;
            else
                myDataRow["BillFaxExtension"] = DBNull.Value;

            if (oCD.ShipPhoneNumber > 0)
                myDataRow["ShipPhoneNumber"] = oCD.ShipPhoneNumber;
            else
                myDataRow["ShipPhoneNumber"] = DBNull.Value;

            if (oCD.ShipPhoneAreaCode > 0)
                myDataRow["ShipPhoneAreaCode"] = oCD.ShipPhoneAreaCode;
            else
                myDataRow["ShipPhoneAreaCode"] = DBNull.Value;

            if (oCD.ShipPhoneCountryCode.Length > 0)
                myDataRow["ShipPhoneCountry"] = oCD.ShipPhoneCountryCode;
            else
                myDataRow["ShipPhoneCountry"] = DBNull.Value;

            if (oCD.ShipPhoneExtension.Length > 0)
                myDataRow["ShipPhoneExtension"] = oCD.ShipPhoneExtension;
            else
                myDataRow["ShipPhoneExtension"] = DBNull.Value;

            if (oCD.ShipFaxNumber > 0)
                myDataRow["ShipFaxNumber"] = oCD.ShipFaxNumber;
            else
                myDataRow["ShipFaxNumber"] = DBNull.Value;

            if (oCD.ShipFaxAreaCode > 0)
                myDataRow["ShipFaxAreaCode"] = oCD.ShipFaxAreaCode;
            else
                myDataRow["ShipFaxAreaCode"] = DBNull.Value;

            if (oCD.ShipFaxCountryCode.Length > 0)
                myDataRow["ShipFaxCountry"] = oCD.ShipFaxCountryCode;
            else
                myDataRow["ShipFaxCountry"] = DBNull.Value;

            if (oCD.ShipFaxExtension.Length > 0)
                myDataRow["ShipFaxExtension"] = oCD.ShipFaxExtension;
            else
                myDataRow["ShipFaxExtension"] = DBNull.Value;

            if (oCD.ShipLastName.Length > 0)
                myDataRow["ShipLastName"] = oCD.ShipLastName;
            else
                myDataRow["ShipLastName"] = DBNull.Value;

            if (oCD.ShipFirstName.Length > 0)
                myDataRow["ShipFirstName"] = oCD.ShipFirstName;
            else
                myDataRow["ShipFirstName"] = DBNull.Value;

            if (oCD.ShipEmail.Length > 0)
                myDataRow["ShipEmail"] = oCD.ShipEmail;
            else
                myDataRow["ShipEmail"] = DBNull.Value;

            // Status is narrowed to a byte, so a value outside 0 to 255 makes Convert.ToByte throw
            // OverflowException.
            myDataRow["Status"] = Convert.ToByte(oCD.Status);

            // ContactExtraField1 to 3 land in the columns named ExtraField1 to 3, with empty
            // strings mapped to NULL.
            if (oCD.ContactExtraField1.Length > 0)
                myDataRow["ExtraField1"] = oCD.ContactExtraField1;
            else
                myDataRow["ExtraField1"] = DBNull.Value;

            if (oCD.ContactExtraField2.Length > 0)
                myDataRow["ExtraField2"] = oCD.ContactExtraField2;
            else
                myDataRow["ExtraField2"] = DBNull.Value;

            if (oCD.ContactExtraField3.Length > 0)
                myDataRow["ExtraField3"] = oCD.ContactExtraField3;
            else
                myDataRow["ExtraField3"] = DBNull.Value;

            // LastUpdated takes its time from GetServerTime rather than the local clock. It is
            // written as a "yyyy-MM-dd HH:mm:ss" string, so fractional seconds are dropped.
            myDataRow["LastUpdated"] = (GetServerTime()).ToString("yyyy-MM-dd HH:mm:ss");
        }

        /// <summary>
        /// Turns a comma-separated list of possibly dotted column names into bracket-quoted SQL
        /// identifiers. Each part is trimmed, its existing quoting is removed by UnquoteIdentifier
        /// and then re-applied by QuoteIdentifier, so input already in brackets is not quoted
        /// twice. For example "Contacts.ShipLastName, ShipCity" becomes "[Contacts].[ShipLastName],
        /// [ShipCity]". A sort direction such as "ShipCity DESC" would be quoted as part of the
        /// name, so callers must pass bare names.
        /// </summary>
        private static string QuoteColumnName(string name)
        {
            // The builder is used only for its quoting methods and is never attached to a data
            // adapter.
            using (SqlCommandBuilder builder = new SqlCommandBuilder())
            {
                return String.Join(", ", name.Split(',').Select(column =>
                    String.Join(".", column.Trim().Split('.').Select(part => builder.QuoteIdentifier(builder.UnquoteIdentifier(part.Trim())))))); 
            }
        }

        /// <summary>
        /// Fetches all matches in one unpaged, ascending list ordered by ShipLastName. Passing 0
        /// for both the page and the page size turns paging off, and the page count in maxpage is
        /// thrown away.
        /// </summary>
        public override ClientsStructSearchResultList PerformContactSearch(SqlSearchList searchList)
        {
            int maxpage = 1;
            return PerformContactSearch(searchList, 0, 0, null, true, ref maxpage);
        }

        /// <summary>
        /// Returns the contacts matching every entry of searchList that the current user may see.
        /// Paging is on only when both currentPage (1-based) and contactsPerPage are positive; then
        /// maxPage is set to the page count, otherwise it keeps the caller's value. orderBy is a
        /// bare column name that defaults to ShipLastName, and ascending sets the direction.
        /// </summary>
        public override ClientsStructSearchResultList PerformContactSearch(SqlSearchList searchList, int currentPage, int contactsPerPage, string orderBy, bool ascending, ref int maxPage)
        {
            // A ref parameter cannot be used inside a lambda, so the page count is kept in this
            // local and copied into maxPage only after the retry call returns.
            int? maxPagetemp = null;
            var results = m_oRetry.ExecuteWithRetry<ClientsStructSearchResultList>((conn) =>
            {
                // Everything the lambda returns is created inside it, so each run of the lambda
                // starts from an empty list.
                ClientsStructSearchResultList outClients = new ClientsStructSearchResultList();              
                string userSecurity = GetUserSecurity();
                // Two permissions decide the row filter. SeeAllContacts shows every contact.
                // SeeAllContactsForAssociatedClients on its own limits rows to contacts linked to
                // this user's clients. With neither permission, rows are limited to contacts whose
                // own UserID is gUserID.
                bool seeAllContactsForClients = UserSecurityParser.ValidateSecurity(userSecurity, TablesAndPermissionNames.SeeAllContactsForAssociatedClients.ToString());
                bool seeAllContacts = UserSecurityParser.ValidateSecurity(userSecurity, TablesAndPermissionNames.SeeAllContacts.ToString());
                // The first page uses a simple TOP query; later pages need the nested form built
                // further down.
                bool doPaging = currentPage > 0 && contactsPerPage > 0;
                bool firstPage = doPaging && currentPage == 1;
                StringBuilder sqlBuildSelect = new StringBuilder();
                //Add the Where for the search Parameters
                StringBuilder sqlBuildWhere = new StringBuilder();
            
                // needWhere stays true until the first condition is written, and every later
                // condition is prefixed with AND.
                bool needWhere = true;
                if (searchList.Count > 0)
                {
                    sqlBuildWhere.Append(" WHERE ");
                    foreach (SqlSearch search in searchList)
                    {
                        if (!needWhere)
                            sqlBuildWhere.Append(" AND ");
                        else
                            needWhere = false;

                        // The raw value goes through SQLHelper first, and NeedsLikeClause on the
                        // result picks LIKE or plain equality.
                        string searchString = SQLHelper.MakeSQLStatementForWCSearchWithSQLWCSupport(search.Search);
                        // Field names from the search are quoted as identifiers rather than pasted
                        // into the SQL raw.
                        string fieldName = QuoteColumnName(search.FieldName);
                        if (SQLHelper.NeedsLikeClause(searchString))
                            sqlBuildWhere.Append(fieldName + " LIKE ");
                        else
                            sqlBuildWhere.Append(fieldName + " = ");
                        // Integer fields are parsed and printed again with the invariant culture,
                        // so only a plain number reaches the SQL. Text that is not an integer
                        // makes int.Parse throw FormatException out of the search. String values
                        // are wrapped in single quotes, and any other field type throws.
                        if (search.FieldType == typeof(int))
                            sqlBuildWhere.Append(int.Parse(searchString.Trim(), System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture));
                        else if (search.FieldType == typeof(String))
                            sqlBuildWhere.Append("'" + searchString + "'");
                        else
                            throw new Exception("Unhandled search type of " + search.FieldType.ToString() + " found.");
                    }
                }

                // Neither permission: keep only contacts owned by the current user.
                if (!seeAllContactsForClients && !seeAllContacts)
                {
                    if (needWhere)
                    {
                        sqlBuildWhere.Append(" Contacts.UserID = '" + gUserID.ToString() + "'");
                        needWhere = false;
                    }
                    else
                        sqlBuildWhere.Append(" AND Contacts.UserID = '" + gUserID.ToString() + "'");
                }
                else if (seeAllContactsForClients && !seeAllContacts)
                {
                    // Associated-clients permission only: filter on UsersToClients, which both
                    // queries below join in for this same case.
                    if (needWhere)
                    {
                        sqlBuildWhere.Append(" UsersToClients.UserID = '" + gUserID.ToString() + "'");
                        needWhere = false;
                    }
                    else
                        sqlBuildWhere.Append(" AND UsersToClients.UserID = '" + gUserID.ToString() + "'");
                }
                //Add Only active clients
                if (needWhere)
                {
                    // Contacts whose Status is neither 0 nor NULL are excluded whatever the
                    // permissions.
                    sqlBuildWhere.Append(" (Contacts.Status = 0 OR Contacts.Status is NULL)");
                    needWhere = false;
                }
                else
                    sqlBuildWhere.Append(" AND (Contacts.Status = 0 OR Contacts.Status is NULL)");

                //Prep full SQL Query String
                int contactsFound = -1;
                sqlBuildSelect = new StringBuilder();
                // The count uses DISTINCT ContactID because the client joins can return the same
                // contact once for each linked client.
                sqlBuildSelect.Append("SELECT COUNT(DISTINCT Contacts.ContactID) as MaxContacts FROM Contacts ");
                // These joins must match the ones in the page query so that the count and the
                // fetched page agree.
                if (seeAllContactsForClients && !seeAllContacts)
                {
                    sqlBuildSelect.Append(" INNER JOIN ContactsToClients ON Contacts.ContactID = ContactsToClients.ContactID ");
                    sqlBuildSelect.Append(" INNER JOIN UsersToClients ON ContactsToClients.ClientID = UsersToClients.ClientID ");
                }
                sqlBuildSelect.Append(sqlBuildWhere);
                SqlCommand cmdSelect = new SqlCommand(sqlBuildSelect.ToString(), conn);
                cmdSelect.CommandType = System.Data.CommandType.Text;

                using (SqlDataReader toRead = cmdSelect.ExecuteReader())
                {
                    while (toRead.Read())
                    {
                        // maxPage is the count divided by the page size, rounded up: 45 contacts
                        // at 20 per page give (45 + 19) / 20 = 3. A NULL count is read as 1.
                        contactsFound = toRead["MaxContacts"] != DBNull.Value ? (int)toRead["MaxContacts"] : 1;
                        if (doPaging)
                            maxPagetemp = (contactsFound + contactsPerPage - 1) / contactsPerPage;
                    }
                }

                sqlBuildSelect = new StringBuilder();
                if (firstPage)
                    sqlBuildSelect.Append("SELECT DISTINCT TOP " + contactsPerPage);
                else if (doPaging)
                {
                    // Later pages select the first currentPage * contactsPerPage rows and take the
                    // last slice by reversing the order under TOP. On the last page the slice is
                    // cut to the rows that remain. With 45 contacts at 20 per page, page 3 gives
                    // 60 > 45, so leftover = 45 - 40 = 5 and rows 41 to 45 come back rather than
                    // rows 26 to 45.
                    if (((currentPage - 1) * contactsPerPage + contactsPerPage) > contactsFound)
                    {
                        int leftOver = contactsFound - ((currentPage - 2) * contactsPerPage + contactsPerPage);
                        sqlBuildSelect.Append("SELECT * FROM ( SELECT TOP " + leftOver + " * FROM ( SELECT DISTINCT TOP " + ((currentPage - 1) * contactsPerPage + contactsPerPage));
                    }
                    else
                        sqlBuildSelect.Append("SELECT * FROM ( SELECT TOP " + contactsPerPage + " * FROM ( SELECT DISTINCT TOP " + ((currentPage - 1) * contactsPerPage + contactsPerPage));
                }
                else
                    sqlBuildSelect.Append("SELECT DISTINCT");

                // Only these summary columns are fetched, and the reader loop below reads exactly
                // these names.
                sqlBuildSelect.Append(" contacts.ContactID, contacts.ShipName, contacts.ShipFirstName, contacts.ShipLastName, contacts.ShipAddr1, contacts.ShipAddr2, ");
                sqlBuildSelect.Append(" contacts.ShipCity, contacts.ShipState, contacts.ShipZip, contacts.ShipPhone, contacts.ShipFax, ");
                sqlBuildSelect.Append(" contacts.BillName, contacts.BillAddr1, contacts.BillAddr2, contacts.BillCity, contacts.BillZip, contacts.BillState, contacts.BillPhone, contacts.BillFax ");
                sqlBuildSelect.Append(" FROM Contacts");
                //Add the Join for the contact to client mapping of we can only see contacts for associated clients
                if (seeAllContactsForClients && !seeAllContacts)
                {
                    sqlBuildSelect.Append(" INNER JOIN ContactsToClients ON Contacts.ContactID = ContactsToClients.ContactID ");
                    sqlBuildSelect.Append(" INNER JOIN UsersToClients ON ContactsToClients.ClientID = UsersToClients.ClientID ");
                }
                sqlBuildSelect.Append(sqlBuildWhere);
                // orderColumn is quoted once and reused in the inner and outer ORDER BY clauses.
                string orderColumn = String.IsNullOrEmpty(orderBy) ? null : QuoteColumnName(orderBy);
                //Add default order by
                if (!String.IsNullOrEmpty(orderBy))
                    sqlBuildSelect.Append(" ORDER BY " + orderColumn);
                else
                    sqlBuildSelect.Append(" ORDER BY ShipLastName");

                // This direction applies to the innermost query, which decides which rows fall
                // within the first N.
                sqlBuildSelect.Append(ascending ? " ASC" : " DESC");

                // On later pages the middle query sorts the opposite way so its TOP keeps the last
                // rows of the inner set, and the outer query sorts back. For example, ascending
                // page 2 at 20 per page: the inner query takes rows 1 to 40, the middle takes 20
                // descending (rows 40 down to 21), and the outer returns rows 21 to 40 ascending.
                if (doPaging && !firstPage)
                {
                    if (!String.IsNullOrEmpty(orderBy))
                    {
                        sqlBuildSelect.Append(" ) subquery ORDER BY " + orderColumn);
                        sqlBuildSelect.Append(ascending ? " DESC" : " ASC");
                        sqlBuildSelect.Append(" ) subquery2 ORDER BY " + orderColumn);
                        sqlBuildSelect.Append(ascending ? " ASC" : " DESC");
                    }
                    else
                    {
                        sqlBuildSelect.Append(" ) subquery ORDER BY ShipLastName" + (ascending ? " DESC" : " ASC") + " ) subquery2 ORDER BY ShipLastName" + (ascending ? " ASC" : " DESC"));
                    }
                }


                SqlCommand cmdSelect2 = new SqlCommand(sqlBuildSelect.ToString(), conn);
                cmdSelect2.CommandType = System.Data.CommandType.Text;

                using (SqlDataReader toRead = cmdSelect2.ExecuteReader())
                {
                    while (toRead.Read())
                    {
                        ClientsStructSearchResult tempClient = new ClientsStructSearchResult();
                        // ContactID is cast to Guid without a NULL check; each text column maps
                        // NULL to a null string.
                        tempClient.ContactID = (Guid)toRead["ContactID"];
                        tempClient.ShipName = toRead["ShipName"] != DBNull.Value ? (string)toRead["ShipName"] : null;
                        tempClient.ShipFirstName = toRead["ShipFirstName"] != DBNull.Value ? (string)toRead["ShipFirstName"] : null;
                        tempClient.ShipLastName = toRead["ShipLastName"] != DBNull.Value ? (string)toRead["ShipLastName"] : null;
                        tempClient.ShipAddress1 = toRead["ShipAddr1"] != DBNull.Value ? (string)toRead["ShipAddr1"] : null;
                        tempClient.ShipAddress2 = toRead["ShipAddr2"] != DBNull.Value ? (string)toRead["ShipAddr2"] : null;
                        tempClient.ShipCity = toRead["ShipCity"] != DBNull.Value ? (string)toRead["ShipCity"] : null;
                        tempClient.ShipState = toRead["ShipState"] != DBNull.Value ? (string)toRead["ShipState"] : null;
                        tempClient.ShipPotalCode = toRead["ShipZip"] != DBNull.Value ? (string)toRead["ShipZip"] : null;
                        tempClient.ShipPhone = toRead["ShipPhone"] != DBNull.Value ? (string)toRead["ShipPhone"] : null;
                        tempClient.ShipFax = toRead["ShipFax"] != DBNull.Value ? (string)toRead["ShipFax"] : null;
                        tempClient.BillName = toRead["BillName"] != DBNull.Value ? (string)toRead["BillName"] : null;
                        tempClient.BillAddress1 = toRead["BillAddr1"] != DBNull.Value ? (string)toRead["BillAddr1"] : null;
                        tempClient.BillAddress2 = toRead["BillAddr2"] != DBNull.Value ? (string)toRead["BillAddr2"] : null;
                        tempClient.BillCity = toRead["BillCity"] != DBNull.Value ? (string)toRead["BillCity"] : null;
                        tempClient.BillState = toRead["BillState"] != DBNull.Value ? (string)toRead["BillState"] : null;
                        tempClient.BillPotalCode = toRead["BillZip"] != DBNull.Value ? (string)toRead["BillZip"] : null;
                        tempClient.BillPhone = toRead["BillPhone"] != DBNull.Value ? (string)toRead["BillPhone"] : null;
                        tempClient.BillFax = toRead["BillFax"] != DBNull.Value ? (string)toRead["BillFax"] : null;
                        outClients.Add(tempClient);
                    }
                }


                return outClients;
            });

            // maxPagetemp is set only when paging is on, so otherwise maxPage keeps its incoming
            // value.
            if (maxPagetemp != null)
                maxPage = (int)maxPagetemp;

            return results;
        }

        #endregion

        #region "Server Processing Log"

        /// <summary>
        /// Calls the search overload with a null search, which returns every audit entry newest
        /// first with no TOP limit.
        /// </summary>
        public override ZALDETIA.IntegrationLog.ServerProcessingAuditList GetAllServerProcessingAuditEntries()
        {
            return GetAllServerProcessingAuditEntries(null);
        }

        /// <summary>
        /// Lists the detail rows whose parentid equals ParentID, oldest first by ProcessDate, along
        /// with the LineNumber of each line item when one is found.
        /// </summary>
        public override ZALDETIA.IntegrationLog.ServerProcessingAuditDetailList GetAllServerProcessingAuditDetailEntries(Guid ParentID)
        {
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                ZALDETIA.IntegrationLog.ServerProcessingAuditDetailList outList = new ZALDETIA.IntegrationLog.ServerProcessingAuditDetailList();
                // The left outer join keeps detail rows that have no matching lineitemmaster row;
                // for those rows LineNumber is NULL. The Guid is embedded in its standard string
                // form.
                string SQLCommand = "select ID, ServerProcessingAuditDetail.LineItemMasterID, AuditAction, ProcessDate, lineitemmaster.LineNumber from ServerProcessingAuditDetail left outer join lineitemmaster on lineitemmaster.lineitemmasterid = ServerProcessingAuditDetail.lineitemmasterid " +
                        "where parentid = '" + ParentID.ToString() + "' order by ProcessDate";
                using (SqlCommand cmd = new SqlCommand(SQLCommand, conn))
                {
                    using (SqlDataReader toRead = cmd.ExecuteReader())
                    {
                        while (toRead.Read())
                        {
                            ZALDETIA.IntegrationLog.ServerProcessingAuditDetail temp = new ZALDETIA.IntegrationLog.ServerProcessingAuditDetail();

                            temp.Action = (int)toRead["AuditAction"];
                            temp.ID = (Guid)toRead["ID"];
                            // LineItemMasterID is cast without a NULL check, so each detail row
                            // must hold one. LineItemMasterNumber keeps its default when
                            // LineNumber is NULL.
                            temp.LineItemMasterID = (Guid)toRead["LineItemMasterID"];
                            // ParentID comes from the argument because the query does not select
                            // it.
                            temp.ParentID = ParentID;
                            temp.ProcessDate = (DateTime)toRead["ProcessDate"];
                            if (toRead["LineNumber"] != DBNull.Value)
                                temp.LineItemMasterNumber = (int)toRead["LineNumber"];
                            outList.Add(temp);
                        }

                    }// SqlDataReader toRead 
                }// SqlCommand cmd 
                return outList;
            });
        }

        /// <summary>
        /// Lists the message rows whose AuditFK equals ParentID, oldest first by ProcessDate.
        /// </summary>
        public override ZALDETIA.IntegrationLog.ServerProcessingAuditMessageList GetAllServerProcessingAuditMessages(Guid ParentID)
        {

            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                ZALDETIA.IntegrationLog.ServerProcessingAuditMessageList outList = new ZALDETIA.IntegrationLog.ServerProcessingAuditMessageList();
                String SQLCommand = "select ID, Message, ActionTime, ProcessDate from ServerProcessingAuditMessages " +
                        "where AuditFK = '" + ParentID.ToString() + "' order by ProcessDate";
                using (SqlCommand cmd = new SqlCommand(SQLCommand, conn))
                {
                    using (SqlDataReader toRead = cmd.ExecuteReader())
                    {
                        while (toRead.Read())
                        {
                            ZALDETIA.IntegrationLog.ServerProcessingAuditMessage temp = new ZALDETIA.IntegrationLog.ServerProcessingAuditMessage();
                            // Columns are read by position, so the select order (ID, Message,
                            // ActionTime, ProcessDate) must not change. ID is read as a 64-bit
                            // integer.
                            temp.ID = toRead.GetInt64(0);
                            temp.ParentID = ParentID;
                            // GetString throws on NULL, so Message must be non-null in every row.
                            temp.Message = toRead.GetString(1);
                            // A NULL ActionTime is reported as a Time of -1.
                            if (!toRead.IsDBNull(2))
                                temp.Time = toRead.GetDouble(2);
                            else
                                temp.Time = -1;
                            temp.ProcessDate = toRead.GetDateTime(3);
                            outList.Add(temp);
                        }

                    }
                }
                return outList;
            });
        }
        #endregion
        #region "Integration Log"

        /// <summary>
        /// Returns audit entries joined with their quote number, newest first. With a null search
        /// all rows come back; otherwise each criterion that is set adds a condition.
        /// </summary>
        public override ZALDETIA.IntegrationLog.ServerProcessingAuditList GetAllServerProcessingAuditEntries(ZALDETIA.IntegrationLog.ServerProcessingAuditSearch search)
        {

            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                ZALDETIA.IntegrationLog.ServerProcessingAuditList outList = new ZALDETIA.IntegrationLog.ServerProcessingAuditList();
                string sqlCommand;

                if (search == null)
                {
                    sqlCommand = "select ServerProcessingAudit.*, Quotes.QuoteNumber from ServerProcessingAudit left outer join quotes on quotes.quoteid = ServerProcessingAudit.quoteid " +
                                    "order by ProcessDate desc";
                }
                else
                {
                    // firstCriteriaAdded picks " where " for the first condition and " and " for
                    // each later one.
                    bool firstCriteriaAdded = false;
                    // A MaxRecords above 0 adds TOP. Combined with the descending ProcessDate
                    // order, this keeps the newest MaxRecords entries.
                    if (search.MaxRecords > 0)
                        sqlCommand = "select top " + search.MaxRecords.ToString();
                    else
                        sqlCommand = "select";
                    sqlCommand += " ServerProcessingAudit.*, Quotes.QuoteNumber from ServerProcessingAudit left outer join quotes on quotes.quoteid = ServerProcessingAudit.quoteid";
                    // The date range applies only when both ends differ from DateTime.MinValue.
                    // Both bounds are inclusive and compared at whole-second precision, so an end
                    // at midnight leaves out the rest of that day.
                    if (search.CreationDateEnd != DateTime.MinValue && search.CreationDateStart != DateTime.MinValue)
                    {
                        if (!firstCriteriaAdded)
                        {
                            sqlCommand += " where ";
                            firstCriteriaAdded = true;
                        }
                        else
                            sqlCommand += " and ";
                        sqlCommand += " ProcessDate >= '" + search.CreationDateStart.ToString("yyyy-MM-dd HH:mm:ss") + "' and" +
                                      " ProcessDate <= '" + search.CreationDateEnd.ToString("yyyy-MM-dd HH:mm:ss") + "'";
                    }
                    // A LogType of 0 or more filters ProcessAction by equality; a negative value
                    // adds no filter.
                    if (search.LogType > -1)
                    {
                        if (!firstCriteriaAdded)
                        {
                            sqlCommand += " where ";
                            firstCriteriaAdded = true;
                        }
                        else
                            sqlCommand += " and ";
                        sqlCommand += " ProcessAction = " + search.LogType.ToString();
                    }

                    // A blank or whitespace-only Message adds no filter; otherwise the text goes
                    // through SearchString before it is used in LIKE.
                    if (search.Message != null && search.Message.Trim().Length > 0)
                    {
                        if (!firstCriteriaAdded)
                        {
                            sqlCommand += " where ";
                            firstCriteriaAdded = true;
                        }
                        else
                            sqlCommand += " and ";

                        sqlCommand += " Message like '" + SearchString(search.Message) + "'";

                    }
                    sqlCommand += " order by ProcessDate desc";


                }
                using (SqlCommand cmd = new SqlCommand(sqlCommand, conn))
                {
                    using (SqlDataReader toRead = cmd.ExecuteReader())
                    {
                        while (toRead.Read())
                        {

                            // FillServerAuditLogSearchObject maps each reader row, including the
                            // joined QuoteNumber column, to one audit object.
                            outList.Add(FillServerAuditLogSearchObject(toRead));
                        }

                    }// SqlDataReader toRead
                }//SqlCommand cmd 
                return outList;
            });
        }

        /// <summary>
        /// Calls the search overload with null as its only argument.
        /// </summary>
        public override ZALDETIA.IntegrationLog.IntegrationLogList GetAllIntegrationLogEntries()
        {
            return GetAllIntegrationLogEntries(null);
        }
        #endregion
    }
}
