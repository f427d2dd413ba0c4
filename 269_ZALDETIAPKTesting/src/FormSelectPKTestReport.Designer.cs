namespace ZALDETIA.PKTesting
{
   partial class FormSelectPKTestReport
   {
      private System.ComponentModel.IContainer components = null;

      protected override void Dispose(bool disposing)
      {
         if (disposing && (components != null))
         {
            components.Dispose();
         }
         base.Dispose(disposing);
      }

      private void InitializeComponent()
      {
         System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormSelectPKTestReport));
         this.pnlButtons = new System.Windows.Forms.Panel();
         this.btnOK = new System.Windows.Forms.Button();
         this.BtnCancel = new System.Windows.Forms.Button();
         this.pnlSingle = new System.Windows.Forms.Panel();
         this.splitContainer1 = new System.Windows.Forms.SplitContainer();
         this.listReports = new System.Windows.Forms.ListBox();
         this.textDesc = new System.Windows.Forms.RichTextBox();
         this.panel1 = new System.Windows.Forms.Panel();
         this.pnlSpacerLeft = new System.Windows.Forms.Panel();
         this.pnlSpacerTop = new System.Windows.Forms.Panel();
         this.pnlButtons.SuspendLayout();
         this.pnlSingle.SuspendLayout();
         ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).BeginInit();
         this.splitContainer1.Panel1.SuspendLayout();
         this.splitContainer1.Panel2.SuspendLayout();
         this.splitContainer1.SuspendLayout();
         this.SuspendLayout();
         // 
         // pnlButtons
         // 
         this.pnlButtons.Controls.Add(this.btnOK);
         this.pnlButtons.Controls.Add(this.BtnCancel);
         resources.ApplyResources(this.pnlButtons, "pnlButtons");
         this.pnlButtons.Name = "pnlButtons";
         // 
         // btnOK
         // 
         resources.ApplyResources(this.btnOK, "btnOK");
         this.btnOK.DialogResult = System.Windows.Forms.DialogResult.Cancel;
         this.btnOK.Name = "btnOK";
         this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
         // 
         // BtnCancel
         // 
         resources.ApplyResources(this.BtnCancel, "BtnCancel");
         this.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
         this.BtnCancel.Name = "BtnCancel";
         this.BtnCancel.Click += new System.EventHandler(this.BtnCancel_Click);
         // 
         // pnlSingle
         // 
         this.pnlSingle.Controls.Add(this.splitContainer1);
         resources.ApplyResources(this.pnlSingle, "pnlSingle");
         this.pnlSingle.Name = "pnlSingle";
         // 
         // splitContainer1
         // 
         resources.ApplyResources(this.splitContainer1, "splitContainer1");
         this.splitContainer1.Name = "splitContainer1";
         // 
         // splitContainer1.Panel1
         // 
         this.splitContainer1.Panel1.Controls.Add(this.listReports);
         // 
         // splitContainer1.Panel2
         // 
         this.splitContainer1.Panel2.Controls.Add(this.textDesc);
         // 
         // listReports
         // 
         resources.ApplyResources(this.listReports, "listReports");
         this.listReports.Name = "listReports";
         this.listReports.SelectedIndexChanged += new System.EventHandler(this.listReports_SelectedIndexChanged);
         // 
         // textDesc
         // 
         resources.ApplyResources(this.textDesc, "textDesc");
         this.textDesc.Name = "textDesc";
         // 
         // panel1
         // 
         resources.ApplyResources(this.panel1, "panel1");
         this.panel1.Name = "panel1";
         // 
         // pnlSpacerLeft
         // 
         resources.ApplyResources(this.pnlSpacerLeft, "pnlSpacerLeft");
         this.pnlSpacerLeft.Name = "pnlSpacerLeft";
         // 
         // pnlSpacerTop
         // 
         resources.ApplyResources(this.pnlSpacerTop, "pnlSpacerTop");
         this.pnlSpacerTop.Name = "pnlSpacerTop";
         // 
         // FormSelectPKTestReport
         // 
         resources.ApplyResources(this, "$this");
         this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
         this.Controls.Add(this.pnlSingle);
         this.Controls.Add(this.pnlSpacerTop);
         this.Controls.Add(this.pnlButtons);
         this.Controls.Add(this.panel1);
         this.Controls.Add(this.pnlSpacerLeft);
         this.Name = "FormSelectPKTestReport";
         this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.FormSelectPKTestReport_FormClosing);
         this.pnlButtons.ResumeLayout(false);
         this.pnlSingle.ResumeLayout(false);
         this.splitContainer1.Panel1.ResumeLayout(false);
         this.splitContainer1.Panel2.ResumeLayout(false);
         ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).EndInit();
         this.splitContainer1.ResumeLayout(false);
         this.ResumeLayout(false);
      }

      private System.Windows.Forms.Panel pnlButtons;
      private System.Windows.Forms.Button BtnCancel;
      private System.Windows.Forms.Button btnOK;
      private System.Windows.Forms.Panel pnlSingle;
      private System.Windows.Forms.SplitContainer splitContainer1;
      private System.Windows.Forms.ListBox listReports;
      private System.Windows.Forms.RichTextBox textDesc;
      private System.Windows.Forms.Panel panel1;
      private System.Windows.Forms.Panel pnlSpacerLeft;
      private System.Windows.Forms.Panel pnlSpacerTop;
   }
}
