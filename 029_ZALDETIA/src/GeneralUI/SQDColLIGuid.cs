/*
 * Adds a hidden, read-only column holding the selected line item's LineItemID for each row, or
 * Guid.Empty when the row has no selected item.
 */
using System;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.GeneralUI
{
    public class SQDColLIGuid : SelectedQuoteData
    {
        DataGridViewTextBoxColumn column;

        public SQDColLIGuid() : base()
        {
            column = new DataGridViewTextBoxColumn();
            column.Name = "columnLIGuid";
            this.cDataField = new System.Windows.Forms.DataGridViewColumn[] { column };

            this.ReadOnly = true;
            this.Visible = false;
            this.AllowNull = false;
            this.InputWindow = null;
            this.Name = "LIGuid";
            this.Level = SelectedQuoteLevel.LineItem;
            this.InitializeComponent();
        }

        public override void LoadData(DataGridViewRow r, clsLineItem oUnselLI, clsLineItem oSelLI)
        {
            // Guid.Empty marks rows without a selected item, so a line item load never leaves this
            // cell null.
            if (oSelLI != null)
            {
                r.Cells[this.DataFieldColumn.Name].Value = oSelLI.LineItemID;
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
