/*
 * Shows a read-only image column that marks line items locked after receipt. LoadData sets one
 * image per row from the item's lock state, and this class defines no save or validation step of
 * its own.
 */
using System;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.GeneralUI
{
    public class SQDColLockedLine : SelectedQuoteData
    {
        private DataGridViewImageColumn column;
        public SQDColLockedLine()
        {
            this.column = new DataGridViewImageColumn();
            this.column.Name = "columnLockedLine";
            this.column.Width = 40;

            this.cDataField = new DataGridViewColumn[] { column };
            this.ReadOnly = true;
            this.Visible = true;
            this.AllowNull = true;
            this.InputWindow = null;
            this.Name = GeneralUIResources.Strings.Lock;
            this.Level = SelectedQuoteLevel.LineItem;
            InitializeComponent();
        }

        public override void LoadData(System.Windows.Forms.DataGridViewRow r, clsLineItem oUnselLI, clsLineItem oSelLI)
        {
            // Only the locked-after-receive state gets the lock icon and its explanatory tooltip.
            // Every other lock type gets a blank image.
            if (oSelLI.LockType == LineItemLockType.ieLockedAfterReceive)
            {
                r.Cells[this.DataFieldColumn.Name].Value = new System.Drawing.Bitmap(Properties.Resources.XPLocked.ToBitmap(), 16, 16);
                r.Cells[this.DataFieldColumn.Name].ToolTipText = "One or more of the work orders associated with this return line has been recieved.";
            }
            else
            {
                // Alternating colors
                if (r.Index % 2 == 1)
                {
                    r.Cells[this.DataFieldColumn.Name].Value = new System.Drawing.Bitmap(Properties.Resources.XPBlankPaleGreen, 16, 16);
                }
                else
                {
                    r.Cells[this.DataFieldColumn.Name].Value = new System.Drawing.Bitmap(Properties.Resources.XPBlank.ToBitmap(), 16, 16);
                }
            }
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
