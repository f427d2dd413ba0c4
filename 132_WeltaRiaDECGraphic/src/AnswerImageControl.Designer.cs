namespace WeltaRia.DECGraphic
{
    partial class AnswerImageControl
    {
        private System.ComponentModel.IContainer components = null;

        #region Component Designer generated code

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AnswerImageControl));
            this.imageListAnswers = new System.Windows.Forms.ImageList(this.components);
            this.backgroundWorker1 = new System.ComponentModel.BackgroundWorker();
            this.panelAnswers = new System.Windows.Forms.Panel();
            this.listViewAnswers = new System.Windows.Forms.ListView();
            this.lblHitEnter = new System.Windows.Forms.Label();
            this.panelAnswers.SuspendLayout();
            this.SuspendLayout();
            // 
            // imageListAnswers
            // 
            this.imageListAnswers.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit;
            resources.ApplyResources(this.imageListAnswers, "imageListAnswers");
            this.imageListAnswers.TransparentColor = System.Drawing.Color.Transparent;
            // 
            // backgroundWorker1
            // 
            this.backgroundWorker1.WorkerSupportsCancellation = true;
            this.backgroundWorker1.DoWork += new System.ComponentModel.DoWorkEventHandler(this.backgroundWorker1_DoWork);
            // 
            // panelAnswers
            // 
            this.panelAnswers.Controls.Add(this.listViewAnswers);
            resources.ApplyResources(this.panelAnswers, "panelAnswers");
            this.panelAnswers.Name = "panelAnswers";
            // 
            // listViewAnswers
            // 
            this.listViewAnswers.Activation = System.Windows.Forms.ItemActivation.OneClick;
            this.listViewAnswers.BorderStyle = System.Windows.Forms.BorderStyle.None;
            resources.ApplyResources(this.listViewAnswers, "listViewAnswers");
            this.listViewAnswers.HideSelection = false;
            this.listViewAnswers.LargeImageList = this.imageListAnswers;
            this.listViewAnswers.MultiSelect = false;
            this.listViewAnswers.Name = "listViewAnswers";
            this.listViewAnswers.ShowItemToolTips = true;
            this.listViewAnswers.UseCompatibleStateImageBehavior = false;
            // 
            // lblHitEnter
            // 
            this.lblHitEnter.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            resources.ApplyResources(this.lblHitEnter, "lblHitEnter");
            this.lblHitEnter.Name = "lblHitEnter";
            // 
            // AnswerImageControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Window;
            this.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.Controls.Add(this.panelAnswers);
            this.Controls.Add(this.lblHitEnter);
            this.Name = "AnswerImageControl";
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.AnswerImageControl_KeyDown);
            this.panelAnswers.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        #endregion

        private System.Windows.Forms.ImageList imageListAnswers;
        private System.ComponentModel.BackgroundWorker backgroundWorker1;
        private System.Windows.Forms.Panel panelAnswers;
        private System.Windows.Forms.ListView listViewAnswers;
        private System.Windows.Forms.Label lblHitEnter;
    }
}
