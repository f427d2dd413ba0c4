// IPkScriptHistoryEntry: one entry of a PK script history (ScriptHistoryEntry implements it; PkScriptHistoryList holds
// them; the history viewer shows these fields).
using System.Collections.Generic;
using System.Xml;

namespace ZALDETIA.CommonLibrary
{
    public interface IPkScriptHistoryEntry
    {
        string Source { get; set; }
        int? RuleID { get; set; }
        string Action { get; set; }
        int Index { get; set; }
        Dictionary<string, string> AdditionalData { get; }
        IEnumerable<string> SortDataFields(IEnumerable<string> fieldNames);
        XmlNode GetXmlSerialization(XmlNode parentNode);
    }
}
