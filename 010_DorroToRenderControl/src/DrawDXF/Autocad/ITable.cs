/*
 * Contract for table objects filled one group code/value pair at a time.
 */
namespace DorroTo.RenderControl.DrawDXF.Autocad {
    public interface ITable {
        ETableCollections Type { get; }
        bool FillTable(GroupCodeValuePair pair);
    }
}
