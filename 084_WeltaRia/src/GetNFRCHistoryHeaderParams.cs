using System;

namespace WeltaRia
{
    /// <summary>
    /// GetNFRCHistoryHeader parameters
    /// </summary>
    public class GetNFRCHistoryHeaderParams
    {
        #region Public Properties

        /// <summary>
        /// Window
        /// </summary>
        public AWindow SourceWindow { get; set; }

        /// <summary>
        /// Index of window in a windowset
        /// </summary>
        public int WindowIndex { get; set; }

        #endregion ctor
        /// <summary>
        /// WindowIndex starts at zero, the first window, unless the caller sets it.
        /// </summary>
        public GetNFRCHistoryHeaderParams()
        {
        }
    }
}
