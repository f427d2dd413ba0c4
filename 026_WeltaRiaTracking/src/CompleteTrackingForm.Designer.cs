namespace WeltaRia.Tracking
{
    partial class CompleteTrackingForm
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CompleteTrackingForm));
            this.baseTrackingControl1 = new WeltaRia.Tracking.BaseTrackingControl();
            this.SuspendLayout();
            resources.ApplyResources(this.baseTrackingControl1, "baseTrackingControl1");
            this.baseTrackingControl1.Name = "baseTrackingControl1";
            // 
            // CompleteTrackingForm
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.baseTrackingControl1);
            this.KeyPreview = true;
            this.Name = "CompleteTrackingForm";
            this.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.CompleteTrackingForm_KeyPress);
            this.Resize += new System.EventHandler(this.CompleteTrackingForm_Resize);
            this.ResumeLayout(false);

        }

        #endregion

        private BaseTrackingControl baseTrackingControl1;
     }
}
