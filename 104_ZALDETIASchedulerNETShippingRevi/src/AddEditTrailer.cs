// AddEditTrailer, used by TrailerControl's Add and Edit: a trailer's name, numbers, size, type, capacities and branch,
// written back to the truck on OK.
using System;
using System.Data;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.SchedulerNET.ShippingRevised
{
    public class AddEditTrailer : Form
    {
        /// <summary>
        /// The truck passed to Initialize. OK writes the edited values straight into this object,
        /// so the caller sees them on the same instance.
        /// </summary>
        private Truck m_oTruck;
        private TextBox txtName, txtVinNumber, txtPlateNumber, txtSize, txtType, txtCapacity, txtAreaCapacity;
        private ComboBox cbxBranch;
        private Button btnOK;
        private Button btnCancel;

        public AddEditTrailer()
        {
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new System.Drawing.Size(340, 290);
            txtName = Row("txtName", "Name:", 0);
            txtVinNumber = Row("txtVinNumber", "VIN #:", 1);
            txtPlateNumber = Row("txtPlateNumber", "Plate #:", 2);
            txtSize = Row("txtSize", "Size:", 3);
            txtType = Row("txtType", "Type:", 4);
            txtCapacity = Row("txtCapacity", "Capacity:", 5);
            txtAreaCapacity = Row("txtAreaCapacity", "Area Capacity:", 6);
            Controls.Add(new Label { Text = "Branch:", Left = 8, Top = 8 + 7 * 30, Width = 100 });
            cbxBranch = new ComboBox { Name = "cbxBranch", DropDownStyle = ComboBoxStyle.DropDownList, Left = 112, Top = 5 + 7 * 30, Width = 220 };
            btnOK = new Button { Name = "btnOK", Text = "OK", Left = 176, Top = 258, Width = 75 };
            btnCancel = new Button { Name = "btnCancel", Text = "Cancel", Left = 257, Top = 258, Width = 75, DialogResult = DialogResult.Cancel };
            btnOK.Click += btnOK_Click;
            Controls.AddRange(new Control[] { cbxBranch, btnOK, btnCancel });
            AcceptButton = btnOK;
            CancelButton = btnCancel;
        }

        /// <summary>
        /// Adds one caption and text box pair on row index row, 30 pixels per row. For example, row
        /// 2 puts the label at top 68 and the box at top 65, so the box sits 3 pixels higher to
        /// line up with the label text. Rows 0 to 6 are the text boxes; the branch combo box takes
        /// row 7 by hand.
        /// </summary>
        private TextBox Row(string name, string caption, int row)
        {
            Controls.Add(new Label { Text = caption, Left = 8, Top = 8 + row * 30, Width = 100 });
            TextBox box = new TextBox { Name = name, Left = 112, Top = 5 + row * 30, Width = 220 };
            Controls.Add(box);
            return box;
        }

        /// <summary>Shows the truck; the branches are the user's parent branches (Name, BranchID), the default one picked for a new truck.</summary>
        public void Initialize(Truck truck, bool edit, DataSet branches, int parentBranchDefault, bool useFENMEROSchema)
        {
            m_oTruck = truck;
            Text = edit ? "Edit Trailer" : "Add Trailer";
            txtName.Text = truck.Name;
            txtVinNumber.Text = truck.VinNumber;
            txtPlateNumber.Text = truck.PlateNumber;
            txtSize.Text = truck.Size;
            txtType.Text = truck.Type;
            // Capacities are shown with the current culture, the same culture TryParse uses to
            // read them back on OK.
            txtCapacity.Text = truck.Capacity.ToString();
            txtAreaCapacity.Text = truck.AreaCapacity.ToString();
            cbxBranch.DisplayMember = "Name";
            cbxBranch.ValueMember = "BranchID";
            // Without branch data the list is unbound and empty, and OK then leaves the truck's
            // branch as it was.
            cbxBranch.DataSource = branches != null && branches.Tables.Count > 0 ? branches.Tables[0] : null;
            // Gives the combo box its own binding context, so its current row is not shared with
            // other controls bound to the same table.
            cbxBranch.BindingContext = new BindingContext();
            // An edited truck keeps its own branch; a new one starts on the default parent branch.
            int branchID = edit ? truck.BranchID : parentBranchDefault;
            foreach (DataRowView row in cbxBranch.Items)
            {
                // IDs are compared as text. The loop does not stop at a match, so with duplicate
                // IDs the last one ends up selected. With no match, the selection is left as
                // binding set it.
                if (Convert.ToString(row["BranchID"]) == branchID.ToString())
                {
                    cbxBranch.SelectedItem = row;
                }
            }
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            double capacity;
            decimal areaCapacity;
            // The name may not be blank; it is trimmed both here and when stored.
            if (txtName.Text.Trim().Length == 0)
            {
                ZALDETIABox.Show("Please enter the trailer's name!", "Warning");
                return;
            }
            // Both capacities must parse: capacity as double, area capacity as decimal. An empty
            // box fails, and one bad value blocks the whole save.
            if (!double.TryParse(txtCapacity.Text, out capacity) || !decimal.TryParse(txtAreaCapacity.Text, out areaCapacity))
            {
                ZALDETIABox.Show("Please enter a valid capacity to continue!", "Warning");
                return;
            }
            // The truck is changed only after every check has passed, so a rejected OK leaves it
            // untouched.
            m_oTruck.Name = txtName.Text.Trim();
            m_oTruck.VinNumber = txtVinNumber.Text;
            m_oTruck.PlateNumber = txtPlateNumber.Text;
            m_oTruck.Size = txtSize.Text;
            m_oTruck.Type = txtType.Text;
            m_oTruck.Capacity = capacity;
            m_oTruck.AreaCapacity = areaCapacity;
            DataRowView branch = cbxBranch.SelectedItem as DataRowView;
            // With no branch selected, the truck keeps its BranchID and BranchName.
            if (branch != null)
            {
                m_oTruck.BranchID = Convert.ToInt32(branch["BranchID"]);
                m_oTruck.BranchName = Convert.ToString(branch["Name"]);
            }
            // Setting DialogResult closes the modal dialog. OK has no DialogResult of its own, so
            // failed checks keep the dialog open.
            DialogResult = DialogResult.OK;
        }
    }
}
