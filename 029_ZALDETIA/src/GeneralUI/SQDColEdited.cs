/*
 * Adds a hidden, editable checkbox column whose value each load resets to false, for both line
 * item and master rows.
 */
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.GeneralUI
{
    public class SQDColEdited : SelectedQuoteData
    {
        DataGridViewCheckBoxColumn column;

        public SQDColEdited() : base()
        {
            column = new DataGridViewCheckBoxColumn();
            column.Name = "columnEdited";
            this.cDataField = new System.Windows.Forms.DataGridViewColumn[] { column };

            this.ReadOnly = false;
            this.Visible = false;
            this.AllowNull = false;
            this.InputWindow = null;
            this.Name = "";
            this.Level = SelectedQuoteLevel.LineItem;
            this.InitializeComponent();
        }

        public override void LoadData(DataGridViewRow r, clsLineItemMaster oUnselLIM, clsLineItemMaster oSelLIM)
        {
            // Reset on every load, so a reloaded row starts out unmarked.
            r.Cells[this.DataFieldColumn.Name].Value = false;
        }

        public override void LoadData(DataGridViewRow r, clsLineItem oUnselLI, clsLineItem oSelLI)
        {
            r.Cells[this.DataFieldColumn.Name].Value = false;
        }

        /// <summary>
        /// Copies the hidden, editable settings from the constructor onto the checkbox column.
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
