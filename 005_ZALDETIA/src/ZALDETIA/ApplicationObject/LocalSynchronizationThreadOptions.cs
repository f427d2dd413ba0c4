/*
 * Holds the plan for one background local synchronization run. Categories are kept as bit flags,
 * and the timestamps and success flags from login are stored with them. Login code sets general
 * and client options and adds categories. LocalSynchronizationThread reads them and removes each
 * category once it syncs. ResetSyncOptions returns everything to an empty state so a later run
 * starts clean.
 */
using System;
using System.Collections.Generic;
using WeltaRia.WebCommon;

namespace ZALDETIA.ApplicationObject
{
    public class LocalSynchronizationThreadOptions
    {
        /// <summary>
        /// Bit-flag set: adding ORs a flag in, removing ANDs its complement out, so
        /// Templates|MyFavorites minus Templates leaves MyFavorites, and removing an absent flag
        /// changes nothing.
        /// </summary>
        private LoginSynchronizationCategories m_oLocalSyncCategories;
        /// <summary>
        /// True only after SetGeneralSyncOptions and until the next reset; ShouldCreateThread
        /// depends on it.
        /// </summary>
        private bool m_bHasGeneralOptions;

        public LocalSynchronizationThreadOptions()
        {
            ResetSyncOptions();
        }

        public bool BackgroundSyncSupported { get; private set; }

        public LoginSynchronizationCategories LocalSyncCategories
        {
            get
            {
                return m_oLocalSyncCategories;
            }
            private set
            {
                m_oLocalSyncCategories = value;
            }
        }

        public DateTime UserLastUpdatedServerDate { get; private set; }

        public DateTime SyncStartTime { get; private set; }

        public bool SkipClientSync { get; private set; }

        public bool LoginSyncSuccessful { get; private set; }

        public Dictionary<DateTime, List<Guid>> LastClientSyncDates { get; private set; }

        public bool LoginClientSyncSuccessful { get; private set; }

        /// <summary>
        /// Leaves BackgroundSyncSupported false, which GetCompletedStatus in
        /// LocalSynchronizationThread reports as every category already complete.
        /// </summary>
        public void ResetSyncOptions()
        {
            ResetSyncOptions(false);
        }

        public void ResetSyncOptions(bool backgroundSyncSupported)
        {
            m_bHasGeneralOptions = false;
            BackgroundSyncSupported = backgroundSyncSupported;
            LocalSyncCategories = LoginSynchronizationCategories.None;
            UserLastUpdatedServerDate = DateTime.MinValue;
            SyncStartTime = DateTime.MinValue;
            SkipClientSync = false;
            LoginSyncSuccessful = false;
            // A new empty dictionary, so SyncCategories loops over nothing until
            // SetClientSyncOptions supplies dates.
            LastClientSyncDates = new Dictionary<DateTime, List<Guid>>();
            LoginClientSyncSuccessful = false;
        }

        public void SetGeneralSyncOptions(DateTime userLastUpdatedServerDate, DateTime syncStartTime, bool skipClientSync, bool loginSyncSuccessful)
        {
            UserLastUpdatedServerDate = userLastUpdatedServerDate;
            SyncStartTime = syncStartTime;
            SkipClientSync = skipClientSync;
            LoginSyncSuccessful = loginSyncSuccessful;
            m_bHasGeneralOptions = true;
        }

        public void SetClientSyncOptions(Dictionary<DateTime, List<Guid>> lastClientSyncDates, bool loginClientSyncSuccessful)
        {
            // Keeps the caller's dictionary itself, so later changes the caller makes to it are
            // seen here.
            LastClientSyncDates = lastClientSyncDates;
            LoginClientSyncSuccessful = loginClientSyncSuccessful;
        }

        public void AddSynchronizationCategory(LoginSynchronizationCategories syncCategory)
        {
            m_oLocalSyncCategories |= syncCategory;
        }

        public void RemoveSynchronizationCategory(LoginSynchronizationCategories syncCategory)
        {
            m_oLocalSyncCategories &= ~syncCategory;
        }

        public bool HasDataToSync()
        {
            return (LocalSyncCategories != LoginSynchronizationCategories.None);
        }

        /// <summary>
        /// Requires general options and at least one category; client options are not checked.
        /// </summary>
        public bool ShouldCreateThread()
        {
            return (m_bHasGeneralOptions && HasDataToSync());
        }
    }
}
