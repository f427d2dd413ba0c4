namespace ZALDETIA.CommonLibrary
{
  partial class FormTextBoxMessage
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
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormTextBoxMessage));
      this.pnlButtons = new System.Windows.Forms.Panel();
      this.btnClose = new System.Windows.Forms.Button();
      this.pnlMessage = new System.Windows.Forms.Panel();
      this.rtbMessage = new System.Windows.Forms.RichTextBox();
      this.pnlButtons.SuspendLayout();
      this.pnlMessage.SuspendLayout();
      this.SuspendLayout();
      // 
      // pnlButtons
      // 
      this.pnlButtons.Controls.Add(this.btnClose);
      resources.ApplyResources(this.pnlButtons, "pnlButtons");
      this.pnlButtons.Name = "pnlButtons";
      // 
      // btnClose
      // 
      resources.ApplyResources(this.btnClose, "btnClose");
      this.btnClose.DialogResult = System.Windows.Forms.DialogResult.OK;
      this.btnClose.Name = "btnClose";
      this.btnClose.UseVisualStyleBackColor = true;
      // 
      // pnlMessage
      // 
      this.pnlMessage.Controls.Add(this.rtbMessage);
      resources.ApplyResources(this.pnlMessage, "pnlMessage");
      this.pnlMessage.Name = "pnlMessage";
      // 
      // rtbMessage
      // 
      resources.ApplyResources(this.rtbMessage, "rtbMessage");
      this.rtbMessage.Name = "rtbMessage";
      // 
      // FormTextBoxMessage
      // 
      this.AcceptButton = this.btnClose;
      resources.ApplyResources(this, "$this");
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.Controls.Add(this.pnlMessage);
      this.Controls.Add(this.pnlButtons);
      this.Name = "FormTextBoxMessage";
      this.ShowInTaskbar = false;
      this.pnlButtons.ResumeLayout(false);
      this.pnlMessage.ResumeLayout(false);
      this.ResumeLayout(false);
    }

    #endregion

    private System.Windows.Forms.Panel pnlButtons;
    private System.Windows.Forms.Panel pnlMessage;
    private System.Windows.Forms.Button btnClose;
    private System.Windows.Forms.RichTextBox rtbMessage;
  }
}
