using WeltaRiaEditor.RuleBuilder.UI;

namespace WeltaRiaEditor.DrawingDiscovery.UI
{
    partial class DrawingParametricControl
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
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.pbImage = new System.Windows.Forms.PictureBox();
            this.oParameterRules = new WeltaRiaEditor.RuleBuilder.UI.RuleListingControl();
            this.label1 = new System.Windows.Forms.Label();
            this.lblParametricName = new System.Windows.Forms.Label();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pbImage)).BeginInit();
            this.SuspendLayout();
            // 
            // splitContainer1
            // 
            this.splitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.splitContainer1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.splitContainer1.Location = new System.Drawing.Point(0, 13);
            this.splitContainer1.Name = "splitContainer1";
            this.splitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal;
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.Controls.Add(this.pbImage);
            // 
            // splitContainer1.Panel2
            // 
            this.splitContainer1.Panel2.Controls.Add(this.oParameterRules);
            this.splitContainer1.Panel2.Controls.Add(this.label1);
            this.splitContainer1.Size = new System.Drawing.Size(863, 680);
            this.splitContainer1.SplitterDistance = 233;
            this.splitContainer1.TabIndex = 0;
            // 
            // pbImage
            // 
            this.pbImage.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pbImage.ErrorImage = Properties.Resources.PhotoNotAvailable;
            this.pbImage.Location = new System.Drawing.Point(0, 0);
            this.pbImage.Name = "pbImage";
            this.pbImage.Size = new System.Drawing.Size(859, 229);
            this.pbImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom;
            this.pbImage.TabIndex = 0;
            this.pbImage.TabStop = false;
            // 
            // oParameterRules
            // 
            this.oParameterRules.AutoFilterSelectionOptions = false;
            this.oParameterRules.AutoReloadRules = false;
            this.oParameterRules.Dock = System.Windows.Forms.DockStyle.Fill;
            this.oParameterRules.Icon = null;
            this.oParameterRules.Location = new System.Drawing.Point(0, 13);
            this.oParameterRules.Name = "oParameterRules";
            this.oParameterRules.ShowDrawingParametricSelection = false;
            this.oParameterRules.ShowPriceBookSelection = false;
            this.oParameterRules.ShowRuleTypeSelection = false;
            this.oParameterRules.Size = new System.Drawing.Size(859, 426);
            this.oParameterRules.TabIndex = 0;
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Dock = System.Windows.Forms.DockStyle.Top;
            this.label1.Location = new System.Drawing.Point(0, 0);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(115, 13);
            this.label1.TabIndex = 2;
            this.label1.Text = "Parameter Value Rules";
            // 
            // lblParametricName
            // 
            this.lblParametricName.AutoSize = true;
            this.lblParametricName.Dock = System.Windows.Forms.DockStyle.Top;
            this.lblParametricName.Location = new System.Drawing.Point(0, 0);
            this.lblParametricName.Name = "lblParametricName";
            this.lblParametricName.Size = new System.Drawing.Size(88, 13);
            this.lblParametricName.TabIndex = 1;
            this.lblParametricName.Text = "Parametric Name";
            // 
            // DrawingParametricControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.splitContainer1);
            this.Controls.Add(this.lblParametricName);
            this.Name = "DrawingParametricControl";
            this.Size = new System.Drawing.Size(863, 693);
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel2.ResumeLayout(false);
            this.splitContainer1.Panel2.PerformLayout();
            this.splitContainer1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.pbImage)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion    

        private System.Windows.Forms.SplitContainer splitContainer1;
        private System.Windows.Forms.PictureBox pbImage;
        private System.Windows.Forms.Label lblParametricName;
        private WeltaRiaEditor.RuleBuilder.UI.RuleListingControl oParameterRules;
        private System.Windows.Forms.Label label1;
    }
}
