/*
 * Contract for entities that fill themselves from successive group code/value pairs.
 */
namespace DorroTo.RenderControl.DrawDXF.Autocad {
    public interface IEntity {
        EEntityTypes Type { get; set; }
        bool FillEntity(GroupCodeValuePair pair);
    }
}
