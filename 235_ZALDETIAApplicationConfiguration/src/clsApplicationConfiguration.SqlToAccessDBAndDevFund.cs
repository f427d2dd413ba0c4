using System;
using System.Xml;
using System.IO;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.TerminalServer;
using System.Data.SqlClient;
using ZALDETIA.CommonLibrary.Quotation;
using System.Collections;
using System.Linq;
using System.Collections.Generic;
using System.Data;

namespace ZALDETIA.ApplicationConfiguration
{
	public partial class clsApplicationConfiguration : ILoginConfiguration
	{
        /// <summary>
        /// Specifies whether or not to run the application with the US_English culture regardless of what culture is set on the machine
        /// </summary>
        public bool RunApplicationWithReportCulture { get; private set; }
        /// <summary>
        /// Wire frame image for items of type "2" (trim/jambs, etc.) in the Elvovio Cart
        /// </summary>
        public bool UseWireFrameForCartLineImages { get; private set; }

        /// <summary>
        /// Wire frame image for items of type "2" (trim/jambs, etc.) in Window Report
        /// </summary>
        public bool UseWireFrameForReportLineImages { get; private set; }

        /// <summary>
        /// Specifies whether or not to calculate lead times locally
        /// </summary>
        public bool GenerateLeadTimesLocally { get; private set; }
        /// <summary>
        /// For quote upload on App close, the timeout will be specified in milliseconds
        /// </summary>
        public int QuoteUploadTimeOutDuringLogOffInMilliseconds { get; private set; }
	    /// <summary>
	    /// For multi-language support changes, When Lead Times are calculated, by default, the following terminology is used. 
	    /// This application configuration setting, if specified, will override the default way of Lead Times. 
	    /// </summary>
	    public string LeadTimeCalculatedText { get; private set; }

		/// <summary>
		/// Must be specified in app.config file.  Full file path.
		/// </summary>
		public string MyFavoritesFolderIcon { get; private set; }

		/// <summary>
		/// Must be specified in app.config file.
		/// Boolean false or true string to indicate if we can use Pricing Profiles.
		/// </summary>
		public bool EnablePricingProfiles { get; private set; }

		/// <summary>
		/// Must be specified in app.config file.
		/// </summary>
		public int LimitNumberPricingProfiles { get; private set; }

        /// <summary>
        /// Must be specified in app.config file.
        /// This is an optional setting to indicate if you want to enable customization of the button "New".
        /// </summary>
        public string NewQuoteButtonText { get; private set; }


        /// <summary>
        /// Must be specified in app.config file.
        /// This is an optional setting to indicate if you want to enable customization of the button "Close".
        /// </summary>
        public string CloseQuoteButtonText { get; private set; }


        /// <summary>
        /// Must be specified in app.config file.
        /// This is an optional setting to indicate if you want to enable customization of the button "Copy".
        /// </summary>
        public string CopyQuoteButtonText { get; private set; }



        /// <summary>
        /// Must be specified in app.config file.
        /// This is an optional setting to indicate if you want to enable customization of the button "Open".
        /// </summary>
        public string OpenQuoteButtonText { get; private set; }



		public bool ShowPromotionalDiscountAmount { get; private set; }


        /// <summary>
        /// Must be specified in app.config file.
        /// This is an optional setting to indicate if you want to enable customization of the button "Define Global Change".
        /// </summary>
        public bool EnableGlobalChangeFromConfigurator { get; private set; }



        public bool EnableProductTreeImageOverlay { get; private set; }

        /// <summary>
        /// True to Show Business Segment on New Quote page else set to false
        /// </summary>
        public bool ShowBusinessSegmentInNewQuoteForm { get; private set; }
        /// <summary>
        /// True to Show Order Type on New Quote page else set to false
        /// </summary>
        public bool ShowOrderTypeInNewQuoteForm { get; private set; }

        /// <summary>
        /// Decide whether or not to exclue "touch times" in the printed reports.
        /// </summary>
        public bool ExcludeTouchTimesInPrintedReports { get; private set; }

        public bool AutoCloseUpdatePKForSkippedLines { get; private set; }

        public bool HideGlobalPriceChangesMenuOption { get; private set; }

        public bool HideSaveAsQuotePreference { get; private set; }

        public bool AllowSpacesInUserName { get; private set; }


		public string CashDepositRequiredText { get; private set; }

		public string CashDepositRequiredOrderConfirmText { get; private set; }

        /// <summary>
        /// No longer checked.
        /// </summary>
        public bool KeepOrderCommentOnClientChange { get; private set; }        

        /// <summary>
        /// should exclude dates when retrieving available ship dates
        /// </summary>
        public bool ShipDateRespectsExcludedDatesWithLeadTimes { get; private set; }

        public bool DoNotConsiderLinesOutOfDateOnCultureChange { get; private set; }

        /// <summary>
        /// If true, allows users to search for edits within edits or quote drafts within quote drafts.
        /// </summary>
        public bool EnableArchiveQuoteSearching { get; private set; }

		/// <summary>
		/// Default to use for quote effective date every time a new quote is loaded/created. Set in branch config.
		/// Valid values are: 0 = Today's date, 1 = No default date (leave null)
		/// </summary>
		public int DefaultQuoteEffectiveDate { get; private set; }

        public bool WebCPEnabled { get; private set; }

        public string WebCPAuthServer { get; private set; }

        public string WebCPAdminUserName { get; private set; }

        public string WebCPAdminPassword { get; private set; }

        public string SoldToTabQuoteDateDisplayName { get; private set; }
        public bool UseEnhancedPasswordCriteria { get; private set; }

        public bool ShowBuildMore { get; private set; }

        /// <summary>
        /// Should a locked price be kept or removed when a quote is copied
        /// </summary>
        public bool KeepManufacturerPriceLockOnCopy { get; private set; }

        /// <summary>
        /// List of client side validatiions that can be applied to sold-to search field for Business partners
        /// </summary>
        public IReadOnlyList<string> EnableSoldToSearch { get; private set; }

        /// <summary>
        /// Setup configurations for IntegraUI show Production Build Button and Filter Options
        /// </summary>
        public ProductionBuilderConfiguration ProductBuilderConfiguration { get; private set; }

		/// <summary>
		/// Specifies whether or not a background upload of the quote should connect to the local db or the server.
		/// </summary>
		public bool UploadQuoteErrorsToServer { get; private set; }

        /// <summary>
        /// Specification on if second step Dealer sales rep should manage users within multiple Dealer companies
        /// Note: in branch it will be called Hierarchical Admin (checkbox)
        /// </summary>
        public bool ManageUsersToTwoStepCompanies { get; private set; }

		/// <summary>
		/// the timeout in seconds for the background thread doing the upload of the quote to the server.
		/// </summary>
		public int UploadQuoteBackgroundThreadTimeout { get; private set; }


        /// <summary>
        /// Specifies whether or not to enable a snapshot transaction to speed up the time it takes to calculate a price
        /// </summary>
        public bool UseSnapshotTransaction { get; private set; }

        /// <summary>
        /// Boolean as a string to determine whether or not to log the XML or calculations are generated from so they could potentially be reproduced later if necessary for debugging
        /// </summary>
        public bool EnableConfiguratorPreferencesHashcodeLogging { get; private set; }

        /// <summary>
        /// This field is public, static and not read-only, so any caller can change the shared
        /// default.
        /// </summary>
        public static int DEFAULT_MAX_FAVORITES_COUNT = 100;

        /// <summary>
        /// Decide if a system setting should use dealer data for tax calculation rather than 
        /// the two-step customer. Check for isshiptodealeradddress to decide. 
        /// </summary>
        public bool CalculateTwoStepTaxesUsingDealerData { get; set; }

        /// <summary>
        /// decide if a quote is submitted when no workflow is found. 
        /// </summary>
        public bool SubmitOrderIfNoWorkflowFound { get; set; }

        /// <summary>
        /// Show the tax code in WebCp or not.
        /// </summary>
        public bool WebCPShowTaxCodeField { get; set; }

        /// <summary>
        /// decides whether you can save the same email address per user or not. 
        /// </summary>
        public bool UniqueUserEmailAddress { get; set; }

        /// <summary>
        /// decides whether you can save the same intebration id per user or not. 
        /// </summary>
        public bool UniqueUserIntegrationID { get; set; }

        /// <summary>
        /// Copied price changes and allowances to quote on Copy button. 
        /// Copied discounts and charges to quote on Alternate button.
        /// </summary>
        public bool ClearQuoteDiscountsOnCopyOrAlternate { get; set; }

        /// <summary>
        /// sync changes made on any master table member maps to quote last modified and save the results to the database. 
        /// </summary>
        public bool SyncQuoteLastModified { get; set; }

        /// <summary>
        /// Pass in the path we want to get (i.e software app folder or misc folders path for terminal services installs)
        /// </summary>
        /// <param name="sqlToAccessDbRelativePath">relative path (from the QuoteIndex folder, e.g. Data\CenterPoint.db3)</param>
        public string GetSqlToAccessDBFullPath(string sqlToAccessDbRelativePath)
        {
            string sBaseFolder;

            var sLocalFolder = Path.GetDirectoryName(LocalCenterPointDatabase);
            var sSqlToAccessBaseFolder = sLocalFolder;

            if (UseSharedAppFolderForTerminalServices &&
                SharedDatabasesForTerminalServices.HasFlag(SharedDatabasesForTerminalServices.SqlToAccess) &&
                TerminalServer.IsTerminalSession())
            {
                // If this path is overridden in the branch config, this should always use the override path instead of the casket for the sqlToAccess database


                if (!string.IsNullOrEmpty(OverridePath))
                {
                    sSqlToAccessBaseFolder = OverridePath;
                }
                else if (!string.IsNullOrEmpty(DebugAppPath))
                {
                    // TS1, generated casket
                    sSqlToAccessBaseFolder = DebugAppPath;
                }
                else
                {
                    // TS2, kronos casket
                    // Get the true installation folder, without the \Current subfolder (if this is a click-once installation)
                    sSqlToAccessBaseFolder = TerminalServer.GetTrueBaseDirectory();
                }
            }
            // The helper may rename the file or change its extension. The .db3 test below must
            // therefore run on the updated name, not the one passed in.
            sqlToAccessDbRelativePath = SQLToAccessHelper.UpdateFileNameAndExtensionForSqlToAccessRelativePath(sqlToAccessDbRelativePath, sSqlToAccessBaseFolder);
            if (sqlToAccessDbRelativePath.EndsWith(".db3"))
            {
                // db3 => sqlToAccessBaseFolder
                sBaseFolder = sSqlToAccessBaseFolder;
            }
            else
            {
                // accdb => local folder
                sBaseFolder = sLocalFolder;
            }

            // Leading backslashes are trimmed so that Path.Combine does not treat the relative
            // part as rooted and drop the base folder.
            var fullSqlToAccessPath = Path.Combine(sBaseFolder, sqlToAccessDbRelativePath.Trim().TrimStart('\\'));
            return fullSqlToAccessPath;
        }

        /// <summary>
        /// Splits the resolved full path at the last occurrence of the relative path. The part
        /// before it is the folder holding the file, and the rest is handed to the helper as the
        /// relative name.
        /// </summary>
        public IDbConnection GetSQLToAccessDBConnection(string sqlToAccessDbRelativePath, string sqlToAccessPasswordAccessKey)
        {
            var sLocalFolder = Path.GetDirectoryName(LocalCenterPointDatabase);
            var filePath = GetSqlToAccessDBFullPath(sqlToAccessDbRelativePath);

            // The file name may have been updated when the full path was built, so use the resolved name with the original relative folder
            var relativePath = sqlToAccessDbRelativePath.Trim().TrimStart('\\');
            relativePath = relativePath.Substring(0, relativePath.Length - Path.GetFileName(relativePath).Length) + Path.GetFileName(filePath);

            // Get the last index in the path where the relative path started (e.g. Data\CenterPoint_Local.db3)
            var relativePathStartIdx = filePath.LastIndexOf(relativePath);

            // Full path to the folder in which the accdb file is located
            var accessFileFolder = filePath.Substring(0, relativePathStartIdx);


            return SQLToAccessHelper.GetSQLToAccessDBConnection(filePath.Remove(0, relativePathStartIdx), sLocalFolder, accessFileFolder, sqlToAccessPasswordAccessKey);
        }

        /// <summary>
        /// Does nothing when no override string is set. Otherwise the override replaces the
        /// connection string, and the database name is cleared and then filled from Initial
        /// Catalog.
        /// </summary>
        private void SetOverrideCenterPointDatabaseConnectionString()
        {
            if (string.IsNullOrEmpty(_overrideCPDBConnectionString) == false)
            {
                m_sCenterpointConnectionString = _overrideCPDBConnectionString;
                m_sCenterpointDatabase = string.Empty;
                // A string that SqlConnectionStringBuilder cannot parse still becomes the
                // connection string, with the database name left empty.
                try
                {
                    SqlConnectionStringBuilder oConStringBuilder = new SqlConnectionStringBuilder(_overrideCPDBConnectionString);
                    m_sCenterpointDatabase = oConStringBuilder.InitialCatalog;
                }
                catch
                {
                    // intentionally ignoring exceptions here so app can still connect with requested value of _overrideCPDBConnectionString
                }
            }
        }

    }

    /// <summary>
    /// Holds development-fund rules read from configuration and computes the credit for a quote
    /// from the discount its eligible lines actually carry.
    /// </summary>
    public class DevelopmentFundDiscountPricingSettings
    {
        /// <summary>
        /// One rule row. BusinessSegment -1 is a wildcard, and MarketSegment is stored wrapped in
        /// commas, with ALL as its wildcard.
        /// </summary>
        public struct DevFundSettingsStruct
        {
            public int BusinessSegment;
            public string MarketSegment;
            public string AccountStatus;
            public double MinimumDiscountPct;
            public double MaximumDiscountPct;
            public double ReimbursementPct;
            public double MaximumBACPrice;
        }

        private List<DevFundSettingsStruct> oDevFundStructList;
        const string MANUFACTURER_TOUCHUP_PAINT = "0CAW0000";

        public DevelopmentFundDiscountPricingSettings()
        {
            oDevFundStructList = new List<DevFundSettingsStruct>();
        }

        /// <summary>
        /// Reads one rule per child element. A child missing any of the seven elements, or holding
        /// a value that fails to parse, is skipped without notice, so a bad row simply never
        /// matches.
        /// </summary>
        public DevelopmentFundDiscountPricingSettings(XmlNode node)
            : this()
        {
            XmlNode businessSegmentNode, marketSegmentNode, accountStatusNode, minDiscountPctNode, maxDiscountPctNode, reimbursementPctNode, maxBACPrice;
            foreach (XmlNode settingNode in node.ChildNodes)
            {
                businessSegmentNode = settingNode.SelectSingleNode("BusinessSegment");
                marketSegmentNode = settingNode.SelectSingleNode("MarketSegment");
                accountStatusNode = settingNode.SelectSingleNode("AccountStatus");
                minDiscountPctNode = settingNode.SelectSingleNode("MinimumDiscountPercentage");
                maxDiscountPctNode = settingNode.SelectSingleNode("MaximumDiscountPercentage");
                reimbursementPctNode = settingNode.SelectSingleNode("ReimbursementPercentage");
                maxBACPrice = settingNode.SelectSingleNode("MaximumBACPrice");
                try
                {
                    if (businessSegmentNode != null && marketSegmentNode != null && accountStatusNode != null && minDiscountPctNode != null
                        && maxDiscountPctNode != null && reimbursementPctNode != null && maxBACPrice != null)
                    {
                        DevFundSettingsStruct devFundSettings = new DevFundSettingsStruct();
                        devFundSettings.BusinessSegment = int.Parse(businessSegmentNode.InnerText);
                        // Wrapping the list in commas lets lookups match whole entries only. For
                        // example, "RES,COM" becomes ",RES,COM,", so a search for ",COM," finds it
                        // but a search for ",CO," does not.
                        devFundSettings.MarketSegment = "," + marketSegmentNode.InnerText + ",";
                        devFundSettings.AccountStatus = accountStatusNode.InnerText;
                        // double.Parse uses the current culture, so the decimal separator in the
                        // XML must match the machine's culture.
                        devFundSettings.MinimumDiscountPct = double.Parse(minDiscountPctNode.InnerText);
                        devFundSettings.MaximumDiscountPct = double.Parse(maxDiscountPctNode.InnerText);
                        devFundSettings.ReimbursementPct = double.Parse(reimbursementPctNode.InnerText);
                        devFundSettings.MaximumBACPrice = double.Parse(maxBACPrice.InnerText);
                        oDevFundStructList.Add(devFundSettings);
                    }
                    else
                    {
                        // Sends incomplete rows through the same skip path as unparsable ones.
                        throw new Exception();
                    }
                }
                catch
                {
                    continue; // there was missing or unparsable data, move on to the next setting
                }
            }
        }

        /// <summary>
        /// Returns null when no row matches. Every row's business segment, market segment and
        /// account status must all match, where the first two may be wildcards. A wildcard match is
        /// kept but the scan goes on, so a later wildcard row replaces an earlier one. The first
        /// row that matches on both specific segments stops the scan and wins.
        /// </summary>
        public DevFundSettingsStruct? GetDevFundSettings(int busSeg, string markSeg, string accountStatus)
        {
            DevFundSettingsStruct? returnSettings = null;
            // Wraps the value the same way the stored list is wrapped, so Contains compares whole
            // comma-separated entries.
            markSeg = "," + markSeg + ",";

            foreach (DevFundSettingsStruct devFundSetting in oDevFundStructList)
            {
                if (devFundSetting.BusinessSegment == busSeg || devFundSetting.BusinessSegment == -1) //if specific business segment or wildcard
                {
                    if (devFundSetting.MarketSegment.Contains(markSeg) || devFundSetting.MarketSegment.Contains(",ALL,")) //if specific market segment or wildcard
                    {
                        // Account status is compared exactly and is case-sensitive, with no
                        // wildcard.
                        if (devFundSetting.AccountStatus == accountStatus)
                        {
                            returnSettings = devFundSetting;
                            if(devFundSetting.BusinessSegment != -1 && !devFundSetting.MarketSegment.Contains(",ALL,")) //exact match, we're done
                                break;
                        }
                    }
                }
            }   
            
            return returnSettings;
        }

        /// <summary>
        /// Convenience overload for callers that only need the credit and the error text. All the
        /// other outputs are discarded.
        /// </summary>
        public static decimal CalculateDevFundTotalCredit(clsApplicationConfiguration oAppConfig, clsQuotation oQuote, out string error)
        {
            error = string.Empty;
            int busSeg;
            string markSeg, accountStatus;
            double minimumDiscountPercent, maximumDiscountPercent, reimbursementPercent;
            return CalculateDevFundTotalCredit(oAppConfig, oQuote, out busSeg, out markSeg, out accountStatus, out error, out minimumDiscountPercent, out maximumDiscountPercent, out reimbursementPercent);
        }

        /// <summary>
        /// Returns 0 and sets error whenever a required input is missing. It also returns 0 with an
        /// empty error when the quote's dealer cost exceeds the rule's MaximumBACPrice. The out
        /// parameters report the segment, status and percentages that were used, with the
        /// percentages as fractions. Callers can show them even on failure, because they are reset
        /// first.
        /// </summary>
        public static decimal CalculateDevFundTotalCredit(clsApplicationConfiguration oAppConfig, clsQuotation oQuote, out int busSeg, out string markSeg, out string accountStatus, out string error, out double minimumDiscountPercent, out double maximumDiscountPercent, out double reimbursementPercent)
        {
            decimal returnAmount = 0.0M;
            double totalBeforeDiscount = 0;
            double totalAfterDiscount = 0;
            double currentDiscountPercentage = 0;
            double dBelowPayoutAmount;
            double dAbovePayoutAmount;

            busSeg = -1;
            markSeg = string.Empty;
            accountStatus = string.Empty;
            error = string.Empty;
            minimumDiscountPercent = 0.0;
            maximumDiscountPercent = 0.0;
            reimbursementPercent = 0.0;

            XmlDocument quoteHeaderXML = new XmlDocument();
            // The header XML must contain both the BusinessSegmentID and MarketSegment nodes. If
            // either node is absent, SelectSingleNode returns null and reading InnerText throws.
            quoteHeaderXML.LoadXml(oQuote.QuoteHeader.QuoteHeaderXML);
            // A business segment that is not a number is treated the same as one that is missing.
            if (!int.TryParse(quoteHeaderXML.SelectSingleNode("QuoteHeaderXML/QuoteHeaderData/QuoteHeader/customcontrol/CustomQuoteHeader/BusinessSegmentID").InnerText, out busSeg))
                busSeg = -1;
            XmlNode marketSegmentNode = quoteHeaderXML.SelectSingleNode("QuoteHeaderXML/QuoteHeaderData/QuoteHeader/customcontrol/CustomQuoteHeader/MarketSegment");

            markSeg = marketSegmentNode.InnerText;
            accountStatus = oQuote.Opportunity.AccountStatus;

            if (oQuote.LineItemMasters.Count < 1 || busSeg == -1 || markSeg == String.Empty || string.IsNullOrEmpty(accountStatus))
            {
                error = "A business segment, market segment or current/prospective customer flag are missing, or no line items have been added to the quote. The calculation cannot be done without this information.";
                return 0.0M;
            }

            // PriceAdjustmentFactor is the divisor used in the list total below, so zero has to be
            // rejected here.
            if (oQuote.PriceAdjustmentFactor == 0)
            {
                error = "There is no price adjustment factor on this quote.  Development fund calculation cannot be done without this information.";
                return 0.0M;
            }

            DevFundSettingsStruct? oDevFundData = null;
            if (oAppConfig.DevFundSettings != null)
                oDevFundData = oAppConfig.DevFundSettings.GetDevFundSettings(busSeg, markSeg, accountStatus);
            if (!oDevFundData.HasValue)
            {
                error = "There are no discount percentages specified for the current combination of business segment, market segment, and current/prospective customer flag. The calculation cannot be done without this information.";
                return 0.0M;
            }

            // The configuration stores whole percentages. For example, 15 becomes 0.15 so it can
            // be compared with the ratio computed below.
            minimumDiscountPercent = oDevFundData.Value.MinimumDiscountPct / 100;
            maximumDiscountPercent = oDevFundData.Value.MaximumDiscountPct / 100;
            reimbursementPercent = oDevFundData.Value.ReimbursementPct / 100;
            double maxBACPrice = oDevFundData.Value.MaximumBACPrice;

            // No credit when the total dealer cost on the quote exceeds the maximum BAC price
            if (maxBACPrice > 0)
            {
                var totalCost = 0.0;
                foreach (clsLineItemMaster oLineItemMaster in oQuote.LineItemMasters)
                    foreach (clsLineItem oLineItem in oLineItemMaster.LineItems)
                        totalCost += oLineItem.DealerPrice * oLineItem.POLineItem.OrderQty;

                if (totalCost > maxBACPrice)
                    return 0.0M; // DFD Credit of $0
            }


            // The queue is drained after each master is filled, so every line is tied to the
            // master it was enqueued under. GetNetPriceForDevFundCalculation needs that master for
            // its quantity multiplier.
            Queue<clsLineItem> myLineItemQueue = new Queue<clsLineItem>();
            foreach (clsLineItemMaster oLineItemMaster in oQuote.LineItemMasters)
            {
                foreach (clsLineItem oLineItem in oLineItemMaster.LineItems)
                    EnqueueThisLineAndAllOfItsChildren(oLineItem, myLineItemQueue);
                while (myLineItemQueue.Count > 0)
                {
                    clsLineItem oLineItem = myLineItemQueue.Dequeue();
                    if (ShouldLineBeUsedForDevFundCalculation(oLineItem, true))
                    {
                        // Rebuilds a pre-discount figure from dealer cost. For example, a dealer
                        // price of 40 with a quantity of 3 and a factor of 1.2 gives 40 × 3 / 1.2
                        // × 2 = 200.
                        totalBeforeDiscount += (double)(((oLineItem.DealerPrice * oLineItem.POLineItem.OrderQty) / oQuote.PriceAdjustmentFactor) * 2.0);
                        totalAfterDiscount += GetNetPriceForDevFundCalculation(oLineItemMaster, oLineItem, oQuote.QuoteType, oQuote.MarkupType);
                    }
                }
            }

            // Guards the division below. Zero means no line passed
            // ShouldLineBeUsedForDevFundCalculation.
            if (totalBeforeDiscount <= 0)
            {
                error = "There are no lines on the quote that are eligible for discount pricing.";
                return 0.0M;
            }
            else
                currentDiscountPercentage = (totalBeforeDiscount - totalAfterDiscount) / totalBeforeDiscount;

            // dBelowPayoutAmount pays only on the discount above the minimum and is never
            // negative. It becomes the result only when the uncapped figure below turns negative,
            // in which case it is 0.
            if (currentDiscountPercentage >= minimumDiscountPercent)
                dBelowPayoutAmount = (currentDiscountPercentage - minimumDiscountPercent) * totalBeforeDiscount * reimbursementPercent;
            else
                dBelowPayoutAmount = 0;
            // The payout is capped at the maximum discount. With a minimum of 10%, a maximum of
            // 20%, reimbursement of 50% and a list total of 1000: a net of 850 is a 15% discount
            // and pays (0.15 − 0.10) × 1000 × 0.5 = 25. A net of 750 is 25%, which is capped and
            // pays (0.20 − 0.10) × 1000 × 0.5 = 50. A net of 950 is 5%, which gives a negative
            // figure, so the credit is 0.
            if (currentDiscountPercentage > maximumDiscountPercent)
                dAbovePayoutAmount = (maximumDiscountPercent - minimumDiscountPercent) * totalBeforeDiscount * reimbursementPercent;
            else
                dAbovePayoutAmount = (currentDiscountPercentage - minimumDiscountPercent) * totalBeforeDiscount * reimbursementPercent;

            if (dAbovePayoutAmount < 0)
                returnAmount = Convert.ToDecimal(dBelowPayoutAmount);
            else
                returnAmount = Convert.ToDecimal(dAbovePayoutAmount);

            return returnAmount;
        }

        /// <summary>
        /// Depth-first, pre-order: each parent is added before its children, and the whole subtree
        /// is added recursively.
        /// </summary>
        public static void EnqueueThisLineAndAllOfItsChildren(clsLineItem lineItem, Queue<clsLineItem> queue)
        {
            queue.Enqueue(lineItem);
            foreach (clsLineItem childLine in lineItem.LineItems)
            {
                EnqueueThisLineAndAllOfItsChildren(childLine, queue);
            }
        }
        /// <summary>
        /// Returns an empty string for configurator types that are not mapped, and for individual
        /// products other than touch-up paint. An empty result excludes the line from the
        /// development-fund calculation.
        /// </summary>
        public static string TranslateToDisplayType(clsLineItem oLI)
        {
            string returnValue = "";
            switch (oLI.ConfiguratorType)
            {
                case ConfiguratorTypes.Product:
                    // For products, the unit type itself is used as the display text.
                    returnValue = oLI.UnitType; // Same as what comes out of UnitTypes.GetDisplayType(oLI.UnitType)
                    break;
                case ConfiguratorTypes.ElvovioCat:
                    returnValue = "Elvovio Cat";
                    break;
                case ConfiguratorTypes.BranchCat:
                    returnValue = "Branch Cat";
                    break;
                case ConfiguratorTypes.PartsFee:
                    // The same PartsFee type displays differently depending on whether an internal
                    // user created the line.
                    if (oLI.CreatedByInternalUser)
                        returnValue = "Elvovio Fee";
                    else
                        returnValue = "Manual";
                    break;
                case ConfiguratorTypes.FreeformLine:
                    returnValue = "Value Add";
                    break;
                case ConfiguratorTypes.IndividualProduct:
                    if (oLI.ProductCode == MANUFACTURER_TOUCHUP_PAINT)
                        returnValue = "Color";
                    break;
                case ConfiguratorTypes.Trim:
                    break;
                case ConfiguratorTypes.Parts:
                    break;
                case ConfiguratorTypes.Hardware:
                    break;
                case ConfiguratorTypes.IndividualProduct_CP:
                    break;
            }
            return returnValue;
        }

        /// <summary>
        /// A line qualifies only when it is not canceled, not deleted, has a non-zero Number, is
        /// shippable or numbered -1, and has a display type. With forCustomerSpecificProduct set,
        /// it must also have a positive Number, which excludes the -1 lines that the shippable test
        /// let through.
        /// </summary>
        public static bool ShouldLineBeUsedForDevFundCalculation(clsLineItem lineItem, bool forCustomerSpecificProduct)
        {
            string lineType = DevelopmentFundDiscountPricingSettings.TranslateToDisplayType(lineItem);

            if (lineItem.Canceled == CanceledStatus.False &&
                lineItem.Deleted == false &&
                lineItem.Number != 0 &&
                (lineItem.POLineItem.Shippable || lineItem.Number == -1) &&
                (!string.IsNullOrEmpty(lineType)))
            {
                if (forCustomerSpecificProduct == false)
                {
                    return true;
                }
                else if (lineItem.Number > 0)
                {
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Free-form lines are multiplied by the master quantity as well, because their children
        /// are rolled up under the master. Every other type uses only the line's own quantity.
        /// </summary>
        public static double GetBranchListPriceForDevFundCalculation(clsLineItemMaster lineItemMaster, clsLineItem lineItem)
        {
            //get the amount to calculate on, which is customer extended price, * line item qty (only for custom prod)
            if (lineItem.ConfiguratorType == ConfiguratorTypes.FreeformLine)
                return lineItem.CustomerListPrice * lineItem.Quantity * lineItemMaster.Quantity; //since the line items of custom products are rolled up, we need to account for multipliers
            else
                return lineItem.CustomerListPrice * lineItem.Quantity; //we will get customer extended price at the end of the IF
        }

        /// <summary>
        /// Returns the discounted extended price for one line. Free-form lines are scaled by the
        /// master quantity. Other lines are returned as they are, unless their extended price
        /// equals the list price computed by GetBranchListPriceForDevFundCalculation.
        /// </summary>
        public static double GetNetPriceForDevFundCalculation(clsLineItemMaster lineItemMaster, clsLineItem lineItem, QuoteTypes QuoteType, MarkupTypes MarkupType)
        {
            if (lineItem.ConfiguratorType == ConfiguratorTypes.FreeformLine)
                return lineItem.CustomerExtendedPrice * lineItemMaster.Quantity; //since the line items of custom products are rolled up, we need to account for multipliers
            else
            {
                double amountToUse = lineItem.CustomerExtendedPrice;

                //if the discount % on the line has been applied twice, the customer extended price amount would just equal the unit cost * line item qty, so work backwards to remove the discount %
                if (lineItem.CustomerExtendedPrice == DevelopmentFundDiscountPricingSettings.GetBranchListPriceForDevFundCalculation(lineItemMaster, lineItem))
                {
                    double discountPct = 0;
                    //recalcuate discount - find greatest discount on line or parent line
                    Queue<clsLineItem> myLineItemQueue = new Queue<clsLineItem>();
                    foreach (clsLineItem rootLine in lineItemMaster.LineItems)
                        DevelopmentFundDiscountPricingSettings.EnqueueThisLineAndAllOfItsChildren(rootLine, myLineItemQueue);
                    foreach (clsLineItem oLineItem in myLineItemQueue)
                    {
                        // Two-step quotes take their percentage from the two-step markup field,
                        // and all other quote types from the regular one.
                        double thisLine = QuoteType == QuoteTypes.TwoStep ? oLineItem.TwoStepMarkupPct : oLineItem.MarkupPct;
                        if (thisLine > discountPct)
                            discountPct = thisLine;
                    }
                    // Converts the largest percentage into a multiplier. With 0.1, a Down markup
                    // gives 1.1 and any other markup type gives 0.9.
                    if (MarkupType == MarkupTypes.Discount)
                        discountPct += 1.0;
                    else
                        discountPct = 1.0 - discountPct;
                    // A multiplier of 0, which comes from a percentage of exactly 1 on a non-Down
                    // markup, leaves the amount unchanged rather than zeroing it.
                    if (discountPct != 0)
                        amountToUse = amountToUse * discountPct;
                }
                return amountToUse;
            }
        }
    }

    /// <summary>
    /// Each flag stays false unless its element is present and parses as true or false. A missing
    /// or invalid value leaves it false.
    /// </summary>
    public class DataSyncConfiguration
    {
        public bool SyncQuoteHeaderFieldDataToERP { get; private set; }

        public bool SyncUserMasterDataToERP { get; private set; }

        public bool SyncClientDataToERP { get; private set; }

        public bool SyncDiscountsAndChargesDataToERP { get; private set; }

        public DataSyncConfiguration()
        {
            
        }

        public DataSyncConfiguration(XmlNode dataSyncNode)
        {
            bool boolVariable;

            XmlNode syncQuoteHeaderToErpNode = dataSyncNode.SelectSingleNode("SyncQuoteHeaderFieldDataToERP");
            if (syncQuoteHeaderToErpNode != null && bool.TryParse(syncQuoteHeaderToErpNode.InnerText, out boolVariable))
            {
                SyncQuoteHeaderFieldDataToERP = boolVariable;
            }

            XmlNode syncUserMasterToErpNode = dataSyncNode.SelectSingleNode("SyncUserMasterDataToERP");
            if (syncUserMasterToErpNode != null && bool.TryParse(syncUserMasterToErpNode.InnerText, out boolVariable))
            {
                SyncUserMasterDataToERP = boolVariable;
            }

            XmlNode syncClientToErpNode = dataSyncNode.SelectSingleNode("SyncClientDataToERP");
            if (syncClientToErpNode != null && bool.TryParse(syncClientToErpNode.InnerText, out boolVariable))
            {
                SyncClientDataToERP = boolVariable;
            }

            XmlNode syncDiscountsAndChargesToErpNode = dataSyncNode.SelectSingleNode("SyncDiscountsAndChargesDataToERP");
            if (syncDiscountsAndChargesToErpNode != null && bool.TryParse(syncDiscountsAndChargesToErpNode.InnerText, out boolVariable))
            {
                SyncDiscountsAndChargesDataToERP = boolVariable;
            }
        }

    }

    /// <summary>
    /// UseProductionBuilder defaults to false. A filter option stays null when its element is
    /// missing or empty.
    /// </summary>
    public class ProductionBuilderConfiguration
    {
        public bool UseProductionBuilder { get; set; }

        public string FilterOption1 { get; set; }

        public string FilterOption2 { get; set; }

        public string FilterOption3 { get; set; }

        public string FilterOption4 { get; set; }

        public ProductionBuilderConfiguration()
        {
            UseProductionBuilder = false;
        }

        public ProductionBuilderConfiguration(XmlNode configNode)
        {
            bool bolValue;

            XmlNode useProductionBuilderNode = configNode.SelectSingleNode("UseProductionBuilder");
            if (useProductionBuilderNode != null && bool.TryParse(useProductionBuilderNode.InnerText, out bolValue))
            {
                UseProductionBuilder = bolValue;
            }

            XmlNode filterOption1Node = configNode.SelectSingleNode("FilterOption1");
            if (filterOption1Node != null && !string.IsNullOrEmpty(filterOption1Node.InnerText))
            {
                FilterOption1 = filterOption1Node.InnerText;
            }

            XmlNode filterOption2Node = configNode.SelectSingleNode("FilterOption2");
            if (filterOption2Node != null && !string.IsNullOrEmpty(filterOption2Node.InnerText))
            {
                FilterOption2 = filterOption2Node.InnerText;
            }

            XmlNode filterOption3Node = configNode.SelectSingleNode("FilterOption3");
            if (filterOption3Node != null && !string.IsNullOrEmpty(filterOption3Node.InnerText))
            {
                FilterOption3 = filterOption3Node.InnerText;
            }

            XmlNode filterOption4Node = configNode.SelectSingleNode("FilterOption4");
            if (filterOption4Node != null && !string.IsNullOrEmpty(filterOption4Node.InnerText))
            {
                FilterOption4 = filterOption4Node.InnerText;
            }
        }
    }

}
