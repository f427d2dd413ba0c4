// IPkScriptHistory: an object that keeps a PK script history (MultilevelBom, MultilevelBomList, MultilevelBomPartList,
// MultilevelBomInstructionList; the BOM viewer reads it).
namespace ZALDETIA.CommonLibrary
{
    public interface IPkScriptHistory
    {
        PkScriptHistoryList ScriptHistory { get; set; }
        PkScriptHistoryList GetMergedScriptHistory();
        void AddHistoryEntry(IPkScriptHistoryEntry entry);
    }
}
