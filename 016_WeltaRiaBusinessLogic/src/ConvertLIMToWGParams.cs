using System;
using System.Collections.Generic;
using WeltaRia.Data;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;

namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// Container class for the parameters of Convertor.ConvertLIMToWindowGroup.
    /// </summary>
    public class ConvertLIMToWGParams
    {
        #region Properties

        //External data access
        public IDataAccess DataAccess { get; set; }

        /// <summary>
        /// These values are set by Reset, which the constructor calls, so a new instance starts
        /// from the same defaults as a reset one.
        /// </summary>
        public bool ScreensRequired { get; set; }

        public bool CheckPKUpdate { get; set; }

        public clsPreferencesList Preferences { get; set; }

        public TQWinAssessmentTypes LoadAssessmentConfiguration { get; set; }

        public WindowGroupContexts Context { get; set; }

        public ConfiguratorTypes? ParentConfiguratorType { get; set; }

        public string PKUpdateMessages { get; set; }

        public bool ForCopy { get; set; }

        public bool ResetIDs { get; set; }

        // this list holds the WindowGroup IDs for the WindowGroups that get created at the top level of the quote (top level refers to non child mulls)
        // example - moving a mull or mull box directly to a quote
        public List<Guid> TopLevelMullWindowGroupIDsToTrack { get; set; }
        /// <summary>
        /// Holds the new IDs of top-level mull window groups that were created.
        /// </summary>
        public List<Guid> NewTopLevelMullWindowGroupIDs { get; set; }

        // This flag is for when the Convertor is used within LoadingDetailsWizard.  Since it is constructing thousands of
        // mullwgs and windowgroups, it doesn't make much sense to constantly realign at each object
        public bool UpdateTheWorld { get; set; }

        #endregion

        #region CTORs
        /// <summary>
        /// Initializes default settings for parameters. Properties may also be set via the object initializer (new ConvertLIMToWGParams(){}) syntax.
        /// </summary>
        public ConvertLIMToWGParams()
        {
            Reset();
        }
        #endregion 

        #region Reset
        /// <summary>
        /// Restores defaults. UpdateTheWorld defaults to true and Context to Quoting.
        /// PKUpdateMessages and the two ID lists are not touched, so they keep their values across
        /// a reset.
        /// </summary>
        public void Reset()
        {
            DataAccess = null;
            ScreensRequired = false;
            CheckPKUpdate = false;
            Preferences = null;
            LoadAssessmentConfiguration = TQWinAssessmentTypes.None;
            Context = WindowGroupContexts.Quoting;
            ParentConfiguratorType = null;
            ForCopy = false;
            UpdateTheWorld = true;
            ResetIDs = false;
        }
        #endregion
    }
}
