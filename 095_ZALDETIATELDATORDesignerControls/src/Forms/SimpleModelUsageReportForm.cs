namespace ZALDETIA.TELDATORDesigner.Controls.Forms
{
   using System.ComponentModel;
   using System.Drawing;
   using System.Windows.Forms;

   /// <summary>
   /// A stand alone version of the SimpleModelUsageReportControl.
   /// </summary>
   public class SimpleModelUsageReportForm : System.Windows.Forms.Form
   {
      /// <summary>
      /// Required designer variable.
      /// </summary>
      private System.ComponentModel.Container components = null;
      private SimpleModelUsageReportControl ctlReport;

      /// <summary>
      /// Stand alone version of the SimpleModelUsageReportControl.
      /// </summary>
      public SimpleModelUsageReportForm(
         Icon Icon,
         SimpleModelUsageReportControl.ObtainComplexModelLockDelegate ObtainComplexModelLockDelegate,
         SimpleModelUsageReportControl.ReleaseComplexModelLockDelegate ReleaseComplexModelLockDelegate)
      {
         //
         // Required for Windows Form Designer support
         //
         this.InitializeComponent();
         // The parameter shadows the Form.Icon property, so this.Icon is needed to reach the
         // property.
         this.Icon = Icon;
         // Must follow InitializeComponent, which creates ctlReport; the two lock delegates are
         // handed to the control unchanged.
         this.ctlReport.Initialize(ObtainComplexModelLockDelegate, ReleaseComplexModelLockDelegate);
      }

      /// <summary>
      /// Gets the binding list of Simple Models currently being reported upon.
      /// </summary>
      public BindingList<ZALDETIA.TELDATORCore.Elements.Model.ModelOverview> SimpleModels
      {
         get
         {
            // Returns whatever the embedded control exposes; the form keeps no copy of its own.
            return this.ctlReport.SimpleModels;
         }
      }

      /// <summary>
      /// Clean up any resources being used.
      /// </summary>
      protected override void Dispose(bool disposing)
      {
         // components is never assigned here; ctlReport is disposed by the base call through the
         // Controls collection.
         if (disposing && this.components != null)
         {
            this.components.Dispose();
         }

         base.Dispose(disposing);
      }

      #region Windows Form Designer generated code

      /// <summary>
      /// Required method for Designer support - do not modify
      /// the contents of this method with the code editor.
      /// </summary>
      private void InitializeComponent()
      {
         this.ctlReport = new SimpleModelUsageReportControl();
         this.SuspendLayout();
         //
         // ctlReport
         //
         this.ctlReport.Dock = System.Windows.Forms.DockStyle.Fill;
         this.ctlReport.Location = new System.Drawing.Point(0, 0);
         this.ctlReport.Name = "ctlReport";
         this.ctlReport.Size = new System.Drawing.Size(525, 623);
         this.ctlReport.TabIndex = 0;
         //
         // SimpleModelUsageReportForm
         //
         this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
         this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
         this.ClientSize = new System.Drawing.Size(525, 623);
         this.Controls.Add(this.ctlReport);
         this.MinimumSize = new System.Drawing.Size(310, 200);
         this.Name = "SimpleModelUsageReportForm";
         this.Text = "Simple Model Usage Report";
         this.ResumeLayout(false);
      }

      #endregion
   }
}
