/*
 * Lists the stored BOM templates and returns the XML of the chosen one, with its LineItemBOM Value
 * replaced by the ID of the first line item in the supplied line item master. The caller calls
 * Initialize, which creates DataAccess from the configured connection string and fills the list,
 * then shows the form and reads BOMXml and LineItemDescription after an OK result. View opens a
 * multilevel BOM viewer on a template, and Edit opens FormBOMTemplate on the same DataAccess and
 * then reloads the list.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Xml;
using System.Windows.Forms;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.LineItemConfigurator.UI.resources;


namespace ZALDETIA.LineItemConfigurator.UI
{
	public class FormChooseTemplate : System.Windows.Forms.Form
	{
		private HelpProvider		hpHelpProvider;
		private const string		HELP_FILE_NAME						= "CenterPoint.chm";
		private const string		HELP_FILE_TOPIC						= "CenterPoint/Custom_Line_Item_Configurator/Choose_Template_Form.htm";
		private System.Windows.Forms.GroupBox groupBox1;
		private System.Windows.Forms.ColumnHeader columnHeader1;
		private System.Windows.Forms.ColumnHeader columnHeader2;
		private System.Windows.Forms.ColumnHeader columnHeader3;
		private System.Windows.Forms.ListView lsvTemplate;
		private System.Windows.Forms.Button btnViewBOM;
		private System.Windows.Forms.Button btnSelect;
		private System.Windows.Forms.Button btnCancel;
		private System.Windows.Forms.Button btnEditTemplate;
		private System.ComponentModel.Container components = null;
		private DataAccess da;
        private ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oLIM;
        private ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration oConfig;
        /// <summary>
        /// Set only by btnSelect_Click; null until a template is chosen.
        /// </summary>
        private string sBOMXml;
        private bool m_bUseLineItemDescriptionInTemplate;
        private bool m_bManufacturer;
        private ZALDETIA.ApplicationObject.clsApplicationObject m_oAppObject;

		public FormChooseTemplate()
		{
			InitializeComponent();
			hpHelpProvider = new HelpProvider();
			this.HelpButton = true;
			hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
			hpHelpProvider.SetHelpKeyword(this as Control, HELP_FILE_TOPIC);
			hpHelpProvider.SetHelpNavigator(this as Control, System.Windows.Forms.HelpNavigator.Topic);
			hpHelpProvider.SetShowHelp(this as Control, true);
		}

        public string BOMXml
        {
            get
            {
                return sBOMXml;
            }
        }

        public string LineItemDescription { get; private set; }

        /// <summary>
        /// Must run before the form is shown. With an empty connection string, da stays null, the
        /// list stays empty and all three action buttons are disabled.
        /// </summary>
        public void Initialize(ZALDETIA.ApplicationObject.clsApplicationObject appObject, ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration pConfig, ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster pLIM, 
            bool Manufacturer, bool UseLineItemDescriptionInTemplate)
        {
            m_oAppObject = appObject;
            this.oConfig                = pConfig;
            // The first DataAccess argument is everything after the last '=' in the connection
            // string; for a string ending in "Initial Catalog=Sales" it is "Sales".
            if (oConfig.SQLServerConnectionString != string.Empty)
            {
                // pulling the database name out of the full connection string to avoid conflicting connection strings
                da = new DataAccess(oConfig.SQLServerConnectionString.Substring(oConfig.SQLServerConnectionString.LastIndexOf("=") + 1), oConfig.SQLServerConnectionString, Manufacturer);
            }
            this.oLIM                   = pLIM;
            m_bUseLineItemDescriptionInTemplate = UseLineItemDescriptionInTemplate;
            this.m_bManufacturer = Manufacturer;
            PopulateTemplates();
            // Runs after PopulateTemplates, so these disables override the enables it may have
            // set.
            if (da == null || da.TestConnection(oConfig.SQLServerConnectionString) == false)
            {
                this.btnSelect.Enabled = false;
                this.btnViewBOM.Enabled = false;
                this.btnEditTemplate.Enabled = false;
            }
        }

        /// <summary>
        /// Each row shows the name, product type name and description, with the template object in
        /// Tag for the button handlers. View and Select are enabled exactly when rows exist.
        /// </summary>
        private void PopulateTemplates()
        {
            if (da != null)
            {
                ArrayList aryTemp = da.GetAllBOMTemplate(false);
                lsvTemplate.Items.Clear();
                for ( int i = 0; i < aryTemp.Count; i ++)
                {
                    BOMTemplate curBOM = (BOMTemplate) aryTemp[i];
                    ListViewItem item = new ListViewItem();
                    item.Text = curBOM.Name;
                    item.SubItems.Add( curBOM.ProductType.ProductTypeName);
                    item.SubItems.Add(curBOM.Description);
                    item.Tag = curBOM;
                    lsvTemplate.Items.Add( item );
                }
            }
            if (lsvTemplate.Items.Count == 0)
            {
                this.btnViewBOM.Enabled = false;
                this.btnSelect.Enabled = false;
            }
            else
            {
                this.btnViewBOM.Enabled = true;
                this.btnSelect.Enabled = true;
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormChooseTemplate));
            this.btnEditTemplate = new System.Windows.Forms.Button();
            this.btnSelect = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.btnViewBOM = new System.Windows.Forms.Button();
            this.lsvTemplate = new System.Windows.Forms.ListView();
            this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader3 = new System.Windows.Forms.ColumnHeader();
            this.groupBox1.SuspendLayout();
            this.SuspendLayout();
            // 
            // btnEditTemplate
            // 
            resources.ApplyResources(this.btnEditTemplate, "btnEditTemplate");
            this.btnEditTemplate.Name = "btnEditTemplate";
            this.btnEditTemplate.Click += new System.EventHandler(this.btnEditTemplate_Click);
            // 
            // btnSelect
            // 
            resources.ApplyResources(this.btnSelect, "btnSelect");
            this.btnSelect.Name = "btnSelect";
            this.btnSelect.Click += new System.EventHandler(this.btnSelect_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.Name = "btnCancel";
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.btnViewBOM);
            this.groupBox1.Controls.Add(this.lsvTemplate);
            resources.ApplyResources(this.groupBox1, "groupBox1");
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.TabStop = false;
            // 
            // btnViewBOM
            // 
            resources.ApplyResources(this.btnViewBOM, "btnViewBOM");
            this.btnViewBOM.Name = "btnViewBOM";
            this.btnViewBOM.Click += new System.EventHandler(this.btnViewBOM_Click);
            // 
            // lsvTemplate
            // 
            this.lsvTemplate.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader1,
            this.columnHeader2,
            this.columnHeader3});
            this.lsvTemplate.FullRowSelect = true;
            resources.ApplyResources(this.lsvTemplate, "lsvTemplate");
            this.lsvTemplate.MultiSelect = false;
            this.lsvTemplate.Name = "lsvTemplate";
            this.lsvTemplate.UseCompatibleStateImageBehavior = false;
            this.lsvTemplate.View = System.Windows.Forms.View.Details;
            this.lsvTemplate.DoubleClick += new System.EventHandler(this.lsvTemplate_DoubleClick);
            // 
            // columnHeader1
            // 
            resources.ApplyResources(this.columnHeader1, "columnHeader1");
            // 
            // columnHeader2
            // 
            resources.ApplyResources(this.columnHeader2, "columnHeader2");
            // 
            // columnHeader3
            // 
            resources.ApplyResources(this.columnHeader3, "columnHeader3");
            // 
            // FormChooseTemplate
            // 
            this.AcceptButton = this.btnSelect;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnSelect);
            this.Controls.Add(this.btnEditTemplate);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormChooseTemplate";
            this.ShowInTaskbar = false;
            this.groupBox1.ResumeLayout(false);
            this.ResumeLayout(false);

		}
		#endregion
        /// <summary>
        /// Reads the template XML fresh from DataAccess by ID rather than from the listed object.
        /// It shows the viewer only when DataAccess connects with the string from a new
        /// configuration object and does nothing otherwise. Parse errors and a missing LineItemBOMs
        /// element land in the catch.
        /// </summary>
        private void btnViewBOM_Click( object sender, System.EventArgs e )
		{
			if (lsvTemplate.SelectedItems.Count > 0)
			{
                ZALDETIA.CommonLibrary.MultilevelBomViewer m_oViewer = null;
                try
                {
                    clsApplicationConfiguration config = new clsApplicationConfiguration();

                    string connection = config.SQLServerConnectionString;
                    bool connectOK = (da != null && da.TestConnection(connection));

                    if (connectOK)
                    {
                        System.Collections.Generic.List<ZALDETIA.CommonLibrary.MultilevelBomWrapper> bomWrapper = new System.Collections.Generic.List<CommonLibrary.MultilevelBomWrapper>();
                        XmlDocument xmlBOM = new XmlDocument();
                        xmlBOM.LoadXml(da.GetTemplateXML(((BOMTemplate)lsvTemplate.SelectedItems[0].Tag).ID));
                        bomWrapper = ZALDETIA.CommonLibrary.MultilevelBom.GetMultilevelBillOfMaterialsForLine(xmlBOM.DocumentElement.SelectSingleNode("LineItemBOMs").InnerXml);
                        m_oViewer = new ZALDETIA.CommonLibrary.MultilevelBomViewer(new ZALDETIA.CommonLibrary.MultiLevelBomViewerParameters { Wrappers = bomWrapper , SchedulerConnectionString = connection, InternalUser = m_bManufacturer});
                        m_oViewer.ShowDialog(this);
                    }
                }
                catch (Exception ex)
                {
                    System.Windows.Forms.MessageBox.Show(this, Strings.InvalidBOMXML + ex.Message);
                }
                finally
                {
                    if (m_oViewer != null)
                    {
                        m_oViewer.Dispose();
                    }
                }
			}
		}

        /// <summary>
        /// The editor shares this form's DataAccess, and the reload makes added, changed or deleted
        /// templates show.
        /// </summary>
        private void btnEditTemplate_Click(object sender, System.EventArgs e)
        {
            using (FormBOMTemplate frmBOM = new FormBOMTemplate(m_oAppObject, da, m_bUseLineItemDescriptionInTemplate, m_bManufacturer))
            {
                frmBOM.ShowDialog(this);
            }  
           
            this.PopulateTemplates();
        }

        private void btnSelect_Click(object sender, System.EventArgs e)
        {
            if ( lsvTemplate.SelectedItems.Count > 0 )
            {
                BOMTemplate curBOM = (BOMTemplate)lsvTemplate.SelectedItems[0].Tag;
                string sOldXML = da.GetTemplateXML(curBOM.ID);
                // An empty stored XML leaves the dialog open with nothing returned.
                if ( sOldXML != string.Empty )
                {
                    // "LineItemBOM Value" is 17 characters and =" adds 2, so the index plus 19
                    // lands on the first character of the value. The 36 characters from there, the
                    // length of a hyphenated GUID, are swapped for the line item ID, and
                    // everything from the closing quote on is kept. Only the first LineItemBOM is
                    // changed.
                    int iULPosition     = sOldXML.IndexOf("LineItemBOM Value") + 19; // Position of first U
                    sBOMXml             = sOldXML.Substring(0, iULPosition) + ((ZALDETIA.CommonLibrary.Quotation.clsLineItem)oLIM.LineItems[0]).LineItemID.ToString() + sOldXML.Substring(iULPosition+36);
                    LineItemDescription = curBOM.LineItemDescription;

                    // Setting DialogResult ends ShowDialog, and the caller then reads BOMXml and
                    // LineItemDescription.
                    this.DialogResult   = DialogResult.OK;
                    this.Hide();
                }
            }
        }

        /// <summary>
        /// Used for QC 46532.
        /// 
        /// Handles the event occurred when a double click is made.
        /// </summary>
        /// <param name="sender">Sender of this event.</param>
        /// <param name="e">Event arguments</param>
        private void lsvTemplate_DoubleClick(object sender, System.EventArgs e)
        {
            // Double-clicking a row views its BOM rather than selecting it.
            this.btnViewBOM_Click(sender, e);
        }
    }
}
