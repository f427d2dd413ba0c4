namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// Types of mirroring.
    /// </summary>
    public enum MirroringAlignmentTypes
    {
        /// <summary>
        /// None is 0 and means no mirroring.
        /// </summary>
        None,
        Horizontal,
        Vertical
    }
}
