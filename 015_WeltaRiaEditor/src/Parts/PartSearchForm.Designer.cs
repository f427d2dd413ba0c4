using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace WeltaRiaEditor.Parts
{
    public partial class PartSearchForm : Form
    {
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(WeltaRiaEditor.Parts.PartSearchForm));
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.txtPartNumber = new System.Windows.Forms.TextBox();
            this.btnSearch = new System.Windows.Forms.Button();
            this.txtEndMfg = new System.Windows.Forms.TextBox();
            this.txtObsolete = new System.Windows.Forms.TextBox();
            this.txtAvail = new System.Windows.Forms.TextBox();
            this.txtStyle = new System.Windows.Forms.TextBox();
            this.txtProduct = new System.Windows.Forms.TextBox();
            this.txtCatalog = new System.Windows.Forms.TextBox();
            this.txtBrand = new System.Windows.Forms.TextBox();
            this.txtDesc = new System.Windows.Forms.TextBox();
            this.btnAdd = new System.Windows.Forms.Button();
            this.btnEdit = new System.Windows.Forms.Button();
            this.btnClose = new System.Windows.Forms.Button();
            this.listViewResults = new System.Windows.Forms.ListView();
            this.columnHeaderID = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderPartNumber = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderDescription = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderBrand = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderCatalog = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderProduct = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderStyleShape = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderAvailableDate = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderEndMfgDt = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderObsDate = new System.Windows.Forms.ColumnHeader();
            System.Windows.Forms.Label lblPartNumber = new System.Windows.Forms.Label();
            System.Windows.Forms.Label lblInstruct = new System.Windows.Forms.Label();
            System.Windows.Forms.Label lblObsoleteDt = new System.Windows.Forms.Label();
            System.Windows.Forms.Label lblEndMfgDt = new System.Windows.Forms.Label();
            System.Windows.Forms.Label lblAvailDate = new System.Windows.Forms.Label();
            System.Windows.Forms.Label lblStyle = new System.Windows.Forms.Label();
            System.Windows.Forms.Label lblProduct = new System.Windows.Forms.Label();
            System.Windows.Forms.Label lblCatalog = new System.Windows.Forms.Label();
            System.Windows.Forms.Label lblBrand = new System.Windows.Forms.Label();
            System.Windows.Forms.Label lblDescription = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).BeginInit();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            this.SuspendLayout();
            // 
            // lblPartNumber
            // 
            resources.ApplyResources(lblPartNumber, "lblPartNumber");
            lblPartNumber.Name = "lblPartNumber";
            // 
            // lblInstruct
            // 
            resources.ApplyResources(lblInstruct, "lblInstruct");
            lblInstruct.Name = "lblInstruct";
            // 
            // lblObsoleteDt
            // 
            resources.ApplyResources(lblObsoleteDt, "lblObsoleteDt");
            lblObsoleteDt.Name = "lblObsoleteDt";
            // 
            // lblEndMfgDt
            // 
            resources.ApplyResources(lblEndMfgDt, "lblEndMfgDt");
            lblEndMfgDt.Name = "lblEndMfgDt";
            // 
            // lblAvailDate
            // 
            resources.ApplyResources(lblAvailDate, "lblAvailDate");
            lblAvailDate.Name = "lblAvailDate";
            // 
            // lblStyle
            // 
            resources.ApplyResources(lblStyle, "lblStyle");
            lblStyle.Name = "lblStyle";
            // 
            // lblProduct
            // 
            resources.ApplyResources(lblProduct, "lblProduct");
            lblProduct.Name = "lblProduct";
            // 
            // lblCatalog
            // 
            resources.ApplyResources(lblCatalog, "lblCatalog");
            lblCatalog.Name = "lblCatalog";
            // 
            // lblBrand
            // 
            resources.ApplyResources(lblBrand, "lblBrand");
            lblBrand.Name = "lblBrand";
            // 
            // lblDescription
            // 
            resources.ApplyResources(lblDescription, "lblDescription");
            lblDescription.Name = "lblDescription";
            // 
            // splitContainer1
            // 
            resources.ApplyResources(this.splitContainer1, "splitContainer1");
            this.splitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1;
            this.splitContainer1.Name = "splitContainer1";
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.Controls.Add(this.txtPartNumber);
            this.splitContainer1.Panel1.Controls.Add(lblPartNumber);
            this.splitContainer1.Panel1.Controls.Add(this.btnSearch);
            this.splitContainer1.Panel1.Controls.Add(lblInstruct);
            this.splitContainer1.Panel1.Controls.Add(this.txtEndMfg);
            this.splitContainer1.Panel1.Controls.Add(this.txtObsolete);
            this.splitContainer1.Panel1.Controls.Add(this.txtAvail);
            this.splitContainer1.Panel1.Controls.Add(this.txtStyle);
            this.splitContainer1.Panel1.Controls.Add(this.txtProduct);
            this.splitContainer1.Panel1.Controls.Add(this.txtCatalog);
            this.splitContainer1.Panel1.Controls.Add(this.txtBrand);
            this.splitContainer1.Panel1.Controls.Add(lblObsoleteDt);
            this.splitContainer1.Panel1.Controls.Add(lblEndMfgDt);
            this.splitContainer1.Panel1.Controls.Add(lblAvailDate);
            this.splitContainer1.Panel1.Controls.Add(lblStyle);
            this.splitContainer1.Panel1.Controls.Add(lblProduct);
            this.splitContainer1.Panel1.Controls.Add(lblCatalog);
            this.splitContainer1.Panel1.Controls.Add(lblBrand);
            this.splitContainer1.Panel1.Controls.Add(this.txtDesc);
            this.splitContainer1.Panel1.Controls.Add(lblDescription);
            // 
            // splitContainer1.Panel2
            // 
            this.splitContainer1.Panel2.Controls.Add(this.btnAdd);
            this.splitContainer1.Panel2.Controls.Add(this.btnEdit);
            this.splitContainer1.Panel2.Controls.Add(this.btnClose);
            this.splitContainer1.Panel2.Controls.Add(this.listViewResults);
            // 
            // txtPartNumber
            // 
            resources.ApplyResources(this.txtPartNumber, "txtPartNumber");
            this.txtPartNumber.Name = "txtPartNumber";
            // 
            // btnSearch
            // 
            resources.ApplyResources(this.btnSearch, "btnSearch");
            this.btnSearch.Name = "btnSearch";
            this.btnSearch.UseVisualStyleBackColor = true;
            this.btnSearch.Click += new System.EventHandler(this.btnSearch_Click);
            // 
            // txtEndMfg
            // 
            resources.ApplyResources(this.txtEndMfg, "txtEndMfg");
            this.txtEndMfg.Name = "txtEndMfg";
            // 
            // txtObsolete
            // 
            resources.ApplyResources(this.txtObsolete, "txtObsolete");
            this.txtObsolete.Name = "txtObsolete";
            // 
            // txtAvail
            // 
            resources.ApplyResources(this.txtAvail, "txtAvail");
            this.txtAvail.Name = "txtAvail";
            // 
            // txtStyle
            // 
            resources.ApplyResources(this.txtStyle, "txtStyle");
            this.txtStyle.Name = "txtStyle";
            // 
            // txtProduct
            // 
            resources.ApplyResources(this.txtProduct, "txtProduct");
            this.txtProduct.Name = "txtProduct";
            // 
            // txtCatalog
            // 
            resources.ApplyResources(this.txtCatalog, "txtCatalog");
            this.txtCatalog.Name = "txtCatalog";
            // 
            // txtBrand
            // 
            resources.ApplyResources(this.txtBrand, "txtBrand");
            this.txtBrand.Name = "txtBrand";
            // 
            // txtDesc
            // 
            resources.ApplyResources(this.txtDesc, "txtDesc");
            this.txtDesc.Name = "txtDesc";
            // 
            // btnAdd
            // 
            resources.ApplyResources(this.btnAdd, "btnAdd");
            this.btnAdd.Name = "btnAdd";
            this.btnAdd.UseVisualStyleBackColor = true;
            this.btnAdd.Click += new System.EventHandler(this.btnAdd_Click);
            // 
            // btnEdit
            // 
            resources.ApplyResources(this.btnEdit, "btnEdit");
            this.btnEdit.Name = "btnEdit";
            this.btnEdit.UseVisualStyleBackColor = true;
            this.btnEdit.Click += new System.EventHandler(this.btnEdit_Click);
            // 
            // btnClose
            // 
            resources.ApplyResources(this.btnClose, "btnClose");
            this.btnClose.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnClose.Name = "btnClose";
            this.btnClose.UseVisualStyleBackColor = true;
            this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
            // 
            // listViewResults
            // 
            resources.ApplyResources(this.listViewResults, "listViewResults");
            this.listViewResults.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeaderID,
            this.columnHeaderPartNumber,
            this.columnHeaderDescription,
            this.columnHeaderBrand,
            this.columnHeaderCatalog,
            this.columnHeaderProduct,
            this.columnHeaderStyleShape,
            this.columnHeaderAvailableDate,
            this.columnHeaderEndMfgDt,
            this.columnHeaderObsDate});
            this.listViewResults.FullRowSelect = true;
            this.listViewResults.GridLines = true;
            this.listViewResults.HideSelection = false;
            this.listViewResults.MultiSelect = false;
            this.listViewResults.Name = "listViewResults";
            this.listViewResults.ShowGroups = false;
            this.listViewResults.UseCompatibleStateImageBehavior = false;
            this.listViewResults.View = System.Windows.Forms.View.Details;
            // 
            // columnHeaderID
            // 
            resources.ApplyResources(this.columnHeaderID, "columnHeaderID");
            // 
            // columnHeaderPartNumber
            // 
            resources.ApplyResources(this.columnHeaderPartNumber, "columnHeaderPartNumber");
            // 
            // columnHeaderDescription
            // 
            resources.ApplyResources(this.columnHeaderDescription, "columnHeaderDescription");
            // 
            // columnHeaderBrand
            // 
            resources.ApplyResources(this.columnHeaderBrand, "columnHeaderBrand");
            // 
            // columnHeaderCatalog
            // 
            resources.ApplyResources(this.columnHeaderCatalog, "columnHeaderCatalog");
            // 
            // columnHeaderProduct
            // 
            resources.ApplyResources(this.columnHeaderProduct, "columnHeaderProduct");
            // 
            // columnHeaderStyleShape
            // 
            resources.ApplyResources(this.columnHeaderStyleShape, "columnHeaderStyleShape");
            // 
            // columnHeaderAvailableDate
            // 
            resources.ApplyResources(this.columnHeaderAvailableDate, "columnHeaderAvailableDate");
            // 
            // columnHeaderEndMfgDt
            // 
            resources.ApplyResources(this.columnHeaderEndMfgDt, "columnHeaderEndMfgDt");
            // 
            // columnHeaderObsDate
            // 
            resources.ApplyResources(this.columnHeaderObsDate, "columnHeaderObsDate");
            // 
            // PartSearchForm
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.splitContainer1);
            this.MinimizeBox = false;
            this.Name = "PartSearchForm";
            this.ShowInTaskbar = false;
            this.Load += new System.EventHandler(this.PartSearchForm_Load);
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel1.PerformLayout();
            this.splitContainer1.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).EndInit();
            this.splitContainer1.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        private void btnClose_Click(object sender, EventArgs e)
        {
            Hide();  //Close is now ok to just hide the form..we're only opening one 
                     // instance and that lets all of our search selections persist
        }

        private void PartSearchForm_Load(object sender, EventArgs e)
        {
            if (m_CalledFromTrackPoint)  //Launch PartEditForm just like a double-click on property
                                         //if our search finds nothing.
            {
                PerformSearch();

                if (m_Results == null || m_Results.Count == 0)
                    EditPart(-1);
            }
        }
    }
}
