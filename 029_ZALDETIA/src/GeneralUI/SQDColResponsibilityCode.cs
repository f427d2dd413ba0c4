/*
 * Offers a required responsibility-code drop-down for line items and maps between displayed labels
 * and responsibility code IDs. The constructor adds one item per code and picks a default,
 * LoadData shows a line item's code as its label, and SaveData maps the label back to an ID.
 * ValidData refills or rejects blank selected rows and records the last valid choice as the new
 * default in Previous.
 */
using System;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;


namespace ZALDETIA.GeneralUI
{
public class SQDColResponsibilityCode : SelectedQuoteData
{
    private DataGridViewComboBoxColumn column;
    /// <summary>
    /// Every code in the list passed in gets a drop-down item and stays matchable in LoadData and
    /// SaveData.
    /// </summary>
    public ResponsibilityCodeList oRCList;
    public SQDColResponsibilityCode(ResponsibilityCodeList oRCList)
    {
        this.column = new DataGridViewComboBoxColumn();
        this.column.FlatStyle = FlatStyle.Flat;
        this.column.Name = "columnResponsibilityCode";

        this.oRCList = oRCList;

        this.column.Width = 150;
        // A blank first item lets a row show no code.
        this.column.Items.Add("");
        foreach (ResponsibilityCode oRC in oRCList)
        {
            // Labels take the form Code - Description. For example, code A with description
            // Shipping gives "A - Shipping", and SaveData must rebuild the same text to match.
            column.Items.Add(oRC.Code + " - " + oRC.Description);
        }

        // The default is the first code when the list has any; otherwise it is the blank item.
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
        this.Name = GeneralUIResources.Strings.ResponsibilityCodeAsterik;
        this.Level = SelectedQuoteLevel.LineItem;

        InitializeComponent();
    }

    public override void LoadData(DataGridViewRow r, clsLineItem oUnselLI, clsLineItem oSelLI)
    {
        // Starts from the default. A code of -1 or a zero quantity then blanks the cell. Otherwise
        // the matching label replaces the default, and an unmatched ID keeps it.
        r.Cells[this.DataFieldColumn.Name].Value = this.Previous;

        // bug#21125 BravoWeb causing lines with 0 qty to be reset to default reason code
        if (oSelLI.ResponsibilityCode != -1 && oSelLI.Quantity != 0)
        {
            try
            {
                foreach (ResponsibilityCode oRC in oRCList)
                {
                    if (oRC.ID == oSelLI.ResponsibilityCode)
                    {
                        r.Cells[this.DataFieldColumn.Name].Value = oRC.Code + " - " + oRC.Description;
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
        // A blank or null cell stores -1, which LoadData reads as no code.
        if (r.Cells[this.DataFieldColumn.Name].Value == null || r.Cells[this.DataFieldColumn.Name].Value.ToString() == "")
        {
            oSelLI.ResponsibilityCode = -1;
            return;
        }

        foreach (ResponsibilityCode oRC in oRCList)
        {
            // The cell text is compared with each rebuilt label. The last match wins, and with no
            // match the existing ResponsibilityCode is kept.
            if ((oRC.Code + " - " + oRC.Description) == r.Cells[this.DataFieldColumn.Name].Value.ToString())
            {
                oSelLI.ResponsibilityCode = oRC.ID;
            }
        }
    }

    public override bool ValidData(DataGridViewRow r, object oRestore)
    {
        // Validation when we are hiding a row
        if (oRestore == null)
        {
            // With no restore value, a filled cell passes. An empty selected row takes Previous,
            // or fails if Previous is blank. An empty unselected row is set to the empty string.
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
            // For a blank selected row, a non-empty restore value is used before Previous. If both
            // are empty, the row is invalid.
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
            // fallback for later blank selected rows.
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
