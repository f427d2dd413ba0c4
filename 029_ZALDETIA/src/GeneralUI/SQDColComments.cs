/*
 * Provides an editable comments column whose text is loaded from, and saved back to, the selected
 * line item's Comment. The header text is the name passed to the constructor.
 */
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

using ZALDETIA.GeneralUI.GeneralUIResources;

namespace ZALDETIA.GeneralUI
{
    public class SQDColComments : SelectedQuoteData
    {
        DataGridViewTextBoxColumn column;

        public SQDColComments(string ColumnName) : base()
        {
            column = new DataGridViewTextBoxColumn();
            column.Name = "columnComments";
            column.Width = 250;
            this.cDataField = new System.Windows.Forms.DataGridViewColumn[] { column };

            this.ReadOnly = false;
            this.Visible = true;
            // AllowNull starts true, so ValidData accepts any value unless the setting is changed
            // later.
            this.AllowNull = true;
            this.InputWindow = null;
            this.Name = ColumnName;
            this.Level = SelectedQuoteLevel.LineItem;
            this.InitializeComponent();
        }

        public override void LoadData(DataGridViewRow r, clsLineItem oUnselLI, clsLineItem oSelLI)
        {
            // Rows without a selected item leave the cell untouched.
            if (oSelLI != null)
            {
                r.Cells[this.DataFieldColumn.Name].Value = oSelLI.Comment;
            }
        }

        public override void SaveData(DataGridViewRow r, clsLineItem oUnselLI, clsLineItem oSelLI)
        {
            if (oSelLI != null)
            {
                // A null cell leaves the existing comment unchanged.
                if (r.Cells[this.DataFieldColumn.Name].Value != null)
                {
                    oSelLI.Comment = r.Cells[this.DataFieldColumn.Name].Value.ToString();
                }
            }
        }

        public override bool ValidData(DataGridViewRow r, object oRestore)
        {
            // When blanks are not allowed, only rows whose selection box is ticked need non-empty
            // text; rows that are not ticked pass.
            if (!this.AllowNull)
            {
                if ((bool)r.Cells["columnSelected"].Value == false)
                {
                    return true;
                }
                else
                {
                    if (r.Cells[this.DataFieldColumn.Name].Value != null && r.Cells[this.DataFieldColumn.Name].Value.ToString().Length > 0)
                    {
                        return true;
                    }
                    else
                    {
                        return false;
                    }
                }
            }
            else
            {
                return true;
            }
        }

        /// <summary>
        /// Copies the constructor's settings onto the grid column, so they have to be assigned
        /// before this runs.
        /// </summary>
        public override void InitializeComponent()
        {
            base.InitializeComponent();
            this.DataFieldColumn.ReadOnly = this.ReadOnly;
            this.DataFieldColumn.Visible = this.Visible;
            this.DataFieldColumn.HeaderText = this.Name;
        }
    }
}
