namespace ZALDETIA.TELDATORDesigner.Controls.TritaryElementControls
{
    partial class ComponentListControl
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
            this.pnlComponentControls = new System.Windows.Forms.Panel();
            this.SuspendLayout();
            // 
            // pnlComponentControls
            // 
            this.pnlComponentControls.AutoScroll = true;
            this.pnlComponentControls.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlComponentControls.Location = new System.Drawing.Point(0, 0);
            this.pnlComponentControls.Name = "pnlComponentControls";
            this.pnlComponentControls.Size = new System.Drawing.Size(208, 313);
            this.pnlComponentControls.TabIndex = 0;
            this.pnlComponentControls.DragDrop += new System.Windows.Forms.DragEventHandler(this.pnlComponentControls_DragDrop);
            this.pnlComponentControls.DragEnter += new System.Windows.Forms.DragEventHandler(this.pnlComponentControls_DragEnter);
            // 
            // ComponentListControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pnlComponentControls);
            this.Name = "ComponentListControl";
            this.Size = new System.Drawing.Size(208, 313);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Panel pnlComponentControls;
    }
}
