/*
 * Lets the user type the original line number that a line item refers to, kept in RefItemNum. One
 * LoadData overload fills the cell from a line item and another from a line item master. SaveData
 * writes the trimmed text back to the line item.
 */
using System;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.GeneralUI
{
    public class SQDColOriginalLineNumber : SelectedQuoteData
    {
        private DataGridViewTextBoxColumn column;

        public SQDColOriginalLineNumber()
        {
            column = new DataGridViewTextBoxColumn();
            column.Name = "columnOriginalLineNumber";
            column.Width = 120;

            this.cDataField = new DataGridViewColumn[] { column };
            this.ReadOnly = false;
            this.Visible = true;
            this.AllowNull = true;
            this.InputWindow = null;
            this.Name = GeneralUIResources.Strings.OriginalLineNumber;
            this.Level = SelectedQuoteLevel.LineItem;
            InitializeComponent();
        }

        public override void SaveData(DataGridViewRow r, clsLineItem oUnselLI, clsLineItem oSelLI)
        {
            // A null cell leaves RefItemNum unchanged instead of clearing it. Other text is
            // trimmed, so " 7 " is stored as "7".
            if (r.Cells[this.DataFieldColumn.Name].Value != null)
            {
                oSelLI.RefItemNum = r.Cells[this.DataFieldColumn.Name].Value.ToString().Trim();
            }
        }

        public override void LoadData(DataGridViewRow r, clsLineItemMaster oUnselLIM, clsLineItemMaster oSelLIM)
        {
            // A line item master fills the cell only in the template option workflow; in any other
            // workflow the cell is left as it was.
            if (this.WorkFlow == SelectedQuoteDataWorkFlows.TemplateOptionLineItemMaster)
            {
                r.Cells[this.DataFieldColumn.Name].Value = oSelLIM.NumberForDisplay;
            }
        }
        public override void LoadData(DataGridViewRow r, clsLineItem oUnselLI, clsLineItem oSelLI)
        {
            // An empty or null RefItemNum does not overwrite whatever the cell already holds.
            if (!String.IsNullOrEmpty(oSelLI.RefItemNum))
                r.Cells[this.DataFieldColumn.Name].Value = oSelLI.RefItemNum;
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
