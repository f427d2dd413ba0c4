/*
 * Sets up tracking of configuration changes made by the user in the configurator, and later hands
 * the resulting suggestions back to the caller. Requested workflows are first pruned by security
 * points and configuration. A manager is created only if some workflow survives, and suggestions
 * are loaded only for the line-defaults workflow.
 */
using System;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.HelperClasses
{
    public static class UserConfigurationChangesHelper
    {
        /// <summary>
        /// Returns null when no workflow survives validation, and callers must pass that null on.
        /// ProcessUserConfigurationChanges treats null as nothing to do.
        /// </summary>
        public static UserConfigurationChangeManager InitializeUserConfigurationChanges(UserConfigurationChangeWorkflows requestedWorkflows, clsApplicationObject appObject,
            clsQuotation quote, bool forAssessment, Func<UserConfigurationChangeList> getSuggestionsFunction)
        {
            UserConfigurationChangeManager changesManager = null;

            requestedWorkflows = ValidateRequestedWorkflows(requestedWorkflows, appObject, forAssessment);

            if (requestedWorkflows != UserConfigurationChangeWorkflows.None)
            {
                changesManager = new UserConfigurationChangeManager();
                changesManager.InitializeTrackingWorkflows(requestedWorkflows);

                if (requestedWorkflows.HasFlag(UserConfigurationChangeWorkflows.LineDefaults) && quote != null)
                {
                    // Suggestions are fetched only when line defaults survive and a quote exists.
                    // A null function or a null result passes null on to the manager.
                    UserConfigurationChangeList suggestedChanges = getSuggestionsFunction?.Invoke();

                    // Clone the result so the original check for conflicts isn't polluted during the non-suggested portions
                    suggestedChanges = suggestedChanges?.Clone();
                    changesManager.InitializeSuggestedChanges(suggestedChanges);
                }
            }

            return changesManager;
        }

        public static void ProcessUserConfigurationChanges(UserConfigurationChangeManager changesManager, clsApplicationObject appObject,
            clsQuotation quote, Action<UserConfigurationChangeList> updateSuggestionsAction)
        {
            // Does nothing unless a manager, a quote and a callback are all supplied. The callback
            // receives only the line-defaults suggestions.
            if (changesManager != null && quote != null && updateSuggestionsAction != null)
            {
                updateSuggestionsAction(changesManager.GetSuggestedChanges(UserConfigurationChangeWorkflows.LineDefaults));
            }
        }

        /// <summary>
        /// Removes workflow flags one by one with bitwise clears, and leaves the other flags as
        /// they were.
        /// </summary>
        private static UserConfigurationChangeWorkflows ValidateRequestedWorkflows(UserConfigurationChangeWorkflows requestedWorkflow, clsApplicationObject appObject,
            bool forAssessment)
        {
            if (requestedWorkflow != UserConfigurationChangeWorkflows.None)
            {
                // Suggestions has global security restrictions
                if (requestedWorkflow.HasFlag(UserConfigurationChangeWorkflows.LineDefaults) && appObject.User.ValidateSecurity("DisableSettingDefaultOptionsFromConfigurator"))
                {
                    requestedWorkflow &= ~UserConfigurationChangeWorkflows.LineDefaults;
                }

                // Global change workflow is enabled from the configurator by its flag or by global security
                if (requestedWorkflow.HasFlag(UserConfigurationChangeWorkflows.GlobalChange) && !forAssessment && !appObject.AppConfig.EnableGlobalChangeFromConfigurator &&
                    !appObject.User.ValidateSecurity("EnableGlobalChangeFromConfigurator"))
                {
                    requestedWorkflow &= ~UserConfigurationChangeWorkflows.GlobalChange;
                }
            }

            return requestedWorkflow;
        }
    }
}
