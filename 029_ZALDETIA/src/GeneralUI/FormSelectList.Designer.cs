namespace ZALDETIA.GeneralUI
{
    partial class FormSelectList
    {
        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormSelectList));
            this.pnlTableButtons = new System.Windows.Forms.TableLayoutPanel();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnAccept = new System.Windows.Forms.Button();
            this.lbxData = new System.Windows.Forms.ListBox();
            this.pnlTableButtons.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlTableButtons
            // 
            resources.ApplyResources(this.pnlTableButtons, "pnlTableButtons");
            this.pnlTableButtons.Controls.Add(this.btnCancel, 0, 0);
            this.pnlTableButtons.Controls.Add(this.btnAccept, 1, 0);
            this.pnlTableButtons.Name = "pnlTableButtons";
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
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
            // lbxData
            // 
            resources.ApplyResources(this.lbxData, "lbxData");
            this.lbxData.FormattingEnabled = true;
            this.lbxData.Name = "lbxData";
            this.lbxData.DoubleClick += new System.EventHandler(this.lbxData_DoubleClick);
            // 
            // FormSelectList
            // 
            this.AcceptButton = this.btnAccept;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.lbxData);
            this.Controls.Add(this.pnlTableButtons);
            this.Name = "FormSelectList";
            this.pnlTableButtons.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnAccept;
        private System.Windows.Forms.ListBox lbxData;
        private System.Windows.Forms.TableLayoutPanel pnlTableButtons;

    }
}
