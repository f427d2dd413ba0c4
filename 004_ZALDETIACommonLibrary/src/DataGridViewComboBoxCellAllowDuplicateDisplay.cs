using System.ComponentModel;
using System.Windows.Forms;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Overrides the ParseFormattedValue method to return the selected value
    /// This allows the combobox to display duplicate text values (i.e. two items with blank display text)
    /// </summary>
    public class DataGridViewComboBoxCellAllowDuplicateDisplay : DataGridViewComboBoxCell
    {
        /// <summary>
        /// Returns the current selected value of the dropdown
        /// </summary>
        /// <param name="formattedValue">The current value of the cell as a formatted string</param>
        /// <param name="cellStyle">The cell style to use to format this value</param>
        /// <param name="formattedValueTypeConverter">The type converter object to use to convert this cell's value to its value type</param>
        /// <param name="valueTypeConverter">The type converter object to use to convert this cell's value to its data type</param>
        /// <returns>The selected combo box item (if in edit mode).</returns>
        public override object ParseFormattedValue(object formattedValue, DataGridViewCellStyle cellStyle, TypeConverter formattedValueTypeConverter, TypeConverter valueTypeConverter)
        {
            // While editing, the editor's SelectedValue is returned instead of matching the text
            // against the items. Two items with the same display text would otherwise both resolve
            // to the first match.
            if (this.DataGridView.EditingControl != null)
            {
                DataGridViewComboBoxEditingControl ecbo = this.DataGridView.EditingControl as DataGridViewComboBoxEditingControl;
                if (ecbo != null)
                {
                    return ecbo.SelectedValue;
                }
            }

            // Outside edit mode the value is still found by its display text.
            return base.ParseFormattedValue(formattedValue, cellStyle, formattedValueTypeConverter, valueTypeConverter);
        }
    }
}
