/*
 * Adds a hidden, read-only column holding the unselected master's LineItemMasterID for master
 * rows, or Guid.Empty when there is no unselected master.
 */
using System;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.GeneralUI
{
    public class SQDColLIMGuidParent : SelectedQuoteData
    {
        DataGridViewTextBoxColumn column;

        public SQDColLIMGuidParent() : base()
        {
            column = new DataGridViewTextBoxColumn();
            column.Name = "columnLIMGuidParent";
            this.cDataField = new System.Windows.Forms.DataGridViewColumn[] { column };

            this.ReadOnly = true;
            this.Visible = false;
            this.AllowNull = false;
            this.InputWindow = null;
            this.Name = "LIMGuidParent";
            this.Level = SelectedQuoteLevel.LineItem;
            this.InitializeComponent();
        }

        public override void LoadData(DataGridViewRow r, clsLineItemMaster oUnselLIM, clsLineItemMaster oSelLIM)
        {
            // Guid.Empty marks a missing unselected master, so a master load never leaves this
            // cell null.
            if (oUnselLIM != null)
            {
                r.Cells[this.DataFieldColumn.Name].Value = oUnselLIM.LineItemMasterID;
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
