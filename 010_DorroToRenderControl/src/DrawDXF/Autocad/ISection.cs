/*
 * Contract for a DXF section: its kind plus start and end marker strings.
 */
namespace DorroTo.RenderControl.DrawDXF.Autocad {
    public interface ISection {
        string StartSection { get; set; }
        string EndSection { get; set; }
        EDXFSections SectionType { get; }
    }
}
