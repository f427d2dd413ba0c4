// ArchiveLogViewSource, used by 121 GetSqlConnection(source) and 009 log forms.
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
