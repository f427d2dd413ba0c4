/*
 * Saves one client to the Clients table and its related records, then pushes the result to the ERP
 * sync when that is switched on. Inside the block handed to m_oRetry, the method loads the
 * client's row by ClientID or creates a new one, and copies each field from the ClientData into
 * it. Empty or sentinel values become NULL. The adapter then writes the row, and the brand,
 * warranty, parent, company, contact, preference and user-link saves run on the same connection
 * and transaction. Two contact lists are captured from inside the block and used by the ERP sends
 * that follow it.
 */
using System.Data;
using System.Data.SqlClient;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Security;
using ZALDETIA.IDataAccess;
using WeltaRia.WebCommon;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        #region Clients
        /// <summary>
        /// This is used to save the data from the clients data on the server
        /// </summary>
        /// <param name="updateClients"></param>
        /// <param name="userId"></param>
        public override void SaveClient(ClientData updateClients, System.Guid userId)
        {
            // These two lists are declared outside the lambda so the values assigned during the
            // block stay readable after ExecuteWithRetry returns. Both start as null, and
            // savedContacts stays null unless ERP sync is enabled.
            ClientContactList deletedContacts = null;
            ClientContactList savedContacts = null;
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                // The select returns every column of at most the one matching client. The
                // adapter's generated INSERT/UPDATE commands are built from it, so it must keep
                // selecting from a single table with its key. The ClientID is bound in its string
                // form.
                SqlDataAdapter oAdapter = new SqlDataAdapter(new SqlCommand("Select * from Clients where ClientID = @ClientID", conn, trans)
                {
                    CommandType = CommandType.Text,
                    CommandTimeout = CommandTimeOut,
                    Parameters = { new SqlParameter("@ClientID", updateClients.ClientID.ToString()) }
                });

                DataSet oDataset = new DataSet();

                // The builder registers itself with the adapter and supplies the INSERT and UPDATE
                // commands that oAdapter.Update needs. That is why the instance is not stored.
                // Without this line, Update would have no command for a changed or added row.
                new SqlCommandBuilder(oAdapter);
                // AddWithKey loads the primary key into the DataTable schema. The command builder
                // needs the key to generate the WHERE clause of an UPDATE.
                oAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                // Fill creates the "Clients" table with its full column schema even when no row
                // matches. Because of that, Tables[0] always exists, and NewRow below yields a row
                // with every column.
                oAdapter.Fill(oDataset, "Clients");

                DataRow oRow;
                // result records whether the client already existed. A fetched row is attached and
                // change-tracked, so Update issues an UPDATE for it. A new row must be added at
                // the end of the block, and Update then issues an INSERT.
                bool result = false;
                if (oDataset.Tables[0].Rows.Count > 0)
                {
                    oRow = oDataset.Tables[0].Rows[0];
                    result = true;
                }
                else
                {
                    oRow = oDataset.Tables[0].NewRow();
                    // The key is written only for a new row. An existing row keeps the ClientID it
                    // was fetched with.
                    oRow["ClientID"] = updateClients.ClientID;
                    result = false;
                }

                // These three values are copied as they are, with no NULL mapping. Whatever value
                // the client holds is stored.
                oRow["Status"] = updateClients.Status;
                oRow["OrderAckType"] = updateClients.OrderAckType;
                oRow["InvoiceMethod"] = updateClients.InvoiceMethod;

                // Most string fields follow this rule: a null or zero-length value writes DBNull,
                // so the table never holds an empty string for them. Clearing a field on the
                // client therefore sets the column to NULL.
                if (updateClients.ClientName != null && updateClients.ClientName.Length > 0)
                    oRow["ClientName"] = updateClients.ClientName;
                else
                    oRow["ClientName"] = System.DBNull.Value;

                if (updateClients.BillName != null && updateClients.BillName.Length > 0)
                    oRow["BillName"] = updateClients.BillName;
                else
                    oRow["BillName"] = System.DBNull.Value;

                if (updateClients.BillCounty != null && updateClients.BillCounty.Length > 0)
                    oRow["BillCounty"] = updateClients.BillCounty;
                else
                    oRow["BillCounty"] = System.DBNull.Value;

                if (updateClients.BillTo != null && updateClients.BillTo.Length > 0)
                    oRow["BillTo"] = updateClients.BillTo;
                else
                    oRow["BillTo"] = System.DBNull.Value;

                if (updateClients.BillAddress1 != null && updateClients.BillAddress1.Length > 0)
                    oRow["BillAddress1"] = updateClients.BillAddress1;
                else
                    oRow["BillAddress1"] = System.DBNull.Value;

                if (updateClients.BillAddress2 != null && updateClients.BillAddress2.Length > 0)
                    oRow["BillAddress2"] = updateClients.BillAddress2;
                else
                    oRow["BillAddress2"] = System.DBNull.Value;

                if (updateClients.BillAddress3 != null && updateClients.BillAddress3.Length > 0)
                    oRow["BillAddress3"] = updateClients.BillAddress3;
                else
                    oRow["BillAddress3"] = System.DBNull.Value;

                if (updateClients.BillCity != null && updateClients.BillCity.Length > 0)
                    oRow["BillCity"] = updateClients.BillCity;
                else
                    oRow["BillCity"] = System.DBNull.Value;

                if (updateClients.BillState != null && updateClients.BillState.Length > 0)
                    oRow["BillState"] = updateClients.BillState;
                else
                    oRow["BillState"] = System.DBNull.Value;

                if (updateClients.BillZip != null && updateClients.BillZip.Length > 0)
                    oRow["BillZip"] = updateClients.BillZip;
                else
                    oRow["BillZip"] = System.DBNull.Value;

                if (updateClients.BillCountry != null && updateClients.BillCountry.Length > 0)
                    oRow["BillCountry"] = updateClients.BillCountry;
                else
                    oRow["BillCountry"] = System.DBNull.Value;

                if (updateClients.BillPhone != null && updateClients.BillPhone.Length > 0)
                    oRow["BillPhone"] = updateClients.BillPhone;
                else
                    oRow["BillPhone"] = System.DBNull.Value;
                if (updateClients.BillMobilePhone != null && updateClients.BillMobilePhone.Length > 0)
                    oRow["BillMobilePhone"] = updateClients.BillMobilePhone;
                else
                    oRow["BillMobilePhone"] = System.DBNull.Value;

                if (updateClients.BillFax != null && updateClients.BillFax.Length > 0)
                    oRow["BillFax"] = updateClients.BillFax;
                else
                    oRow["BillFax"] = System.DBNull.Value;

                // IntegrationID and ExtraData follow the same null-or-empty-to-NULL rule as the
                // fields above.
                if (updateClients.IntegrationID != null && updateClients.IntegrationID.Length > 0)
                {
                    oRow["IntegrationID"] = updateClients.IntegrationID;
                }
                else
                {
                    oRow["IntegrationID"] = System.DBNull.Value;
                }

                if (updateClients.ExtraData != null && updateClients.ExtraData.Length > 0)
                {
                    oRow["ExtraData"] = updateClients.ExtraData;
                }
                else
                {
                    oRow["ExtraData"] = System.DBNull.Value;
                }

                // Columns are numbered from 1 and the array from 0. For example, when i is 3,
                // ExtraFields[2] goes into column ExtraField3. ExtraFields must be non-null and
                // hold at least NumberOfExtraFields entries, or the indexing throws. Null or empty
                // entries are stored as NULL.
                for (int i = 1; i <= NumberOfExtraFields; i++)
                {
                    string extraFieldName = "ExtraField" + i.ToString();
                    string extraFieldValue = updateClients.ExtraFields[i - 1];
                    if (string.IsNullOrEmpty(extraFieldValue))
                        oRow[extraFieldName] = System.DBNull.Value;
                    else
                    {
                        oRow[extraFieldName] = extraFieldValue;
                    }
                }

                // For the markup limits, -1 means "not set" and is stored as NULL. Any other
                // value, including 0, is stored as it is. A MinMarkupPct of 0 writes 0, while -1
                // writes NULL.
                if (updateClients.MinMarkupPct != -1)
                    oRow["MinMarkupPct"] = updateClients.MinMarkupPct;
                else
                    oRow["MinMarkupPct"] = System.DBNull.Value;

                if (updateClients.MaxMarkupPct != -1)
                    oRow["MaxMarkupPct"] = updateClients.MaxMarkupPct;
                else
                    oRow["MaxMarkupPct"] = System.DBNull.Value;

                if (updateClients.MinMarkupAmt != -1)
                    oRow["MinMarkupAmt"] = updateClients.MinMarkupAmt;
                else
                    oRow["MinMarkupAmt"] = System.DBNull.Value;

                if (updateClients.MaxMarkupAmt != -1)
                    oRow["MaxMarkupAmt"] = updateClients.MaxMarkupAmt;
                else
                    oRow["MaxMarkupAmt"] = System.DBNull.Value;

                // Tax1 and Tax2 use the same -1 sentinel as the markup limits, so a tax of 0 is
                // stored as 0.
                if (updateClients.Tax1 != -1)
                    oRow["Tax1"] = updateClients.Tax1;
                else
                    oRow["Tax1"] = System.DBNull.Value;

                if (updateClients.Tax2 != -1)
                    oRow["Tax2"] = updateClients.Tax2;
                else
                    oRow["Tax2"] = System.DBNull.Value;


                // The security XML, comment and terms strings follow the null-or-empty-to-NULL
                // rule.
                if (updateClients.clientSecurityXML != null && updateClients.clientSecurityXML.Length > 0)
                    oRow["clientSecurityXML"] = updateClients.clientSecurityXML;
                else
                    oRow["clientSecurityXML"] = System.DBNull.Value;

                if (updateClients.Comment != null && updateClients.Comment.Length > 0)
                    oRow["Comment"] = updateClients.Comment;
                else
                    oRow["Comment"] = System.DBNull.Value;

                if (updateClients.ClientTerms != null && updateClients.ClientTerms.Length > 0)
                    oRow["ClientTerms"] = updateClients.ClientTerms;
                else
                    oRow["ClientTerms"] = System.DBNull.Value;

                // Convert.ToInt32 makes the row receive an Int32 for these flags, whatever type
                // the ClientData exposes for them. UsedForTesting and the hold duration on the
                // next lines are stored unconverted.
                oRow["CreditHold"] = System.Convert.ToInt32(updateClients.CreditHold);
                oRow["NeedsAttention"] = System.Convert.ToInt32(updateClients.NeedsAttention);
                oRow["UsedForTesting"] = updateClients.UsedForTesting;
                oRow["AutomaticOrderHold"] = System.Convert.ToInt32(updateClients.AutomaticOrderHold);
                oRow["AutomaticOrderHoldDuration"] = updateClients.AutomaticOrderHoldDuration;

                oRow["PrepayStatus"] = System.Convert.ToInt32(updateClients.PrepayStatus);
                // The credit limit and its HasCreditLimit flag are stored separately and
                // unconditionally. A zero CreditLimit is stored as 0 whether or not the flag is
                // set.
                oRow["CreditLimit"] = updateClients.CreditLimit;
                oRow["HasCreditLimit"] = updateClients.ClientHasCreditLimit;

                oRow["ProductionPriority"] = updateClients.ProductionPriority;

                oRow["MarkupType"] = updateClients.MarkupType;

                if (updateClients.Email != null && updateClients.Email.Length > 0)
                    oRow["Email"] = updateClients.Email;
                else
                    oRow["Email"] = System.DBNull.Value;


                oRow["UseShipToFax"] = updateClients.UseShipToFax;
                // Only a positive tax code ID is stored. Zero or a negative value writes NULL.
                if (updateClients.ClientTaxCodeID > 0)
                    oRow["ClientTaxCodeID"] = updateClients.ClientTaxCodeID;
                else
                    oRow["ClientTaxCodeID"] = System.DBNull.Value;

                oRow["CustomUpcharge"] = updateClients.CustomUpcharge;
                oRow["RequireQuoteVerification"] = updateClients.RequireQuoteVerification;

                // Guid.Empty stands for "no default ship address" and is stored as NULL.
                if (updateClients.DefaultShipAddressID != System.Guid.Empty)
                {
                    oRow["DefaultShipAddressID"] = updateClients.DefaultShipAddressID;
                }
                else
                {
                    oRow["DefaultShipAddressID"] = System.DBNull.Value;
                }
                // Convert.ToByte throws an OverflowException for any value that does not fit in a
                // byte. These three values must therefore stay within 0 to 255.
                oRow["ContractAdjustments"] = System.Convert.ToByte(updateClients.ContractAdjustments);
                oRow["PORequired"] = System.Convert.ToByte(updateClients.PORequired);
                oRow["Installation"] = System.Convert.ToByte(updateClients.Installation);
                // A ReleaseScreensOption of 0 is stored as NULL, and any other value is stored as
                // it is.
                if (updateClients.ReleaseScreensOption == 0)
                {
                    oRow["ReleaseScreensOption"] = System.DBNull.Value;
                }
                else
                {
                    oRow["ReleaseScreensOption"] = updateClients.ReleaseScreensOption;
                }
                // There is no else branch. A CurrencyID of 0 leaves the column untouched: an
                // existing row keeps its stored currency, and a new row gets no value from this
                // method.
                if (updateClients.CurrencyID != 0)
                    oRow["CurrencyID"] = System.Convert.ToInt32(updateClients.CurrencyID);

                // Both values are narrowed to Int16 before storing, so a value outside the Int16
                // range throws an OverflowException.
                oRow["DealerClientType"] = System.Convert.ToInt16(updateClients.DealerClientType);
                oRow["CreditCardType"] = System.Convert.ToInt16(updateClients.CreditCardType);

                // The card number is stored only in encrypted form, in CreditCardNumberEnc, using
                // TripleDES with this instance's m_EncryptionKey and m_EncryptionIV. A null or
                // empty number clears the column to NULL.
                if (updateClients.CreditCardNumber != null && updateClients.CreditCardNumber.Length > 0)
                    oRow["CreditCardNumberEnc"] = EncryptionTripleDES.EnCrypt(updateClients.CreditCardNumber, m_EncryptionKey, m_EncryptionIV);
                else
                    oRow["CreditCardNumberEnc"] = System.DBNull.Value;

                if (updateClients.CreditCardExpirationDate != null && updateClients.CreditCardExpirationDate.Length > 0)
                    oRow["CreditCardExpirationDate"] = updateClients.CreditCardExpirationDate;
                else
                    oRow["CreditCardExpirationDate"] = System.DBNull.Value;

                // string.IsNullOrEmpty applies the same null-or-empty-to-NULL rule as the explicit
                // Length checks above.
                if (!string.IsNullOrEmpty(updateClients.CreditCardNameOnCard))
                    oRow["CreditCardNameOnCard"] = updateClients.CreditCardNameOnCard;
                else
                    oRow["CreditCardNameOnCard"] = System.DBNull.Value;

                if (!string.IsNullOrEmpty(updateClients.CreditCardStreetAddress))
                    oRow["CreditCardStreetAddress"] = updateClients.CreditCardStreetAddress;
                else
                    oRow["CreditCardStreetAddress"] = System.DBNull.Value;

                if (!string.IsNullOrEmpty(updateClients.CreditCardZipCode))
                    oRow["CreditCardZipCode"] = updateClients.CreditCardZipCode;
                else
                    oRow["CreditCardZipCode"] = System.DBNull.Value;

                // Only true is ever written. false is stored as NULL, so anything reading this
                // column must treat NULL as false.
                if (updateClients.UseCustomerListPriceCodes)
                    oRow["UseCustomerListPriceCodes"] = true;
                else
                    oRow["UseCustomerListPriceCodes"] = System.DBNull.Value;

                // Unlike its neighbours, a zero setup-charge markup is stored as 0 rather than
                // NULL. Both branches therefore store the incoming value.
                if (updateClients.QuoteClientMarkupSetupCharge != 0)
                    oRow["QuoteClientMarkupSetupChargePct"] = updateClients.QuoteClientMarkupSetupCharge;
                else
                    oRow["QuoteClientMarkupSetupChargePct"] = 0;

                // Only a positive territory ID is stored. Zero or a negative value writes NULL.
                if (updateClients.SalesTerritoryID > 0)
                    oRow["SalesTerritoryID"] = updateClients.SalesTerritoryID;
                else
                    oRow["SalesTerritoryID"] = System.DBNull.Value;

                if (!string.IsNullOrEmpty(updateClients.IntegrationGroup))
                    oRow["IntegrationGroup"] = updateClients.IntegrationGroup;
                else
                    oRow["IntegrationGroup"] = System.DBNull.Value;

                // SalesRepID is written to the DefaultSalesRep column, and Guid.Empty becomes
                // NULL.
                if (updateClients.SalesRepID != System.Guid.Empty)
                    oRow["DefaultSalesRep"] = updateClients.SalesRepID;
                else
                    oRow["DefaultSalesRep"] = System.DBNull.Value;

                // As with UseCustomerListPriceCodes, false is stored as NULL, not false.
                if (updateClients.RequiresRetention)
                    oRow["RequiresRetention"] = updateClients.RequiresRetention;
                else
                    oRow["RequiresRetention"] = System.DBNull.Value;

                // The retention percentage, held-item delivery method and retention timespan below
                // are stored only when positive. Zero or a negative value writes NULL.
                if (updateClients.DefaultRetentionPct > 0)
                    oRow["DefaultRetentionPct"] = updateClients.DefaultRetentionPct;
                else
                    oRow["DefaultRetentionPct"] = System.DBNull.Value;

                if (updateClients.DefaultHeldItemDeliveryMethod > 0)
                    oRow["DefaultHeldItemDeliveryMethod"] = updateClients.DefaultHeldItemDeliveryMethod;
                else
                    oRow["DefaultHeldItemDeliveryMethod"] = System.DBNull.Value;

                if (updateClients.RetentionBillDateTimespan > 0)
                    oRow["RetentionBillDateTimespan"] = updateClients.RetentionBillDateTimespan;
                else
                    oRow["RetentionBillDateTimespan"] = System.DBNull.Value;

                // The six EDI fields check only for null, so an empty string is stored as an empty
                // string rather than NULL. This differs from the order-integration fields that
                // follow.
                if (updateClients.InvoiceEDIAssembly != null)
                    oRow["InvoiceEDIAssembly"] = updateClients.InvoiceEDIAssembly;
                else
                    oRow["InvoiceEDIAssembly"] = System.DBNull.Value;

                if (updateClients.InvoiceEDIClass != null)
                    oRow["InvoiceEDIClass"] = updateClients.InvoiceEDIClass;
                else
                    oRow["InvoiceEDIClass"] = System.DBNull.Value;

                if (updateClients.InvoiceEDIPath != null)
                    oRow["InvoiceEDIPath"] = updateClients.InvoiceEDIPath;
                else
                    oRow["InvoiceEDIPath"] = System.DBNull.Value;

                if (updateClients.OrderAckEDIAssembly != null)
                    oRow["OrderAckEDIAssembly"] = updateClients.OrderAckEDIAssembly;
                else
                    oRow["OrderAckEDIAssembly"] = System.DBNull.Value;

                if (updateClients.OrderAckEDIClass != null)
                    oRow["OrderAckEDIClass"] = updateClients.OrderAckEDIClass;
                else
                    oRow["OrderAckEDIClass"] = System.DBNull.Value;

                if (updateClients.OrderAckEDIDirectory != null)
                    oRow["OrderAckEDIDirectory"] = updateClients.OrderAckEDIDirectory;
                else
                    oRow["OrderAckEDIDirectory"] = System.DBNull.Value;

                // The order-integration fields return to the null-or-empty-to-NULL rule.
                if (updateClients.OrderIntegrationAssembly != null && updateClients.OrderIntegrationAssembly.Length > 0)
                    oRow["OrderIntegrationAssembly"] = updateClients.OrderIntegrationAssembly;
                else
                    oRow["OrderIntegrationAssembly"] = System.DBNull.Value;

                if (updateClients.OrderIntegrationClass != null && updateClients.OrderIntegrationClass.Length > 0)
                    oRow["OrderIntegrationClass"] = updateClients.OrderIntegrationClass;
                else
                    oRow["OrderIntegrationClass"] = System.DBNull.Value;

                if (updateClients.OrderIntegrationCaption != null && updateClients.OrderIntegrationCaption.Length > 0)
                    oRow["OrderIntegrationCaption"] = updateClients.OrderIntegrationCaption;
                else
                    oRow["OrderIntegrationCaption"] = System.DBNull.Value;

                // These flags are copied directly, with no NULL mapping.
                oRow["TwoStep"] = updateClients.TwoStep;
                oRow["AutoInvoice"] = updateClients.AutoInvoice;
                oRow["AutoSendInvoice"] = updateClients.AutoSendInvoice;
                oRow["AllowTwoStepCompanyDiscounts"] = updateClients.AllowTwoStepCompanyDiscounts;
                oRow["EnableAutoGenerateSentQuoteXMLFile"] = updateClients.EnableAutoGenerateSentQuoteXMLFile;
                oRow["AutoAddNewBrands"] = updateClients.AutoAddNewBrands;


                // Only a newly created row is added. An existing row already belongs to the table,
                // and adding it again would throw.
                if (!result)
                    oDataset.Tables[0].Rows.Add(oRow);

                // Update sends a single INSERT or UPDATE, built by the command builder from the
                // select, which was created on conn and trans. The row change therefore goes
                // through the same transaction as the related saves below.
                oAdapter.Update(oDataset, "Clients");

                //adding new brand for client
                AddClientsToBrands(updateClients.ClientID, updateClients.BrandIDs, conn, trans);
                // Brands and warranties are linked on the same connection and transaction, after
                // the client row is written, so the ClientID already exists in Clients when they
                // run.
                AddClientsToWarranties(updateClients.ClientID, updateClients.WarrantyIDs, conn, trans);

                // The parent link is written from ParentID after the client row exists.
                UpdateParentClient(updateClients.ParentID, updateClients.ClientID, conn, trans);

                // UpdateUsersLastServerUpdate is called with false on the shared connection and
                // transaction.
                UpdateUsersLastServerUpdate(conn, false, trans);

                // Companies are saved before contacts, all in the same transaction.
                SaveCompanies(updateClients.ClientID, updateClients.Company, conn, trans);
                // The list returned by SaveClientContacts is kept in deletedContacts. It is used
                // after the block for the ERP delete message.
                deletedContacts = SaveClientContacts(updateClients.ClientID, updateClients.ClientContacts, conn, true, trans);
                // The AppConfig null check comes first so a missing configuration skips the read
                // instead of throwing. The contacts are read back inside the transaction, so
                // savedContacts reflects the rows just saved.
                if (AppConfig != null && AppConfig.DataSyncConfiguration.SyncClientDataToERP)
                    savedContacts = GetClientContacts(updateClients.ClientID, true, conn, trans);
                // A non-empty serialized preference string is deserialized and saved. An empty or
                // null string means "no preferences": the client's stored preferences and both
                // full and partial discount codes are deleted.
                if (!string.IsNullOrEmpty(updateClients.SerializedQuotingPreferences))
                {
                    QuotingPreferences updateClientsPreferenes = new QuotingPreferences();
                    updateClientsPreferenes.LoadSerialization(updateClients.SerializedQuotingPreferences);
                    SaveClientPreferences(updateClients.ClientID, updateClientsPreferenes, conn, trans);
                }
                else
                {
                    DeleteClientPreferences(updateClients.ClientID, conn, trans);
                    DeleteClientDiscountCodes(updateClients.ClientID, DiscountCodesContext.FullDiscount, conn, trans);
                    DeleteClientDiscountCodes(updateClients.ClientID, DiscountCodesContext.PartialDiscount, conn, trans);
                }                   

                // A client is linked to a user only when a non-empty userId is supplied.
                // Guid.Empty skips the link.
                if (userId != System.Guid.Empty)
                {
                    InsertUsersToClientsRecordP(userId, updateClients.ClientID, conn, trans);
                }                
            });

            // do the outside of the retry block because we want to avoid retrying it if something goes wrong.
            if (AppConfig != null && AppConfig.DataSyncConfiguration.SyncClientDataToERP)
            {
                // Both lists must be non-null before any contact messages are sent.
                // SendClientUpdate below runs even when they are null.
                if (deletedContacts != null && savedContacts != null)
                {
                    // Deletions are sent before updates, using the lists captured inside the retry
                    // block.
                    SendClientContactsDelete(deletedContacts, true, updateClients.ClientID);
                    SendClientContactsUpdate(savedContacts, true, updateClients.ClientID);
                }
                SendClientUpdate(updateClients);
            }
        }
        #endregion

    }
}
