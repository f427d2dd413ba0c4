using System;
using System.Data;
using System.Windows.Forms;
/*
///////////////////////////////////////////
This control extends the DataGridViewTextBoxColumn control to include functionality for looking up data to
display in data bound DataGridView controls.  To use this control, simply pass the CellLookupTable (DataTable),
CellValueMember (value to compare), and CellDisplayMember (column value in the table to display).

Example:

dgResults.Columns.Add(new DataGridViewTextLookupColumn("portfolio_id", "Portfolio",
   				NameResolution.dtPortfolios, "portfolio_id", "investor"));

This expects to find portfolio id values in the "portfolio_id" dataproperty or column value within the datatable, and will display
the investor name from the dtPortfolios lookup table whereever it finds a matching portfolio_id.

///////////////////////////////////////////
 */
namespace ZALDETIA.CommonLibrary {

    /// <summary>
    /// Text column that displays a value from a lookup table in place of the bound code. Always
    /// read-only.
    /// </summary>
    public class DataGridViewTextLookupColumn : DataGridViewTextBoxColumn
    {
        #region Properties

        public DataTable CellLookupTable { get; set; }
        public string CellValueMember { get; set; }
        public string CellDisplayMember { get; set; }
        #endregion

        #region Constructor

        public DataGridViewTextLookupColumn(string DataProperty, string HeaderText, DataTable CellLookupTable, string CellValueMember, string CellDisplayMember)
        {
            this.Name = DataProperty;
            this.DataPropertyName = DataProperty;
            this.HeaderText = HeaderText;
            this.CellLookupTable = CellLookupTable;
            this.CellValueMember = CellValueMember;
            this.CellDisplayMember = CellDisplayMember;
            // Every cell in the column is created from this template.
            this.CellTemplate = new TextLookupCell();

            this.ReadOnly = true;
        }
        #endregion

        #region Private Class

        class TextLookupCell : DataGridViewTextBoxCell
        {
            private DataTable m_dtValues;
            private string m_sKeyColumn;
            private string m_sValColumn;

            protected override object GetValue(int rowIndex)
            {
                // The lookup settings are copied from the owning column on first use, then reused
                // for later reads.
                if (this.m_dtValues == null)
                {
                    // Exact type match, so a cell in any other column, including a subclass, shows
                    // its raw value.
                    if (this.OwningColumn != null && this.OwningColumn.GetType() == typeof(DataGridViewTextLookupColumn))
                    {
                        DataGridViewTextLookupColumn col = (DataGridViewTextLookupColumn)this.OwningColumn;
                        this.m_dtValues = col.CellLookupTable;
                        this.m_sKeyColumn = col.CellValueMember;
                        this.m_sValColumn = col.CellDisplayMember;
                    }
                    else
                    {
                        return base.GetValue(rowIndex);
                    }
                }

                var item = base.GetValue(rowIndex);

                if (item != null && item != DBNull.Value)
                {
                    // The filter is built from the raw value, for example "portfolio_id = 42".
                    // Text keys are quoted, with embedded quotes doubled.
                    string sKey = item.ToString();
                    if (m_dtValues.Columns[m_sKeyColumn].DataType == typeof(string))
                        sKey = "'" + sKey.Replace("'", "''") + "'";
                    DataRow[] rows = 
                        m_dtValues.Select(m_sKeyColumn + " = " + sKey);

                    // When no row matches, the raw code is shown unchanged.
                    if (rows.Length > 0)
                    {
                        item = rows[0][m_sValColumn];
                    }
                }

                return item;
            }
        }
        #endregion
    }
}
