namespace WeltaRia
{
	partial class FormLISelect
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormLISelect));
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            this.panelButtons = new System.Windows.Forms.Panel();
            this.pnlTemplateOptions = new System.Windows.Forms.Panel();
            this.btnTemplateOptions = new System.Windows.Forms.Button();
            this.pnlAddBlankReturnLine = new System.Windows.Forms.Panel();
            this.btnAddBlankReturnLine = new System.Windows.Forms.Button();
            this.tableLayoutPanelButtons = new System.Windows.Forms.TableLayoutPanel();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnAccept = new System.Windows.Forms.Button();
            this.btnAdd = new System.Windows.Forms.Button();
            this.btnRemove = new System.Windows.Forms.Button();
            this.btnEdit = new System.Windows.Forms.Button();
            this.btnOrder = new System.Windows.Forms.Button();
            this.panelQuoteName = new System.Windows.Forms.Panel();
            this.labelIDNumber = new System.Windows.Forms.Label();
            this.panelQuoteInfo = new System.Windows.Forms.Panel();
            this.groupBoxQuote = new System.Windows.Forms.GroupBox();
            this.tcQuoteData = new System.Windows.Forms.TabControl();
            this.panelLIButtons = new System.Windows.Forms.Panel();
            this.tableLayoutPanelLIButtons = new System.Windows.Forms.TableLayoutPanel();
            this.btnSelectAll = new System.Windows.Forms.Button();
            this.btnSelectNone = new System.Windows.Forms.Button();
            this.panelLI = new System.Windows.Forms.Panel();
            this.groupBoxLI = new System.Windows.Forms.GroupBox();
            this.dataGridViewLI = new System.Windows.Forms.DataGridView();
            this.panelButtons.SuspendLayout();
            this.pnlTemplateOptions.SuspendLayout();
            this.pnlAddBlankReturnLine.SuspendLayout();
            this.tableLayoutPanelButtons.SuspendLayout();
            this.panelQuoteName.SuspendLayout();
            this.panelQuoteInfo.SuspendLayout();
            this.groupBoxQuote.SuspendLayout();
            this.panelLIButtons.SuspendLayout();
            this.tableLayoutPanelLIButtons.SuspendLayout();
            this.panelLI.SuspendLayout();
            this.groupBoxLI.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridViewLI)).BeginInit();
            this.SuspendLayout();
            // 
            // panelButtons
            // 
            resources.ApplyResources(this.panelButtons, "panelButtons");
            this.panelButtons.Controls.Add(this.pnlTemplateOptions);
            this.panelButtons.Controls.Add(this.pnlAddBlankReturnLine);
            this.panelButtons.Controls.Add(this.tableLayoutPanelButtons);
            this.panelButtons.Name = "panelButtons";
            // 
            // pnlTemplateOptions
            // 
            this.pnlTemplateOptions.Controls.Add(this.btnTemplateOptions);
            resources.ApplyResources(this.pnlTemplateOptions, "pnlTemplateOptions");
            this.pnlTemplateOptions.Name = "pnlTemplateOptions";
            // 
            // btnTemplateOptions
            // 
            resources.ApplyResources(this.btnTemplateOptions, "btnTemplateOptions");
            this.btnTemplateOptions.Name = "btnTemplateOptions";
            this.btnTemplateOptions.UseVisualStyleBackColor = true;
            this.btnTemplateOptions.Click += new System.EventHandler(this.btnTemplateOptions_Click);
            // 
            // pnlAddBlankReturnLine
            // 
            this.pnlAddBlankReturnLine.Controls.Add(this.btnAddBlankReturnLine);
            resources.ApplyResources(this.pnlAddBlankReturnLine, "pnlAddBlankReturnLine");
            this.pnlAddBlankReturnLine.Name = "pnlAddBlankReturnLine";
            // 
            // btnAddBlankReturnLine
            // 
            resources.ApplyResources(this.btnAddBlankReturnLine, "btnAddBlankReturnLine");
            this.btnAddBlankReturnLine.Name = "btnAddBlankReturnLine";
            this.btnAddBlankReturnLine.UseVisualStyleBackColor = true;
            this.btnAddBlankReturnLine.Click += new System.EventHandler(this.btnAddBlankReturnLine_Click);
            // 
            // tableLayoutPanelButtons
            // 
            resources.ApplyResources(this.tableLayoutPanelButtons, "tableLayoutPanelButtons");
            this.tableLayoutPanelButtons.Controls.Add(this.btnCancel, 6, 0);
            this.tableLayoutPanelButtons.Controls.Add(this.btnAccept, 5, 0);
            this.tableLayoutPanelButtons.Controls.Add(this.btnAdd, 4, 0);
            this.tableLayoutPanelButtons.Controls.Add(this.btnRemove, 3, 0);
            this.tableLayoutPanelButtons.Controls.Add(this.btnEdit, 2, 0);
            this.tableLayoutPanelButtons.Controls.Add(this.btnOrder, 1, 0);
            this.tableLayoutPanelButtons.Name = "tableLayoutPanelButtons";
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
            // btnAdd
            // 
            resources.ApplyResources(this.btnAdd, "btnAdd");
            this.btnAdd.Name = "btnAdd";
            this.btnAdd.UseVisualStyleBackColor = true;
            this.btnAdd.Click += new System.EventHandler(this.btnAdd_Click);
            // 
            // btnRemove
            // 
            resources.ApplyResources(this.btnRemove, "btnRemove");
            this.btnRemove.Name = "btnRemove";
            this.btnRemove.UseVisualStyleBackColor = true;
            this.btnRemove.Click += new System.EventHandler(this.btnRemove_Click);
            // 
            // btnEdit
            // 
            resources.ApplyResources(this.btnEdit, "btnEdit");
            this.btnEdit.Name = "btnEdit";
            this.btnEdit.UseVisualStyleBackColor = true;
            this.btnEdit.Click += new System.EventHandler(this.btnEdit_Click);
            // 
            // btnOrder
            // 
            resources.ApplyResources(this.btnOrder, "btnOrder");
            this.btnOrder.Name = "btnOrder";
            this.btnOrder.UseVisualStyleBackColor = true;
            this.btnOrder.Click += new System.EventHandler(this.btnOrder_Click);
            // 
            // panelQuoteName
            // 
            this.panelQuoteName.Controls.Add(this.labelIDNumber);
            resources.ApplyResources(this.panelQuoteName, "panelQuoteName");
            this.panelQuoteName.Name = "panelQuoteName";
            // 
            // labelIDNumber
            // 
            resources.ApplyResources(this.labelIDNumber, "labelIDNumber");
            this.labelIDNumber.Name = "labelIDNumber";
            // 
            // panelQuoteInfo
            // 
            resources.ApplyResources(this.panelQuoteInfo, "panelQuoteInfo");
            this.panelQuoteInfo.Controls.Add(this.groupBoxQuote);
            this.panelQuoteInfo.Name = "panelQuoteInfo";
            // 
            // groupBoxQuote
            // 
            resources.ApplyResources(this.groupBoxQuote, "groupBoxQuote");
            this.groupBoxQuote.Controls.Add(this.tcQuoteData);
            this.groupBoxQuote.Controls.Add(this.panelQuoteName);
            this.groupBoxQuote.Name = "groupBoxQuote";
            this.groupBoxQuote.TabStop = false;
            // 
            // tcQuoteData
            // 
            resources.ApplyResources(this.tcQuoteData, "tcQuoteData");
            this.tcQuoteData.Name = "tcQuoteData";
            this.tcQuoteData.SelectedIndex = 0;
            // 
            // panelLIButtons
            // 
            this.panelLIButtons.Controls.Add(this.tableLayoutPanelLIButtons);
            resources.ApplyResources(this.panelLIButtons, "panelLIButtons");
            this.panelLIButtons.Name = "panelLIButtons";
            // 
            // tableLayoutPanelLIButtons
            // 
            resources.ApplyResources(this.tableLayoutPanelLIButtons, "tableLayoutPanelLIButtons");
            this.tableLayoutPanelLIButtons.Controls.Add(this.btnSelectAll, 3, 0);
            this.tableLayoutPanelLIButtons.Controls.Add(this.btnSelectNone, 2, 0);
            this.tableLayoutPanelLIButtons.Name = "tableLayoutPanelLIButtons";
            // 
            // btnSelectAll
            // 
            resources.ApplyResources(this.btnSelectAll, "btnSelectAll");
            this.btnSelectAll.Name = "btnSelectAll";
            this.btnSelectAll.Click += new System.EventHandler(this.btnSelectAll_Click);
            // 
            // btnSelectNone
            // 
            resources.ApplyResources(this.btnSelectNone, "btnSelectNone");
            this.btnSelectNone.Name = "btnSelectNone";
            this.btnSelectNone.Click += new System.EventHandler(this.btnSelectNone_Click);
            // 
            // panelLI
            // 
            resources.ApplyResources(this.panelLI, "panelLI");
            this.panelLI.Controls.Add(this.groupBoxLI);
            this.panelLI.Name = "panelLI";
            // 
            // groupBoxLI
            // 
            this.groupBoxLI.Controls.Add(this.dataGridViewLI);
            this.groupBoxLI.Controls.Add(this.panelLIButtons);
            resources.ApplyResources(this.groupBoxLI, "groupBoxLI");
            this.groupBoxLI.Name = "groupBoxLI";
            this.groupBoxLI.TabStop = false;
            // 
            // dataGridViewLI
            // 
            this.dataGridViewLI.AllowUserToAddRows = false;
            this.dataGridViewLI.AllowUserToDeleteRows = false;
            dataGridViewCellStyle1.BackColor = System.Drawing.Color.PaleGreen;
            this.dataGridViewLI.AlternatingRowsDefaultCellStyle = dataGridViewCellStyle1;
            this.dataGridViewLI.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            resources.ApplyResources(this.dataGridViewLI, "dataGridViewLI");
            this.dataGridViewLI.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter;
            this.dataGridViewLI.Name = "dataGridViewLI";
            this.dataGridViewLI.RowHeadersVisible = false;
            this.dataGridViewLI.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect;
            this.dataGridViewLI.ShowRowErrors = false;
            this.dataGridViewLI.CellBeginEdit += new System.Windows.Forms.DataGridViewCellCancelEventHandler(this.dataGridViewLI_CellBeginEdit);
            this.dataGridViewLI.CellClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dataGridViewLI_CellClick);
            this.dataGridViewLI.CellEndEdit += new System.Windows.Forms.DataGridViewCellEventHandler(this.dataGridViewLI_CellEndEdit);
            this.dataGridViewLI.CellValueChanged += new System.Windows.Forms.DataGridViewCellEventHandler(this.dataGridViewLI_CellValueChanged);
            // 
            // FormLISelect
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panelLI);
            this.Controls.Add(this.panelQuoteInfo);
            this.Controls.Add(this.panelButtons);
            this.Name = "FormLISelect";
            this.Load += new System.EventHandler(this.FormLISelect_Load);
            this.panelButtons.ResumeLayout(false);
            this.panelButtons.PerformLayout();
            this.pnlTemplateOptions.ResumeLayout(false);
            this.pnlAddBlankReturnLine.ResumeLayout(false);
            this.tableLayoutPanelButtons.ResumeLayout(false);
            this.panelQuoteName.ResumeLayout(false);
            this.panelQuoteName.PerformLayout();
            this.panelQuoteInfo.ResumeLayout(false);
            this.groupBoxQuote.ResumeLayout(false);
            this.panelLIButtons.ResumeLayout(false);
            this.panelLIButtons.PerformLayout();
            this.tableLayoutPanelLIButtons.ResumeLayout(false);
            this.panelLI.ResumeLayout(false);
            this.groupBoxLI.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dataGridViewLI)).EndInit();
            this.ResumeLayout(false);

        }

		#endregion
	}
}
