/*
 * Shows one child model detail as a row: a colored panel on the left toggles selection, a label
 * shows ChildID and ModelID, and a Visible check box sits on the right. Selection is kept only in
 * this control and reported through SelectedStateChanged. The check box writes the detail's
 * Visible flag and raises DetailVisibleStateChanged only when that flag really changes.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

using ZALDETIA.TELDATORCore.Elements.Model;

namespace ZALDETIA.TELDATORDesigner.Controls.TritaryElementControls
{
    /// <summary>
    /// One row of ComplexModelChildModelDetailItemListControl: a child model detail with its select
    /// panel and its visible option (written from the list control, which is its only caller).
    /// </summary>
    public class ComplexModelChildModelDetailItemControl : UserControl
    {
        /// <summary>
        /// SelectedStateChanged is raised on every set of Selected, even when the value is
        /// unchanged.
        /// </summary>
        public event EventHandler SelectedStateChanged;
        public event EventHandler DetailVisibleStateChanged;

        private ComplexModelChildModelDetail oSourceModelDetail = null;
        private bool bSelected = false;

        public ComplexModelChildModelDetailItemControl()
        {
            InitializeComponent();
        }

        public ComplexModelChildModelDetail SourceModelDetail
        {
            get { return oSourceModelDetail; }
            set
            {
                // Setting null clears the reference but leaves the label and check box showing the
                // previous detail.
                oSourceModelDetail = value;
                if (oSourceModelDetail != null)
                {
                    lblID.Text = oSourceModelDetail.ChildID + " (" + oSourceModelDetail.ModelID + ")";
                    // Setting Checked raises CheckedChanged, but the handler finds Visible already
                    // equal and does nothing. Loading a detail therefore raises no
                    // DetailVisibleStateChanged.
                    chkVisible.Checked = oSourceModelDetail.Visible;
                }
            }
        }

        public bool Selected
        {
            get { return bSelected; }
            set
            {
                bSelected = value;
                // Salmon marks a selected row, and steel blue an unselected one.
                pnlSelect.BackColor = bSelected ? Color.LightSalmon : Color.LightSteelBlue;

                if (SelectedStateChanged != null)
                    SelectedStateChanged(this, new EventArgs());
            }
        }

        public bool ShowVisibleOption
        {
            get { return chkVisible.Visible; }
            set { chkVisible.Visible = value; }
        }

        private void pnlSelect_Click(object sender, EventArgs e)
        {
            Selected = !Selected;
        }

        private void chkVisible_CheckedChanged(object sender, EventArgs e)
        {
            // The equality test keeps programmatic updates from writing back or raising the event.
            if (oSourceModelDetail != null && oSourceModelDetail.Visible != chkVisible.Checked)
            {
                oSourceModelDetail.Visible = chkVisible.Checked;

                if (DetailVisibleStateChanged != null)
                    DetailVisibleStateChanged(this, new EventArgs());
            }
        }

        private Panel pnlSelect;
        private Label lblID;
        private CheckBox chkVisible;

        private void InitializeComponent()
        {
            this.pnlSelect = new Panel();
            this.lblID = new Label();
            this.chkVisible = new CheckBox();
            this.SuspendLayout();
            // 
            // pnlSelect
            // 
            this.pnlSelect.BackColor = Color.LightSteelBlue;
            this.pnlSelect.Dock = DockStyle.Left;
            this.pnlSelect.Name = "pnlSelect";
            this.pnlSelect.Size = new Size(25, 34);
            this.pnlSelect.Click += new EventHandler(this.pnlSelect_Click);
            // 
            // chkVisible
            // 
            this.chkVisible.Dock = DockStyle.Right;
            this.chkVisible.Name = "chkVisible";
            this.chkVisible.Size = new Size(60, 34);
            this.chkVisible.Text = "Visible";
            this.chkVisible.CheckedChanged += new EventHandler(this.chkVisible_CheckedChanged);
            // 
            // lblID
            // 
            this.lblID.Dock = DockStyle.Fill;
            this.lblID.Name = "lblID";
            this.lblID.Text = "Unknown";
            this.lblID.TextAlign = ContentAlignment.MiddleLeft;
            // 
            // ComplexModelChildModelDetailItemControl
            // 
            this.Controls.Add(this.lblID);
            this.Controls.Add(this.chkVisible);
            this.Controls.Add(this.pnlSelect);
            this.Name = "ComplexModelChildModelDetailItemControl";
            this.Size = new Size(243, 34);
            this.ResumeLayout(false);
        }
    }
}
