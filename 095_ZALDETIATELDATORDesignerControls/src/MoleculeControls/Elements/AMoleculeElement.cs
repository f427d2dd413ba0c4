using System;
using System.ComponentModel;
using System.Drawing.Drawing2D;

namespace ZALDETIA.TELDATORDesigner.Controls.MoleculeControls.Elements {
  /// <summary>
  /// Represents an abstract element of a molecular structure.
  /// </summary>
  public abstract class AMoleculeElement : IMoleculeElement, INotifyPropertyChanged {

    #region Private Fields

    /// <summary>
    /// Each element gets a fresh random ID at construction, so two new elements never share one
    /// unless ID is set explicitly.
    /// </summary>
    private Guid oID = Guid.NewGuid();

    #endregion

    #region Public Events

    public event EventHandler IDChanged;
    public event PropertyChangedEventHandler PropertyChanged;

    #endregion

    /// <summary>
    /// Creates a new instance of the AMoleculeElement class.
    /// </summary>
    public AMoleculeElement() {
    }

    #region IMoleculeElement Members

    /// <summary>
    /// Gets or sets the ID of the element.
    /// </summary>
    [Browsable(false)]
    public Guid ID {
      get { return this.oID; }
      set {
        // Assigning the same ID again raises no event; only a real change notifies listeners.
        if (this.oID != value) {
          this.oID = value;
          this.OnIDChanged();
        } // if
      } // set
    } // ID

    /// <summary>
    /// Gets the Type of the Molecular Element.
    /// </summary>
    [Browsable(false)]
    public virtual MoleculeTypes Type {
      get { return MoleculeTypes.NotSpecified; }
    }

    public virtual AtomMoleculeElement GetParentBondedAtom() {
      return null;
    }

    /// <summary>
    /// Raises IDChanged only; ID changes do not go through PropertyChanged.
    /// </summary>
    protected virtual void OnIDChanged() {
      if (this.IDChanged != null) {
        this.IDChanged(this, new EventArgs());
      } // if
    } // OnIDChanged

    /// <summary>
    /// Public so owners and subclasses can raise PropertyChanged with any property name; nothing
    /// checks that the name exists.
    /// </summary>
    public void OnPropertyChanged(string PropertyName) {
      if (this.PropertyChanged != null) {
        this.PropertyChanged(this, new PropertyChangedEventArgs(PropertyName));
      } // if
    } // OnPropertyChanged
    #endregion
  }
}
