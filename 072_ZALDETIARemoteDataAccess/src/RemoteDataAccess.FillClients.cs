/*
 * Fetches client records and per-configurator preference data from the secure web service and
 * turns the replies into in-memory objects. FillClients gets the service proxy and chooses between
 * the non-versioned and the versioned client call by the reported service version. If the session
 * is rejected, it logs in again and retries the versioned call once. It then passes the payload
 * through DecompressData and walks the XML, building one Clients object per child element, with
 * its addresses, shipping methods and ID lists, and appends each to the caller's list.
 * FillPreferencesGlobalChanges follows the same get-proxy-then-check-version pattern and builds
 * one PreferencesGlobalChanges entry per configurator that has data. Both return the service's
 * ReturnCodes unchanged, so callers test for Success.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.IO.Compression;
using System.Globalization;
using System.Resources;
using System.Xml;
using System.Web.Services.Protocols;
using ZALDETIA.IDataAccess;
using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Security;
using ZALDETIA.ApplicationConfiguration;

namespace ZALDETIA.RemoteDataAccess
{
    public partial class RemoteDataAccess : IRemoteDataAccess, IPKTestDataAccess, IResourceSchedulingDataAccess
    {
        #region private methods

        /// <summary>
        /// Appends to oA and never clears it. UserID and Password are sent only on the
        /// non-versioned call; the versioned call sends ClientID and the vendor ID packed into a
        /// serialized input object. A null vendor becomes vendor ID 0. Any parse failure in the XML
        /// throws out of this method, so clients already appended stay in oA and the rest are lost.
        /// </summary>
        private ReturnCodes FillClients(ClientsList oA, Guid UserID, string Password, Guid ClientID, PKVendor vendor)
        {
            // A fresh Clients and ClientAddress object is created on every pass, so reusing these
            // variables never overwrites entries already added to a list.
            Clients vi;
            ClientAddress ca;
            XmlNode node;
            XmlNode node2;//used to looknested nodes

            // Stays empty unless one of the branches below fills it, and it is only read after a
            // Success result.
            string serializedClients = "";
            ReturnCodes result;
            sParadigmPlus.SecureServices sps;
            Nullable<int> webServiceVersion;

            // Everything below runs only when GetSecureServices returns true. Otherwise the result
            // it set is returned as is and oA is left untouched.
            if (GetSecureServices(out sps, out webServiceVersion, out result))
            {
                int vendorID = vendor == null ? 0 : vendor.ID;

                // webServiceVersion is nullable, and a lifted comparison with null is false, so an
                // unknown version takes the versioned branch. Only a reported version of 7 or
                // lower uses GetClientsForUser2. For example, 5 takes the first branch, while 8 or
                // null take GetClientsForUserVersioned.
                if (webServiceVersion < 8)
                {
                    //Gets the (customers + sales reps) for the logged-in sales rep
                    result = sps.GetClientsForUser2(UserID, Password, ref serializedClients, ClientID, vendorID);
                }
                else
                {
                    // The same inputParams object is serialized again for the retry below, so both
                    // attempts send identical parameters.
                    GetClientsForUserInputParams inputParams = new GetClientsForUserInputParams(ClientID, vendorID);
                    string outputParams = "";
                    result = sps.GetClientsForUserVersioned(inputParams.GetSerialization(), out outputParams);

                    // A rejected session gets exactly one recovery. LoginUser is called with no
                    // credentials from this method, and only if it succeeds is the request
                    // repeated. A second InvalidSessionID or a failed login falls through as the
                    // returned result.
                    if (result == ReturnCodes.InvalidSessionID)
                    {
                        result = this.LoginUser();
                        if (result == ReturnCodes.Success)
                        {
                            result = sps.GetClientsForUserVersioned(inputParams.GetSerialization(), out outputParams);
                        }
                    }

                    if (result == ReturnCodes.Success)
                    {
                        // The versioned reply wraps the client XML in a further serialization.
                        // GetClientsForUserOutput unwraps it, so both branches leave the same kind
                        // of payload in serializedClients.
                        serializedClients = new GetClientsForUserOutput(outputParams).ClientsXML;
                    }
                }

                if (result == ReturnCodes.Success)
                {
                    // Both branches hand over data in the same packed form, so DecompressData runs
                    // once here before parsing. LoadXml throws on malformed text, and that
                    // exception is not caught in this method.
                    serializedClients = DecompressData(serializedClients);

                    XmlDocument xmlDoc = new XmlDocument();
                    xmlDoc.LoadXml(serializedClients);
                    node = xmlDoc.DocumentElement;

                    // Decimal and date fields parsed with loc default to the invariant culture, so
                    // "1234.5" reads as 1234.5 unless the server supplies a culture below.
                    IFormatProvider loc = CultureInfo.InvariantCulture;
                    XmlNode oContextNode = node.FirstChild;
                    // Only the first child of the document element is searched for a CultureInfo
                    // attribute, and if it appears more than once, the last one wins. Any
                    // exception is swallowed and loc keeps its previous value. That covers a
                    // document element with no children, a first child that has no attribute
                    // collection, or an unknown culture name.
                    try
                    {
                        for (int i=0; i<oContextNode.Attributes.Count; i++)
                        {
                            if (oContextNode.Attributes[i].Name == "CultureInfo")
                            {
                                // Passing true lets the user's overridden settings apply when the
                                // named culture is the current user culture.
                                loc = new System.Globalization.CultureInfo(oContextNode.Attributes[i].Value, true);
                            }
                        }
                    }
                    catch {}

                    // Each child of the document element is treated as one client record. Its
                    // fields are found by child element name, so their order does not matter, but
                    // XPath names are case-sensitive: billcountry and BillCounty must match the
                    // server's exact spelling.
                    foreach (XmlNode newNode in node)
                    {
                        vi = new Clients();

                        // These bill-to fields have no presence check. If the element is missing,
                        // InnerText on null throws NullReferenceException, and parsing stops for
                        // this and every later client.
                        node2 = newNode.SelectSingleNode("billaddress1");
                        vi.BillAddress1 = node2.InnerText;
                        node2 = newNode.SelectSingleNode("billaddress2");
                        vi.BillAddress2 = node2.InnerText;
                        node2 = newNode.SelectSingleNode("billaddress3");
                        vi.BillAddress3 = node2.InnerText;
                        node2 = newNode.SelectSingleNode("billcity");
                        vi.BillCity = node2.InnerText;
                        node2 = newNode.SelectSingleNode("billfax");
                        vi.BillFax = node2.InnerText;
                        node2 = newNode.SelectSingleNode("billname");
                        vi.BillName = node2.InnerText;
                        // billto and billmobilephone are optional and become empty strings when
                        // absent. BillCounty below simply keeps its existing value instead.
                        node2 = newNode.SelectSingleNode("billto");
                        if (null != node2)
                        {
                            vi.BillTo = node2.InnerText;
                        }
                        else
                        {
                            vi.BillTo = "";
                        }
                        node2 = newNode.SelectSingleNode("billphone");
                        vi.BillPhone = node2.InnerText;

                        node2 = newNode.SelectSingleNode("billmobilephone");
                        if (null != node2)
                        {
                            vi.BillMobilePhone = node2.InnerText;
                        }
                        else
                        {
                            vi.BillMobilePhone = string.Empty;
                        }

                        node2 = newNode.SelectSingleNode("billstate");
                        vi.BillState = node2.InnerText;
                        node2 = newNode.SelectSingleNode("billzip");
                        vi.BillZip = node2.InnerText;

                        //New field V5.1.5 ClientWarranties
                        node2 = newNode.SelectSingleNode("BillCounty");
                        if (null != node2)
                        {
                            vi.BillCounty = node2.InnerText;
                        }

                        //New field TaxExempt V6.0.0
                        node2 = newNode.SelectSingleNode("TaxExempt");
                        // TaxExempt arrives as an integer, not a word. Int32.Parse then
                        // Convert.ToBoolean maps "0" to false and any other integer, such as "1"
                        // or "2", to true, while text like "true" throws FormatException.
                        if (null != node2)
                        {
                            if (node2.InnerText.Length > 0)
                                vi.TaxExempt = Convert.ToBoolean(Int32.Parse(node2.InnerText));
                        }

                        //New field DefaultSalesRep V6.0.0
                        node2 = newNode.SelectSingleNode("DefaultSalesRep");
                        if (null != node2)
                        {
                            // An empty DefaultSalesRep leaves the property unchanged. Non-empty
                            // text that is not a valid GUID throws FormatException from the Guid
                            // constructor.
                            if (node2.InnerText.Length > 0)
                                vi.DefaultSalesRep = new Guid(node2.InnerText);
                        }

                        //New field FulfillmentType V5.2.8
                        node2 = newNode.SelectSingleNode("FulfillmentType");
                        if (null != node2)
                        {
                            if (node2.InnerText.Length > 0)
                                vi.FulfillmentType = Int32.Parse(node2.InnerText);
                        }

                        // clientid, clientname and integrationid are required, and clientid must
                        // parse as a GUID or the constructor throws.
                        node2 = newNode.SelectSingleNode("clientid");
                        vi.ClientID = new Guid(node2.InnerText);
                        node2 = newNode.SelectSingleNode("clientname");
                        vi.ClientName = node2.InnerText;
                        node2 = newNode.SelectSingleNode("integrationid");
                        vi.IntegrationID = node2.InnerText;
                        node2 = newNode.SelectSingleNode("integrationid2");
                        if (null != node2)
                        {
                            vi.IntegrationID2 = node2.InnerText;
                        }
                        node2 = newNode.SelectSingleNode("integrationid3");
                        if (null != node2)
                        {
                            vi.IntegrationID3 = node2.InnerText;
                        }

                        #region Order Integration Components: V5.1.0, New Order Updates

                        // The three order-integration strings are copied as received when present
                        // and left unset when absent.
                        node2 = newNode.SelectSingleNode("OrderIntegrationAssembly");
                        if (null != node2)
                        {
                            vi.OrderIntegrationAssembly = node2.InnerText;
                        }

                        node2 = newNode.SelectSingleNode("OrderIntegrationClass");
                        if (null != node2)
                        {
                            vi.OrderIntegrationClass = node2.InnerText;
                        }

                        node2 = newNode.SelectSingleNode("OrderIntegrationCaption");
                        if (null != node2)
                        {
                            vi.OrderIntegrationCaption = node2.InnerText;
                        }

                        #endregion  //Order Integration Components

                        // extradata is required. comment is optional and becomes an empty string
                        // when missing.
                        node2 = newNode.SelectSingleNode("extradata");
                        vi.ExtraData = node2.InnerText;
                        node2 = newNode.SelectSingleNode("comment");
                        if (null != node2)
                        {
                            vi.Comment = node2.InnerText;
                        }
                        else
                        {
                            vi.Comment = "";
                        }
                        // The four markup limits are kept as strings. Their elements must exist,
                        // since only emptiness is checked, and an empty element leaves the
                        // property at its prior value rather than storing an empty string.
                        node2 = newNode.SelectSingleNode("minmarkuppct");
                        if (node2.InnerText.Length > 0)
                        {
                            vi.MinMarkupPct = node2.InnerText;
                        }
                        node2 = newNode.SelectSingleNode("maxmarkuppct");
                        if (node2.InnerText.Length > 0)
                        {
                            vi.MaxMarkupPct = node2.InnerText;
                        }
                        node2 = newNode.SelectSingleNode("minmarkupamt");
                        if (node2.InnerText.Length > 0)
                        {
                            vi.MinMarkupAmt = node2.InnerText;
                        }
                        node2 = newNode.SelectSingleNode("maxmarkupamt");
                        if (node2.InnerText.Length > 0)
                        {
                            vi.MaxMarkupAmt = node2.InnerText;
                        }

                        // tax1, tax2 and taxid use the guarded pattern followed by most later
                        // fields: a missing element and an empty one both leave the property
                        // unchanged.
                        node2 = newNode.SelectSingleNode("tax1");
                        if (null != node2)
                        {
                            if (node2.InnerText.Length > 0)
                                vi.Tax1 = node2.InnerText;
                        }

                        node2 = newNode.SelectSingleNode("tax2");
                        if (null != node2)
                        {
                            if (node2.InnerText.Length > 0)
                                vi.Tax2 = node2.InnerText;
                        }

                        //new field added for tax-code for a client.
                        node2 = newNode.SelectSingleNode("taxid");
                        if (null != node2)
                        {
                            if (node2.InnerText.Length > 0)
                                vi.TaxID = node2.InnerText;
                        }

                        // Like the markup elements, clientsecurityxml must be present but may be
                        // empty, and its text is stored as received.
                        node2 = newNode.SelectSingleNode("clientsecurityxml");
                        if (node2.InnerText.Length > 0)
                        {
                            vi.SecurityXML = node2.InnerText;
                        }
                        node2 = newNode.SelectSingleNode("clientterms");

                        if (null != node2)
                        {
                            if (node2.InnerText.Length > 0)
                                vi.ClientTerms = node2.InnerText;
                        }

                        // credithold and hascreditlimit go through Convert.ToBoolean on the text,
                        // which accepts only "True" or "False" in any letter case. A numeric "1"
                        // throws FormatException, unlike TaxExempt above.
                        node2 = newNode.SelectSingleNode("credithold");
                        if (null != node2)
                        {
                            if (node2.InnerText.Length > 0)
                                vi.CreditHold = Convert.ToBoolean(node2.InnerText);
                        }
                        node2 = newNode.SelectSingleNode("creditlimit");
                        if (null != node2)
                        {
                            if (node2.InnerText.Length > 0)
                            {
                                // Parsed with loc. If the CultureInfo attribute named a culture
                                // that uses a comma as decimal separator, "1500,75" yields
                                // 1500.75. Under the invariant default the comma counts as a group
                                // separator, and the same text reads as 150075.
                                vi.CreditLimit = Convert.ToDouble(node2.InnerText, loc);
                            }
                        }
                        node2 = newNode.SelectSingleNode("hascreditlimit");
                        if (null != node2)
                        {
                            if (node2.InnerText.Length > 0)
                                vi.HasCreditLimit = Convert.ToBoolean(node2.InnerText);
                        }
                        // productionpriority, status and needsattention are parsed as integers
                        // without loc. status is cast straight to StatusTypes, and such a cast
                        // does not check that the number is a defined member.
                        node2 = newNode.SelectSingleNode("productionpriority");
                        if (null != node2)
                        {
                            if (node2.InnerText.Length > 0)
                                vi.ProductionPriority = Convert.ToInt32(node2.InnerText);
                        }
                        node2 = newNode.SelectSingleNode("billcountry");
                        if (null != node2)
                        {
                            if (node2.InnerText.Length > 0)
                                vi.BillCountry = node2.InnerText;
                        }
                        node2 = newNode.SelectSingleNode("contactname");
                        if (null != node2)
                        {
                            if (node2.InnerText.Length > 0)
                                vi.ContactName = node2.InnerText;
                        }
                        node2 = newNode.SelectSingleNode("status");
                        if (null != node2)
                        {
                            if (node2.InnerText.Length > 0)
                                vi.Status = (StatusTypes)Convert.ToInt32(node2.InnerText);
                        }
                        // A non-empty defaultshipaddressid must be a valid GUID or the constructor
                        // throws. routecode, dropnumber and shipzone below are strings kept only
                        // when non-empty.
                        node2 = newNode.SelectSingleNode("defaultshipaddressid");
                        if (null != node2)
                        {
                            if (node2.InnerText.Length > 0)
                                vi.DefaultShipAddressID = new Guid(node2.InnerText);
                        }
                        node2 = newNode.SelectSingleNode("routecode");
                        if (null != node2)
                        {
                            if (node2.InnerText.Length > 0)
                                vi.RouteCode = node2.InnerText;
                        }
                        node2 = newNode.SelectSingleNode("dropnumber");
                        if (null != node2)
                        {
                            if (node2.InnerText.Length > 0)
                                vi.DropNumber = node2.InnerText;
                        }
                        node2 = newNode.SelectSingleNode("shipzone");
                        if (null != node2)
                        {
                            if (node2.InnerText.Length > 0)
                                vi.ShipZone = node2.InnerText;
                        }

                        node2 = newNode.SelectSingleNode("needsattention");
                        if (null != node2)
                        {
                            if (node2.InnerText.Length > 0)
                                vi.NeedsAttention = int.Parse(node2.InnerText);
                        }

                        // orderacktype is cast without a range check, so an unknown number is
                        // stored as an undefined OrderAckTypes value.
                        node2 = newNode.SelectSingleNode("orderacktype");
                        if (null != node2)
                        {
                            if (node2.InnerText.Length > 0)
                            {
                                vi.OrderAckType = (OrderAckTypes)int.Parse(node2.InnerText);
                            }
                        }

                        // Currencycode accepts two forms. A number is cast directly to
                        // CurrencyCodeTypes. When int.Parse throws, the text is matched against
                        // the two literal codes. Any other text, for example "EUR", is caught and
                        // leaves CurrencyCode unchanged.
                        node2 = newNode.SelectSingleNode("Currencycode");
                        if (null != node2)
                        {
                            if (node2.InnerText.Length > 0)
                            {
                                try
                                {
                                    vi.CurrencyCode = (CurrencyCodeTypes)int.Parse(node2.InnerText);
                                }
                                catch
                                {
                                    switch (node2.InnerText)
                                    {
                                        case "US":
                                            vi.CurrencyCode = CurrencyCodeTypes.USD;
                                            break;
                                        case "CDN":
                                            vi.CurrencyCode = CurrencyCodeTypes.Canada;
                                            break;
                                    }
                                }
                            }
                        }

                        node2 = newNode.SelectSingleNode("email");
                        if (null != node2)
                        {
                            if (node2.InnerText.Length > 0)
                                vi.Email = node2.InnerText;
                        }

                        // markuptype, when non-empty, must be an integer or int.Parse throws
                        // FormatException.
                        node2 = newNode.SelectSingleNode("markuptype");
                        if (null != node2)
                        {
                            if (node2.InnerText.Length > 0)
                                vi.markupType = int.Parse(node2.InnerText);
                        }

                        // Elements are numbered from 1 while the ExtraFields array is zero-based,
                        // so ExtraField1 fills index 0 and ExtraFieldN fills index N-1, up to
                        // NumberOfExtraFields. Missing elements leave their slots unchanged, and
                        // elements numbered beyond that constant are never read.
                        for (int i = 1; i <= ZALDETIA.CommonLibrary.Clients.NumberOfExtraFields; i++)
                        {
                            node2 = newNode.SelectSingleNode("ExtraField" + i.ToString());
                            if (node2 != null)
                                vi.ExtraFields[i - 1] = node2.InnerText;
                        }

                        // ExtraFieldLarge and the four terms and warranty texts below are copied
                        // whenever their elements exist, even when empty, unlike the
                        // length-guarded fields above.
                        node2 = newNode.SelectSingleNode("ExtraFieldLarge");
                        if (null != node2)
                            vi.ExtraFieldLarge = node2.InnerText;

                        // ClientTaxCodeID is skipped when empty but must otherwise be an integer.
                        node2 = newNode.SelectSingleNode("ClientTaxCodeID");
                        if (node2 != null)
                        {
                            if (node2.InnerText.Length > 0)
                                vi.ClientTaxCodeID = int.Parse(node2.InnerText);
                        }

                        node2 = newNode.SelectSingleNode("ProposalTermsConditions");
                        if (null != node2)
                            vi.ProposalTermsConditions = node2.InnerText;

                        node2 = newNode.SelectSingleNode("ContractTermsConditions");
                        if (null != node2)
                            vi.ContractTermsConditions = node2.InnerText;

                        node2 = newNode.SelectSingleNode("ManufacturerWarranty");
                        if (null != node2)
                            vi.ManufacturerWarranty = node2.InnerText;

                        node2 = newNode.SelectSingleNode("ClientWarranty");
                        if (null != node2)
                            vi.ClientWarranty = node2.InnerText;

                        // Freight, Installation and CustomUpcharge have no empty-text guard, so a
                        // present but empty element throws FormatException. Freight and
                        // CustomUpcharge use loc for their decimal separator.
                        node2 = newNode.SelectSingleNode("Freight");
                        if (null != node2)
                            vi.Freight = Convert.ToDouble(node2.InnerText, loc);

                        // Installation is read as a byte and then turned into a bool: "0" gives
                        // false, "1" through "255" give true, and "256" throws OverflowException.
                        node2 = newNode.SelectSingleNode("Installation");
                        if (null != node2)
                            vi.Installation = Convert.ToBoolean(Convert.ToByte(node2.InnerText));

                        node2 = newNode.SelectSingleNode("CustomUpcharge");
                        if (null != node2)
                            vi.CustomUpcharge = Convert.ToSingle(node2.InnerText, loc);

                        // This date is parsed with the current culture rather than loc. The
                        // year-first pattern is tried before the day-first one, and since the
                        // four-digit year sits at opposite ends in the two patterns, one string
                        // cannot match both. If neither fits, the property keeps its value and no
                        // exception is raised.
                        node2 = newNode.SelectSingleNode("FENMEROExternalClientSearchUpdate");
                        if (null != node2)
                        {
                            //Based on the culture, try one format and if it fails, change the format.
                            if (node2.InnerText != "")
                            {
                                DateTime value;
                                String inpDate = node2.InnerText;
                                CultureInfo cultInfo = CultureInfo.CurrentCulture;
                                //Try with "yyyy-MM-dd HH:mm:ss"
                                if (DateTime.TryParseExact(inpDate, "yyyy-MM-dd HH:mm:ss", cultInfo, DateTimeStyles.None, out value))
                                {
                                    vi.FENMEROExternalClientSearchUpdate = value;
                                }
                                else //Try with "dd-MM-yyyy HH:mm:ss"
                                {
                                    if (DateTime.TryParseExact(inpDate, "dd-MM-yyyy HH:mm:ss", cultInfo, DateTimeStyles.None, out value))
                                    {
                                        vi.FENMEROExternalClientSearchUpdate = value;
                                    }
                                }
                            }
                        }

                        // Enum.Parse accepts either a member name or a numeric string. An empty or
                        // unknown name throws ArgumentException.
                        if ((node2 = newNode.SelectSingleNode("DealerClientType")) != null)
                            vi.DealerClientType = (DealerClientType)Enum.Parse(typeof(DealerClientType), node2.InnerText);

                        // CreditCardType has no empty-text guard, and Convert.ToInt32 of an empty
                        // string throws FormatException.
                        if ((node2 = newNode.SelectSingleNode("CreditCardType")) != null)
                            vi.CreditCardType = (CreditCardTypes)Convert.ToInt32(node2.InnerText);

                        // The card number and the verification number are passed through
                        // EncryptionTripleDES.DeCrypt with this instance's m_EncryptionKey and
                        // m_EncryptionIV. An empty element stores an empty string without calling
                        // DeCrypt. The expiration date in between is stored as received.
                        if ((node2 = newNode.SelectSingleNode("CreditCardNumber")) != null)
                        {
                            if (node2.InnerText.Length > 0)
                                vi.CreditCardNumber = EncryptionTripleDES.DeCrypt(node2.InnerText, m_EncryptionKey, m_EncryptionIV);
                            else
                                vi.CreditCardNumber = "";
                        }

                        if ((node2 = newNode.SelectSingleNode("CreditCardExpirationDate")) != null)
                            vi.CreditCardExpirationDate = node2.InnerText;

                        if ((node2 = newNode.SelectSingleNode("CreditCardVerificationNumber")) != null)
                        {
                            if (node2.InnerText.Length > 0)
                                vi.CreditCardVerificationNumber = EncryptionTripleDES.DeCrypt(node2.InnerText, m_EncryptionKey, m_EncryptionIV);
                            else
                                vi.CreditCardVerificationNumber = "";
                        }

                        //For using customer's price sheets and price codes 
                        if ((node2 = newNode.SelectSingleNode("UseCustomerListPriceCodes")) != null)
                            vi.UseCustomerListPriceCodes = Convert.ToBoolean(node2.InnerText);

                        // LastPricingUpdate must match "yyyy-MM-dd HH:mm:ss" exactly under loc.
                        // Any other shape, including an empty element, throws FormatException,
                        // unlike the tolerant TryParseExact used for the previous date.
                        if ((node2 = newNode.SelectSingleNode("LastPricingUpdate")) != null)
                            vi.LastPricingUpdate = DateTime.ParseExact(node2.InnerText, "yyyy-MM-dd HH:mm:ss", loc);

                        // clientaddresses is required. If it is missing, SelectSingleNode returns
                        // null and the foreach throws NullReferenceException. Each child element
                        // becomes one ClientAddress, appended to vi.ClientAddr in document order.
                        foreach (XmlNode newNode2 in newNode.SelectSingleNode("clientaddresses"))
                        {
                            ca = new ClientAddress();

                            // As for the client, the address lines, city, fax, name, phone, state,
                            // zip, clientid, integrationid, id and extradata are read with no
                            // presence check, so each address element must contain them.
                            node2 = newNode2.SelectSingleNode("address1");
                            ca.Address1 = node2.InnerText;
                            node2 = newNode2.SelectSingleNode("address2");
                            ca.Address2 = node2.InnerText;
                            node2 = newNode2.SelectSingleNode("address3");
                            ca.Address3 = node2.InnerText;
                            node2 = newNode2.SelectSingleNode("city");
                            ca.City = node2.InnerText;
                            node2 = newNode2.SelectSingleNode("County");
                            if (null != node2)
                            {
                                ca.County = node2.InnerText;
                            }
                            node2 = newNode2.SelectSingleNode("fax");
                            ca.Fax = node2.InnerText;
                            node2 = newNode2.SelectSingleNode("name");
                            ca.Name = node2.InnerText;
                            node2 = newNode2.SelectSingleNode("phone");
                            ca.Phone = node2.InnerText;

                            node2 = newNode2.SelectSingleNode("mobilephone");
                            if (null != node2)
                            {
                                ca.MobilePhone = node2.InnerText;
                            }
                            else
                            {
                                ca.MobilePhone = string.Empty;
                            }

                            node2 = newNode2.SelectSingleNode("state");
                            ca.State = node2.InnerText;
                            node2 = newNode2.SelectSingleNode("zip");
                            ca.Zip = node2.InnerText;
                            // clientid must parse as a GUID. ClientName comes from the same name
                            // element already stored in Name.
                            node2 = newNode2.SelectSingleNode("clientid");
                            ca.ClientID = new Guid(node2.InnerText);
                            node2 = newNode2.SelectSingleNode("name");
                            ca.ClientName = node2.InnerText;

                            //extra fields
                            node2 = newNode2.SelectSingleNode("ExtraField1");
                            if (null != node2)
                                ca.ExtraField1 = node2.InnerText;
                            node2 = newNode2.SelectSingleNode("ExtraField2");
                            if (null != node2)
                                ca.ExtraField2 = node2.InnerText;
                            node2 = newNode2.SelectSingleNode("ExtraField3");
                            if (null != node2)
                                ca.ExtraField3 = node2.InnerText;
                            node2 = newNode2.SelectSingleNode("ExtraField4");
                            if (null != node2)
                                ca.ExtraField4 = node2.InnerText;
                            node2 = newNode2.SelectSingleNode("ExtraField5");
                            if (null != node2)
                                ca.ExtraField5 = node2.InnerText;

                            node2 = newNode2.SelectSingleNode("ClientTaxCodeID");
                            if (node2 != null)
                            {
                                if (node2.InnerText.Length > 0)
                                    ca.ClientTaxCodeID = int.Parse(node2.InnerText);
                            }

                            node2 = newNode2.SelectSingleNode("integrationid");
                            ca.IntegrationID = node2.InnerText;
                            node2 = newNode2.SelectSingleNode("comment");
                            if (null != node2)
                            {
                                ca.Comment = node2.InnerText;
                            }
                            else
                            {
                                ca.Comment = "";
                            }
                            // Like comment, shipzone becomes an empty string when missing, so
                            // neither property is left unset on an address.
                            node2 = newNode2.SelectSingleNode("shipzone");
                            if (null != node2)
                            {
                                ca.ShipZone = node2.InnerText;
                            }
                            else
                            {
                                ca.ShipZone = "";
                            }

                            node2 = newNode2.SelectSingleNode("tax1");
                            if (null != node2)
                            {
                                if (node2.InnerText.Length > 0)
                                    ca.Tax1 = node2.InnerText;
                            }

                            node2 = newNode2.SelectSingleNode("tax2");
                            if (null != node2)
                            {
                                if (node2.InnerText.Length > 0)
                                    ca.Tax2 = node2.InnerText;
                            }

                            //new field added for tax-code for a client.
                            node2 = newNode.SelectSingleNode("taxid");
                            if (null != node2)
                            {
                                if (node2.InnerText.Length > 0)
                                    vi.TaxID = node2.InnerText;
                            }

                            // id is the address's own identifier and must be a valid GUID.
                            node2 = newNode2.SelectSingleNode("id");
                            ca.ID = new Guid(node2.InnerText);
                            node2 = newNode2.SelectSingleNode("extradata");
                            ca.ExtraData = node2.InnerText;
                            // An empty shipleadtime stores 0 explicitly, while a missing one
                            // leaves ShipLeadTime at the ClientAddress default.
                            node2 = newNode2.SelectSingleNode("shipleadtime");
                            if (null != node2)
                            {
                                if (node2.InnerText.Length > 0)
                                    ca.ShipLeadTime = int.Parse(node2.InnerText);
                                else
                                    ca.ShipLeadTime = 0;
                            }
                            node2 = newNode2.SelectSingleNode("country");
                            if (null != node2)
                            {
                                if (node2.InnerText.Length > 0)
                                    ca.Country = node2.InnerText;
                            }
                            node2 = newNode2.SelectSingleNode("contactname");
                            if (null != node2)
                            {
                                if (node2.InnerText.Length > 0)
                                    ca.ContactName = node2.InnerText;
                            }
                            node2 = newNode2.SelectSingleNode("contactname");
                            if (null != node2)
                            {
                                if (node2.InnerText.Length > 0)
                                    ca.ContactName = node2.InnerText;
                            }
                            node2 = newNode2.SelectSingleNode("routecode");
                            if (null != node2)
                            {
                                if (node2.InnerText.Length > 0)
                                    ca.RouteCode = node2.InnerText;
                            }
                            node2 = newNode2.SelectSingleNode("dropnumber");
                            if (null != node2)
                            {
                                if (node2.InnerText.Length > 0)
                                    ca.DropNumber = node2.InnerText;
                            }
                            // The address status and the per-weekday shipping values are stored as
                            // plain integers, with no enum cast as on the client's status. The
                            // element names must match exactly, including shipwenesday.
                            node2 = newNode2.SelectSingleNode("status");
                            if (null != node2)
                            {
                                if (node2.InnerText.Length > 0)
                                    ca.Status = int.Parse(node2.InnerText);
                            }
                            node2 = newNode2.SelectSingleNode("shipmonday");
                            if (null != node2)
                            {
                                if (node2.InnerText.Length > 0)
                                    ca.ShipMonday = int.Parse(node2.InnerText);
                            }
                            node2 = newNode2.SelectSingleNode("shiptuesday");
                            if (null != node2)
                            {
                                if (node2.InnerText.Length > 0)
                                    ca.ShipTuesday = int.Parse(node2.InnerText);
                            }
                            node2 = newNode2.SelectSingleNode("shipwenesday");
                            if (null != node2)
                            {
                                if (node2.InnerText.Length > 0)
                                    ca.ShipWenesday = int.Parse(node2.InnerText);
                            }
                            node2 = newNode2.SelectSingleNode("shipthursday");
                            if (null != node2)
                            {
                                if (node2.InnerText.Length > 0)
                                    ca.ShipThursday = int.Parse(node2.InnerText);
                            }
                            node2 = newNode2.SelectSingleNode("shipfriday");
                            if (null != node2)
                            {
                                if (node2.InnerText.Length > 0)
                                    ca.ShipFriday = int.Parse(node2.InnerText);
                            }
                            node2 = newNode2.SelectSingleNode("shipsaturday");
                            if (null != node2)
                            {
                                if (node2.InnerText.Length > 0)
                                    ca.ShipSaturday = int.Parse(node2.InnerText);
                            }
                            node2 = newNode2.SelectSingleNode("shipsunday");
                            if (null != node2)
                            {
                                if (node2.InnerText.Length > 0)
                                    ca.ShipSunday = int.Parse(node2.InnerText);
                            }
                            // territoryid, shippingbranchid and defaultshippingmethodid must be
                            // valid GUIDs when non-empty. The last of these is stored in
                            // ShippingMethodID.
                            node2 = newNode2.SelectSingleNode("territoryid");
                            if (null != node2)
                            {
                                if (node2.InnerText.Length > 0)
                                    ca.TerritoryID = new Guid(node2.InnerText);
                            }
                            node2 = newNode2.SelectSingleNode("shippingbranchid");
                            if (null != node2)
                            {
                                if (node2.InnerText.Length > 0)
                                    ca.ShippingBranchID = new Guid(node2.InnerText);
                            }
                            node2 = newNode2.SelectSingleNode("defaultshippingmethodid");
                            if (null != node2)
                            {
                                if (node2.InnerText.Length > 0)
                                    ca.ShippingMethodID = new Guid(node2.InnerText);
                            }

                            // PayTermsID is the only GUID here read with TryParse, so malformed
                            // text is skipped silently instead of throwing like the GUID fields
                            // above.
                            node2 = newNode2.SelectSingleNode("PayTermsID");
                            Guid PayTermsGuid;
                            if (node2 != null && node2.InnerText.Length > 0 && Guid.TryParse(node2.InnerText, out PayTermsGuid))
                            {
                                ca.PayTermsID = PayTermsGuid;
                            }

                            // Shipping methods sit two levels deep, a shippingmethods element
                            // inside the address's shippingmethods element, and are read only when
                            // both exist. Each child needs an id GUID and an integer defaultfob,
                            // since those lookups are not null-checked. Each child yields one
                            // ClientShippingMethods appended to alClientShippingMethodsList.
                            node2 = newNode2.SelectSingleNode("shippingmethods");
                            if (null != node2)
                            {
                                XmlNode shipMethodsNode = node2.SelectSingleNode("shippingmethods");
                                if (null != shipMethodsNode)
                                {
                                    foreach (XmlNode shipMethodsNode2 in shipMethodsNode.ChildNodes)
                                    {
                                        ClientShippingMethods pl = new ClientShippingMethods();
                                        pl.ShippingMethodID = new Guid(shipMethodsNode2.SelectSingleNode("id").InnerText);
                                        pl.DefaultFOB = Int32.Parse(shipMethodsNode2.SelectSingleNode("defaultfob").InnerText);
                                        ca.alClientShippingMethodsList.Add(pl);
                                    }
                                }
                            }

                            // defaultshipaddress is an integer on the address, parsed only when
                            // non-empty.
                            node2 = newNode2.SelectSingleNode("defaultshipaddress");
                            if (null != node2)
                            {
                                if (node2.InnerText.Length > 0)
                                    ca.DefaultShipAddress = int.Parse(node2.InnerText);
                            }

                            // PriceAdjustmentPct uses loc, so its decimal separator follows the
                            // culture read from the CultureInfo attribute.
                            node2 = newNode2.SelectSingleNode("PriceAdjustmentPct");
                            if (null != node2)
                            {
                                if (node2.InnerText.Length > 0)
                                    ca.PriceAdjustmentPct = Convert.ToSingle(node2.InnerText, loc);
                            }

                            // Contacts and vendor mappings are handed to their own
                            // LoadSerialization methods. Contacts receive the inner XML string
                            // into the existing object. Mappings receive the node itself, loaded
                            // into a freshly created GuidIntList.
                            node2 = newNode2.SelectSingleNode("ClientContacts");
                            if (node2 != null)
                            {
                                ca.ClientContacts.LoadSerialization(node2.InnerXml);
                            }

                            node2 = newNode2.SelectSingleNode("PKVendorMappings");
                            if (node2 != null)
                            {
                                ca.PKVendorMappings = new GuidIntList();
                                ca.PKVendorMappings.LoadSerialization(node2);
                            }

                            // TwoStep reads InnerXml, which equals InnerText for plain text
                            // content. A value other than True or False in any letter case throws
                            // FormatException.
                            node2 = newNode2.SelectSingleNode("TwoStep");
                            if (node2 != null)
                            {
                                ca.TwoStep = Convert.ToBoolean((string)node2.InnerXml);
                            }

                            // Email also comes from InnerXml, so escaped characters such as &amp;
                            // stay in their escaped form.
                            node2 = newNode2.SelectSingleNode("Email");
                            if (node2 != null)
                            {
                                ca.Email = node2.InnerXml;
                            }

                            // The address is added only after all its fields parse. An exception
                            // part-way through drops it along with its client.
                            vi.ClientAddr.Add(ca);
                        }

                        // ChildClientIDs keeps every child's GUID in order, duplicates included,
                        // and a non-GUID entry throws FormatException.
                        node2 = newNode.SelectSingleNode("ChildClientIDs");
                        if (node2 != null)
                        {
                            foreach (XmlNode temp in node2)
                            {
                                vi.ChildClientIDs.Add(new Guid(temp.InnerText));
                            }
                        }

                        node2 = newNode.SelectSingleNode("ClientGroupings");
                        if (node2 != null)
                        {
                            vi.ClientGroupings = new ClientGroupingList();
                            vi.ClientGroupings.LoadSerialization(node2);
                        }

                        // Unlike ChildClientIDs, BrandIDs and WarrantyIDs skip entries that are
                        // not integers and ignore repeats. For example, children "3", "x", "3",
                        // "7" add only 3 and 7.
                        node2 = newNode.SelectSingleNode("BrandIDs");
                        if (node2 != null)
                        {
                            foreach (XmlNode temp in node2)
                            {
                                int brandID = 0;

                                if ((int.TryParse(temp.InnerText, out brandID)) && (!vi.BrandIDs.Contains(brandID)))
                                {
                                    vi.BrandIDs.Add(brandID);
                                }
                            }
                        }

                        node2 = newNode.SelectSingleNode("WarrantyIDs");

                        if (node2 != null)
                        {
                            foreach (XmlNode temp in node2)
                            {
                                int warrantyID = 0;

                                //add to local list if doesn't already exist
                                if ((int.TryParse(temp.InnerText, out warrantyID)) && (!vi.WarrantyIDs.Contains(warrantyID)))
                                {
                                    vi.WarrantyIDs.Add(warrantyID);
                                }
                            }
                        }

                        //PO Required for a client
                        node2 = newNode.SelectSingleNode("PORequired");
                        // PORequired follows the same True/False text rule as credithold.
                        if (null != node2)
                        {
                            if (node2.InnerText.Length > 0)
                                vi.PORequired = Convert.ToBoolean(node2.InnerText);
                        }

                        // Preferences is loaded from the element's inner XML into the existing
                        // vi.Preferences object rather than a new one.
                        node2 = newNode.SelectSingleNode("Preferences");
                        if (node2 != null)
                        {
                            vi.Preferences.LoadSerialization(node2.InnerXml);
                        }

                        node2 = newNode.SelectSingleNode("QuoteClientMarkupSetupCharge");
                        if (node2 != null)
                        {
                            if (node2.InnerText.Length > 0)
                            {
                                // Parsed with loc like the other decimal fields, and only an empty
                                // element is skipped.
                                vi.QuoteClientMarkupSetupCharge = Double.Parse(node2.InnerText, loc);
                            }
                        }

                        // ReleaseScreensOption, CreditBalance and the retention fields below are
                        // parsed whenever their elements exist, with no empty-text check, so an
                        // empty element throws FormatException. ReleaseScreensOption is cast
                        // without checking that the number is a defined member.
                        node2 = newNode.SelectSingleNode("ReleaseScreensOption");
                        if (null != node2)
                        {
                            vi.ReleaseScreensOption = (ReleaseScreensOption)Convert.ToInt32(node2.InnerText);
                        }

                        //Credit Balance		
                        node2 = newNode.SelectSingleNode("CreditBalance");
                        if (node2 != null)
                        {
                            vi.CreditBalance = Convert.ToDouble(node2.InnerText, loc);
                        }

                        //Alternate ship to contact information
                        node2 = newNode.SelectSingleNode("ClientContacts");
                        // SelectSingleNode with a bare name finds only a direct child, so this
                        // reads the client's own ClientContacts element, separate from the
                        // per-address ones read in the address loop.
                        if (node2 != null)
                        {
                            vi.ClientContacts.LoadSerialization(node2.InnerXml);
                        }

                        //Production Line Item
                        node2 = newNode.SelectSingleNode("RequiresRetention");
                        if (null != node2)
                        {
                            // For boolean conversion the format provider has no effect, and the
                            // text must still be True or False.
                            vi.RequiresRetention = Convert.ToBoolean(node2.InnerText, loc);
                        }

                        node2 = newNode.SelectSingleNode("DefaultRetentionPct");
                        if (null != node2)
                        {
                            vi.DefaultRetentionPct = Convert.ToDouble(node2.InnerText, loc);
                        }

                        node2 = newNode.SelectSingleNode("DefaultHeldItemDeliveryMethod");
                        if (null != node2)
                        {
                            // The integer is cast to HeldItemDeliveryMethods without checking that
                            // it names a defined member.
                            vi.DefaultHeldItemDeliveryMethod = (HeldItemDeliveryMethods)Convert.ToInt32(node2.InnerText, loc);
                        }

                        node2 = newNode.SelectSingleNode("RetentionBillDateTimespan");
                        if (null != node2)
                        {
                            vi.RetentionBillDateTimespan = Convert.ToInt32(node2.InnerText, loc);
                        }

                        node2 = newNode.SelectSingleNode("RequireQuoteVerification");
                        if (null != node2)
                        {
                            vi.RequireQuoteVerification = Convert.ToBoolean(node2.InnerText, loc);
                        }

                        // Client-level PKVendorMappings and TwoStep mirror the per-address reads
                        // but again see only direct children of the client element.
                        node2 = newNode.SelectSingleNode("PKVendorMappings");
                        if (node2 != null)
                        {
                            vi.PKVendorMappings = new GuidIntList();
                            vi.PKVendorMappings.LoadSerialization(node2);
                        }

                        node2 = newNode.SelectSingleNode("TwoStep");
                        if (node2 != null)
                        {
                            vi.TwoStep = Convert.ToBoolean((string)node2.InnerXml);
                        }

                        // IndirectUserAssociation follows the same InnerXml and True/False rule as
                        // TwoStep.
                        node2 = newNode.SelectSingleNode("IndirectUserAssociation");
                        if (node2 != null)
                        {
                            vi.IndirectUserAssociation = Convert.ToBoolean((string)node2.InnerXml);
                        }

                        // CurrencyID is an integer separate from the enum-typed CurrencyCode
                        // above, and both may be set on one client.
                        node2 = newNode.SelectSingleNode("CurrencyID");
                        if (node2 != null)
                        {
                            if (node2.InnerText.Length > 0)
                            {
                                vi.CurrencyID = Convert.ToInt32(node2.InnerText);
                            }
                        }

                        node2 = newNode.SelectSingleNode("SalesTerritoryID");
                        if (node2 != null)
                        {
                            if (node2.InnerText.Length > 0)
                            {
                                vi.SalesTerritoryID = Convert.ToInt32(node2.InnerText);
                            }
                        }

                        // RetailExtendedWarranty is kept as text, while
                        // EligibleForExtendedWarranty needs True or False when non-empty.
                        node2 = newNode.SelectSingleNode("RetailExtendedWarranty");
                        if (node2 != null)
                        {
                            if (node2.InnerText.Length > 0)
                            {
                                vi.RetailExtendedWarranty = node2.InnerText;
                            }
                        }

                        node2 = newNode.SelectSingleNode("EligibleForExtendedWarranty");
                        if (node2 != null)
                        {
                            if (node2.InnerText.Length > 0)
                            {
                                vi.EligibleForExtendedWarranty = Convert.ToBoolean(node2.InnerText);
                            }
                        }                        

                        // The client is appended only here, after all its fields and addresses
                        // have parsed, so oA never receives a half-filled client.
                        oA.Add(vi);
                    }
                }
            }

            // Returns the proxy, service or login result. Whenever this is not Success, oA has not
            // been changed.
            return result;
        }

        /// <summary>
        /// Appends one PreferencesGlobalChanges to oA for each configurator that has at least one
        /// non-empty preference, global-change or series-change text, each with its last-updated
        /// times. The four out dictionaries are filled only by the versioned call; after the other
        /// call, or when the proxy is unavailable, they stay empty. UserID and Password are not
        /// sent by either call.
        /// </summary>
        private ReturnCodes FillPreferencesGlobalChanges(ref ArrayList oA, Guid UserID, string Password, out Dictionary<Guid, List<Int32>> prefs, out Dictionary<Guid, List<Int32>> globalChanges, out Dictionary<Guid, DateTime> prefsLastUpdated, out Dictionary<Guid, DateTime> globalChangesLastUpdated)
        {
            // All out parameters are assigned first because C# requires it on every return path,
            // including when GetSecureServices fails.
            prefs = new Dictionary<Guid, List<Int32>>();
            globalChanges = new Dictionary<Guid, List<Int32>>();
            prefsLastUpdated = new Dictionary<Guid, DateTime>();
            globalChangesLastUpdated = new Dictionary<Guid, DateTime>();

            ReturnCodes result;
            sParadigmPlus.SecureServices sps;
            Nullable<int> webServiceVersion;

            if (GetSecureServices(out sps, out webServiceVersion, out result))
            {
                Guid[] configIDs;
                string[] compPrefs;
                string[] globalChangesComp;
                string[] globalChangesSeriesComp;
                DateTime[] prefsLastUpdatedArray;
                DateTime[] globalChangesLastUpdatedArray;
                DateTime[] globalChangesSeriesLastUpdatedArray;

                // Here a null version counts as new enough: null or 3 and above use the serialized
                // versioned call, while 1 or 2 use GetPreferencesGlobalChanges2. The client fetch
                // above makes the opposite choice for null.
                if (webServiceVersion == null || webServiceVersion >= 3)
                {
                    GetPreferencesGlobalChangesTranslationsInParams inParams = new GetPreferencesGlobalChangesTranslationsInParams();
                    string outParams;
                    GetPreferencesGlobalChangesTranslationsOutParams outParamsObj = new GetPreferencesGlobalChangesTranslationsOutParams();

                    // The reply is one serialized string. LoadSerialization splits it into
                    // parallel arrays and four per-configurator dictionaries, and those
                    // dictionaries replace the empty ones created above.
                    result = sps.GetPreferencesGlobalChangesTranslations(inParams.GetSerialization(), out outParams);
                    outParamsObj.LoadSerialization(outParams);
                    configIDs = outParamsObj.Configurators;
                    compPrefs = outParamsObj.Preferences;
                    globalChangesComp = outParamsObj.GlobalChanges;
                    globalChangesSeriesComp = outParamsObj.GlobalSeriesChanges;
                    prefsLastUpdatedArray = outParamsObj.PreferencesLastUpdated;
                    globalChangesLastUpdatedArray = outParamsObj.GlobalChangesLastUpdated;
                    globalChangesSeriesLastUpdatedArray = outParamsObj.GlobalSeriesChangesLastUpdated;
                    prefs = outParamsObj.GuidToPrefLCIDs;
                    globalChanges = outParamsObj.GuidToGlobalChangesLCIDs;
                    prefsLastUpdated = outParamsObj.PreferencesLastUpdatedPerConfig;
                    globalChangesLastUpdated = outParamsObj.GlobalChangesLastUpdatedPerConfig;
                }
                else
                {
                    // This call returns the parallel arrays directly and supplies no dictionaries.
                    result = sps.GetPreferencesGlobalChanges2(out configIDs, out compPrefs, out globalChangesComp, out globalChangesSeriesComp, out prefsLastUpdatedArray, out globalChangesLastUpdatedArray, out globalChangesSeriesLastUpdatedArray);
                }

                if (result == ReturnCodes.Success)
                {

                    // All seven arrays are indexed with the same i, so entry i of each belongs to
                    // configIDs[i]. Every array must be at least as long as configIDs, or an
                    // IndexOutOfRangeException is thrown.
                    for (int i = 0; i < configIDs.Length; i++)
                    {
                        // valExists becomes true if any of the three texts is non-empty, so a
                        // configurator with all three empty or null is skipped. One with only a
                        // series change is still added, carrying the other two texts as received.
                        bool valExists = false;
                        string components = compPrefs[i];
                        if (!string.IsNullOrEmpty(components))
                        {
                            // Each text is passed to DecompressData separately. Null or empty ones
                            // are stored unchanged.
                            components = DecompressData(components);
                            valExists = true;
                        }

                        string globalChangesString = globalChangesComp[i];
                        if (!string.IsNullOrEmpty(globalChangesString))
                        {
                            globalChangesString = DecompressData(globalChangesString);
                            valExists = true;
                        }

                        string globalChangesSeriesString = globalChangesSeriesComp[i];
                        if (!string.IsNullOrEmpty(globalChangesSeriesString))
                        {
                            globalChangesSeriesString = DecompressData(globalChangesSeriesString);
                            valExists = true;
                        }

                        if (valExists)
                        {
                            PreferencesGlobalChanges newPrefsGC = new PreferencesGlobalChanges();
                            newPrefsGC.ConfiguratorID = configIDs[i];
                            newPrefsGC.Preferences = components;
                            newPrefsGC.GlobalChanges = globalChangesString;
                            newPrefsGC.GlobalChangesSeries = globalChangesSeriesString;
                            // Timestamps are copied for every added entry, even for texts that
                            // arrived empty.
                            newPrefsGC.PreferencesLastUpdated = prefsLastUpdatedArray[i];
                            newPrefsGC.GlobalChangesLastUpdated = globalChangesLastUpdatedArray[i];
                            newPrefsGC.GlobalChangesSeriesLastUpdated = globalChangesSeriesLastUpdatedArray[i];
                            // oA is appended to, not cleared, so calling this twice with the same
                            // list yields duplicate configurator entries.
                            oA.Add(newPrefsGC);
                        }
                    }
                }
            }

            // Returns the proxy or service result. Whenever it is not Success, oA gains nothing.
            return result;
        }
        #endregion
    }
}
