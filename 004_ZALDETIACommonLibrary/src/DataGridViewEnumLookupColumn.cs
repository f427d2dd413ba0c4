/*
 * Provides a read-only text column for enum type T that shows stored integers as member names. One
 * constructor binds to a data property and names the column after it; the other makes an unbound
 * column titled with its name. Both reject a non-enum T and install a DataGridViewEnumCell<T>,
 * which maps numbers to names on read and names to numbers on write.
 */
using System;
using System.Windows.Forms;


namespace ZALDETIA.CommonLibrary
{
    public class DataGridViewEnumLookupColumn<T> : DataGridViewTextBoxColumn
    {
        #region Constructor
        public DataGridViewEnumLookupColumn(string DataProperty, string HeaderText)
        {
            if (!typeof(T).IsEnum)
                throw (new ArgumentException("Parameter T must be of type Enum"));

            this.Name = DataProperty;
            this.DataPropertyName = DataProperty;
            this.HeaderText = HeaderText;
            this.ReadOnly = true;
            this.CellTemplate = new DataGridViewEnumCell<T>();
        }

        public DataGridViewEnumLookupColumn(string Name)
        {
            if (!typeof(T).IsEnum)
                throw (new ArgumentException("Parameter T must be of type Enum"));

            this.Name = Name;
            this.HeaderText = Name;
            this.ReadOnly = true;
            this.CellTemplate = new DataGridViewEnumCell<T>();
        }
        #endregion

        #region Private Class 
        protected class DataGridViewEnumCell<U> : DataGridViewTextBoxCell
        {
            protected override object GetValue(int rowIndex)
            {
                string sValue = Convert.ToString(base.GetValue(rowIndex));
                int iValue = 0;

                // Only text that parses as an int is mapped: 2 becomes "High" for { Low = 1, High
                // = 2 }. Other text is returned as is, and a number with no matching member gives
                // null.
                if (int.TryParse(sValue.ToString(), out iValue))
                    sValue = Enum.GetName(typeof(U), iValue);
                
                return sValue; 
            }

            protected override bool SetValue(int rowIndex, object value)
            {
                return base.SetValue(rowIndex, (int) Enum.Parse(typeof(U), value.ToString()));
            }
        }
        #endregion
    }
}
