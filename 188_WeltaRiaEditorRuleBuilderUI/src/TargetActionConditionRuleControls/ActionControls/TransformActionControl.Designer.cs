using System;
using System.Windows.Forms;
using WeltaRiaEditor.PKScriptGenerator;
using System.ComponentModel;
using WeltaRia;

namespace WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.ActionControls
{
    partial class TransformActionControl
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private IContainer components = null;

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

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.panel1 = new System.Windows.Forms.Panel();
            this.radChangeShape = new System.Windows.Forms.RadioButton();
            this.radChangeProductType = new System.Windows.Forms.RadioButton();
            this.pnlProductType = new System.Windows.Forms.Panel();
            this.cbxProductType = new System.Windows.Forms.ComboBox();
            this.label1 = new System.Windows.Forms.Label();
            this.pnlShape = new System.Windows.Forms.Panel();
            this.cbxShape = new System.Windows.Forms.ComboBox();
            this.label2 = new System.Windows.Forms.Label();
            this.panel1.SuspendLayout();
            this.pnlProductType.SuspendLayout();
            this.pnlShape.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.radChangeShape);
            this.panel1.Controls.Add(this.radChangeProductType);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Top;
            this.panel1.Location = new System.Drawing.Point(0, 0);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(459, 20);
            this.panel1.TabIndex = 0;
            // 
            // radChangeShape
            // 
            this.radChangeShape.AutoSize = true;
            this.radChangeShape.Dock = System.Windows.Forms.DockStyle.Left;
            this.radChangeShape.Location = new System.Drawing.Point(129, 0);
            this.radChangeShape.Name = "radChangeShape";
            this.radChangeShape.Size = new System.Drawing.Size(96, 20);
            this.radChangeShape.TabIndex = 1;
            this.radChangeShape.TabStop = true;
            this.radChangeShape.Text = "Change Shape";
            this.radChangeShape.UseVisualStyleBackColor = true;
            this.radChangeShape.CheckedChanged += new System.EventHandler(this.radChangeShape_CheckedChanged);
            // 
            // radChangeProductType
            // 
            this.radChangeProductType.AutoSize = true;
            this.radChangeProductType.Dock = System.Windows.Forms.DockStyle.Left;
            this.radChangeProductType.Location = new System.Drawing.Point(0, 0);
            this.radChangeProductType.Name = "radChangeProductType";
            this.radChangeProductType.Size = new System.Drawing.Size(129, 20);
            this.radChangeProductType.TabIndex = 0;
            this.radChangeProductType.TabStop = true;
            this.radChangeProductType.Text = "Change Product Type";
            this.radChangeProductType.UseVisualStyleBackColor = true;
            this.radChangeProductType.CheckedChanged += new System.EventHandler(this.radChangeProductType_CheckedChanged);
            // 
            // pnlProductType
            // 
            this.pnlProductType.AutoSize = true;
            this.pnlProductType.Controls.Add(this.cbxProductType);
            this.pnlProductType.Controls.Add(this.label1);
            this.pnlProductType.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlProductType.Location = new System.Drawing.Point(0, 20);
            this.pnlProductType.Name = "pnlProductType";
            this.pnlProductType.Padding = new System.Windows.Forms.Padding(0, 2, 0, 2);
            this.pnlProductType.Size = new System.Drawing.Size(459, 25);
            this.pnlProductType.TabIndex = 1;
            this.pnlProductType.Visible = false;
            // 
            // cbxProductType
            // 
            this.cbxProductType.Dock = System.Windows.Forms.DockStyle.Top;
            this.cbxProductType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxProductType.FormattingEnabled = true;
            this.cbxProductType.Location = new System.Drawing.Point(84, 2);
            this.cbxProductType.Name = "cbxProductType";
            this.cbxProductType.Size = new System.Drawing.Size(375, 21);
            this.cbxProductType.TabIndex = 0;
            this.cbxProductType.SelectedIndexChanged += new System.EventHandler(this.cbxProductType_SelectedIndexChanged);
            // 
            // label1
            // 
            this.label1.Dock = System.Windows.Forms.DockStyle.Left;
            this.label1.Location = new System.Drawing.Point(0, 2);
            this.label1.Name = "label1";
            this.label1.Padding = new System.Windows.Forms.Padding(0, 4, 0, 0);
            this.label1.Size = new System.Drawing.Size(84, 21);
            this.label1.TabIndex = 0;
            this.label1.Text = "Product Type:";
            // 
            // pnlShape
            // 
            this.pnlShape.AutoSize = true;
            this.pnlShape.Controls.Add(this.cbxShape);
            this.pnlShape.Controls.Add(this.label2);
            this.pnlShape.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlShape.Location = new System.Drawing.Point(0, 45);
            this.pnlShape.Name = "pnlShape";
            this.pnlShape.Padding = new System.Windows.Forms.Padding(0, 2, 0, 2);
            this.pnlShape.Size = new System.Drawing.Size(459, 25);
            this.pnlShape.TabIndex = 2;
            this.pnlShape.Visible = false;
            // 
            // cbxShape
            // 
            this.cbxShape.Dock = System.Windows.Forms.DockStyle.Top;
            this.cbxShape.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxShape.FormattingEnabled = true;
            this.cbxShape.Location = new System.Drawing.Point(84, 2);
            this.cbxShape.Name = "cbxShape";
            this.cbxShape.Size = new System.Drawing.Size(375, 21);
            this.cbxShape.TabIndex = 0;
            this.cbxShape.SelectedIndexChanged += new System.EventHandler(this.cbxShape_SelectedIndexChanged);
            // 
            // label2
            // 
            this.label2.Dock = System.Windows.Forms.DockStyle.Left;
            this.label2.Location = new System.Drawing.Point(0, 2);
            this.label2.Name = "label2";
            this.label2.Padding = new System.Windows.Forms.Padding(0, 4, 0, 0);
            this.label2.Size = new System.Drawing.Size(84, 21);
            this.label2.TabIndex = 0;
            this.label2.Text = "Shape:";
            // 
            // TransformActionControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.Controls.Add(this.pnlShape);
            this.Controls.Add(this.pnlProductType);
            this.Controls.Add(this.panel1);
            this.Name = "TransformActionControl";
            this.Size = new System.Drawing.Size(459, 84);
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.pnlProductType.ResumeLayout(false);
            this.pnlShape.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private Panel panel1;
        private RadioButton radChangeShape;
        private RadioButton radChangeProductType;
        private Panel pnlProductType;
        private Label label1;
        private ComboBox cbxProductType;
        private Panel pnlShape;
        private ComboBox cbxShape;
        private Label label2;
    }
}
