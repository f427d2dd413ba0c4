/*
 * The caller fills AvailableOffsetGroupTypes, which is the list box's data source, shows the form
 * as a dialog and on OK reads SelectedOffsetGroupType. OK starts disabled and is enabled only
 * while a type is selected.
 */
using System.ComponentModel;
using System.Windows.Forms;
using WeltaRiaEditor.PKScriptGenerator;

namespace WeltaRiaEditor.DrawingDiscovery.UI
{
    /// <summary>
    /// Asks which type a new offset group is, from the available group types; OK needs a choice.
    /// </summary>
    public class SelectDrawingGroupTypeForm : Form
    {
        private readonly BindingList<DrawingOffsetGroupType> oAvailableOffsetGroupTypes = new BindingList<DrawingOffsetGroupType>();
        private readonly ListBox lbxGroupTypes = new ListBox { Dock = DockStyle.Fill, DisplayMember = "Name" };
        /// <summary>
        /// Disabled until the list box has a selection; the SelectedIndexChanged handler below
        /// enables it.
        /// </summary>
        private readonly Button btnOK = new Button { Text = "OK", DialogResult = DialogResult.OK, Dock = DockStyle.Right, Enabled = false };
        private readonly Button btnCancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Dock = DockStyle.Right };

        public SelectDrawingGroupTypeForm()
        {
            Panel pnlButtons = new Panel { Dock = DockStyle.Bottom, Height = 30 };
            pnlButtons.Controls.Add(this.btnOK);
            pnlButtons.Controls.Add(this.btnCancel);
            this.Controls.Add(this.lbxGroupTypes);
            this.Controls.Add(pnlButtons);
            this.Text = "Offset Group Type";
            this.AcceptButton = this.btnOK;
            this.CancelButton = this.btnCancel;
            // Bound to the live list, so types the caller adds after construction appear in the
            // box.
            this.lbxGroupTypes.DataSource = this.oAvailableOffsetGroupTypes;
            // Evaluated again on every selection change, so OK is disabled again whenever the
            // selection is cleared.
            this.lbxGroupTypes.SelectedIndexChanged += (sender, e) => this.btnOK.Enabled = this.SelectedOffsetGroupType != null;
        }

        public BindingList<DrawingOffsetGroupType> AvailableOffsetGroupTypes
        {
            get { return this.oAvailableOffsetGroupTypes; }
        }

        public DrawingOffsetGroupType SelectedOffsetGroupType
        {
            // Null when nothing is selected; otherwise the DrawingOffsetGroupType object taken
            // from the available list.
            get { return (DrawingOffsetGroupType)this.lbxGroupTypes.SelectedItem; }
        }
    }
}
