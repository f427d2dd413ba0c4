using System;
using System.Collections.Generic;
using System.Linq;
using ZALDETIA.CommonLibrary;
using ZALDETIA.HelperClasses;

namespace ZALDETIA.GlobalChanges
{
    /// <summary>
    /// A static class used for the management of data or objects that need to lives throughout the time the program is executing.  The rules for using
    /// this class are quite simple... it lives only as long as the application.  This is necessary for the user configuration changes, since those 
    /// settings can exist across quotes.
    /// 
    /// Note: none of this stuff should be serialized or stored anywhere as a debugging measure for leftover, if nothing else was learned.  This class 
    /// is thread safe because as of the time of writing, it was required for background processing.
    /// 
    /// </summary>
    public static class UserConfigurationChangesSessionData
    {
        /* As of now, the suggestions will expire after:
         * a. If the global changes, user change request right after making a selection, so they can view the changes... the changes are persisted, but the suggestions are cleared (0 count)
         * b. Global changes are run through the assessment rules and touches are changed but the LineItemMasterID does not change... the suggestions are persisted to the new line
         * c. Clicking Finish when exiting the configuration... the changes are dumped
         * Suggestions SHOULD NOT REUINIT TO THE DEFAULT SUGGESTIONS when a tab is switched or a quote is opened!
        */



#region Initialization
        /// <summary>
        /// Initializes all static objects
        /// </summary>
        static UserConfigurationChangesSessionData()
        {
            // The static constructor runs once before first use, so the dictionary and the lock
            // exist before any caller reaches them.
            UserConfigurationChangesSessionData.ConfigurationSuggestions = new Dictionary<Guid, UserConfigurationChangeList>();
            UserConfigurationChangesSessionData.LockObject = new object();
        }
#endregion

#region Local methods and properties
        /// <summary>
        /// Keyed by QuotationID; every read and write is done under LockObject.
        /// </summary>
        private static Dictionary<Guid, UserConfigurationChangeList> ConfigurationSuggestions { get; set; }
        private static object LockObject { get; set; }

        private static UserConfigurationChangeList GetConfigurationSuggestions(Guid quoteID)
        {
            lock (UserConfigurationChangesSessionData.LockObject)
            {
                // The lookup is done under the lock. A quote without an entry gets null.
                if (UserConfigurationChangesSessionData.ConfigurationSuggestions.ContainsKey(quoteID))
                {
                    return UserConfigurationChangesSessionData.ConfigurationSuggestions[quoteID];
                }
            }

            // Don't do anything here!
            // This method can be called multiple times (to check the total of the user workflow) and isn't necessarily a last chance elif/else

            return null;
        }

        /// <summary>
        /// Wrapper for some logic and the lock
        /// </summary>
        /// <param name="quoteID"></param>
        /// <param name="updatedSuggestions"></param>
        private static void UpdateConfigurationSuggestions(Guid quoteID, UserConfigurationChangeList updatedSuggestions)
        {
            lock (UserConfigurationChangesSessionData.LockObject)
            {
                // If the list is null, it has become stale or invalid or is being requested at a time when it doesn't exist
                // (like when going over the 250 line limit)... Anyway, it probably means we can bail.
                if (updatedSuggestions != null)
                {
                    // If there are no pending changes, remove the quote from the session suggestions, otherwise update them
                    if (updatedSuggestions.Count == 0)
                    {
                        UserConfigurationChangesSessionData.ConfigurationSuggestions.Remove(quoteID);
                    }
                    else
                    {
                        // Saving non-empty suggestions for one quote drops every other quote's
                        // entry, so at most one quote has pending suggestions. If quote A holds 2
                        // and quote B then saves 1, only B's 1 remains.
                        UserConfigurationChangesSessionData.ConfigurationSuggestions.Clear(); //We only need them for open quotes
                        UserConfigurationChangesSessionData.ConfigurationSuggestions[quoteID] = updatedSuggestions;
                    }
                }
            }
        }
#endregion


#region Interface for opening up suggestions for editing
        /// <summary>
        /// Retrieves suggested changes.
        /// </summary>
        public static UserConfigurationChangeManager InitializeUserConfigurationChanges(UserConfigurationChangeWorkflows requestedWorkflows,
                                                                                        ApplicationObject.clsApplicationObject appObject, Quotation.clsQuotation quote, bool forAssessment)
        {
            // Internals will handle data ownership and consistency.  For instance, the suggestions for the quote being processed are still
            // loaded when you hand back a list, but any changes they make to the CURRENT list don't count until you call 
            // ProcessUserConfigurationChanges and it actually updates the pending changes. 

            return UserConfigurationChangesHelper.InitializeUserConfigurationChanges(requestedWorkflows, appObject, quote, forAssessment, () =>
            {
                // The lookup runs when the helper invokes this callback, not when this method is
                // entered, so it sees whatever was stored by then.
                return GetConfigurationSuggestions(quote.QuotationID);
            });
        }
#endregion

#region Interface for updating pending stuff

        /// <summary>
        /// When processing is complete, this method saves off the item so it can be retreived again later.  Notice that we can completely empty the suggestions
        /// list if there's no value (e.g., when coming from applying results of global changes).
        /// </summary>
        public static void ProcessUserConfigurationChanges(UserConfigurationChangeManager changesManager, ApplicationObject.clsApplicationObject appObject, Quotation.clsQuotation quote)
        {
            UserConfigurationChangesHelper.ProcessUserConfigurationChanges(changesManager, appObject, quote, (suggestedChanges) =>
            {
                // The helper decides which list to pass. Null, empty and non-empty lists are
                // handled as described in UpdateConfigurationSuggestions.
                UpdateConfigurationSuggestions(quote.QuotationID, suggestedChanges);
            });
        }

        #endregion
    }
}
