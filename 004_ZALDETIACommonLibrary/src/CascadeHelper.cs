using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Linq;

namespace ZALDETIA.CommonLibrary
{
  /// <summary>
  /// Since nearly every project involves creating a series of cascading combo boxes,
  /// this class automates the process of updating down level combo boxes when a change
  /// occurs on a higher level box.
  /// </summary>
  public class CascadeHelper
  {
    #region Private Member Variables

    /// <summary>
    /// Set once Bind has run. No box can be added after that, because the shared handler is only
    /// given to the boxes present at Bind.
    /// </summary>
    private bool m_bBound;
    private CascadeList m_oBoxes;
    private EventHandler m_oIndexChangedHandler;

    #endregion

    #region Public Events

    /// <summary>
    /// Fired when a change is made from one level to the next.
    /// </summary>
    public event EventHandler<CascadeUpdatedEventArgs> CascadeUpdated;

    #endregion

    #region Constructors

    /// <summary>
    /// Constructor
    /// </summary>
    public CascadeHelper()
    {
      m_oBoxes = new CascadeList();
      // One delegate instance is shared by every box, so the -= in ComboBoxBinding detaches
      // exactly what was attached.
      m_oIndexChangedHandler = new EventHandler(SelectedIndexChanged);
    }

    #endregion

    #region Public Methods

    /// <summary>
    /// Adds a static list of values to the cascade list. The drop down will never need to
    /// update with new data.
    /// </summary>
    public void Add(ComboBox control, ComboBoxDataSourceFunc data)
    {
      if (m_bBound)
        throw new Exception("Additional combo boxes cannot be added after the CascadeHelper has been bound.");

      // Wrap the static data source in a dependent delegate that ignores the parent ID.
      this.Add(control, m => data());
    }

    /// <summary>
    /// Adds a dynamic list of values to the cascade list. This method will be called any time
    /// a higher cascade level is updated with a new value.
    /// </summary>
    public void Add(ComboBox control, ComboBoxDependentDataSourceFunc data)
    {
      if (m_bBound)
        throw new Exception("Additional combo boxes cannot be added after the CascadeHelper has been bound.");

      m_oBoxes.Add(control, data);
    }

    /// <summary>
    /// Initializes the control on the UI.
    /// </summary>
    public void Bind()
    {
      if (m_bBound)
        throw new Exception("The cascade helper has already been bound.");

      else
      {
        if (!m_bBound)
        {
          foreach (ComboBoxBinding cb in m_oBoxes)
            cb.SelectedIndexChangedHandler = m_oIndexChangedHandler;

          // At least one box must have been added before Bind. The top box is loaded with -1 as
          // its parent ID. Lower boxes stay empty until a selection is made above them.
          m_oBoxes.First.Value.Update();
          m_bBound = true;
        }
      }
    }

    /// <summary>
    /// Walks the boxes top-down, matching each string by display text. Each match raises the
    /// cascade handler, which loads the next box before the next string is matched against it.
    /// Stops at the first string with no match, or at the last box.
    /// </summary>
    public void LoadValues(IEnumerable<string> values)
    {
      LinkedListNode<ComboBoxBinding> node = m_oBoxes.First;

      foreach (string s in values)
      {
        if (!node.Value.SelectItem(s))
          break;

        if (node.Next == null)
          return;

        node = node.Next;
      }
    }

    #endregion

    #region Private Methods

    /// <summary>
    /// Called when any of the combo boxes that participate in the cascade are updated.
    /// </summary>
    private void SelectedIndexChanged(object sender, EventArgs e)
    {
      // For boxes A, B, C and D, a change in B reloads C from B's value, then clears D. A is not
      // touched.
      LinkedListNode<ComboBoxBinding> node = m_oBoxes.First;
      bool bDoReset = false;
      while (true)
      {
        if (!bDoReset && node.Value.ComboBox == sender && node.Next != null)
        {
          #region Update Next Node

          // The blank entry's Value is null. Choosing it passes null, so the next box gets only
          // its blank entry.
          int? val = (int?)node.Value.ComboBox.SelectedValue;
          node = node.Next;
          node.Value.Update(val);
          bDoReset = true;

          #endregion
        }
        else if (bDoReset)
        {
          node.Value.Reset();
        }

        if (node.Next == null)
          break;

        node = node.Next;
      }

      // Fires even when the last box changed and nothing below it was reloaded.
      if (CascadeUpdated != null)
        // Fire the event so people know a cascade change has occurred.
        // This is nice for Parent forms that have logic based on the
        // leafe values of the cascade, but do not need to interogate each 
        // individual combo box / data source method pair.
        CascadeUpdated(this, new CascadeUpdatedEventArgs());
    }

    #endregion
  }

  /// <summary>
  /// Internal linked list to store the individual cascade boxes in. This 
  /// class just provides a helper Add method to simplify making calls
  /// to create new binding instances. 
  /// </summary>
  internal class CascadeList : LinkedList<ComboBoxBinding>
  {
    public CascadeList() : base()
    {
    }

    /// <summary>
    /// Adds a new combo box to the tail of the cascade. 
    /// </summary>
    public void Add(ComboBoxBinding item)
    {
      if (this.First == null)
        this.AddFirst(item);

      else
        this.AddAfter(this.Last, item);
    }

    /// <summary>
    /// Adds a static list of values to the cascade list. The drop down will never need to
    /// update with new data.
    /// </summary>
    public void Add(ComboBox control, ComboBoxDataSourceFunc data)
    {
      // Only valid for the first box. The helper's own static Add wraps the source in a dependent
      // delegate, so static lists can sit at any level there.
      if (this.First != null)
        throw new Exception("This method should only be used to add the first combo box in a cascade");

      this.Add(control, m => data());
    }

    /// <summary>
    /// Adds a dynamic list of values to the cascade list. This method will be called any time
    /// a higher cascade level is updated with a new value.
    /// </summary>
    public void Add(ComboBox control, ComboBoxDependentDataSourceFunc data)
    {
      this.Add(new ComboBoxBinding(control, data));
    }
  }

  /// <summary>
  /// Data store for the delegate methods required to update a drop down for a single level
  /// of the cascade.
  /// </summary>
  internal class ComboBoxBinding
  {
    #region Private Member Variables

    private EventHandler m_oSelectedIndexChangedHandler;

    #endregion

    #region Constructors

    /// <summary>
    /// Constructor
    /// </summary>
    public ComboBoxBinding(ComboBox control, ComboBoxDependentDataSourceFunc dataSource)
    {
      if (control == null)
        throw new System.ArgumentNullException("control", "control is null.");
      if (dataSource == null)
        throw new System.ArgumentNullException("dataSource", "dataSource is null.");

      this.ComboBox = control;
      this.DataSourceFunction = dataSource;
    }

    #endregion

    #region Public Methods

    /// <summary>
    /// Clearing DataSource empties the list. The box refills only when the box above it changes
    /// again.
    /// </summary>
    public void Reset()
    {
      // This change a combo box that is NOT in an user created event
      // which means that we do not want a cascade reaction to fire
      // by changeing its value. If we allow it to react to the index
      // change, it will throw off the cascade.
      this.ComboBox.SelectedIndexChanged -= this.m_oSelectedIndexChangedHandler;
      this.ComboBox.DataSource = null;
      this.ComboBox.SelectedIndexChanged += this.m_oSelectedIndexChangedHandler;
    }

    /// <summary>
    /// Requires the box to have been loaded by Update, since every item is cast to
    /// ComboBoxItemData.
    /// </summary>
    public bool SelectItem(string displayValue)
    {
      bool bFound = false;
      foreach(ComboBoxItemData item in this.ComboBox.Items)
      {
        if(item.Display.Equals(displayValue, StringComparison.OrdinalIgnoreCase))
        {
          this.ComboBox.SelectedItem = item;
          bFound = true;
          break;
        }
      }

      // With no match the first entry, which is the blank one after Update, is selected. False is
      // still returned.
      if(!bFound && this.ComboBox.Items.Count > 0)
        this.ComboBox.SelectedItem = this.ComboBox.Items[0];

      return bFound;
    }

    /// <summary>
    /// Updates the ComboBox with values.
    /// </summary>
    /// <param name="ID">The ID of the combo box
    /// one level higher in the cascade.</param>
    public void Update(int? ID)
    {
      // Setting DataSource and SelectedItem raise SelectedIndexChanged. Detaching first keeps a
      // reload from cascading into the boxes below.
      this.ComboBox.SelectedIndexChanged -= this.m_oSelectedIndexChangedHandler;
      this.ComboBox.ValueMember = "Value";
      this.ComboBox.DisplayMember = "Display";

      // A null parent ID yields a list holding only the blank entry. The data function is not
      // called.
      if (ID.HasValue)
        this.ComboBox.DataSource = new BindingSource(this.AddBlankOption(this.DataSourceFunction(ID.Value)), null);
      else
        this.ComboBox.DataSource = new BindingSource(this.AddBlankOption(new ComboBoxItemData[] { }), null);

      // Items[0] always exists, because AddBlankOption puts the blank entry first.
      this.ComboBox.SelectedItem = this.ComboBox.Items[0];
      this.ComboBox.SelectedIndexChanged += this.m_oSelectedIndexChangedHandler;
    }

    /// <summary>
    /// Updates the top level combo box in the cascade.
    /// </summary>
    public void Update()
    {
      // A static source wrapped by Add ignores this -1.
      this.Update(-1);
    }

    #endregion

    #region Private Methods

    private IEnumerable<ComboBoxItemData> AddBlankOption(IEnumerable<ComboBoxItemData> data)
    {
      yield return new ComboBoxItemData { Display = string.Empty };
      foreach (ComboBoxItemData datum in data) yield return datum;
    }

    #endregion

    #region Public Properties

    /// <summary>
    /// Reference to the control that will have its drop down updated.
    /// </summary>
    public ComboBox ComboBox { get; private set; }

    /// <summary>
    /// The code that will provide the updated drop down values.
    /// </summary>
    public ComboBoxDependentDataSourceFunc DataSourceFunction { get; private set; }

    public System.EventHandler SelectedIndexChangedHandler
    {
      get { return this.m_oSelectedIndexChangedHandler; }
      set
      {
        // Unhooks the previous handler first, so the box never holds two. Assigning the same
        // delegate again does nothing.
        if (value != this.m_oSelectedIndexChangedHandler)
        {
          if (this.m_oSelectedIndexChangedHandler != null)
            this.ComboBox.SelectedIndexChanged -= this.m_oSelectedIndexChangedHandler;

          this.m_oSelectedIndexChangedHandler = value;
          this.ComboBox.SelectedIndexChanged += this.m_oSelectedIndexChangedHandler;
        }
      }
    }

    #endregion
  }
}
