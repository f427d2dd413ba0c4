using System.Windows.Forms;

namespace ZALDETIA.PKTesting
{
    partial class FormEditPKtest
    {
        /// <summary>
        ///  Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;

        /// <summary>
        ///  Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                bomControl1.RegenerateBOM -= bomControl1_RegenerateBOM;
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        ///  Required method for Designer support - do not modify
        ///  the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormEditPKtest));
            pnlBottom = new Panel();
            butCancel = new Button();
            butOK = new Button();
            pnlTop = new Panel();
            cboContext = new ComboBox();
            lblConfigContext = new Label();
            chkQtyDiscounts = new CheckBox();
            txtQtyDiscounts = new TextBox();
            btnSelectBrand = new Button();
            txtBrand = new TextBox();
            lblBrand = new Label();
            txtRunTime = new TextBox();
            lblMaxRuntime = new Label();
            txtComment = new RichTextBox();
            lblComment = new Label();
            butEditConfig = new Button();
            butSelectPK = new Button();
            txtPKVersion = new TextBox();
            txtName = new TextBox();
            lblPKVersion = new Label();
            lblName = new Label();
            pnlAdditionalInfo = new Panel();
            tcAdditionalInfo = new TabControl();
            tpPrice = new TabPage();
            priceModsControl1 = new PriceModsControl();
            tpDrawing = new TabPage();
            unitImageControl1 = new UnitImageControl();
            tpBOM = new TabPage();
            bomControl1 = new BOMControl();
            tpCustomerList = new TabPage();
            priceModsControlCustomer = new PriceModsControl();
            tpProductSearch = new TabPage();
            ProductSearchControl = new ProductSearchControl();
            pnlBottom.SuspendLayout();
            pnlTop.SuspendLayout();
            pnlAdditionalInfo.SuspendLayout();
            tcAdditionalInfo.SuspendLayout();
            tpPrice.SuspendLayout();
            tpDrawing.SuspendLayout();
            tpBOM.SuspendLayout();
            tpCustomerList.SuspendLayout();
            tpProductSearch.SuspendLayout();
            SuspendLayout();
            // 
            // pnlBottom
            // 
            pnlBottom.Controls.Add(butCancel);
            pnlBottom.Controls.Add(butOK);
            resources.ApplyResources(pnlBottom, "pnlBottom");
            pnlBottom.Name = "pnlBottom";
            // 
            // butCancel
            // 
            resources.ApplyResources(butCancel, "butCancel");
            butCancel.DialogResult = DialogResult.Cancel;
            butCancel.Name = "butCancel";
            // 
            // butOK
            // 
            resources.ApplyResources(butOK, "butOK");
            butOK.Name = "butOK";
            butOK.Click += butOK_Click;
            // 
            // pnlTop
            // 
            pnlTop.Controls.Add(cboContext);
            pnlTop.Controls.Add(lblConfigContext);
            pnlTop.Controls.Add(chkQtyDiscounts);
            pnlTop.Controls.Add(txtQtyDiscounts);
            pnlTop.Controls.Add(btnSelectBrand);
            pnlTop.Controls.Add(txtBrand);
            pnlTop.Controls.Add(lblBrand);
            pnlTop.Controls.Add(txtRunTime);
            pnlTop.Controls.Add(lblMaxRuntime);
            pnlTop.Controls.Add(txtComment);
            pnlTop.Controls.Add(lblComment);
            pnlTop.Controls.Add(butEditConfig);
            pnlTop.Controls.Add(butSelectPK);
            pnlTop.Controls.Add(txtPKVersion);
            pnlTop.Controls.Add(txtName);
            pnlTop.Controls.Add(lblPKVersion);
            pnlTop.Controls.Add(lblName);
            resources.ApplyResources(pnlTop, "pnlTop");
            pnlTop.Name = "pnlTop";
            // 
            // cboContext
            // 
            cboContext.DropDownStyle = ComboBoxStyle.DropDownList;
            cboContext.FormattingEnabled = true;
            resources.ApplyResources(cboContext, "cboContext");
            cboContext.Name = "cboContext";
            // 
            // lblConfigContext
            // 
            resources.ApplyResources(lblConfigContext, "lblConfigContext");
            lblConfigContext.Name = "lblConfigContext";
            // 
            // chkQtyDiscounts
            // 
            resources.ApplyResources(chkQtyDiscounts, "chkQtyDiscounts");
            chkQtyDiscounts.Name = "chkQtyDiscounts";
            chkQtyDiscounts.UseVisualStyleBackColor = true;
            chkQtyDiscounts.CheckedChanged += chkQtyDiscounts_CheckedChanged;
            // 
            // txtQtyDiscounts
            // 
            resources.ApplyResources(txtQtyDiscounts, "txtQtyDiscounts");
            txtQtyDiscounts.Name = "txtQtyDiscounts";
            txtQtyDiscounts.Enter += txtQtyDiscounts_Enter;
            txtQtyDiscounts.Leave += txtQtyDiscounts_Leave;
            // 
            // btnSelectBrand
            // 
            resources.ApplyResources(btnSelectBrand, "btnSelectBrand");
            btnSelectBrand.Name = "btnSelectBrand";
            btnSelectBrand.Click += btnSelectBrand_Click;
            // 
            // txtBrand
            // 
            resources.ApplyResources(txtBrand, "txtBrand");
            txtBrand.Name = "txtBrand";
            txtBrand.ReadOnly = true;
            // 
            // lblBrand
            // 
            resources.ApplyResources(lblBrand, "lblBrand");
            lblBrand.Name = "lblBrand";
            // 
            // txtRunTime
            // 
            resources.ApplyResources(txtRunTime, "txtRunTime");
            txtRunTime.Name = "txtRunTime";
            // 
            // lblMaxRuntime
            // 
            resources.ApplyResources(lblMaxRuntime, "lblMaxRuntime");
            lblMaxRuntime.Name = "lblMaxRuntime";
            // 
            // txtComment
            // 
            resources.ApplyResources(txtComment, "txtComment");
            txtComment.Name = "txtComment";
            // 
            // lblComment
            // 
            resources.ApplyResources(lblComment, "lblComment");
            lblComment.Name = "lblComment";
            // 
            // butEditConfig
            // 
            resources.ApplyResources(butEditConfig, "butEditConfig");
            butEditConfig.Name = "butEditConfig";
            butEditConfig.Click += butEditConfig_Click;
            // 
            // butSelectPK
            // 
            resources.ApplyResources(butSelectPK, "butSelectPK");
            butSelectPK.Name = "butSelectPK";
            butSelectPK.Click += butSelectPK_Click;
            // 
            // txtPKVersion
            // 
            resources.ApplyResources(txtPKVersion, "txtPKVersion");
            txtPKVersion.Name = "txtPKVersion";
            txtPKVersion.ReadOnly = true;
            // 
            // txtName
            // 
            resources.ApplyResources(txtName, "txtName");
            txtName.Name = "txtName";
            // 
            // lblPKVersion
            // 
            resources.ApplyResources(lblPKVersion, "lblPKVersion");
            lblPKVersion.Name = "lblPKVersion";
            // 
            // lblName
            // 
            resources.ApplyResources(lblName, "lblName");
            lblName.Name = "lblName";
            // 
            // pnlAdditionalInfo
            // 
            pnlAdditionalInfo.Controls.Add(tcAdditionalInfo);
            resources.ApplyResources(pnlAdditionalInfo, "pnlAdditionalInfo");
            pnlAdditionalInfo.Name = "pnlAdditionalInfo";
            // 
            // tcAdditionalInfo
            // 
            tcAdditionalInfo.Controls.Add(tpPrice);
            tcAdditionalInfo.Controls.Add(tpDrawing);
            tcAdditionalInfo.Controls.Add(tpBOM);
            tcAdditionalInfo.Controls.Add(tpCustomerList);
            tcAdditionalInfo.Controls.Add(tpProductSearch);
            resources.ApplyResources(tcAdditionalInfo, "tcAdditionalInfo");
            tcAdditionalInfo.Name = "tcAdditionalInfo";
            tcAdditionalInfo.SelectedIndex = 0;
            // 
            // tpPrice
            // 
            tpPrice.Controls.Add(priceModsControl1);
            resources.ApplyResources(tpPrice, "tpPrice");
            tpPrice.Name = "tpPrice";
            // 
            // priceModsControl1
            // 
            resources.ApplyResources(priceModsControl1, "priceModsControl1");
            priceModsControl1.Name = "priceModsControl1";
            // 
            // tpDrawing
            // 
            tpDrawing.Controls.Add(unitImageControl1);
            resources.ApplyResources(tpDrawing, "tpDrawing");
            tpDrawing.Name = "tpDrawing";
            // 
            // unitImageControl1
            // 
            resources.ApplyResources(unitImageControl1, "unitImageControl1");
            unitImageControl1.Name = "unitImageControl1";
            // 
            // tpBOM
            // 
            tpBOM.Controls.Add(bomControl1);
            resources.ApplyResources(tpBOM, "tpBOM");
            tpBOM.Name = "tpBOM";
            // 
            // bomControl1
            // 
            resources.ApplyResources(bomControl1, "bomControl1");
            bomControl1.Name = "bomControl1";
            // 
            // tpCustomerList
            // 
            tpCustomerList.Controls.Add(priceModsControlCustomer);
            resources.ApplyResources(tpCustomerList, "tpCustomerList");
            tpCustomerList.Name = "tpCustomerList";
            // 
            // priceModsControlCustomer
            // 
            resources.ApplyResources(priceModsControlCustomer, "priceModsControlCustomer");
            priceModsControlCustomer.Name = "priceModsControlCustomer";
            // 
            // tpProductSearch
            // 
            tpProductSearch.Controls.Add(ProductSearchControl);
            resources.ApplyResources(tpProductSearch, "tpProductSearch");
            tpProductSearch.Name = "tpProductSearch";
            // 
            // ProductSearchControl
            // 
            resources.ApplyResources(ProductSearchControl, "ProductSearchControl");
            ProductSearchControl.Name = "ProductSearchControl";
            // 
            // FormEditPKtest
            // 
            AcceptButton = butOK;
            resources.ApplyResources(this, "$this");
            CancelButton = butCancel;
            Controls.Add(pnlAdditionalInfo);
            Controls.Add(pnlTop);
            Controls.Add(pnlBottom);
            Name = "FormEditPKtest";
            Load += FormEditPKtest_Load;
            pnlBottom.ResumeLayout(false);
            pnlTop.ResumeLayout(false);
            pnlTop.PerformLayout();
            pnlAdditionalInfo.ResumeLayout(false);
            tcAdditionalInfo.ResumeLayout(false);
            tpPrice.ResumeLayout(false);
            tpDrawing.ResumeLayout(false);
            tpBOM.ResumeLayout(false);
            tpCustomerList.ResumeLayout(false);
            tpProductSearch.ResumeLayout(false);
            ResumeLayout(false);
        }

        #endregion
        private System.Windows.Forms.Panel pnlBottom;
        private System.Windows.Forms.Button butCancel;
        private System.Windows.Forms.Button butOK;
        private System.Windows.Forms.Panel pnlTop;
        private System.Windows.Forms.Panel pnlAdditionalInfo;
        private System.Windows.Forms.Label lblName;
        private System.Windows.Forms.Label lblPKVersion;
        private System.Windows.Forms.TextBox txtName;
        private System.Windows.Forms.TextBox txtPKVersion;
        private System.Windows.Forms.Button butSelectPK;
        private System.Windows.Forms.Button butEditConfig;
        private ZALDETIA.PKTesting.PriceModsControl priceModsControl1;
        private System.Windows.Forms.Label lblComment;
        private System.Windows.Forms.RichTextBox txtComment;
        private UnitImageControl unitImageControl1;
        private BOMControl bomControl1;
        private System.Windows.Forms.TextBox txtRunTime;
        private System.Windows.Forms.Label lblMaxRuntime;
        private ZALDETIA.PKTesting.PriceModsControl priceModsControlCustomer;
        private System.Windows.Forms.Label lblBrand;
        private System.Windows.Forms.Button btnSelectBrand;
        private System.Windows.Forms.TextBox txtBrand;
        private System.Windows.Forms.CheckBox chkQtyDiscounts;
        private System.Windows.Forms.TextBox txtQtyDiscounts;
        private System.Windows.Forms.Label lblConfigContext;
        private System.Windows.Forms.ComboBox cboContext;
        private System.Windows.Forms.TabControl tcAdditionalInfo;
        private System.Windows.Forms.TabPage tpPrice;
        private System.Windows.Forms.TabPage tpDrawing;
        private System.Windows.Forms.TabPage tpBOM;
        private System.Windows.Forms.TabPage tpCustomerList;
        private System.Windows.Forms.TabPage tpProductSearch;
        private ProductSearchControl ProductSearchControl;
    }
}
