namespace WeltaRia.Tracking
{
    partial class BaseTrackingControl
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(BaseTrackingControl));
            this.splitContainerTracking = new System.Windows.Forms.SplitContainer();
            this.trackingSearchControl1 = new ZALDETIA.TrackingShared.TrackingSearchControl();
            this.trackingDisplayControl1 = new TrackingDisplayControl();
            this.splitContainerTracking.Panel1.SuspendLayout();
            this.splitContainerTracking.Panel2.SuspendLayout();
            this.splitContainerTracking.SuspendLayout();
            this.SuspendLayout();
            // 
            // splitContainerTracking
            // 
            resources.ApplyResources(this.splitContainerTracking, "splitContainerTracking");
            this.splitContainerTracking.Name = "splitContainerTracking";
            // 
            // splitContainerTracking.Panel1
            // 
            this.splitContainerTracking.Panel1.Controls.Add(this.trackingSearchControl1);
            resources.ApplyResources(this.splitContainerTracking.Panel1, "splitContainerTracking.Panel1");
            // 
            // splitContainerTracking.Panel2
            // 
            this.splitContainerTracking.Panel2.Controls.Add(this.trackingDisplayControl1);
            resources.ApplyResources(this.splitContainerTracking.Panel2, "splitContainerTracking.Panel2");
            // 
            // trackingSearchControl1
            // 
            this.trackingSearchControl1.BackColor = System.Drawing.SystemColors.ControlLightLight;
            resources.ApplyResources(this.trackingSearchControl1, "trackingSearchControl1");
            this.trackingSearchControl1.Name = "trackingSearchControl1";
            // 
            // trackingDisplayControl1
            // 
            resources.ApplyResources(this.trackingDisplayControl1, "trackingDisplayControl1");
            this.trackingDisplayControl1.Name = "trackingDisplayControl1";
            // 
            // BaseTrackingControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.splitContainerTracking);
            this.Name = "BaseTrackingControl";
            this.splitContainerTracking.Panel1.ResumeLayout(false);
            this.splitContainerTracking.Panel2.ResumeLayout(false);
            this.splitContainerTracking.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.SplitContainer splitContainerTracking;
        public ZALDETIA.TrackingShared.TrackingSearchControl trackingSearchControl1;
        private TrackingDisplayControl trackingDisplayControl1;
    }
}
