/*
 * Edits a line item's original order number in a free-text column, read from and written back to
 * RefOrderNum.
 */
using System;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.GeneralUI
{
    public class SQDColOriginalOrderNumber : SelectedQuoteData
    {
        private DataGridViewTextBoxColumn column;

        public SQDColOriginalOrderNumber()
        {
            column = new DataGridViewTextBoxColumn();
            column.Name = "columnOriginalOrderNumber";
            column.Width = 120;

            this.cDataField = new DataGridViewColumn[] { column };
            this.ReadOnly = false;
            this.Visible = true;
            this.AllowNull = true;
            this.InputWindow = null;
            this.Name = GeneralUIResources.Strings.OriginalOrderNumber;
            this.Level = SelectedQuoteLevel.LineItem;
            InitializeComponent();
        }

        public override void SaveData(DataGridViewRow r, clsLineItem oUnselLI, clsLineItem oSelLI)
        {
            // A null cell keeps the existing RefOrderNum. Any other value is trimmed before it is
            // stored.
            if (r.Cells[this.DataFieldColumn.Name].Value != null)
            {
                oSelLI.RefOrderNum = r.Cells[this.DataFieldColumn.Name].Value.ToString().Trim();
            }
        }

        public override void LoadData(DataGridViewRow r, clsLineItem oUnselLI, clsLineItem oSelLI)
        {
            // Only a non-empty RefOrderNum is shown; a null or empty one leaves the cell
            // untouched.
            if (!string.IsNullOrEmpty(oSelLI.RefOrderNum))
                r.Cells[this.DataFieldColumn.Name].Value = oSelLI.RefOrderNum;
        }

        #region Winforms Designer
        public override void InitializeComponent()
        {
            base.InitializeComponent();
            // 
            // DataFieldColumn
            // 
            this.DataFieldColumn.ReadOnly = this.ReadOnly;
            this.DataFieldColumn.Visible = this.Visible;
            this.DataFieldColumn.HeaderText = this.Name;
        }
        #endregion
    }
}
