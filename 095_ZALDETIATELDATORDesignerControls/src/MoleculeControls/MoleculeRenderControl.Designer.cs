namespace ZALDETIA.TELDATORDesigner.Controls.MoleculeControls
{
    partial class MoleculeRenderControl
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.tmrRedraw = new System.Windows.Forms.Timer(this.components);
            this.tbxTextReader = new System.Windows.Forms.TextBox();
            this.splitter1 = new System.Windows.Forms.Splitter();
            this.cbxCurrent = new System.Windows.Forms.ComboBox();
            this.cmsRenderMenu = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.miOptions = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.resetToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.cmsRenderMenu.SuspendLayout();
            this.SuspendLayout();
            // 
            // tmrRedraw
            // 
            this.tmrRedraw.Enabled = true;
            this.tmrRedraw.Interval = 10;
            this.tmrRedraw.Tick += new System.EventHandler(this.tmrRedraw_Tick);
            // 
            // tbxTextReader
            // 
            this.tbxTextReader.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.tbxTextReader.Location = new System.Drawing.Point(0, 464);
            this.tbxTextReader.Name = "tbxTextReader";
            this.tbxTextReader.Size = new System.Drawing.Size(562, 20);
            this.tbxTextReader.TabIndex = 0;
            this.tbxTextReader.Visible = false;
            this.tbxTextReader.TextChanged += new System.EventHandler(this.tbxTextReader_TextChanged);
            this.tbxTextReader.KeyDown += new System.Windows.Forms.KeyEventHandler(this.tbxTextReader_KeyDown);
            this.tbxTextReader.KeyUp += new System.Windows.Forms.KeyEventHandler(this.tbxTextReader_KeyUp);
            // 
            // splitter1
            // 
            this.splitter1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.splitter1.Location = new System.Drawing.Point(0, 461);
            this.splitter1.Name = "splitter1";
            this.splitter1.Size = new System.Drawing.Size(562, 3);
            this.splitter1.TabIndex = 1;
            this.splitter1.TabStop = false;
            // 
            // cbxCurrent
            // 
            this.cbxCurrent.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.cbxCurrent.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxCurrent.FormattingEnabled = true;
            this.cbxCurrent.Location = new System.Drawing.Point(0, 484);
            this.cbxCurrent.Name = "cbxCurrent";
            this.cbxCurrent.Size = new System.Drawing.Size(562, 21);
            this.cbxCurrent.TabIndex = 2;
            this.cbxCurrent.Visible = false;
            this.cbxCurrent.SelectedIndexChanged += new System.EventHandler(this.cbxCurrent_SelectedIndexChanged);
            this.cbxCurrent.KeyUp += new System.Windows.Forms.KeyEventHandler(this.cbxCurrent_KeyUp);
            this.cbxCurrent.KeyDown += new System.Windows.Forms.KeyEventHandler(this.cbxCurrent_KeyDown);
            // 
            // cmsRenderMenu
            // 
            this.cmsRenderMenu.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.miOptions,
            this.toolStripSeparator1,
            this.resetToolStripMenuItem});
            this.cmsRenderMenu.Name = "cmsRenderMenu";
            this.cmsRenderMenu.Size = new System.Drawing.Size(117, 54);
            this.cmsRenderMenu.ItemClicked += new System.Windows.Forms.ToolStripItemClickedEventHandler(this.cmsRenderMenu_ItemClicked);
            this.cmsRenderMenu.Opening += new System.ComponentModel.CancelEventHandler(this.cmsRenderMenu_Opening);
            // 
            // miOptions
            // 
            this.miOptions.Name = "miOptions";
            this.miOptions.Size = new System.Drawing.Size(116, 22);
            this.miOptions.Text = "Options";
            this.miOptions.DropDownItemClicked += new System.Windows.Forms.ToolStripItemClickedEventHandler(this.miOptions_DropDownItemClicked);
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            this.toolStripSeparator1.Size = new System.Drawing.Size(113, 6);
            // 
            // resetToolStripMenuItem
            // 
            this.resetToolStripMenuItem.Name = "resetToolStripMenuItem";
            this.resetToolStripMenuItem.Size = new System.Drawing.Size(116, 22);
            this.resetToolStripMenuItem.Text = "Reset";
            // 
            // MoleculeRenderControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(64)))), ((int)(((byte)(64)))), ((int)(((byte)(64)))));
            this.ContextMenuStrip = this.cmsRenderMenu;
            this.Controls.Add(this.splitter1);
            this.Controls.Add(this.tbxTextReader);
            this.Controls.Add(this.cbxCurrent);
            this.DoubleBuffered = true;
            this.Name = "MoleculeRenderControl";
            this.Size = new System.Drawing.Size(562, 505);
            this.Load += new System.EventHandler(this.MoleculeRenderControl_Load);
            this.Paint += new System.Windows.Forms.PaintEventHandler(this.MoleculeRenderControl_Paint);
            this.MouseMove += new System.Windows.Forms.MouseEventHandler(this.MoleculeRenderControl_MouseMove);
            this.MouseDoubleClick += new System.Windows.Forms.MouseEventHandler(this.MoleculeRenderControl_MouseDoubleClick);
            this.KeyUp += new System.Windows.Forms.KeyEventHandler(this.MoleculeRenderControl_KeyUp);
            this.MouseDown += new System.Windows.Forms.MouseEventHandler(this.MoleculeRenderControl_MouseDown);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.MoleculeRenderControl_KeyDown);
            this.cmsRenderMenu.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Timer tmrRedraw;
        private System.Windows.Forms.TextBox tbxTextReader;
        private System.Windows.Forms.Splitter splitter1;
        private System.Windows.Forms.ComboBox cbxCurrent;
        private System.Windows.Forms.ContextMenuStrip cmsRenderMenu;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
        private System.Windows.Forms.ToolStripMenuItem resetToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem miOptions;
    }
}
