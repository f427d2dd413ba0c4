using System;
using System.Drawing;
using System.ComponentModel;

namespace ZALDETIA.TELDATORDesigner.Controls.MoleculeControls.Elements {
  /// <summary>
  /// Represents an electron in an electronic structure that makes up
  /// part of a molecular element.
  /// </summary>
  public class ElectronMoleculeElement : APhysicalCircleMoleculeElement {

    #region Private Fields

    /// <summary>
    /// The owning atom must not be null: location and auto-positioning use it without checks.
    /// </summary>
    private AtomMoleculeElement oParentAtom = null;
    private float fOrbitalPosition = 0.0F;
    private AtomMoleculeElement oBondedAtom = null;
    private LabelElement oBondedLabel = null;
    #endregion

    #region Public Events
    public event ElectronBondedElementUpdatedHandler ElectronBondedElementUpdated;
    #endregion

    /// <summary>
    /// Creates a new instance of the ElectronMoleculeElement class.
    /// </summary>
    public ElectronMoleculeElement(AtomMoleculeElement NewParentAtom) {
      this.oParentAtom = NewParentAtom;
      this.FillBrush = Brushes.Yellow;
    }

    public ElectronMoleculeElement(AtomMoleculeElement NewParentAtom, string NewName)
      : base(NewName) {
      this.oParentAtom = NewParentAtom;
      this.FillBrush = Brushes.Yellow;
    }

    public ElectronMoleculeElement(AtomMoleculeElement NewParentAtom,
      string NewName, float NewSize)
      : base(NewName, NewSize) {
      this.oParentAtom = NewParentAtom;
      this.FillBrush = Brushes.Yellow;
    } // constructor

    public ElectronMoleculeElement(AtomMoleculeElement NewParentAtom,
        string NewName, float NewSize, float NewOrbitalPosition)
      : this(NewParentAtom, NewName, NewSize) {
      this.fOrbitalPosition = NewOrbitalPosition;
    } // constructor

    public ElectronMoleculeElement(AtomMoleculeElement NewParentAtom,
      string NewName, float NewSize, float NewOrbitalPosition,
      AtomMoleculeElement NewBondedAtom)
      : this(NewParentAtom, NewName, NewSize, NewOrbitalPosition) {
      BondedAtom = NewBondedAtom;
    } // constructor

    public ElectronMoleculeElement(AtomMoleculeElement NewParentAtom,
      string NewName, float NewSize, float NewOrbitalPosition,
      LabelElement NewBondedLabel)
      : this(NewParentAtom, NewName, NewSize, NewOrbitalPosition) {
      BondedLabel = NewBondedLabel;
    } // constructor

    /// <summary>
    /// Gets the AtomMoleculeElement that contains the electron.
    /// </summary>
    public AtomMoleculeElement ParentAtom {
      get { return oParentAtom; }
    } // ParentAtom

    /// <summary>
    /// Gets or sets the orbital position of the electron
    /// in orbit around it's atom in radians.
    /// </summary>
    public float OrbitalPosition {
      // Value is in radians, measured from the positive X axis of the parent atom's center.
      get { return fOrbitalPosition; }
      set {
        if (this.fOrbitalPosition != value) {
          this.fOrbitalPosition = value;
          this.OnPropertyChanged("OrbitalPosition");
        } // if
      } // set
    } // OrbitalPosition

    /// <summary>
    /// Gets or sets an AtomMoleculeElement that this electron bonds.  This can be null.
    /// </summary>
    public AtomMoleculeElement BondedAtom {
      get { return oBondedAtom; }
      set {
        // Both sides of a bond point at each other; the setter keeps them in step and moves the
        // change handler.
        if (this.oBondedAtom != value) {
          if (this.oBondedAtom != null) {
            this.oBondedAtom.PropertyChanged -=
              new PropertyChangedEventHandler(oBondedAtom_PropertyChanged);
            // The field is cleared first, so the old atom's call back here finds nothing to release.
            AtomMoleculeElement oldAtom = this.oBondedAtom;
            this.oBondedAtom = null;
            oldAtom.BondedElectron = null;
          } // if
          this.oBondedAtom = value;
          if (this.oBondedAtom != null) {
            // Done after the field is set, so the atom's reverse call finds this electron already
            // stored and returns at once.
            this.oBondedAtom.BondedElectron = this;
            this.oBondedAtom.PropertyChanged +=
              new PropertyChangedEventHandler(oBondedAtom_PropertyChanged);
          } // if
          this.OnPropertyChanged("BondedAtom");
        } // if
      } // set
    } // BondedAtom

    public LabelElement BondedLabel {
      get { return oBondedLabel; }
      set {
        if (this.oBondedLabel != value) {
          // The same rule as BondedAtom: release the old label, store the new one, then let the
          // label point back.
          if (this.oBondedLabel != null && this.oBondedLabel != value) {
            this.oBondedLabel.PropertyChanged -=
              new PropertyChangedEventHandler(oBondedLabel_PropertyChanged);
            LabelElement oldLabel = this.oBondedLabel;
            this.oBondedLabel = null;
            oldLabel.BondedElectron = null;
          } // if
          this.oBondedLabel = value;
          if (this.oBondedLabel != null) {
            this.oBondedLabel.BondedElectron = this;
            this.oBondedLabel.PropertyChanged += 
              new PropertyChangedEventHandler(oBondedLabel_PropertyChanged);
          } // if
          this.OnPropertyChanged("BondedLabel");
        } // if
      } // set
    } // BondedLabel

    public override MoleculeTypes Type {
      get { return MoleculeTypes.Electron; }
    } // Type

    public override PointF GetLocation() {
      // The electron sits on the parent atom's rim; with radius 50 and a position of π/2 it is 50
      // above the parent center.
      PointF parentLocation = oParentAtom.Location;
      return new PointF(
        (float)(parentLocation.X + (oParentAtom.Diameter / 2) * Math.Cos(fOrbitalPosition)),
        (float)(oParentAtom.Location.Y + (oParentAtom.Diameter / 2) * Math.Sin(fOrbitalPosition)));
    } // GetLocation

    public override SizeF GetSize() {
      return new SizeF(this.Diameter, this.Diameter);
    } // GetSize

    public override RectangleF GetBounds() {
      PointF location = GetLocation();
      SizeF size = GetSize();
      // Unlike the atom, the electron's location is used as a corner, not the center, with the box
      // growing toward positive X and Y.
      return System.Drawing.RectangleF.FromLTRB(
        location.X,
        location.Y + size.Height,
        location.X + size.Width,
        location.Y);
    } // GetBounds

    public override RectangleF GetOverallBounds() {
      RectangleF ownBounds = this.GetBounds();
      float left = ownBounds.Left;
      float right = ownBounds.Right;
      float top = ownBounds.Top;
      float bottom = ownBounds.Bottom;
      RectangleF localBounds;

      // Grows to include the bonded atom's subtree and the bonded label, so one call covers
      // everything beyond this electron.
      if (this.BondedAtom != null) {
        localBounds = this.BondedAtom.GetOverallBounds();
        if (localBounds.Left < left) {
          left = localBounds.Left;
        } // if
        if (localBounds.Right > right) {
          right = localBounds.Right;
        } // if
        if (localBounds.Bottom < bottom) {
          bottom = localBounds.Bottom;
        } // if
        if (localBounds.Top > top) {
          top = localBounds.Top;
        } // if
      } // if
      if (this.BondedLabel != null) {
        localBounds = this.BondedLabel.GetOverallBounds();
        if (localBounds.Left < left) {
          left = localBounds.Left;
        } // if
        if (localBounds.Right > right) {
          right = localBounds.Right;
        } // if
        if (localBounds.Bottom < bottom) {
          bottom = localBounds.Bottom;
        } // if
        if (localBounds.Top > top) {
          top = localBounds.Top;
        } // if
      } // if
      return RectangleF.FromLTRB(left, top, right, bottom);
    } // GetOverallBounds

    public override void AutoPositionElements(float StartAngleRange, float EndAngleRange) {
      base.AutoPositionElements(StartAngleRange, EndAngleRange);

      // Elements bonded to this electron get their own electrons spread over π/4 on either side of
      // this electron's direction.
      float bondedObjectAngleRange = (float)(Math.PI / 4);
      // Later electrons push their bonded elements farther out, which keeps the chains of
      // neighbors apart.
      int electronIndex = this.ParentAtom.Electrons.IndexOf(this);

      if (this.BondedAtom != null) {
        // Distance is the parent radius plus 100 plus 100 per index; with radius 50 the electron
        // at index 2 places its atom 350 from the parent center.
        this.BondedAtom.Location =
          new PointF(
            ParentAtom.Location.X + ((ParentAtom.Diameter / 2) + 100 + (100 * electronIndex))* (float)Math.Cos((double)OrbitalPosition),
            ParentAtom.Location.Y + ((ParentAtom.Diameter / 2) + 100 + (100 * electronIndex)) * (float)Math.Sin((double)OrbitalPosition));
        BondedAtom.AutoPositionElements(
         OrbitalPosition - bondedObjectAngleRange,
         OrbitalPosition + bondedObjectAngleRange);
      } // if
      if (this.BondedLabel != null) {
        // A label uses the same distance and direction as a bonded atom would.
        BondedLabel.Location =
            new PointF(
              ParentAtom.Location.X + ((ParentAtom.Diameter / 2) + 100 + (100 * electronIndex)) * (float)Math.Cos((double)OrbitalPosition),
              ParentAtom.Location.Y + ((ParentAtom.Diameter / 2) + 100 + (100 * electronIndex)) * (float)Math.Sin((double)OrbitalPosition));
        BondedLabel.AutoPositionElements(
         OrbitalPosition - bondedObjectAngleRange,
         OrbitalPosition + bondedObjectAngleRange);
      } // if
    } // AutoPositionElements

    /// <summary>
    /// In this class returns the ParentAtom.
    /// </summary>
    /// <returns>An AtomMoleculeElement useful in determining the position of this electron.</returns>
    public override AtomMoleculeElement GetParentBondedAtom() {
      // For an electron this is simply its owning atom, not a bonded atom.
      return this.ParentAtom;
    } // GetParentBondedAtom

    protected void OnElectronBondedElementUpdated() {
      if (this.ElectronBondedElementUpdated != null) {
        this.ElectronBondedElementUpdated(this, new EventArgs());
      } // if
    } // OnElectronBondedElementUpdated

    #region Event Handling Methods
    private void oBondedAtom_PropertyChanged(Object sender, PropertyChangedEventArgs e) {
      // Any change in the bonded atom is reported as a change of this electron's BondedAtom, which
      // its parent atom's list then reports as an electron change.
      this.OnPropertyChanged("BondedAtom");
    } // oBondedAtom_PropertyChanged

    private void oBondedLabel_PropertyChanged(Object sender, PropertyChangedEventArgs e) {
      this.OnPropertyChanged("BondedLabel");
    } // oBondedLabel_PropertyChanged
    #endregion

    #region Public Events & Delegates
    /// <summary>
    /// Defines the format of the event handler for the BondedElementUpdated Event.
    /// The BondedAtom or the BondedLabel has been updated.
    /// </summary>
    /// <param name="sender">System.Object that has broadcasted the event.</param>
    /// <param name="e">System.EventArgs; currently defuct.</param>
    public delegate void ElectronBondedElementUpdatedHandler(Object sender, EventArgs e);
    #endregion

  } // class ElectronMoleculeElement

}
