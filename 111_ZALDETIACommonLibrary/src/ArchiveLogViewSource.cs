// ArchiveLogViewSource: missing from the first commit; written from its callers (121 GetSqlConnection(source), 009 log forms).
namespace ZALDETIA.CommonLibrary
{
    /// <summary>The database whose logs an archive log view reads.</summary>
    public enum ArchiveLogViewSource
    {
        Centerpoint,
        Archive,
        ArchiveCenterpoint,
        Production,
        Warehouse,
        Tablet,
        Calculator,
        Meeting,
        StockUnit
    }
}
