using System;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace ZALDETIA.TELDATORDesigner.Controls.MoleculeControls.Elements {
  /// <summary>
  /// Represents a user editable label displayed on the screen.
  /// </summary>
  public class LabelElement : APhysicalMoleculeElement {
    #region Public Enums
    public enum LabelElementEntryTypes {
      Standard,
      DropDown,
      DropDownList
    }

    #endregion

    /// <summary>
    /// A point this far outside any edge of the box still counts as a hit.
    /// </summary>
    public const float POINT_IN_ELEMENT_TESTING_TOLERANCE = 0.001F;

    #region Private Fields
    private string sText = "";
    private object oValue;
    private SizeF oSize = new SizeF();
    private PointF oLocation = new PointF();
    private ElectronMoleculeElement oBondedElectron = null;
    #endregion

    #region Public Events
    public event TextChangedHandler TextChanged;
    #endregion
    /// <summary>
    /// Creates a new instance of the LabelElement class.
    /// </summary>
    public LabelElement() {
      this.FillBrush = Brushes.White;
    } // constructor

    public LabelElement(string NewName)
      : base(NewName) {
      this.FillBrush = Brushes.White;
    } // constructor

    public LabelElement(string NewName, string NewText)
      : this(NewName) {
      this.sText = NewText;
    } // constructor

    public LabelElement(string NewName, string NewText, SizeF NewSize)
      : this(NewName, NewText) {
      this.oSize = NewSize;
    } // constructor

    public LabelElement(string NewName, string NewText,
      SizeF NewSize, PointF NewLocation)
      : this(NewName, NewText, NewSize) {
      this.oLocation = NewLocation;
    } // constructor

    public LabelElement(string NewName, string NewText,
      SizeF NewSize, PointF NewLocation, ElectronMoleculeElement NewBondedElectron)
      : this(NewName, NewText, NewSize, NewLocation) {
      this.BondedElectron = NewBondedElectron;
    } // constructor

    /// <summary>
    /// Gets or sets a reference to electron that should be bonded to this label.
    /// Setting this to null will break the chain.
    /// </summary>
    public ElectronMoleculeElement BondedElectron {
      get { return oBondedElectron; }
      set {
        if (this.oBondedElectron != value) {
          // Same pairing rule as the atom's BondedElectron: release the old electron, store the
          // new, then let the electron point back.
          if (this.oBondedElectron != null && this.oBondedElectron != value) {
            this.oBondedElectron.BondedLabel = null;
          } // if
          this.oBondedElectron = value;
          if (this.oBondedElectron != null) {
            this.oBondedElectron.BondedLabel = this;
          } // if
          this.OnPropertyChanged("BondedElectron");
        } // if
      } // set
    } // BondedElectron

    public string Text {
      get { return this.sText; }
      set {
        // Text raises both PropertyChanged and TextChanged, in that order.
        if (this.sText != value) {
          this.sText = value;
          this.OnPropertyChanged("Text");
          this.OnTextChanged();
        } // if
      } // set
    } // Text

    public object Value {
      get { return this.oValue; }
      set {
        // Compared by reference, so a boxed value equal to the current one still counts as a
        // change.
        if (this.oValue != value) {
          this.oValue = value;
          this.OnPropertyChanged("Value");
        } // if
      } // set
    } // Value

    public SizeF Size {
      get { return this.oSize; }
      set {
        if (this.oSize != value) {
          this.oSize = value;
          this.OnPropertyChanged("Size");
        } // if
      } // set
    } // Size

    public PointF Location {
      get { return this.oLocation; }
      set {
        if (this.oLocation != value) {
          this.oLocation = value;
          this.OnPropertyChanged("Location");
        } // if
      } // set
    } // Location

    public override MoleculeTypes Type {
      get { return MoleculeTypes.Label; }
    } // Type

    public override bool IsPointInElement(PointF SourcePoint) {
      RectangleF bounds = this.GetBounds();
      if (SourcePoint.X < bounds.Left - POINT_IN_ELEMENT_TESTING_TOLERANCE) {
        return false;
      } // if

      if (SourcePoint.X > bounds.Right + POINT_IN_ELEMENT_TESTING_TOLERANCE) {
        return false;
      } // if

      // Bottom holds the smaller Y and Top the larger, matching how GetBounds builds the
      // rectangle.
      if (SourcePoint.Y < bounds.Bottom - POINT_IN_ELEMENT_TESTING_TOLERANCE) {
        return false;
      } // if

      if (SourcePoint.Y > bounds.Top + POINT_IN_ELEMENT_TESTING_TOLERANCE) {
        return false;
      } // if

      return true;
    }

    public override PointF GetLocation() {
      return this.oLocation;
    }

    public override SizeF GetSize() {
      return this.oSize;
    }

    /// <summary>
    /// Location is the label's center; a 40 by 20 label at (100,100) spans X 80 to 120 and Y 90 to
    /// 110.
    /// </summary>
    public override RectangleF GetBounds() {
      
      PointF location = this.Location;
      return System.Drawing.RectangleF.FromLTRB(
        location.X - (this.Size.Width / 2),
        this.Location.Y + (Size.Height / 2),
        this.Location.X + (this.Size.Width / 2),
        this.Location.Y - (Size.Height / 2));
    }

    /// <summary>
    /// A label bonds nothing further, so its overall bounds are its own box.
    /// </summary>
    public override RectangleF GetOverallBounds() {
      return this.GetBounds();
    }

    /// <summary>
    /// Gets the AtomMolecularElement that is bonded to this label.  If it
    /// itself is bonded, then the parent of that bond will be returned.
    /// </summary>
    /// <returns>The AtomMolecularElement that is the parent of the bond to this label.</returns>
    public override AtomMoleculeElement GetParentBondedAtom() {
      // Goes through the bonded electron to the atom that owns it.
      if (this.BondedElectron != null) {
        return BondedElectron.ParentAtom;
      } else {
        return null;
      } // if
    } // GetParentBondedAtom
    #region Event Broadcasters

    /// <summary>
    /// Raises the TextChanged Event.
    /// </summary>
    protected virtual void OnTextChanged() {
      if (this.TextChanged != null) {
        this.TextChanged(this, new EventArgs());
      } // if
    } // OnTextChanges

    /// <summary>
    /// Defines the format of the event handler for the Text Changed Event.
    /// </summary>
    /// <param name="sender">System.Object that has broadcasted the event.</param>
    /// <param name="e">System.EventArgs; currently defuct.</param>
    public delegate void TextChangedHandler(Object sender, EventArgs e);
    #endregion
  } // class LabelElement
}
