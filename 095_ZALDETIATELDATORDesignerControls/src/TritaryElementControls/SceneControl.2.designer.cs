using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace ZALDETIA.TELDATORDesigner.Controls.TritaryElementControls
{
    public partial class SceneControl : UserControl
    {
        private void InitializeComponent()
        {
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(SceneControl));
            this.toolStrip1 = new ToolStrip();
            this.btnAddSimpleModel = new ToolStripButton();
            this.btnRemoveSimpleModel = new ToolStripButton();
            this.splitContainer1 = new SplitContainer();
            this.groupBox1 = new GroupBox();
            this.panel1 = new Panel();
            this.panel3 = new Panel();
            this.dgvSimpleModels = new DataGridView();
            this.colmSimpleModelID = new DataGridViewTextBoxColumn();
            this.oSimpleModelControl = new ModelControl();
            this.toolStrip2 = new ToolStrip();
            this.btnSaveSimpleModel = new ToolStripButton();
            this.tabControl1 = new TabControl();
            this.tpSimpleModels = new TabPage();
            this.tpComplexModels = new TabPage();
            this.splitContainer2 = new SplitContainer();
            this.groupBox2 = new GroupBox();
            this.panel2 = new Panel();
            this.panel4 = new Panel();
            this.dgvComplexModels = new DataGridView();
            this.toolStrip3 = new ToolStrip();
            this.btnAddComplexModel = new ToolStripButton();
            this.btnRemoveComplexModel = new ToolStripButton();
            this.oComplexModelControl = new ModelControl();
            this.toolStrip4 = new ToolStrip();
            this.btnSaveComplexModel = new ToolStripButton();
            this.toolStrip1.SuspendLayout();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            this.groupBox1.SuspendLayout();
            this.panel1.SuspendLayout();
            this.panel3.SuspendLayout();
            ((ISupportInitialize)this.dgvSimpleModels).BeginInit();
            this.toolStrip2.SuspendLayout();
            this.tabControl1.SuspendLayout();
            this.tpSimpleModels.SuspendLayout();
            this.tpComplexModels.SuspendLayout();
            this.splitContainer2.Panel1.SuspendLayout();
            this.splitContainer2.Panel2.SuspendLayout();
            this.splitContainer2.SuspendLayout();
            this.groupBox2.SuspendLayout();
            this.panel2.SuspendLayout();
            this.panel4.SuspendLayout();
            ((ISupportInitialize)this.dgvComplexModels).BeginInit();
            this.toolStrip3.SuspendLayout();
            this.toolStrip4.SuspendLayout();
            this.SuspendLayout();
            // 
            // toolStrip1
            // 
            this.toolStrip1.GripStyle = ToolStripGripStyle.Hidden;
            this.toolStrip1.Items.AddRange(new ToolStripItem[] {
            this.btnAddSimpleModel,
            this.btnRemoveSimpleModel});
            this.toolStrip1.Location = new Point(0, 0);
            this.toolStrip1.Name = "toolStrip1";
            this.toolStrip1.Size = new Size(325, 25);
            this.toolStrip1.TabIndex = 1;
            this.toolStrip1.Text = "toolStrip1";
            // 
            // btnAddSimpleModel
            // 
            this.btnAddSimpleModel.Image = (Image)resources.GetObject("btnAddSimpleModel.Image");
            this.btnAddSimpleModel.ImageTransparentColor = Color.Magenta;
            this.btnAddSimpleModel.Name = "btnAddSimpleModel";
            this.btnAddSimpleModel.Size = new Size(49, 22);
            this.btnAddSimpleModel.Text = "Add";
            this.btnAddSimpleModel.Click += this.btnAddSimpleModel_Click;
            // 
            // btnRemoveSimpleModel
            // 
            this.btnRemoveSimpleModel.Image = (Image)resources.GetObject("btnRemoveSimpleModel.Image");
            this.btnRemoveSimpleModel.ImageTransparentColor = Color.Magenta;
            this.btnRemoveSimpleModel.Name = "btnRemoveSimpleModel";
            this.btnRemoveSimpleModel.Size = new Size(70, 22);
            this.btnRemoveSimpleModel.Text = "Remove";
            this.btnRemoveSimpleModel.Click += this.btnRemoveSimpleModel_Click;
            // 
            // splitContainer1
            // 
            this.splitContainer1.Dock = DockStyle.Fill;
            this.splitContainer1.Location = new Point(3, 3);
            this.splitContainer1.Name = "splitContainer1";
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.Controls.Add(this.groupBox1);
            // 
            // splitContainer1.Panel2
            // 
            this.splitContainer1.Panel2.Controls.Add(this.oSimpleModelControl);
            this.splitContainer1.Panel2.Controls.Add(this.toolStrip2);
            this.splitContainer1.Size = new Size(1053, 693);
            this.splitContainer1.SplitterDistance = 331;
            this.splitContainer1.TabIndex = 1;
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.panel1);
            this.groupBox1.Dock = DockStyle.Fill;
            this.groupBox1.Location = new Point(0, 0);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new Size(331, 693);
            this.groupBox1.TabIndex = 0;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "Models";
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.panel3);
            this.panel1.Dock = DockStyle.Fill;
            this.panel1.Location = new Point(3, 16);
            this.panel1.Name = "panel1";
            this.panel1.Size = new Size(325, 674);
            this.panel1.TabIndex = 0;
            // 
            // panel3
            // 
            this.panel3.Controls.Add(this.dgvSimpleModels);
            this.panel3.Controls.Add(this.toolStrip1);
            this.panel3.Dock = DockStyle.Fill;
            this.panel3.Location = new Point(0, 0);
            this.panel3.Name = "panel3";
            this.panel3.Size = new Size(325, 674);
            this.panel3.TabIndex = 1;
            // 
            // dgvSimpleModels
            // 
            this.dgvSimpleModels.AllowUserToAddRows = false;
            this.dgvSimpleModels.AllowUserToDeleteRows = false;
            this.dgvSimpleModels.AllowUserToResizeRows = false;
            this.dgvSimpleModels.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
            this.dgvSimpleModels.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvSimpleModels.Columns.AddRange(new DataGridViewColumn[] {
            this.colmSimpleModelID});
            this.dgvSimpleModels.Dock = DockStyle.Fill;
            this.dgvSimpleModels.Location = new Point(0, 25);
            this.dgvSimpleModels.MultiSelect = false;
            this.dgvSimpleModels.Name = "dgvSimpleModels";
            this.dgvSimpleModels.ReadOnly = true;
            this.dgvSimpleModels.RowHeadersVisible = false;
            this.dgvSimpleModels.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            this.dgvSimpleModels.Size = new Size(325, 649);
            this.dgvSimpleModels.TabIndex = 0;
            this.dgvSimpleModels.CurrentCellChanged += this.dgvSimpleModels_CurrentCellChanged;
            // 
            // colmSimpleModelID
            // 
            this.colmSimpleModelID.DataPropertyName = "ID";
            this.colmSimpleModelID.HeaderText = "ID";
            this.colmSimpleModelID.Name = "colmSimpleModelID";
            this.colmSimpleModelID.ReadOnly = true;
            // 
            // oSimpleModelControl
            // 
            this.oSimpleModelControl.CompiledModel = null;
            this.oSimpleModelControl.Dock = DockStyle.Fill;
            this.oSimpleModelControl.Location = new Point(0, 25);
            this.oSimpleModelControl.Name = "oSimpleModelControl";
            this.oSimpleModelControl.ParentSceneControl = null;
            this.oSimpleModelControl.ReadOnly = false;
            this.oSimpleModelControl.Size = new Size(718, 668);
            this.oSimpleModelControl.SourceModel = null;
            this.oSimpleModelControl.TabIndex = 1;
            // 
            // toolStrip2
            // 
            this.toolStrip2.GripStyle = ToolStripGripStyle.Hidden;
            this.toolStrip2.Items.AddRange(new ToolStripItem[] {
            this.btnSaveSimpleModel});
            this.toolStrip2.Location = new Point(0, 0);
            this.toolStrip2.Name = "toolStrip2";
            this.toolStrip2.Size = new Size(718, 25);
            this.toolStrip2.TabIndex = 0;
            this.toolStrip2.Text = "toolStrip2";
            // 
            // btnSaveSimpleModel
            // 
            this.btnSaveSimpleModel.Image = (Image)resources.GetObject("btnSaveSimpleModel.Image");
            this.btnSaveSimpleModel.ImageTransparentColor = Color.Magenta;
            this.btnSaveSimpleModel.Name = "btnSaveSimpleModel";
            this.btnSaveSimpleModel.Size = new Size(51, 22);
            this.btnSaveSimpleModel.Text = "Save";
            this.btnSaveSimpleModel.Click += this.btnSaveSimpleModel_Click;
            // 
            // tabControl1
            // 
            this.tabControl1.Controls.Add(this.tpSimpleModels);
            this.tabControl1.Controls.Add(this.tpComplexModels);
            this.tabControl1.Dock = DockStyle.Fill;
            this.tabControl1.Location = new Point(0, 0);
            this.tabControl1.Name = "tabControl1";
            this.tabControl1.SelectedIndex = 0;
            this.tabControl1.Size = new Size(1067, 725);
            this.tabControl1.TabIndex = 2;
            // 
            // tpSimpleModels
            // 
            this.tpSimpleModels.Controls.Add(this.splitContainer1);
            this.tpSimpleModels.Location = new Point(4, 22);
            this.tpSimpleModels.Name = "tpSimpleModels";
            this.tpSimpleModels.Padding = new Padding(3);
            this.tpSimpleModels.Size = new Size(1059, 699);
            this.tpSimpleModels.TabIndex = 0;
            this.tpSimpleModels.Text = "Simple Models";
            this.tpSimpleModels.UseVisualStyleBackColor = true;
            // 
            // tpComplexModels
            // 
            this.tpComplexModels.Controls.Add(this.splitContainer2);
            this.tpComplexModels.Location = new Point(4, 22);
            this.tpComplexModels.Name = "tpComplexModels";
            this.tpComplexModels.Padding = new Padding(3);
            this.tpComplexModels.Size = new Size(1059, 699);
            this.tpComplexModels.TabIndex = 1;
            this.tpComplexModels.Text = "Complex Models";
            this.tpComplexModels.UseVisualStyleBackColor = true;
            // 
            // splitContainer2
            // 
            this.splitContainer2.Dock = DockStyle.Fill;
            this.splitContainer2.Location = new Point(3, 3);
            this.splitContainer2.Name = "splitContainer2";
            // 
            // splitContainer2.Panel1
            // 
            this.splitContainer2.Panel1.Controls.Add(this.groupBox2);
            // 
            // splitContainer2.Panel2
            // 
            this.splitContainer2.Panel2.Controls.Add(this.oComplexModelControl);
            this.splitContainer2.Panel2.Controls.Add(this.toolStrip4);
            this.splitContainer2.Size = new Size(1053, 693);
            this.splitContainer2.SplitterDistance = 330;
            this.splitContainer2.TabIndex = 2;
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.panel2);
            this.groupBox2.Dock = DockStyle.Fill;
            this.groupBox2.Location = new Point(0, 0);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.Size = new Size(330, 693);
            this.groupBox2.TabIndex = 0;
            this.groupBox2.TabStop = false;
            this.groupBox2.Text = "Models";
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.panel4);
            this.panel2.Dock = DockStyle.Fill;
            this.panel2.Location = new Point(3, 16);
            this.panel2.Name = "panel2";
            this.panel2.Size = new Size(324, 674);
            this.panel2.TabIndex = 0;
            // 
            // panel4
            // 
            this.panel4.Controls.Add(this.dgvComplexModels);
            this.panel4.Controls.Add(this.toolStrip3);
            this.panel4.Dock = DockStyle.Fill;
            this.panel4.Location = new Point(0, 0);
            this.panel4.Name = "panel4";
            this.panel4.Size = new Size(324, 674);
            this.panel4.TabIndex = 1;
            // 
            // dgvComplexModels
            // 
            this.dgvComplexModels.AllowUserToAddRows = false;
            this.dgvComplexModels.AllowUserToDeleteRows = false;
            this.dgvComplexModels.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvComplexModels.Dock = DockStyle.Fill;
            this.dgvComplexModels.Location = new Point(0, 25);
            this.dgvComplexModels.Name = "dgvComplexModels";
            this.dgvComplexModels.ReadOnly = true;
            this.dgvComplexModels.Size = new Size(324, 649);
            this.dgvComplexModels.TabIndex = 0;
            // 
            // toolStrip3
            // 
            this.toolStrip3.GripStyle = ToolStripGripStyle.Hidden;
            this.toolStrip3.Items.AddRange(new ToolStripItem[] {
            this.btnAddComplexModel,
            this.btnRemoveComplexModel});
            this.toolStrip3.Location = new Point(0, 0);
            this.toolStrip3.Name = "toolStrip3";
            this.toolStrip3.Size = new Size(324, 25);
            this.toolStrip3.TabIndex = 1;
            this.toolStrip3.Text = "toolStrip3";
            // 
            // btnAddComplexModel
            // 
            this.btnAddComplexModel.Image = (Image)resources.GetObject("btnAddComplexModel.Image");
            this.btnAddComplexModel.ImageTransparentColor = Color.Magenta;
            this.btnAddComplexModel.Name = "btnAddComplexModel";
            this.btnAddComplexModel.Size = new Size(49, 22);
            this.btnAddComplexModel.Text = "Add";
            // 
            // btnRemoveComplexModel
            // 
            this.btnRemoveComplexModel.Image = (Image)resources.GetObject("btnRemoveComplexModel.Image");
            this.btnRemoveComplexModel.ImageTransparentColor = Color.Magenta;
            this.btnRemoveComplexModel.Name = "btnRemoveComplexModel";
            this.btnRemoveComplexModel.Size = new Size(70, 22);
            this.btnRemoveComplexModel.Text = "Remove";
            // 
            // oComplexModelControl
            // 
            this.oComplexModelControl.CompiledModel = null;
            this.oComplexModelControl.Dock = DockStyle.Fill;
            this.oComplexModelControl.Location = new Point(0, 25);
            this.oComplexModelControl.Name = "oComplexModelControl";
            this.oComplexModelControl.ParentSceneControl = null;
            this.oComplexModelControl.ReadOnly = false;
            this.oComplexModelControl.Size = new Size(719, 668);
            this.oComplexModelControl.SourceModel = null;
            this.oComplexModelControl.TabIndex = 2;
            // 
            // toolStrip4
            // 
            this.toolStrip4.Items.AddRange(new ToolStripItem[] {
            this.btnSaveComplexModel});
            this.toolStrip4.Location = new Point(0, 0);
            this.toolStrip4.Name = "toolStrip4";
            this.toolStrip4.Size = new Size(719, 25);
            this.toolStrip4.TabIndex = 0;
            this.toolStrip4.Text = "toolStrip4";
            // 
            // btnSaveComplexModel
            // 
            this.btnSaveComplexModel.Image = (Image)resources.GetObject("btnSaveComplexModel.Image");
            this.btnSaveComplexModel.ImageTransparentColor = Color.Magenta;
            this.btnSaveComplexModel.Name = "btnSaveComplexModel";
            this.btnSaveComplexModel.Size = new Size(51, 22);
            this.btnSaveComplexModel.Text = "Save";
            // 
            // SceneControl
            // 
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(this.tabControl1);
            this.Name = "SceneControl";
            this.Size = new Size(1067, 725);
            this.toolStrip1.ResumeLayout(false);
            this.toolStrip1.PerformLayout();
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel2.ResumeLayout(false);
            this.splitContainer1.Panel2.PerformLayout();
            this.splitContainer1.ResumeLayout(false);
            this.groupBox1.ResumeLayout(false);
            this.panel1.ResumeLayout(false);
            this.panel3.ResumeLayout(false);
            this.panel3.PerformLayout();
            ((ISupportInitialize)this.dgvSimpleModels).EndInit();
            this.toolStrip2.ResumeLayout(false);
            this.toolStrip2.PerformLayout();
            this.tabControl1.ResumeLayout(false);
            this.tpSimpleModels.ResumeLayout(false);
            this.tpComplexModels.ResumeLayout(false);
            this.splitContainer2.Panel1.ResumeLayout(false);
            this.splitContainer2.Panel2.ResumeLayout(false);
            this.splitContainer2.Panel2.PerformLayout();
            this.splitContainer2.ResumeLayout(false);
            this.groupBox2.ResumeLayout(false);
            this.panel2.ResumeLayout(false);
            this.panel4.ResumeLayout(false);
            this.panel4.PerformLayout();
            ((ISupportInitialize)this.dgvComplexModels).EndInit();
            this.toolStrip3.ResumeLayout(false);
            this.toolStrip3.PerformLayout();
            this.toolStrip4.ResumeLayout(false);
            this.toolStrip4.PerformLayout();
            this.ResumeLayout(false);
        }
    }
}
