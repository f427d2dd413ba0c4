namespace WeltaRia
{
    /// <summary>
    /// ApplyFrameSizeForPKTesting function
    /// </summary>
    public class ApplyFrameSizeForPKTestingParams
    {
        #region Public Properties

        /// <summary>
        /// Frame width
        /// </summary>
        public float FrameWidthToApply { get; set; }

        /// <summary>
        /// Frame height
        /// </summary>
        public float FrameHeightToApply { get; set; }

        /// <summary>
        /// Source WindowGroup
        /// </summary>
        public AWindowGroup SourceWindowgroup { get; set; }

        /// <summary>
        /// Target Windowset
        /// </summary>
        public AWindowset TargetWindowset { get; set; }
        
        /// <summary>
        /// Target window
        /// </summary>
        public AWindow TargetWindow { get; set; }

        #endregion ctor
        /// <summary>
        /// Width, height and targets are all set by the caller; the floats start at zero until
        /// assigned.
        /// </summary>
        public ApplyFrameSizeForPKTestingParams()
        {
        }
    }
}
