/*
 * Adds a hidden, read-only column holding the unselected line item's LineItemID for each row, or
 * Guid.Empty when there is no unselected item.
 */
using System;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.GeneralUI
{
    public class SQDColLIGuidParent : SelectedQuoteData
    {
        DataGridViewTextBoxColumn column;

        public SQDColLIGuidParent() : base()
        {
            column = new DataGridViewTextBoxColumn();
            column.Name = "columnLIGuidParent";
            this.cDataField = new System.Windows.Forms.DataGridViewColumn[] { column };

            this.ReadOnly = true;
            this.Visible = false;
            this.AllowNull = false;
            this.InputWindow = null;
            this.Name = "LIGuidParent";
            this.Level = SelectedQuoteLevel.LineItem;
            this.InitializeComponent();
        }

        public override void LoadData(DataGridViewRow r, clsLineItem oUnselLI, clsLineItem oSelLI)
        {
            // Guid.Empty stands for a missing unselected item, so a line item load never leaves
            // the cell null.
            if (oUnselLI != null)
            {
                r.Cells[this.DataFieldColumn.Name].Value = oUnselLI.LineItemID;
            }
            else
            {
                r.Cells[this.DataFieldColumn.Name].Value = Guid.Empty;
            }
        }

        /// <summary>
        /// Copies the hidden, read-only settings onto the column.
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
