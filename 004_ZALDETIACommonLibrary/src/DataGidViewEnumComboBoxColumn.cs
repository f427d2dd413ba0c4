/*
 * Provides a DataGridView combo-box column for enum type T. Its cells store the enum's underlying
 * integer but show and accept member names. The constructor rejects a non-enum T, sets the header,
 * binding and flat combo-box style, and installs EnumLookupComboBox as the cell template. Each
 * cell lists number/name pairs for T, turns stored numbers into names on read, and turns names
 * back into numbers on write.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace ZALDETIA.CommonLibrary
{
    public class DataGidViewEnumComboBoxColumn<T> : DataGridViewComboBoxColumn
    {
        #region Constructor

        public DataGidViewEnumComboBoxColumn(string DataProperty, string HeaderText)
        {
            if (!typeof(T).IsEnum)
                throw (new ArgumentException("Parameter T must be of type Enum"));

            this.HeaderText = HeaderText;
            this.DataPropertyName = DataProperty;
            this.DisplayStyle = DataGridViewComboBoxDisplayStyle.ComboBox;
            this.FlatStyle = FlatStyle.Flat;
            this.CellTemplate = new EnumLookupComboBox();
        }
        #endregion

        #region Private Class 
        class EnumLookupComboBox : DataGridViewComboBoxCell
        {
            List<KeyValuePair<int, string>> oVals = new List<KeyValuePair<int, string>>();

            public EnumLookupComboBox()
            {
                Array.ForEach(Enum.GetValues(typeof(T)) as T[], t => 
                {
                   oVals.Add(new KeyValuePair<int, string>((int)Enum.Parse(typeof(T), t.ToString()), t.ToString()));
                });

                // Both members are the name, so the editor shows and matches its items by name,
                // which is the form GetValue returns.
                this.DisplayMember = "Value";
                this.ValueMember = "Value";
                this.DataSource = oVals;
                this.DisplayStyle = DataGridViewComboBoxDisplayStyle.ComboBox;
                this.FlatStyle = FlatStyle.Flat;
            }

            protected override object GetValue(int rowIndex)
            {
                object oReturn = base.GetValue(rowIndex);

                if (oReturn != null && oReturn != DBNull.Value)
                    oReturn = Enum.GetName(typeof(T), oReturn);

                return oReturn;
            }

            /// <summary>
            /// For an enum { Low = 1, High = 2 }, picking "High" stores 2; null and DBNull are
            /// stored unchanged.
            /// </summary>
            protected override bool SetValue(int rowIndex, object value)
            {
                if (value != null && value != DBNull.Value)
                    return base.SetValue(rowIndex, (int)Enum.Parse(typeof(T), value.ToString()));

                return base.SetValue(rowIndex, value);
            }
        }
        #endregion
    }
}
