namespace WeltaRia.Data
{
    /// <summary>Series values of the limitation rows; AnySeries marks a row that applies to every series.</summary>
    public enum ProductSeries
    {
        AnySeries = 0
    }
}
