/*
 * Lets the user pick models from a list box that mirrors SourceItems. Any change to that binding
 * list rebuilds the whole list box, so the caller fills SourceItems before showing the form.
 * AllowMultiSelect switches between extended multi-select and single selection. GetSelectedItems
 * returns the chosen models as an array, which is empty if none are chosen. OK and Cancel close
 * the form only through their DialogResult values.
 */
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using ZALDETIA.TELDATORCore.Elements.Model;

namespace ZALDETIA.TELDATORDesigner.Controls.Forms
{
    /// <summary>
    /// Picks one or more models from a list (written from its caller, ComplexModelControl).
    /// </summary>
    public class SelectModelForm : Form
    {
        private BindingList<AModel> oSourceItems = new BindingList<AModel>();
        private ListBox lbModels;

        public SelectModelForm()
        {
            lbModels = new ListBox();
            lbModels.Dock = DockStyle.Fill;
            // Each model is shown by its ID property.
            lbModels.DisplayMember = "ID";
            // Turning off IntegralHeight lets the docked list take the exact height instead of
            // rounding to whole rows.
            lbModels.IntegralHeight = false;

            FlowLayoutPanel pnlButtons = new FlowLayoutPanel();
            pnlButtons.Dock = DockStyle.Bottom;
            pnlButtons.FlowDirection = FlowDirection.RightToLeft;
            pnlButtons.Height = 32;
            Button btnCancel = new Button();
            btnCancel.Text = "Cancel";
            btnCancel.DialogResult = DialogResult.Cancel;
            Button btnOK = new Button();
            btnOK.Text = "OK";
            btnOK.DialogResult = DialogResult.OK;
            pnlButtons.Controls.Add(btnCancel);
            pnlButtons.Controls.Add(btnOK);

            Controls.Add(lbModels);
            Controls.Add(pnlButtons);
            AcceptButton = btnOK;
            CancelButton = btnCancel;
            ClientSize = new Size(300, 400);
            StartPosition = FormStartPosition.CenterParent;
            Text = "Select Model";

            // The handler uses lbModels, so it is attached only after the list box exists.
            oSourceItems.ListChanged += new ListChangedEventHandler(oSourceItems_ListChanged);
        }

        public bool AllowMultiSelect
        {
            get { return lbModels.SelectionMode == SelectionMode.MultiExtended; }
            // MultiExtended allows Shift and Ctrl selection; false falls back to exactly one item.
            set { lbModels.SelectionMode = value ? SelectionMode.MultiExtended : SelectionMode.One; }
        }

        public BindingList<AModel> SourceItems
        {
            get { return oSourceItems; }
        }

        public AModel[] GetSelectedItems()
        {
            List<AModel> lstItems = new List<AModel>();
            // In single mode this yields at most one model.
            foreach (AModel oModel in lbModels.SelectedItems)
                lstItems.Add(oModel);
            return lstItems.ToArray();
        }

        private void oSourceItems_ListChanged(object sender, ListChangedEventArgs e)
        {
            // Every change, even a single Add, clears and re-adds all items. This also drops any
            // current selection.
            lbModels.Items.Clear();
            foreach (AModel oModel in oSourceItems)
                lbModels.Items.Add(oModel);
        }
    }
}
