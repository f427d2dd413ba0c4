namespace WeltaRiaEditor.DrawingDiscovery.UI
{
    partial class DrawingParametricParameterControl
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
            this.oRuleListing = new WeltaRiaEditor.RuleBuilder.UI.RuleListingControl();
            this.SuspendLayout();
            // 
            // oRuleListing
            // 
            this.oRuleListing.Dock = System.Windows.Forms.DockStyle.Fill;
            this.oRuleListing.Icon = null;
            this.oRuleListing.Location = new System.Drawing.Point(0, 0);
            this.oRuleListing.Name = "oRuleListing";
            this.oRuleListing.ShowDrawingParametricSelection = false;
            this.oRuleListing.ShowPriceBookSelection = false;
            this.oRuleListing.Size = new System.Drawing.Size(529, 276);
            this.oRuleListing.TabIndex = 1;
            // 
            // DrawingParametricParameterControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.oRuleListing);
            this.Name = "DrawingParametricParameterControl";
            this.Size = new System.Drawing.Size(529, 276);
            this.ResumeLayout(false);

        }

        #endregion

        private WeltaRiaEditor.RuleBuilder.UI.RuleListingControl oRuleListing;
    }
}
