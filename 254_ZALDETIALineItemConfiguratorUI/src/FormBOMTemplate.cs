/*
 * Lets a user browse, add, edit and delete BOM templates stored through DataAccess, each holding a
 * name, description, product type, BOM XML and line item description. The constructor fills the
 * product type combo and then the template list. Selecting a list entry copies that template into
 * the edit controls and makes it curBOM, the object that Save writes back. Add clears curBOM and
 * loads a skeleton XML, so the next Save inserts a template with a fresh Guid. Editing the XML
 * goes through a modal MultilevelBomViewer, and the viewer's part search button opens a search
 * form whose pick is passed back into the viewer.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Xml;
using System.Windows.Forms;
using System.Collections.Generic;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.InventoryManager;
using ZALDETIA.InventoryManager.CommonLibrary;
using ZALDETIA.LineItemConfigurator.UI.resources;
using ZALDETIA.SchedulerNET;

namespace ZALDETIA.LineItemConfigurator.UI
{
    public class FormBOMTemplate : System.Windows.Forms.Form
    {
        private HelpProvider        hpHelpProvider;
        private const string        HELP_FILE_NAME     = "CenterPoint.chm";
        private const string        HELP_FILE_TOPIC    = "CenterPoint/Custom_Line_Item_Configurator/Add_Edit_Template_Form.htm";
        private System.Windows.Forms.Label lblProductType;
        private System.Windows.Forms.Label lblDescription;
        private System.Windows.Forms.GroupBox gbxBOM;
        private System.Windows.Forms.ListBox lstTemplate;
        private System.Windows.Forms.Button btnAdd;
        private System.Windows.Forms.Button btnDelete;
        private System.Windows.Forms.ComboBox cmbProductType;
        private System.Windows.Forms.Button btnEditProductType;
        private System.Windows.Forms.TextBox txtDescription;
        private System.Windows.Forms.TextBox txtBOM;
        private System.Windows.Forms.Button btnSave;
        private System.Windows.Forms.Button btnCancel;
        private System.ComponentModel.Container components = null;
        private DataAccess da;
        private System.Windows.Forms.Button btnEditBOM;
        /// <summary>
        /// Template being edited. Null means the editor holds a new template, which makes
        /// btnSave_Click create one with a new ID instead of updating.
        /// </summary>
        private BOMTemplate curBOM;
        private System.Windows.Forms.Label lblName;
        private System.Windows.Forms.TextBox txtName;
        private System.Windows.Forms.GroupBox gbxTemplateInfo;
        private System.Windows.Forms.Panel pnlMain;
        private System.Windows.Forms.GroupBox gbxLineItemDescription;
        private System.Windows.Forms.RichTextBox txtLineItemDescription;
        private System.Windows.Forms.Panel pnlList;
        private System.Windows.Forms.Panel pnlButtons;
        /// <summary>
        /// Passed to the BOM viewer as InternalUser.
        /// </summary>
        private bool m_bManufacturer;
        /// <summary>
        /// Set only while btnEditBOM_Click shows the viewer, so that
        /// m_oViewer_SearchPartNamesButtonClick can write its result into it; null otherwise.
        /// </summary>
        private MultilevelBomViewer m_oViewer;
        clsApplicationObject m_oAppObject;

        /// <summary>
        /// pDA may be null; then both lists stay empty and the form opens in add mode. The combo is
        /// filled before the templates because selecting the first template looks up its product
        /// type among the combo items.
        /// </summary>
        public FormBOMTemplate(clsApplicationObject appObject, DataAccess pDA, bool bShowLineItemDescription, bool Manufacturer)
        {
            InitializeComponent();
            hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this as Control, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this as Control, System.Windows.Forms.HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this as Control, true);
            da                      = pDA;
            curBOM                  = null;

            // Only the group is hidden; the hidden box is still read and saved with the template.
            if (bShowLineItemDescription == false)
            {
                gbxLineItemDescription.Visible = false;
            }
            m_bManufacturer = Manufacturer;
            m_oAppObject = appObject;
            PopulateCombo();
            PopulateTemplates();
        }
        
        /// <summary>
        /// Reloads the list and selects the first entry, which raises
        /// lstTemplate_SelectedIndexChanged and loads that template into the editor.
        /// </summary>
        private void PopulateTemplates()
        {
            if (da != null)
            {
                ArrayList aryTemp = da.GetAllBOMTemplate(true);
                lstTemplate.Items.Clear();
                for ( int i = 0; i < aryTemp.Count; i ++)
                {
                    BOMTemplate curBOM = (BOMTemplate) aryTemp[i];
                    lstTemplate.Items.Add(curBOM);
                }
                aryTemp.Clear();
            }

            if (lstTemplate.Items.Count == 0)
            {
                btnDelete.Enabled = false;
            }
            else
            {
                lstTemplate.SelectedIndex = 0;
                btnDelete.Enabled = true;
            }
            
            // With no templates at all, the form starts directly in add mode, prefilled with the
            // skeleton XML.
            if (lstTemplate.Items.Count == 0)
            {
                btnAdd_Click( this, null );
            }
        }

        /// <summary>
        /// Fills the combo and selects its first item; if a template is selected, it then tries to
        /// select that template's product type object.
        /// </summary>
        private void PopulateCombo()
        {
            if (da != null)
            {
                ArrayList aryTemp = da.GetAllProductType();
                cmbProductType.Items.Clear();
                for ( int i = 0; i < aryTemp.Count; i ++)
                {
                    cmbProductType.Items.Add((ProductType) aryTemp[i]);
                }
            }

            if (cmbProductType.Items.Count > 0)
            {
                cmbProductType.SelectedIndex = 0;
                if ( lstTemplate.SelectedIndex >= 0 )
                {
                    cmbProductType.SelectedItem = ((BOMTemplate)lstTemplate.SelectedItem).ProductType;
                }
            }
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            if( disposing && (components != null) )
            {
                components.Dispose();
            }
            base.Dispose( disposing );
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormBOMTemplate));
            this.lstTemplate = new System.Windows.Forms.ListBox();
            this.lblProductType = new System.Windows.Forms.Label();
            this.lblDescription = new System.Windows.Forms.Label();
            this.txtDescription = new System.Windows.Forms.TextBox();
            this.gbxBOM = new System.Windows.Forms.GroupBox();
            this.btnEditBOM = new System.Windows.Forms.Button();
            this.txtBOM = new System.Windows.Forms.TextBox();
            this.btnAdd = new System.Windows.Forms.Button();
            this.btnDelete = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnSave = new System.Windows.Forms.Button();
            this.btnEditProductType = new System.Windows.Forms.Button();
            this.cmbProductType = new System.Windows.Forms.ComboBox();
            this.lblName = new System.Windows.Forms.Label();
            this.txtName = new System.Windows.Forms.TextBox();
            this.gbxTemplateInfo = new System.Windows.Forms.GroupBox();
            this.pnlMain = new System.Windows.Forms.Panel();
            this.gbxLineItemDescription = new System.Windows.Forms.GroupBox();
            this.txtLineItemDescription = new System.Windows.Forms.RichTextBox();
            this.pnlList = new System.Windows.Forms.Panel();
            this.pnlButtons = new System.Windows.Forms.Panel();
            this.gbxBOM.SuspendLayout();
            this.gbxTemplateInfo.SuspendLayout();
            this.pnlMain.SuspendLayout();
            this.gbxLineItemDescription.SuspendLayout();
            this.pnlList.SuspendLayout();
            this.pnlButtons.SuspendLayout();
            this.SuspendLayout();
            // 
            // lstTemplate
            // 
            resources.ApplyResources(this.lstTemplate, "lstTemplate");
            this.lstTemplate.DisplayMember = "Name";
            this.lstTemplate.Name = "lstTemplate";
            this.lstTemplate.SelectedIndexChanged += new System.EventHandler(this.lstTemplate_SelectedIndexChanged);
            // 
            // lblProductType
            // 
            resources.ApplyResources(this.lblProductType, "lblProductType");
            this.lblProductType.Name = "lblProductType";
            // 
            // lblDescription
            // 
            resources.ApplyResources(this.lblDescription, "lblDescription");
            this.lblDescription.Name = "lblDescription";
            // 
            // txtDescription
            // 
            resources.ApplyResources(this.txtDescription, "txtDescription");
            this.txtDescription.Name = "txtDescription";
            // 
            // gbxBOM
            // 
            this.gbxBOM.Controls.Add(this.btnEditBOM);
            this.gbxBOM.Controls.Add(this.txtBOM);
            resources.ApplyResources(this.gbxBOM, "gbxBOM");
            this.gbxBOM.Name = "gbxBOM";
            this.gbxBOM.TabStop = false;
            // 
            // btnEditBOM
            // 
            resources.ApplyResources(this.btnEditBOM, "btnEditBOM");
            this.btnEditBOM.Name = "btnEditBOM";
            this.btnEditBOM.Click += new System.EventHandler(this.btnEditBOM_Click);
            // 
            // txtBOM
            // 
            resources.ApplyResources(this.txtBOM, "txtBOM");
            this.txtBOM.Name = "txtBOM";
            // 
            // btnAdd
            // 
            resources.ApplyResources(this.btnAdd, "btnAdd");
            this.btnAdd.Name = "btnAdd";
            this.btnAdd.Click += new System.EventHandler(this.btnAdd_Click);
            // 
            // btnDelete
            // 
            resources.ApplyResources(this.btnDelete, "btnDelete");
            this.btnDelete.Name = "btnDelete";
            this.btnDelete.Click += new System.EventHandler(this.btnDelete_Click);
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            // 
            // btnSave
            // 
            resources.ApplyResources(this.btnSave, "btnSave");
            this.btnSave.Name = "btnSave";
            this.btnSave.Click += new System.EventHandler(this.btnSave_Click);
            // 
            // btnEditProductType
            // 
            resources.ApplyResources(this.btnEditProductType, "btnEditProductType");
            this.btnEditProductType.Name = "btnEditProductType";
            this.btnEditProductType.Click += new System.EventHandler(this.btnEditProductType_Click);
            // 
            // cmbProductType
            // 
            this.cmbProductType.DisplayMember = "ProductTypeName";
            this.cmbProductType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.cmbProductType, "cmbProductType");
            this.cmbProductType.Name = "cmbProductType";
            // 
            // lblName
            // 
            resources.ApplyResources(this.lblName, "lblName");
            this.lblName.Name = "lblName";
            // 
            // txtName
            // 
            resources.ApplyResources(this.txtName, "txtName");
            this.txtName.Name = "txtName";
            // 
            // gbxTemplateInfo
            // 
            this.gbxTemplateInfo.Controls.Add(this.lblName);
            this.gbxTemplateInfo.Controls.Add(this.txtName);
            this.gbxTemplateInfo.Controls.Add(this.lblProductType);
            this.gbxTemplateInfo.Controls.Add(this.lblDescription);
            this.gbxTemplateInfo.Controls.Add(this.cmbProductType);
            this.gbxTemplateInfo.Controls.Add(this.txtDescription);
            this.gbxTemplateInfo.Controls.Add(this.btnEditProductType);
            resources.ApplyResources(this.gbxTemplateInfo, "gbxTemplateInfo");
            this.gbxTemplateInfo.Name = "gbxTemplateInfo";
            this.gbxTemplateInfo.TabStop = false;
            // 
            // pnlMain
            // 
            this.pnlMain.Controls.Add(this.gbxBOM);
            this.pnlMain.Controls.Add(this.gbxLineItemDescription);
            this.pnlMain.Controls.Add(this.gbxTemplateInfo);
            resources.ApplyResources(this.pnlMain, "pnlMain");
            this.pnlMain.Name = "pnlMain";
            // 
            // gbxLineItemDescription
            // 
            this.gbxLineItemDescription.Controls.Add(this.txtLineItemDescription);
            resources.ApplyResources(this.gbxLineItemDescription, "gbxLineItemDescription");
            this.gbxLineItemDescription.Name = "gbxLineItemDescription";
            this.gbxLineItemDescription.TabStop = false;
            // 
            // txtLineItemDescription
            // 
            resources.ApplyResources(this.txtLineItemDescription, "txtLineItemDescription");
            this.txtLineItemDescription.Name = "txtLineItemDescription";
            // 
            // pnlList
            // 
            this.pnlList.Controls.Add(this.lstTemplate);
            resources.ApplyResources(this.pnlList, "pnlList");
            this.pnlList.Name = "pnlList";
            // 
            // pnlButtons
            // 
            this.pnlButtons.Controls.Add(this.btnAdd);
            this.pnlButtons.Controls.Add(this.btnDelete);
            this.pnlButtons.Controls.Add(this.btnSave);
            this.pnlButtons.Controls.Add(this.btnCancel);
            resources.ApplyResources(this.pnlButtons, "pnlButtons");
            this.pnlButtons.Name = "pnlButtons";
            // 
            // FormBOMTemplate
            // 
            this.AcceptButton = this.btnSave;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.pnlMain);
            this.Controls.Add(this.pnlList);
            this.Controls.Add(this.pnlButtons);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormBOMTemplate";
            this.ShowInTaskbar = false;
            this.gbxBOM.ResumeLayout(false);
            this.gbxBOM.PerformLayout();
            this.gbxTemplateInfo.ResumeLayout(false);
            this.gbxTemplateInfo.PerformLayout();
            this.pnlMain.ResumeLayout(false);
            this.gbxLineItemDescription.ResumeLayout(false);
            this.pnlList.ResumeLayout(false);
            this.pnlButtons.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion

        /// <summary>
        /// Clearing the combo first means that if no item has the template's product type ID, the
        /// combo shows nothing and ValidateForm refuses to save until one is chosen. The product
        /// type is matched by ID, not by object.
        /// </summary>
        private void lstTemplate_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            curBOM = (BOMTemplate)lstTemplate.SelectedItem;
            cmbProductType.SelectedIndex = -1;
            SelectProductTypeByID(curBOM.ProductType.ID);
            txtName.Text = curBOM.Name;
            txtDescription.Text = curBOM.Description;
            txtBOM.Text = curBOM.TemplateXML;
            txtLineItemDescription.Text = curBOM.LineItemDescription;
        }

        /// <summary>
        /// PopulateCombo resets the combo to its first item, so the product type ID held before the
        /// dialog is reapplied afterward; if that type no longer exists, the reset choice stays.
        /// </summary>
        private void btnEditProductType_Click(object sender, System.EventArgs e)
        {
            int iCur = lstTemplate.SelectedIndex;
            ProductType ptCur = (ProductType)cmbProductType.SelectedItem;
            FormProductType frm = new FormProductType( da );
            frm.ShowDialog(this);
            frm.Dispose();
            PopulateCombo();
            lstTemplate.SelectedIndex = iCur;
            if (ptCur != null)
            {
                SelectProductTypeByID(ptCur.ID);
            }
        }

        /// <summary>
        /// Selects the first product type in the combo with the given ID; with none, the
        /// selection is left as it is.
        /// </summary>
        private void SelectProductTypeByID(Guid gID)
        {
            for (int i = 0; i < cmbProductType.Items.Count; i ++)
            {
                if (((ProductType)cmbProductType.Items[i]).ID == gID)
                {
                    cmbProductType.SelectedIndex = i;
                    break;
                }
            }
        }

        /// <summary>
        /// Both branches copy the same fields, and only the new-template branch assigns a Guid. The
        /// product type is stored as a fresh ProductType that carries only the selected ID. The
        /// name is trimmed, but the other text is kept exactly as typed.
        /// </summary>
        private void btnSave_Click(object sender, System.EventArgs e)
        {
            if (  ValidateForm() )
            {
                if (curBOM == null)
                {
                    curBOM = new BOMTemplate();
                    curBOM.ID = Guid.NewGuid();
                    curBOM.Name = txtName.Text.Trim();
                    curBOM.Description = txtDescription.Text;
                    curBOM.ProductType = new ProductType();
                    curBOM.ProductType.ID = ((ProductType) cmbProductType.SelectedItem).ID;
                    curBOM.TemplateXML = txtBOM.Text;
                    curBOM.LineItemDescription = txtLineItemDescription.Text;

                    if (da != null)
                    {
                        da.SaveBOMTemplate( curBOM );
                    }
                }
                else
                {
                    curBOM.Name = txtName.Text.Trim();
                    curBOM.Description = txtDescription.Text;
                    curBOM.ProductType = new ProductType();
                    curBOM.ProductType.ID = ((ProductType) cmbProductType.SelectedItem).ID;
                    curBOM.TemplateXML = txtBOM.Text;
                    curBOM.LineItemDescription = txtLineItemDescription.Text;

                    if (da != null)
                    {
                        da.SaveBOMTemplate( curBOM );
                    }
                }
                // Update templates list
                PopulateTemplates();
            }
        }

        /// <summary>
        /// Checks run in this order: name, product type, XML present, XML well formed. The first
        /// failure shows a warning and stops; a failed name or product type check also moves focus
        /// to that control. A name or XML made only of whitespace counts as empty.
        /// </summary>
        private bool ValidateForm()
        {
            if (txtName.Text.Trim() == string.Empty)
            {
                ZALDETIABox.Show( Strings.PleaseFillTemplateSName, Strings.Warning, MessageBoxButtons.OK);
                txtName.Focus();
                return false;
            }
            if (cmbProductType.Items.Count == 0 || cmbProductType.SelectedIndex < 0)
            {
                ZALDETIABox.Show( Strings.PleaseChooseProductType, Strings.Warning, MessageBoxButtons.OK);
                cmbProductType.Focus();
                return false;
            }
            if (txtBOM.Text.Trim() == string.Empty)
            {
                ZALDETIABox.Show( Strings.PleaseFillBOMXml, Strings.Warning, MessageBoxButtons.OK);
                return false;
            }
            if (  ValidateBOM() == false )
            {
                ZALDETIABox.Show( Strings.InvalidBOMXML, Strings.Warning, MessageBoxButtons.OK);
                return false;
            }
            return true;
        }

        /// <summary>
        /// Only checks that the text parses as XML, not that it has the elements the viewer reads.
        /// Empty text passes here, so ValidateForm tests for empty text first.
        /// </summary>
        private bool ValidateBOM()
        {
            bool bresult = true;

            if (txtBOM.Text.Length > 0)
            {
                try
                {
                    XmlDocument doc = new XmlDocument();
                    doc.LoadXml(txtBOM.Text);
                }
                catch
                {
                    bresult = false;
                }
            }

            return bresult;
        }

        /// <summary>
        /// Puts the editor into new-template mode while leaving the list selection unchanged.
        /// </summary>
        private void btnAdd_Click(object sender, System.EventArgs e)
        {
            curBOM = null;
            txtName.Text = "";
            txtDescription.Text = "";
            // Skeleton with one LineItemBOM whose Value is a 36-character placeholder in GUID
            // layout; FormChooseTemplate replaces exactly those 36 characters with a line item ID.
            txtBOM.Text = "<MultiLevelBillOfMaterials Version=\"1\"><LineItemBOMs><LineItemBOM Value=\"xxxxxxxx-xxxx-xxxx-xxxx-xxxxxxxxxxxx\" Multi=\"True\" /></LineItemBOMs></MultiLevelBillOfMaterials>";
            txtLineItemDescription.Text = String.Empty;
            if (cmbProductType.Items.Count > 0)
            {
                cmbProductType.SelectedIndex = 0;
            }
            txtName.Focus();
        }

        /// <summary>
        /// Builds the viewer's wrappers from the inner XML of the LineItemBOMs element. The viewer
        /// is editable only when a connection string is configured and DataAccess connects with it.
        /// Malformed XML or a missing LineItemBOMs element ends in the catch, which shows the
        /// invalid-XML message with the exception text.
        /// </summary>
        private void btnEditBOM_Click(object sender, System.EventArgs e)
        {
            if (txtBOM.Text == String.Empty)
            {
                txtBOM.Text = "<MultiLevelBillOfMaterials Version=\"1\"><LineItemBOMs><LineItemBOM Value=\"xxxxxxxx-xxxx-xxxx-xxxx-xxxxxxxxxxxx\" Multi=\"True\" /></LineItemBOMs></MultiLevelBillOfMaterials>";
            }
            m_oViewer = null;
            try
            {
                clsApplicationConfiguration config = new clsApplicationConfiguration();

                string connection = config.SQLServerConnectionString;
                bool connectOK = (connection != string.Empty && da != null && da.TestConnection(connection));

                List<MultilevelBomWrapper> bomWrapper = new List<MultilevelBomWrapper>();
                XmlDocument xmlBOM = new XmlDocument();
                xmlBOM.LoadXml(txtBOM.Text);
                bomWrapper = MultilevelBom.GetMultilevelBillOfMaterialsForLine(xmlBOM.DocumentElement.SelectSingleNode("LineItemBOMs").InnerXml);
                m_oViewer = new MultilevelBomViewer(new MultiLevelBomViewerParameters { Wrappers = bomWrapper, Editable = connectOK, SchedulerConnectionString = connection, InternalUser = m_bManufacturer });
                m_oViewer.SearchPartNamesButtonClick += new EventHandler(m_oViewer_SearchPartNamesButtonClick);
                m_oViewer.ShowDialog(this);
                // Only an OK from an editable viewer that returns non-empty XML replaces the text.
                // On any other close, an existing template gets its stored XML back, which also
                // drops hand edits not yet saved; in add mode the text stays as it was.
                if (connectOK && m_oViewer.DialogResult == DialogResult.OK)
                {
                    string BOMXml = m_oViewer.GetBOMXml();
                    if (!String.IsNullOrEmpty(BOMXml))
                    {
                        txtBOM.Text = BOMXml;
                        if (curBOM != null)
                        {
                            // curBOM takes the new XML before Save, so a later cancel-path restore
                            // in this method shows the viewer's result.
                            curBOM.TemplateXML = BOMXml;
                        }
                    }
                }
                else
                {
                    if (curBOM != null)
                    {
                        txtBOM.Text = curBOM.TemplateXML;
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(this, Strings.InvalidBOMXML + ex.Message);
            }
            finally
            {
                // Clearing the field stops the part search handler from reaching a disposed
                // viewer.
                if (m_oViewer != null)
                {
                    m_oViewer.Dispose();
                    m_oViewer = null;
                }
            }
        }

        /// <summary>
        /// Builds a data access object from a new SchedulerConfiguration, the application object's
        /// user and its configuration. It opens the part search form limited to its internal search
        /// control and passes the chosen item's text to the viewer. Any exception is shown with its
        /// full text.
        /// </summary>
        private void m_oViewer_SearchPartNamesButtonClick(object sender, EventArgs e)
        {
            try
            {
                SchedulerConfiguration oScedulerConfiguration = new SchedulerConfiguration();
                if (oScedulerConfiguration != null)
                {
                    BaseDataAccess oDataAccess = BaseDataAccessStatic.CreateDataAccessObject(oScedulerConfiguration);
                    oDataAccess.Initialize(oScedulerConfiguration, m_oAppObject.User);
                    oDataAccess.ApplicationConfig = m_oAppObject.AppConfig;
                    FormSearch oSearchForm = new FormSearch(oDataAccess, CallMenuTypes.MainMenu);
                    oSearchForm.BehavioralState = FormSearchBehavioralStates.SelectingOnInternalSearchControlOnly;
                    if (oSearchForm.ShowDialog(this) == DialogResult.OK && oSearchForm.ReturnListViewItem != null)
                    {
                        m_oViewer.SearchPartNamesResult = oSearchForm.ReturnListViewItem.Text;
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show("There was an error while loading the Part Search form: " + ex.ToString(), "Error Occurred");
            }
        }

        /// <summary>
        /// Confirms by template name, deletes and reloads; if the list ends up empty, the reload
        /// switches to add mode.
        /// </summary>
        private void btnDelete_Click(object sender, System.EventArgs e)
        {
            if (ZALDETIABox.Show( Strings.DoYouWantToDelete + ((BOMTemplate)lstTemplate.SelectedItem).Name + " ?", "BOM Template", MessageBoxButtons.YesNo) == DialogResult.Yes)
            {
                if (da != null)
                {
                    da.DeleteBOMTemplate((BOMTemplate)lstTemplate.SelectedItem);
                }
                PopulateTemplates();
            }
        }
    }
}
