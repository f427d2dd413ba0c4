/*
 * Declares contracts for molecule diagram elements: a type tag with a bonded parent atom, a circle
 * diameter, and a physical element's name, fill brush, hit test, size, location, bounds and
 * angle-range positioning.
 */
using System;
using System.Drawing;


namespace ZALDETIA.TELDATORDesigner.Controls.MoleculeControls.Elements
{
    /// <summary>
    /// NotSpecified is the first member, so it is the default value of any unassigned MoleculeTypes
    /// field.
    /// </summary>
    public enum MoleculeTypes { NotSpecified, Atom, Electron, Label }
    public interface IMoleculeElement
    {
        MoleculeTypes Type { get; }
        AtomMoleculeElement GetParentBondedAtom();
    }

    public interface IPhysicalCircleMoleculeElement
    {
        float Diameter { get; set; }
    }
    public interface IPhysicalMoleculeElement
    {
        string Name { get; set; }
        Brush FillBrush { get; set; }

        bool IsPointInElement(PointF SourcePoint);
        SizeF GetSize();
        PointF GetLocation();
        RectangleF GetBounds();
        RectangleF GetOverallBounds();

        void AutoPositionElements(float StartAngleRange, float EndAngleRange);
    }
}
