/*
 * Builds a read-only text column for the enum T: each cell reads its stored value as text and,
 * when that text is an integer, shows the matching enum name, while writing a name stores its
 * integer value.
 */
using System;
using System.Windows.Forms;

namespace ZALDETIA.CommonLibrary
{
  public class DataGridViewEnumLookupColumn<T> : DataGridViewTextBoxColumn
  {
    protected class DataGridViewEnumCell<U> : DataGridViewTextBoxCell
    {
      protected override object GetValue(int rowIndex)
      {
        string oVal = Convert.ToString(base.GetValue(rowIndex));
        int iVal = 0;
        // Text that is not an integer is returned as it is, and an integer with no matching member
        // of U gives null from Enum.GetName.
        if (int.TryParse(oVal.ToString(), out iVal) == true)
        {
          oVal = Enum.GetName(typeof(U), iVal);
        }
        return oVal;
      }
      protected override bool SetValue(int rowIndex, object value)
      {
        // A null value throws here, because ToString is called before parsing.
        return base.SetValue(rowIndex, (int)Enum.Parse(typeof(U), value.ToString()));
      }
    }

    public DataGridViewEnumLookupColumn(string DataProperty, string HeaderText)
    {
      if (typeof(T).IsEnum == false)
      {
        throw new ArgumentException("Parameter T must be of type Enum");
      }
      Name = DataProperty;
      DataPropertyName = DataProperty;
      this.HeaderText = HeaderText;
      ReadOnly = true;
      CellTemplate = new DataGridViewEnumCell<T>();
    } //constructor

    public DataGridViewEnumLookupColumn(string Name)
    {
      if (typeof(T).IsEnum == false)
      {
        throw new ArgumentException("Parameter T must be of type Enum");
      }
      this.Name = Name;
      HeaderText = Name;
      ReadOnly = true;
      CellTemplate = new DataGridViewEnumCell<T>();
    } //constructor
  } //DataGridViewEnumLookupColumn

}
