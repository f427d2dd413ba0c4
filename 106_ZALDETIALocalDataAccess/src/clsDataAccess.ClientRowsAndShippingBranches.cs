/*
 * Writes client, shipping branch and shipping method data into the local database through
 * provider-neutral ADO.NET objects, and looks up the client linked to a user. FillClientRow and
 * FillClientRowGeneralData copy a ClientsStruct into a caller-supplied DataRow, turning empty text
 * and zero numbers into DBNull and sending address fields to encrypted columns when a key is
 * given. AddShippingBranches and AddShippingMethods first empty their tables, then load an empty
 * schema, add one row per list item and store the rows with a single adapter Update. The public
 * overloads without a connection take m_oLockObject, open a connection, call the connection-taking
 * overload and close the connection afterwards.
 */
using System;
using System.Data;
using ZALDETIA.CommonLibrary.Security;
using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary.Scheduling;
using System.Collections.Generic;
using System.Data.Common;
using System.Text;

namespace ZALDETIA.LocalDataAccess
{
    public partial class clsDataAccess : ZALDETIA.IDataAccess.IDataAccess
    {
        /// <summary>
        /// Sets the row's columns from oCD, using the key to choose between plain and encrypted
        /// storage for the name, address, phone, fax, country, county and customer-info fields.
        /// sEncryptionKey must not be null because its Length is read, and the string members
        /// checked with Length must not be null either. Only columns assigned here are changed, so
        /// any column this method skips keeps whatever value the row already held.
        /// </summary>
        private void FillClientRow(ref DataRow myDataRow,ClientsStruct oCD,string sEncryptionKey)
        {
            // The Encryption object is built even when the key is empty, but Encrypt is only
            // called when bEncrypt is true.
            Encryption clsEnc=new Encryption(sEncryptionKey);
            bool bEncrypt=false;
            // A non-empty key sends each non-empty value to the E-prefixed column and leaves the
            // matching plain column unassigned. An empty key writes the plain column instead.
            if(sEncryptionKey.Length>0)
                bEncrypt=true;

            // Every row is stamped with the instance's current gUserID rather than with a value
            // taken from oCD.
            myDataRow["UserID"] = gUserID;
            // Booleans are stored as integers, so true becomes 1 and false becomes 0; CreditHold
            // and BillingAsShip below follow the same rule.
            myDataRow["HavePreferences"] = Convert.ToInt32(oCD.HavePreferences);
            // Disclaimer is only assigned when it has text. An empty preference leaves the column
            // as it was, where the other fields are set to DBNull instead.
            if(oCD.DisclaimerPreference.Length > 0)
                myDataRow["Disclaimer"] = oCD.DisclaimerPreference;

            // Each encrypted field follows the same pattern: an empty value sets the plain column
            // to DBNull and leaves the E-prefixed column untouched, whether or not a key was
            // supplied.
            if(oCD.ShipName.Length==0)
                myDataRow["ShipName"] = DBNull.Value;
            else if(bEncrypt==true)
                myDataRow["EShipName"] = clsEnc.Encrypt(oCD.ShipName);
            else
                myDataRow["ShipName"] = oCD.ShipName;

            if(oCD.ShipAddr1.Length==0)
                myDataRow["ShipAddr1"] = DBNull.Value;
            else if(bEncrypt==true)
                myDataRow["EShipAddr1"] = clsEnc.Encrypt(oCD.ShipAddr1);
            else
                myDataRow["ShipAddr1"] = oCD.ShipAddr1;

            if(oCD.ShipAddr2.Length==0)
                myDataRow["ShipAddr2"] = DBNull.Value;
            else if(bEncrypt==true)
                myDataRow["EShipAddr2"] = clsEnc.Encrypt(oCD.ShipAddr2);
            else
                myDataRow["ShipAddr2"] = oCD.ShipAddr2;

            if(oCD.ShipCity.Length==0)
                myDataRow["ShipCity"] = DBNull.Value;
            else if(bEncrypt==true)
                myDataRow["EShipCity"] = clsEnc.Encrypt(oCD.ShipCity);
            else
                myDataRow["ShipCity"] = oCD.ShipCity;

            if(oCD.ShipState.Length==0)
                myDataRow["ShipState"] = DBNull.Value;
            else if(bEncrypt==true)
                myDataRow["EShipState"] = clsEnc.Encrypt(oCD.ShipState);
            else
                myDataRow["ShipState"] = oCD.ShipState;

            if(oCD.ShipZip.Length==0)
                myDataRow["ShipZip"] = DBNull.Value;
            else if(bEncrypt==true)
                myDataRow["EShipZip"] = clsEnc.Encrypt(oCD.ShipZip);
            else
                myDataRow["ShipZip"] = oCD.ShipZip;

            if(oCD.ShipPhone.Length==0)
                myDataRow["ShipPhone"] = DBNull.Value;
            else if(bEncrypt==true)
                myDataRow["EShipPhone"] = clsEnc.Encrypt(oCD.ShipPhone);
            else
                myDataRow["ShipPhone"] = oCD.ShipPhone;

            if(oCD.ShipFax.Length==0)
                myDataRow["ShipFax"] = DBNull.Value;
            else if(bEncrypt==true)
                myDataRow["EShipFax"] = clsEnc.Encrypt(oCD.ShipFax);
            else
                myDataRow["ShipFax"] = oCD.ShipFax;

            // Zero counts as no discount and is stored as DBNull. For example, a ShipDiscount of 0
            // reads back as null rather than 0.
            if(oCD.ShipDiscount==0)
                myDataRow["ShipDiscount"] = DBNull.Value;
            else
                myDataRow["ShipDiscount"] = oCD.ShipDiscount;

            if(oCD.ShipPaymentTerm.Length==0)
                myDataRow["ShipPaymentTerm"] = DBNull.Value;
            else
                myDataRow["ShipPaymentTerm"] = oCD.ShipPaymentTerm;

            // CreditHold has no null case, so false is stored as 0.
            myDataRow["CreditHold"] = Convert.ToInt32(oCD.CreditHold);

            // IntegrationID, ShipPaymentTerm and Lot are stored as plain text even when an
            // encryption key is given.
            if(oCD.IntegrationID.Length==0)
                myDataRow["IntegrationID"] = DBNull.Value;
            else
                myDataRow["IntegrationID"] = Convert.ToString(oCD.IntegrationID);

            if(oCD.BillName.Length==0)
                myDataRow["BillName"] = DBNull.Value;
            else if(bEncrypt==true)
                myDataRow["EBillName"] = clsEnc.Encrypt(oCD.BillName);
            else
                myDataRow["BillName"] = oCD.BillName;

            if(oCD.BillAddr1.Length==0)
                myDataRow["BillAddr1"] = DBNull.Value;
            else if(bEncrypt==true)
                myDataRow["EBillAddr1"] = clsEnc.Encrypt(oCD.BillAddr1);
            else
                myDataRow["BillAddr1"] = oCD.BillAddr1;

            if(oCD.BillAddr2.Length==0)
                myDataRow["BillAddr2"] = DBNull.Value;
            else if(bEncrypt==true)
                myDataRow["EBillAddr2"] = clsEnc.Encrypt(oCD.BillAddr2);
            else
                myDataRow["BillAddr2"] = oCD.BillAddr2;

            if(oCD.BillCity.Length==0)
                myDataRow["BillCity"] = DBNull.Value;
            else if(bEncrypt==true)
                myDataRow["EBillCity"] = clsEnc.Encrypt(oCD.BillCity);
            else
                myDataRow["BillCity"] = oCD.BillCity;

            if(oCD.BillState.Length==0)
                myDataRow["BillState"] = DBNull.Value;
            else if(bEncrypt==true)
                myDataRow["EBillState"] = clsEnc.Encrypt(oCD.BillState);
            else
                myDataRow["BillState"] = oCD.BillState;

            if(oCD.BillZip.Length==0)
                myDataRow["BillZip"] = DBNull.Value;
            else if(bEncrypt==true)
                myDataRow["EBillZip"] = clsEnc.Encrypt(oCD.BillZip);
            else
                myDataRow["BillZip"] = oCD.BillZip;

            if(oCD.BillPhone.Length==0)
                myDataRow["BillPhone"] = DBNull.Value;
            else if(bEncrypt==true)
                myDataRow["EBillPhone"] = clsEnc.Encrypt(oCD.BillPhone);
            else
                myDataRow["BillPhone"] = oCD.BillPhone;

            if(oCD.BillFax.Length==0)
                myDataRow["BillFax"] = DBNull.Value;
            else if(bEncrypt==true)
                myDataRow["EBillFax"] = clsEnc.Encrypt(oCD.BillFax);
            else
                myDataRow["BillFax"] = oCD.BillFax;

            if(oCD.BillCustomerInfo.Length==0)
                myDataRow["BillCustomerInfo"] = DBNull.Value;
            else if(bEncrypt==true)
                myDataRow["EBillCustomerInfo"] = clsEnc.Encrypt(oCD.BillCustomerInfo);
            else
                myDataRow["BillCustomerInfo"] = oCD.BillCustomerInfo;

            if(oCD.ShipCustomerInfo.Length==0)
                myDataRow["ShipCustomerInfo"] = DBNull.Value;
            else if(bEncrypt==true)
                myDataRow["EShipCustomerInfo"] = clsEnc.Encrypt(oCD.ShipCustomerInfo);
            else
                myDataRow["ShipCustomerInfo"] = oCD.ShipCustomerInfo;

            // Lot uses the same empty-to-DBNull rule, and it is never encrypted.
            if (oCD.Lot.Length == 0)
                myDataRow["Lot"] = DBNull.Value;
            else
                myDataRow["Lot"] = oCD.Lot;

            if(oCD.ShipCountry.Length==0)
                myDataRow["ShipCountry"] = DBNull.Value;
            else if(bEncrypt==true)
                myDataRow["EShipCountry"] = clsEnc.Encrypt(oCD.ShipCountry);
            else
                myDataRow["ShipCountry"] = oCD.ShipCountry;

            if(oCD.BillCountry.Length==0)
                myDataRow["BillCountry"] = DBNull.Value;
            else if(bEncrypt==true)
                myDataRow["EBillCountry"] = clsEnc.Encrypt(oCD.BillCountry);
            else
                myDataRow["BillCountry"] = oCD.BillCountry;

            if(oCD.ShipCounty.Length==0)
                myDataRow["ShipCounty"] = DBNull.Value;
            else if(bEncrypt==true)
                myDataRow["EShipCounty"] = clsEnc.Encrypt(oCD.ShipCounty);
            else
                myDataRow["ShipCounty"] = oCD.ShipCounty;

            if(oCD.BillCounty.Length==0)
                myDataRow["BillCounty"] = DBNull.Value;
            else if(bEncrypt==true)
                myDataRow["EBillCounty"] = clsEnc.Encrypt(oCD.BillCounty);
            else
                myDataRow["BillCounty"] = oCD.BillCounty;

            // The struct member is BillingSameAsShipping, but its value is written to the
            // BillingAsShip column.
            myDataRow["BillingAsShip"] = Convert.ToInt32(oCD.BillingSameAsShipping);

            // An account ID of 0 means none and is stored as DBNull; any other value is written as
            // an Int32.
            if(oCD.CustAccountID==0)
                myDataRow["CustAccountID"] = DBNull.Value;
            else
                myDataRow["CustAccountID"] = Convert.ToInt32(oCD.CustAccountID);

            // The discount collection is serialized with GetSerialization and then compressed with
            // Zip.ZipData before it is stored. An empty collection writes DBNull instead of
            // compressed empty data.
            if(oCD.ShipBrandDiscounts.Count==0)
                myDataRow["ShipBrandDiscountsComp"] = DBNull.Value;
            else
                myDataRow["ShipBrandDiscountsComp"] = Zip.ZipData(oCD.ShipBrandDiscounts.GetSerialization());

            // ClientDisclaimerID is written as-is, with no null case.
            myDataRow["ClientDisclaimerID"] = oCD.ClientDisclaimerID;

            // The numeric phone and fax parts use greater than zero as the test, so both 0 and
            // negative values become DBNull.
            if(oCD.BillPhoneNumber > 0)
                myDataRow["BillPhoneNumber"] = oCD.BillPhoneNumber;
            else
                myDataRow["BillPhoneNumber"] = DBNull.Value;

            if(oCD.BillPhoneAreaCode > 0)
                myDataRow["BillPhoneAreaCode"] = oCD.BillPhoneAreaCode;
            else
                myDataRow["BillPhoneAreaCode"] = DBNull.Value;

            // The country code and extension parts are strings and become DBNull when empty. None
            // of these split phone and fax columns is encrypted.
            if(oCD.BillPhoneCountryCode.Length > 0)
                myDataRow["BillPhoneCountry"] = oCD.BillPhoneCountryCode;
            else
                myDataRow["BillPhoneCountry"] = DBNull.Value;

            if(oCD.BillPhoneExtension.Length > 0)
                myDataRow["BillPhoneExtension"] = oCD.BillPhoneExtension;
            else
                myDataRow["BillPhoneExtension"] = DBNull.Value;

            
            if(oCD.BillFaxNumber > 0)
                myDataRow["BillFaxNumber"] = oCD.BillFaxNumber;
            else
                myDataRow["BillFaxNumber"] = DBNull.Value;

            if(oCD.BillFaxAreaCode > 0)
                myDataRow["BillFaxAreaCode"] = oCD.BillFaxAreaCode;
            else
                myDataRow["BillFaxAreaCode"] = DBNull.Value;

            if(oCD.BillFaxCountryCode.Length > 0)
                myDataRow["BillFaxCountry"] = oCD.BillFaxCountryCode;
            else
                myDataRow["BillFaxCountry"] = DBNull.Value;

            if(oCD.BillFaxExtension.Length > 0)
                myDataRow["BillFaxExtension"] = oCD.BillFaxExtension;
            else
                myDataRow["BillFaxExtension"] = DBNull.Value;

            if(oCD.ShipPhoneNumber > 0)
                myDataRow["ShipPhoneNumber"] = oCD.ShipPhoneNumber;
            else
                myDataRow["ShipPhoneNumber"] = DBNull.Value;

            if(oCD.ShipPhoneAreaCode > 0)
                myDataRow["ShipPhoneAreaCode"] = oCD.ShipPhoneAreaCode;
            else
                myDataRow["ShipPhoneAreaCode"] = DBNull.Value;

            if(oCD.ShipPhoneCountryCode.Length > 0)
                myDataRow["ShipPhoneCountry"] = oCD.ShipPhoneCountryCode;
            else
                myDataRow["ShipPhoneCountry"] = DBNull.Value;

            if(oCD.ShipPhoneExtension.Length > 0)
                myDataRow["ShipPhoneExtension"] = oCD.ShipPhoneExtension;
            else
                myDataRow["ShipPhoneExtension"] = DBNull.Value;

            
            if(oCD.ShipFaxNumber > 0)
                myDataRow["ShipFaxNumber"] = oCD.ShipFaxNumber;
            else
                myDataRow["ShipFaxNumber"] = DBNull.Value;

            if(oCD.ShipFaxAreaCode > 0)
                myDataRow["ShipFaxAreaCode"] = oCD.ShipFaxAreaCode;
            else
                myDataRow["ShipFaxAreaCode"] = DBNull.Value;

            if(oCD.ShipFaxCountryCode.Length > 0)
                myDataRow["ShipFaxCountry"] = oCD.ShipFaxCountryCode;
            else
                myDataRow["ShipFaxCountry"] = DBNull.Value;

            if(oCD.ShipFaxExtension.Length > 0)
                myDataRow["ShipFaxExtension"] = oCD.ShipFaxExtension;
            else
                myDataRow["ShipFaxExtension"] = DBNull.Value;

            // Contact names and email are stored unencrypted. Their Length checks need non-null
            // strings, unlike the IsNullOrEmpty checks further down, which also accept null.
            if(oCD.ShipLastName.Length > 0)
                myDataRow["ShipLastName"] = oCD.ShipLastName;
            else
                myDataRow["ShipLastName"] = DBNull.Value;

            if(oCD.ShipFirstName.Length > 0)
                myDataRow["ShipFirstName"] = oCD.ShipFirstName;
            else
                myDataRow["ShipFirstName"] = DBNull.Value;


            if(oCD.ShipEmail.Length > 0)
                myDataRow["ShipEmail"] = oCD.ShipEmail;
            else
                myDataRow["ShipEmail"] = DBNull.Value;

            //  Last server update
            if (oCD.LastServerUpdate != DateTime.MinValue)
                myDataRow["LastServerUpdate"] = oCD.LastServerUpdate.ToString("yyyy-MM-dd HH:mm:ss");
            else
                myDataRow["LastServerUpdate"] = DBNull.Value;

            //  Billing email
            if (!string.IsNullOrEmpty(oCD.BillEmail))
                myDataRow["BillEmail"] = oCD.BillEmail;
            else
                myDataRow["BillEmail"] = DBNull.Value;

            //  Billing Mobile Phone
            if (!string.IsNullOrEmpty(oCD.BillMobilePhone))
                myDataRow["BillMobilePhone"] = oCD.BillMobilePhone;
            else
                myDataRow["BillMobilePhone"] = DBNull.Value;

            //  Shipping Mobile Phone
            if (!string.IsNullOrEmpty(oCD.ShipMobilePhone))
                myDataRow["ShipMobilePhone"] = oCD.ShipMobilePhone;
            else
                myDataRow["ShipMobilePhone"] = DBNull.Value;

            // IsNullOrEmpty lets a null customer number become DBNull instead of failing.
            if (!string.IsNullOrEmpty(oCD.OracleCustomerNumber))
                myDataRow["OracleCustomerNumber"] = oCD.OracleCustomerNumber;
            else
                myDataRow["OracleCustomerNumber"] = DBNull.Value;  

            // This account number is checked through Length, so a null value here would throw
            // rather than be stored as DBNull.
            if(oCD.OracleAccountNumber.Length > 0)
                myDataRow["OracleAccountNumber"] = oCD.OracleAccountNumber;
            else
                myDataRow["OracleAccountNumber"] = DBNull.Value;    
        }
        /// <summary>
        /// Copies the Gen-prefixed contact, second-contact, sales and lead fields into the row.
        /// Each one is tested with IsNullOrEmpty, so null and empty text both become DBNull, and no
        /// field is encrypted.
        /// </summary>
        private void FillClientRowGeneralData(ref DataRow myDataRow, ClientsStruct oCD)
        {
            // Every column below follows the same text-or-DBNull rule, so a maintainer adding a
            // Gen field only needs to repeat the pattern.
            if(!string.IsNullOrEmpty(oCD.GenName))
                myDataRow["GenName"] = oCD.GenName;
            else
                myDataRow["GenName"] = DBNull.Value;

            if(!string.IsNullOrEmpty(oCD.GenAddress))
                myDataRow["GenAddress"] = oCD.GenAddress;
            else
                myDataRow["GenAddress"] = DBNull.Value;

            if(!string.IsNullOrEmpty(oCD.GenCity))
                myDataRow["GenCity"] = oCD.GenCity;
            else
                myDataRow["GenCity"] = DBNull.Value;

            if(!string.IsNullOrEmpty(oCD.GenState))
                myDataRow["GenState"] = oCD.GenState;
            else
                myDataRow["GenState"] = DBNull.Value;

            if(!string.IsNullOrEmpty(oCD.GenZip))
                myDataRow["GenZip"] = oCD.GenZip;
            else
                myDataRow["GenZip"] = DBNull.Value;

            if(!string.IsNullOrEmpty(oCD.GenPhone))
                myDataRow["GenPhone"] = oCD.GenPhone;
            else
                myDataRow["GenPhone"] = DBNull.Value;

            if(!string.IsNullOrEmpty(oCD.GenCellPhone))
                myDataRow["GenCellPhone"] = oCD.GenCellPhone;
            else
                myDataRow["GenCellPhone"] = DBNull.Value;

            if(!string.IsNullOrEmpty(oCD.GenBusinessPhone))
                myDataRow["GenBusinessPhone"] = oCD.GenBusinessPhone;
            else
                myDataRow["GenBusinessPhone"] = DBNull.Value;

            if(!string.IsNullOrEmpty(oCD.GenFax))
                myDataRow["GenFax"] = oCD.GenFax;
            else
                myDataRow["GenFax"] = DBNull.Value;

            if(!string.IsNullOrEmpty(oCD.GenEmail))
                myDataRow["GenEmail"] = oCD.GenEmail;
            else
                myDataRow["GenEmail"] = DBNull.Value;

            if(!string.IsNullOrEmpty(oCD.GenName2))
                myDataRow["GenName2"] = oCD.GenName2;
            else
                myDataRow["GenName2"] = DBNull.Value;

            if(!string.IsNullOrEmpty(oCD.GenAddress2))
                myDataRow["GenAddress2"] = oCD.GenAddress2;
            else
                myDataRow["GenAddress2"] = DBNull.Value;

            if(!string.IsNullOrEmpty(oCD.GenCity2))
                myDataRow["GenCity2"] = oCD.GenCity2;
            else
                myDataRow["GenCity2"] = DBNull.Value;

            if(!string.IsNullOrEmpty(oCD.GenState2))
                myDataRow["GenState2"] = oCD.GenState2;
            else
                myDataRow["GenState2"] = DBNull.Value;

            if(!string.IsNullOrEmpty(oCD.GenZip2))
                myDataRow["GenZip2"] = oCD.GenZip2;
            else
                myDataRow["GenZip2"] = DBNull.Value;

            if(!string.IsNullOrEmpty(oCD.GenPhone2))
                myDataRow["GenPhone2"] = oCD.GenPhone2;
            else
                myDataRow["GenPhone2"] = DBNull.Value;

            if(!string.IsNullOrEmpty(oCD.GenCellPhone2))
                myDataRow["GenCellPhone2"] = oCD.GenCellPhone2;
            else
                myDataRow["GenCellPhone2"] = DBNull.Value;
                
            if(!string.IsNullOrEmpty(oCD.GenBusinessPhone2))
                myDataRow["GenBusinessPhone2"] = oCD.GenBusinessPhone2;
            else
                myDataRow["GenBusinessPhone2"] = DBNull.Value;

            if(!string.IsNullOrEmpty(oCD.GenFax2))
                myDataRow["GenFax2"] = oCD.GenFax2;
            else
                myDataRow["GenFax2"] = DBNull.Value;

            if(!string.IsNullOrEmpty(oCD.GenEmail2))
                myDataRow["GenEmail2"] = oCD.GenEmail2;
            else
                myDataRow["GenEmail2"] = DBNull.Value;

            if(!string.IsNullOrEmpty(oCD.GenSalesPerson))
                myDataRow["GenSalesPerson"] = oCD.GenSalesPerson;
            else
                myDataRow["GenSalesPerson"] = DBNull.Value;

            if(!string.IsNullOrEmpty(oCD.GenShippingZone))
                myDataRow["GenShippingZone"] = oCD.GenShippingZone;
            else
                myDataRow["GenShippingZone"] = DBNull.Value;

            if(!string.IsNullOrEmpty(oCD.GenDirections))
                myDataRow["GenDirections"] = oCD.GenDirections;
            else
                myDataRow["GenDirections"] = DBNull.Value;

            if(!string.IsNullOrEmpty(oCD.GenLeadSource))
                myDataRow["GenLeadSource"] = oCD.GenLeadSource;
            else
                myDataRow["GenLeadSource"] = DBNull.Value;
        }
        /// <summary>
        /// Returns the client ID from the first UsersToClients row that matches the user, or
        /// Guid.Empty when no row matches. The query has no ORDER BY, so if a user maps to several
        /// clients, the row returned is whichever one the database gives first.
        /// </summary>
        public System.Guid GetClientForUser(System.Guid userID)
        {
            // Guid.Empty is the not-found result that callers receive when the reader returns no
            // row.
            Guid clientID = Guid.Empty;
            string sql = null;
            // SQL Server Compact requires TOP to take its count in parentheses and SQLite takes
            // LIMIT instead, so each provider gets its own text. Any other provider type leaves sql null.
            switch (m_eCenterpointDBType)
            {
                case DataProviderType.SqlServer:
                    {
                        sql = "select top 1 clientid from UsersToClients where userid = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, userID);
                    }; break;
                case DataProviderType.SQLCE:
                    {
                        sql = "select top (1) clientid from UsersToClients where userid = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, userID);
                    } break;
                case DataProviderType.SQLite:
                    {
                        sql = "select clientid from UsersToClients where userid = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, userID) + " LIMIT 1";
                    } break;
            }
            // The command runs on a connection from GetDBConnection, and that connection is handed
            // back through CloseDBConnection once the read is done.
            DbCommand selectCommand = DBFactory.GetCommand(m_eCenterpointDBType, sql, GetDBConnection());
            selectCommand.CommandType = CommandType.Text;
            // Only one row is read, because each provider's query text already limits the result
            // to a single row.
            DbDataReader reader = selectCommand.ExecuteReader();
            if (reader.Read())
            {
                // The first column must come back from the provider as a Guid for this cast to
                // succeed.
                clientID = (Guid)reader[0];
            }
            // The reader is closed before its connection is released, because the reader is still
            // using that connection.
            reader.Close();
            CloseDBConnection(selectCommand.Connection);
            return clientID;
        }
        /// <summary>
        /// Replaces every ShippingBranch row and every product-group link with the contents of
        /// alList, all on the given connection. The method returns true or lets an exception
        /// escape. Branch rows are stored in one batch at the end, while each branch's
        /// product-group links are written as that branch is added to the DataSet.
        /// </summary>
        public bool AddShippingBranches(ShippingBranchList alList, DbConnection Connection)
        {
            // The delete runs first. This clears both tables, so the new list replaces the old
            // data instead of adding to it.
            this.DeleteShippingBranches(Connection);
            // Matching on the empty Guid gives a query whose result is only used for its column
            // layout. After the delete above, the table has no rows, so Fill loads just the
            // schema.
            string sqlSELECTQueryString = "SELECT * " +
                "FROM ShippingBranch " +
                "WHERE ShippingBranchID = '" + System.Guid.Empty.ToString() + "'";
            DbCommand sqlSELECTQueryCommand =
                DBFactory.GetCommand(m_eCenterpointDBType, sqlSELECTQueryString, Connection);
            sqlSELECTQueryCommand.CommandType = CommandType.Text;
            // The adapter is disposed in the finally block, even when Fill, row building or Update
            // throws.
            DbDataAdapter shippingBranchDataAdapter = DBFactory.GetDataAdapter(m_eCenterpointDBType, sqlSELECTQueryCommand);
            try
            {

                DataSet shippingBranchDataSet = new DataSet();
                // BuildCommand prepares the adapter's write commands from the select, and Update
                // needs these commands to insert the new rows.
                DBFactory.BuildCommand(m_eCenterpointDBType, shippingBranchDataAdapter);
                // AddWithKey copies the primary-key information into the DataTable, so a branch ID
                // that appears twice in alList is rejected when the row is added.
                shippingBranchDataAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                // Fill creates the ShippingBranch table inside the DataSet, so Tables[0] below
                // refers to it.
                shippingBranchDataAdapter.Fill(shippingBranchDataSet, "ShippingBranch");
                for (int i = 0; i < alList.Count; i++)
                {
                    // NewRow gives a row with this table's columns. Columns that are not assigned
                    // stay null or take their default, which is how empty strings and an empty
                    // ParentBranchID are stored.
                    DataRow r = shippingBranchDataSet.Tables[0].NewRow();
                    var shippingBranch = alList[i];
                    if (!string.IsNullOrEmpty(shippingBranch.Address1))
                        r["Address1"] = shippingBranch.Address1;
                    if (!string.IsNullOrEmpty(shippingBranch.Address2))
                        r["Address2"] = shippingBranch.Address2;
                    if (!string.IsNullOrEmpty(shippingBranch.City))
                        r["City"] = shippingBranch.City;
                    // CountryID and IsActive are always written, with no null case.
                    r["CountryID"] = shippingBranch.CountryID;
                    if (!string.IsNullOrEmpty(shippingBranch.Email))
                        r["Email"] = shippingBranch.Email;
                    if (!string.IsNullOrEmpty(shippingBranch.Fax))
                        r["Fax"] = shippingBranch.Fax;
                    r["IsActive"] = Convert.ToInt32(shippingBranch.IsActive);
                    if (!string.IsNullOrEmpty(shippingBranch.Name))
                        r["Name"] = shippingBranch.Name;
                    // An empty ParentBranchID is left unset, so a branch with no parent stores
                    // null.
                    if (shippingBranch.ParentBranchID != Guid.Empty)
                        r["ParentBranchID"] = shippingBranch.ParentBranchID;
                    if (!string.IsNullOrEmpty(shippingBranch.Phone))
                        r["Phone"] = shippingBranch.Phone;
                    if (!string.IsNullOrEmpty(shippingBranch.State))
                        r["State"] = shippingBranch.State;
                    if (!string.IsNullOrEmpty(shippingBranch.Zip))
                        r["Zip"] = shippingBranch.Zip;
                    // The branch ID is copied from the list item, so the IDs supplied by the
                    // caller are kept.
                    r["ShippingBranchID"] = shippingBranch.ShippingBranchID;

                    // Adding the row only stages an insert in memory; nothing reaches the database
                    // until the Update call after the loop.
                    shippingBranchDataSet.Tables[0].Rows.Add(r);
                    // Product groups are written right away through a separate connection, so they
                    // reach the database before the branch rows that the Update below stores.
                    this.AddProductGroupsToShippingBranches(shippingBranch.ShippingBranchID, shippingBranch.ProductGroups);
                }
                // Update sends one insert for each staged row, using the commands that
                // BuildCommand prepared.
                shippingBranchDataAdapter.Update(shippingBranchDataSet, "ShippingBranch");
            }
            finally
            {
                // The null check guards the case where DBFactory returns no adapter.
                if (shippingBranchDataAdapter != null)
                    shippingBranchDataAdapter.Dispose();
            }
            // Any failure shows up as an exception; reaching this line means every row was stored.
            return true;
        }
        /// <summary>
        /// Inserts one ProductGroupsToShippingBranches row for each name in productGroups, all tied
        /// to shippingBranchId. The list must not be null. An empty list opens no connection, and a
        /// name that appears twice is inserted twice.
        /// </summary>
        private void AddProductGroupsToShippingBranches(Guid shippingBranchId, List<string> productGroups)
        {
            // The lock is re-entrant, so calling this from AddShippingBranches(alList) on the
            // thread that already holds m_oLockObject does not block.
            lock (m_oLockObject)
            {
                if (productGroups.Count > 0)
                {
                    // This connection is separate from the one the caller passed in, and the using
                    // block disposes it when the inserts are finished.
                    using (DbConnection connection = GetDBConnection())
                    {
                        StringBuilder newProductGroupsSql = new StringBuilder();
                        newProductGroupsSql.AppendLine("INSERT INTO ProductGroupsToShippingBranches (ProductGroupName, ShippingBranchId) ");
                        newProductGroupsSql.AppendLine("VALUES (@ProductGroupname, @ShippingBranchId) "); ;

                        // One command is built and reused, and only the parameter value changes
                        // for each group name.
                        DbCommand command = DBFactory.GetCommand(m_eCenterpointDBType, newProductGroupsSql.ToString(), connection);
                        command.CommandType = CommandType.Text;
                        // The name parameter is sized at 50 characters, and its value is set
                        // inside the loop.
                        DbParameter productGroupNameParam = DBFactory.GetParameter(m_eCenterpointDBType, "@ProductGroupName");
                        productGroupNameParam.Size = 50;
                        command.Parameters.Add(productGroupNameParam);
                        // The branch ID stays fixed for every insert, so it is bound once here.
                        DbParameter shippingBranchIdParam = DBFactory.GetParameter(m_eCenterpointDBType, "@ShippingBranchId", shippingBranchId);
                        command.Parameters.Add(shippingBranchIdParam);
                        // Each name runs its own ExecuteNonQuery. For example, three names give
                        // three separate inserts.
                        foreach (string productGroupName in productGroups)
                        {
                            productGroupNameParam.Value = productGroupName;
                            command.ExecuteNonQuery();
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Takes m_oLockObject, then runs the full replace on a fresh connection, so callers on
        /// other threads cannot run at the same time through any method that locks this object.
        /// </summary>
        public bool AddShippingBranches(ShippingBranchList alList)
        {
            // CloseDBConnection runs only after a normal return, because no finally block
            // surrounds these calls.
            lock (m_oLockObject)
            {
                DbConnection Connection = GetDBConnection();
                bool bResult = AddShippingBranches(alList, Connection);
                CloseDBConnection(Connection);
                return bResult;
            }
        }
        /// <summary>
        /// Deletes every row in both ShippingBranch and ProductGroupsToShippingBranches, with no
        /// filter, on the caller's connection.
        /// </summary>
        private void DeleteShippingBranches(DbConnection conn)
        {
            // The branch table is emptied first, then the link table.
            DbCommand command = DBFactory.GetCommand(m_eCenterpointDBType, "Delete FROM ShippingBranch", conn);
            command.ExecuteNonQuery();
            command = DBFactory.GetCommand(m_eCenterpointDBType, "DELETE FROM ProductGroupsToShippingBranches", conn);
            command.ExecuteNonQuery();
        }

        /// <summary>
        /// Replaces every ShippingMethods row with the contents of alList, following the same
        /// pattern as AddShippingBranches: delete all rows, load the schema only, stage one row per
        /// item and save the batch with Update. The method returns true or throws.
        /// </summary>
        public bool AddShippingMethods(ShippingMethodList alList, DbConnection Connection)
        {
            // The delete runs before the schema is loaded, so the empty-Guid select returns no
            // rows and the new list becomes the entire table.
            this.DeleteShippingMethods(Connection);
            // This query is only used for its column layout and for the write commands that
            // BuildCommand derives from it.
            string sqlSELECTQueryString = "SELECT * " +
                "FROM ShippingMethods " +
                "WHERE ShippingMethodID = '" + System.Guid.Empty.ToString() + "'";
            DbCommand sqlSELECTQueryCommand =
                DBFactory.GetCommand(m_eCenterpointDBType, sqlSELECTQueryString, Connection);
            sqlSELECTQueryCommand.CommandType = CommandType.Text;
            DbDataAdapter shippingMethodsDataAdapter = DBFactory.GetDataAdapter(m_eCenterpointDBType, sqlSELECTQueryCommand);
            try
            {

                DataSet shippingMethodsDataSet = new DataSet();
                DBFactory.BuildCommand(m_eCenterpointDBType, shippingMethodsDataAdapter);
                shippingMethodsDataAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                shippingMethodsDataAdapter.Fill(shippingMethodsDataSet, "ShippingMethods");
                for (int i = 0; i < alList.Count; i++)
                {
                    DataRow r = shippingMethodsDataSet.Tables[0].NewRow();
                    var shippingMethod = alList[i];

                    // The method ID is always written. Name and Notes are read through Length, so
                    // neither may be null.
                    r["ShippingMethodID"] = shippingMethod.ShippingMethodID;
                    // An empty name or empty notes leaves the column unset, which stores null.
                    if (shippingMethod.Name.Length > 0)
                        r["Name"] = shippingMethod.Name;
                    if (shippingMethod.Notes.Length > 0)
                        r["Notes"] = shippingMethod.Notes;
                    // The flags are converted to booleans and the type fields to Int32. For
                    // example, an enum member whose underlying value is 2 is stored as 2.
                    r["VisibleToConsumer"] = Convert.ToBoolean(shippingMethod.VisibleToConsumer);
                    r["TrackingNumberType"] = Convert.ToInt32(shippingMethod.TrackingNumberType);
                    r["TruckingMethodType"] = Convert.ToInt32(shippingMethod.TruckingMethodType);
                    r["AlwaysVisible"] = Convert.ToBoolean(shippingMethod.AlwaysVisible);
                    r["UseCalender"] = Convert.ToBoolean(shippingMethod.UseCalender);
                    r["DefaultFOB"] = Convert.ToInt32(shippingMethod.DefaultFOB);

                    shippingMethodsDataSet.Tables[0].Rows.Add(r);
                }
                // All staged method rows are inserted in this one Update call.
                shippingMethodsDataAdapter.Update(shippingMethodsDataSet, "ShippingMethods");
            }
            finally
            {
                if (shippingMethodsDataAdapter != null)
                    shippingMethodsDataAdapter.Dispose();
            }
            return true;
        }
        /// <summary>
        /// Takes m_oLockObject and uses its own connection for the replace. This connection is
        /// closed only when the call returns normally.
        /// </summary>
        public bool AddShippingMethods(ShippingMethodList alList)
        {
            lock (m_oLockObject)
            {
                DbConnection Connection = GetDBConnection();
                bool bResult = AddShippingMethods(alList, Connection);
                CloseDBConnection(Connection);
                return bResult;
            }
        }
        /// <summary>
        /// Deletes every ShippingMethods row on the caller's connection, so that AddShippingMethods
        /// can insert the full list afterwards.
        /// </summary>
        private void DeleteShippingMethods(DbConnection conn)
        {
            DbCommand command = DBFactory.GetCommand(m_eCenterpointDBType, "Delete FROM ShippingMethods", conn);
            command.ExecuteNonQuery();
        }
    }
}
