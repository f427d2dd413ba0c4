/*
 * Offers a required reason-code drop-down for line items on returns and maps between displayed
 * labels and reason code IDs. The constructor builds the items and a list of only the codes
 * allowed on returns. LoadData turns an item's ID into its label, SaveData turns the label back
 * into an ID, and ValidData keeps selected rows from staying blank. Cell text is matched to codes
 * only through labels, so every method must build them the same way.
 */
using System;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;


namespace ZALDETIA.GeneralUI
{
public class SQDColReasonCode : SelectedQuoteData
{

    private DataGridViewComboBoxColumn column;
    /// <summary>
    /// After construction this holds only the codes allowed on returns, not the list passed in.
    /// Lookups in LoadData and SaveData therefore ignore all other codes.
    /// </summary>
    public ReasonCodeList oRCList;
    public SQDColReasonCode(ReasonCodeList oRCList)
    {
        this.column = new DataGridViewComboBoxColumn();
        this.column.FlatStyle = FlatStyle.Flat;
        this.column.Name = "columnReasonCode";

        this.oRCList = oRCList;

        this.column.Width = 278;
        // The first item is blank so that a row can show no code.
        this.column.Items.Add("");
        ReasonCodeList newReasonCodeList = new ReasonCodeList();

        foreach (ReasonCode oRC in oRCList)
        {
            if (oRC.AllowOnReturns)
            {
                // Labels take the form Code - Description - DiscountPct%. For example, code A,
                // description Broken and 5 give "A - Broken - 5%".
                column.Items.Add(oRC.Code + " - " + oRC.Description + " - " + oRC.DiscountPct.ToString() + "%");
                newReasonCodeList.Add(oRC);
            }
        }

        this.oRCList = newReasonCodeList;

        // The default is the first allowed code when one exists; otherwise it is the blank item.
        if (this.column.Items.Count > 1)
        {
            this.Previous = this.column.Items[1];
        }
        else
        {
            this.Previous = this.column.Items[0];
        }

        this.cDataField = new DataGridViewColumn[] { column };
        this.ReadOnly = false;
        this.Visible = true;
        this.AllowNull = false;
        this.InputWindow = null;
        this.Name = GeneralUIResources.Strings.ReasonCodeAsterik;
        this.Level = SelectedQuoteLevel.LineItem;

        InitializeComponent();
    }

    public override void LoadData(DataGridViewRow r, clsLineItem oUnselLI, clsLineItem oSelLI)
    {
        // Starts from the default. A ReasonCode of -1 or a zero quantity then blanks the cell.
        // Otherwise the matching label replaces the default, and an ID with no match leaves the
        // default in place.
        r.Cells[this.DataFieldColumn.Name].Value = this.Previous;

        // bug#21125 BravoWeb causing lines with 0 qty to be reset to default reason code
        if (oSelLI.ReasonCode != -1 && oSelLI.Quantity != 0)
        {
            try
            {
                foreach (ReasonCode oRC in oRCList)
                {
                    if (oRC.ID == oSelLI.ReasonCode)
                    {
                        r.Cells[this.DataFieldColumn.Name].Value = oRC.Code + " - " + oRC.Description + " - " + oRC.DiscountPct.ToString() + "%";
                    }
                }
            }
            catch
            {
                r.Cells[this.DataFieldColumn.Name].Value = this.Previous;
            }
        }

        else
        {
            r.Cells[this.DataFieldColumn.Name].Value = "";
        }
    }

    public override void SaveData(DataGridViewRow r, clsLineItem oUnselLI, clsLineItem oSelLI)
    {
        // A blank or null cell stores -1, the value LoadData reads as no code.
        if (r.Cells[this.DataFieldColumn.Name].Value == null || r.Cells[this.DataFieldColumn.Name].Value.ToString() == "")
        {
            oSelLI.ReasonCode = -1;
            return;
        }

        foreach (ReasonCode oRC in oRCList)
        {
            // Labels are rebuilt and compared as text. If several codes match, the last one wins;
            // if none match, the existing ReasonCode is kept.
            if ((oRC.Code + " - " + oRC.Description + " - " + oRC.DiscountPct.ToString() + "%") == r.Cells[this.DataFieldColumn.Name].Value.ToString())
            {
                oSelLI.ReasonCode = oRC.ID;
            }
        }
    }

    public override bool ValidData(DataGridViewRow r, object oRestore)
    {
        // Validation when we are hiding a row
        if (oRestore == null)
        {
            // With no restore value, a filled cell passes. An empty selected row takes Previous,
            // or fails when Previous is blank. An empty unselected row is set to the empty string.
            if (r.Cells[this.DataFieldColumn.Name].Value != null && r.Cells[this.DataFieldColumn.Name].Value.ToString().Length > 0)
            {
                return true;
            }
            else
            {
                if ((Boolean)r.Cells["columnSelected"].Value == true && this.Previous.ToString().Length > 0)
                {
                    r.Cells[this.DataFieldColumn.Name].Value = this.Previous;
                }
                else if ((Boolean)r.Cells["columnSelected"].Value == true && this.Previous.ToString().Length == 0)
                {
                    return false;
                }
                else
                {
                    r.Cells[this.DataFieldColumn.Name].Value = "";
                }
                return true;
            }
        }


        // Check if column data has changed
        if (r.Cells[this.DataFieldColumn.Name].Value == null && (Boolean)r.Cells["columnSelected"].Value == false)
        {
            return true;
        }
        else if ((r.Cells[this.DataFieldColumn.Name].Value == null && (Boolean)r.Cells["columnSelected"].Value == true) || 
            (r.Cells[this.DataFieldColumn.Name].Value.ToString() == "" && (Boolean)r.Cells["columnSelected"].Value == true))
        {
            // For a blank selected row, a non-empty restore value wins over Previous. If both are
            // empty, the row is invalid.
            if (oRestore != null && oRestore.ToString() != "")
            {
                r.Cells[this.DataFieldColumn.Name].Value = oRestore;
            }
            else if (this.Previous != null && this.Previous.ToString().Length > 0)
            {
                r.Cells[this.DataFieldColumn.Name].Value = this.Previous;
            }
            else
            {
                return false;
            }
        }
        if (r.Cells[this.DataFieldColumn.Name].Value != null && r.Cells[this.DataFieldColumn.Name].Value.ToString() != "" && (Boolean)r.Cells["columnSelected"].Value == false)
        {
            // Choosing a code on an unselected row ticks that row as selected.
            r.Cells["columnSelected"].Value = true;
        }


        // Set previous value to current valid value
        if ((Boolean)r.Cells["columnSelected"].Value == true)
        {
            // Previous is one value for the whole column, so the last valid choice becomes the
            // fallback for the next blank selected row.
            this.Previous = r.Cells[this.DataFieldColumn.Name].Value;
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
