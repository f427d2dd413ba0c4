using System;
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
  /// <summary>
  /// EventArgs used to populate the initial drop down.
  /// </summary>
  public class ComboBoxDataRequestEventArgs : EventArgs
  {
    public IEnumerable<ComboBoxItemData> Data { get; set; }
  }

  /// <summary>
  /// EventArgs used to populate the second level of a cascade. The PK of the
  /// item selected in the parent is passed in.
  /// </summary>
  public class DependentComboBoxDataRequestEventArgs : EventArgs
  {
    public int ID { get; set; }
    public IEnumerable<ComboBoxItemData> Data { get; set; }

    public DependentComboBoxDataRequestEventArgs()
      : base()
    {
    }

    /// <summary>
    /// Constructs the event args with the given parent ID.
    /// </summary>
    public DependentComboBoxDataRequestEventArgs(int id)
      : this()
    {
      ID = id;
    }
  }

  /// <summary>
  /// Used to supply data to the EventArgs classes.
  /// </summary>
  public class ComboBoxItemData
  {
    /// <summary>
    /// Null marks the blank entry CascadeHelper puts first in every list. Choosing it gives the box
    /// below only its own blank entry.
    /// </summary>
    public int? Value { get; set; }
    /// <summary>
    /// SelectItem matches this text ignoring case, so the first of two entries that differ only in
    /// case wins.
    /// </summary>
    public string Display { get; set; }
  }
}
