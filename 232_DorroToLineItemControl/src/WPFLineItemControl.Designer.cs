namespace DorroTo.LineItemControl
{
    partial class WPFLineItemControl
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
            if (System.Threading.Thread.CurrentThread.GetApartmentState() == System.Threading.ApartmentState.MTA) { return; }
            bool lRunningPreloadWindow = false;
            if (this.LineItemContainer != null && this.LineItemContainer.Settings != null && this.LineItemContainer.Settings.ProgrammingPoints != null && this.LineItemContainer.Settings.ProgrammingPoints.RunningPreload) { lRunningPreloadWindow = true; }
            if (this.LineItemContainer != null)
            {
                this.LineItemContainer.Dispose();
                this.SetContainerNull();
            }
            if (!lRunningPreloadWindow || (lRunningPreloadWindow && System.Threading.Thread.CurrentThread.GetApartmentState() == System.Threading.ApartmentState.STA))
            {
                if (this.elementHost1 != null)
                {
                    try
                    {
                        this.elementHost1.Dispose();
                        this.elementHost1 = null;
                    }
                    catch { }
                }
            }
            if (disposing && (components != null))
            {
                try
                {
                    components.Dispose();
                }
                catch { }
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(WPFLineItemControl));
            this.elementHost1 = new System.Windows.Forms.Integration.ElementHost();
            this.wpfLineItemContainer1 = new DorroTo.LineItemControl.WPFLineItemContainer();
            this.SuspendLayout();
            // 
            // elementHost1
            // 
            resources.ApplyResources(this.elementHost1, "elementHost1");
            this.elementHost1.Name = "elementHost1";
            this.elementHost1.Child = this.wpfLineItemContainer1;
            // 
            // $this
            //
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.elementHost1);
            this.Name = "WPFLineItemControl";
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Integration.ElementHost elementHost1;
        private DorroTo.LineItemControl.WPFLineItemContainer wpfLineItemContainer1;
    }
}
