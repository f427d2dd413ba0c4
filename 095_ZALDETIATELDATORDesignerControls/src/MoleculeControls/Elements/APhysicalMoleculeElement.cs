/*
 * Adds a name and a fill brush to the base element, each raising a property-change notification
 * only when the new value differs. It also supplies neutral defaults for hit-testing and geometry,
 * which subclasses override: a point test that always fails and empty size, location and bounds.
 */
using System.ComponentModel;
using System.Drawing;

namespace ZALDETIA.TELDATORDesigner.Controls.MoleculeControls.Elements {
  public abstract class APhysicalMoleculeElement : AMoleculeElement, IPhysicalMoleculeElement {
    #region Private Fields

    private string sName = "";
    private Brush oFillBrush = Brushes.LightBlue;

    #endregion

    public APhysicalMoleculeElement() : base() {
    }

    /// <summary>
    /// Assigns the field directly, so no "Name" change notification is raised during construction.
    /// </summary>
    public APhysicalMoleculeElement(string NewName)
      : this() {
      this.sName = NewName;
    } // constructor

    #region IPhysicalMoleculeElement Members

    /// <summary>
    /// Gets or sets the name of the element.
    /// </summary>
    [DisplayName("Name")]
    [Category("Element")]
    public virtual string Name {
      get { return this.sName; }
      set {
        if (this.sName != value) {
          this.sName = value;
          OnPropertyChanged("Name");
        } // if
      } // set
    } // Name

    /// <summary>
    /// Gets or sets the brush use to fill the element.
    /// </summary>
    [Browsable(false)]
    public virtual Brush FillBrush {
      get { return oFillBrush; }
      set {
        // Brushes are compared by reference, so a different brush object of the same colour still
        // counts as a change.
        if (this.oFillBrush != value) {
          this.oFillBrush = value;
          OnPropertyChanged("FillBrush");
        } // if
      } // set
    } // FillBrush

    public virtual bool IsPointInElement(PointF SourcePoint) {
      return false;
    }

    public virtual SizeF GetSize() {
      return SizeF.Empty;
    }

    public virtual PointF GetLocation() {
      return PointF.Empty;
    }

    public virtual RectangleF GetBounds() {
      return RectangleF.Empty;
    }

    public virtual RectangleF GetOverallBounds() {
      return RectangleF.Empty;
    }

    /// <summary>
    /// Does nothing by default; atoms and electrons override it to lay out their electrons and
    /// bonded elements.
    /// </summary>
    public virtual void AutoPositionElements(float StartAngleRange, float EndAngleRange) {
    }
    
    #endregion
  } // APhysicalMoleculeElement
}
