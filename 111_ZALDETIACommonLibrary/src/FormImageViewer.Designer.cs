namespace ZALDETIA.CommonLibrary
{
  partial class FormImageViewer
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

    #region Windows Form Designer generated code

    /// <summary>
    /// Required method for Designer support.
    /// </summary>
    private void InitializeComponent()
    {
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormImageViewer));
      this.ehImageViewer = new System.Windows.Forms.Integration.ElementHost();
      this.imageViewer = new ImageViewer();
      this.SuspendLayout();
      // 
      // ehImageViewer
      // 
      resources.ApplyResources(this.ehImageViewer, "ehImageViewer");
      this.ehImageViewer.Name = "ehImageViewer";
      this.ehImageViewer.Child = this.imageViewer;
      // 
      // FormImageViewer
      // 
      resources.ApplyResources(this, "$this");
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.Controls.Add(this.ehImageViewer);
      this.Name = "FormImageViewer";
      this.ResumeLayout(false);
    }

    #endregion

    private System.Windows.Forms.Integration.ElementHost ehImageViewer;
    private ImageViewer imageViewer;
  }
}
