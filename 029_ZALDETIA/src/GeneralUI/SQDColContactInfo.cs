/*
 * Edits the required contact-information text of each line item, stored in slot 2 of the item's
 * ExtraFields. LoadData copies that slot into the cell, SaveData writes the cell back, and
 * ValidData runs between them so a row ticked in columnSelected does not stay blank. The sPrevious
 * field carries the last non-blank entry across validation calls so that an emptied cell can be
 * refilled.
 */
using System;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary.Quotation;


namespace ZALDETIA.GeneralUI
{
    public class SQDColContactInfo : SelectedQuoteData
    {
        /// <summary>
        /// Last non-blank contact text seen by ValidData. It lives on the column object, so every
        /// row of this column shares it.
        /// </summary>
        private string sPrevious;

        public SQDColContactInfo()
        {
            DataGridViewTextBoxColumn column = new DataGridViewTextBoxColumn();
            column.Name = "columnContactInfo";
            column.Width = 150;

            this.cDataField = new DataGridViewColumn[] { column };
            this.ReadOnly = false;
            this.Visible = true;
            this.AllowNull = false;
            this.InputWindow = null;
            this.Name = GeneralUIResources.Strings.ContactInformationAsterik;
            this.Level = SelectedQuoteLevel.LineItem;
            InitializeComponent();
        }

        public override void LoadData(DataGridViewRow r, clsLineItem oUnselLI, clsLineItem oSelLI)
        {
            r.Cells[this.cDataField[0].Name].Value = oSelLI.ExtraFields[2];
        }

        public override void SaveData(DataGridViewRow r, clsLineItem oUnselLI, clsLineItem oSelLI)
        {
            // A null cell is saved as an empty string, so this method never writes null into
            // ExtraFields[2].
            if (r.Cells[this.DataFieldColumn.Name].Value != null)
            {
                oSelLI.ExtraFields[2] = r.Cells[this.cDataField[0].Name].Value.ToString();
            }
            else
            {
                oSelLI.ExtraFields[2] = "";
            }
        }

        public override bool ValidData(DataGridViewRow r, object oRestore, ref Boolean bMsgBox, Boolean bSaving)
        {
            // Always cleared, so this column never asks the caller to show a message box.
            bMsgBox = false;

            // Dont bother if the line item is automatically selected (e.i. readonly)
            if (!AllowNull)
            {
                // Check if its a selected row
                if ((Boolean)r.Cells["columnSelected"].Value == true)
                {
                    try
                    {
                        // Prefers the column Tag as the refill text. If reading it throws, for
                        // example on a null Tag, sPrevious keeps its earlier value.
                        sPrevious = this.DataFieldColumn.Tag.ToString();
                    }
                    catch
                    {
                    }

                    if (r.Cells[this.DataFieldColumn.Name].Value == null || r.Cells[this.DataFieldColumn.Name].Value.ToString().Length == 0)
                    {
                        if (bSaving)
                        {
                            // During a save, a blank selected row is rejected rather than
                            // refilled.
                            return false;
                        }
                        else
                        {
                            // Outside a save, a blank cell is refilled from sPrevious only when
                            // there is no restore value. Whenever a restore value is supplied, the
                            // row is rejected.
                            if (sPrevious != null && !sPrevious.Equals("") && oRestore == null)
                            {
                                r.Cells[this.DataFieldColumn.Name].Value = sPrevious;
                                return true;
                            }
                            else if (oRestore != null)
                            {
                                if (oRestore.ToString().Length > 0)
                                    return false;
                            }
                            return false;
                        }
                    }
                }
                else if ((Boolean)r.Cells["columnSelected"].Value == false)
                {
                    // An unselected row holding non-whitespace text is ticked as selected when a
                    // restore value exists; otherwise its text is wiped. Either way, text and
                    // selection end up agreeing.
                    if (r.Cells[this.DataFieldColumn.Name].Value != null && !r.Cells[this.DataFieldColumn.Name].Value.ToString().Trim().Equals(""))
                    {
                        if (oRestore != null)
                        {
                            r.Cells["columnSelected"].Value = true;
                        }
                        else
                        {
                            r.Cells[this.DataFieldColumn.Name].Value = null;
                        }
                    }
                }
            }

            // Remembers the current non-blank entry, so a refill from sPrevious stores that same
            // text again.
            if (r.Cells[this.cDataField[0].Name].Value != null && !r.Cells[this.cDataField[0].Name].Value.ToString().Trim().Equals(""))
            {
                sPrevious = (string)r.Cells[this.cDataField[0].Name].Value;
            }

            return true;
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
