namespace WeltaRiaEditor.DrawingDiscovery.UI
{
    partial class DrawingParametricParameterListingControl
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
            this.oFlowPanel = new System.Windows.Forms.FlowLayoutPanel();
            this.SuspendLayout();
            // 
            // oFlowPanel
            // 
            this.oFlowPanel.AutoScroll = true;
            this.oFlowPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.oFlowPanel.Location = new System.Drawing.Point(0, 0);
            this.oFlowPanel.Name = "oFlowPanel";
            this.oFlowPanel.Size = new System.Drawing.Size(547, 261);
            this.oFlowPanel.TabIndex = 0;
            // 
            // DrawingParametricParameterListingControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.oFlowPanel);
            this.Name = "DrawingParametricParameterListingControl";
            this.Size = new System.Drawing.Size(547, 261);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.FlowLayoutPanel oFlowPanel;

        private delegate void LoadingParameterControlsDelegate();
    }
}
