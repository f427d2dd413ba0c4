using System;
using System.Drawing;
using System.ComponentModel;

namespace ZALDETIA.TELDATORDesigner.Controls.MoleculeControls.Elements {
  /// <summary>
  /// Circular element whose Diameter is the full width; location is the circle's center.
  /// </summary>
  public abstract class APhysicalCircleMoleculeElement : APhysicalMoleculeElement, IPhysicalCircleMoleculeElement {

    #region Private Fields

    private float fSize = 0;

    #endregion

    public APhysicalCircleMoleculeElement()
      : base() {
    }

    public APhysicalCircleMoleculeElement(string NewName)
      : base(NewName) {
    }

    public APhysicalCircleMoleculeElement(string NewName, float NewSize)
      : this(NewName) {
      this.fSize = NewSize;
    } // constructor

    #region IPhysicalCircleMoleculeElement Members
    /// <summary>
    /// A point this far outside the edge still counts as a hit, so points exactly on the rim are
    /// accepted despite float rounding.
    /// </summary>
    public const float POINT_IN_ELEMENT_TESTING_TOLERANCE = 0.001F;

    [DisplayName("Diameter (pm)")]
    public virtual float Diameter {
      get { return fSize; }
      set {
        if (this.fSize != value) {
          this.fSize = value;
          // The notification uses the name "Size", not "Diameter", so listeners must watch for
          // "Size".
          this.OnPropertyChanged("Size");
        } // if
      } // set
    } // Size

    /// <summary>
    /// Determines whether a given point lies withing the bounding area of the element.
    /// </summary>
    /// <param name="SourcePoint">System.Drawing.Point representing the point to test.</param>
    /// <returns>Returns True if the point lies within the element's bounding area.
    /// Otherwise, returns False.</returns>
    public override bool IsPointInElement(PointF SourcePoint) {
      PointF elementCenter = this.GetLocation();
      // Offset from the center; with the center at (10,10) and the point at (13,14) the offset is
      // (3,4) and the distance is 5.
      PointF testingPoint = new PointF(SourcePoint.X - elementCenter.X, SourcePoint.Y - elementCenter.Y);
      float hypotenuse;
      float sumOfSquares;

      // This is just the Pythagorean Theorem: a^2 + b^2 = c^2
      sumOfSquares =
        (float)(Math.Pow(testingPoint.X, 2) + Math.Pow(testingPoint.Y, 2));

      hypotenuse = (float)(Math.Sqrt(sumOfSquares));

      // Compares with the radius, half of fSize; with a diameter of 10 that distance of 5 is a hit
      // because of the tolerance.
      if (hypotenuse < ((this.fSize / 2) + POINT_IN_ELEMENT_TESTING_TOLERANCE)) {
        return true;
      } else {
        return false;
      } // if
    } // IsPointInElement
    #endregion
  }
}
