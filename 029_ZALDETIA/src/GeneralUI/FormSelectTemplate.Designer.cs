using System;
using System.Windows.Forms;
using System.Drawing;

namespace ZALDETIA.GeneralUI
{
    public partial class FormSelectTemplate
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        #region Component Designer generated code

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

        #endregion

        private System.Windows.Forms.ListBox listBoxTemplates;
        private System.Windows.Forms.TextBox textBoxTemplateName;
        private System.Windows.Forms.Label labelTemplateName;
        private System.Windows.Forms.Label labelTemplateDescription;
        private System.Windows.Forms.TextBox textBoxTemplateDescription;
        private System.Windows.Forms.Label labelAssociatedClient;
        private System.Windows.Forms.TextBox textBoxAssociatedClient;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnAccept;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private GroupBox groupBox1;
        private Button buttonApplyFilter;
        private TextBox textBoxDescriptionFilter;
        private Label labelTemplateDescFilter;
        private Label labelTemplateNameFilter;
        private TextBox textBoxNameFilter;
        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormSelectTemplate));
            this.listBoxTemplates = new System.Windows.Forms.ListBox();
            this.textBoxTemplateName = new System.Windows.Forms.TextBox();
            this.labelTemplateName = new System.Windows.Forms.Label();
            this.labelTemplateDescription = new System.Windows.Forms.Label();
            this.textBoxTemplateDescription = new System.Windows.Forms.TextBox();
            this.labelAssociatedClient = new System.Windows.Forms.Label();
            this.textBoxAssociatedClient = new System.Windows.Forms.TextBox();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnAccept = new System.Windows.Forms.Button();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.textBoxNameFilter = new System.Windows.Forms.TextBox();
            this.labelTemplateNameFilter = new System.Windows.Forms.Label();
            this.labelTemplateDescFilter = new System.Windows.Forms.Label();
            this.textBoxDescriptionFilter = new System.Windows.Forms.TextBox();
            this.buttonApplyFilter = new System.Windows.Forms.Button();
            this.tableLayoutPanel1.SuspendLayout();
            this.groupBox1.SuspendLayout();
            this.SuspendLayout();
            // 
            // listBoxTemplates
            // 
            resources.ApplyResources(this.listBoxTemplates, "listBoxTemplates");
            this.listBoxTemplates.FormattingEnabled = true;
            this.listBoxTemplates.Name = "listBoxTemplates";
            this.tableLayoutPanel1.SetRowSpan(this.listBoxTemplates, 5);
            this.listBoxTemplates.SelectedIndexChanged += new System.EventHandler(this.listBoxTemplates_SelectedIndexChanged);
            // 
            // textBoxTemplateName
            // 
            resources.ApplyResources(this.textBoxTemplateName, "textBoxTemplateName");
            this.tableLayoutPanel1.SetColumnSpan(this.textBoxTemplateName, 2);
            this.textBoxTemplateName.Name = "textBoxTemplateName";
            this.textBoxTemplateName.ReadOnly = true;
            // 
            // labelTemplateName
            // 
            resources.ApplyResources(this.labelTemplateName, "labelTemplateName");
            this.labelTemplateName.Name = "labelTemplateName";
            // 
            // labelTemplateDescription
            // 
            resources.ApplyResources(this.labelTemplateDescription, "labelTemplateDescription");
            this.tableLayoutPanel1.SetColumnSpan(this.labelTemplateDescription, 3);
            this.labelTemplateDescription.Name = "labelTemplateDescription";
            // 
            // textBoxTemplateDescription
            // 
            this.tableLayoutPanel1.SetColumnSpan(this.textBoxTemplateDescription, 3);
            resources.ApplyResources(this.textBoxTemplateDescription, "textBoxTemplateDescription");
            this.textBoxTemplateDescription.Name = "textBoxTemplateDescription";
            this.textBoxTemplateDescription.ReadOnly = true;
            // 
            // labelAssociatedClient
            // 
            resources.ApplyResources(this.labelAssociatedClient, "labelAssociatedClient");
            this.labelAssociatedClient.Name = "labelAssociatedClient";
            // 
            // textBoxAssociatedClient
            // 
            resources.ApplyResources(this.textBoxAssociatedClient, "textBoxAssociatedClient");
            this.tableLayoutPanel1.SetColumnSpan(this.textBoxAssociatedClient, 2);
            this.textBoxAssociatedClient.Name = "textBoxAssociatedClient";
            this.textBoxAssociatedClient.ReadOnly = true;
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnAccept
            // 
            resources.ApplyResources(this.btnAccept, "btnAccept");
            this.btnAccept.Name = "btnAccept";
            this.btnAccept.UseVisualStyleBackColor = true;
            this.btnAccept.Click += new System.EventHandler(this.btnAccept_Click);
            // 
            // tableLayoutPanel1
            // 
            resources.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
            this.tableLayoutPanel1.Controls.Add(this.listBoxTemplates, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.btnAccept, 2, 4);
            this.tableLayoutPanel1.Controls.Add(this.labelTemplateName, 1, 0);
            this.tableLayoutPanel1.Controls.Add(this.btnCancel, 3, 4);
            this.tableLayoutPanel1.Controls.Add(this.textBoxTemplateName, 2, 0);
            this.tableLayoutPanel1.Controls.Add(this.textBoxAssociatedClient, 2, 3);
            this.tableLayoutPanel1.Controls.Add(this.labelAssociatedClient, 1, 3);
            this.tableLayoutPanel1.Controls.Add(this.labelTemplateDescription, 1, 1);
            this.tableLayoutPanel1.Controls.Add(this.textBoxTemplateDescription, 1, 2);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.buttonApplyFilter);
            this.groupBox1.Controls.Add(this.textBoxDescriptionFilter);
            this.groupBox1.Controls.Add(this.labelTemplateDescFilter);
            this.groupBox1.Controls.Add(this.labelTemplateNameFilter);
            this.groupBox1.Controls.Add(this.textBoxNameFilter);
            resources.ApplyResources(this.groupBox1, "groupBox1");
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.TabStop = false;
            // 
            // textBoxNameFilter
            // 
            resources.ApplyResources(this.textBoxNameFilter, "textBoxNameFilter");
            this.textBoxNameFilter.Name = "textBoxNameFilter";
            // 
            // labelTemplateNameFilter
            // 
            resources.ApplyResources(this.labelTemplateNameFilter, "labelTemplateNameFilter");
            this.labelTemplateNameFilter.Name = "labelTemplateNameFilter";
            // 
            // labelTemplateDescFilter
            // 
            resources.ApplyResources(this.labelTemplateDescFilter, "labelTemplateDescFilter");
            this.labelTemplateDescFilter.Name = "labelTemplateDescFilter";
            // 
            // textBoxDescriptionFilter
            // 
            resources.ApplyResources(this.textBoxDescriptionFilter, "textBoxDescriptionFilter");
            this.textBoxDescriptionFilter.Name = "textBoxDescriptionFilter";
            // 
            // buttonApplyFilter
            // 
            resources.ApplyResources(this.buttonApplyFilter, "buttonApplyFilter");
            this.buttonApplyFilter.Name = "buttonApplyFilter";
            this.buttonApplyFilter.UseVisualStyleBackColor = true;
            this.buttonApplyFilter.Click += new System.EventHandler(this.buttonApplyFilter_Click);
            // 
            // FormSelectTemplate
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Controls.Add(this.groupBox1);
            this.Name = "FormSelectTemplate";
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion
    }
}
