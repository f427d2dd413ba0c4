namespace ZALDETIA.AutoloaderLib
{
  partial class SkipAutoloaderDialog
  {
    private System.ComponentModel.IContainer components = null;
    private System.Windows.Forms.Button butSkipAutoloader;
    private System.Windows.Forms.Label lblSkipAutoloader;
    private System.Windows.Forms.Button butRunAutoloader;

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
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SkipAutoloaderDialog));
      this.lblSkipAutoloader = new System.Windows.Forms.Label();
      this.butSkipAutoloader = new System.Windows.Forms.Button();
      this.butRunAutoloader = new System.Windows.Forms.Button();
      this.SuspendLayout();
      // 
      // lblSkipAutoloader
      // 
      resources.ApplyResources(this.lblSkipAutoloader, "lblSkipAutoloader");
      this.lblSkipAutoloader.Name = "lblSkipAutoloader";
      // 
      // butSkipAutoloader
      // 
      this.butSkipAutoloader.DialogResult = System.Windows.Forms.DialogResult.OK;
      resources.ApplyResources(this.butSkipAutoloader, "butSkipAutoloader");
      this.butSkipAutoloader.Name = "butSkipAutoloader";
      this.butSkipAutoloader.UseVisualStyleBackColor = true;
      this.butSkipAutoloader.Click += new System.EventHandler(this.butSkipAutoloader_Click);
      // 
      // butRunAutoloader
      // 
      this.butRunAutoloader.DialogResult = System.Windows.Forms.DialogResult.OK;
      resources.ApplyResources(this.butRunAutoloader, "butRunAutoloader");
      this.butRunAutoloader.Name = "butRunAutoloader";
      this.butRunAutoloader.UseVisualStyleBackColor = true;
      this.butRunAutoloader.Click += new System.EventHandler(this.butRunAutoloader_Click);
      // 
      // SkipAutoloaderDialog
      // 
      resources.ApplyResources(this, "$this");
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.ControlBox = false;
      this.Controls.Add(this.butRunAutoloader);
      this.Controls.Add(this.butSkipAutoloader);
      this.Controls.Add(this.lblSkipAutoloader);
      this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
      this.MaximizeBox = false;
      this.MinimizeBox = false;
      this.Name = "SkipAutoloaderDialog";
      this.ShowIcon = false;
      this.TopMost = true;
      this.Shown += new System.EventHandler(this.SkipAutoloaderDialog_Shown);
      this.ResumeLayout(false);
    }

    #endregion
  }
}
