using System.ComponentModel;
using System.Windows.Forms;

namespace ZALDETIA.TELDATORDesigner.Controls.TritaryElementControls
{
    public partial class SceneControl
    {
        private IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private ToolStrip toolStrip1;
        private ToolStripButton btnAddSimpleModel;
        private ToolStripButton btnRemoveSimpleModel;
        private SplitContainer splitContainer1;
        private GroupBox groupBox1;
        private Panel panel1;
        private Panel panel3;
        private DataGridView dgvSimpleModels;
        private ToolStrip toolStrip2;
        private ToolStripButton btnSaveSimpleModel;
        private TabControl tabControl1;
        private TabPage tpSimpleModels;
        private TabPage tpComplexModels;
        private SplitContainer splitContainer2;
        private GroupBox groupBox2;
        private Panel panel2;
        private Panel panel4;
        private DataGridView dgvComplexModels;
        private ToolStrip toolStrip3;
        private ToolStripButton btnAddComplexModel;
        private ToolStripButton btnRemoveComplexModel;
        private ToolStrip toolStrip4;
        private ToolStripButton btnSaveComplexModel;
        private ModelControl oSimpleModelControl;
        private ModelControl oComplexModelControl;
        private DataGridViewTextBoxColumn colmSimpleModelID;
    }
}
