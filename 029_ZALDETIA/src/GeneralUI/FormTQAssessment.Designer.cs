namespace ZALDETIA.GeneralUI
{
    partial class FormTQAssessment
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
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormTQAssessment));
            this.tbxLocation = new System.Windows.Forms.TextBox();
            this.tbxFloor = new System.Windows.Forms.TextBox();
            this.tbxLineNumber = new System.Windows.Forms.TextBox();
            this.tbxItemName = new System.Windows.Forms.TextBox();
            this.tbxProductType = new System.Windows.Forms.TextBox();
            this.tbxMeasurementType = new System.Windows.Forms.TextBox();
            this.tbxWidth = new System.Windows.Forms.TextBox();
            this.tbxHeight = new System.Windows.Forms.TextBox();
            this.tbxNumberWide = new System.Windows.Forms.TextBox();
            this.tbxQuantity = new System.Windows.Forms.TextBox();
            this.tbxNotes = new System.Windows.Forms.TextBox();
            this.lbLocation = new System.Windows.Forms.Label();
            this.lbFloor = new System.Windows.Forms.Label();
            this.lbLineNumber = new System.Windows.Forms.Label();
            this.lbItemName = new System.Windows.Forms.Label();
            this.label6 = new System.Windows.Forms.Label();
            this.lbMeasurementType = new System.Windows.Forms.Label();
            this.lbWidth = new System.Windows.Forms.Label();
            this.lbHeight = new System.Windows.Forms.Label();
            this.lbNumberWides = new System.Windows.Forms.Label();
            this.lbQuantity = new System.Windows.Forms.Label();
            this.lbNote = new System.Windows.Forms.Label();
            this.tbxPreexistingConditions = new System.Windows.Forms.TextBox();
            this.lbPrexistingConditions = new System.Windows.Forms.Label();
            this.btnClose = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // tbxLocation
            // 
            resources.ApplyResources(this.tbxLocation, "tbxLocation");
            this.tbxLocation.Name = "tbxLocation";
            this.tbxLocation.ReadOnly = true;
            // 
            // tbxFloor
            // 
            resources.ApplyResources(this.tbxFloor, "tbxFloor");
            this.tbxFloor.Name = "tbxFloor";
            this.tbxFloor.ReadOnly = true;
            // 
            // tbxLineNumber
            // 
            resources.ApplyResources(this.tbxLineNumber, "tbxLineNumber");
            this.tbxLineNumber.Name = "tbxLineNumber";
            this.tbxLineNumber.ReadOnly = true;
            // 
            // tbxItemName
            // 
            resources.ApplyResources(this.tbxItemName, "tbxItemName");
            this.tbxItemName.Name = "tbxItemName";
            this.tbxItemName.ReadOnly = true;
            // 
            // tbxProductType
            // 
            resources.ApplyResources(this.tbxProductType, "tbxProductType");
            this.tbxProductType.Name = "tbxProductType";
            this.tbxProductType.ReadOnly = true;
            // 
            // tbxMeasurementType
            // 
            resources.ApplyResources(this.tbxMeasurementType, "tbxMeasurementType");
            this.tbxMeasurementType.Name = "tbxMeasurementType";
            this.tbxMeasurementType.ReadOnly = true;
            // 
            // tbxWidth
            // 
            resources.ApplyResources(this.tbxWidth, "tbxWidth");
            this.tbxWidth.Name = "tbxWidth";
            this.tbxWidth.ReadOnly = true;
            // 
            // tbxHeight
            // 
            resources.ApplyResources(this.tbxHeight, "tbxHeight");
            this.tbxHeight.Name = "tbxHeight";
            this.tbxHeight.ReadOnly = true;
            // 
            // tbxNumberWide
            // 
            resources.ApplyResources(this.tbxNumberWide, "tbxNumberWide");
            this.tbxNumberWide.Name = "tbxNumberWide";
            this.tbxNumberWide.ReadOnly = true;
            // 
            // tbxQuantity
            // 
            resources.ApplyResources(this.tbxQuantity, "tbxQuantity");
            this.tbxQuantity.Name = "tbxQuantity";
            this.tbxQuantity.ReadOnly = true;
            // 
            // tbxNotes
            // 
            resources.ApplyResources(this.tbxNotes, "tbxNotes");
            this.tbxNotes.Name = "tbxNotes";
            this.tbxNotes.ReadOnly = true;
            // 
            // lbLocation
            // 
            resources.ApplyResources(this.lbLocation, "lbLocation");
            this.lbLocation.Name = "lbLocation";
            // 
            // lbFloor
            // 
            resources.ApplyResources(this.lbFloor, "lbFloor");
            this.lbFloor.Name = "lbFloor";
            // 
            // lbLineNumber
            // 
            resources.ApplyResources(this.lbLineNumber, "lbLineNumber");
            this.lbLineNumber.Name = "lbLineNumber";
            // 
            // lbItemName
            // 
            resources.ApplyResources(this.lbItemName, "lbItemName");
            this.lbItemName.Name = "lbItemName";
            // 
            // label6
            // 
            resources.ApplyResources(this.label6, "label6");
            this.label6.Name = "label6";
            // 
            // lbMeasurementType
            // 
            resources.ApplyResources(this.lbMeasurementType, "lbMeasurementType");
            this.lbMeasurementType.Name = "lbMeasurementType";
            // 
            // lbWidth
            // 
            resources.ApplyResources(this.lbWidth, "lbWidth");
            this.lbWidth.Name = "lbWidth";
            // 
            // lbHeight
            // 
            resources.ApplyResources(this.lbHeight, "lbHeight");
            this.lbHeight.Name = "lbHeight";
            // 
            // lbNumberWides
            // 
            resources.ApplyResources(this.lbNumberWides, "lbNumberWides");
            this.lbNumberWides.Name = "lbNumberWides";
            // 
            // lbQuantity
            // 
            resources.ApplyResources(this.lbQuantity, "lbQuantity");
            this.lbQuantity.Name = "lbQuantity";
            // 
            // lbNote
            // 
            resources.ApplyResources(this.lbNote, "lbNote");
            this.lbNote.Name = "lbNote";
            // 
            // tbxPreexistingConditions
            // 
            resources.ApplyResources(this.tbxPreexistingConditions, "tbxPreexistingConditions");
            this.tbxPreexistingConditions.Name = "tbxPreexistingConditions";
            this.tbxPreexistingConditions.ReadOnly = true;
            // 
            // lbPrexistingConditions
            // 
            resources.ApplyResources(this.lbPrexistingConditions, "lbPrexistingConditions");
            this.lbPrexistingConditions.Name = "lbPrexistingConditions";
            // 
            // btnClose
            // 
            this.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            resources.ApplyResources(this.btnClose, "btnClose");
            this.btnClose.Name = "btnClose";
            this.btnClose.UseVisualStyleBackColor = true;
            this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
            // 
            // FormTQAssessment
            // 
            this.AcceptButton = this.btnClose;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnClose;
            this.Controls.Add(this.btnClose);
            this.Controls.Add(this.lbPrexistingConditions);
            this.Controls.Add(this.tbxPreexistingConditions);
            this.Controls.Add(this.lbNote);
            this.Controls.Add(this.lbQuantity);
            this.Controls.Add(this.lbNumberWides);
            this.Controls.Add(this.lbHeight);
            this.Controls.Add(this.lbWidth);
            this.Controls.Add(this.lbMeasurementType);
            this.Controls.Add(this.label6);
            this.Controls.Add(this.lbItemName);
            this.Controls.Add(this.lbLineNumber);
            this.Controls.Add(this.lbFloor);
            this.Controls.Add(this.lbLocation);
            this.Controls.Add(this.tbxNotes);
            this.Controls.Add(this.tbxQuantity);
            this.Controls.Add(this.tbxNumberWide);
            this.Controls.Add(this.tbxHeight);
            this.Controls.Add(this.tbxWidth);
            this.Controls.Add(this.tbxMeasurementType);
            this.Controls.Add(this.tbxProductType);
            this.Controls.Add(this.tbxItemName);
            this.Controls.Add(this.tbxLineNumber);
            this.Controls.Add(this.tbxFloor);
            this.Controls.Add(this.tbxLocation);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormTQAssessment";
            this.ShowInTaskbar = false;
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.TextBox tbxLocation;
        private System.Windows.Forms.TextBox tbxFloor;
        private System.Windows.Forms.TextBox tbxLineNumber;
        private System.Windows.Forms.TextBox tbxItemName;
        private System.Windows.Forms.TextBox tbxProductType;
        private System.Windows.Forms.TextBox tbxMeasurementType;
        private System.Windows.Forms.TextBox tbxWidth;
        private System.Windows.Forms.TextBox tbxHeight;
        private System.Windows.Forms.TextBox tbxNumberWide;
        private System.Windows.Forms.TextBox tbxQuantity;
        private System.Windows.Forms.TextBox tbxNotes;
        private System.Windows.Forms.Label lbLocation;
        private System.Windows.Forms.Label lbFloor;
        private System.Windows.Forms.Label lbLineNumber;
        private System.Windows.Forms.Label lbItemName;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.Label lbMeasurementType;
        private System.Windows.Forms.Label lbWidth;
        private System.Windows.Forms.Label lbHeight;
        private System.Windows.Forms.Label lbNumberWides;
        private System.Windows.Forms.Label lbQuantity;
        private System.Windows.Forms.Label lbNote;
        private System.Windows.Forms.TextBox tbxPreexistingConditions;
        private System.Windows.Forms.Label lbPrexistingConditions;
        private System.Windows.Forms.Button btnClose;

    }
}
