namespace WeltaRia.DECGraphic
{
    partial class DescriptionControl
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

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DescriptionControl));
            this.tabControlDescription = new System.Windows.Forms.TabControl();
            this.SuspendLayout();
            // 
            // tabControlDescription
            // 
            resources.ApplyResources(this.tabControlDescription, "tabControlDescription");
            this.tabControlDescription.Name = "tabControlDescription";
            this.tabControlDescription.SelectedIndex = 0;
            // 
            // DescriptionControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tabControlDescription);
            this.Name = "DescriptionControl";
            this.ResumeLayout(false);
        }

        #endregion

        private System.Windows.Forms.TabControl tabControlDescription;
    }
}
