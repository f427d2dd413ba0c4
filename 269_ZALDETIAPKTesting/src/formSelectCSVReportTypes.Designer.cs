using System.Collections.Generic;
using System.Linq;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.PKTesting
{
    public class formSelectCSVReportTypes : System.Windows.Forms.Form
    {
        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.Button btnCancel;
        private CheckListWithCheckAll cblReportTypes;

        public formSelectCSVReportTypes(System.Drawing.Icon icon, PkTestingClass testClass)
        {
            InitializeComponent();
            Icon = icon;
            PopulateReportTypes(testClass);
        }

        private void PopulateReportTypes(PkTestingClass testClass)
        {
            if (testClass.RunPricingTest)
            {
                cblReportTypes.AddItem("Pricing", false);
                cblReportTypes.AddItem("Price Mods", true);
            }
            if (testClass.RunDrawingTest)
            {
                cblReportTypes.AddItem("Drawing", true);
            }
            if (testClass.RunBOMTest)
            {
                cblReportTypes.AddItem("BOM", true);
            }
            if (testClass.ConformanceRules.Count > 0)
            {
                cblReportTypes.AddItem("Conformance", true);
            }
            cblReportTypes.AddItem("PK Attributes", true);
            cblReportTypes.AddItem("Fatal Errors", true);
        }

        public List<string> getTypesSelected()
        {
            return cblReportTypes.CheckedListBox.CheckedItems.OfType<string>().ToList();
        }

        private void btnOK_Click(object sender, System.EventArgs e)
        {
            if (cblReportTypes.CheckedListBox.CheckedItems.Count == 0)
            {
                System.Windows.Forms.MessageBox.Show("Select at least one report type to export.", "Select Report Types");
                DialogResult = System.Windows.Forms.DialogResult.None;
            }
        }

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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(formSelectCSVReportTypes));
            this.btnOK = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.cblReportTypes = new CheckListWithCheckAll();
            this.SuspendLayout();
            // 
            // btnOK
            // 
            this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            resources.ApplyResources(this.btnOK, "btnOK");
            this.btnOK.Name = "btnOK";
            this.btnOK.UseVisualStyleBackColor = true;
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // cblReportTypes
            // 
            resources.ApplyResources(this.cblReportTypes, "cblReportTypes");
            this.cblReportTypes.Name = "cblReportTypes";
            // 
            // formSelectCSVReportTypes
            // 
            this.AcceptButton = this.btnOK;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.cblReportTypes);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "formSelectCSVReportTypes";
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
            this.ResumeLayout(false);
        }
    }
}
