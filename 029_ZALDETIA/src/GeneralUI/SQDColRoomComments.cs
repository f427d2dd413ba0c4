/*
 * Provides an editable room column. Line item rows show and save the selected item's Room. In the
 * template-option master workflow, a master row's value is pushed to each line item of the
 * selected master through SetAllRoom. The Append flag passed to the constructor is only stored and
 * exposed through AppendValue.
 */
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

using ZALDETIA.GeneralUI.GeneralUIResources;

namespace ZALDETIA.GeneralUI
{
    public class SQDColRoomComments : SelectedQuoteData
    {
        DataGridViewTextBoxColumn m_oColumn;
        bool m_bAppend;

        public SQDColRoomComments(string ColumnName, bool Append) : base()
        {
            m_oColumn = new DataGridViewTextBoxColumn();
            m_oColumn.Name = "columnRoomComments";
            m_oColumn.Width = 250;
            this.cDataField = new System.Windows.Forms.DataGridViewColumn[] { m_oColumn };

            this.ReadOnly = false;
            this.Visible = true;
            this.AllowNull = true;
            this.InputWindow = null;
            this.Name = ColumnName;
            this.Level = SelectedQuoteLevel.LineItem;
            m_bAppend = Append;
            this.InitializeComponent();
        }

        public override void LoadData(DataGridViewRow oDGVRow, clsLineItem oUnselLI, clsLineItem oSelLI)
        {
            // In the template-option master workflow, line item loads leave the cell unchanged.
            if (this.WorkFlow == SelectedQuoteDataWorkFlows.TemplateOptionLineItemMaster)
            {
                return;
            }
            if (oSelLI != null)
            {
                oDGVRow.Cells[this.DataFieldColumn.Name].Value = oSelLI.Room;
            }
        }

        public override void SaveData(DataGridViewRow r, clsLineItemMaster oUnselLIM, clsLineItemMaster oSelLIM)
        {
            if (this.WorkFlow == SelectedQuoteDataWorkFlows.TemplateOptionLineItemMaster)
            {
                // A null cell leaves every room as it was; otherwise each line item of the
                // selected master gets the same text.
                if (r.Cells[this.DataFieldColumn.Name].Value != null)
                {
                    string sRoom = r.Cells[this.DataFieldColumn.Name].Value.ToString();
                    foreach (clsLineItem oLI in oSelLIM.LineItems)
                    {
                        oLI.SetAllRoom(sRoom);
                    }
                }
            }
        }

        public override void SaveData(DataGridViewRow oDGVRow, clsLineItem oUnselLI, clsLineItem oSelLI)
        {
            if (oSelLI != null)
            {
                // A null cell keeps the stored room.
                if (oDGVRow.Cells[this.DataFieldColumn.Name].Value != null)
                {
                    oSelLI.Room = oDGVRow.Cells[this.DataFieldColumn.Name].Value.ToString();
                }
            }
        }

        public override bool ValidData(DataGridViewRow oDGVRow, object oRestore)
        {
            // AllowNull starts true, so this accepts everything unless the setting changes; when
            // it is false, only ticked rows need non-empty text.
            if (!this.AllowNull)
            {
                if ((bool)oDGVRow.Cells["columnSelected"].Value == false)
                {
                    return true;
                }
                else
                {
                    if (oDGVRow.Cells[this.DataFieldColumn.Name].Value != null && oDGVRow.Cells[this.DataFieldColumn.Name].Value.ToString().Length > 0)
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

        public override void InitializeComponent()
        {
            base.InitializeComponent();
            this.DataFieldColumn.ReadOnly = this.ReadOnly;
            this.DataFieldColumn.Visible = this.Visible;
            this.DataFieldColumn.HeaderText = this.Name;
        }

        /// <summary>
        /// Holds the Append value from the constructor; nothing in this class reads it.
        /// </summary>
        public bool AppendValue
        {
            get
            {
                return m_bAppend;
            }
            set
            {
                m_bAppend = value;
            }
        }
    }
}
