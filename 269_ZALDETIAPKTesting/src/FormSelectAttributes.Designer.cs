namespace ZALDETIA.PKTesting
{
   partial class FormSelectAttributes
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
         System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormSelectAttributes));
         this.btnCancel = new System.Windows.Forms.Button();
         this.btnAccept = new System.Windows.Forms.Button();
         this.propControl1 = new DorroTo.PropControl.PropControl();
         this.SuspendLayout();
         // 
         // btnCancel
         // 
         resources.ApplyResources(this.btnCancel, "btnCancel");
         this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
         this.btnCancel.Name = "btnCancel";
         this.btnCancel.UseVisualStyleBackColor = true;
         // 
         // btnAccept
         // 
         resources.ApplyResources(this.btnAccept, "btnAccept");
         this.btnAccept.Name = "btnAccept";
         this.btnAccept.UseVisualStyleBackColor = true;
         this.btnAccept.Click += new System.EventHandler(this.btnAccept_Click);
         // 
         // propControl1
         // 
         resources.ApplyResources(this.propControl1, "propControl1");
         this.propControl1.AutoAdvanceToAnyProperty = false;
         this.propControl1.BackColor = System.Drawing.SystemColors.ControlLightLight;
         this.propControl1.EnableAutoAdvance = false;
         this.propControl1.GoToNextControlOnEnter = false;
         this.propControl1.HelpDisabled = false;
         this.propControl1.HideSelection = true;
         this.propControl1.Name = "propControl1";
         this.propControl1.SelectedID = new System.Guid("00000000-0000-0000-0000-000000000000");
         // 
         // FormSelectAttributes
         // 
         resources.ApplyResources(this, "$this");
         this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
         this.Controls.Add(this.propControl1);
         this.Controls.Add(this.btnAccept);
         this.Controls.Add(this.btnCancel);
         this.Name = "FormSelectAttributes";
         this.Load += new System.EventHandler(this.FormSelectAttributes_Load);
         this.ResumeLayout(false);
      }

      private System.Windows.Forms.Button btnCancel;
      private System.Windows.Forms.Button btnAccept;
      private DorroTo.PropControl.PropControl propControl1;
   }
}
