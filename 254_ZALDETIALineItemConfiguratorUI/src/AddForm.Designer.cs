using System;

namespace ZALDETIA.LineItemConfigurator.UI
{
    partial class AddForm
    {
        private System.Windows.Forms.Label lblQuantity;
        private System.Windows.Forms.TextBox textQuantity;
        private System.Windows.Forms.Button butOK;
        private System.Windows.Forms.Button butCancel;
        private System.Windows.Forms.GroupBox groupBox2;
        private System.Windows.Forms.RichTextBox textDescription;
        private FlatBomControl flatBomControl1;
        private MultiLevelBomControl multiLevelBomControl1;
        private System.Windows.Forms.TextBox textManufacturerPrice;
        private System.Windows.Forms.TextBox textDealerPrice;
        private System.Windows.Forms.Label lblDealerPrice;
        private System.Windows.Forms.Label lblMfgPrice;
        private System.Windows.Forms.TextBox textLeadTime;
        private System.Windows.Forms.Label lblLeadTime;
        private System.Windows.Forms.TextBox textCost;
        private System.Windows.Forms.Label lblMfgCost;
        private System.Windows.Forms.ComboBox comboProductCode;
        private System.Windows.Forms.Label lblProdCode;
        private System.Windows.Forms.GroupBox grpBillOfMaterials;
        private System.Windows.Forms.CheckBox chkInstallable;
        private System.Windows.Forms.Label lblLaborCharge;
        private System.Windows.Forms.TextBox txtLaborCharge;
        private System.ComponentModel.Container components = null;
        #region Windows Form Designer generated code
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AddForm));
            this.lblQuantity = new System.Windows.Forms.Label();
            this.textQuantity = new System.Windows.Forms.TextBox();
            this.butOK = new System.Windows.Forms.Button();
            this.butCancel = new System.Windows.Forms.Button();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.textDescription = new System.Windows.Forms.RichTextBox();
            this.textManufacturerPrice = new System.Windows.Forms.TextBox();
            this.textDealerPrice = new System.Windows.Forms.TextBox();
            this.lblDealerPrice = new System.Windows.Forms.Label();
            this.lblMfgPrice = new System.Windows.Forms.Label();
            this.textLeadTime = new System.Windows.Forms.TextBox();
            this.lblLeadTime = new System.Windows.Forms.Label();
            this.textCost = new System.Windows.Forms.TextBox();
            this.lblMfgCost = new System.Windows.Forms.Label();
            this.comboProductCode = new System.Windows.Forms.ComboBox();
            this.lblProdCode = new System.Windows.Forms.Label();
            this.grpBillOfMaterials = new System.Windows.Forms.GroupBox();
            this.multiLevelBomControl1 = new ZALDETIA.LineItemConfigurator.UI.MultiLevelBomControl();
            this.flatBomControl1 = new ZALDETIA.LineItemConfigurator.UI.FlatBomControl();
            this.chkInstallable = new System.Windows.Forms.CheckBox();
            this.lblLaborCharge = new System.Windows.Forms.Label();
            this.txtLaborCharge = new System.Windows.Forms.TextBox();
            this.groupBox2.SuspendLayout();
            this.grpBillOfMaterials.SuspendLayout();
            this.SuspendLayout();
            // 
            // lblQuantity
            // 
            resources.ApplyResources(this.lblQuantity, "lblQuantity");
            this.lblQuantity.Name = "lblQuantity";
            // 
            // textQuantity
            // 
            resources.ApplyResources(this.textQuantity, "textQuantity");
            this.textQuantity.Name = "textQuantity";
            this.textQuantity.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.textQuantity_KeyPress);
            // 
            // butOK
            // 
            resources.ApplyResources(this.butOK, "butOK");
            this.butOK.Name = "butOK";
            this.butOK.Click += new System.EventHandler(this.butOK_Click);
            // 
            // butCancel
            // 
            this.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            resources.ApplyResources(this.butCancel, "butCancel");
            this.butCancel.Name = "butCancel";
            // 
            // groupBox2
            // 
            resources.ApplyResources(this.groupBox2, "groupBox2");
            this.groupBox2.Controls.Add(this.textDescription);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.TabStop = false;
            // 
            // textDescription
            // 
            resources.ApplyResources(this.textDescription, "textDescription");
            this.textDescription.Name = "textDescription";
            // 
            // textManufacturerPrice
            // 
            resources.ApplyResources(this.textManufacturerPrice, "textManufacturerPrice");
            this.textManufacturerPrice.Name = "textManufacturerPrice";
            this.textManufacturerPrice.TextChanged += new System.EventHandler(this.textManufacturerPrice_TextChanged);
            this.textManufacturerPrice.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.KeyPressedDouble);
            // 
            // textDealerPrice
            // 
            resources.ApplyResources(this.textDealerPrice, "textDealerPrice");
            this.textDealerPrice.Name = "textDealerPrice";
            this.textDealerPrice.TextChanged += new System.EventHandler(this.textDealerPrice_TextChanged);
            this.textDealerPrice.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.KeyPressedDouble);
            // 
            // lblDealerPrice
            // 
            resources.ApplyResources(this.lblDealerPrice, "lblDealerPrice");
            this.lblDealerPrice.Name = "lblDealerPrice";
            // 
            // lblMfgPrice
            // 
            resources.ApplyResources(this.lblMfgPrice, "lblMfgPrice");
            this.lblMfgPrice.Name = "lblMfgPrice";
            // 
            // textLeadTime
            // 
            resources.ApplyResources(this.textLeadTime, "textLeadTime");
            this.textLeadTime.Name = "textLeadTime";
            this.textLeadTime.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.textLeadTime_KeyPress);
            // 
            // lblLeadTime
            // 
            resources.ApplyResources(this.lblLeadTime, "lblLeadTime");
            this.lblLeadTime.Name = "lblLeadTime";
            // 
            // textCost
            // 
            resources.ApplyResources(this.textCost, "textCost");
            this.textCost.Name = "textCost";
            this.textCost.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.KeyPressedDouble);
            // 
            // lblMfgCost
            // 
            resources.ApplyResources(this.lblMfgCost, "lblMfgCost");
            this.lblMfgCost.Name = "lblMfgCost";
            // 
            // comboProductCode
            // 
            resources.ApplyResources(this.comboProductCode, "comboProductCode");
            this.comboProductCode.Name = "comboProductCode";
            this.comboProductCode.SelectedIndexChanged += new System.EventHandler(this.comboProductCode_SelectedIndexChanged);
            // 
            // lblProdCode
            // 
            resources.ApplyResources(this.lblProdCode, "lblProdCode");
            this.lblProdCode.Name = "lblProdCode";
            // 
            // grpBillOfMaterials
            // 
            this.grpBillOfMaterials.Controls.Add(this.multiLevelBomControl1);
            this.grpBillOfMaterials.Controls.Add(this.flatBomControl1);
            resources.ApplyResources(this.grpBillOfMaterials, "grpBillOfMaterials");
            this.grpBillOfMaterials.Name = "grpBillOfMaterials";
            this.grpBillOfMaterials.TabStop = false;
            // 
            // multiLevelBomControl1
            // 
            resources.ApplyResources(this.multiLevelBomControl1, "multiLevelBomControl1");
            this.multiLevelBomControl1.Name = "multiLevelBomControl1";
            // 
            // flatBomControl1
            // 
            resources.ApplyResources(this.flatBomControl1, "flatBomControl1");
            this.flatBomControl1.Name = "flatBomControl1";
            // 
            // chkInstallable
            // 
            resources.ApplyResources(this.chkInstallable, "chkInstallable");
            this.chkInstallable.Name = "chkInstallable";
            this.chkInstallable.UseVisualStyleBackColor = true;
            // 
            // lblLaborCharge
            // 
            resources.ApplyResources(this.lblLaborCharge, "lblLaborCharge");
            this.lblLaborCharge.Name = "lblLaborCharge";
            // 
            // txtLaborCharge
            // 
            resources.ApplyResources(this.txtLaborCharge, "txtLaborCharge");
            this.txtLaborCharge.Name = "txtLaborCharge";
            this.txtLaborCharge.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtLaborCharge_KeyPress);
            // 
            // AddForm
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.lblLaborCharge);
            this.Controls.Add(this.txtLaborCharge);
            this.Controls.Add(this.chkInstallable);
            this.Controls.Add(this.grpBillOfMaterials);
            this.Controls.Add(this.lblMfgCost);
            this.Controls.Add(this.lblDealerPrice);
            this.Controls.Add(this.groupBox2);
            this.Controls.Add(this.lblMfgPrice);
            this.Controls.Add(this.lblLeadTime);
            this.Controls.Add(this.textCost);
            this.Controls.Add(this.textLeadTime);
            this.Controls.Add(this.lblProdCode);
            this.Controls.Add(this.textDealerPrice);
            this.Controls.Add(this.textQuantity);
            this.Controls.Add(this.comboProductCode);
            this.Controls.Add(this.textManufacturerPrice);
            this.Controls.Add(this.lblQuantity);
            this.Controls.Add(this.butCancel);
            this.Controls.Add(this.butOK);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.Name = "AddForm";
            this.groupBox2.ResumeLayout(false);
            this.grpBillOfMaterials.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        #endregion
    }
}
