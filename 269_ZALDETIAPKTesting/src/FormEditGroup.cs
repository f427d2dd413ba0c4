/*
 * Dialog for editing a PK test group's name and configurator. The constructor filters the given
 * configurator list into a drop-down, adding an extra entry for each secondary configurator name,
 * and wires up help and the attributes button. Load then selects the entry that matches the
 * group's current type and class. Accept checks the name, writes name, type, class and
 * manufacturer flag back onto the same group object the caller passed in, and sets DialogResult to
 * OK; the caller reads the result through Group.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing;
using System.Data.SqlClient;
using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Preferences;

namespace ZALDETIA.PKTesting
{
	public class FormEditGroup : System.Windows.Forms.Form
	{
		private System.ComponentModel.IContainer components;

		private System.Windows.Forms.Panel pnlButtons;
		private System.Windows.Forms.Button btnCancel;
		private System.Windows.Forms.Button btnAccept;

		private System.Windows.Forms.Panel pnlFields;
		private System.Windows.Forms.TextBox txtName;
		private System.Windows.Forms.Label lblConfigurator;
		private System.Windows.Forms.Label lblName;
		private System.Windows.Forms.ComboBox cboConfigurator;
		private System.Windows.Forms.Button btnAttributes;
		private HelpProvider hpHelpProvider;
		private const string HELP_FILE_NAME = "CenterPoint.chm";
		private const string HELP_FILE_TOPIC = "CenterPoint/The_Tools_Menu/PK_Testing.htm";

		#region Private Fields

		// Declare Class Variables
		private PKTestGroup oGroup;

		/// <summary>
		/// Decides whether the attributes button is visible and which value SaveData writes to the
		/// group's Manufacturer flag.
		/// </summary>
		private bool m_bIsManufacturer;
    private clsApplicationObject m_oAppObject;
		#endregion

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

		#region Windows Forms Designer generated code
		/// <summary>
		/// This method is required for Windows Forms designer support.
		/// Do not change the method contents inside the source code editor. The Forms designer might
		/// not be able to load this method if it was changed manually.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormEditGroup));
			this.pnlButtons = new System.Windows.Forms.Panel();
			this.btnAttributes = new System.Windows.Forms.Button();
			this.btnCancel = new System.Windows.Forms.Button();
			this.btnAccept = new System.Windows.Forms.Button();
			this.pnlFields = new System.Windows.Forms.Panel();
			this.cboConfigurator = new System.Windows.Forms.ComboBox();
			this.txtName = new System.Windows.Forms.TextBox();
			this.lblConfigurator = new System.Windows.Forms.Label();
			this.lblName = new System.Windows.Forms.Label();
			this.pnlButtons.SuspendLayout();
			this.pnlFields.SuspendLayout();
			this.SuspendLayout();
			// 
			// pnlButtons
			// 
			this.pnlButtons.Controls.Add(this.btnAttributes);
			this.pnlButtons.Controls.Add(this.btnCancel);
			this.pnlButtons.Controls.Add(this.btnAccept);
			resources.ApplyResources(this.pnlButtons, "pnlButtons");
			this.pnlButtons.Name = "pnlButtons";
			// 
			// btnAttributes
			// 
			resources.ApplyResources(this.btnAttributes, "btnAttributes");
			this.btnAttributes.Name = "btnAttributes";
			this.btnAttributes.Click += new System.EventHandler(this.btnAttributes_Click);
			// 
			// btnCancel
			// 
			resources.ApplyResources(this.btnCancel, "btnCancel");
			this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.btnCancel.Name = "btnCancel";
			// 
			// btnAccept
			// 
			resources.ApplyResources(this.btnAccept, "btnAccept");
			this.btnAccept.Name = "btnAccept";
			this.btnAccept.Click += new System.EventHandler(this.btnAccept_Click);
			// 
			// pnlFields
			// 
			this.pnlFields.Controls.Add(this.cboConfigurator);
			this.pnlFields.Controls.Add(this.txtName);
			this.pnlFields.Controls.Add(this.lblConfigurator);
			this.pnlFields.Controls.Add(this.lblName);
			resources.ApplyResources(this.pnlFields, "pnlFields");
			this.pnlFields.Name = "pnlFields";
			// 
			// cboConfigurator
			// 
			resources.ApplyResources(this.cboConfigurator, "cboConfigurator");
			this.cboConfigurator.DisplayMember = "ConfiguratorNameProp";
			this.cboConfigurator.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboConfigurator.Name = "cboConfigurator";
			// 
			// txtName
			// 
			resources.ApplyResources(this.txtName, "txtName");
			this.txtName.Name = "txtName";
			// 
			// lblConfigurator
			// 
			resources.ApplyResources(this.lblConfigurator, "lblConfigurator");
			this.lblConfigurator.Name = "lblConfigurator";
			// 
			// lblName
			// 
			resources.ApplyResources(this.lblName, "lblName");
			this.lblName.Name = "lblName";
			// 
			// FormEditGroup
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.pnlFields);
			this.Controls.Add(this.pnlButtons);
			this.Name = "FormEditGroup";
			this.Load += new System.EventHandler(this.FormEditGroup_Load);
			this.pnlButtons.ResumeLayout(false);
			this.pnlFields.ResumeLayout(false);
			this.pnlFields.PerformLayout();
			this.ResumeLayout(false);

		}
		#endregion

		#region Public Methods
		/// <summary>
		/// Setting SelectedIndex to 0 below needs at least one configurator to pass the filter;
		/// with an empty or fully filtered list that assignment throws.
		/// </summary>
		public FormEditGroup(System.Drawing.Icon icon, PKTestGroup group, bool EnableType, bool AllowPartConfigurators, bool bIsManufacturer, ConfiguratorStructList oCSL, clsApplicationObject appObject)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			// The help button and F1 open the PK testing topic in the named help file.
			hpHelpProvider = new HelpProvider();
			HelpButton = true;
			hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
			hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
			hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
			hpHelpProvider.SetShowHelp(this, true);

			this.Icon = icon;

			// Set Class Variables
			oGroup = group;
			m_bIsManufacturer = bIsManufacturer;
      m_oAppObject = appObject;

			// populate combobox with configurators.
			foreach(ConfiguratorStruct oStruct  in oCSL)
			{
				// Type 0 is always listed; part checklist, config part checklist and options types
				// are listed only when AllowPartConfigurators is true.
				if(oStruct.ConfiguratorType == 0 || (AllowPartConfigurators == true && (oStruct.ConfiguratorType == (int) ConfiguratorTypes.PartChecklist || oStruct.ConfiguratorType == (int) ConfiguratorTypes.ConfigPartChecklist || oStruct.ConfiguratorType == (int) ConfiguratorTypes.Options)))
				{
					cboConfigurator.Items.Add(oStruct);

					if(oStruct.SecondaryConfiguratorName != null && oStruct.SecondaryConfiguratorName.Length > 0)
					{
						// The extra entry keeps the primary's type but its ClassToLoad is
						// ConfiguratorAssembly, so LoadData and SaveData tell the two entries
						// apart by class.
						ConfiguratorStruct oStruct2 = new ConfiguratorStruct();
						oStruct2.ConfiguratorName = oStruct.SecondaryConfiguratorName;
						oStruct2.ConfiguratorType = oStruct.ConfiguratorType;
						oStruct2.ClassToLoad = ConfiguratorClasses.ConfiguratorAssembly;
						cboConfigurator.Items.Add(oStruct2);
					
					}	

				}
			}
			// This is only a default; LoadData, which runs at Load after construction, replaces it
			// when an entry matches the group.
			cboConfigurator.SelectedIndex = 0;

			cboConfigurator.Enabled = EnableType;
			
			// The button is enabled only for CommonTest and Grouped groups, and shown only for
			// manufacturers; both must hold for a click.
			if ((group.PKTestGroupType == PKTestGroupTypes.CommonTest) || (group.PKTestGroupType == PKTestGroupTypes.Grouped))
				btnAttributes.Enabled = true;
			else
				btnAttributes.Enabled = false;

			if (m_bIsManufacturer == true)
				btnAttributes.Visible = true;
			else
				btnAttributes.Visible = false;

		}

		#region Properities
		/// <summary>
		/// Gets the PK Test Group object being edited.
		/// </summary>
		public ZALDETIA.CommonLibrary.PKTestGroup Group
		{
			get { return oGroup;}
		}
		#endregion
		#endregion

		#region Event Handlers

		/// <summary>
		/// Initializes the data on the form.
		/// </summary>
		private void FormEditGroup_Load(object sender, System.EventArgs e)
		{
			LoadData();
		}

		/// <summary>
		/// Accepts the changes on the form editing the PK Test Group.
		/// </summary>
		private void btnAccept_Click(object sender, System.EventArgs e)
		{
			if (EditData() == true)
			{
				SaveData();
				DialogResult = DialogResult.OK;
			}	
		}
		#endregion

		#region Private Methods

		/// <summary>
		/// Initializes the data on the form.
		/// </summary>
		private void LoadData()
		{
			// setup screen
			txtName.Text = oGroup.Name;

			// There is no break, so if several entries match, the last one stays selected; if none
			// match, the first entry stays selected.
			foreach(Object item in cboConfigurator.Items)
			{
				if(item is ConfiguratorStruct)
				{
					ConfiguratorStruct oStruct = (ConfiguratorStruct) item;

					// Both the numeric type and the class must match, so a primary entry and its
					// secondary entry with the same type are never confused.
					if(oStruct.ConfiguratorType == Convert.ToInt32(oGroup.ConfiguratorType) && oStruct.ClassToLoad == oGroup.ConfiguratorClass)
					{
						cboConfigurator.SelectedItem = oStruct;
					}
				}
			}

		}

		/// <summary>
		/// Edits the form data before accepting changes on the form editing the PK Test Group.
		/// </summary>
		private bool EditData()
		{
			bool bEdited = true;
	
			// A name made only of spaces counts as empty; the form stays open because DialogResult
			// is not set.
			if(txtName.Text.Trim().Length == 0)
			{
				MessageBox.Show(
				   this, PKTestingResources.Strings.ANameIsRequired);
				bEdited = false;
			}

			return bEdited;
		}

		/// <summary>
		/// Saves the changes to the PK Test Group object.
		/// </summary>
		private void SaveData()
		{
			oGroup.Name = txtName.Text.Trim();
			// The drop-down is a DropDownList with an index set in the constructor, so
			// SelectedItem is a ConfiguratorStruct here.
			oGroup.ConfiguratorType = (ConfiguratorTypes)((ConfiguratorStruct)cboConfigurator.SelectedItem).ConfiguratorType;
			if(m_bIsManufacturer == true)
				oGroup.Manufacturer = true;
			else
				oGroup.Manufacturer = false;
			oGroup.ConfiguratorClass = ((ConfiguratorStruct) cboConfigurator.SelectedItem).ClassToLoad;
		}
		#endregion

		private void btnAttributes_Click(object sender, System.EventArgs e)
		{
			// Attributes are read by the group's ID, then shown modally with this form as owner;
			// the dialog's result is not used.
			clsPreferencesList oSelList = this.m_oAppObject.PKTestDataAccess.GetPKTestGroupAttributes(this.oGroup.PKTestGroupID);
			FormSelectAttributes formSelAttri = new FormSelectAttributes(null, oSelList, true, false);
			formSelAttri.Icon = Icon;
			formSelAttri.ShowDialog(this);			
		}

	}
}
