/*
 * Builds a grid combo box column for the enum T whose cells offer the enum's names but hold its
 * integer values. SetValue parses a chosen name to its number before storing it, and GetValue
 * turns the stored number back into a name for display.
 */
#region Using Directives

using System;
using System.Collections.Generic;
using System.Windows.Forms;

#endregion


namespace ZALDETIA.CommonLibrary
{
  public class DataGidViewEnumComboBoxColumn<T> : DataGridViewComboBoxColumn
  {
    private class EnumLookupComboBox : DataGridViewComboBoxCell
    {
      private List<KeyValuePair<int, string>> oVals = new List<KeyValuePair<int, string>>();

      public EnumLookupComboBox()
      {
        // Each pair holds a member's integer value and its name; for a member Blue = 2 the pair is
        // Key 2, Value "Blue", and binding both members to Value makes the drop-down use names.
        Array.ForEach(Enum.GetValues(typeof(T)) as T[], t => oVals.Add(new KeyValuePair<int, string>((int)Enum.Parse(typeof(T), t.ToString()), t.ToString())));
        DisplayMember = "Value";
        ValueMember = "Value";
        DataSource = oVals;
      }

      protected override object GetValue(int rowIndex)
      {
        object oVal = base.GetValue(rowIndex);
    if (oVal != null && oVal != DBNull.Value)
        {
          oVal = Enum.GetName(typeof(T), oVal);
        }
        return oVal;
      }

      protected override bool SetValue(int rowIndex, object value)
      {
        if (value != null && value != DBNull.Value)
        {
          // A name not defined in T makes Enum.Parse throw; null and DBNull are passed to the base
          // cell unchanged.
          return base.SetValue(rowIndex, (int)Enum.Parse(typeof(T), value.ToString()));
        }
        else
        {
          return base.SetValue(rowIndex, value);
        }
      }

    }

    public DataGidViewEnumComboBoxColumn(string DataProperty, string HeaderText)
    {
      if (typeof(T).IsEnum == false)
      {
        throw new ArgumentException("Parameter T must be of type Enum");
      }
      this.HeaderText = HeaderText;
      DataPropertyName = DataProperty;
      CellTemplate = new EnumLookupComboBox();
    }

  }
}
