/*
 * The caller fills ModelAOptions and ModelBOptions and sets SourceModelDetail before showing the
 * form. OnLoad then selects each side's current child and lists that child model's connection
 * points, selecting the current one. Picking another child in a model combo rebuilds that side's
 * point list. OK writes the four selections back into the SourceModelDetail object itself, so the
 * caller's object is changed in place; Cancel leaves it as it was.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using ZALDETIA.TELDATORCore.Elements.ConnectionPoint;
using ZALDETIA.TELDATORCore.Elements.Model;

namespace ZALDETIA.TELDATORDesigner.Controls.Forms
{
    /// <summary>
    /// Edits a connection between two child models of a complex model: each side's child model and
    /// the connection point it joins at (written from its caller, ComplexModelControl). On OK the
    /// chosen children and points are put in SourceModelDetail.
    /// </summary>
    public class EditModelToModelDetailForm : Form
    {
        /// <summary>
        /// The option lists are copied into the combos once, in OnLoad, and no ListChanged handler
        /// is attached. Changes to these lists after load do not show in the combos.
        /// </summary>
        private BindingList<ComplexModelChildModelDetail> oModelAOptions = new BindingList<ComplexModelChildModelDetail>();
        private BindingList<ComplexModelChildModelDetail> oModelBOptions = new BindingList<ComplexModelChildModelDetail>();
        private ModelToModelDetail oSourceModelDetail;
        private ComboBox cbxModelA;
        private ComboBox cbxModelAConnectionPoint;
        private ComboBox cbxModelB;
        private ComboBox cbxModelBConnectionPoint;

        public EditModelToModelDetailForm()
        {
            // With two columns, each AddRow call fills one row, putting the caption on the left
            // and the combo on the right.
            TableLayoutPanel tlpDetails = new TableLayoutPanel();
            tlpDetails.Dock = DockStyle.Fill;
            tlpDetails.ColumnCount = 2;
            // Model combos display each option's ChildID, and point combos display each point's
            // ID.
            cbxModelA = AddRow(tlpDetails, "Model A:", "ChildID");
            cbxModelAConnectionPoint = AddRow(tlpDetails, "Model A Connection Point:", "ID");
            cbxModelB = AddRow(tlpDetails, "Model B:", "ChildID");
            cbxModelBConnectionPoint = AddRow(tlpDetails, "Model B Connection Point:", "ID");
            // These handlers also fire when SelectModel sets SelectedItem during OnLoad, not only
            // when the user picks a child.
            cbxModelA.SelectedIndexChanged += new EventHandler(cbxModelA_SelectedIndexChanged);
            cbxModelB.SelectedIndexChanged += new EventHandler(cbxModelB_SelectedIndexChanged);

            FlowLayoutPanel pnlButtons = new FlowLayoutPanel();
            pnlButtons.Dock = DockStyle.Bottom;
            pnlButtons.FlowDirection = FlowDirection.RightToLeft;
            pnlButtons.Height = 32;
            Button btnCancel = new Button();
            btnCancel.Text = "Cancel";
            btnCancel.DialogResult = DialogResult.Cancel;
            Button btnOK = new Button();
            btnOK.Text = "OK";
            // Button.OnClick sets the form's DialogResult, and btnOK_Click still runs before the
            // modal loop ends, so the write-back happens on every OK.
            btnOK.DialogResult = DialogResult.OK;
            btnOK.Click += new EventHandler(btnOK_Click);
            pnlButtons.Controls.Add(btnCancel);
            pnlButtons.Controls.Add(btnOK);

            Controls.Add(tlpDetails);
            Controls.Add(pnlButtons);
            // Enter acts as OK and so also runs btnOK_Click.
            AcceptButton = btnOK;
            CancelButton = btnCancel;
            ClientSize = new Size(400, 160);
            StartPosition = FormStartPosition.CenterParent;
            Text = "Edit Model Connection";
        }

        public BindingList<ComplexModelChildModelDetail> ModelAOptions
        {
            get { return oModelAOptions; }
        }

        public BindingList<ComplexModelChildModelDetail> ModelBOptions
        {
            get { return oModelBOptions; }
        }

        public ModelToModelDetail SourceModelDetail
        {
            get { return oSourceModelDetail; }
            set { oSourceModelDetail = value; }
        }

        /// <summary>
        /// TableLayoutPanel flows the two added controls into the next free cells, so the caption
        /// and combo share one row in call order.
        /// </summary>
        private static ComboBox AddRow(TableLayoutPanel Panel, string Caption, string DisplayMember)
        {
            Label lblCaption = new Label();
            lblCaption.Text = Caption;
            lblCaption.AutoSize = true;
            ComboBox cbxValue = new ComboBox();
            cbxValue.DropDownStyle = ComboBoxStyle.DropDownList;
            cbxValue.DisplayMember = DisplayMember;
            cbxValue.Dock = DockStyle.Fill;
            Panel.Controls.Add(lblCaption);
            Panel.Controls.Add(cbxValue);
            return cbxValue;
        }

        // The options are the complex model's own child details, while SourceModelDetail may hold
        // copies of them, so the current choices are found again by child ID and point ID.
        private static void SelectModel(ComboBox Models, BindingList<ComplexModelChildModelDetail> Options, ComplexModelChildModelDetail Current)
        {
            // Clearing first keeps a repeated OnLoad from listing the options twice.
            Models.Items.Clear();
            foreach (ComplexModelChildModelDetail oDetail in Options)
            {
                Models.Items.Add(oDetail);
                // The match selects the option's own instance, so after OK ModelA refers to that
                // instance rather than to the copy. If Current is null or no ChildID matches,
                // nothing is selected and OK stores null.
                if (Current != null && oDetail.ChildID == Current.ChildID)
                    Models.SelectedItem = oDetail;
            }
        }

        /// <summary>
        /// The points come from the selected child's Model.ConnectionPoints. If no child is
        /// selected, or the child has no Model, the list stays empty.
        /// </summary>
        private static void FillPoints(ComboBox Models, ComboBox Points, AConnectionPoint Current)
        {
            Points.Items.Clear();
            ComplexModelChildModelDetail oDetail = Models.SelectedItem as ComplexModelChildModelDetail;
            if (oDetail != null && oDetail.Model != null)
            {
                foreach (AConnectionPoint oPoint in oDetail.Model.ConnectionPoints)
                {
                    Points.Items.Add(oPoint);
                    // The point is matched by ID, for the same reason the child is matched by
                    // ChildID.
                    if (Current != null && oPoint.ID == Current.ID)
                        Points.SelectedItem = oPoint;
                }
            }
        }

        protected override void OnLoad(EventArgs e)
        {
            // With no SourceModelDetail, SelectModel is never called and all four combos stay
            // empty.
            if (oSourceModelDetail != null)
            {
                SelectModel(cbxModelA, oModelAOptions, oSourceModelDetail.ModelA);
                // SelectModel already triggered the change handler, which refilled the points with
                // nothing selected because the point combo was still empty. This call refills them
                // with the saved point selected.
                FillPoints(cbxModelA, cbxModelAConnectionPoint, oSourceModelDetail.ModelAConnectionPoint);
                SelectModel(cbxModelB, oModelBOptions, oSourceModelDetail.ModelB);
                FillPoints(cbxModelB, cbxModelBConnectionPoint, oSourceModelDetail.ModelBConnectionPoint);
            }

            // base.OnLoad runs after the filling, so Load subscribers see the combos already
            // filled.
            base.OnLoad(e);
        }

        private void cbxModelA_SelectedIndexChanged(object sender, EventArgs e)
        {
            // The current point is read before FillPoints clears the list. If the newly chosen
            // child's model has a point with the same ID, that point stays selected; for example,
            // switching between two children that both have P1 keeps P1.
            FillPoints(cbxModelA, cbxModelAConnectionPoint, cbxModelAConnectionPoint.SelectedItem as AConnectionPoint);
        }

        private void cbxModelB_SelectedIndexChanged(object sender, EventArgs e)
        {
            FillPoints(cbxModelB, cbxModelBConnectionPoint, cbxModelBConnectionPoint.SelectedItem as AConnectionPoint);
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // The as-casts give null for an empty selection, so an unselected combo stores null in
            // its field.
            oSourceModelDetail.ModelA = cbxModelA.SelectedItem as ComplexModelChildModelDetail;
            oSourceModelDetail.ModelAConnectionPoint = cbxModelAConnectionPoint.SelectedItem as AConnectionPoint;
            oSourceModelDetail.ModelB = cbxModelB.SelectedItem as ComplexModelChildModelDetail;
            oSourceModelDetail.ModelBConnectionPoint = cbxModelBConnectionPoint.SelectedItem as AConnectionPoint;
        }
    }
}
