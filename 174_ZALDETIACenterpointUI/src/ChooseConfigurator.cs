/*
 * Shows a modal dialog where the user picks one configurator for a quote line, and can also pick a
 * vendor, a PK version, a quick code and the special-order flag. Load hides the form and builds
 * one radio button per choice from ChooseConfiguratorHelper. It then removes panels that do not
 * apply by shrinking the form height and preselects a vendor. Finally it cancels, accepts at once,
 * or shows the form. Checking a radio button fills m_oConfiguratorStruct, m_iBrandID and m_eOCT,
 * which the caller reads through the public properties after OK. m_bLoading keeps the combo
 * handlers quiet while the controls are rebuilt, and ScaleControl rescales the per-button layout
 * values.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.DealerVendor;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationObject;
using ZALDETIA.User;
using ZALDETIA.LocalDataAccess;
using ZALDETIA.ApplicationConfiguration;
using WeltaRia;
using WeltaRia.ProgrammingPoints;

namespace ZALDETIA.CenterpointUI
{
	// WeltaRia has a Point and a Rectangle of its own: the form means the drawing ones.
	using Point = System.Drawing.Point;
	using Rectangle = System.Drawing.Rectangle;

	public class ChooseConfigurator : System.Windows.Forms.Form
	{
        #region private declarations

        /// <summary>
        /// Vertical step per radio button: AddRadioButton grows the form by this much for each
        /// button and ClearCustomControls shrinks it back by the same amount.
        /// </summary>
        private int m_iConfiguratorHeightAdjustmentFactor = 23;
        private Size m_oRadioButtonSize = new Size(110, 17);
        private int m_iRadioButtonLocationX = 9;
        private int m_iRadioButtonLocationStartY = 19;

        HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Window_and_Door_Configurator/Product_Selection_Form.htm";
        
        private ApplicationConfiguration.clsApplicationConfiguration m_oAppConfig;
		private ZALDETIA.LocalDataAccess.clsDataAccess m_oDataAccess;
        private clsUser m_oUser;
        private ConfiguratorStructList m_alConfigurators;
        private ConfiguratorStruct m_oConfiguratorStruct;
        private bool m_bUseAnyPKVersion;
        /// <summary>
        /// Lets the Activated handler set focus on the first radio button only once, not on every
        /// reactivation.
        /// </summary>
        private bool m_bFirstActivation = true;
        private ApplicationObject.clsApplicationObject m_oAppObject;
        private AProgrammingPoints m_oProgrammingPoints = null;

        private clsQuotation m_oQuote;
        private bool m_bLoading = false;
        /// <summary>
        /// Text of the last checked radio button; a rebuild of the buttons uses it to check the
        /// same choice again.
        /// </summary>
        private string m_sSelectedName = null;
        private int m_iBrandID = 0;

        private DealerVendorProcess m_oDealerVendor = null;
        private bool m_bAddingNewLine = false;
        private bool m_bQuoteView = false;

        /// <summary>
        /// Vendor index recorded by cboVendor_SelectedIndexChanged;
        /// cboVendor_SelectionChangeCommitted goes back to it when an invalid vendor is picked.
        /// </summary>
        private int m_iSelectedVendorIndex;
        private int m_iPreviousVendorID;

        private OtherConfigurationTechnologies m_eOCT = OtherConfigurationTechnologies.None;

        /// <summary>
        /// When true, RadioButton_CheckedChanged leaves the special-order checkbox disabled even
        /// for a regular configurator.
        /// </summary>
        private bool m_bDisableSpecOrder = false;

        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.CheckBox chkCustomLine;
        private System.Windows.Forms.TextBox txtQuickCode;
        private System.Windows.Forms.Label lblQuickCode;
        private System.Windows.Forms.ComboBox cboPKVersion;
        private System.Windows.Forms.Label lblPKVersion;
        private System.Windows.Forms.GroupBox gbxConfigurators;
        private System.Windows.Forms.Label lblVendor;
        private System.Windows.Forms.ComboBox cboVendor;
        private System.Windows.Forms.Panel pnlVendor;
        private System.Windows.Forms.Panel pnlBottom;
        private System.Windows.Forms.Panel pnlPkVersion;
        private System.Windows.Forms.Panel pnlQuickCode;
        private System.Windows.Forms.Panel pnlConfigurators;

        private System.ComponentModel.Container components;

        #endregion private declarations

		public ChooseConfigurator(ZALDETIA.CommonLibrary.ConfiguratorStructList alConfigurators, ZALDETIA.User.clsUser User, ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration AppConfig, ZALDETIA.ApplicationObject.clsApplicationObject AppObject, WeltaRia.ProgrammingPoints.AProgrammingPoints ProgrammingPoints, clsQuotation Quote, bool bQuoteView, bool AddingNewLine) 
            : this(alConfigurators, User, AppConfig, AppObject, ProgrammingPoints, Quote, bQuoteView, AddingNewLine, 0) { }
		public ChooseConfigurator(ZALDETIA.CommonLibrary.ConfiguratorStructList alConfigurators, ZALDETIA.User.clsUser User, ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration AppConfig, ZALDETIA.ApplicationObject.clsApplicationObject AppObject, WeltaRia.ProgrammingPoints.AProgrammingPoints ProgrammingPoints, clsQuotation Quote, bool bQuoteView, bool AddingNewLine, int previousVendorID)
		{
			// InitializeComponent sets ShowInTaskbar to false, so the VendorMode assignment
			// further down must run after it.
			InitializeComponent();
			hpHelpProvider = new HelpProvider();
			this.HelpButton = true;
			hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
			hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
			hpHelpProvider.SetShowHelp(this, true);

            m_oUser = User;
            m_oAppConfig = AppConfig;
			m_oAppObject = AppObject;
            m_oProgrammingPoints = ProgrammingPoints;
            m_oDataAccess = AppObject.LocalDataAccess;
            m_oQuote = Quote;
            m_alConfigurators = alConfigurators;
            m_bAddingNewLine = AddingNewLine;
            // Any PK version may be chosen only when catalog version filtering is off and the user
            // also holds the UseAnyPKVersion right.
            m_bUseAnyPKVersion = !m_oAppObject.DataAccess.CatalogVersionFilteringRulesEnabled && m_oUser.ValidateSecurity("UseAnyPKVersion");
            m_bQuoteView = bQuoteView;
            this.ShowInTaskbar = m_oAppObject.VendorMode;
            // The special-order checkbox is disabled outright by configuration, or only once the
            // quote has an order date later than DateTime.MinValue, meaning it has already been
            // ordered.
            m_bDisableSpecOrder = (m_oAppConfig != null && (m_oAppConfig.DisableSpecialOrderCheckbox || (m_oAppConfig.DisableSpecialOrderCheckboxOnOrder && m_oQuote.FirstOrderDate > DateTime.MinValue)));
            m_iPreviousVendorID = previousVendorID;
        }

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ChooseConfigurator));
            this.btnOK = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.chkCustomLine = new System.Windows.Forms.CheckBox();
            this.lblQuickCode = new System.Windows.Forms.Label();
            this.txtQuickCode = new System.Windows.Forms.TextBox();
            this.cboPKVersion = new System.Windows.Forms.ComboBox();
            this.lblPKVersion = new System.Windows.Forms.Label();
            this.gbxConfigurators = new System.Windows.Forms.GroupBox();
            this.lblVendor = new System.Windows.Forms.Label();
            this.cboVendor = new System.Windows.Forms.ComboBox();
            this.pnlVendor = new System.Windows.Forms.Panel();
            this.pnlBottom = new System.Windows.Forms.Panel();
            this.pnlPkVersion = new System.Windows.Forms.Panel();
            this.pnlQuickCode = new System.Windows.Forms.Panel();
            this.pnlConfigurators = new System.Windows.Forms.Panel();
            this.pnlVendor.SuspendLayout();
            this.pnlBottom.SuspendLayout();
            this.pnlPkVersion.SuspendLayout();
            this.pnlQuickCode.SuspendLayout();
            this.pnlConfigurators.SuspendLayout();
            this.SuspendLayout();
            // 
            // btnOK
            // 
            this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            resources.ApplyResources(this.btnOK, "btnOK");
            this.btnOK.Name = "btnOK";
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.Name = "btnCancel";
            // 
            // chkCustomLine
            // 
            resources.ApplyResources(this.chkCustomLine, "chkCustomLine");
            this.chkCustomLine.Name = "chkCustomLine";
            // 
            // lblQuickCode
            // 
            resources.ApplyResources(this.lblQuickCode, "lblQuickCode");
            this.lblQuickCode.Name = "lblQuickCode";
            // 
            // txtQuickCode
            // 
            resources.ApplyResources(this.txtQuickCode, "txtQuickCode");
            this.txtQuickCode.Name = "txtQuickCode";
            // 
            // cboPKVersion
            // 
            this.cboPKVersion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboPKVersion.FormattingEnabled = true;
            resources.ApplyResources(this.cboPKVersion, "cboPKVersion");
            this.cboPKVersion.Name = "cboPKVersion";
            this.cboPKVersion.SelectedIndexChanged += new System.EventHandler(this.cboPKVersion_SelectedIndexChanged);
            // 
            // lblPKVersion
            // 
            resources.ApplyResources(this.lblPKVersion, "lblPKVersion");
            this.lblPKVersion.Name = "lblPKVersion";
            // 
            // gbxConfigurators
            // 
            resources.ApplyResources(this.gbxConfigurators, "gbxConfigurators");
            this.gbxConfigurators.Name = "gbxConfigurators";
            this.gbxConfigurators.TabStop = false;
            // 
            // lblVendor
            // 
            resources.ApplyResources(this.lblVendor, "lblVendor");
            this.lblVendor.Name = "lblVendor";
            // 
            // cboVendor
            // 
            this.cboVendor.BackColor = System.Drawing.SystemColors.Window;
            this.cboVendor.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.cboVendor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboVendor.FormattingEnabled = true;
            resources.ApplyResources(this.cboVendor, "cboVendor");
            this.cboVendor.Name = "cboVendor";
            this.cboVendor.DrawItem += new System.Windows.Forms.DrawItemEventHandler(this.cboVendor_DrawItem);
            this.cboVendor.SelectedIndexChanged += new System.EventHandler(this.cboVendor_SelectedIndexChanged);
            this.cboVendor.SelectionChangeCommitted += new System.EventHandler(this.cboVendor_SelectionChangeCommitted);
            // 
            // pnlVendor
            // 
            this.pnlVendor.Controls.Add(this.cboVendor);
            this.pnlVendor.Controls.Add(this.lblVendor);
            resources.ApplyResources(this.pnlVendor, "pnlVendor");
            this.pnlVendor.Name = "pnlVendor";
            // 
            // pnlBottom
            // 
            this.pnlBottom.Controls.Add(this.btnCancel);
            this.pnlBottom.Controls.Add(this.btnOK);
            this.pnlBottom.Controls.Add(this.chkCustomLine);
            resources.ApplyResources(this.pnlBottom, "pnlBottom");
            this.pnlBottom.Name = "pnlBottom";
            // 
            // pnlPkVersion
            // 
            this.pnlPkVersion.Controls.Add(this.cboPKVersion);
            this.pnlPkVersion.Controls.Add(this.lblPKVersion);
            resources.ApplyResources(this.pnlPkVersion, "pnlPkVersion");
            this.pnlPkVersion.Name = "pnlPkVersion";
            // 
            // pnlQuickCode
            // 
            this.pnlQuickCode.Controls.Add(this.txtQuickCode);
            this.pnlQuickCode.Controls.Add(this.lblQuickCode);
            resources.ApplyResources(this.pnlQuickCode, "pnlQuickCode");
            this.pnlQuickCode.Name = "pnlQuickCode";
            // 
            // pnlConfigurators
            // 
            this.pnlConfigurators.Controls.Add(this.gbxConfigurators);
            resources.ApplyResources(this.pnlConfigurators, "pnlConfigurators");
            this.pnlConfigurators.Name = "pnlConfigurators";
            // 
            // ChooseConfigurator
            // 
            this.AcceptButton = this.btnOK;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.pnlConfigurators);
            this.Controls.Add(this.pnlQuickCode);
            this.Controls.Add(this.pnlPkVersion);
            this.Controls.Add(this.pnlBottom);
            this.Controls.Add(this.pnlVendor);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ChooseConfigurator";
            this.ShowInTaskbar = false;
            this.Activated += new System.EventHandler(this.ChooseConfigurator_Activated);
            this.Load += new System.EventHandler(this.ChooseConfigurator_Load);
            this.pnlVendor.ResumeLayout(false);
            this.pnlBottom.ResumeLayout(false);
            this.pnlPkVersion.ResumeLayout(false);
            this.pnlQuickCode.ResumeLayout(false);
            this.pnlQuickCode.PerformLayout();
            this.pnlConfigurators.ResumeLayout(false);
            this.ResumeLayout(false);

		}
		#endregion

        #region public properties

        /// <summary>
        /// Null until a radio button with a non-null choice has been checked.
        /// </summary>
        public ZALDETIA.CommonLibrary.ConfiguratorStruct Configurator
        {
            get
            {
                return m_oConfiguratorStruct;
            }
        }

        public bool SpecialOrder
        {
            get
            {
                return this.chkCustomLine.Checked;
            }
        }

		public int BrandID
		{
			get
			{
				return m_iBrandID;
			}
		}

        public string QuickCode
        {
            get
            {
                return this.txtQuickCode.Text;
            }
        }

        /// <summary>
        /// Null while the first vendor entry (the application itself) is selected.
        /// </summary>
        public DealerVendorDefinition Vendor
        {
            get
            {
                if (m_oDealerVendor == null)
                    return null;
                else
                    return m_oDealerVendor.VendorDefinition;
            }
        }

        public OtherConfigurationTechnologies OtherConfigurationTechnology
        {
            get
            {
                return m_eOCT;
            }
        }
        
        #endregion public properties

        #region private methods

        /// <summary>
        /// Rebuilds the radio buttons every time it runs. Only on the first pass does it hide
        /// unused panels and subtract their heights, so later rebuilds cannot shrink the form
        /// twice. m_bLoading stays true throughout, so combo selections made during the rebuild do
        /// not re-enter the combo handlers.
        /// </summary>
        private void CustomizeControls(bool bFirstTimeThrough)
        {
            m_bLoading = true;
            LoadConfigurators(bFirstTimeThrough);
            if (bFirstTimeThrough)
            {
                // The vendor row is shown only when a new line is being added, the application is
                // not in vendor mode, and at least one vendor process exists.
                if (!m_bAddingNewLine || m_oAppObject.VendorMode || m_oAppObject.VendorProcessList.Count == 0)
                {
                    this.pnlVendor.Visible = false;
                    this.Height -= this.pnlVendor.Height;
                }
                else
                {
                    LoadVendors();    
                }

                if (!m_oAppConfig.ConfiguratorQuickCodes)
                {
                    this.pnlQuickCode.Visible = false;
                    this.Height -= pnlQuickCode.Height;
                }

                // The PK version row stays only if the user may pick any version and
                // LoadPKVersions found at least one version.
                if (!m_bUseAnyPKVersion || this.cboPKVersion.Items.Count == 0)
                {
                    this.pnlPkVersion.Visible = false;
                    this.Height -= pnlPkVersion.Height;
                }

                //  To enable engineers to see SO units in quotes we check for a security right.
                this.chkCustomLine.Visible = m_oAppConfig.SpecialOrder && (m_oUser.ValidateSecurity("EngineerQuote") || m_oUser.ValidateSecurity("CanCreateSpecialOrderUnits"));
            }
            m_bLoading = false;
        }

        /// <summary>
        /// Lists only active vendor processes. Turning Sorted on sorts them once by display text.
        /// Turning it off again lets Insert put the application name at index 0, which a sorted
        /// combo would not keep at a fixed index. Every handler therefore treats index 0 as "no
        /// vendor" and casts only from index 1 up.
        /// </summary>
        private void LoadVendors()
        {
            cboVendor.Items.Clear();

            foreach (DealerVendorProcess vendor in m_oAppObject.VendorProcessList)
            {
                if (vendor.Status == DealerVendorStatus.Active)
                {
                    cboVendor.Items.Add(vendor);
                }
            }

            this.cboVendor.Sorted = true;
            this.cboVendor.Sorted = false;
            this.cboVendor.Items.Insert(0, m_oAppConfig.ApplicationName);
        }

        /// <summary>
        /// Turns each version row into its own ConfiguratorStruct that carries the parent
        /// configurator ID. PKType and CompiledPKDLLType are set only when the column is not DBNull
        /// and otherwise keep their defaults. Each call clears the list, so the combo ends up with
        /// the versions of the last configurator passed in.
        /// </summary>
        private void LoadPKVersions(ConfiguratorStruct oCS)
        {
            cboPKVersion.Items.Clear();

            foreach (System.Data.DataRow dr in m_oDataAccess.GetConfiguratorVersions(oCS.ConfiguratorID, true, false, true).Tables[0].Rows)
            {
                ConfiguratorStruct oVersionCS = new ConfiguratorStruct();
                oVersionCS.ConfiguratorID = oCS.ConfiguratorID;
                oVersionCS.PKVersion = (int)dr["PKVersion"];
                oVersionCS.VersionNumber = (int)dr["Version"];
                oVersionCS.Version = (Guid)dr["VersionID"];
                oVersionCS.WorkingPath = (string)dr["WorkingPath"];

                if (dr["PKtype"] != DBNull.Value)
                {
                    oVersionCS.PKType = (int)dr["PKType"];
                }

                if (dr["CompiledPKDLLType"] != DBNull.Value)
                {
                    oVersionCS.CompiledPKDLLType = (int)dr["CompiledPKDLLType"];
                }

                cboPKVersion.Items.Add(oVersionCS);
            }

            // Preselects the version equal to the configurator's current PKVersion. If several
            // items match, the last one wins. If none match, the combo stays unselected and
            // OverrideVersionData does nothing.
            foreach (ConfiguratorStruct oItem in cboPKVersion.Items)
            {
                if (oCS.PKVersion == oItem.PKVersion)
                    cboPKVersion.SelectedItem = oItem;
            }
        }

        /// <summary>
        /// Detaches the CheckedChanged handler and gives back one height step for each radio button
        /// before the controls are removed. This undoes the growth from AddRadioButton, so repeated
        /// rebuilds do not keep enlarging the form.
        /// </summary>
        private void ClearCustomControls()
        {
            foreach (System.Windows.Forms.Control oControl in gbxConfigurators.Controls)
            {
                if (oControl is System.Windows.Forms.RadioButton)
                {
                    ((System.Windows.Forms.RadioButton)oControl).CheckedChanged -= new System.EventHandler(this.RadioButton_CheckedChanged);
                    //  Shrink back
                    Height -= m_iConfiguratorHeightAdjustmentFactor;
                }
            }
            gbxConfigurators.Controls.Clear();
        }

        /// <summary>
        /// Rebuilds the radio buttons and then checks one. Checking a button fires
        /// RadioButton_CheckedChanged, which is how m_oConfiguratorStruct and the control enabling
        /// are refreshed after every rebuild.
        /// </summary>
        private void LoadConfigurators(bool bFirstTimeThrough)
        {
            ClearCustomControls();
            int iRadioButtonCounter = 0;

            ConfiguratorChoiceList oChoiceList = new ChooseConfiguratorHelper(m_oAppObject, m_oProgrammingPoints, m_alConfigurators, m_oQuote).GetConfiguratorsForUser(m_bQuoteView);

            // Selecting the dealer's own system replaces the whole choice list with a single
            // button labelled with that vendor's name.
            if (m_oDealerVendor != null && m_oDealerVendor.Type == DealerVendorType.Own)
            {
                this.AddRadioButton(ref iRadioButtonCounter, new ConfiguratorChoice("Use " + m_oDealerVendor.Name + " system", true));
            }
            else
            {
                //  If the security option has been set to allow users to select any PKVersion, this allows them to...
                foreach (ConfiguratorStruct oCSChoice in m_alConfigurators)
                {
                    // Only entries of type Configurator that also appear in the user's choice list
                    // get PK versions loaded, and only on the first pass.
                    if ((ConfiguratorTypes)oCSChoice.ConfiguratorType == ConfiguratorTypes.Configurator && oChoiceList.ContainsChoiceWithConfiguratorID(oCSChoice.ConfiguratorID))
                    {
                        if (m_bUseAnyPKVersion && bFirstTimeThrough)
                        {
                            this.LoadPKVersions(oCSChoice);
                        }

                        if (this.m_oAppObject.AppConfig.SelectBrandsOnNewLine)
                        {
                            // Works on a clone, so the shared m_alConfigurators entry is not
                            // changed.
                            this.OverrideVersionData(oCSChoice.Clone());
                        }
                    }
                }

                foreach (ConfiguratorChoice oChoice in oChoiceList)
                {
                    this.AddRadioButton(ref iRadioButtonCounter, oChoice);   
                }
            }

            //  default the selected item to the same name used for the previous selected line
            bool bSelected = false;
            // The previous choice is found again by its display text, so a rebuild keeps the
            // user's selection when that text is still offered.
            if (!string.IsNullOrEmpty(m_sSelectedName))
            {
                foreach (Control oControl in this.gbxConfigurators.Controls)
                {
                    if (oControl is RadioButton)
                    {
                        RadioButton rb = (RadioButton)oControl;
                        if (rb.Text == m_sSelectedName)
                        {
                            rb.Checked = true;
                            bSelected = true;
                            break;
                        }
                    }
                }
            }

            //  if we could not default it to the previous item find the first one that is available
            if (!bSelected)
            {
                // Falls back to the first radio button. If there are none, nothing is checked and
                // the Load handler later reports that no configurators exist.
                foreach (Control oControl in this.gbxConfigurators.Controls)
                {
                    if (oControl is RadioButton)
                    {
                        ((RadioButton)oControl).Checked = true;
                        bSelected = true;
                        break;
                    }
                }
            }
            this.gbxConfigurators.Refresh();
        }

        /// <summary>
        /// Places the button at startY plus counter times the height step. For example, the third
        /// button (counter 2) at default scale sits at 19 + 2 × 23 = 65. It is named rbtn1, rbtn2
        /// and so on from the counter, and the Activated handler depends on the name rbtn1. The
        /// counter is passed by ref so the caller's next button goes below this one.
        /// </summary>
        private void AddRadioButton(ref int radioCounter, ConfiguratorChoice radioTag)
        {
            RadioButton oRadioButton = new RadioButton();
            oRadioButton.AutoSize = true;
            oRadioButton.Location = new Point(this.m_iRadioButtonLocationX, this.m_iRadioButtonLocationStartY + (radioCounter * m_iConfiguratorHeightAdjustmentFactor));
            oRadioButton.Name = "rbtn" + (radioCounter + 1).ToString();
            oRadioButton.Size = this.m_oRadioButtonSize;
            oRadioButton.TabIndex = radioCounter;
            oRadioButton.TabStop = true;
            oRadioButton.Text = radioTag.DisplayName;
            oRadioButton.UseVisualStyleBackColor = true;
            oRadioButton.Tag = radioTag;
            oRadioButton.CheckedChanged += new EventHandler(this.RadioButton_CheckedChanged);

            //  Grow!
            this.Height += m_iConfiguratorHeightAdjustmentFactor;

            this.gbxConfigurators.Controls.Add(oRadioButton);

            radioCounter++;
        }

        /// <summary>
        /// Copies the selected version's PK version, version ID and number, working path and data
        /// access type into oCS in place, then loads the matching PK version XML and brand PK
        /// version data. It does this only when a version is selected and oCS is a
        /// LocalConfigurator of type Configurator.
        /// </summary>
        private void OverrideVersionData(ConfiguratorStruct oCS)
        {
            if (this.cboPKVersion.SelectedItem != null)
            {
                if ((ConfiguratorTypes)oCS.ConfiguratorType == ConfiguratorTypes.Configurator && oCS.ClassToLoad == ConfiguratorClasses.LocalConfigurator)
                {
                    ConfiguratorStruct oVersionCS = (ConfiguratorStruct)cboPKVersion.SelectedItem;
                    oCS.PKVersion = oVersionCS.PKVersion;
                    oCS.Version = oVersionCS.Version;
                    oCS.VersionNumber = oVersionCS.VersionNumber;
                    oCS.WorkingPath = oVersionCS.WorkingPath;
                    oCS.LocalDataAccessType = oVersionCS.LocalDataAccessType;

                    oCS.PKVersionXML = m_oDataAccess.GetPKVersionXML(oVersionCS.ConfiguratorType, oVersionCS.PKVersion);
                    oCS.BrandPKVersionInformation = m_oDataAccess.GetBrandPKVersions(oVersionCS.ConfiguratorType, oVersionCS.PKVersion);
                }
            }
        }

        #endregion private methods

        #region private events

        private void btnOK_Click(object sender, System.EventArgs e)
        {
            // The warning appears before the dialog closes, and only when special order is ticked
            // and a message is configured.
            if (chkCustomLine.Checked && m_oAppConfig.SpecialOrderMessage.Length > 0)
            {
                ZALDETIABox.Show(m_oAppConfig.SpecialOrderMessage, CenterpointUIResources.Strings.SpecialOrderUnit);
            }

            this.DialogResult = DialogResult.OK;
        }

        /// <summary>
        /// Ignored during loading. Otherwise it applies the new version to the current struct and
        /// rebuilds the buttons. The rebuild checks a button again, so CheckedChanged clones the
        /// struct from the list once more and reapplies the version when m_bUseAnyPKVersion is set.
        /// </summary>
        private void cboPKVersion_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            if (!m_bLoading)
            {
                OverrideVersionData(m_oConfiguratorStruct);
                this.CustomizeControls(false);
            }
        }

        private void ChooseConfigurator_Activated(object sender, System.EventArgs e)
        {
            if (m_bFirstActivation)
            {
                if (this.gbxConfigurators.Controls.Count > 0)
                {
                    // Every control in the group box is a radio button named from rbtn1 upward, so
                    // a non-zero count means rbtn1 exists.
                    this.gbxConfigurators.Controls["rbtn1"].Focus();
                }

                m_bFirstActivation = false;
            }
        }
        
        /// <summary>
        /// The form stays hidden while it is built, so it can close without ever appearing.
        /// </summary>
        private void ChooseConfigurator_Load(object sender, System.EventArgs e)
        {
            this.Hide();
            this.Cursor = Cursors.WaitCursor;
            CustomizeControls(true);

            // Starts from index 0, the application itself. A previous vendor is restored only if
            // it is still listed and valid. The search begins at 1 because index 0 holds a string,
            // not a DealerVendorProcess. m_bLoading is false by now, so this selection runs
            // cboVendor_SelectedIndexChanged; an own-system vendor rebuilds the buttons there.
            if (cboVendor.Items.Count > 0)
            {
                cboVendor.SelectedIndex = 0;

                if (m_iPreviousVendorID > 0)
                {
                    for (int i = 1; i < cboVendor.Items.Count; i++)
                    {
                        DealerVendorProcess dv = (DealerVendorProcess)cboVendor.Items[i];
                        if (dv.ID == m_iPreviousVendorID && dv.IsValid)
                        {
                            cboVendor.SelectedIndex = i;
                            break;
                        }
                    }
                }
            }

            Cursor = Cursors.Default;

            // Setting DialogResult on the modal form closes it. With no buttons the dialog cancels
            // after a message. With exactly one button and no vendor entries (Items.Count <= 1),
            // it returns OK with that choice already set by CheckedChanged and is never shown.
            if (this.gbxConfigurators.Controls.Count < 1)
            {
                MessageBox.Show(CenterpointUIResources.Strings.ThereAreNoConfiguratorsAssociatedWithYourUser,
                    CenterpointUIResources.Strings.NoConfigurators, MessageBoxButtons.OK);
                this.DialogResult = DialogResult.Cancel;
            }//  don't show them if they only have one item...just kick right to the configurator
            else if (this.gbxConfigurators.Controls.Count == 1 && cboVendor.Items.Count <= 1)
            {
                this.DialogResult = DialogResult.OK;
            }
            else
                this.Show();
        }

        /// <summary>
        /// Fires both when a button is unchecked and when one is checked, and only the checked one
        /// is handled. The struct is cloned from the list by ID so that the later changes and the
        /// programming-point override do not touch the shared list. The programming point may then
        /// return a different struct. For a null choice, m_oConfiguratorStruct, brand and OCT keep
        /// their earlier values.
        /// </summary>
        private void RadioButton_CheckedChanged(object sender, System.EventArgs e)
        {
            RadioButton rb = (RadioButton)sender;

            if (rb.Checked)
            {
                m_sSelectedName = rb.Text;
                ConfiguratorChoice oChoice = (ConfiguratorChoice)rb.Tag;
                if (!oChoice.IsNullChoice)
                {
                    //  Reload structure based off of this index
                    m_oConfiguratorStruct = this.m_alConfigurators.GetConfiguratorByID(oChoice.ConfiguratorID).Clone();
                    m_iBrandID = oChoice.BrandID;
                    m_oConfiguratorStruct.ClassToLoad = oChoice.ClassToLoad;
                    m_eOCT = oChoice.OCT;
                    m_oConfiguratorStruct = this.m_oProgrammingPoints.OverrideSelectedConfiguratorStruct(new OverrideSelectedConfiguratorStructParams(m_oConfiguratorStruct, m_oAppObject, m_oQuote));
                }

                // Quick code, PK version and special order apply only to a regular configurator
                // with no other configuration technology; special order still stays off when
                // m_bDisableSpecOrder is set.
                if ((ConfiguratorTypes)m_oConfiguratorStruct.ConfiguratorType == ConfiguratorTypes.Configurator && !oChoice.IsNullChoice && oChoice.OCT == OtherConfigurationTechnologies.None)
                {
                    if (!m_bDisableSpecOrder)
                    {
                        this.chkCustomLine.Enabled = true;
                    }
                    else
                        this.chkCustomLine.Enabled = false;

                    this.txtQuickCode.Enabled = true;
                    this.lblQuickCode.Enabled = true;
                    this.lblPKVersion.Enabled = true;
                    this.cboPKVersion.Enabled = true;
                    if (m_bUseAnyPKVersion)
                    {
                        OverrideVersionData(m_oConfiguratorStruct);
                    }
                }
                else//  was PA or SDS, not a regular line
                {
                    // Unchecking here means a special-order tick cannot carry over to a choice
                    // that does not allow it.
                    this.chkCustomLine.Enabled = false;
                    this.chkCustomLine.Checked = false;
                    this.lblPKVersion.Enabled = false;
                    this.cboPKVersion.Enabled = false;
                    this.txtQuickCode.Enabled = false;
                    this.lblQuickCode.Enabled = false;
                }
            }//  rb.Checked
        }

        /// <summary>
        /// Skipped during loading. Index 0 maps to no vendor. The buttons are disabled and rebuilt
        /// only when entering or leaving an own-system vendor. Switching between two other vendors
        /// leaves the buttons as they are. The rebuild checks a button again, and CheckedChanged
        /// then sets the final enabled state of the per-line controls.
        /// </summary>
        private void cboVendor_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (m_bLoading)
            {
                return;
            }

            bool wasOwnSystem = m_oDealerVendor != null && m_oDealerVendor.Type == DealerVendorType.Own;

            m_iSelectedVendorIndex = cboVendor.SelectedIndex;

            if (m_iSelectedVendorIndex > 0)
            {
                m_oDealerVendor = (DealerVendorProcess)cboVendor.SelectedItem;
            }
            else
            {
                m_oDealerVendor = null;
            }


            if (!wasOwnSystem && m_oDealerVendor != null && m_oDealerVendor.Type == DealerVendorType.Own)//  they selected their own system
            {
                gbxConfigurators.Enabled = false;
                txtQuickCode.Enabled = false;
                lblQuickCode.Enabled = false;
                cboPKVersion.Enabled = false;
                lblPKVersion.Enabled = false;
                chkCustomLine.Enabled = false;
                CustomizeControls(false);
            }
            else if (wasOwnSystem)
            {
                gbxConfigurators.Enabled = true;

                if (m_oConfiguratorStruct != null && (ConfiguratorTypes)m_oConfiguratorStruct.ConfiguratorType == ConfiguratorTypes.Configurator)
                {
                    txtQuickCode.Enabled = true;
                    lblQuickCode.Enabled = true;
                    cboPKVersion.Enabled = true;
                    lblPKVersion.Enabled = true;
                    chkCustomLine.Enabled = true;
                }

                CustomizeControls(false);
            }
        }

        /// <summary>
        /// An invalid vendor cannot stay selected. The message explains whether it is still
        /// updating or failed to update, and then the combo goes back to the index stored in
        /// m_iSelectedVendorIndex.
        /// </summary>
        private void cboVendor_SelectionChangeCommitted(object sender, EventArgs e)
        {
            if (cboVendor.SelectedIndex > 0)
            {
                DealerVendorProcess dv = (DealerVendorProcess)cboVendor.SelectedItem;
                if (!dv.IsValid)
                {
                    string sMessage;
                    if (dv.Updating)
                    {
                        sMessage = string.Format(CenterpointUIResources.Strings.IsReceivingUpdatesInTheBackgroundPleaseWaitAFewMinutesAndTrySelectingTheVendorAgain, dv.Name);
                    }
                    else
                    {
                        sMessage = string.Format(CenterpointUIResources.Strings.DidNotUpdateSuccessfullyPleaseCheckYourSettingsUsingToolsVendorsUserSettingsForMoreInformation, dv.Name);
                    }

                    ZALDETIABox.Show(sMessage, CenterpointUIResources.Strings.VendorSelection);
                    cboVendor.SelectedIndex = m_iSelectedVendorIndex;
                }
            }
        }

        /// <summary>
        /// The combo is owner-drawn. Index 0 shows the application icon, and each vendor shows its
        /// own icon. Invalid vendors are drawn in gray italics.
        /// </summary>
        private void cboVendor_DrawItem(object sender, DrawItemEventArgs e)
        {
            Brush brush = Brushes.Black;
            Font font = cboVendor.Font;
            Image img = m_oAppConfig != null && m_oAppConfig.ApplicationIconActual != null ? m_oAppConfig.ApplicationIconActual.ToBitmap() : null;


            string item = cboVendor.Items[e.Index].ToString();
            DealerVendorProcess dv = e.Index > 0 ? (DealerVendorProcess)cboVendor.Items[e.Index] : null;
            if (dv != null)
            {
                img = dv.Icon;
                if (!dv.IsValid)
                {
                    font = new Font(font.FontFamily, font.Size, FontStyle.Italic);
                    brush = Brushes.Gray;
                }
            }

            e.DrawBackground();
            // The icon box is a square one row high, inset by 1 pixel. For a 17-pixel row that is
            // a 15×15 box at left+1, and the text starts at X + 15 + 4 = X + 19.
            Rectangle imgRect = new Rectangle(e.Bounds.Left + 1, e.Bounds.Top + 1, e.Bounds.Height - 2, e.Bounds.Height - 2);
            e.Graphics.FillRectangle(new SolidBrush(cboVendor.BackColor), imgRect);
            if (img != null)
            {
                e.Graphics.DrawImage(img, imgRect);
            }

            e.Graphics.DrawString(item, font, brush, new RectangleF(e.Bounds.X + imgRect.Width + 4, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height));
            e.DrawFocusRectangle();
        }

        #endregion private events

        /// <summary>
        /// The base scaling only affects existing controls, so the values used to place radio
        /// buttons added later must be scaled too. The same applies to the height step, which the
        /// form height is grown and shrunk by.
        /// </summary>
        protected override void ScaleControl(System.Drawing.SizeF factor, BoundsSpecified specified)
        {
            base.ScaleControl(factor, specified);

            this.ScaleLocalVariables(factor);
        }

        private void ScaleLocalVariables(System.Drawing.SizeF scalingFactor)
        {
            this.m_iConfiguratorHeightAdjustmentFactor = UIHelper.ScaleHeight(m_iConfiguratorHeightAdjustmentFactor, scalingFactor);
            this.m_oRadioButtonSize = UIHelper.ScaleSize(m_oRadioButtonSize, scalingFactor);
            this.m_iRadioButtonLocationX = UIHelper.ScaleWidth(m_iRadioButtonLocationX, scalingFactor);
            this.m_iRadioButtonLocationStartY = UIHelper.ScaleHeight(m_iRadioButtonLocationStartY, scalingFactor);
        }
    }
}
