namespace ZALDETIA.TELDATORDesigner.Controls
{
    partial class TELDATORMoleculeRenderControl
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
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.oMoleculeRenderControl = new ZALDETIA.TELDATORDesigner.Controls.MoleculeControls.MoleculeRenderControl();
            this.pnlExtraControls = new System.Windows.Forms.Panel();
            this.oEntryFieldTest = new ZALDETIA.TELDATORDesigner.Controls.GenericDEC.EntryFieldGroupControl();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            this.pnlExtraControls.SuspendLayout();
            this.SuspendLayout();
            // 
            // splitContainer1
            // 
            this.splitContainer1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.splitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2;
            this.splitContainer1.Location = new System.Drawing.Point(0, 0);
            this.splitContainer1.Name = "splitContainer1";
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.Controls.Add(this.oMoleculeRenderControl);
            // 
            // splitContainer1.Panel2
            // 
            this.splitContainer1.Panel2.Controls.Add(this.pnlExtraControls);
            this.splitContainer1.Size = new System.Drawing.Size(458, 408);
            this.splitContainer1.SplitterDistance = 247;
            this.splitContainer1.TabIndex = 1;
            this.splitContainer1.TabStop = false;
            // 
            // oMoleculeRenderControl
            // 
            this.oMoleculeRenderControl.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(64)))), ((int)(((byte)(64)))), ((int)(((byte)(64)))));
            this.oMoleculeRenderControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.oMoleculeRenderControl.Location = new System.Drawing.Point(0, 0);
            this.oMoleculeRenderControl.Name = "oMoleculeRenderControl";
            this.oMoleculeRenderControl.Size = new System.Drawing.Size(247, 408);
            this.oMoleculeRenderControl.TabIndex = 0;
            this.oMoleculeRenderControl.ValueEntryMethod = ZALDETIA.TELDATORDesigner.Controls.MoleculeControls.MoleculeRenderControl.ValueEntryMethods.None;
            this.oMoleculeRenderControl.ZoomFactor = 1F;
            this.oMoleculeRenderControl.SelectionChanged += new ZALDETIA.TELDATORDesigner.Controls.MoleculeControls.MoleculeRenderControl.SelectionChangedHandler(this.oMoleculeRenderControl_SelectionChanged);
            // 
            // pnlExtraControls
            // 
            this.pnlExtraControls.Controls.Add(this.oEntryFieldTest);
            this.pnlExtraControls.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlExtraControls.Location = new System.Drawing.Point(0, 0);
            this.pnlExtraControls.Name = "pnlExtraControls";
            this.pnlExtraControls.Size = new System.Drawing.Size(207, 408);
            this.pnlExtraControls.TabIndex = 0;
            // 
            // oEntryFieldTest
            // 
            this.oEntryFieldTest.AutoSize = true;
            this.oEntryFieldTest.Dock = System.Windows.Forms.DockStyle.Fill;
            this.oEntryFieldTest.ID = "Element Properties";
            this.oEntryFieldTest.Location = new System.Drawing.Point(0, 0);
            this.oEntryFieldTest.MinimumSize = new System.Drawing.Size(0, 20);
            this.oEntryFieldTest.Name = "oEntryFieldTest";
            this.oEntryFieldTest.Size = new System.Drawing.Size(207, 408);
            this.oEntryFieldTest.TabIndex = 0;
            // 
            // TELDATORMoleculeRenderControl
            // 
            this.Controls.Add(this.splitContainer1);
            this.Name = "TELDATORMoleculeRenderControl";
            this.Size = new System.Drawing.Size(458, 408);
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel2.ResumeLayout(false);
            this.splitContainer1.ResumeLayout(false);
            this.pnlExtraControls.ResumeLayout(false);
            this.pnlExtraControls.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.SplitContainer splitContainer1;
        private ZALDETIA.TELDATORDesigner.Controls.MoleculeControls.MoleculeRenderControl oMoleculeRenderControl;
        private System.Windows.Forms.Panel pnlExtraControls;
        private ZALDETIA.TELDATORDesigner.Controls.GenericDEC.EntryFieldGroupControl oEntryFieldTest;
    }
}
