namespace WeltaRiaEditor.Parts
{
    partial class PartBrandEditForm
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

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PartBrandEditForm));
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.treeView1 = new System.Windows.Forms.TreeView();
            this.plProductFiltering = new System.Windows.Forms.Panel();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.gbxProductFiltering = new System.Windows.Forms.GroupBox();
            this.lvProductGroupFiltering = new System.Windows.Forms.ListView();
            this.cbxInheritParent = new System.Windows.Forms.CheckBox();
            this.pnlCreateButtons = new System.Windows.Forms.Panel();
            this.btnCreateNode = new System.Windows.Forms.Button();
            this.btnCreateChild = new System.Windows.Forms.Button();
            this.btnNewBrand = new System.Windows.Forms.Button();
            this.pnlBottomButtons = new System.Windows.Forms.Panel();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnAccept = new System.Windows.Forms.Button();
            this.plSelectedNode = new System.Windows.Forms.Panel();
            this.boxSelectedRecord = new System.Windows.Forms.GroupBox();
            this.label3 = new System.Windows.Forms.Label();
            this.txtImageTooltip = new System.Windows.Forms.TextBox();
            this.txtImage = new System.Windows.Forms.TextBox();
            this.label2 = new System.Windows.Forms.Label();
            this.txtQuestionName = new System.Windows.Forms.TextBox();
            this.label1 = new System.Windows.Forms.Label();
            this.txtName = new System.Windows.Forms.TextBox();
            this.lblParent = new System.Windows.Forms.Label();
            this.lblParentValue = new System.Windows.Forms.Label();
            this.lblName = new System.Windows.Forms.Label();
            this.cboToken = new System.Windows.Forms.ComboBox();
            this.chkAvail = new System.Windows.Forms.CheckBox();
            this.chkActive = new System.Windows.Forms.CheckBox();
            this.lblToken = new System.Windows.Forms.Label();
            this.lblLevelValue = new System.Windows.Forms.Label();
            this.lblLevel = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).BeginInit();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            this.plProductFiltering.SuspendLayout();
            this.groupBox1.SuspendLayout();
            this.gbxProductFiltering.SuspendLayout();
            this.pnlCreateButtons.SuspendLayout();
            this.pnlBottomButtons.SuspendLayout();
            this.plSelectedNode.SuspendLayout();
            this.boxSelectedRecord.SuspendLayout();
            this.SuspendLayout();
            // 
            // splitContainer1
            // 
            resources.ApplyResources(this.splitContainer1, "splitContainer1");
            this.splitContainer1.Name = "splitContainer1";
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.Controls.Add(this.treeView1);
            // 
            // splitContainer1.Panel2
            // 
            this.splitContainer1.Panel2.Controls.Add(this.plProductFiltering);
            this.splitContainer1.Panel2.Controls.Add(this.pnlCreateButtons);
            this.splitContainer1.Panel2.Controls.Add(this.pnlBottomButtons);
            this.splitContainer1.Panel2.Controls.Add(this.plSelectedNode);
            // 
            // treeView1
            // 
            resources.ApplyResources(this.treeView1, "treeView1");
            this.treeView1.HideSelection = false;
            this.treeView1.Name = "treeView1";
            this.treeView1.BeforeExpand += new System.Windows.Forms.TreeViewCancelEventHandler(this.treeView1_BeforeExpand);
            // 
            // plProductFiltering
            // 
            this.plProductFiltering.Controls.Add(this.groupBox1);
            resources.ApplyResources(this.plProductFiltering, "plProductFiltering");
            this.plProductFiltering.Name = "plProductFiltering";
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.gbxProductFiltering);
            this.groupBox1.Controls.Add(this.cbxInheritParent);
            resources.ApplyResources(this.groupBox1, "groupBox1");
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.TabStop = false;
            // 
            // gbxProductFiltering
            // 
            resources.ApplyResources(this.gbxProductFiltering, "gbxProductFiltering");
            this.gbxProductFiltering.Controls.Add(this.lvProductGroupFiltering);
            this.gbxProductFiltering.Name = "gbxProductFiltering";
            this.gbxProductFiltering.TabStop = false;
            // 
            // lvProductGroupFiltering
            // 
            this.lvProductGroupFiltering.CheckBoxes = true;
            resources.ApplyResources(this.lvProductGroupFiltering, "lvProductGroupFiltering");
            this.lvProductGroupFiltering.Name = "lvProductGroupFiltering";
            this.lvProductGroupFiltering.UseCompatibleStateImageBehavior = false;
            this.lvProductGroupFiltering.ItemCheck += new System.Windows.Forms.ItemCheckEventHandler(this.lvProductGroupFiltering_ItemCheck);
            // 
            // cbxInheritParent
            // 
            resources.ApplyResources(this.cbxInheritParent, "cbxInheritParent");
            this.cbxInheritParent.Name = "cbxInheritParent";
            this.cbxInheritParent.UseVisualStyleBackColor = true;
            this.cbxInheritParent.CheckedChanged += new System.EventHandler(this.cbxInheritParent_CheckedChanged);
            // 
            // pnlCreateButtons
            // 
            this.pnlCreateButtons.Controls.Add(this.btnCreateNode);
            this.pnlCreateButtons.Controls.Add(this.btnCreateChild);
            this.pnlCreateButtons.Controls.Add(this.btnNewBrand);
            resources.ApplyResources(this.pnlCreateButtons, "pnlCreateButtons");
            this.pnlCreateButtons.Name = "pnlCreateButtons";
            // 
            // btnCreateNode
            // 
            resources.ApplyResources(this.btnCreateNode, "btnCreateNode");
            this.btnCreateNode.Name = "btnCreateNode";
            this.btnCreateNode.UseVisualStyleBackColor = true;
            this.btnCreateNode.Click += new System.EventHandler(this.btnCreateNode_Click);
            // 
            // btnCreateChild
            // 
            resources.ApplyResources(this.btnCreateChild, "btnCreateChild");
            this.btnCreateChild.Name = "btnCreateChild";
            this.btnCreateChild.UseVisualStyleBackColor = true;
            // 
            // btnNewBrand
            // 
            resources.ApplyResources(this.btnNewBrand, "btnNewBrand");
            this.btnNewBrand.Name = "btnNewBrand";
            this.btnNewBrand.UseVisualStyleBackColor = true;
            // 
            // pnlBottomButtons
            // 
            this.pnlBottomButtons.Controls.Add(this.btnCancel);
            this.pnlBottomButtons.Controls.Add(this.btnAccept);
            resources.ApplyResources(this.pnlBottomButtons, "pnlBottomButtons");
            this.pnlBottomButtons.Name = "pnlBottomButtons";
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
            this.btnAccept.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnAccept.Name = "btnAccept";
            this.btnAccept.UseVisualStyleBackColor = true;
            // 
            // plSelectedNode
            // 
            this.plSelectedNode.Controls.Add(this.boxSelectedRecord);
            resources.ApplyResources(this.plSelectedNode, "plSelectedNode");
            this.plSelectedNode.Name = "plSelectedNode";
            // 
            // boxSelectedRecord
            // 
            this.boxSelectedRecord.Controls.Add(this.label3);
            this.boxSelectedRecord.Controls.Add(this.txtImageTooltip);
            this.boxSelectedRecord.Controls.Add(this.txtImage);
            this.boxSelectedRecord.Controls.Add(this.label2);
            this.boxSelectedRecord.Controls.Add(this.txtQuestionName);
            this.boxSelectedRecord.Controls.Add(this.label1);
            this.boxSelectedRecord.Controls.Add(this.txtName);
            this.boxSelectedRecord.Controls.Add(this.lblParent);
            this.boxSelectedRecord.Controls.Add(this.lblParentValue);
            this.boxSelectedRecord.Controls.Add(this.lblName);
            this.boxSelectedRecord.Controls.Add(this.cboToken);
            this.boxSelectedRecord.Controls.Add(this.chkAvail);
            this.boxSelectedRecord.Controls.Add(this.chkActive);
            this.boxSelectedRecord.Controls.Add(this.lblToken);
            this.boxSelectedRecord.Controls.Add(this.lblLevelValue);
            this.boxSelectedRecord.Controls.Add(this.lblLevel);
            resources.ApplyResources(this.boxSelectedRecord, "boxSelectedRecord");
            this.boxSelectedRecord.Name = "boxSelectedRecord";
            this.boxSelectedRecord.TabStop = false;
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // txtImageTooltip
            // 
            resources.ApplyResources(this.txtImageTooltip, "txtImageTooltip");
            this.txtImageTooltip.Name = "txtImageTooltip";
            // 
            // txtImage
            // 
            resources.ApplyResources(this.txtImage, "txtImage");
            this.txtImage.Name = "txtImage";
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // txtQuestionName
            // 
            resources.ApplyResources(this.txtQuestionName, "txtQuestionName");
            this.txtQuestionName.Name = "txtQuestionName";
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // txtName
            // 
            resources.ApplyResources(this.txtName, "txtName");
            this.txtName.Name = "txtName";
            // 
            // lblParent
            // 
            resources.ApplyResources(this.lblParent, "lblParent");
            this.lblParent.Name = "lblParent";
            // 
            // lblParentValue
            // 
            resources.ApplyResources(this.lblParentValue, "lblParentValue");
            this.lblParentValue.Name = "lblParentValue";
            // 
            // lblName
            // 
            resources.ApplyResources(this.lblName, "lblName");
            this.lblName.Name = "lblName";
            // 
            // cboToken
            // 
            resources.ApplyResources(this.cboToken, "cboToken");
            this.cboToken.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboToken.FormattingEnabled = true;
            this.cboToken.Name = "cboToken";
            // 
            // chkAvail
            // 
            resources.ApplyResources(this.chkAvail, "chkAvail");
            this.chkAvail.Name = "chkAvail";
            this.chkAvail.UseVisualStyleBackColor = true;
            // 
            // chkActive
            // 
            resources.ApplyResources(this.chkActive, "chkActive");
            this.chkActive.Name = "chkActive";
            this.chkActive.UseVisualStyleBackColor = true;
            // 
            // lblToken
            // 
            resources.ApplyResources(this.lblToken, "lblToken");
            this.lblToken.Name = "lblToken";
            // 
            // lblLevelValue
            // 
            resources.ApplyResources(this.lblLevelValue, "lblLevelValue");
            this.lblLevelValue.Name = "lblLevelValue";
            // 
            // lblLevel
            // 
            resources.ApplyResources(this.lblLevel, "lblLevel");
            this.lblLevel.Name = "lblLevel";
            // 
            // PartBrandEditForm
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.splitContainer1);
            this.Name = "PartBrandEditForm";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.PartBrandEditForm_FormClosing);
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).EndInit();
            this.splitContainer1.ResumeLayout(false);
            this.plProductFiltering.ResumeLayout(false);
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.gbxProductFiltering.ResumeLayout(false);
            this.pnlCreateButtons.ResumeLayout(false);
            this.pnlBottomButtons.ResumeLayout(false);
            this.plSelectedNode.ResumeLayout(false);
            this.boxSelectedRecord.ResumeLayout(false);
            this.boxSelectedRecord.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.SplitContainer splitContainer1;
        private System.Windows.Forms.TreeView treeView1;
        private System.Windows.Forms.Button btnAccept;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnCreateChild;
        private System.Windows.Forms.Button btnNewBrand;
        private System.Windows.Forms.GroupBox boxSelectedRecord;
        private System.Windows.Forms.Label lblParent;
        private System.Windows.Forms.Label lblParentValue;
        private System.Windows.Forms.Label lblName;
        private System.Windows.Forms.ComboBox cboToken;
        private System.Windows.Forms.CheckBox chkAvail;
        private System.Windows.Forms.CheckBox chkActive;
        private System.Windows.Forms.Label lblToken;
        private System.Windows.Forms.Label lblLevelValue;
        private System.Windows.Forms.Label lblLevel;
        private System.Windows.Forms.TextBox txtName;
        private System.Windows.Forms.Panel pnlBottomButtons;
        private System.Windows.Forms.Panel pnlCreateButtons;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Button btnCreateNode;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.TextBox txtImageTooltip;
        private System.Windows.Forms.TextBox txtImage;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.TextBox txtQuestionName;
        private System.Windows.Forms.Panel plProductFiltering;
        private System.Windows.Forms.CheckBox cbxInheritParent;
        private System.Windows.Forms.Panel plSelectedNode;
        private System.Windows.Forms.GroupBox gbxProductFiltering;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.ListView lvProductGroupFiltering;
    }
}
