/*
 * Builds a serialized standard quote for dealer integration, all inside the constructor. The
 * constructor reads the request flags from the input XML's root attributes, copies client files
 * locally, signs the user in through remote data access, checks the application version and
 * permissions, loads the quote, then maps its header, payments, line item masters and nested line
 * items into a StandardQuote. Every failure jumps to the Finish label, so ReturnCode is always set
 * and StandardQuoteSerialization is assigned only when the whole path succeeds. ProcessLineItems
 * recurses through child line items and fills the shared ID list and mapping that the line item
 * options step needs afterwards.
 */
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Security;
using ZALDETIA.DealerIntegration.Framework;
using WeltaRia.LineItemOptions;
using WeltaRia.WebCommon;
using ZALDETIA.RemoteDataAccess;
using ZALDETIA.User;
using ZALDETIA.Versioning;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using System.Xml;
using FENMERO.UnitConfigurationDataAccess;
using LocalUnitConfigurationDataAccess = FENMERO.UnitConfigurationDataAccess.LocalUnitConfigurationDataAccess;
using RemoteDataAccess = ZALDETIA.RemoteDataAccess;

namespace WeltaRia.BaseCampDealerIntegration
{
    /// <summary>
    /// All work runs in the constructor, so callers read ReturnCode and StandardQuoteSerialization
    /// straight after construction.
    /// </summary>
    public class QuoteProcessor : IApplicationStandardQuoteGeneration
    {
        /// <summary>
        /// Looked up in the request's CurrentDirectory and also listed by GetFilesToCopy, so it is
        /// copied from the client folder when it exists there.
        /// </summary>
        public const string BASE_CAMP_DEALER_INTEGRATION_CONFIG_FILE_NAME = "BaseCampDealerIntegrationConfiguration.xml.enc";

        /// <summary>
        /// Set on every path at the Finish label, including early exits, so it always holds the
        /// outcome of the constructor.
        /// </summary>
        public StandardQuoteGenerationReturnCode ReturnCode { get; private set; }

        /// <summary>
        /// Left null unless every step succeeds, because only the last statement before Finish
        /// assigns it.
        /// </summary>
        public string StandardQuoteSerialization { get; private set; }

        public string Error { get; private set; }

        /// <summary>
        /// inputData must be XML whose root element carries the request flags as attributes;
        /// userName and password go into the user object before FillUserClass loads the rest of the
        /// user.
        /// </summary>
        internal QuoteProcessor(string inputData, string userName, string password)
        {
            // Starts as Success and is overwritten only by a failing step just before its jump to
            // Finish.
            StandardQuoteGenerationReturnCode returnCodeOut = StandardQuoteGenerationReturnCode.Success;
            bool includeDrawingInfo = false;
            bool includeLineItemExtraData = false;
            bool includeUnitConfiguration = false;
            bool includeLineItemOptions = false;
            bool includeLineItemExtraDataFields = false;
            Guid userId = Guid.Empty;
            Guid quoteId = Guid.Empty;
            // When true, the ownership and client permission checks apply and the dealer
            // integration flag is not updated.
            bool forOnDemand = false;
            string currentDir = string.Empty;
            // Filled by GetBaseCampDealerIntegrationStrayInfo and then used for display names, tax
            // code details and client extra fields.
            BaseCampDealerIntegrationStrayInfoOutput strayInfo = null;
            NameGUIDList clientList = null;
            // These totals are reused out parameters, overwritten for each line item master by
            // CalculateTotalPricesForLIM.
            double totalListPrice = 0;
            double totalExtendedCustomerPrice = 0;
            double totalExtendedTwoStepPrice = 0;
            double totalExtendedDealerPrice = 0;
            double totalDealerPrice = 0;
            double totalManufacturerPrice = 0;
            double totalCustomerPrice = 0;
            double totalTwoStepPrice = 0;
            bool isDirty = false;

            // LoadXml throws on malformed input, and nothing here catches it, so bad input ends
            // the constructor with an exception rather than a return code.
            XmlDocument document = new XmlDocument();
            document.LoadXml(inputData);
            // Only attributes on the root element are read; unknown names are ignored and missing
            // ones keep the defaults above.
            foreach (XmlAttribute itemAttribute in document.DocumentElement.Attributes)
            {
                string itemValue = itemAttribute.Value;
                string itemName = itemAttribute.Name;
                switch (itemName)
                {
                    case "IncludeDrawingInfo":
                        // bool.Parse accepts only "True" or "False" in any letter case and throws
                        // on any other text.
                        includeDrawingInfo = bool.Parse(itemValue);
                        break;
                    case "IncludeLineItemExtraData":
                        includeLineItemExtraData = bool.Parse(itemValue);
                        break;
                    case "IncludeUnitConfiguration":
                        includeUnitConfiguration = bool.Parse(itemValue);
                        break;
                    case "UserID":
                        // The Guid constructor throws if the text is not a valid GUID format; a
                        // missing attribute leaves Guid.Empty.
                        userId = new Guid(itemValue);
                        break;
                    case "QuoteID":
                        quoteId = new Guid(itemValue);
                        break;
                    case "ForOnDemand":
                        forOnDemand = bool.Parse(itemValue);
                        break;
                    case "CurrentDirectory":
                        currentDir = itemValue;
                        break;
                    case "IncludeLineItemOptions":
                        includeLineItemOptions = bool.Parse(itemValue);
                        break;
                    case "IncludeLineItemExtraDataFields":
                        includeLineItemExtraDataFields = bool.Parse(itemValue);
                        break;
                }
            }

            //copy nessesary files to local directory
            foreach (string fileName in GetFilesToCopy())
            {
                // Each name from GetFilesToCopy is looked for in the client directory, and names
                // that do not exist there are skipped.
                var clientFile = Path.Combine(AssemblyResolver.ClientDirectory, fileName);
                if (File.Exists(clientFile))
                {
                    // This File.Copy overload does not overwrite, so the current directory must
                    // not already contain a file with the same name or an IOException is thrown.
                    File.Copy(clientFile, Path.Combine(AssemblyResolver.CurrentDirectory, fileName));
                }
            }

            // The configuration object supplies the local database setting, application name and
            // pricing switches used further down.
            clsApplicationConfiguration appConfig = new clsApplicationConfiguration(null);
            // Sets shared static state on clsLineItemMaster before any quote is loaded, so line
            // item masters created later use this local data access.
            clsLineItemMaster.UnitConfigurationDataAccess = new LocalUnitConfigurationDataAccess(
                                                    new LocalUnitConfigurationDataAccessConfiguration(appConfig.LocalCenterPointDatabase, appConfig.EnablePOFunctionality));


            // Only ID, name and password are set here; FillUserClass must succeed before the other
            // user properties, such as Manufacturer and SecurityXML, are used.
            clsUser user = new clsUser();
            user.UserID = userId;
            user.UserName = userName;
            user.Password = password;

            RemoteDataAccess.RemoteDataAccess dataAccess = new RemoteDataAccess.RemoteDataAccess(appConfig, user);
            // Any result other than Success stops processing with FatalError.
            if (dataAccess.FillUserClass() != ReturnCodes.Success)
            {
                returnCodeOut = StandardQuoteGenerationReturnCode.FatalError;
                goto Finish;
            }

            var groups = new GroupList();
            // The groups for the user's ID are loaded next, and the merge below reads them.
            if (dataAccess.FillGroupsClass(ref groups, user.UserID, null) != ReturnCodes.Success)
            {
                returnCodeOut = StandardQuoteGenerationReturnCode.FatalError;
                goto Finish;
            }

            // Reads groups[0], so the user must belong to at least one group; the group's security
            // XML is merged with the user's own and the result replaces the user's security.
            var merger = new XMLMerger(groups[0].SecurityXML, user.SecurityXML);
            user.SecurityXML = merger.MergeXML();

            //Check the application version
            FENMEROApplicationVersions serverVersions = dataAccess.ApplicationVersions;
            // An empty server version list ends processing with UnableToFindApplicationVersion
            // before any client versions are built.
            if (serverVersions.Count == 0)
            {
                returnCodeOut = StandardQuoteGenerationReturnCode.UnableToFindApplicationVersion;
                goto Finish;
            }

            // Local versioning is initialized from the request's directory, so the two version
            // entries built below reflect the files copied there.
            ApplicationVersioning.InitializeLocalVersioning(currentDir);
            FENMEROApplicationVersions clientVersions = new FENMEROApplicationVersions();
            FENMEROApplicationVersion fenmeroApplicationVersion = new FENMEROApplicationVersion();
            // These two named entries form the client side of the comparison against the server
            // versions.
            fenmeroApplicationVersion.Name = "FENMERO_App.ver";
            fenmeroApplicationVersion.Version = ApplicationVersioning.ApplicationVersion.ToString();
            clientVersions.Add(fenmeroApplicationVersion);
            fenmeroApplicationVersion = new FENMEROApplicationVersion();
            fenmeroApplicationVersion.Name = "FENMERO_CustomApp.ver";
            fenmeroApplicationVersion.Version = ApplicationVersioning.ApplicationCustomVersion.ToString();
            clientVersions.Add(fenmeroApplicationVersion);
            bool needsToUpgradeApplication = false;
            bool needsToUpgradeData = false;
            bool isCompatible = false;

            // The three flags are outputs filled by reference; user.Manufacturer is passed in as
            // part of the check.
            FENMEROApplicationVersions.CheckApplicationVersion(serverVersions, clientVersions, user.Manufacturer, ref needsToUpgradeApplication, ref needsToUpgradeData, ref isCompatible);
            // When the compatibility flag comes back true the constructor stops here with
            // ApplicationVersionMatches, and no quote is built or serialized.
            if (isCompatible)
            {
                returnCodeOut = StandardQuoteGenerationReturnCode.ApplicationVersionMatches;
                goto Finish;
            }

            clsQuotation quote = null;
            string headerXML = null;
            // Empty comparison objects and an empty attachment hash list are passed, and failure
            // ends processing with UnableToRetrieveQuote.
            if (dataAccess.GetQuoteFromServerUpdatesOnly(quoteId, ref quote, ref headerXML, true, null, new QuoteUnitDrawingComparison().GetSerialization(), new QuoteUnitConfigurationComparison().GetSerialization(), new AttachmentHashCodeList()) != ReturnCodes.Success)
            {
                returnCodeOut = StandardQuoteGenerationReturnCode.UnableToRetrieveQuote;
                goto Finish;
            }

            // The permission checks run only for on-demand requests by a non-manufacturer on a
            // quote owned by a different user; for example, a dealer opening a colleague's quote
            // on demand must pass both checks below.
            if (forOnDemand && !user.Manufacturer && quote.PIT.gUserID != userId)
            {
                Guid clientId = quote.ClientID;
                // The user's client list is fetched so the quote's client can be looked up in it.
                if (dataAccess.GetClientsForUser(userId, false, false, out clientList) != ReturnCodes.Success)
                {
                    returnCodeOut = StandardQuoteGenerationReturnCode.UnableToGetClients;
                    goto Finish;
                }
                bool clientFound = false;
                // Linear search by ID; the loop stops at the first match.
                foreach (NameGUID client in (ArrayList)clientList)
                {
                    if (client.ID == clientId)
                    {
                        clientFound = true;
                        break;
                    }
                }

                // A quote whose client is not in the user's list is refused before the
                // ImportAllQuotes check runs.
                if (!clientFound)
                {
                    returnCodeOut = StandardQuoteGenerationReturnCode.UserDoesNotHavePermissionsToClient;
                    goto Finish;
                }

                // The quote's client must be one of the user's and the user must also hold
                // ImportAllQuotes.
                if (!user.ValidateSecurity("ImportAllQuotes"))
                {
                    returnCodeOut = StandardQuoteGenerationReturnCode.UserDoesNotHavePermissionToImportAllQuotes;
                    goto Finish;
                }
            }

            // The integration configuration is optional; when the file is absent configurationXML
            // stays null and the configuration is built from null.
            string configurationFilePath = Path.Combine(currentDir, BASE_CAMP_DEALER_INTEGRATION_CONFIG_FILE_NAME);
            string configurationXML = null;
            if (File.Exists(configurationFilePath))
            {
                // The file is decrypted with a fixed key passed to the Encryption helper,
                // producing the configuration XML text.
                configurationXML = new Encryption("YOUR_16CHAR_KEY_").Decrypt(configurationFilePath);
            }

            // The two request flags are passed in with the XML, and this object then supplies the
            // custom field lists, extra data field names and line item options settings.
            BaseCampDealerIntegrationConfiguration configuration = new BaseCampDealerIntegrationConfiguration(configurationXML, includeLineItemOptions, includeLineItemExtraDataFields);
            
            // Only the quote ID is set on the request for the supplementary names and values.
            BaseCampDealerIntegrationStrayInfoInput strayInfoInput = new BaseCampDealerIntegrationStrayInfoInput();
            strayInfoInput.QuoteID = quoteId;

            // A failure here stops processing before any output is built.
            if (dataAccess.GetBaseCampDealerIntegrationStrayInfo(strayInfoInput, out strayInfo) != ReturnCodes.Success)
            {
                returnCodeOut = StandardQuoteGenerationReturnCode.UnableToRetrieveStrayInfo;
                goto Finish;
            }

            // For scheduled runs the quote's dealer integration flag is set to 0 at this point;
            // later failures return an error code but leave this update in place.
            if (!forOnDemand)
            {
                string message = string.Empty;
                if (dataAccess.UpdateQuoteDealerIntegrationFlag(user.UserID, quoteId, 0, ref message) != ReturnCodes.Success)
                {
                    returnCodeOut = StandardQuoteGenerationReturnCode.UnableToUpdateQuoteDealerIntegrationFlag;
                    goto Finish;
                }
            }

            //create line item options datatable from configuration
            bool isLineItemOptionsEnabled = configuration.LineItemOptionsConfiguration != null;
            // The empty options table is built only when options are configured; each
            // brand-matched line item master then clones its structure.
            DataTable desiredLineItemOptionsOutput = (isLineItemOptionsEnabled) ? LineItemOptions.LineItemOptions.GetLineItemOptionsDataTableForDisconnectedContext() : null;

            ClientTaxCode clientTax = null;
            // A tax code object is created only for a positive tax code ID; otherwise null is
            // passed to the pricing setup.
            if (quote.ClientTaxCodeID > 0)
            {
                clientTax = new ClientTaxCode { ID = quote.ClientTaxCodeID, Name = strayInfo.TaxCodeName, SurTaxRate = strayInfo.TaxCodeSurtaxRate, SurTaxLimit = strayInfo.TaxCodeSurtaxLimit };
            }

            // Pricing parameters combine the quote, user, configuration, optional tax code and the
            // customer list price code switch from the stray info.
            QuotePricingParams pricingParams = clsApplicationObject.GetQuotePricingParams(quote, user, appConfig, clientTax, strayInfo.UseCustomerListPriceCodes);
            // Quote-level grand totals come from these parameters and are copied to the output
            // header below.
            QuotePricingTotals quoteTotals = Pricing.GetQuoteTotals(quote, pricingParams);

            StandardQuote outputQuote = new StandardQuote();

            outputQuote.QuoteID = quote.QuotationID;
            outputQuote.UserID = quote.PIT.gUserID;
            outputQuote.ApplicationName = appConfig.ApplicationName;
            outputQuote.ClientID = quote.ClientID;
            outputQuote.ProjectID = quote.ProjectID;
            outputQuote.QuoteNumber = quote.UserQuoteNumber;
            outputQuote.QuoteHeaderXML = quote.QuoteHeader.QuoteHeaderXML;
            outputQuote.ContactXML = quote.clientinfo.GetSerialization();
            outputQuote.ProjectOwnerXML = quote.ProjectOwner.GetSerialization();
            outputQuote.ClientIntegrationID = quote.ClientIntegrationID;
            outputQuote.ClientName = strayInfo.ClientName;
            outputQuote.CurrencyName = strayInfo.CurrencyName;
            outputQuote.UserName = strayInfo.UserName;
            outputQuote.TaxCode = strayInfo.TaxCodeName;
            outputQuote.ShippingBranch = strayInfo.ShippingBranchName;
            outputQuote.ShippingMethod = strayInfo.ShippingMethodName;
            outputQuote.ShippingZone = strayInfo.ShippingZoneName;
            outputQuote.IntegrationID = quote.IntegrationID;
            outputQuote.PayTermsCode = quote.PayTermsCode;
            outputQuote.PONumber = quote.PONumber;
            outputQuote.DealerPONumber = quote.DealerPONumber;
            outputQuote.ProjectName = quote.ProjectName;
            outputQuote.QuoteName = quote.QuotationName;
            outputQuote.SalesRepCode = quote.SalesRepCode;
            outputQuote.CreationDate = quote.CreationDate;
            outputQuote.OrderDate = quote.OrderDate;
            outputQuote.ShipDate = quote.ShipDate;

            // DateTime.MinValue means no requested date, and it is replaced with the fixed
            // placeholder date so the output always carries a real date.
            var dateRequested = quote.DateRequested;
            if (dateRequested == DateTime.MinValue) dateRequested = new DateTime(1900, 1, 1, 12, 0, 0);
            outputQuote.RequestDate = dateRequested;

            outputQuote.LastServerUpdate = quote.LastServerUpdate;
            // Enum values such as status are emitted as their integer values.
            outputQuote.Status = Convert.ToInt32(quote.Status);

            outputQuote.TotalSalesTax = quote.TotalSalesTax;
            outputQuote.TotalFreightCharges = quote.TotalFreightCharges;
            outputQuote.DealerGrandTotal = quoteTotals.DealerGrandTotal;
            outputQuote.CustomerGrandTotal = quoteTotals.CustomerGrandTotal;
            outputQuote.TotalListPrice = quoteTotals.TotalListPrice;

            // Quote custom fields are pulled from the quote notes, the quote extra fields, the
            // client extra fields and the quote's tiny custom values, as the configuration lists
            // them.
            ProcessCustomFields(configuration.QuoteCustomFields, quote.Notes, quote.ExtraFields, strayInfo.ClientExtraFields, quote, outputQuote.QuoteCustomFields);

            //payments
            if (quote.QuotePayments != null)
            {
                // Payments are copied only when the quote has a payment collection; a null
                // collection leaves the output list empty.
                foreach (QuotePayment payment in quote.QuotePayments)
                {
                    StandardQuotePayment standardPayment = new StandardQuotePayment();

                    float amount;
                    // The amount is converted by formatting it as text and parsing it as float; if
                    // parsing fails, Amount keeps its default.
                    if (float.TryParse(payment.Amount.ToString(), out amount))
                    {
                        standardPayment.Amount = amount;
                    }
                    standardPayment.Description = payment.Description;
                    standardPayment.IntegrationID = payment.IntegrationID;
                    standardPayment.Date = payment.Date;
                    standardPayment.PaymentType = Convert.ToInt32(payment.PaymentType);
                    standardPayment.PaymentStatus = Convert.ToInt32(payment.PaymentStatus);
                    standardPayment.VoidStatus = Convert.ToInt32(payment.VoidStatus);

                    outputQuote.QuotePayments.Add(standardPayment);
                }
            }

            // Shared across all line item masters so brand lookups for the same brand and product
            // knowledge version run only once per quote.
            Dictionary<string, string[]> brandInfoCache = new Dictionary<string, string[]>();

            //lim
            foreach (clsLineItemMaster lim in quote.LineItemMasters)
            {
                StandardLineItemMaster limOut = new StandardLineItemMaster();

                limOut.LineItemMasterID = lim.LineItemMasterID;
                limOut.LineNumber = lim.Number;
                limOut.ItemID = lim.ItemID;
                // int.MinValue marks an unset cancel value and maps to false; any other value is
                // converted with Convert.ToBoolean, so 0 is false and any non-zero value is true.
                limOut.Canceled = (lim.CanceledValue != int.MinValue) && Convert.ToBoolean(lim.CanceledValue);
                limOut.Deleted = lim.Deleted;
                limOut.Quantity = (double)lim.Quantity;

                if (includeDrawingInfo)
                {
                    limOut.SerializedDrawingPrimesNative = lim.SerializedDrawingPrimesNative;
                }

                // Unit configuration is also copied when line item options are enabled, because
                // the options step reads each master's unit configuration.
                if (includeUnitConfiguration || isLineItemOptionsEnabled)
                {
                    limOut.UnitConfigurationNative = lim.UnitConfigurationNative;
                }

                // Computes the master's totals into the method-level variables, overwriting the
                // previous master's values.
                QuotePricingTotals.CalculateTotalPricesForLIM(lim, out totalListPrice, out totalExtendedCustomerPrice, out totalExtendedTwoStepPrice, out totalExtendedDealerPrice,
                    out totalDealerPrice, out totalManufacturerPrice, out totalCustomerPrice, out totalTwoStepPrice, out isDirty,
                    appConfig.SpecialOrderBeforePricingSetDisplayTBD);

                bool hasTwoStepSecurity = false;
                bool forceTwoStepPreferenceType = false;
                // Two-step access is checked per dealer vendor, so masters from different vendors
                // in one quote can take different branches.
                hasTwoStepSecurity = user.ValidateSecurity("TwoStepUser", lim.DealerVendor.VendorID) || user.ValidateSecurity("TwoStep", lim.DealerVendor.VendorID);
                if (hasTwoStepSecurity)
                {
                    // Dealer price is rounded to two places, for example 123.456 becomes 123.46,
                    // while the extended dealer price is copied unrounded.
                    limOut.TotalDealerPrice = Math.Round(totalTwoStepPrice, 2);
                    limOut.TotalExtendedDealerPrice = totalExtendedTwoStepPrice;
                }
                else
                {
                    limOut.TotalDealerPrice = Math.Round(totalDealerPrice, 2);
                    limOut.TotalExtendedDealerPrice = totalExtendedDealerPrice;
                }

                // Any positive two-step margin amount or percent preference, or a TwoStep quote
                // type, marks the quote as two-step.
                if (quote.QuoteType == QuoteTypes.TwoStep || quote.TwoStepMarginAmtPreference > 0 || quote.TwoStepMarginPctPreference > 0)
                {
                    forceTwoStepPreferenceType = true;
                }

                // Customer price uses the two-step price only when the quote is two-step and the
                // user lacks two-step access; a two-step user keeps the normal customer price.
                if (forceTwoStepPreferenceType && !hasTwoStepSecurity)
                {
                    limOut.TotalCustomerPrice = Math.Round(totalTwoStepPrice, 2);
                }
                else
                {
                    limOut.TotalCustomerPrice = Math.Round(totalCustomerPrice, 2);
                }
                
                limOut.TotalExtendedCustomerPrice = totalExtendedCustomerPrice;

                limOut.TotalListPrice = totalListPrice;
                
                decimal installationChargeDealerTotal = 0m;
                decimal installationChargeCustomerTotal = 0m;

                // Collected by ProcessLineItems as IDs of every nested line item, then handed to
                // the line item options step.
                List<Guid> allLineItems = new List<Guid>();
                // Maps each line item ID to its output object so option rows can be attached to
                // the right line after recursion finishes.
                Dictionary<Guid, StandardLineItem> lineItemMapping = new Dictionary<Guid, StandardLineItem>();  

                // Top-level items are passed with isFirstLevel true so only they add installation
                // charges to the two running totals.
                ProcessLineItems(limOut.LineItems, EnumerateLineItemsTopLevel(lim), includeDrawingInfo, includeLineItemExtraData, configuration, appConfig, quote,
                    true, ref installationChargeDealerTotal, ref installationChargeCustomerTotal, allLineItems, lineItemMapping, hasTwoStepSecurity, forceTwoStepPreferenceType);

                // The totals are accumulated unrounded as decimals across all top-level items and
                // rounded once here.
                limOut.InstallationChargeDealerTotal = Math.Round(installationChargeDealerTotal, 2);
                limOut.InstallationChargeCustomerTotal = Math.Round(installationChargeCustomerTotal, 2);

                //brand info
                Guid paradigmPlusConfiguratorToExtractBrandInfoFrom = new Guid("201891C3-47B7-4B32-926F-68FA57E4834F"); //paradigm plus

                int brandID = lim.BrandID;
                limOut.BrandID = brandID;

                string brandBackendName = string.Empty;
                string brandDisplayName = string.Empty;

                if (lim.ConfiguratorID == paradigmPlusConfiguratorToExtractBrandInfoFrom)
                {
                    // Collects database lookup entries while options are processed, and the
                    // retrieval step later fills in their output values.
                    BrandParadigmPlusVersionDatabaseInfo dbInfo = new BrandParadigmPlusVersionDatabaseInfo(null, BrandParadigmPlusVersionDatabaseInfoContext.DealerIntegration);

                    // Stays null unless options are configured and this master has a unit
                    // configuration that unzips to non-empty XML.
                    DataTable lioutined = null;
                    if (configuration.LineItemOptionsConfiguration != null && lim.UnitConfigurationNative != null && lim.UnitConfigurationNative.Length > 0)
                    {
                        // The native unit configuration is zipped; it must unzip to XML text, and
                        // LoadXml throws if that text is not well-formed.
                        string configString = Zip.UnZipData(lim.UnitConfigurationNative);
                        if (!string.IsNullOrEmpty(configString))
                        {
                            XmlDocument oldXML = new XmlDocument();
                            oldXML.LoadXml(configString);
                            if (oldXML != null && oldXML.DocumentElement != null)
                            {
                                // Clone copies only the table structure, giving each master its
                                // own empty table to fill.
                                lioutined = desiredLineItemOptionsOutput.Clone();
                                // Fills the cloned table with option rows for the collected line
                                // items and records lookups needing backend names in dbInfo.
                                LineItemOptions.LineItemOptions.ProcessLineItemOptions(allLineItems, oldXML, configuration.LineItemOptionsConfiguration, Convert.ToInt32(quote.Status), dbInfo, lioutined);
                            }
                        }
                    }

                    // Any recorded lookup forces a retrieval even if the brand is already cached,
                    // because the entries need their outputs filled.
                    bool dirtyDbInfo = dbInfo.DatabaseInfos.Count > 0;

                    string[] brandInfoOutput;
                    // The key joins brand ID and product knowledge version, for example brand 5
                    // and version 3 give "5,3".
                    string brandVersionCacheKey = lim.BrandID.ToString() + "," + lim.ProductKnowledgeVer.ToString();
                    // On a cache hit a copy of the cached three-element array is used, so the
                    // retrieval below cannot change the cached entry.
                    bool needsRetrieveBrandInfo = !brandInfoCache.TryGetValue(brandVersionCacheKey, out brandInfoOutput);
                    if (!needsRetrieveBrandInfo)
                    {
                        //clone array because it might get modified below
                        brandInfoOutput = new string[] { brandInfoOutput[0], brandInfoOutput[1], brandInfoOutput[2] };
                    }

                    //retrieval of pp db info is an expensive algorithm, lets cache this information when we are able.
                    if (dirtyDbInfo || needsRetrieveBrandInfo && brandID > 0)
                    {
                        // The condition reads as dirtyDbInfo || (needsRetrieveBrandInfo && brandID
                        // > 0), so brand ID 0 triggers a call only when lookups are pending; a
                        // failure ends processing with UnableToRetrieveLineItemInfo.
                        if (dataAccess.RetrievePPDBBackendInfo(lim.BrandID, lim.ProductKnowledgeVer, dbInfo, ref brandInfoOutput) != ReturnCodes.Success)
                        {
                            returnCodeOut = StandardQuoteGenerationReturnCode.UnableToRetrieveLineItemInfo;
                            goto Finish;
                        }

                        // Only a first retrieval is cached, and as a copy, so the array used for
                        // this master stays separate from the stored one.
                        if (needsRetrieveBrandInfo)
                        {
                            //update cache
                            brandInfoCache[brandVersionCacheKey] = new string[] { brandInfoOutput[0], brandInfoOutput[1], brandInfoOutput[2] };
                        }

                        //remove every element from the retrieve information with answer = NULL, don't do any affected datarows until the end
                        if (dirtyDbInfo)
                        {
                            // Entries to discard are gathered first and removed after the loop, so
                            // the list being enumerated is not changed during enumeration.
                            List<BrandedParadigmPlusDatabaseInfo> removals = new List<BrandedParadigmPlusDatabaseInfo>();
                            foreach (BrandedParadigmPlusDatabaseInfo dbInfoItem in dbInfo.DatabaseInfosFlat)
                            {
                                bool discardInfo = false;
                                switch (dbInfoItem.InfoType)
                                {
                                    case BrandedParadigmPlusDatabaseInfoType.MainProductAnswer:
                                    case BrandedParadigmPlusDatabaseInfoType.PreentryCondition:
                                    case BrandedParadigmPlusDatabaseInfoType.QuestionAnswerCondition:
                                        // Only the answer and condition types are discarded when
                                        // their answer output is null or empty; other types are
                                        // always kept.
                                        discardInfo = string.IsNullOrEmpty(dbInfoItem.AnswerOutput);
                                        break;
                                }

                                //not ideal, but fastest way
                                if (discardInfo)
                                {
                                    removals.Add(dbInfoItem);
                                    continue;
                                }

                                // Each kept entry writes its outputs into the option rows it was
                                // recorded against.
                                foreach (DataRow datarow in dbInfoItem.AffectedDataRows)
                                {
                                    switch (dbInfoItem.InfoType)
                                    {
                                        case BrandedParadigmPlusDatabaseInfoType.MainProductPartNumber:
                                        case BrandedParadigmPlusDatabaseInfoType.MainProductAnswer:
                                        case BrandedParadigmPlusDatabaseInfoType.PreentryCondition:
                                        case BrandedParadigmPlusDatabaseInfoType.QuestionAnswerCondition:
                                            // For product and condition types the answer column is
                                            // overwritten with the backend answer text.
                                            datarow["Answer"] = (object)dbInfoItem.AnswerOutput;
                                            break;
                                        case BrandedParadigmPlusDatabaseInfoType.QuestionBasicQuantity:
                                        case BrandedParadigmPlusDatabaseInfoType.QuestionMultipleChoice:
                                        case BrandedParadigmPlusDatabaseInfoType.QuestionMultipleChoiceMultipleAnswers:
                                        case BrandedParadigmPlusDatabaseInfoType.QuestionMultipleChoiceQuantity:
                                        case BrandedParadigmPlusDatabaseInfoType.QuestionShortAnswer:
                                            // Question types always get the backend question name,
                                            // but the answer backend name only when the entry
                                            // carries a non-empty answer ID.
                                            datarow["QuestionBackendName"] = (object)dbInfoItem.QuestionOutput;
                                            if (dbInfoItem.AnswerID != Guid.Empty)
                                            {
                                                datarow["AnswerBackendName"] = (object)dbInfoItem.AnswerOutput;
                                            }
                                            break;
                                        // Numeric quantity answers get a backend name only when
                                        // the entry's integer ID is positive.
                                        case BrandedParadigmPlusDatabaseInfoType.QuestionUserNumericQuantity:
                                            if (dbInfoItem.IntID > 0)
                                            {
                                                datarow["AnswerBackendName"] = (object)dbInfoItem.AnswerOutput;
                                            }
                                            break;
                                    }
                                }
                            }

                            foreach (BrandedParadigmPlusDatabaseInfo dbInfoItem in removals)
                            {
                                foreach (DataRow datarow in dbInfoItem.AffectedDataRows)
                                {
                                    // Rows tied to a discarded entry are deleted from the options
                                    // table, so they produce no output options.
                                    datarow.Delete();
                                }
                                // The entry is removed from both the flat and the main lists so
                                // dbInfo no longer holds it.
                                dbInfo.DatabaseInfosFlat.Remove(dbInfoItem);
                                dbInfo.DatabaseInfos.Remove(dbInfoItem);
                            }
                        }
                    }

                    // Option rows turn into output options only when the options table was built
                    // for this master.
                    if (lioutined != null)
                    {
                        foreach (DataRow datarow in lioutined.Rows)
                        {
                            // Rows removed by the discard step are skipped, since reading a
                            // deleted row's values throws.
                            if (datarow.RowState == DataRowState.Deleted || datarow.RowState == DataRowState.Detached) continue;
                            Guid lineItemId = (Guid)datarow["lineItemID"]; 
                            StandardLineItem foundLineItem;
                            // Rows whose line item is not among this master's line items are
                            // ignored.
                            if (lineItemMapping.TryGetValue(lineItemId, out foundLineItem))
                            {
                                object temp = datarow["GrilleBarNumber"];
                                // Null columns get defaults: grille bar and mull numbers 0, sub
                                // unit number -1, visibility null, and backend names empty.
                                int grilleBarNumber = temp == System.DBNull.Value ? 0 : Convert.ToInt32(temp) ;
                                temp = datarow["SubUnitNumber"];
                                int subUnitNumber = temp == System.DBNull.Value ? -1 : Convert.ToInt32(temp);
                                temp = datarow["MullNumber"];
                                int mullNumber = temp == System.DBNull.Value ? 0 : Convert.ToInt32(temp);
                                temp = datarow["Visible"];
                                bool? answerVisble = (temp != System.DBNull.Value) ? new bool?(Convert.ToBoolean(temp)) : null;
                                temp = datarow["QuestionBackendName"];
                                string questionBackendName = temp == System.DBNull.Value ? string.Empty : temp.ToString();
                                temp = datarow["AnswerBackendName"];
                                string answerBackendName = temp == System.DBNull.Value ? string.Empty : temp.ToString();

                                // Window set, window, glass number, question and answer are read
                                // without null checks, so these columns must hold values.
                                foundLineItem.LineItemOptions.Add(new LineItemOptionsDatum(Convert.ToInt32(datarow["WindowSetNumber"]),
                                                                                            Convert.ToInt32(datarow["WindowNumber"]),
                                                                                            Convert.ToInt32(datarow["glassNumber"]),
                                                                                            datarow["question"].ToString(),
                                                                                            datarow["answer"].ToString(),
                                                                                            grilleBarNumber,
                                                                                            mullNumber,
                                                                                            subUnitNumber,
                                                                                            answerVisble,
                                                                                            questionBackendName,
                                                                                            answerBackendName)
                                                                                            );
                            }
                        }
                    }

                    // Brand ID 0 gets fixed main brand names; otherwise the names come from
                    // positions 1 and 2 of the retrieved or cached array.
                    if (brandID == 0)
                    {
                        brandBackendName = "MainPK";
                        brandDisplayName = "Main PK";
                    }
                    else
                    {
                        brandBackendName = brandInfoOutput[1];
                        brandDisplayName = brandInfoOutput[2];

                        // An empty or missing name becomes "Unknown", so brand-matched masters
                        // with a positive brand ID never emit an empty brand name.
                        if (string.IsNullOrEmpty(brandBackendName)) brandBackendName = "Unknown";
                        if (string.IsNullOrEmpty(brandDisplayName)) brandDisplayName = "Unknown";
                    }
                }

                // Masters with other configurators reach here with the empty strings set above.
                limOut.BrandBackendName = brandBackendName;
                limOut.BrandDisplayName = brandDisplayName;

                outputQuote.LineItemMasters.Add(limOut);
            }

            // Reached only when every step has succeeded; this is the only place the serialization
            // is set.
            StandardQuoteSerialization = outputQuote.GetSerialization();

        // Every early exit jumps here with its error code, so the property is set exactly once on
        // all paths.
        Finish:
            ReturnCode = returnCodeOut;
        }

        /// <summary>
        /// Wraps the master's line item collection so a null collection yields no items.
        /// </summary>
        static IEnumerable<clsLineItem> EnumerateLineItemsTopLevel(clsLineItemMaster lim)
        {
            if (lim.LineItems != null)
            {
                foreach (clsLineItem lineItem in lim.LineItems)
                {
                    yield return lineItem;
                }
            }
        }

        /// <summary>
        /// Appends one field per configured entry whose source value can be found; quote and
        /// clientExtraFields are read only for the client extra field and tiny custom types.
        /// </summary>
        void ProcessCustomFields(List<BaseCampDealerIntegrationCustomField> fields, string notesRawXML, ArrayList extraFields, string[] clientExtraFields, 
            clsQuotation quote, AdditionalFieldList additionalFields)
        {
            // The notes XML is parsed lazily on the first notes field and reused for the rest; the
            // flag stops repeated attempts after a parse failure.
            XmlDocument notesXML = null;
            bool notesXMLWasProcessed = false;
            foreach(var configField in fields)
            {
                BaseCampDealerIntegrationCustomFieldTypes fieldType = configField.FieldType;
                int fieldIndex = configField.Index;
                bool validFieldInfo = false;
                
                XmlNode varFieldXML = null;
                string varFieldString = null;

                if (fieldType == BaseCampDealerIntegrationCustomFieldTypes.QuoteNotes || fieldType == BaseCampDealerIntegrationCustomFieldTypes.LineItemNotes)
                {
                    if (!notesXMLWasProcessed)
                    {
                        notesXMLWasProcessed = true;
                        if(!string.IsNullOrEmpty(notesRawXML))
                        {
                            // Notes that are not valid XML are ignored, which leaves notesXML null
                            // so every notes field is skipped.
                            try
                            {
                                XmlDocument doc = new XmlDocument();
                                doc.LoadXml(notesRawXML);
                                notesXML = doc;
                            }
                            catch { } //invalid notes
                        }
                    }

                    if (notesXML != null)
                    {
                        // Note fields are found by element name, so index 3 selects notes/note3; a
                        // missing node skips the field.
                        XmlNode noteFieldXML = notesXML.SelectSingleNode("notes/note" + fieldIndex.ToString());
                        if (noteFieldXML != null)
                        {
                            // When there are several element children the last one is kept as the
                            // field's XML value.
                            foreach (XmlNode node in noteFieldXML.ChildNodes)
                            {
                                if (node.NodeType == XmlNodeType.Element)
                                {
                                    varFieldXML = node;
                                }
                            }

                            //no child node detected, through the text as string
                            if (varFieldXML == null)
                            {
                                // Without element children, a note with attributes is passed on as
                                // XML itself; otherwise its inner text becomes the string value.
                                if (noteFieldXML.Attributes.Count > 0)
                                {
                                    varFieldXML = noteFieldXML;
                                }
                                else
                                {
                                    varFieldString = noteFieldXML.InnerText;
                                }
                            }

                            // A found note node is always added, even when its text is empty.
                            validFieldInfo = true;
                        }
                    }
                }
                else
                {
                    switch (configField.FieldType)
                    {
                        case BaseCampDealerIntegrationCustomFieldTypes.LineItemField:
                            // Line item fields accept indexes 1 to 12; indexes outside the range
                            // skip the field.
                            validFieldInfo = fieldIndex >= 1 && fieldIndex <= 12;
                            if (!validFieldInfo) break;
                            // The one-based index is shifted to zero-based, and a null entry
                            // becomes an empty string.
                            varFieldString = (extraFields[fieldIndex - 1] ?? string.Empty).ToString();
                            break;
                        case BaseCampDealerIntegrationCustomFieldTypes.QuoteField:
                            // Quote fields accept indexes 1 to 10 and read the same extra field
                            // list passed in.
                            validFieldInfo = fieldIndex >= 1 && fieldIndex <= 10;
                            if (!validFieldInfo) break;
                            varFieldString = (extraFields[fieldIndex - 1] ?? string.Empty).ToString();
                            break;
                        case BaseCampDealerIntegrationCustomFieldTypes.ClientExtraField:
                            // Client extra fields accept indexes 1 to 25 and read from the stray
                            // info array.
                            validFieldInfo = fieldIndex >= 1 && fieldIndex <= 25;
                            if (!validFieldInfo) break;
                            varFieldString = clientExtraFields[fieldIndex - 1];
                            break;
                        case BaseCampDealerIntegrationCustomFieldTypes.QuoteCustomTiny:
                            // Tiny custom values 1 to 6 are read from the matching quote property
                            // and converted to text.
                            validFieldInfo = fieldIndex >= 1 && fieldIndex <= 6;
                            if (!validFieldInfo) break;
                            //Don't like this..
                            switch (fieldIndex)
                            {
                                case 1:
                                    varFieldString = quote.Custom1Tiny.ToString();
                                    break;
                                case 2:
                                    varFieldString = quote.Custom2Tiny.ToString();
                                    break;
                                case 3:
                                    varFieldString = quote.Custom3Tiny.ToString();
                                    break;
                                case 4:
                                    varFieldString = quote.Custom4Tiny.ToString();
                                    break;
                                case 5:
                                    varFieldString = quote.Custom5Tiny.ToString();
                                    break;
                                case 6:
                                    varFieldString = quote.Custom6Tiny.ToString();
                                    break;
                            }
                            break;
                    }
                }

                // Fields with an invalid index or a missing note are left out of the output.
                if (validFieldInfo)
                {
                    AdditionalField field = new AdditionalField();
                    // The name joins the type name and index, for example QuoteNotes with index 2
                    // gives "QuoteNotes2".
                    field.FieldName = fieldType.ToString() + fieldIndex.ToString();
                    field.Value = varFieldString;
                    // IsXML is true only when a note supplied an XML node; then XMLValue holds
                    // that node.
                    field.IsXML = varFieldXML != null;
                    field.Value = varFieldString;
                    field.XMLValue = varFieldXML;

                    additionalFields.Add(field);
                }
            }
        }

        /// <summary>
        /// Converts each line item to output, recursing into children; installation totals and the
        /// ID list and mapping are shared across the whole recursion for one master.
        /// </summary>
        void ProcessLineItems(StandardLineItemList sourceLineList, IEnumerable<clsLineItem> lines, bool includeDrawingInfo, bool includeLineItemExtraData, BaseCampDealerIntegrationConfiguration configuration,
            clsApplicationConfiguration appConfig, clsQuotation quote, bool isFirstLevel, ref decimal installationChargeDealerTotal, ref decimal installationChargeCustomerTotal, 
            List<Guid> allLineItems, Dictionary<Guid, StandardLineItem> lineItemMapping, bool twoStepUser, bool twoStepQuote)
        {
            foreach (clsLineItem li in lines)
            {
                StandardLineItem liOut = new StandardLineItem();

                // Line item custom fields read the item's notes and extra fields, with no client
                // extra fields or quote passed.
                ProcessCustomFields(configuration.LineItemCustomFields, li.LINotes, li.ExtraFields, null, null, liOut.LineItemCustomFields);

                Guid lineItemId = li.LineItemID;
                // Recorded before the item's children are processed, so the mapping covers every
                // level.
                lineItemMapping[lineItemId] = liOut;

                liOut.LineItemID = li.LineItemID;

                liOut.LineNumber = li.Number;
                liOut.LineItemOrder = li.LineItemOrder;
                liOut.SeqID = li.SeqID;
                liOut.ConfiguratorType = Convert.ToInt32(li.ConfiguratorType);
                liOut.Description = li.Description;
                liOut.IntegrationID = li.IntegrationID;
                liOut.Room = li.Room;
                liOut.ProductCode = li.ProductCode;
                liOut.Canceled = Convert.ToBoolean(li.Canceled);
                liOut.Deleted = li.Deleted;
                liOut.SpecialOrderUnit = li.SpecialOrderUnit;
                liOut.DateInvoiced = li.DateInvoiced;
                liOut.DateShipped = li.DateShipped;
                liOut.ShipDate = li.ShipDate;
                liOut.Quantity = (double)li.Quantity;

                // Two-step users see the two-step price as their dealer price.
                if (twoStepUser)
                {
                    liOut.DealerPrice = li.TwoStepPrice;
                    liOut.DealerExtendedPrice = li.TwoStepExtendedPrice;
                }
                else
                {
                    liOut.DealerPrice = li.DealerPrice;
                    liOut.DealerExtendedPrice = li.DealerExtendedPrice;
                }

                liOut.DealerQuotePrice = li.DealerQuotePrice;
                
                // Mirrors the master-level rule: the two-step price becomes the customer price
                // only for a two-step quote and a user without two-step access.
                if (twoStepQuote && !twoStepUser)
                {
                    liOut.CustomerPrice = li.TwoStepPrice;
                    liOut.CustomerExtendedPrice = li.TwoStepExtendedPrice;
                }
                else
                {
                    liOut.CustomerPrice = li.CustomerPrice;
                    liOut.CustomerExtendedPrice = li.CustomerExtendedPrice;
                }
                
                liOut.CustomerListPrice = li.CustomerListPrice;
                liOut.CustomerDiscountableAmount = li.CustomerDiscountableAmount;
                liOut.ManufacturerPrice = li.ManufacturerPrice;
                liOut.ManufacturerExtendedPrice = li.ManufacturerExtendedPrice;
                liOut.ManufacturerCost = li.ManufacturerCost;
                liOut.ManufacturerExtendedCost = li.ManufacturerExtendedCost;

                liOut.ListPrice = li.ListPrice;
                liOut.OriginalDealerPrice = li.OriginalDealerPrice;
                liOut.OriginalListPrice = li.OriginalListPrice;
                liOut.OriginalManufacturerPrice = li.OriginalManufacturerPrice;

                //Line item pricing stuff
                liOut.MarkupPct = li.MarkupPct;
                liOut.MarkupAmt = li.MarkupAmt;
                liOut.DealerHandling = li.DealerHandling;
                liOut.DealerMisc = li.DealerMisc;
                liOut.FreightCharge = li.FreightCharge;
                liOut.Tax1 = li.Tax1;
                liOut.Tax2 = li.Tax2;
                liOut.Tax3 = li.Tax3;
                liOut.Tax4 = li.Tax4;
                liOut.ManufacturerFreight = li.ManufacturerFreight;
                
                if (includeDrawingInfo)
                {
                    liOut.SerializedDrawingPrimesNative = li.SerializedDrawingPrimesNative;
                }

                // A non-empty configured name list makes extra data copy and filtering happen even
                // if the request did not ask for extra data.
                bool hasLineItemExtraDataFields = configuration.LineItemExtraDataFields.Count > 0;
                if (includeLineItemExtraData || hasLineItemExtraDataFields)
                {
                    liOut.ExtraDataNative = li.ExtraDataNative;

                    // Filtering happens only when names are configured and the item has extra
                    // data.
                    if (hasLineItemExtraDataFields && liOut.ExtraDataNative != null)
                    {
                        XmlDocument document = new XmlDocument();

                        bool successProcessing = true;
                        // Extra data that is not valid XML skips filtering but keeps the raw extra
                        // data on the output.
                        try
                        {
                            document.LoadXml(liOut.ExtraDataXML);
                        }
                        catch
                        {
                            successProcessing = false;
                        }

                        if (successProcessing)
                        {
                            // Only the extrafields element directly under the root is searched.
                            XmlNode extraFieldsNode = document.DocumentElement.SelectSingleNode("extrafields");
                            if (extraFieldsNode != null && extraFieldsNode.NodeType == XmlNodeType.Element)
                            {
                                foreach (XmlNode underlyingNode in extraFieldsNode.ChildNodes)
                                {
                                    // Each CDATA section is parsed as its own XML document holding
                                    // name and value pairs.
                                    if (underlyingNode.NodeType == XmlNodeType.CDATA)
                                    {
                                        XmlCDataSection cdata = (XmlCDataSection)underlyingNode;

                                        XmlDocument innerDocument = new XmlDocument();
                                        try
                                        {
                                            // A CDATA section that fails to parse sets the flag to
                                            // false, which also stops all later sections from
                                            // being processed.
                                            innerDocument.LoadXml(cdata.Value);
                                        }
                                        catch
                                        {
                                            successProcessing = false;
                                        }

                                        if (successProcessing)
                                        {
                                            // Each clsnamevalue element gives one pair, read from
                                            // the Value attribute of its name and value children.
                                            XmlNodeList nameValueNodeList = innerDocument.DocumentElement.SelectNodes("clsnamevalue");
                                            foreach (XmlNode nameValueNode in nameValueNodeList)
                                            {
                                                bool approved = false;
                                                string name = string.Empty;
                                                string value = string.Empty;

                                                foreach (XmlNode child in nameValueNode.ChildNodes)
                                                {
                                                    if (child.NodeType == XmlNodeType.Element)
                                                    {
                                                        switch (child.Name)
                                                        {
                                                            case "name":
                                                                // Reading the Value attribute assumes it exists; the
                                                                // pair is approved only when the name is in the
                                                                // configured list.
                                                                name = child.Attributes["Value"].Value;
                                                                approved = configuration.LineItemExtraDataFields.Contains(name);
                                                                break;
                                                            case "value":
                                                                value = child.Attributes["Value"].Value;
                                                                break;
                                                        }
                                                    }

                                                    // The check runs after every child node, so the name
                                                    // element must come first; a pair starting with
                                                    // value, whitespace or a comment is dropped.
                                                    if (!approved) break;
                                                }

                                                // Approved pairs are emitted with their names and
                                                // values as read.
                                                if (approved)
                                                {
                                                    AdditionalField field = new AdditionalField();
                                                    field.FieldName = name;
                                                    field.Value = value;

                                                    liOut.LineItemExtraDataFields.Add(field);
                                                }
                                            }
                                            // Leaves the section loop after the first successfully
                                            // parsed section, so later sections in the same
                                            // element are ignored.
                                            break;
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
                
                // Installation charges are handled only for top-level items and only when line
                // level installation is enabled and charges exist.
                if (isFirstLevel && appConfig.UseLineLevelInstallation && li.InstallationCharges != null && li.InstallationCharges.Count > 0)
                {
                    // Prices are computed on the charge collection first, so the totals and
                    // per-charge prices read below are up to date.
                    li.InstallationCharges.ComputePricing(li, false, quote.MarkupType, false, UserContexts.DCP);

                    // The unrounded totals are added to the master's running sums; rounding
                    // happens once at master level.
                    installationChargeDealerTotal += li.InstallationCharges.DealerTotal;
                    installationChargeCustomerTotal += li.InstallationCharges.CustomerTotal;

                    foreach (Charge charge in li.InstallationCharges)
                    {
                        StandardInstallationCharge charge_out = new StandardInstallationCharge();

                        charge_out.Name = charge.ChargeName;
                        // Each charge price is rounded to two places, for example 10.005 rounds to
                        // 10 under the default banker's rounding.
                        charge_out.TotalDealerPrice = Math.Round(charge.TotalDealerPrice, 2);
                        charge_out.DealerExtendedPrice = Math.Round(charge.DealerExtendedPrice, 2);
                        charge_out.TotalCustomerPrice = Math.Round(charge.TotalCustomerPrice, 2);
                        charge_out.CustomerExtendedPrice = Math.Round(charge.CustomerExtendedPrice, 2);
                        charge_out.CustomerChargeType = Convert.ToInt32(charge.CustomerChargeType);
                        charge_out.DealerTaxSelection = Convert.ToInt32(charge.DealerTaxSelection);

                        liOut.InstallationCharges.Add(charge_out);
                    }
                }

                // The ID is added before recursing, so a parent always precedes its children in
                // the list.
                allLineItems.Add(li.LineItemID);
                // Children go into the output item's child list with isFirstLevel false, so their
                // installation charges are not counted.
                ProcessLineItems(liOut.ChildLineItems, li.LineItems, includeDrawingInfo, includeLineItemExtraData, configuration, appConfig, quote, false, 
                    ref installationChargeDealerTotal, ref installationChargeCustomerTotal, allLineItems, lineItemMapping, twoStepUser, twoStepQuote);

                // The item is added after its children are built, keeping the source order at each
                // level.
                sourceLineList.Add(liOut);
            }
        }

        /// <summary>
        /// Yields file names lazily, so the client directory is read only when the constructor
        /// starts enumerating.
        /// </summary>
        IEnumerable<string> GetFilesToCopy()
        {
            // get config files from client folder
            var oDirectoryInfo = new DirectoryInfo(AssemblyResolver.ClientDirectory);
            // Encrypted config files are yielded first, then plain config files, then the fixed
            // version and integration configuration names.
            foreach (var fileInfo in oDirectoryInfo.GetFiles("*.config.enc"))
                yield return fileInfo.Name;
            foreach (var fileInfo in oDirectoryInfo.GetFiles("*.config"))
                yield return fileInfo.Name;
            // These names are yielded even if absent from the client directory; the copy loop
            // skips missing files.
            yield return "FENMERO_App.ver";
            yield return "FENMERO_CustomApp.ver";
            yield return BASE_CAMP_DEALER_INTEGRATION_CONFIG_FILE_NAME;
        }
    }
}
