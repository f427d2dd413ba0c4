namespace WeltaRia.Data
{
    /// <summary>The columns of the lead time the GetBaseLeadTime procedure returns.</summary>
    internal enum LeadTimeSchema
    {
        LeadTime
    }
}
