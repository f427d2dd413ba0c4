/*
 * Contract for block objects built up one group code/value pair at a time.
 */
namespace DorroTo.RenderControl.DrawDXF.Autocad {
    public interface IBlock {
        EBlockEntities Type { get; }
        bool FillBlock(GroupCodeValuePair pair);
    }
}
