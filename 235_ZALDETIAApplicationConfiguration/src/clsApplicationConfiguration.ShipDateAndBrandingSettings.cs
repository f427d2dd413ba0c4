/*
 * Holds a large set of application settings as read-only properties of the partial configuration
 * class, covering quoting, payments, login and passwords, ship-date restrictions, contact-field
 * patterns and tooltips, reports, caching and display labels. Callers can only read them, because
 * each value comes either from an auto-property with a private setter or from a getter over a
 * private backing field, so assignment happens only inside the class itself. A few properties
 * compute their result on each read instead of storing it, such as the setup-charges tab flag and
 * the lower-cased and title-cased retail quote names. Two helpers do real work. One builds an
 * image path and, when branding is on, inserts the brand folder into it. A private static one
 * turns a comma-separated red, green, blue string into a Color.
 */
using System;
using System.Linq;
using System.IO;
using System.Xml.Serialization;
using System.Drawing;
using System.Collections;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.ApplicationConfiguration
{
    public partial class clsApplicationConfiguration : ILoginConfiguration
    {
        /// <summary>
        /// Getter-only wrapper over m_bEnableContractQuoting. There is no setter at all, so the
        /// value changes only through the field, and each read returns the field's current state
        /// with no side effects.
        /// </summary>
        public bool EnableContractQuoting
        {
            get
            {
                return m_bEnableContractQuoting;
            }
        }
        public bool GroupInternalTreeByProjects
        {
            get
            {
                return m_bGroupInternalTreeByProjects;
            }
        }

        public bool ForceQuoteSynchronizationOnLogin
        {
            get
            {
                return m_bForceQuoteSynchronizationOnLogin;
            }
        }

        /// <summary>
        /// Determines if Prefinished/Semifinished options should be visible on the quote window for GS quotes.
        /// </summary>
        public bool UseSelectableProductTypes { get; private set; }

        /// <summary>
        /// Besides its own use, this flag is one of the two inputs to ShowSetupChargesTab. As a
        /// bool auto-property it reads false until the class assigns it, which leaves that tab
        /// depending on SetupCharges alone.
        /// </summary>
        public bool InsuranceCharges { get; private set; }

        /// <summary>
        /// Computed on every read rather than stored: the tab shows if either charge type is on.
        /// The || short-circuits, so InsuranceCharges is only read when SetupCharges is false.
        /// Example: SetupCharges false and InsuranceCharges true gives true; the result is false
        /// only when both are false.
        /// </summary>
        public bool ShowSetupChargesTab
        {
            get
            {
                return this.SetupCharges || this.InsuranceCharges;
            }
        }
        /// <summary>
        /// Each ContactShip...RegEx property holds a pattern as a plain string. Nothing here
        /// compiles or checks it, so a malformed pattern only surfaces where a caller builds a
        /// regular expression from it, and an unassigned one reads as null.
        /// </summary>
        public string ContactShipFirstNameRegEx { get; private set; }

        public string ContactShipLastNameRegEx { get; private set; }

        public string ContactShipAddress1RegEx { get; private set; }

        public string ContactShipAddress2RegEx { get; private set; }

        /// <summary>
        /// The lot, zip, city, county, state and country patterns each have their own string and
        /// are independent of one another, so one can be set while the rest stay null.
        /// </summary>
        public string ContactShipLotRegEx { get; private set; }

        public string ContactShipZipRegEx { get; private set; }

        public string ContactShipCityRegEx { get; private set; }

        public string ContactShipCountyRegEx { get; private set; }

        public string ContactShipStateRegEx { get; private set; }

        public string ContactShipCountryRegEx { get; private set; }

        public string ContactShipEmailRegEx { get; private set; }

        public bool DisplayProjectNameOnQuoteTab { get; private set; }

        public bool EncryptReportingXMLFile
        {
            get
            {
                return m_bEncryptReportingXMLFile;
            }
        }

        public bool CreditCardScannerEnabled
        {
            get
            {
                return m_bCreditCardScannerEnabled;
            }
        }

        /// <summary>
        /// Returned exactly as stored, with no case change, unlike the retail quote names further
        /// down, which are lower-cased on every read.
        /// </summary>
        public string CashDepositsDisplayNameSingular
        {
            get
            {
                return m_sCashDepositsDisplayNameSingular;
            }
        }

        public string CashDepositsDisplayNamePlural
        {
            get
            {
                return m_sCashDepositsDisplayNamePlural;
            }
        }

        public bool ProcessCashDepositsAsPayments
        {
            get
            {
                return m_bProcessCashDepositsAsPayments;
            }
        }

        public bool QuickBooksMerchantServicesIntegration
        {
            get
            {
                return m_bQuickBooksMerchantServicesIntegration;
            }
        }

        public bool DisplayClientCreditBalance
        {
            get
            {
                return m_bDisplayClientCreditBalance;
            }
        }

        public bool UseCreditCardVerificationNumber
        {
            get
            {
                return m_bUseCreditCardVerificationNumber;
            }
        }

        public bool UseCreditCardNameOnCard
        {
            get
            {
                return m_bUseCreditCardNameOnCard;
            }
        }

        public bool EnableCustomProcessWF
        {
            get
            {
                return m_bEnableCustomProcessWF;
            }
        }

        public bool UseClientPOValidation
        {
            get
            {
                return m_bUseClientPOValidation;
            }
        }

        public bool EnableRetentionAndHeldItems
        {
            get
            {
                return m_bEnableRetentionAndHeldItems;
            }
        }

        public bool ShowQuoteShellFolder { get; private set; }

        /// <summary>
        /// An int auto-property with no range check here. Zero or a negative value passes straight
        /// through to whatever reads it, and an unassigned value reads as 0.
        /// </summary>
        public int QuoteShellDownloadCountdown { get; private set; }

        public bool ShowAssociatedUserForSalesRep
        {
            get
            {
                return m_bShowAssociatedUserForSalesRep;
            }
        }

        public bool ShowDefaultSalesRepForClient
        {
            get
            {
                return m_bShowDefaultSalesRepForClient;
            }
        }

        public string AutoLoginFile { get; private set; }

        public string AutoLoginPassword { get; private set; }

        public bool CRMHandoffIntegration { get; private set; }

        public bool ShowLocalLogin
        {
            get
            {
                return m_bShowLocalLogin;
            }
        }

        public bool AllowChangeExpiredPassword
        {
            get
            {
                return m_bAllowChangeExpiredPassword;
            }
        }

        /// <summary>
        /// Internal and external users get separate expiration values from two distinct fields.
        /// These getters apply no default or bounds, so zero or negative values reach callers
        /// unchanged.
        /// </summary>
        public int PasswordExpirationDaysInternal
        {
            get
            {
                return m_iPasswordExpirationDaysInternal;
            }
        }

        public int PasswordExpirationDaysExternal
        {
            get
            {
                return m_iPasswordExpirationDaysExternal;
            }
        }

        /// <summary>A new password keeps the days its old one had left (ChangePassword); off by default.</summary>
        public bool UseProtoTypicalPasswordExpirationRules { get; private set; }

        public int QuoteServerSaveCountdown
        {
            get
            {
                return m_iQuoteServerSaveCountdown;
            }
        }

        public bool AllowNewQuoteWizard { get; private set; }

        public bool AllowSKUFileLookup
        {
            get
            {
                return m_bAllowSKUFileLookup;
            }
        }

        /// <summary>
        /// The location string is handed back as stored. It is not combined with any base path or
        /// checked for existence here.
        /// </summary>
        public string SKUFilesLocation
        {
            get
            {
                return m_sSKUFilesLocation;
            }
        }

        public bool ShowContactsGeneralTab
        {
            get
            {
                return m_bShowContactsGeneralTab;
            }
        }

        public bool DisplaySpecialReportButtons { get; private set; }

        public string SpecialOrderContractSavePath { get; private set; }

        public string SpecialOrderContractExecutable { get; private set; }

        public string EmailIntegrationPrinterName { get; private set; }

        public string EmailIntegrationExecutable { get; private set; }

        public bool ShowTeamMemberField { get; private set; }

        /// <summary>
        /// The drop-ship state and phone patterns come from their own fields, separate from the
        /// ContactShip...RegEx auto-properties, so setting one group does not affect the other.
        /// </summary>
        public string JobDropShipStateRegEx
        {
            get
            {
                return m_sJobDropShipStateRegEx;
            }
        }

        public string JobDropShipPhoneNumberRegEx
        {
            get
            {
                return m_sJobDropShipPhoneNumberRegEx;
            }
        }

        public bool RequestServicesToDetermineButtonsEnabled { get; private set; }

        /// <summary>
        /// Exposed through IReadOnlyList, which offers callers no add or remove members. The
        /// property holds null until the class assigns a list.
        /// </summary>
        public IReadOnlyList<string> CultureSelectionOptions { get; private set; }

        public string NonInvoiceableInstallChargeName
        {
            get
            {
                return m_sNonInvoiceableInstallChargeName;
            }
        }

        public bool InstallChargesNonInvoiceableColumnReadOnly
        {
            get
            {
                return m_bInstallChargesNonInvoiceableColumnReadOnly;
            }
        }

        public string EmailIntegrationPCLFile { get; private set; }

        public string ServiceOrderButtonCaption { get; private set; }

        public string InstallationChargeLabel { get; private set; }


        public bool DeleteExternalQuotesOnThread { get; private set; }

        /// <summary>
        /// Plain int with no lower bound enforced by this class, so 0 or a negative count is
        /// returned as is.
        /// </summary>
        public int DeleteExternalQuotesOnThreadDays { get; private set; }

        public bool DeleteExternalQuotesOnThreadWithErrors { get; private set; }

        public bool UpdateShipDatesOnAppointmentConfirm { get; private set; }

        public bool HidePreferencesCustomerListPriceCodes { get; private set; }

        /// <summary>
        /// Unassigned, this double reads as 0.0, not 1.0, so any product formed with an unassigned
        /// multiplier is 0.
        /// </summary>
        public double DealerListPriceMultiplier { get; private set; }

        public bool EnableQuoteTranslation { get; private set; }

        public bool AddClientIDToClientNameInSearch { get; private set; }

        public bool PrependClientIDToClientNameInSearch { get; private set; }

        public bool AllowParallelismInFindQuote { get; private set; }

        /// <summary>
        /// UseShipDateRestrictions and the ShipDateRestrictionOn... flags below are stored
        /// independently. This class does not combine them, and each reads false until assigned.
        /// </summary>
        public bool UseShipDateRestrictions { get; private set; }

        public bool ShipDateRestrictionOnLeadTimes { get; private set; }

        public bool ShipDateRestrictionOnExclusionDates { get; private set; }

        public bool ShipDateRestrictionOnClientShippingCalendar { get; private set; }

        /// <summary>
        /// The minimum and maximum day offsets are independent properties. Nothing here checks that
        /// the minimum does not exceed the maximum; for example, 10 and 5 would both be returned as
        /// set.
        /// </summary>
        public int ShipDateRestrictionMinShipDateFromTodayDays { get; private set; }

        public int ShipDateRestrictionMaxShipDateFromTodayDays { get; private set; }

        public bool IncludeIncompletePaymentsInTotals { get; private set; }

        public bool ShipDateRestrictionOnInsufficientInventory { get; private set; }

        public bool ShipDateRestrictionOnExceededProductionCapacity { get; private set; }

        public bool RushOverridesShipDateRestrictions { get; private set; }

        public bool GenerateLeadTimeForNonApprovedCustomlines { get; private set; }

        public bool LoadSalesRepsForQuoteSearch { get; private set; }

        public string NewQuoteFromQuoteDisplay { get; private set; }


        public bool ExcludeCancelledLineItemsInInvoiceReport
        {
            get
            {
                return m_ExcludeCancelledLineItemsInInvoiceReport;
            }
        }

        public bool AutoUpdateInstalltionLineTaxes
        {
            get
            {
                return m_AutoUpdateInstalltionLineTaxes;
            }
        }

        /// <summary>
        /// A read-only list of integers. Null, the unassigned default, and an empty list are
        /// different states that callers may need to tell apart.
        /// </summary>
        public IReadOnlyList<int> SOCIntegrationSkipHiddenQuestions { get; private set; }

        public bool DefaultApplicationLoadingImage { get; private set; }

        public bool SendResetPasswordEmailThroughFaxQueue { get; private set; }

        public bool RequireSalesTerritoryForClient { get; private set; }

        public int ResourceScheduleCommandTimeout { get; private set; }

        public bool AlwaysLoginLocally { get; private set; }

        public bool DisplayQuoteNumberOnQuoteTab { get; private set; }

        public bool SuppressAutoLoginFailureMessage { get; private set; }

        public bool ExternalUserAlwaysSaveQuotesLocalOnly { get; private set; }

        public bool AlwaysUploadQuotesToServerOnLogoff { get; private set; }

        public bool DisallowCustomerMarkupForManualLines { get; private set; }

        /// <summary>
        /// The getter returns the field's own list instance each time. Every call hands out the
        /// same object, and any later change the class makes to that field or list is visible to
        /// callers.
        /// </summary>
        public IReadOnlyList<string> LockShippingBranchByBrandWhenExistLineItems
        {
            get
            {
                return m_oLockShippingBranchByBrandWhenExistLineItems;
            }
        }

        public IReadOnlyList<string> DisplayJobSiteDeliveryByBrandWhenExistLineItems
        {
            get
            {
                return m_oDisplayJobSiteDeliveryByBrandWhenExistLineItems;
            }
        }

        public bool CopyDealerPriceToCustomerPriceForManualLines
        {
            get
            {
                return m_CopyDealerPriceToCustomerPriceForManualLines;
            }
        }

        public bool ShowPromotionalCustomerPricing { get; private set; }

        public bool ShowOnlySKUPrice { get; private set; }

        public string SKUPriceColumnName { get; private set; }

        public bool AllowNegativeLIQuantity { get; private set; }

        public bool CustomLineAllowInstallableFlag { get; private set; }

        public string CustomLineInstallableFlagName { get; private set; }

        public bool CustomLineAllowLaborCharge { get; private set; }

        public bool UseCustomerPriceForTaxCodes { get; private set; }

        public bool UseCustomerPriceForCashDeposits { get; private set; }

        public bool AutoCreateSingleLineStockUnits { get; private set; }

        public int LineItemNotesFieldForReleaseScreensShippingInstructions { get; private set; }

        public bool AlwaysUseConfigDefaultTab { get; private set; }

        public bool UseCombinedQuoteAndCustomerSearch { get; private set; }

        public string QuoteArchiveSearchFields { get; private set; }

        public string DefaultTrainingEmail { get; private set; }

        public string TrainingModuleName { get; private set; }

        public bool QBMSBetaMode { get; private set; }

        public bool UseCreditCardAddressInfo { get; private set; }

        public bool DisplayFindQuoteAddressFilters
        {
            get
            {
                return m_DisplayFindQuoteAddressFilters;
            }
        }

        public bool CreateUserInfoFile { get; private set; }

        /// <summary>
        /// A size limit held as an int. Since 0 is also what an unassigned value reads as, a caller
        /// cannot tell a configured 0 from a missing one by value alone.
        /// </summary>
        public int ContactShippingStateAreaSizeLimit { get; private set; }

        /// <summary>
        /// Every field on the contact shipping tab has its own tooltip string. Each is independent
        /// of the others and null until assigned.
        /// </summary>
        public string ContactShippingNameTooltip { get; private set; }

        public string ContactShippingFirstNameTooltip { get; private set; }

        public string ContactShippingLastNameTooltip { get; private set; }

        public string ContactShippingAddress1Tooltip { get; private set; }

        public string ContactShippingAddress2Tooltip { get; private set; }

        public string ContactShippingLotTooltip { get; private set; }

        public string ContactShippingZipTooltip { get; private set; }

        public string ContactShippingCityTooltip { get; private set; }

        public string ContactShippingCountyTooltip { get; private set; }

        public string ContactShippingStateTooltip { get; private set; }

        public string ContactShippingCountryTooltip { get; private set; }

        public string ContactShippingPhoneTooltip { get; private set; }

        public string ContactShippingMobilePhoneTooltip { get; private set; }

        public string ContactShippingFaxTooltip { get; private set; }

        public string ContactShippingCustomerInfoTooltip { get; private set; }

        public string ContactShippingIntegrationIDTooltip { get; private set; }

        public string ContactShippingEmailTooltip { get; private set; }

        public bool DuplicatePONumberIgnoresClientID { get; private set; }

        public string StartPageTabName { get; private set; }

        public bool LeadTimeSkipNonApprovedCustomProcessLines { get; private set; }

        /// <summary>
        /// An int rather than an enum, so no mapping or range check is applied here and any integer
        /// is passed through unchanged.
        /// </summary>
        public int ForceUserMeasurementType { get; private set; }

        public bool ConnectivityTestsVisible { get; private set; }

        /// <summary>
        /// Custom graphics on opening screens
        /// </summary>
        public string GetApplicationBrandingImagesFile(string Path, string File)
        {
            // Only a single leading backslash is removed. Path.Combine returns its second argument
            // alone when that argument is rooted, and on Windows a path starting with a backslash
            // counts as rooted, so without this step Path would be dropped. File must not be null,
            // since StartsWith is called on it.
            if (File.StartsWith("\\"))
            {
                File = File.Substring(1);
            }

            // Without branding this combined path is the result; for example, Path C:\App and File
            // images\logo.png give C:\App\images\logo.png.
            string sRetFile = System.IO.Path.Combine(Path, File);
            if (UseApplicationBranding)
            {
                // The prefix gets a trailing backslash if it lacks one, so it can be inserted as a
                // folder segment. A prefix of BrandA becomes BrandA\, while BrandA\ stays as it
                // is.
                string sBrandPath = ApplicationBrandingPrefix;
                if (!sBrandPath.EndsWith("\\"))
                {
                    sBrandPath += "\\";
                }

                //insert next to images if images directory
                if (sRetFile.Contains("images\\"))
                {
                    // The brand folder goes straight after the first images\ segment, so
                    // C:\App\images\logo.png becomes C:\App\images\BrandA\logo.png. Contains is
                    // case-sensitive, so Images\ does not take this branch, and with nested images
                    // folders only the first occurrence is used.
                    sRetFile = sRetFile.Insert(sRetFile.IndexOf("images\\") + "images\\".Length, sBrandPath);
                }
                //otherwise append before the file name
                else if (sRetFile.Contains("\\"))
                {
                    // Otherwise the brand folder is inserted right after the last backslash, just
                    // before the file name, so C:\App\splash.png becomes C:\App\BrandA\splash.png.
                    // A path with no backslash at all is returned unbranded.
                    sRetFile = sRetFile.Insert(sRetFile.LastIndexOf("\\") + 1, sBrandPath);
                }
            }

            return sRetFile;

        }

        /// <summary>
        /// Parses a comma-separated red,green,blue string into an opaque Color. Trace for 12,34,56:
        /// red is 12, the remainder 34,56 yields green 34, and the final remainder 56 is blue,
        /// giving Color.FromArgb(12, 34, 56) with alpha 255.
        /// </summary>
        private static Color GetColorFromRGBValues(string colorString)
        {
            // Exactly two commas are expected. With fewer, IndexOf returns -1 and Substring(0, -1)
            // throws ArgumentOutOfRangeException. Convert.ToInt32 throws FormatException for
            // non-numeric text but tolerates surrounding spaces, so 12, 34, 56 also parses.
            int iRed = System.Convert.ToInt32(colorString.Substring(0, colorString.IndexOf(",")));
            colorString = colorString.Substring(colorString.IndexOf(",") + 1);

            int iGreen = System.Convert.ToInt32(colorString.Substring(0, colorString.IndexOf(",")));
            colorString = colorString.Substring(colorString.IndexOf(",") + 1);

            // Everything after the second comma is parsed as blue. A fourth component, as in
            // 1,2,3,4, leaves a comma in this text and makes the conversion throw FormatException.
            int iBlue = System.Convert.ToInt32(colorString);

            // FromArgb throws ArgumentException when any component lies outside 0 to 255, for
            // example 300,0,0. The three-argument overload sets alpha to 255.
            return Color.FromArgb(iRed, iGreen, iBlue);

        }

        /// <summary>
        /// Unlike the getter-only properties above, this one has a private setter that writes
        /// through to m_iCheckVersionMessageCountdown. Inside the class, assigning the property and
        /// assigning the field therefore have the same effect; the two countdowns below follow the
        /// same pattern.
        /// </summary>
        public int CheckVersionMessageCountdown
        {
            get
            {
                return m_iCheckVersionMessageCountdown;
            }
            private set
            {
                m_iCheckVersionMessageCountdown = value;
            }
        }

        public int OrderAckMessageCountdown
        {
            get
            {
                return m_iOrderAckMessageCountdown;
            }
            private set
            {
                m_iOrderAckMessageCountdown = value;
            }
        }

        public int PendingBookingMessageCountdown
        {
            get
            {
                return m_iPendingBookingMessageCountdown;
            }
            private set
            {
                m_iPendingBookingMessageCountdown = value;
            }
        }

        public bool DisableGlobalSecurityChanges { get; private set; }

        /// <summary>
        /// Hides the PO Number, TaxExempt, Tax Code, Buyer Country, and Buyer State on New Client creation and Client Details tabs.
        /// If hidden, the Client Price Code field will only show the code and not the description.
        /// </summary>
        /// <value>True if the two step pricing fields should be shown otherwise false.</value>
        public bool EnableTwoStepCompanyPricingFields
        {
            get
            { 
                return m_bEnableTwoStepCompanyPricingFields;
            }
        }

        public bool ClientBillNameNotRequired { get; private set; }

        public bool EnableConfiguratorDiscreteOperationPerformanceExport { get; private set; }

        public bool DisableConnectivityTestPrompt { get; private set; }

        public string ConnectivityTestCompanyEmail { get; private set; }

        public string ConnectivityTestCompanyName { get; private set; }

        public string ConnectivityTestCompanyWebsite { get; private set; }

        public string ConnectivityTestCompanyPhoneNumber { get; private set; }

        public bool HidePKNotes { get; private set; }

        public bool EnablePreloadMasterControl { get; private set; }

        public bool DeleteContactsForDeleteLocalQuotesThread { get; private set; }

        /// <summary>
        /// Holds field names as strings in the order they were stored. Entries are not checked
        /// against any real field here, and duplicates are not removed.
        /// </summary>
        public IReadOnlyList<string> DuplicateClientCheckFields { get; private set; }

        /// <summary>
        /// Read and written through m_eNewQuoteRecordSorting. The private setter stores whatever
        /// value it receives, including one that is not a named member of
        /// NewQuoteRecordSortingEnum, since C# enums accept any value of their underlying type.
        /// </summary>
        public NewQuoteRecordSortingEnum NewQuoteRecordSorting
        {
            get
            {
                return m_eNewQuoteRecordSorting;
            }
            private set
            {
                m_eNewQuoteRecordSorting = value;
            }
        }

        public bool AlwaysShowTotalPrice { get; private set; }

        public string ShipOrderText { get; private set; }

        public bool ShipOrderOptionAllowed { get; private set; }

        public bool ShowAggregateQuoteStatuses { get; private set; }

        public bool PKTestsIncludeSuccessfulTestsAffectsReport
        {
            get
            {
                return m_PKTestsIncludeSuccessfulTestsAffectsReport;
            }
        }

        public bool PKTestsCSVExportErrorsAsDiscreteRows
        {
            get
            {
                return m_PKTestsCSVExportErrorsAsDiscreteRows;
            }
        }

        public bool PKTestsCSVExportIncludeErrorDetails
        {
            get
            {
                return m_PKTestsCSVExportIncludeErrorDetails;
            }
        }

        public bool AllowReEngineerCanceledLines { get; private set; }

        public bool EnableScheduleOVButton { get; private set; }

        public string ScheduleOVButtonLabel { get; private set; }

        public string ScheduleInstallButtonLabel { get; private set; }

        /// <summary>
        /// Count kept as an int with no minimum here; 0 is what callers see when it is unassigned.
        /// </summary>
        public int FullVersionsOfPKInTheCache { get; private set; }

        public string ContactsShippingTabName { get; private set; }

        public string ContactsBillingTabName { get; private set; }

        public bool TwoStepStoresCustomerPricingInExtraFields { get; private set; }

        public bool ServiceOrdersSkipPKUpdate { get; private set; }

        /// <summary>
        /// String to populate the security tooltip on the "Security" tab of the preferences form for external users.
        /// </summary>
        /// <value>The configured label to show for the security tab, or defaulted to "User Security" otherwise</value>
        public string ContractorSecuritySetting { get; private set; }

        public string LineItemHardStopErrorMessage { get; private set; }

        public bool SynchronizeExternalUserDownloadedQuotes { get; private set; }

        public int SynchronizeExternalUserDownloadedQuotesIntervalMinutes { get; private set; }

        public string ProjectTreeToolTip { get; private set; }

        public bool EnablePKConformanceTesting
        {
            get
            {
                return m_EnablePKConformanceTesting;
            }
        }

        public bool DisablePrefinishedEdit { get; private set; }

        public bool SelectBrandOnImportPKTest { get; private set; }

        public bool SaveSelectedReportSettings { get; private set; }

        public bool ShowAssemblyDescription { get; private set; }

        public string CustomIntegrationFilePath { get; private set; }

        /// <summary>
        /// The property shares its name with its type. C# allows this and resolves the name by
        /// context inside the class, so both the type's static members and the property's value
        /// stay reachable.
        /// </summary>
        public AllowVendorIndependentPricingChanges AllowVendorIndependentPricingChanges { get; private set; }

        public bool AllowVendorIndependentCancellations { get; private set; }

        public bool EmailReportsFromLocalMachine { get; private set; }

        public bool PrintButtonDropDownOptionsAvailable { get; private set; }

        public bool JobInfoTabStandardLabelNames { get; private set; }

        public string JobInfoTabName { get; private set; }

        /// <summary>
        /// A read-only list of strings whose order is the order the class stored them in. Nothing
        /// here removes duplicates or validates the names.
        /// </summary>
        public IReadOnlyList<string> SoldToAddressesTabOrder { get; private set; }

        public bool CertificationExpiresEarlyIfPricingExpires { get; private set; }

        public int CertificationExpirationDays { get; private set; }

        public bool InstallationChargesUseMetricUnits { get; private set; }

        public string SystemNameSKU { get; private set; }

        public string SystemNameStockUnit { get; private set; }

        public string StockUnitSearchMessage { get; private set; }

        public int PageSizeForStockUnitSearch { get; private set; }

        public string SystemNameSKUPlural { get; private set; }

        public string SystemNameStockUnitPlural { get; private set; }

        public bool UseProjectOwnerJobInfo { get; private set; }

        public bool AllowDragDropMultipleLineItems { get; private set; }

        /// <summary>
        /// Locked prices will be maintained when re-pricing
        /// and the re-pricing dialog will default to the Email
        /// Quote tab instead of the Print Quote tab.
        /// </summary>
        public bool PriceLockingLocksAllPrices { get; private set; }

        /// <summary>
        /// User configured number of days from the quote creation date to lock the pricing. Null means no locking of pricing
        /// </summary>
        public int? LockPricesForXDaysFromQuoteCreation { get; private set; }

        public bool UseAttributeDisplaySignOffForm { get; private set; }

        public bool AttributeDisplayRoomColumnAfterLineNumber { get; private set; }

        public string TbdPriceString { get; private set; }

        public bool InactiveClientsCanReceiveOrders { get; private set; }

        public bool RestartOrderProcessOnHeldReorder { get; private set; }

        public bool DisableSpecialOrderCheckbox { get; private set; }

        public bool AllowBlankPassword { get; private set; }

        public bool UtilizeSourceLIMForBackorders { get; private set; }

        public bool BypassVerifyLatestPKVersion { get; private set; }

        public bool BypassPKArchiveVerification { get; private set; }

        /// <summary>
        /// Another property with a private setter over a field, m_StoreProjectGridExpansion, so
        /// either name can be used to change it inside the class.
        /// </summary>
        public bool StoreProjectGridExpansion
        {
            get
            {
                return m_StoreProjectGridExpansion;
            }
            private set
            {
                m_StoreProjectGridExpansion = value;
            }
        }

        public bool RestoreCenterpointOnLaunch { get; private set; }

        public bool CheckFirstCharacterOfWarrantyPONumber { get; private set; }

        /// <summary>
        /// Unlike the IReadOnlyList properties, this exposes a mutable List&lt;char&gt;. The
        /// private setter only stops callers from replacing the list; they can still add, remove or
        /// clear characters in it, and every other reader sees those changes.
        /// </summary>
        public List<char> FirstCharacterOfWarrantyPONumberToCheck { get; private set; }

        /// <summary>
        /// A new lower-cased string is built on every read using the current culture's casing
        /// rules; for example, a stored Retail Quote comes back as retail quote. A null backing
        /// field throws NullReferenceException here.
        /// </summary>
        public string SystemNameRetailQuoteSingular
        {
            get
            {
                return m_sSystemNameRetailQuoteSingular.ToLower();
            }
        }

        /// <summary>
        /// Builds on the lower-cased singular rather than on the field. Whatever casing the stored
        /// name had, the ToTitleCase extension always receives all-lower-case text; for a stored
        /// RETAIL QUOTE its input is retail quote.
        /// </summary>
        public string SystemNameRetailQuoteSingularCaps
        {
            get
            {
                return SystemNameRetailQuoteSingular.ToTitleCase();
            }
        }

        /// <summary>
        /// Applies the same lower-casing to m_sSystemNameRetailQuotePlural, with the same
        /// current-culture rules and the same failure on a null field.
        /// </summary>
        public string SystemNameRetailQuotePlural
        {
            get
            {
                return m_sSystemNameRetailQuotePlural.ToLower();
            }
        }

        /// <summary>
        /// Follows the same chain as the singular Caps variant: field, then ToLower, then
        /// ToTitleCase, so each read builds two new strings.
        /// </summary>
        public string SystemNameRetailQuotePluralCaps
        {
            get
            {
                return SystemNameRetailQuotePlural.ToTitleCase();
            }
        }

        public string CustomerIntegrationExtraInformation { get; private set; }

        public string CustomerIntegrationLoggingInformation { get; private set; }

        public bool SkipCopyQuoteScreen { get; private set; }

        public bool ShowCopyQuoteButton { get; private set; }

        public bool ShowAlternateQuoteButton { get; private set; }

        public bool ShowSaveAsButton { get; private set; }

        public bool ShowSendQuoteButton { get; private set; }

        public bool ShowOpenQuoteButton { get; private set; }

        public bool ForcePricingUpdateWhenOpeningQuote { get; private set; }

        public bool ShowUpdatedPricesAfterOpenQuote { get; private set; }

        public bool DefaultNewClientAutoInvoiceOn { get; private set; }

        public bool DefaultNewClientCreditHoldOn { get; private set; }

        public bool DefaultNewClientAutoSendInvoice { get; private set; }

        public bool JobInfoReadOnlyUseCustomCondition { get; private set; }

        public string AddressReplaceTextForBilling { get; private set; }

        /// <summary>
        /// This configurable string will be passed into the Drag Drop Form that can be used when clicking the Instructions button.
        /// The \n will be replaced with the newline character in the code.
        /// </summary>
        public string InstructionsForEnhancedDragAndDropForm { get; private set; }

        /// <summary>
        /// The configured value in miliseconds of the ActiveReports Pdf generation timeout -- defaults to 60,000 (1 minute) if not specified
        /// </summary>
        public int ActiveReportsTimeout { get; private set; }

        public bool OrderHoldQueueDisableQuotesWithPendingHoldRelease { get; private set; }

        /// <summary>
        /// A System.Drawing.Color struct. When unassigned it equals Color.Empty, which compares
        /// unequal to any color built from component values, so callers can test against
        /// Color.Empty to detect that no color was set.
        /// </summary>
        public Color OrderHoldQueueQuotesWithPendingHoldReleaseColor { get; private set; }

        public bool OrderHoldQueueShowClientName { get; private set; }

        /// <summary>
        /// If True, removes the line item preferences button from the toolbar
        /// </summary>
        /// <value>If True, the line item preferences button will NOT be shown</value>
        public bool HideQuoteLineItemsPrefButton { get; private set; }

        /// <summary>
        /// If True, removes the option to create a "projectxx" folder/quote from the "File" menu (but does not remove the option to create an "xx" subproject).
        /// </summary>
        /// <value>If True, the "Create Project folder/quote " option in the "File" menu WILL NOT be shown</value>
        public bool HideFileNewProjectMenuItem { get; private set; }

        public bool HideSaveAllQuotesFileMenuItem { get; private set; }

        public bool GenerateWorkflowTasksForLineItemChildLines { get; private set; }

        public bool EnableInstallChargeFiltering { get; private set; }

        public bool ShowOpportunityIDFieldInQuoteSoldToTab { get; private set; }

        public bool HideAdditionalLinesInAttributeDisplay { get; private set; }

        public bool JobInfoReadOnlyAfterBooking { get; private set; }

        public DevelopmentFundDiscountPricingSettings DevFundSettings { get; private set; }

        public string DevFundCalculationDisclaimer { get; private set; }

        public string DevFundCalculationCheckboxTooltip { get; private set; }

        public bool DisplayBrandNameColumnInCustomProcessWF { get; private set; }
        
        public bool DisplayTerritoryColumnInCustomProcessWF { get; private set; }

        public bool UseLineItemMasterReorderFlag { get; private set; }

        public string ReorderFlagDescriptionBoxToolTip { get; private set; }

        public string ReorderDetailsHelpFile { get; private set; }

        public string TotalGuestPriceLabelText { get; private set; }

        public bool HideHidePricingSummaryButton { get; private set; }

        public bool HideExportButtonOnConsistencyCheck
        {
            get
            {
                return m_bHideExportButtonOnConsistencyCheck;
            }
        }

        public bool RunAndExportReportInSeperateProcess { get; private set; }

        /// <summary>
        /// Text displayed on the select report form's fax button.
        /// </summary>
        /// <value>The configured text or null if not set.</value>
        public string SelectReportFaxButtonLabel { get; private set; }

        public bool AllowExternalCanEditQuoteWithoutRecertifying { get; private set; }

        public string CalculateCustomPricingExternalAppPath { get; private set; }

        public string CalculateCustomPricingExportQuotePath { get; private set; }

        public string CalculateCustomPricingImportDataPath { get; private set; }

        public bool ShowAlternativeCloseQuoteMessage { get; private set; }

        public int ShowToolTipCaptionInMilliSeconds
        {
            get
            {
                return m_iShowToolTipCaptionInMilliSeconds;
            }
        }

        public bool PromptUserBeforeRemoteVendorCall { get; private set; }

        public bool ShowCatalogManagementTool { get; private set; }

        public bool EnableCatalogVersionFilteringRules { get; private set; }

        public bool EnableProductFilterVersionFilteringRules { get; private set; }

        public bool CustomInstallAt { get; private set; }

        public bool BypassSKUUpdateWarnings { get; private set; }

        public bool RapidResponseConditionalPricing { get; private set; }

        public string AlternateQuoteNamePrePend { get; private set; }

        public bool CheckForTranslatedPrefsGlobalChanges
        {
            get
            {
                return m_bCheckforTranslatedPrefsGlobalChanges;
            }
        }

        public bool EmailFromAddressLock { get; private set; }

        /// <summary>
        /// Will show the results from the last Update Pricing button click in the Export PK Test Results
        /// whenever opening a quote (if there needs to be an update, of course)
        /// </summary>
        public bool ShowLastUpdatePKResultsAfterQuoteOpen { get; private set; }

        public bool SyncBrandFilteringBetweenUserAndClient { get; private set; }

        public bool UseBrandFilteringByClient { get; private set; }

        public bool RejectLines { get; private set; }

        public bool ShowUpgraderInApplicationAccess { get; private set; }

        public int MaxPKTestingProcesses { get; private set; }

        public bool SaveLineItemImage { get; private set; }

        /// <summary>
        /// Width and height are separate ints with no link enforced between them, so aspect ratio
        /// and positive sizes depend entirely on the values stored.
        /// </summary>
        public int SaveLineItemImageResolutionWidth { get; private set; }

        public int SaveLineItemImageResolutionHeight { get; private set; }

        public int ServerProcessingImageResolutionWidth { get; private set; }

        public int ServerProcessingImageResolutionHeight { get; private set; }

        public bool ServerProcessingDoNotSaveLineItemMasterImagesToCustomDatabase { get; private set; }

        /// <summary>
        /// Amount by which to scale images for report usage.
        /// </summary>
        /// <value>A float, default is 1.</value>
        /// <remarks>Not part of the nullified-values (configDefaults.xml) yet since the nulified values only contain <see cref="string"/>, <see cref="int"/>, and <see cref="bool"/> value types.</remarks>
        public float ReportImageScalingFactor { get; private set; }

        /// <summary>
        /// Gets the enumeration of the <see cref="QuoteStatus"/> of quotes for which drag-and-drop should be allowed.
        /// </summary>
        /// <value>An <see cref="IEnumerable{T}"/> of the allowed statuses, allow all quote statuses if null.</value>
        /// <remarks>Not part of the nullified-values (configDefaults.xml) since it is a collection.</remarks>
        public IEnumerable<QuoteStatus> DragDropAllowedQuoteStatuses { get; private set; }

        public bool KeepQuoteOpenWithNoLines { get; private set; }

        public int QuotePrintHeaderImageSize { get; private set; }

        public bool ShowCustomerListPriceOnLineItemMaster { get; private set; }

        public bool UniformOVInstallTab { get; private set; }

        /// <summary>
        /// Gets the forgot password URL.
        /// </summary>
        /// <value>The URL to hand to the Forgot Password link label LinkClicked event</value>
        /// <remarks>
        /// If the configured URL contains "mailto:" then the "?Subject=" field will be appended to the end, as
        /// described at https://stackoverflow.com/questions/7084730/what-is-correct-mailto-url-format.
        /// Click RequestPasswordReset_Click() will always request to reset password via email due to this "hack"
        /// </remarks>
        public string ForgotPasswordURL { get; private set; }

        /// <summary>
        /// If set to true quote refresh will be skipped when tab is changed. When set to false quote refresh will be operational
        /// </summary>
        public bool SkipQuoteRefreshOnTabChange { get; private set; }

        /// <summary>
        /// If True allows a machine to be orderable even if unable to communicate with the server
        ///  although you need an established server connection when ordering
        /// </summary>
        /// <remarks>
        /// This has nothing to do with the PK cache, it determines if the machine can create new quotes while offline
        /// </remarks>
        /// <value>If True allows machine to continue to work even though no connection to server can be established, defaults to False</value>
        public bool AllowOffLineOrder { get; private set; }

        public bool AllowUserToIgnoreCacheWriteLocks { get; private set; }

        public bool SaveAndOpenQuoteFromTheCache { get; private set; }

        public bool SaveWorkflowQueueNotifications { get; private set; }

        public int DeleteOldCacheLockTimeInHours { get; private set; }

        public bool ShowPublishVersion { get; private set; }

        public ControlStateEnum ShowNumberOfOrdersFieldOnQuoteStatusTab
        {
            get
            {
                return m_eShowNumberOfOrdersFieldOnQuoteStatusTab;
            }
        }

        public ControlStateEnum ShowFirstOrderDateOnQuoteStatusTab
        {
            get
            {
                return m_eShowFirstOrderDateOnQuoteStatusTab;
            }
        }

        public ControlStateEnum ShowLatestOrderDateOnQuoteStatusTab
        {
            get
            {
                return m_eShowLatestOrderDateOnQuoteStatusTab;
            }
        }

        public bool KeepShowPricingSummarySettingInPreferences
        {
            get
            {
                return m_bKeepShowPricingSummarySettingInPreferences;
            }
        }

        public bool EnableAutoGenerateSentQuoteXMLFile
        {
            get
            {
                return m_bEnableAutoGenerateSentQuoteXMLFile;
            }
        }
        public string AutoGenerateSentXMLFileLabel
        {
            get
            {
                return m_sAutoGenerateSentXMLFileLabel;
            }
        }

        public string QuoteTabPrefix { get; private set; }

        public string SystemNameCustomerIntegrationID { get; private set; }

        public string SystemNameCustomerIntegrationID2 { get; private set; }

        public bool EnableStandardChildQuoteNumbering { get; private set; }

        public string ForceFaxNumberFormatErrorMessage
        {
            get
            {
                return m_sForceFaxNumberFormatErrorMessage;
            }
        }

        public bool UseShippingCalendar { get; private set; }

        /// <summary>
        /// User configured string to display in the red band warning for a new catalog version (shown with a curly brace).
        /// </summary>
        public string NewCatalogVersionReleasedRedBandMessage { get; private set; }

        /// <summary>
        /// When true the machine will load the contact.lot addresses found in the contact's shipping tab.
        /// </summary>
        public bool LoadContactLot { get; private set; }

        public bool OpenUserMachinesDefaultWebBrowser { get; private set; }

        public string CreditCardSecurityReminderMessage { get; private set; }


        /// <summary>
        /// The customer search integration assembly path
        /// </summary>
        /// <value>The full path to the DLL implementing <see cref="ZALDETIA.CommonLibrary.ICustomerSearchIntegration" />.</value>
        public string CustomerSearchIntegrationAssemblyPath { get; private set; }

        /// <summary>
        /// Exposed as IReadOnlyDictionary. Reading an absent key through the indexer throws
        /// KeyNotFoundException, so TryGetValue or ContainsKey is the way to probe it. The getter
        /// returns the field's own instance on every call.
        /// </summary>
        public IReadOnlyDictionary<string, string> PKTestBedBomExceptionTypes
        {
            get
            {
                return m_aPKTestBedBomExceptionTypes;
            }
        }

        public bool AllowUpdatePKOnSpecialOrderApprovedLines { get; private set; }

        public bool EnableShipmentCompletionReportSetup { get; private set; }

        /// <summary>
        /// The translator culture list and TranslatorDefaultCulture are separate values. Nothing
        /// here checks that the default culture appears in the list.
        /// </summary>
        public IReadOnlyList<string> TranslatorCultures { get; private set; }

        public string TranslatorDefaultCulture
        {
            get
            {
                return m_sTranslatorDefaultCulture;
            }
        }

        public bool EnableTranslator
        {
            get
            {
                return m_bEnableTranslator;
            }
        }

        public string SendQuoteButtonText { get; private set; }

        public bool EnableMyFavorites { get; private set; }

        /// <summary>
        /// An int with no upper or lower bound applied here; unassigned, it reads 0.
        /// </summary>
        public int MaxMyFavorites { get; private set; }

        /// <summary>
        /// MyFavoritesName and its singular form are two independent strings. Neither is derived
        /// from the other, unlike the retail quote names, which are lower-cased and title-cased on
        /// each read.
        /// </summary>
        public string MyFavoritesName { get; private set; }

        public string MyFavoritesNameSingular { get; private set; }

    }
}
