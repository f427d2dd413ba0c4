// FormDiscountCodesList, opened from 009's main window (Tools menu): the discount codes the data access holds,
// read-only.
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;

namespace ZALDETIA.PriceMods
{
    public class FormDiscountCodesList : Form
    {
        public FormDiscountCodesList(Icon icon, clsApplicationObject appObject)
        {
            Icon = icon;
            Text = "Discount Codes";
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(600, 400);
            // The grid is read-only and cannot add or remove rows; when the application has no
            // data access its source is null and the grid stays empty.
            DataGridView grid = new DataGridView
            {
                Dock = DockStyle.Fill, ReadOnly = true, AllowUserToAddRows = false, AllowUserToDeleteRows = false,
                AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedCells,
                DataSource = appObject.DataAccess == null ? null : appObject.DataAccess.GetAllDiscountCodes()
            };
            // Used as CancelButton, so Esc closes the window as Close does.
            Button btnClose = new Button { Text = "Close", DialogResult = DialogResult.Cancel, Dock = DockStyle.Bottom };
            Controls.Add(grid);
            Controls.Add(btnClose);
            CancelButton = btnClose;
        }
    }
}
