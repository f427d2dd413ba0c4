namespace ZALDETIA.AutoloaderLib
{
  partial class RunningInBackgroundDialog
  {
    private System.ComponentModel.IContainer components = null;
    private System.Windows.Forms.Label lblMessage;
    private System.Windows.Forms.Button btnUpdateNow;
    private System.Windows.Forms.Button btnContinue;
    private System.Windows.Forms.Panel pnlMessage;
    private System.Windows.Forms.Panel pnlActions;
    private System.Windows.Forms.Timer tmrWait;
    private System.Windows.Forms.Label lblProgress;
    private System.Windows.Forms.ToolTip ttpDescription;

    protected override void Dispose(bool disposing)
    {
      if (disposing && (components != null))
      {
        components.Dispose();
      }
      base.Dispose(disposing);
    }

    #region Windows Form Designer generated code

    private void InitializeComponent()
    {
      this.components = new System.ComponentModel.Container();
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(RunningInBackgroundDialog));
      this.lblMessage = new System.Windows.Forms.Label();
      this.btnUpdateNow = new System.Windows.Forms.Button();
      this.btnContinue = new System.Windows.Forms.Button();
      this.pnlMessage = new System.Windows.Forms.Panel();
      this.pnlActions = new System.Windows.Forms.Panel();
      this.lblProgress = new System.Windows.Forms.Label();
      this.tmrWait = new System.Windows.Forms.Timer(this.components);
      this.ttpDescription = new System.Windows.Forms.ToolTip(this.components);
      this.pnlMessage.SuspendLayout();
      this.pnlActions.SuspendLayout();
      this.SuspendLayout();
      // 
      // lblMessage
      // 
      resources.ApplyResources(this.lblMessage, "lblMessage");
      this.lblMessage.Name = "lblMessage";
      // 
      // btnUpdateNow
      // 
      resources.ApplyResources(this.btnUpdateNow, "btnUpdateNow");
      this.btnUpdateNow.Name = "btnUpdateNow";
      this.ttpDescription.SetToolTip(this.btnUpdateNow, resources.GetString("btnUpdateNow.ToolTip"));
      this.btnUpdateNow.UseVisualStyleBackColor = true;
      this.btnUpdateNow.Click += new System.EventHandler(this.btnUpdateNow_Click);
      // 
      // btnContinue
      // 
      resources.ApplyResources(this.btnContinue, "btnContinue");
      this.btnContinue.Name = "btnContinue";
      this.ttpDescription.SetToolTip(this.btnContinue, resources.GetString("btnContinue.ToolTip"));
      this.btnContinue.UseVisualStyleBackColor = true;
      this.btnContinue.Click += new System.EventHandler(this.btnContinue_Click);
      // 
      // pnlMessage
      // 
      this.pnlMessage.Controls.Add(this.lblMessage);
      resources.ApplyResources(this.pnlMessage, "pnlMessage");
      this.pnlMessage.Name = "pnlMessage";
      // 
      // pnlActions
      // 
      this.pnlActions.Controls.Add(this.lblProgress);
      this.pnlActions.Controls.Add(this.btnUpdateNow);
      this.pnlActions.Controls.Add(this.btnContinue);
      resources.ApplyResources(this.pnlActions, "pnlActions");
      this.pnlActions.Name = "pnlActions";
      // 
      // lblProgress
      // 
      resources.ApplyResources(this.lblProgress, "lblProgress");
      this.lblProgress.Name = "lblProgress";
      // 
      // tmrWait
      // 
      this.tmrWait.Interval = 1000;
      this.tmrWait.Tick += new System.EventHandler(this.tmrWait_Tick);
      // 
      // RunningInBackgroundDialog
      // 
      resources.ApplyResources(this, "$this");
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.Controls.Add(this.pnlActions);
      this.Controls.Add(this.pnlMessage);
      this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
      this.MaximizeBox = false;
      this.MinimizeBox = false;
      this.Name = "RunningInBackgroundDialog";
      this.TopMost = true;
      this.pnlMessage.ResumeLayout(false);
      this.pnlActions.ResumeLayout(false);
      this.pnlActions.PerformLayout();
      this.ResumeLayout(false);
    }

    #endregion
  }
}
