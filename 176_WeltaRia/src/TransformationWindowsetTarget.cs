namespace WeltaRia
{
    /// <summary>
    /// Class used as part of server-side storage of MakeConfiguratorReady2 requests
    /// </summary>
    public class TransformationWindowsetTarget
    {
        /// <summary>
        /// Windowset ID
        /// </summary>
        public int WSID { get; set; }
        /// <summary>
        /// Brand ID to set windowset to
        /// </summary>
        public int BrandID { get; set; }
    }
}
