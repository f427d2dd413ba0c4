/*
 * Holds the user-facing message strings for one culture, each exposed as a read-only property. The
 * culture constructor first resets every string to empty through ClearConfig. It then looks for
 * Localizations\<culture>\TranslationStrings.xml, passes it to
 * Encryption.DecryptAndUpdateIPWithXmlTextReader, and feeds each returned name and value pair to
 * ProcessStandardConfigurationSetting, which copies recognized names into the matching field.
 * Strings with no entry stay empty. Adding a message takes four matching edits: a field, its reset
 * in ClearConfig, a property, and a case in the switch.
 */
using System.Collections.Generic;
using System.Linq;
using System.IO;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Security;

namespace ZALDETIA.ApplicationConfiguration
{
    public class TranslationConfiguration
    {
        /// <summary>
        /// Each of these twenty fields is written only by ClearConfig and
        /// ProcessStandardConfigurationSetting, and each field name without its m_ prefix is the
        /// key expected in the translation file.
        /// </summary>
        private string m_CustomerPriceNamePriceSuffix;
        private string m_ManufacturerPrice;
        private string m_ThereAreCurrentlyCountOpenQuotesCloseSomeQuotesThenTryAgain;
        private string m_ThisQuoteIsReadOnly2;
        private string m_YouDoNotHaveEditTemplateSecurityThereforeThisQuoteIsReadOnly;
        private string m_QuoteNotSynchronized;
        private string m_AnUnsavedQuoteHasBeenModifiedWouldYouLikeToSaveYourChanges;
        private string m_TheQuoteCouldNotBeFound;
        private string m_ThisQuoteIsReadOnly;
        private string m_ThisQuoteDependsOnAtLeastPKVersionWhichYouDoNotHave;
        private string m_TheVersionsOfTheQuoteOnTheServerAndClientAreNotSynchronizedItIsPossibleThatTheQuoteIsOutOfDateUpdateTheQuoteToGetTheLatestDataFromTheServerDoYouStillWantToFaxTheQuote;
        private string m_TheAboveQuotesHaveErrorsYouCanViewAndClearTheErrorsByRightClickingOnTheQuote;
        private string m_QuotesErrors;
        private string m_QuotesWithErrors;
        private string m_CreatingNewQuote;
        private string m_InitializingQuoteDetails;
        private string m_QuoteNeedsToBeFullyDownloadedFromTheServerBeforePerformingTheRequestedActionContinue;
        private string m_QuoteHasBeenSentToTheCompletionQueueForShippingItShouldBeProcessedShortly;
        private string m_InvalidNewClientGroupingType;
        private string m_AClientGroupTypeWithTheSameNameAlreadyExistsPleaseRenameTheGroupTypeOrSelectAnExistingTypeFromTheList;

        #region Constructors
        /// <summary>
        /// Sets all twenty fields and the one auto-implemented property to the empty string, so
        /// callers of the culture constructor get empty text rather than null for any message
        /// missing from the file. It must run before the file is read, because entries are applied
        /// on top of these defaults.
        /// </summary>
        private void ClearConfig()
        {
            m_CustomerPriceNamePriceSuffix = string.Empty;
            m_ManufacturerPrice = string.Empty;
            m_ThereAreCurrentlyCountOpenQuotesCloseSomeQuotesThenTryAgain = string.Empty;
            m_ThisQuoteIsReadOnly2 = string.Empty;
            m_YouDoNotHaveEditTemplateSecurityThereforeThisQuoteIsReadOnly = string.Empty;
            m_QuoteNotSynchronized = string.Empty;
            m_AnUnsavedQuoteHasBeenModifiedWouldYouLikeToSaveYourChanges = string.Empty;
            m_TheQuoteCouldNotBeFound = string.Empty;
            m_ThisQuoteIsReadOnly = string.Empty;
            m_ThisQuoteDependsOnAtLeastPKVersionWhichYouDoNotHave = string.Empty;
            m_TheVersionsOfTheQuoteOnTheServerAndClientAreNotSynchronizedItIsPossibleThatTheQuoteIsOutOfDateUpdateTheQuoteToGetTheLatestDataFromTheServerDoYouStillWantToFaxTheQuote = string.Empty;
            m_TheAboveQuotesHaveErrorsYouCanViewAndClearTheErrorsByRightClickingOnTheQuote = string.Empty;
            m_QuotesErrors = string.Empty;
            m_QuotesWithErrors = string.Empty;
            m_CreatingNewQuote = string.Empty;
            m_InitializingQuoteDetails = string.Empty;
            m_QuoteNeedsToBeFullyDownloadedFromTheServerBeforePerformingTheRequestedActionContinue = string.Empty;
            m_QuoteHasBeenSentToTheCompletionQueueForShippingItShouldBeProcessedShortly = string.Empty;
            m_InvalidNewClientGroupingType = string.Empty;
            m_AClientGroupTypeWithTheSameNameAlreadyExistsPleaseRenameTheGroupTypeOrSelectAnExistingTypeFromTheList = string.Empty;
            YouCannotCompleteThisActionBecauseCatalogVersionIsNotAvailable = string.Empty;
        }

        /// <summary>
        /// Default constructor
        /// </summary>
        public TranslationConfiguration()
        {

        }

        /// <summary>
        /// This constructor initializes fields from the localization files of the given culture
        /// </summary>
        /// <param name="culture"></param>
        public TranslationConfiguration(string culture)
        {
            // Only this constructor calls ClearConfig; an instance made with the parameterless
            // constructor returns null from every property.
            ClearConfig();

            // The path is relative, so it resolves against the process's current working
            // directory; for culture "fr-FR" it is Localizations\fr-FR under that directory. If
            // the directory is missing, every string stays empty and no error is raised.
            DirectoryInfo dir = new DirectoryInfo("Localizations\\" + culture);
            if (dir.Exists)
            {
                // These start empty and are replaced through the out parameters of the call below;
                // when no file is found they are never read.
                Dictionary<string, string> changedConfigItems = new Dictionary<string, string>();
                Dictionary<string, string> changedConfigItemSectionMapping = new Dictionary<string, string>();
                // The search pattern has no wildcards, so at most one file, named
                // TranslationStrings.xml, can match.
                FileInfo[] files = dir.GetFiles("TranslationStrings.xml");

                Encryption encryption = new Encryption();

                //get the master config items. files could have been removed. this function only looks for items that are found in the file system
                if (files.Length > 0)
                {
                    // The first argument is an empty file list and the second holds the file that
                    // was found. Reading the file happens inside Encryption, and only
                    // changedConfigItems, a map from setting name to text, is used below.
                    encryption.DecryptAndUpdateIPWithXmlTextReader(new List<FileInfo>(), files.ToList(), out changedConfigItems, out changedConfigItemSectionMapping);
                    //process the translation settings
                    foreach (KeyValuePair<string, string> entry in changedConfigItems)
                    {
                        // Each entry is applied once because dictionary keys are unique; entries
                        // whose names match no case are ignored.
                        ProcessStandardConfigurationSetting(entry.Key, entry.Value);
                    }
                }
            }
        }
        #endregion Constructors

        /// <summary>
        /// Each property returns its field unchanged: empty after the culture constructor when the
        /// file lacks the entry, and null after the parameterless constructor.
        /// </summary>
        public string CustomerPriceNamePriceSuffix
        {
            get
            {
                return m_CustomerPriceNamePriceSuffix;
            }
        }

        public string ManufacturerPrice
        {
            get
            {
                return m_ManufacturerPrice;
            }
        }

        public string ThereAreCurrentlyCountOpenQuotesCloseSomeQuotesThenTryAgain
        {
            get
            {
                return m_ThereAreCurrentlyCountOpenQuotesCloseSomeQuotesThenTryAgain;
            }
        }

        /// <summary>
        /// ThisQuoteIsReadOnly2 and ThisQuoteIsReadOnly are separate keys and fields, loaded
        /// independently, and the same holds for QuotesErrors and QuotesWithErrors.
        /// </summary>
        public string ThisQuoteIsReadOnly2
        {
            get
            {
                return m_ThisQuoteIsReadOnly2;
            }
        }

        public string QuoteNotSynchronized
        {
            get
            {
                return m_QuoteNotSynchronized;
            }
        }

        public string AnUnsavedQuoteHasBeenModifiedWouldYouLikeToSaveYourChanges
        {
            get
            {
                return m_AnUnsavedQuoteHasBeenModifiedWouldYouLikeToSaveYourChanges;
            }
        }

        public string TheQuoteCouldNotBeFound
        {
            get
            {
                return m_TheQuoteCouldNotBeFound;
            }
        }

        public string ThisQuoteIsReadOnly
        {
            get
            {
                return m_ThisQuoteIsReadOnly;
            }
        }

        public string ThisQuoteDependsOnAtLeastPKVersionWhichYouDoNotHave
        {
            get
            {
                return m_ThisQuoteDependsOnAtLeastPKVersionWhichYouDoNotHave;
            }
        }

        public string TheVersionsOfTheQuoteOnTheServerAndClientAreNotSynchronizedItIsPossibleThatTheQuoteIsOutOfDateUpdateTheQuoteToGetTheLatestDataFromTheServerDoYouStillWantToFaxTheQuote
        {
            get
            {
                return m_TheVersionsOfTheQuoteOnTheServerAndClientAreNotSynchronizedItIsPossibleThatTheQuoteIsOutOfDateUpdateTheQuoteToGetTheLatestDataFromTheServerDoYouStillWantToFaxTheQuote;
            }
        }

        public string TheAboveQuotesHaveErrorsYouCanViewAndClearTheErrorsByRightClickingOnTheQuote
        {
            get
            {
                return m_TheAboveQuotesHaveErrorsYouCanViewAndClearTheErrorsByRightClickingOnTheQuote;
            }
        }

        public string QuotesErrors
        {
            get
            {
                return m_QuotesErrors;
            }
        }

        public string YouDoNotHaveEditTemplateSecurityThereforeThisQuoteIsReadOnly
        {
            get
            {
                return m_YouDoNotHaveEditTemplateSecurityThereforeThisQuoteIsReadOnly;
            }
        }

        public string QuotesWithErrors
        {
            get
            {
                return m_QuotesWithErrors;
            }
        }
        public string CreatingNewQuote
        {
            get { return m_CreatingNewQuote; }
        }

        public string InitializingQuoteDetails
        {
            get { return m_InitializingQuoteDetails; }
        }

        public string QuoteNeedsToBeFullyDownloadedFromTheServerBeforePerformingTheRequestedActionContinue
        {
            get
            {
                return m_QuoteNeedsToBeFullyDownloadedFromTheServerBeforePerformingTheRequestedActionContinue;
            }
        }

        public string QuoteHasBeenSentToTheCompletionQueueForShippingItShouldBeProcessedShortly
        {
            get
            {
                return m_QuoteHasBeenSentToTheCompletionQueueForShippingItShouldBeProcessedShortly   ;
            }
        }

        /// <summary>
        /// Unlike the others, this message has no separate field. ClearConfig and the switch both
        /// write it through the private setter, so it follows the same rule of empty first, then
        /// the file's value.
        /// </summary>
        public string YouCannotCompleteThisActionBecauseCatalogVersionIsNotAvailable
        {
            get;
            private set;
        }

        public string InvalidNewClientGroupingType
        {
            get
            {
                return m_InvalidNewClientGroupingType;
            }
        }
        
        public string AClientGroupTypeWithTheSameNameAlreadyExistsPleaseRenameTheGroupTypeOrSelectAnExistingTypeFromTheList
        {
            get
            {
                return m_AClientGroupTypeWithTheSameNameAlreadyExistsPleaseRenameTheGroupTypeOrSelectAnExistingTypeFromTheList;
            }
        }

        /// <summary>
        /// Matches names exactly and case-sensitively, so a key that differs only in case, such as
        /// quotesErrors, is ignored and its property stays empty. The value is stored as given,
        /// with no trimming, so leading or trailing spaces in the file are kept.
        /// </summary>
        private void ProcessStandardConfigurationSetting(string Name, string sValue)
        {
            switch (Name)
            {
                case "CustomerPriceNamePriceSuffix":
                    m_CustomerPriceNamePriceSuffix = sValue;
                    break;
                case "ManufacturerPrice":
                    m_ManufacturerPrice = sValue;
                    break;
                case "ThereAreCurrentlyCountOpenQuotesCloseSomeQuotesThenTryAgain":
                    m_ThereAreCurrentlyCountOpenQuotesCloseSomeQuotesThenTryAgain = sValue;
                    break;
                case "ThisQuoteIsReadOnly2":
                    m_ThisQuoteIsReadOnly2 = sValue;
                    break;
                case "YouDoNotHaveEditTemplateSecurityThereforeThisQuoteIsReadOnly":
                    m_YouDoNotHaveEditTemplateSecurityThereforeThisQuoteIsReadOnly = sValue;
                    break;
                case "QuoteNotSynchronized":
                    m_QuoteNotSynchronized = sValue;
                    break;
                case "AnUnsavedQuoteHasBeenModifiedWouldYouLikeToSaveYourChanges":
                    m_AnUnsavedQuoteHasBeenModifiedWouldYouLikeToSaveYourChanges = sValue;
                    break;
                case "TheQuoteCouldNotBeFound":
                    m_TheQuoteCouldNotBeFound = sValue;
                    break;
                case "ThisQuoteIsReadOnly":
                    m_ThisQuoteIsReadOnly = sValue;
                    break;
                case "ThisQuoteDependsOnAtLeastPKVersionWhichYouDoNotHave":
                    m_ThisQuoteDependsOnAtLeastPKVersionWhichYouDoNotHave = sValue;
                    break;
                case "TheVersionsOfTheQuoteOnTheServerAndClientAreNotSynchronizedItIsPossibleThatTheQuoteIsOutOfDateUpdateTheQuoteToGetTheLatestDataFromTheServerDoYouStillWantToFaxTheQuote":
                    m_TheVersionsOfTheQuoteOnTheServerAndClientAreNotSynchronizedItIsPossibleThatTheQuoteIsOutOfDateUpdateTheQuoteToGetTheLatestDataFromTheServerDoYouStillWantToFaxTheQuote = sValue;
                    break;
                case "TheAboveQuotesHaveErrorsYouCanViewAndClearTheErrorsByRightClickingOnTheQuote":
                    m_TheAboveQuotesHaveErrorsYouCanViewAndClearTheErrorsByRightClickingOnTheQuote = sValue;
                    break;
                case "QuotesErrors":
                    m_QuotesErrors = sValue;
                    break;
                case "QuotesWithErrors":
                    m_QuotesWithErrors = sValue;
                    break;
                case "CreatingNewQuote":
                    m_CreatingNewQuote = sValue;
                    break;
                case "InitializingQuoteDetails":
                    m_InitializingQuoteDetails = sValue;
                    break;
                case "QuoteNeedsToBeFullyDownloadedFromTheServerBeforePerformingTheRequestedActionContinue":
                    m_QuoteNeedsToBeFullyDownloadedFromTheServerBeforePerformingTheRequestedActionContinue = sValue;
                    break;
                case "QuoteHasBeenSentToTheCompletionQueueForShippingItShouldBeProcessedShortly":
                    m_QuoteHasBeenSentToTheCompletionQueueForShippingItShouldBeProcessedShortly = sValue;
                    break;
                case "InvalidNewClientGroupingType":
                    m_InvalidNewClientGroupingType = sValue;
                    break;
                case "AClientGroupTypeWithTheSameNameAlreadyExistsPleaseRenameTheGroupTypeOrSelectAnExistingTypeFromTheList":
                    m_AClientGroupTypeWithTheSameNameAlreadyExistsPleaseRenameTheGroupTypeOrSelectAnExistingTypeFromTheList = sValue;
                    break;
                // This is the only case that writes through a property setter instead of a field.
                case "YouCannotCompleteThisActionBecauseCatalogVersionIsNotAvailable":
                    this.YouCannotCompleteThisActionBecauseCatalogVersionIsNotAvailable = sValue;
                    break;
                default:
                    break;
            }
        }
    }
}
