using System;
using System.Drawing;
using System.ComponentModel;

namespace ZALDETIA.TELDATORDesigner.Controls.MoleculeControls.Elements {
  /// <summary>
  /// Represents an atom in an energy molecule.
  /// </summary>
  public class AtomMoleculeElement : APhysicalCircleMoleculeElement {

    #region Private Fields

    /// <summary>
    /// Center of the atom; electrons are placed on a circle around this point.
    /// </summary>
    private PointF oLocation = new PointF();
    private BindingList<ElectronMoleculeElement> oElectrons = new BindingList<ElectronMoleculeElement>();
    private ElectronMoleculeElement oBondedElectron = null;

    #endregion

    #region Public Events
    public event ElectronPropertyChangedHandler ElectronPropertyChanged;
    #endregion

    /// <summary>
    /// Creates a new instance of the AtomMoleculeElement class.
    /// </summary>
    public AtomMoleculeElement() {
      this.FillBrush = Brushes.LightBlue;
      // Lets the atom turn item changes in its electron list into ElectronPropertyChanged events.
      this.oElectrons.ListChanged +=
        new ListChangedEventHandler(oElectrons_ListChanged);
    } // AtomMoleculeElement

    /// <summary>
    /// Gets or sets a reference to electron that should be bonded to this atom.
    /// Setting this to null will break the chain.
    /// </summary>
    public ElectronMoleculeElement BondedElectron {
      get { return oBondedElectron; }
      set {
        if (this.oBondedElectron != value) {
          // Releases the old electron first, so it no longer points back at this atom.
          if(this.oBondedElectron != null && this.oBondedElectron != value) {
            this.oBondedElectron.BondedAtom = null;
          } // if
          // The field is set before the new electron is told, so its reverse assignment sees this
          // atom already in place, compares equal and stops, which prevents endless recursion.
          this.oBondedElectron = value;
          if (this.oBondedElectron != null) {
            this.oBondedElectron.BondedAtom = this;
          } // if
          this.OnPropertyChanged("BondedElectron");
        } // if
      } // set
    }

    public PointF Location {
      get { return oLocation; }
      set {
        if (this.oLocation != value) {
          this.oLocation = value;
          this.OnPropertyChanged("Location");
        } // if
      } // set
    } // Location
    public BindingList<ElectronMoleculeElement> Electrons {
      get { return oElectrons; }
    } // Electrons

    public override MoleculeTypes Type {
      get { return MoleculeTypes.Atom; }
    }

    public override PointF GetLocation() {
      return this.Location;
    }

    public override SizeF GetSize() {
      return new SizeF(this.Diameter, this.Diameter);
    }

    public override RectangleF GetBounds() {
      PointF location = GetLocation();
      SizeF size = GetSize();
      // Top is given the larger Y, so the rectangle assumes Y grows upward; its Top and Bottom
      // read in that sense throughout the bounds code.
      return RectangleF.FromLTRB(
        location.X - (size.Width / 2),
        location.Y + (size.Height / 2),
        location.X + (size.Width / 2),
        location.Y - (size.Height / 2));
    }

    /// <summary>
    /// Merges this atom's circle with every electron's overall bounds, which include what those
    /// electrons bond to, so the result covers the whole subtree.
    /// </summary>
    public override RectangleF GetOverallBounds() {
      RectangleF ownBounds = this.GetBounds();
      float left = ownBounds.Left;
      float right = ownBounds.Right;
      float top = ownBounds.Top;
      float bottom = ownBounds.Bottom;
      RectangleF localBounds;

      foreach (ElectronMoleculeElement iterElectron in this.Electrons) {
        localBounds = iterElectron.GetOverallBounds();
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
      } // foreach

      return RectangleF.FromLTRB(left, top, right, bottom);
    }

    public override void AutoPositionElements(float StartAngleRange, float EndAngleRange) {
      base.AutoPositionElements(StartAngleRange, EndAngleRange);

      // Spreads electrons evenly from the start angle without reaching the end angle; with 4
      // electrons over 0 to 2π they sit at 0, π/2, π and 3π/2.
      for (int i = 0; i < this.Electrons.Count; i++) {
        this.Electrons[i].OrbitalPosition = 
          (float)(StartAngleRange + 
          ((EndAngleRange- StartAngleRange) * ((float)i / this.Electrons.Count)));

        // Each electron then places the atoms and labels bonded to it.
        this.Electrons[i].AutoPositionElements(StartAngleRange, EndAngleRange);
      } // for
    }

    /// <summary>
    /// Gets the AtomMolecularElement that is bonded to this atom.  If it
    /// itself is bonded, then the parent of that bond will be returned.
    /// </summary>
    /// <returns>The AtomMolecularElement that is the parent of the bond to this atom.</returns>
    public override AtomMoleculeElement GetParentBondedAtom() {
      // The atom above this one is the parent of the electron it is bonded to; an unbonded atom
      // has none.
      if (this.BondedElectron != null) {
        if (this.BondedElectron.ParentAtom != null) {
          return this.BondedElectron.ParentAtom;
        } else {
          return null;
        } // if
      } else {
        return null;
      } // if
    } // GetParentBondedAtom

    protected void OnElectronPropertyChanged(ElectronMoleculeElement SourceElectron) {
      if (this.ElectronPropertyChanged != null) {
        this.ElectronPropertyChanged(this,
          new ElectronPropertyChangedEventArgs(SourceElectron));
      } // if
    } // OnElectronPropertyChanged

    #region Event Handling Methods

    private void oElectrons_ListChanged(
      object sender, ListChangedEventArgs e) {
      #region Handle soure
      switch (e.ListChangedType) {
        case ListChangedType.ItemAdded:
          break;
        case ListChangedType.ItemDeleted:
          break;
        case ListChangedType.ItemMoved:
          break;
        case ListChangedType.ItemChanged:
          // The list raises ItemChanged when an electron raises PropertyChanged, because
          // BindingList tracks items that implement INotifyPropertyChanged.
          this.OnElectronPropertyChanged(
            this.oElectrons[e.NewIndex]);
          break;
        default:
          break;
      } // switch
      #endregion
    } // oElectrons_ListChanged
    #endregion

    #region Public Events & Delegates

    public class ElectronPropertyChangedEventArgs : EventArgs {
      private ElectronMoleculeElement oChangedElectron;

      public ElectronPropertyChangedEventArgs(ElectronMoleculeElement NewChangedElectron) {
        this.oChangedElectron = NewChangedElectron;
      }

      public ElectronMoleculeElement ChangedElectron {
        get { return oChangedElectron; }
      }
    }
    /// <summary>
    /// Defines the format of the event handler for the Electron Property Changed Event.
    /// </summary>
    /// <param name="sender">System.Object that has broadcasted the event.</param>
    /// <param name="e">ElectronPropertyChangedEventArgs holding the changed electron.</param>
    public delegate void ElectronPropertyChangedHandler(Object sender,
      ElectronPropertyChangedEventArgs e);
    #endregion
  } // class AtomMoleculeElement
}
