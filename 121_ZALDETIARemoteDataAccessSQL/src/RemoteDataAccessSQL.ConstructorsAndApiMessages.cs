using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Text;
using System.Configuration;
using System.Globalization;
using System.Text.RegularExpressions;
using System.Web;
using System.Net.Http;
using Microsoft.Win32;
using ZALDETIA.IDataAccess;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.UpdatePKBusinessLogic;
using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.SeparationMode;
using Newtonsoft.Json;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        #region Member Vars

        /// <summary>
        /// These lock objects guard shared state in other parts of this partial class.
        /// </summary>
        private readonly object m_oLockObject = new object();
        private readonly object m_oUnitConfigHashLock = new object();

        // Need to get rid of encryption.
        // We are keeping this until we know that the inventory SAPIs are using the assembly.
        private byte[] m_EncryptionKey = new byte[24];
        private byte[] m_EncryptionIV = new byte[24];
        /// <summary>
        /// These caches are keyed by string and are kept for the lifetime of the instance.
        /// </summary>
        private Dictionary<string, Guid> m_dicVersionIDs = new Dictionary<string, Guid>();
        private Dictionary<string, ConfiguratorStruct> m_dicVersionInfo = new Dictionary<string, ConfiguratorStruct>();

        // Maintains client association updates for the transition from L3.3.1 or prior, to L4.0
        private List<string> _clientAssociationTables = new List<string> { "ClientDisclaimers",
                                                                           "ClientDiscountEffectiveDates",
                                                                           "ClientNotes",
                                                                           "ClientPreferences",
                                                                           "ClientsToBrands",
                                                                           "ClientsToClientGroupings",
                                                                           "ClientsToClients",
                                                                           "ClientsToCustomerListPriceCodes",
                                                                           "ClientsToDiscountCodes",
                                                                           "ClientsToPayTerms",
                                                                           "ClientsToPriceBooks",
                                                                           "ClientsToReports",
                                                                           "ClientsToSalesRep",
                                                                           "ClientsToWarranties",
                                                                           "Discounts2Clients" };

        #endregion

        #region Constructors

        /// <summary>
        /// Construct the RemoteDataAccessSQL instance but does not 
        /// set ConnectionString in the base class.
        /// </summary>
        public RemoteDataAccessSQL()
            : base()
        {
            // These get disposed in the dispose function of the object to 
            // keep things contained.
            m_oSKUDataAccess = new StockUnitDataAccess.SKURemoteDataAccessSQL();
        } // RemoteDataAccessSQL

        #endregion

        #region API Send Messages

        #region Clients

        /// <summary>
        /// Sends a message to get a client data object and save it to the client
        /// </summary>
        /// <param name="shipAddress">ClientShipData Object</param>
		public void SendClientShipAddressUpdate(ClientShipData shipAddress)
        {

			// The ship address is flattened into an anonymous object whose property names become
			// the JSON keys the web API expects. Renaming a property here changes the payload.
			string shipAddressString = JsonConvert.SerializeObject(
                new
			{
                    ID = shipAddress.ID,
					Address1 = shipAddress.Address1,
					Address2 = shipAddress.Address2,
					Address3 = shipAddress.Address3,
					City = shipAddress.City,
					ClientID = shipAddress.ClientID,
                    ClientTaxCodeID = shipAddress.ClientTaxCodeID,
					Comment = shipAddress.Comment,
					Country = shipAddress.Country,
					County = shipAddress.County,
					DropNumber = shipAddress.DropNumber,
					Email = shipAddress.Email,
					ExtraData = shipAddress.ExtraData,
					ExtraField1 = shipAddress.ExtraFields[0],
					ExtraField2 = shipAddress.ExtraFields[1],
					ExtraField3 = shipAddress.ExtraFields[2],
					ExtraField4 = shipAddress.ExtraFields[3],
					ExtraField5 = shipAddress.ExtraFields[4],
					Fax = shipAddress.Fax,
					IntegrationID = shipAddress.IntegrationID,
					MobilePhone = shipAddress.MobilePhone,
					Name = shipAddress.Name,
					Phone = shipAddress.Phone,
					PriceAdjustmentFactor = shipAddress.PriceAdjustmentFactor,
					RouteCode = shipAddress.RouteCode,
					ShipLeadTime = shipAddress.ShipLeadTime,
					ShippingBranchID = shipAddress.ShippingBranchID,
					ShippingMethodID = shipAddress.ShippingMethodID,
					State = shipAddress.State,
					Tax1 = shipAddress.Tax1,
					Tax2 = shipAddress.Tax2,
					TwoStep = Convert.ToInt16(shipAddress.TwoStep),
					Zip = shipAddress.Zip,
                    ShipZone = shipAddress.ShipZone
			},
                new JsonSerializerSettings
                {
                    Formatting = Formatting.Indented
                });

			// The message is keyed by the ship address ID, so queued messages can be matched to
			// the record they update.
			SendUpdateMessage(ApiMessageKeyType.ShipAddress, shipAddress.ID.ToString(), "fenmero/v1/clientsshipaddress", shipAddressString, "POST");
		}

		/// <summary>
		/// Sends an API request to update current client information
		/// </summary>
		/// <param name="client">The updated <see cref="ClientData"/> to transmit.</param>
        public void SendClientUpdate(ClientData client)
        {
            object minMarkupPct = System.DBNull.Value;
            object maxMarkupPct = System.DBNull.Value;
            object minMarkupAmt = System.DBNull.Value;
            object maxMarkupAmt = System.DBNull.Value;
            object tax1 = System.DBNull.Value;
            object tax2 = System.DBNull.Value;
            object childTaxCode = System.DBNull.Value;
            object clientDefaultShipTo = System.DBNull.Value;
            object childReleaseScreenOption = System.DBNull.Value;
            object childCurrencyID = System.DBNull.Value;
            object childUseCustomerListPriceCodes = System.DBNull.Value;
            object childSetupCharge = System.DBNull.Value;
            object childTerritory = System.DBNull.Value;
            object childIntegrationGroup = System.DBNull.Value;
            object childSalesRep = System.DBNull.Value;
            object childRequiresRetention = System.DBNull.Value;
            object childDefaultRetentionPct = System.DBNull.Value;
            object childDefaultHeldItemDeliveryMethod = System.DBNull.Value;
            object childRetentionBillDateTimespan = System.DBNull.Value;
            object childInvoiceEDIAssembly = System.DBNull.Value;
            object childInvoiceEDIClass = System.DBNull.Value;
            object childInvoiceEDIPath = System.DBNull.Value;
            object childOrderAckEDIAssembly = System.DBNull.Value;
            object childOrderAckEDIClass = System.DBNull.Value;
            object childOrderAckEDIDirectory = System.DBNull.Value;
            object childOrderIntegrationAssembly = System.DBNull.Value;
            object childOrderIntegrationClass = System.DBNull.Value;
            object childOrderIntegrationCaption = System.DBNull.Value;
            object childTaxID = System.DBNull.Value;

            // NOTE: Childs are only added if they are not default values

            ClientInfo oClientInfo = GetConfiguratorClientInfo(client.ClientID);
            // Force the TaxID to null if it isn't used!
            // Only add in this case so that we don't override OrganizationID/LSOTaxID
            if (!string.IsNullOrEmpty(oClientInfo.TaxID))
            {
                childTaxID = oClientInfo.TaxID;
            }

            // A value of -1 marks "not set" for the markup and tax values. In that case the field
            // keeps DBNull, which is sent as JSON null. For example, MinMarkupPct = -1 is sent as
            // null, while MinMarkupPct = 0 is sent as 0.
            if (client.MinMarkupPct != -1f)
                minMarkupPct = client.MinMarkupPct;
            if (client.MaxMarkupPct != -1f)
                maxMarkupPct = client.MaxMarkupPct;
            if (client.MinMarkupAmt != -1f)
                minMarkupAmt = client.MinMarkupAmt;
            if (client.MaxMarkupAmt != -1f)
                maxMarkupAmt = client.MaxMarkupAmt;
            if (client.Tax1 != -1d)
                tax1 = client.Tax1;
            if (client.Tax2 != -1d)
                tax2 = client.Tax2;
            // For IDs and counts, zero or a negative value means "none" and is sent as null. For
            // Guids, Guid.Empty means "none" and is sent as null.
            if (client.ClientTaxCodeID > 0)
                childTaxCode = client.ClientTaxCodeID;
            if (client.DefaultShipAddressID != Guid.Empty)
                clientDefaultShipTo = client.DefaultShipAddressID;
            if (client.ReleaseScreensOption != 0)
                childReleaseScreenOption = client.ReleaseScreensOption;
            if (client.CurrencyID != 0)
                childCurrencyID = Convert.ToInt32(client.CurrencyID);
            // Only true is sent. A false value is sent as null instead of false.
            if (client.UseCustomerListPriceCodes)
                childUseCustomerListPriceCodes = true;
            if (client.QuoteClientMarkupSetupCharge != 0d)
                childSetupCharge = client.QuoteClientMarkupSetupCharge;
            else
                childSetupCharge = 0;
            if (client.SalesTerritoryID > 0)
                childTerritory = client.SalesTerritoryID;
            if (!string.IsNullOrEmpty(client.IntegrationGroup))
                childIntegrationGroup = client.IntegrationGroup;
            if (client.SalesRepID != Guid.Empty)
                childSalesRep = client.SalesRepID;
            if (client.RequiresRetention)
                childRequiresRetention = client.RequiresRetention;
            if (client.DefaultRetentionPct > 0)
                childDefaultRetentionPct = client.DefaultRetentionPct;
            if (client.DefaultHeldItemDeliveryMethod > 0)
                childDefaultHeldItemDeliveryMethod = client.DefaultHeldItemDeliveryMethod;
            if (client.RetentionBillDateTimespan > 0)
                childRetentionBillDateTimespan = client.RetentionBillDateTimespan;
            // For the EDI settings, an empty string still counts as a value and is sent as an
            // empty string. Only null becomes JSON null.
            if (client.InvoiceEDIAssembly != null)
                childInvoiceEDIAssembly = client.InvoiceEDIAssembly;
            if (client.InvoiceEDIClass != null)
                childInvoiceEDIClass = client.InvoiceEDIClass;
            if (client.InvoiceEDIPath != null)
                childInvoiceEDIPath = client.InvoiceEDIPath;
            if (client.OrderAckEDIAssembly != null)
                childOrderAckEDIAssembly = client.OrderAckEDIAssembly;
            if (client.OrderAckEDIClass != null)
                childOrderAckEDIClass = client.OrderAckEDIClass;
            if (client.OrderAckEDIDirectory != null)
                childOrderAckEDIDirectory = client.OrderAckEDIDirectory;
            // For the order integration settings, unlike the EDI settings above, both null and
            // empty strings are sent as null.
            if (client.OrderIntegrationAssembly != null && client.OrderIntegrationAssembly.Length > 0)
                childOrderIntegrationAssembly = client.OrderIntegrationAssembly;
            if (client.OrderIntegrationClass != null && client.OrderIntegrationClass.Length > 0)
                childOrderIntegrationClass = client.OrderIntegrationClass;
            if (client.OrderIntegrationCaption != null && client.OrderIntegrationCaption.Length > 0)
                childOrderIntegrationCaption = client.OrderIntegrationCaption;

            // Booleans are converted to numbers to match the column types on the web side. Most
            // become Int16, some Int32 or Byte. For example, CreditHold = true is sent as 1.
            string clientString = JsonConvert.SerializeObject(
                new
                {
                    ClientID = client.ClientID,
                    ClientName = !string.IsNullOrEmpty(client.ClientName) ? client.ClientName : string.Empty,
                    BillName = !string.IsNullOrEmpty(client.BillName) ? client.BillName : string.Empty,
                    BillAddress1 = !string.IsNullOrEmpty(client.BillAddress1) ? client.BillAddress1 : string.Empty,
                    BillAddress2 = !string.IsNullOrEmpty(client.BillAddress2) ? client.BillAddress2 : string.Empty,
                    BillAddress3 = !string.IsNullOrEmpty(client.BillAddress3) ? client.BillAddress3 : string.Empty,
                    BillCity = !string.IsNullOrEmpty(client.BillCity) ? client.BillCity : string.Empty,
                    BillState = !string.IsNullOrEmpty(client.BillState) ? client.BillState : string.Empty,
                    BillZip = !string.IsNullOrEmpty(client.BillZip) ? client.BillZip : string.Empty,
                    BillPhone = !string.IsNullOrEmpty(client.BillPhone) ? client.BillPhone : string.Empty,
                    BillFax = !string.IsNullOrEmpty(client.BillFax) ? client.BillFax : string.Empty,
                    IntegrationID = !string.IsNullOrEmpty(client.IntegrationID) ? client.IntegrationID : string.Empty,
                    ExtraData = !string.IsNullOrEmpty(client.ExtraData) ? client.ExtraData : string.Empty,
                    MinMarkupPct = minMarkupPct,
                    MaxMarkupPct = maxMarkupPct,
                    MinMarkupAmt = minMarkupAmt,
                    MaxMarkupAmt = maxMarkupAmt,
                    ClientSecurity = !string.IsNullOrEmpty(client.clientSecurityXML) ? client.clientSecurityXML : string.Empty,
                    Tax1 = tax1,
                    Tax2 = tax2,
                    Comment = !string.IsNullOrEmpty(client.Comment) ? client.Comment : string.Empty,
                    ClientTerms = !string.IsNullOrEmpty(client.ClientTerms) ? client.ClientTerms : string.Empty,
                    CreditHold = Convert.ToInt16(client.CreditHold),
                    CreditLimit = client.CreditLimit,
                    ProductionPriority = client.ProductionPriority,
                    BillCountry = !string.IsNullOrEmpty(client.BillCountry) ? client.BillCountry : string.Empty,
                    Status = client.Status,
                    ClientDefaultShipTo = clientDefaultShipTo,
                    NeedsAttention = Convert.ToInt32(client.NeedsAttention),
                    OrderAckType = client.OrderAckType,
                    InvoiceMethod = client.InvoiceMethod,
                    CurrencyCode = client.CurrencyCode,
                    Email = client.Email,
                    MarkupType = client.MarkupType,
                    Tax_ID = childTaxID,
                    BillTo = client.BillTo,
                    ExtraField1 = client.ExtraFields[0],
                    ExtraField2 = client.ExtraFields[1],
                    ExtraField3 = client.ExtraFields[2],
                    ExtraField4 = client.ExtraFields[3],
                    ExtraField5 = client.ExtraFields[4],
                    CreditBalance = client.CreditBalance,
                    AutomaticOrderHold = Convert.ToInt32(client.AutomaticOrderHold),
                    PrepayStatus = Convert.ToInt32(client.PrepayStatus),
                    UseShipToFax = Convert.ToInt16(client.UseShipToFax),
                    ClientTaxCodeID = childTaxCode,
                    BillCounty = client.BillCounty,
                    SalesRep = childSalesRep,
                    AutomaticOrderHoldDuration = client.AutomaticOrderHoldDuration,
                    PORequired = Convert.ToByte(client.PORequired),
                    ContractAdjustments = Convert.ToByte(client.ContractAdjustments),
                    Installation = Convert.ToByte(client.Installation),
                    ClientHasCreditLimit = Convert.ToInt16(client.ClientHasCreditLimit),
                    CustomUpcharge = client.CustomUpcharge,
                    RequireQuoteVerification = Convert.ToInt16(client.RequireQuoteVerification),
                    ExtraField6 = client.ExtraFields[5],
                    ExtraField7 = client.ExtraFields[6],
                    ExtraField8 = client.ExtraFields[7],
                    ExtraField9 = client.ExtraFields[8],
                    ExtraField10 = client.ExtraFields[9],
                    ExtraField11 = client.ExtraFields[10],
                    ExtraField12 = client.ExtraFields[11],
                    ExtraField13 = client.ExtraFields[12],
                    ExtraField14 = client.ExtraFields[STD_LIM_FIELDS],
                    ExtraField15 = client.ExtraFields[14],
                    DealerClientType = client.DealerClientType,
                    ExtraField16 = client.ExtraFields[15],
                    ExtraField17 = client.ExtraFields[16],
                    ExtraField18 = client.ExtraFields[17],
                    ExtraField19 = client.ExtraFields[18],
                    ExtraField20 = client.ExtraFields[19],
                    ExtraField21 = client.ExtraFields[20],
                    ExtraField22 = client.ExtraFields[21],
                    ExtraField23 = client.ExtraFields[22],
                    ExtraField24 = client.ExtraFields[23],
                    ExtraField25 = client.ExtraFields[24],
                    CurrencyID = childCurrencyID,
                    LastPricingUpdate = client.LastPricingUpdate,
                    ReleaseScreensOption = childReleaseScreenOption,
                    UseCustomerListPriceCodes = childUseCustomerListPriceCodes,
                    SalesTerritoryID = childTerritory,
                    QuoteClientMarkupSetupCharge = Convert.ToDouble(childSetupCharge),
                    IntegrationGroup = childIntegrationGroup,
                    UsedForTesting = Convert.ToInt16(client.UsedForTesting),
                    RequiresRetention = childRequiresRetention,
                    DefaultRetentionPct = childDefaultRetentionPct,
                    DefaultHeldItemDeliveryMethod = childDefaultHeldItemDeliveryMethod,
                    RetentionBillDateTimespan = childRetentionBillDateTimespan,
                    InvoiceEDIAssembly = childInvoiceEDIAssembly,
                    InvoiceEDIClass = childInvoiceEDIClass,
                    InvoiceEDIPath = childInvoiceEDIPath,
                    OrderAckEDIAssembly = childOrderAckEDIAssembly,
                    OrderAckEDIClass = childOrderAckEDIClass,
                    OrderAckEDIDirectory = childOrderAckEDIDirectory,
                    TwoStep = Convert.ToInt16(client.TwoStep),
                    AutoInvoice = Convert.ToInt16(client.AutoInvoice),
                    AutoSendInvoice = Convert.ToInt16(client.AutoSendInvoice),
                    OrderIntegrationAssembly = childOrderIntegrationAssembly,
                    OrderIntegrationClass = childOrderIntegrationClass,
                    OrderIntegrationCaption = childOrderIntegrationCaption,
                    AllowTwoStepCompanyDiscounts = Convert.ToInt16(client.AllowTwoStepCompanyDiscounts),
                    BillMobilePhone = client.BillMobilePhone,
                    EnableAutoGenerateSentQuoteXMLFile = Convert.ToInt16(client.EnableAutoGenerateSentQuoteXMLFile)
                },
                new JsonSerializerSettings
                {
                    Formatting = Formatting.Indented
                });

            // The message is keyed by ClientID and posted to the client endpoint.
            SendUpdateMessage(ApiMessageKeyType.ClientID, client.ClientID.ToString(), "fenmero/v1/client", clientString, "POST");
        }

        /// <summary>
        /// Sends API request to delete the Client.
        /// </summary>
        /// <param name="clientID">Id for client to delete</param>
        public void SendClientDelete(Guid clientID)
        {
            // The delete uses the internal Guid, through the byinternalid route.
            SendDeleteMessage(ApiMessageKeyType.ClientID, clientID.ToString(), $"fenmero/v1/client/{clientID}/byinternalid");
        }

        #endregion

        #region Base

        /// <summary>
        /// Builds the base delete message
        /// </summary>
        /// <param name="keyType">What the keyValue encapsulates</param>
        /// <param name="keyValue">The value of the keyType</param>
        /// <param name="path">The API path to send the message to. format should be controller/command/keyValue</param>
        public void SendDeleteMessage(ApiMessageKeyType keyType, string keyValue, string path)
        {
            // The queue insert runs on the enlisted retry connection and is retried on transient
            // SQL errors. Nothing is sent over HTTP here; the message is only queued.
            m_oRetry.ExecuteWithRetry((conn) => { ApiMessageQueueDataAccess.SendDeleteMessage(conn, keyType, keyValue, path); return; }
            );
        }

        #endregion

        #region Group

        public void SendGroupDelete(Guid groupID)
        {
            SendDeleteMessage(ApiMessageKeyType.GroupID, groupID.ToString(), $"fenmero/v1/group/{groupID}");
        }

        #endregion

        #region SecurityPermission

        private void SendSecurityPermissionDelete(string securityPermissionName)
        {
            // The permission name goes into the query string, so it is URL-encoded. Names with
            // spaces or ampersands would otherwise break the query.
            SendDeleteMessage(ApiMessageKeyType.SecurityPermissionName, securityPermissionName, $"fenmero/v1/securitysetting?name={HttpUtility.UrlEncode(securityPermissionName)}");
        }

        #endregion

        #region ClientShipAddress

        /// <summary>
        /// Sends API request to delete the Shipping Address from the web DB.
        /// </summary>
        /// <param name="id">The ID for the shipping address to delete.</param>
        public void SendClientShipAddressDelete(Guid id)
        {
            SendDeleteMessage(ApiMessageKeyType.ShipAddress, id.ToString(), $"fenmero/v1/clientsshipaddress/{id}");
        }

        #endregion

        #region ClientContact

        /// <summary>
        /// Sends API message to delete the contacts for a client
        /// </summary>
        /// <param name="contacts">The list of contacts to delete</param>
        /// <param name="forClient">Wether or not the list has been assigned to a client</param>
        /// <param name="clientID">The ID of the client to remove contacts from</param>
        public void SendClientContactsDelete(ClientContactList contacts, bool forClient, Guid clientID)
        {
            // An empty list queues nothing.
            foreach (ClientContact contact in contacts)
            {
                // When the contacts belong to a client, the link between client and contact is
                // deleted first, and then the contact itself. Each contact always gets the contact
                // delete.
                if (forClient)
                {
                    SendDeleteMessage(ApiMessageKeyType.ClientContactID, contact.ClientContactID.ToString(), $"fenmero/v1/clienttoclientcontact?clientId={clientID}&clientContactId={contact.ClientContactID}");
                }

                SendDeleteMessage(ApiMessageKeyType.ClientContactID, contact.ClientContactID.ToString(), $"fenmero/v1/clientcontact/{contact.ClientContactID}");
            }
        }

        #endregion

        #region ShippingBranch

        /// <summary>
        /// Sends API request to delete the Shipping Branch from the web DB.
        /// </summary>
        /// <param name="ID">The ID of the Shipping Branch to delete.</param>
        public void SendShippingBranchDelete(Guid ID)
        {
            SendDeleteMessage(ApiMessageKeyType.ShippingBranchID, ID.ToString(), $"fenmero/v1/shippingbranch/{ID}");
        }

        #endregion

        #region ShippingMethod

        /// <summary>
        /// Sends API request to delete the Shipping Method from the web DB.
        /// </summary>
        /// <param name="ID">The ID of the Shipping Method to delete.</param>
        public void SendShippingMethodDelete(Guid ID)
        {
            SendDeleteMessage(ApiMessageKeyType.ShippingMethodID, ID.ToString(), $"fenmero/v1/shippingMethod/{ID}");
        }

        #endregion

        #region ShippingZone

        /// <summary>
        /// Sends API request to delete the Shipping Zone from the web DB.
        /// </summary>
        /// <param name="ID">The ID of the Shipping Zone to delete.</param>
        public void SendShippingZoneDelete(Guid ID)
        {
            SendDeleteMessage(ApiMessageKeyType.ShippingZoneID, ID.ToString(), $"fenmero/v1/shippingZone/{ID}");
        }

        #endregion

        #region SalesRep

        /// <summary>
        /// Sends API request to delete the SalesRep from the web DB.
        /// </summary>
        /// <param name="ID">The ID of the Sales Rep to delete.</param>
        public void SendSalesRepDelete(Guid ID)
        {
            SendDeleteMessage(ApiMessageKeyType.SalesRepID, ID.ToString(), $"fenmero/v1/salesrep/{ID}");
        }

        #endregion

        #region PayTerms

        /// <summary>
        /// Sends API request to delete the PayTerms from the web DB.
        /// </summary>
        /// <param name="ID">The ID of the PayTerms to delete.</param>
        public void SendPayTermsDelete(Guid ID)
        {
            SendDeleteMessage(ApiMessageKeyType.PayTermID, ID.ToString(), $"fenmero/v1/payterm/{ID}");
        }

        #endregion

        #region SalesTerritory

        /// <summary>
        /// Sends API request to delete the Sales territory from the web DB.
        /// </summary>
        /// <param name="ID">The ID of the Sales territory to delete.</param>
        public void SendSalesTerritoryDelete(int ID)
        {
            SendDeleteMessage(ApiMessageKeyType.SalesTerritoryID, ID.ToString(), $"fenmero/v1/salesterritory/{ID}");
        }

        #endregion

        #region Order Type

        /// <summary>
        /// Sends API request to delete the Order Type from the web DB.
        /// </summary>
        /// <param name="orderTypeID">The ID of the Order Type to delete.</param>
        public void SendOrderTypeDelete(int orderTypeID)
        {
            SendDeleteMessage(ApiMessageKeyType.OrderTypeID, orderTypeID.ToString(), $"fenmero/v1/ordertype/{orderTypeID}");
        }

        #endregion

        #region Business Segment

        /// <summary>
        /// Sends API request to delete the Business Segment from the web DB.
        /// </summary>
        /// <param name="ID">The ID of the Business Segment to delete.</param>
        public void SendBusinessSegmentDelete(int ID)
        {
            SendDeleteMessage(ApiMessageKeyType.BusinessSegmentID, ID.ToString(), $"fenmero/v1/businesssegment/{ID}");
        }

        #endregion

        #region ClientTaxCode

        /// <summary>
        /// Sends API request to delete the Client Tax Code from the web DB.
        /// </summary>
        /// <param name="ID">The ID for the Client Tax Code to delete.</param>
        public void SendClientTaxCodeDelete(int ID)
        {
            SendDeleteMessage(ApiMessageKeyType.ShipAddress, ID.ToString(), $"fenmero/v1/clientstaxcode/{ID}");
        }

        #endregion

        #region Discounts2Clients

        /// <summary>
        /// Sends API request to delete the Discount/Client from the web DB.
        /// </summary>
        /// <param name="clientID">The ID of the Client to delete.</param>
        /// <param name="discountID">The ID of the Discount to delete.</param>
        public void SendDiscounts2ClientsDelete(Guid clientID, Guid discountID)
        {
            // Both IDs are required to identify the link. Only the discount ID is stored as the
            // message key.
            SendDeleteMessage(ApiMessageKeyType.Discount2Client, discountID.ToString(), $"fenmero/v1/discount2client/?clientId={clientID}&discountId={discountID}");
        }

        #endregion

        #region Discounts2ClientsShipAddresses

        /// <summary>
        /// Sends API request to delete the Discount/ClientShipAddress from the web DB.
        /// </summary>
        /// <param name="clientShipAddressID">The ID of the Shipping Address to delete.</param>
        /// <param name="discountID">The ID of the Discount to delete.</param>
        public void SendDiscounts2ClientsShipAddressesDelete(Guid clientShipAddressID, Guid discountID)
        {
            // Both IDs are required to identify the link. Only the discount ID is stored as the
            // message key.
            SendDeleteMessage(ApiMessageKeyType.Discount2Client, discountID.ToString(), $"fenmero/v1/discount2clientsshipaddress?discountId={discountID}&clientShipAddressId={clientShipAddressID}");
        }

        #endregion

        #region Shipping Calendar

        public void SendShippingCalendarUpdate(ShippingCalendar calendar)
        {
            var shippingCalendarString = JsonConvert.SerializeObject(
                new
                {
                    ID = calendar.ID,
                    Name = calendar.Name,
                    Deleted = calendar.Deleted
                },
                Formatting.Indented
            );

            // The calendar header is posted before its rows are handled, including when it is
            // flagged as deleted. The Deleted flag travels in the payload.
            SendUpdateMessage(ApiMessageKeyType.ShippingCalendar, calendar.ID.ToString(), $"fenmero/v1/shippingcalendar", shippingCalendarString, "POST");

            if (!calendar.Deleted)
            {
                // Only rows that are new or altered and not deleted are sent. Unchanged rows are
                // skipped, and deleted rows are not handled here.
                var shippingCalendarRows = calendar.ShippingCalendarRows.Where(x => !x.WasDeleted && (x.WasAltered || x.IsNew));
                foreach (ShippingCalendarRow shippingCalendarRow in shippingCalendarRows)
                {
                    SendShippingCalendarRowUpdate(calendar.ID, shippingCalendarRow);
                }
            }
            else
            {
                // For a deleted calendar, all of its rows are removed with a single message keyed
                // by the calendar ID.
                SendShippingCalendarRowDeleteByCalendar(calendar.ID);
            }
        }

        public void SendShippingCalendarRowUpdate(Guid shippingCalendarID, ShippingCalendarRow row)
        {
            var shippingCalendarRowString = JsonConvert.SerializeObject(
                new
                {
                    ID = row.ID,
                    ShippingCalendarID = shippingCalendarID,
                    ManufacturingBranchID = row.ManufacturingBranchID,
                    CompletionDate = row.CompletionDate,
                    LoadDate = row.LoadDate,
                    ShipDate = row.ShipDate,
                    IntegrationID = row.IntegrationID,
                },
                Formatting.Indented
            );

            SendUpdateMessage(ApiMessageKeyType.ShippingCalendarRow, row.ID.ToString(), $"fenmero/v1/shippingcalendarrow", shippingCalendarRowString, "POST");
        }

        public void SendShippingCalendarRowDelete(ShippingCalendarRow row)
        {
            // A row with an empty ID has no web copy, so no delete is queued for it.
            if (row.ID == Guid.Empty)
            {
                return;
            }

            SendDeleteMessage(ApiMessageKeyType.ShippingCalendarRow, row.ID.ToString(), $"fenmero/v1/shippingcalendarrow/{row.ID}/byinternalid");
        }

        public void SendShippingCalendarRowDeleteByCalendar(Guid shippingCalendarID)
        {
            // The calendar ID is stored as the key here, even though the message type is a
            // calendar row.
            SendDeleteMessage(ApiMessageKeyType.ShippingCalendarRow, shippingCalendarID.ToString(), $"fenmero/v1/shippingcalendarrow/{shippingCalendarID}/byshippingcalendarid");
        }

        #endregion

        #region ClientAssociation

        public void SendShippingCalendarAssociationUpdate(ClientShippingCalendarAssociation association)
        {
            // An association with an empty ID is skipped, so no message is queued.
            if (association.ID == Guid.Empty)
            {
                return;
            }

            var associationString = JsonConvert.SerializeObject(
                new
                {
                    ID = association.ID,
                    ClientID = association.ClientID,
                    ClientShipID = association.ClientShipID,
                    ShippingBranchID = association.ShippingBranchID,
                    ShippingCalendarID = association.ShippingCalendarID,
                },
                Formatting.Indented
            );

            SendUpdateMessage(ApiMessageKeyType.ShippingCalendarAssociation, association.ID.ToString(), $"fenmero/v1/shippingcalendarassociation", associationString, "POST");
        }

        public void SendShippingCalendarAssociationDelete(ClientShippingCalendarAssociation association)
        {
            // An association with an empty ID is skipped, so no message is queued.
            if (association.ID == Guid.Empty)
            {
                return;
            }

            SendDeleteMessage(ApiMessageKeyType.ShippingCalendarAssociation, association.ID.ToString(), $"fenmero/v1/shippingcalendarassociation/{association.ID}/byinternalid");
        }

        public void SendShippingCalendarAssociationDeleteByClientShipID(Guid clientShipID)
        {
            // This removes every association for the ship address, keyed by the ship address ID.
            SendDeleteMessage(ApiMessageKeyType.ShippingCalendarAssociation, clientShipID.ToString(), $"fenmero/v1/shippingcalendarassociation/{clientShipID}/byclientshipaddressid");
        }

        #endregion

        #endregion
    
        private void UnitConfigurationLogging(FENMERO.UnitConfigurationDataAccess.UnitDataAccessLoggingMessage message)
        {
            // NOTE: We need to map the levels because the UnitConfiguration DataAccess DLL
            //       is in a separate DLL due to the dependency to EntityFramework.
            LoggingAction?.Invoke(new DataAccessLoggingMessage((DataAccessLoggingLevel) message.Level, message.Message));
        }

        /// <summary>
        /// Every retried error is logged as a warning, together with the wait before the next
        /// attempt. Nothing is logged when no LoggingAction is set.
        /// </summary>
        private void RetryLogging(FENMERO.ParadigmSqlRetry.Policy.RetryError message)
        {
            LoggingAction?.Invoke(new DataAccessLoggingMessage(DataAccessLoggingLevel.Warning, 
                $"An error has occurred that will be retried in {message.CurrentSleepDuration}{Environment.NewLine}{message.Error}"));
        }

        /// <summary>
        /// Without an application configuration, the retry object is built with its own default
        /// settings. Otherwise the retry count, whether all exceptions are retried, and the chaos
        /// settings come from AppConfig. The chaos settings inject failures at the given rate, and
        /// may be limited to failing at most once.
        /// </summary>
        private FENMERO.ParadigmSqlRetry.SqlServer.SqlServerRetry CreateSqlServerRetry(string connectionString)
        {
            if (AppConfig == null)
            {
                return new FENMERO.ParadigmSqlRetry.SqlServer.SqlServerRetry(connectionString, RetryLogging);
            }

            return new FENMERO.ParadigmSqlRetry.SqlServer.SqlServerRetry(connectionString, RetryLogging, 
                AppConfig.SqlRetryAllExceptions, AppConfig.SqlRetryCount, AppConfig.SqlRetryEnableChaos,
                AppConfig.SqlRetryChaosRate, AppConfig.SqlRetryChaosFailAtMostOnce);
        }

        #region IDataAccess Member
        /// <summary>
		/// Initializes the data access for the given database location and application configuration.
		/// </summary>
		public override void Initialize(string overrideDataBaseLocation,
                                        clsApplicationConfiguration appConfig,
                                        Action<DataAccessLoggingMessage> loggingAction = null)
        {
            // A null configuration counts as "do not switch to the latest schema". The blob
            // storage setting is passed as null too, which selects SQL storage for unit
            // configurations further down.
            var switchToLatest = appConfig != null ? appConfig.SwitchToLatestDBSchemaVersion : false;
            Initialize(false, overrideDataBaseLocation, appConfig, switchToLatest, appConfig?.UnitConfigurationBlobStorageConfiguration, loggingAction);
        }

        public void InitializeForPushOrders(string overrideDataBaseLocation, clsApplicationConfiguration appConfig, 
                                            bool switchToLatestDBSchemaVersion, UnitConfigurationBlobStorageConfiguration unitConfigurationBlobStorageConfiguration)
        {
            Initialize(false, overrideDataBaseLocation, appConfig, switchToLatestDBSchemaVersion, unitConfigurationBlobStorageConfiguration, null);
        }

        /// <summary>
        /// This is the shared setup behind both public Initialize entry points. When forPKVendor is
        /// true, resource scheduling is skipped. Both callers shown here pass false.
        /// </summary>
        private void Initialize(bool forPKVendor, string overrideDataBaseLocation, clsApplicationConfiguration appConfig, 
                                bool switchToLatestDBSchemaVersion, UnitConfigurationBlobStorageConfiguration unitConfigurationBlobStorageConfiguration, 
                                Action<DataAccessLoggingMessage> loggingAction)
        {
            // This must run first. The base call sets ConnectionString and AppConfig, and every
            // member created below reads one of them.
            base.Initialize(overrideDataBaseLocation, appConfig, loggingAction);

            // Save switch to latest DB schema version option so that the history service can be configured accordingly.
            SwitchToLatestDBSchemaVersion = switchToLatestDBSchemaVersion;

            // Create 2 PK retry instances, one that is enlisted and one that is not enlisted.
            var connectionStringNoEnlist = new SqlConnectionStringBuilder(ConnectionString)
            {
                Enlist = false
            }.ToString();

            // Two retry wrappers are built over the same database. This one uses the connection
            // string as given, so its connections join any ambient transaction. Every message
            // queued through SendDeleteMessage goes through this wrapper, which makes the queue
            // insert part of the caller's transaction when one is open.
            m_oRetry = CreateSqlServerRetry(ConnectionString);
            // This wrapper's connection string has Enlist turned off, so work done through it is
            // not rolled back with an ambient transaction. Both wrappers have to be created here
            // after base.Initialize, because ConnectionString is only available after that call.
            m_oRetryNoEnlist = CreateSqlServerRetry(connectionStringNoEnlist);

            // NOTE: We don't create resource scheduling if this is for the PKvendor because it isn't used anywhere that we knwo of; even if it
            //       was it would lead to the same error as the Stock Unit DA. Also, we need to keep the dependencies as small as possible.
            if (!forPKVendor)
            {
                // NOTE: For SOD scenarios, we need to check if DispatchConnectionString is set and ResourceSchedulingConnectionString is not.
                var resourceSchedulingConfig = AppConfig?.ResourceSchedulingConfiguration != null 
                    ? new ResourceSchedulingConfiguration(AppConfig.ResourceSchedulingConfiguration, ConnectionString) 
                    : new ResourceSchedulingConfiguration(ConnectionString);
                m_oResourceSchedulingDataAccess = new ResourceSchedulingDataAccess.ResourceSchedulingDataAccess(resourceSchedulingConfig);

            }

            // This may be null when no configuration was given.
            m_oArchiveConfiguration = appConfig?.ArchiveConfiguraton;

            // Initialize the Stock Unit DA to get around an exception when trying to create it in the Stock Unit vendor.
            // (it will not find the resource DLL when run from RemoteDataAccessPush).
            m_oSKUDataAccess.Initialize(ConnectionString);

            // Initialize the Unit configuration dataaccess now.
            if (unitConfigurationBlobStorageConfiguration == null)
            {
                // No blob storage configuration meaning that the storage type is SQL,
                // in this case retrieve the sql connection string and initialize the 
                // data access accordingly.
                m_oUnitConfigurationDataAccess = new FENMERO.UnitConfigurationDataAccess.DataAccess(
                        new FENMERO.UnitConfigurationDataAccess.Configuration(
                            new FENMERO.UnitConfigurationDataAccess.Configuration.SqlConfiguration(ConnectionString)), 
                        UnitConfigurationLogging);
            }
            else
            {
                // The blob settings are copied field by field into the unit configuration
                // library's own configuration type. The storage type is converted because that
                // library defines its own enumeration for it.
                m_oUnitConfigurationDataAccess = new FENMERO.UnitConfigurationDataAccess.DataAccess(
                        new FENMERO.UnitConfigurationDataAccess.Configuration(
                            new FENMERO.UnitConfigurationDataAccess.Configuration.SqlConfiguration(ConnectionString),
                            new FENMERO.UnitConfigurationDataAccess.Configuration.BlobConfiguration(unitConfigurationBlobStorageConfiguration.StorageType.Convert(),
                                unitConfigurationBlobStorageConfiguration.StorageLocation, unitConfigurationBlobStorageConfiguration.Token, 
                                unitConfigurationBlobStorageConfiguration.UnitConfigurationKey)), 
                        UnitConfigurationLogging);
            }
			
			// This runs last so that SwitchToLatestDBSchemaVersion and ConnectionString are
			// already set when the history service reads its configuration.
			var historyServiceConfig = new ZALDETIA.History.HistoryServiceConfiguration(AppConfig, ConnectionString);
            _historyService = new ZALDETIA.History.HistoryService(historyServiceConfig);
        } // Initialize

        /// <summary>
        /// Dispose of resources used for this database instance.
        /// </summary>
        public override void Dispose()
        {
            // The stock unit data access object is created in the constructor, so it exists even
            // when Initialize was never called. The null check only guards against it having been
            // cleared.
            if (m_oSKUDataAccess != null)
            {
                m_oSKUDataAccess.Dispose();
            }
            // Client data access objects created for the PK vendor are disposed here and the
            // dictionary is dropped. A second call to Dispose then finds null and skips this
            // block.
            if (m_oPKVendorClientDAs != null)
            {
                foreach (RemoteDataAccessSQL oClientDA in m_oPKVendorClientDAs.Values)
                {
                    oClientDA.Dispose();
                }
                m_oPKVendorClientDAs = null;
            }
        } // Dispose

        /// <summary>
        /// Allows external caller to clear the cache.
        /// </summary>
        public override void ClearCache()
        {
            // Clear cache on all Client DA objects if there are any
            if (m_oPKVendorClientDAs != null)
            {
                // The clear is passed on to each client data access object. When there are none,
                // this instance has nothing else to clear.
                foreach (RemoteDataAccessSQL oClientDA in m_oPKVendorClientDAs.Values)
                {
                    oClientDA.ClearCache();
                }
            }
        } // ClearCache

        public override void ClearPKCache()
        {
            // Clear Post Kit cache on all Client DA objects if there are any
            if (m_oPKVendorClientDAs != null)
            {
                // This works like ClearCache, but only the Post Kit cache of each client data
                // access object is cleared.
                foreach (RemoteDataAccessSQL oClientDA in m_oPKVendorClientDAs.Values)
                {
                    oClientDA.ClearPKCache();
                }
            }
        } // ClearPKCache

        #endregion
    } // RemoteDataAccessSQL
} // ZALDETIA.RemoteDataAccessSQL
