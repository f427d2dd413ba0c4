/*
 * The caller sets OffsetGroups, shows the form as a dialog and acts on its DialogResult; Enter and
 * Escape choose OK and Cancel, and the form itself does not save the groups.
 */
using System.ComponentModel;
using System.Windows.Forms;
using WeltaRiaEditor.PKScriptGenerator;

namespace WeltaRiaEditor.DrawingDiscovery.UI
{
    /// <summary>
    /// Shows generated offset groups, read only, for the user to accept (OK) or refuse (Cancel) before they are saved.
    /// </summary>
    public class GeneratedGroupsPreviewForm : Form
    {
        /// <summary>
        /// Shown read only, because the preview offers only accept or refuse.
        /// </summary>
        private readonly DrawingOffsetGroupListingControl ctlGroups = new DrawingOffsetGroupListingControl { Dock = DockStyle.Fill, ReadOnly = true };

        public GeneratedGroupsPreviewForm()
        {
            Panel pnlButtons = new Panel { Dock = DockStyle.Bottom, Height = 30 };
            Button btnOK = new Button { Text = "OK", DialogResult = DialogResult.OK, Dock = DockStyle.Right };
            Button btnCancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Dock = DockStyle.Right };
            pnlButtons.Controls.Add(btnOK);
            pnlButtons.Controls.Add(btnCancel);
            this.Controls.Add(this.ctlGroups);
            this.Controls.Add(pnlButtons);
            this.Text = "Generated Offset Groups";
            this.AcceptButton = btnOK;
            this.CancelButton = btnCancel;
        }

        public BindingList<DrawingOffsetGroup> OffsetGroups
        {
            // Passes straight through to the listing control's DataContext, so the caller's own
            // list is the one shown and returned.
            get { return this.ctlGroups.DataContext; }
            set { this.ctlGroups.DataContext = value; }
        }
    }
}
