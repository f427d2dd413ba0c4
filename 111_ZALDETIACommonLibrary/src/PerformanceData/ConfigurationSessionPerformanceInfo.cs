using System;

namespace ZALDETIA.CommonLibrary.PerformanceData
{
    /// <summary>
    /// Timestamps for one configurator session. Unset DateTime properties hold DateTime.MinValue,
    /// since no constructor sets them.
    /// </summary>
    [Serializable]
    public class ConfigurationSessionPerformanceInfo
    {
        #region Properties

        public Guid ConfigurationSessionID { get; set; }
        public ConfiguratorTypes ConfiguratorType { get; set; }

        /// <summary>
        /// When the configurator was first launched
        /// </summary>
        public DateTime ConfiguratorLaunchedTime { get; set; }
        /// <summary>
        /// When the configurator showed "Configuration Completed" on "Summary and Final Results" page
        /// </summary>
        public DateTime ConfigurationFinishedTime { get; set; }
        /// <summary>
        /// When the last selection was answered that resulted in only 1 model in the Selected-Models list
        /// </summary>
        public DateTime FinalProductSelectionAnswerTime { get; set; }

		/// <summary>
		/// BrandID is nullable, so a session can be recorded without a brand.
		/// </summary>
		public bool UseUXConfigurator { get; set; }

        public int? BrandID { get; set; }

        #endregion
    }
}
