/*
 * Adds a hidden, read-only column holding the selected master's LineItemMasterID for master rows,
 * or Guid.Empty when no selected master is given.
 */
using System;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.GeneralUI
{
    public class SQDColLIMGuid : SelectedQuoteData
    {
        DataGridViewTextBoxColumn column;

        public SQDColLIMGuid() : base()
        {
            column = new DataGridViewTextBoxColumn();
            column.Name = "columnLIMGuid";
            this.cDataField = new System.Windows.Forms.DataGridViewColumn[] { column };

            this.ReadOnly = true;
            this.Visible = false;
            this.AllowNull = false;
            this.InputWindow = null;
            this.Name = "LIMGuid";
            this.Level = SelectedQuoteLevel.LineItem;
            this.InitializeComponent();
        }

        public override void LoadData(DataGridViewRow r, clsLineItemMaster oUnselLIM, clsLineItemMaster oSelLIM)
        {
            // Guid.Empty marks a missing selected master, so a master load never leaves this cell
            // null.
            if (oSelLIM != null)
            {
                r.Cells[this.DataFieldColumn.Name].Value = oSelLIM.LineItemMasterID;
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
