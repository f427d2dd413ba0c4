/*
 * A window that loads every drawing parametric from the database into a
 * DrawingParametricsBrowserControl when it opens, and shows a message and closes when none are
 * found.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Linq;
using System.Windows.Forms;
using WeltaRiaEditor.PKScriptGenerator;
using WeltaRiaEditor.TemplatesLogicCore;

namespace WeltaRiaEditor.DrawingDiscovery.UI
{
    public partial class DrawingRulesForm : Form
    {
        public DrawingRulesForm()
        {
            this.InitializeComponent();
        }

        private void DrawingParametricTestingForm_Load(object sender, EventArgs e)
        {
            // The empty list is assigned before it is filled, so the browser's grid is already
            // bound to it and picks up each Add through the BindingList's change notifications.
            this.oDrawingRules.DataContext = new BindingList<ADrawingParametric>();
            foreach (ADrawingParametric oParametric in ADrawingParametric.GetAllFromDatabase(CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString))
            {
                this.oDrawingRules.DataContext.Add(oParametric);
            }

            if (this.oDrawingRules.DataContext.Count <= 0)
            {
                MessageBox.Show(this, "There are no parametrics available in your system.  This is most likely because your system has not been upgraded yet.  Please upgrade your system to the latest available version to enable drawing rules.", "Load Error", MessageBoxButtons.OK);
                this.Close();
            }

        }

        /// <summary>
        /// The Close button is also the form's CancelButton, so pressing Escape takes the same
        /// path.
        /// </summary>
        private void btnClose_Click(object sender, EventArgs e)
        {
            this.Close();
        }

    }
}
