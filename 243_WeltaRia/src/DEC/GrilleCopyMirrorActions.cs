namespace WeltaRia.DEC
{
    /// <summary>
    /// This enum is used to check whether Grille are copied or mirrored to unit. 
    /// It will be used while copy mirror useful grille.
    /// </summary>
    public enum GrilleCopyMirrorActions
    {
        /// <summary>
        /// No copy & mirror is processed.
        /// </summary>
        NotSpecified =0,

        /// <summary>
        /// Grille copied to unit.
        /// </summary>
        Copy,

        /// <summary>
        /// Grille mirror to unit.
        /// </summary>
        Mirror
    }
}
