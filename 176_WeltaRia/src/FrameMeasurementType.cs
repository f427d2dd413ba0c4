namespace WeltaRia
{
    /// <summary>
    /// Which size of a frame a call size is measured by (GetValidWindowCallSizesForWindowset).
    /// </summary>
    public enum FrameMeasurementType
    {
        FrameSize,
        GlassSize
    }
}
