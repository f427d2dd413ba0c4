/*
 * Provides a quotation grid column of buttons for line-item notes. The constructor builds a single
 * button column, sets the display settings, then calls InitializeComponent, which copies ReadOnly,
 * Visible and Name onto that column, so those settings must be assigned first. A click matches the
 * row's line-item GUID against the selected quotation, loads that item's notes and opens a modal
 * notes window only when notes exist. ValidData rejects an empty cell and can put back a prior
 * value.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.GeneralUI;
using WeltaRia.ProgrammingPoints;

namespace ZALDETIA.CenterpointUI
{
    public class SQDColNotes : SelectedQuoteData
    {
        //Create new button column in DataGridView
        private DataGridViewButtonColumn column;

        //object being passed in
        private clsApplicationObject m_oAppObject;

        private Icon m_oIcon;
        private AProgrammingPoints m_oProgrammingPoint;

        public SQDColNotes(clsApplicationObject oAppObject, Icon oIcon, AProgrammingPoints programmingPoint)
        {
            // Initialize column.
            column = new DataGridViewButtonColumn();
            column.Name = "columnNotes";
            // With this set, every button shows the column's Text, which is the configured notes
            // name, rather than its cell value.
            column.UseColumnTextForButtonValue = true;

            //Set Notes name
            column.Text = oAppObject.AppConfig.NotesDisplayName;

            // The Text property below casts element 0 of this array back to a button column, so it
            // must stay a DataGridViewButtonColumn.
            cDataField = new DataGridViewColumn[] { column };

            //ReadOnly defaults
            this.ReadOnly = false; //false by default
            this.Visible = true;
            this.AllowNull = false;
            this.InputWindow = null;
            this.Name = oAppObject.AppConfig.NotesDisplayName;
            this.Level = SelectedQuoteLevel.LineItem;
            this.m_oAppObject = oAppObject;
            this.m_oIcon = oIcon;
            this.m_oProgrammingPoint = programmingPoint;

            InitializeComponent();
        }
        public string Text
        {
            get
            {
                return ((DataGridViewButtonColumn)this.cDataField[0]).Text;
            }
            set
            {
                ((DataGridViewButtonColumn)this.cDataField[0]).Text = value;
            }
        }
        public override void IsClicked(IWin32Window oOwner, DataGridViewRow r, clsQuotation oUnselQuote, clsQuotation oSelQuote)
        {
            //Find LineItem
            clsLineItem oLineItem = new clsLineItem();
            clsLineItemMaster oLineItemMaster = new clsLineItemMaster();
            // The loop does not stop at a match, so with duplicate IDs the last one wins, and with
            // no match the empty objects created above are passed on. The Guid constructor throws
            // if the cell text is not a GUID.
            foreach (clsLineItemMaster lim in oSelQuote.LineItemMasters)
                foreach (clsLineItem li in lim.LineItems)
                    if (li.LineItemID == new Guid(r.Cells["columnLIGuid"].Value.ToString()))
                    {
                        oLineItem = li;
                        oLineItemMaster = lim;
                    }

            //Load Icon
            Icon oIcon = m_oIcon;

            //Load Notes
            bool hasNotes;
            List<NoteRuntimeInformation> LineItemNotes = this.m_oAppObject.GetLineItemNotesForDisplay(null, oLineItem, false, out hasNotes, null, null);


            //Create and show input window if there's a note of the proper properties
            if (hasNotes)
            {
                // The new window is kept in InputWindow, replacing the reference from any earlier
                // click.
                base.InputWindow = new FormLineItemNotes(oIcon, m_oAppObject, oLineItem, null, LineItemNotes, oLineItemMaster, m_oProgrammingPoint);

                this.InputWindow.ShowDialog(oOwner);
            }
        }
        public override bool ValidData(DataGridViewRow r, object oRestore)
        {
            //If NOT null then data is VALID
            if (this.AllowNull == false)
            {
                if (r.Cells[this.DataFieldColumn.Name].Value == null)
                {
                    // When a restore value is given, it is written back into the cell, but the
                    // result is still false.
                    if (oRestore != null)
                        r.Cells[this.DataFieldColumn.Name].Value = oRestore;
                    return false;
                }
            }

            return true;
        }
        public override void InitializeComponent()
        {
            base.InitializeComponent();
            this.DataFieldColumn.ReadOnly = this.ReadOnly; //Set Read-only attribute
            this.DataFieldColumn.Visible = this.Visible; //Set Visible attribute
            this.DataFieldColumn.HeaderText = this.Name; //Set Visible column name
        }
    }
}
