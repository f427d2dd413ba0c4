/*
 * Lets the user browse drawing parametrics in a read-only grid and edit the selected one in a
 * DrawingParametricControl beside it. The grid is bound to the BindingList set as DataContext, and
 * moving the current cell hands that row's parametric to the detail control. A button, visible
 * only when internal options are enabled, opens DrawingParametricToParameterForm to change which
 * parameters belong to the selected parametric, then saves the result to the database.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.Design;
using System.Windows.Forms;
using WeltaRiaEditor.RuleBuilder.UI;
using WeltaRiaEditor.PKScriptGenerator;
using WeltaRiaEditor.TemplatesLogicCore;

namespace WeltaRiaEditor.DrawingDiscovery.UI
{
    public partial class DrawingParametricsBrowserControl : GC_DrawingParametricsBrowserControl
    {
        public DrawingParametricsBrowserControl()
        {
            this.InitializeComponent();
            // Turning off auto-generation keeps the grid to the two designer columns bound to Name
            // and Illustration. It must happen before OnDataContextChanged assigns the data
            // source.
            this.dgvParametrics.AutoGenerateColumns = false;
            this.dgvParametrics.RowTemplate.Height = 40;
        }

        protected override void OnDataContextChanged()
        {
            if (this.DataContext != null)
            {
                this.dgvParametrics.DataSource = this.DataContext;
            }
            base.OnDataContextChanged();
        }

        private void dgvParametrics_CurrentCellChanged(object sender, EventArgs e)
        {
            // CurrentRow is null when the grid has no rows or no current cell; the detail control
            // then keeps its last parametric.
            if (this.dgvParametrics.CurrentRow == null)
            {
                return;
            }
            this.ctlParametric.DataContext = (ADrawingParametric)this.dgvParametrics.CurrentRow.DataBoundItem;
        }

        private void btnEditParameterAssignments_Click(object sender, EventArgs e)
        {
            DrawingParametricToParameterForm oForm = new DrawingParametricToParameterForm();
            List<ADrawingParametricParameter> oCurrentParameters = new List<ADrawingParametricParameter>();

            foreach (ADrawingParametricParameter oParameter in ((ADrawingParametric)this.dgvParametrics.CurrentRow.DataBoundItem).Parameters)
            {
                oCurrentParameters.Add(oParameter);
            }

            foreach (ADrawingParametricParameter oParameter in ADrawingParametricParameter.GetAllFromDatabase(CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString))
            {
                bool bChecked = false;
                foreach (ADrawingParametricParameter oAssignedParameter in oCurrentParameters)
                {
                    // Matching is by ID, so a parameter loaded afresh from the database counts as
                    // assigned when any assigned one shares its ID. For example, assigned IDs 3
                    // and 7 against loaded 3, 5 and 7 give checked, unchecked, checked.
                    if (oParameter.ID == oAssignedParameter.ID)
                    {
                        bChecked = true;
                    }
                }
                oForm.AddParameter(oParameter, bChecked);
            }

            // Only OK applies changes: the parameter list is emptied, refilled with the form's
            // chosen parameters, and the associations are saved. Any other result leaves
            // everything as it was.
            if (oForm.ShowDialog(this) == DialogResult.OK)
            {
                ((ADrawingParametric)this.dgvParametrics.CurrentRow.DataBoundItem).Parameters.Clear();

                foreach (ADrawingParametricParameter oParameter in oForm.GetAssignedParameters())
                {
                    ((ADrawingParametric)this.dgvParametrics.CurrentRow.DataBoundItem).Parameters.Add(oParameter);
                }

                ((ADrawingParametric)this.dgvParametrics.CurrentRow.DataBoundItem).SaveDrawingParameterAssociations(CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString);
            }
        }

        private void DrawingParametricsBrowserControl_Load(object sender, EventArgs e)
        {
            this.pnlInternalEditOptions.Visible = CoreSettings.CurrentSystemSettings.ShowInternalOptions;
        }

    }
}
