namespace ZALDETIA.CommonLibrary
{
    /// <summary>Report types a user's report lookup can be limited to; AllReports applies no filter (clsUser).</summary>
    public enum ReportingSubModules
    {
        AllReports
    }
}
