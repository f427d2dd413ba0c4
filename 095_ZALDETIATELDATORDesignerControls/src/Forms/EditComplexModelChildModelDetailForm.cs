/*
 * Builds a two-column table of caption and editor rows. When the form loads, it fills the rows
 * from SourceModelDetail, and on OK it writes the edits back to that same object. ModelOptions
 * must be filled and SourceModelDetail set before the form is shown, because OnLoad reads both
 * only once. The combo box is filled by hand there, not bound, so later changes to ModelOptions do
 * not appear in it. Cancel leaves the detail as it was.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using ZALDETIA.TELDATORCore.Elements.Model;

namespace ZALDETIA.TELDATORDesigner.Controls.Forms
{
    /// <summary>
    /// Edits a child model detail of a complex model: its child ID, the model it places, and whether
    /// it is mirrored or flipped (written from its caller, ComplexModelControl). On OK the values are
    /// put in SourceModelDetail.
    /// </summary>
    public class EditComplexModelChildModelDetailForm : Form
    {
        /// <summary>
        /// The form's own list, created once; callers add the selectable models to it.
        /// </summary>
        private BindingList<AModel> oModelOptions = new BindingList<AModel>();
        private ComplexModelChildModelDetail oSourceModelDetail;
        private TextBox tbxChildID;
        private ComboBox cbxModel;
        private CheckBox chkMirror;
        private CheckBox chkFlip;

        public EditComplexModelChildModelDetailForm()
        {
            TableLayoutPanel tlpDetails = new TableLayoutPanel();
            tlpDetails.Dock = DockStyle.Fill;
            tlpDetails.ColumnCount = 2;
            tbxChildID = new TextBox();
            tbxChildID.Dock = DockStyle.Fill;
            cbxModel = new ComboBox();
            // DropDownList lets the user only pick a listed model, never type a name.
            cbxModel.DropDownStyle = ComboBoxStyle.DropDownList;
            cbxModel.DisplayMember = "ID";
            cbxModel.Dock = DockStyle.Fill;
            chkMirror = new CheckBox();
            chkMirror.Text = "Mirror";
            chkFlip = new CheckBox();
            chkFlip.Text = "Flip";
            // Cells fill left to right across the two columns, so each caption lands beside its
            // editor. An empty caption leaves a blank label next to a checkbox.
            AddRow(tlpDetails, "Child ID:", tbxChildID);
            AddRow(tlpDetails, "Model:", cbxModel);
            AddRow(tlpDetails, "", chkMirror);
            AddRow(tlpDetails, "", chkFlip);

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
            // The handler runs as part of the OK press, while the controls still hold the user's
            // values.
            btnOK.Click += new EventHandler(btnOK_Click);
            pnlButtons.Controls.Add(btnCancel);
            pnlButtons.Controls.Add(btnOK);

            Controls.Add(tlpDetails);
            Controls.Add(pnlButtons);
            AcceptButton = btnOK;
            CancelButton = btnCancel;
            ClientSize = new Size(350, 160);
            StartPosition = FormStartPosition.CenterParent;
            Text = "Edit Child Model";
        }

        public BindingList<AModel> ModelOptions
        {
            get { return oModelOptions; }
        }

        public ComplexModelChildModelDetail SourceModelDetail
        {
            get { return oSourceModelDetail; }
            set { oSourceModelDetail = value; }
        }

        /// <summary>
        /// AutoSize keeps each label to the width of its text.
        /// </summary>
        private static void AddRow(TableLayoutPanel Panel, string Caption, Control Value)
        {
            Label lblCaption = new Label();
            lblCaption.Text = Caption;
            lblCaption.AutoSize = true;
            Panel.Controls.Add(lblCaption);
            Panel.Controls.Add(Value);
        }

        protected override void OnLoad(EventArgs e)
        {
            // With no detail set, the fields stay blank and the combo box stays empty.
            if (oSourceModelDetail != null)
            {
                tbxChildID.Text = oSourceModelDetail.ChildID;
                chkMirror.Checked = oSourceModelDetail.Mirror;
                chkFlip.Checked = oSourceModelDetail.Flip;
                cbxModel.Items.Clear();
                // A model is matched by BackendID rather than by instance, so a copy in
                // ModelOptions is still selected. If several share the BackendID the last one
                // wins, and if none match nothing is selected.
                foreach (AModel oModel in oModelOptions)
                {
                    cbxModel.Items.Add(oModel);
                    if (oModel.BackendID == oSourceModelDetail.ModelBackendID)
                        cbxModel.SelectedItem = oModel;
                }
            }

            base.OnLoad(e);
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // The child ID and both flags are written every time, unchanged or not, and the text
            // is taken exactly as typed, empty included.
            oSourceModelDetail.ChildID = tbxChildID.Text;
            oSourceModelDetail.Mirror = chkMirror.Checked;
            oSourceModelDetail.Flip = chkFlip.Checked;
            AModel oModel = cbxModel.SelectedItem as AModel;
            // With no model selected the detail keeps its previous model. Otherwise all three
            // model fields come from the same object and stay consistent.
            if (oModel != null)
            {
                oSourceModelDetail.ModelBackendID = oModel.BackendID;
                oSourceModelDetail.ModelID = oModel.ID;
                oSourceModelDetail.Model = oModel;
            }
        }
    }
}
