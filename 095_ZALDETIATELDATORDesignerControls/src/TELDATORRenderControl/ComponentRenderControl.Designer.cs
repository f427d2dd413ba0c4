namespace ZALDETIA.TELDATORDesigner.Controls.TELDATORRenderControl
{
    partial class ComponentRenderControl
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.tmrRedraw = new System.Windows.Forms.Timer(this.components);
            this.cmsDrawingOptions = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.mmuiResetView = new System.Windows.Forms.ToolStripMenuItem();
            this.cmsDrawingOptions.SuspendLayout();
            this.SuspendLayout();
            // 
            // tmrRedraw
            // 
            this.tmrRedraw.Enabled = true;
            this.tmrRedraw.Interval = 50;
            this.tmrRedraw.Tick += new System.EventHandler(this.tmrRedraw_Tick);
            // 
            // cmsDrawingOptions
            // 
            this.cmsDrawingOptions.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mmuiResetView});
            this.cmsDrawingOptions.Name = "cmsDrawingOptions";
            this.cmsDrawingOptions.Size = new System.Drawing.Size(131, 26);
            // 
            // mmuiResetView
            // 
            this.mmuiResetView.Name = "mmuiResetView";
            this.mmuiResetView.Size = new System.Drawing.Size(130, 22);
            this.mmuiResetView.Text = "Reset View";
            this.mmuiResetView.Click += new System.EventHandler(this.mmuiResetView_Click);
            // 
            // ComponentRenderControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(64)))), ((int)(((byte)(64)))), ((int)(((byte)(64)))));
            this.ContextMenuStrip = this.cmsDrawingOptions;
            this.DoubleBuffered = true;
            this.Name = "ComponentRenderControl";
            this.Size = new System.Drawing.Size(577, 442);
            this.Paint += new System.Windows.Forms.PaintEventHandler(this.ComponentRenderControl_Paint);
            this.MouseMove += new System.Windows.Forms.MouseEventHandler(this.ComponentRenderControl_MouseMove);
            this.MouseClick += new System.Windows.Forms.MouseEventHandler(this.ComponentRenderControl_MouseClick);
            this.MouseDown += new System.Windows.Forms.MouseEventHandler(this.ComponentRenderControl_MouseDown);
            this.MouseUp += new System.Windows.Forms.MouseEventHandler(this.ComponentRenderControl_MouseUp);
            this.cmsDrawingOptions.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Timer tmrRedraw;
        private System.Windows.Forms.ContextMenuStrip cmsDrawingOptions;
        private System.Windows.Forms.ToolStripMenuItem mmuiResetView;
    }
}
