/*
 * Shows a line item or master description in a single grid cell, flattening multi-line text for
 * display and turning it back into lines on save when the column is editable. When loading, the
 * unselected item's text is used before the selected one's. As constructed the column is
 * read-only, so SaveData writes nothing and ValidData restores any previous value.
 */
using System;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

using ZALDETIA.GeneralUI.GeneralUIResources;

namespace ZALDETIA.GeneralUI
{
    public class SQDColDescription : SelectedQuoteData
    {
        DataGridViewTextBoxColumn column;

        public SQDColDescription() : base()
        {
            column = new DataGridViewTextBoxColumn();
            column.Name = "columnDescription";
            column.Width = 250;
            this.cDataField = new System.Windows.Forms.DataGridViewColumn[] { column };

            this.ReadOnly = true;
            this.Visible = true;
            this.AllowNull = false;
            this.InputWindow = null;
            this.Name = Strings.Description;
            this.Level = SelectedQuoteLevel.LineItem;
            this.InitializeComponent();
        }

        public override void LoadData(DataGridViewRow r, clsLineItem oUnselLI, clsLineItem oSelLI)
        {
            if (oUnselLI != null)
            {
                // Line feeds become " - ", and carriage returns and tabs are dropped. For "A\r\nB"
                // the first replace gives "A\r - B" and the second gives "A - B".
                r.Cells[this.DataFieldColumn.Name].Value = oUnselLI.Description.Replace("\n", " - ").Replace("\r", "").Replace("\t", "");
            }
            else if (oSelLI != null)
            {
                r.Cells[this.DataFieldColumn.Name].Value = oSelLI.Description.Replace("\n", " - ").Replace("\r", "").Replace("\t", "");
            }
        }

        public override void LoadData(DataGridViewRow r, clsLineItemMaster oUnselLIM, clsLineItemMaster oSelLIM)
        {
            // Master descriptions are shown only in the template-option master workflow; otherwise
            // the cell is left as it is.
            if (this.WorkFlow == SelectedQuoteDataWorkFlows.TemplateOptionLineItemMaster)
            {
                if (oUnselLIM != null)
                {
                    r.Cells[this.DataFieldColumn.Name].Value = oUnselLIM.Description.Replace("\n", " - ").Replace("\r", "").Replace("\t", "");
                }
                else if (oSelLIM != null)
                {
                    r.Cells[this.DataFieldColumn.Name].Value = oSelLIM.Description.Replace("\n", " - ").Replace("\r", "").Replace("\t", "");
                }
            }
        }

        public override void SaveData(DataGridViewRow r, clsLineItem oUnselLI, clsLineItem oSelLI)
        {
            if (!this.ReadOnly)
            {
                if (oUnselLI != null)
                {
                    // Each " - " becomes a line break, so a " - " typed into the text also turns
                    // into a new line; both items get the same text when both exist.
                    oUnselLI.Description = r.Cells[this.DataFieldColumn.Name].Value.ToString().Replace(" - ", Environment.NewLine);
                }
                if (oSelLI != null)
                {
                    oSelLI.Description = r.Cells[this.DataFieldColumn.Name].Value.ToString().Replace(" - ", Environment.NewLine);
                }

            }
        }

        public override bool ValidData(DataGridViewRow r, object oRestore)
        {
            if (this.ReadOnly)
            {
                if (oRestore != null)
                {
                    r.Cells[this.DataFieldColumn.Name].Value = oRestore;
                }
                return true;
            }
            else
            {
                // When empty values are not allowed, a null cell fails after the previous value,
                // if any, is restored.
                if (!this.AllowNull)
                {
                    if (r.Cells[this.DataFieldColumn.Name].Value == null)
                    {
                        if (oRestore != null)
                        {
                            r.Cells[this.DataFieldColumn.Name].Value = oRestore;
                            return false;
                        }
                        else
                        {
                            return false;
                        }
                    }
                    else
                    {
                        return true;
                    }
                }
                else
                {
                    return true;
                }
            }
        }

        /// <summary>
        /// Copies the constructor's settings onto the grid column, which is why the constructor
        /// assigns them first.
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
